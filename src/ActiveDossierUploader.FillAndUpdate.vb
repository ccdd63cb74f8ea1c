Imports System.Collections.Generic
Imports System.IO

Imports System.Security.Principal
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Drawing.Text
Imports System.Threading
Imports System.Text
Imports System.Net

Partial Public Class ActiveDossierUploader
    Inherits System.Windows.Forms.Form

#Region "Fill Queues"


    ''' <summary>
    ''' Runs only when bModsUpdateCheck is set. It queues each "jalvaVex_*.json" file in the folder
    ''' from GetATSFolder that is under two hours old and whose contents are not yet cached, and it
    ''' deletes older ones.
    ''' </summary>
    Public Sub FillATSQueue()
        If Not bModsUpdateCheck Then Return

        AddToLog("DEBUG FILL ATS", True)
        If HasATSEnabled() Then

            Dim atsFolder As String = GetATSFolder()
            If atsFolder <> String.Empty Then
                Dim ATSDirInfo As DirectoryInfo = New DirectoryInfo(atsFolder)
                Dim fils As FileInfo() = ATSDirInfo.GetFiles("jalvaVex_*.json")
                For Each fil As FileInfo In fils
                    AddToLog("Checking ATS " & fil.FullName, True)
                    If fil.LastWriteTime < DateTime.Now.AddHours(-2) Then
                        DeleteFile(fil.FullName) ' Zu alte ATS löschen
                    Else
                        ' Two hashes gate the upload: name plus write time, then the text itself.
                        ' The content hash is cached right after queuing, so a re-saved file with
                        ' identical text is not queued twice. A failed read skips the file without
                        ' a log entry.
                        Dim md5Name As String = md5(fil.Name & fil.LastWriteTime).ToUpper()

                        If Not HasFileBeenSent(md5Name) Then
                            Try
                                Dim TextData As String = System.IO.File.ReadAllText(fil.FullName, System.Text.Encoding.Default)
                                Dim md5Contents As String = md5(TextData).ToUpper()
                                If HasFileBeenSent(md5Contents) Then Continue For

                                AddToQueue(iQueueTypes.ATS, fil.FullName, False)
                                AddToCache(md5Contents)
                            Catch ex As Exception
                            End Try
                        End If

                    End If
                Next
            End If

        End If


    End Sub

    ''' <summary>
    ''' The folder lies under the root from GetWoTRoot(False) and is created when missing.
    ''' String.Empty comes back only when creating it throws, and FillATSQueue then scans nothing.
    ''' </summary>
    Public Function GetATSFolder() As String

        Dim ATSPath As String = String.Format("{0}\jalvaVex", GetWoTRoot(False))
        If Not Directory.Exists(ATSPath) Then
            Try
                CreateDirectoryStructure(ATSPath)

                AddToLog("ATS Directory: " & ATSPath, True)
                Return ATSPath
            Catch ex As Exception
                AddToLog("Error: Cannot create ATS Folder in " & ATSPath, False)
                Return String.Empty
            End Try
        Else
            AddToLog("ATS Directory: " & ATSPath, True)
            Return ATSPath
        End If

    End Function

    ''' <summary>
    ''' Each call writes the installer's mod status into "Mod_ATS" and recolours lblModATS, so
    ''' checking the status also refreshes the label.
    ''' </summary>
    Public Function HasATSEnabled() As Boolean
        Dim bStatus As Boolean = ModInstaller.GI.GetModStatus("ATS")
        AddToLog("DEBUG: ATS Status: " & bStatus, True)
        If bStatus Then
            cRegistry.MyITSet("Mod_ATS", "1")
            lblModATS.ToolTipText = String.Format("Advanced Tank Statistics v{0} is activated. Click here to uninstall it.", cRegistry.MyITGet("Version_ATS"))
            lblModATS.ForeColor = System.Drawing.Color.Green
            Return True
        Else
            cRegistry.MyITSet("Mod_ATS", "0")
            lblModATS.ToolTipText = String.Format("Advanced Tank Statistics enables the upload of more detailed tankdata like Crew, Modules, Equipment")
            lblModATS.ForeColor = System.Drawing.Color.Red
            Return False
        End If
    End Function
#End Region

#Region "Installer Methods"
    ''' <summary>
    ''' Polls about every five seconds until no queue item is uploading, then renames the running
    ''' exe to "_OLD" and starts an asynchronous download to the original path. Starting the new exe
    ''' or restoring the old one happens later, in DownloadFileCompleted.
    ''' </summary>
    Public Sub ReplaceADU()
        If HasItemsInQueue(iQueueStatus.Uploading) Then
            AddToLog("Notice: Waiting for uploads to finish.", False)
            Do While HasItemsInQueue(iQueueStatus.Uploading)
                ADUSleep(4999)
            Loop
        End If

        ' A failed delete or rename is only logged, and the download below still starts.
        Try
            DeleteFile(sVersionADULocal)
            DeleteFile(sEXE_L & "_OLD")
            File.Move(sEXE_L, sEXE_L & "_OLD")

        Catch ex As Exception
            AddToLog("Error: " & ex.Message.ToString, False)
        End Try

        Dim u As New Uri(sEXE_R)
        Try
            AddToLog("Retrieving updated ActiveDossierUploader.exe", False)
            oWebAutoUpdate.setTimeout = 120000
            oWebAutoUpdate.DownloadFileAsync(u, sEXE_L)
            Application.DoEvents()
        Catch ex As Exception
            AddToLog("Error: " & ex.Message.ToString, False)
            ' bDownloadError is set only when starting the download throws; failures during the
            ' transfer reach DownloadFileCompleted as e.Error instead.
            bDownloadError = True
        End Try
    End Sub

    Public Sub oWebAutoUpdate_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs) Handles oWebAutoUpdate.DownloadProgressChanged
        ' Example: 734 of 1000 bytes gives CInt(73.4) = 73, then 73 / 10 = 7.3, Floor gives 7, and
        ' times 10 gives 70. Percent therefore moves in steps of ten.
        Dim iPercent As Integer = Math.Floor(CInt(e.BytesReceived / e.TotalBytesToReceive * 100) / 10) * 10

        ' iOldPercent keeps the last step, so each step is acted on once although progress events
        ' repeat within it; only the 50 step is logged.
        If Not iOldPercent = iPercent Then
            If (iPercent = 50) Then
                AddToLog("Downloading new ActiveDossierUploader.exe, " & iPercent & "%", False)
            End If

            iOldPercent = iPercent
        End If

        Threading.Thread.Sleep(250)
        Application.DoEvents()
    End Sub
    Public Sub oWebAutoUpdate_DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs) Handles oWebAutoUpdate.DownloadFileCompleted
        ' The downloaded exe takes over; on any failure the old one is put back.
        Try
            ' Throwing here sends a transfer error or a cancellation into the same catch as a
            ' failed Process.Start.
            If e.Error IsNot Nothing Then Throw e.Error
            If e.Cancelled Then Throw New OperationCanceledException
            Process.Start(sEXE_L)
        Catch ex As Exception
            AddToLog("Error: " & ex.Message.ToString, False)
            RestoreADU()
            Return
        End Try
        ' DoExit is reached only after Process.Start returned without an exception.
        DoExit()
    End Sub

    ''' <summary>
    ''' Deletes whatever is at sEXE_L, such as a partial download, before moving the "_OLD" copy
    ''' back. Without an "_OLD" file the Move throws and the error is only logged.
    ''' </summary>
    Public Sub RestoreADU()
        AddToLog("Error: Cannot start updated ADU", False)
        AddToLog("Restoring...", False)

        Try
            DeleteFile(sEXE_L)
            File.Move(sEXE_L & "_OLD", sEXE_L)
        Catch ex As Exception
            AddToLog("Error: " & ex.Message.ToString, False)
        End Try
        AddToLog("Done", False)
    End Sub

    ''' <summary>
    ''' Returns True when the folder already exists or was created, and False only when
    ''' CreateDirectoryStructure throws.
    ''' </summary>
    Public Function CreateBackupDirectory(ByVal sBackupDirectory As String) As Boolean
        If Directory.Exists(sBackupDirectory) Then Return True

        Try
            CreateDirectoryStructure(sBackupDirectory)
        Catch ex As Exception
            AddToLog("Error: Cannot create backup: " & ex.Message.ToString, False)
            Return False
        End Try
        Return True
    End Function

    Public Sub BackupFile(ByVal sSource As String, ByVal iType As Integer)
        For Each sDontCache As String In sDontCaches
            If sSource.Replace("/", "\").Contains(sDontCache) Then Return
        Next
        If Not File.Exists(sSource) Then Return
        If Not CBool(cRegistry.MyITGet("Backup")) Then Return
        ' The per-type switch is "Backup" plus the enum name, with "s" added except for Dossier;
        ' for example, "BackupBattleResults" for BattleResult and "BackupDossier" for Dossier.
        If Not CBool(cRegistry.MyITGet("Backup" & System.Enum.GetName(GetType(iQueueTypes), iType) & IIf(iType = iQueueTypes.Dossier, String.Empty, "s"))) Then Return

        Dim sBackupDirectory As String = cRegistry.MyITGet("BackupDirectory")


        CreateOfflineDirectory(sBackupDirectory)
        ' A backup folder named after the dossier file itself is renamed to the account-and-realm
        ' name from GetFullNameFromDossier. A failed rename is only logged.
        If Directory.Exists(sBackupDirectory & "\" & GetDossierFile.Name) Then
            Try
                Directory.Move(sBackupDirectory & "\" & GetDossierFile.Name, sBackupDirectory & "\" & GetFullNameFromDossier(GetDossierFile.Name))
            Catch ex As Exception
                AddToLog("Error: Cannot move Backup Directory " & sBackupDirectory & ex.Message.ToString, True)
            End Try
        End If

        sBackupDirectory &= "\" & GetUserRealmStringFromRegistry()
        CreateOfflineDirectory(sBackupDirectory)
        sBackupDirectory &= "\" & System.Enum.GetName(GetType(iQueueTypes), iType)
        CreateOfflineDirectory(sBackupDirectory)
        sBackupDirectory &= "\" & String.Format("{0}{1}{2}", DateTime.Now.Year, EnsureDateTimeString(DateTime.Now.Month), EnsureDateTimeString(DateTime.Now.Day))

        If Not CreateOfflineDirectory(sBackupDirectory) Then
            AddToLog("Error: Cannot access Backup Directory " & sBackupDirectory, False)
            Return
        End If

        Dim FInfo As New FileInfo(sSource)
        Dim sDestination As String = String.Format("{0}\ADU_{1}", sBackupDirectory, FInfo.Name)
        ' Log files get their write time as year, month, day, "_", hour, minute, second, "_"
        ' before the name, so log files sharing a name keep separate backups.
        If iType = iQueueTypes.Log_File Then sDestination = String.Format("{0}\ADU_{1}{2}{3}_{4}{5}{6}_{7}", sBackupDirectory, FInfo.LastWriteTime.Year, EnsureDateTimeString(FInfo.LastWriteTime.Month), EnsureDateTimeString(FInfo.LastWriteTime.Day), EnsureDateTimeString(FInfo.LastWriteTime.Hour), EnsureDateTimeString(FInfo.LastWriteTime.Minute), EnsureDateTimeString(FInfo.LastWriteTime.Second), FInfo.Name)

        ' An existing destination is never overwritten, so any other file is backed up once per
        ' dated folder.
        If Not File.Exists(sDestination) Then
            Try
                AddToLog("Creating backup for " & FInfo.Name, False)
                File.Copy(sSource, sDestination)
            Catch ex As Exception
                AddToLog("Error: Cannot create backup " & ex.Message, False)
            End Try
        End If
    End Sub
#End Region

    ''' <summary>
    ''' A missing key or value, or a read error, counts as -1 and is written back as "1", so battle
    ''' results default to on. Any stored value other than 1 gives False.
    ''' </summary>
    Public Function HasBattleResultsEnabled() As Boolean
        Dim sBattleResultsEnabled As String = String.Empty

        Try
            sBattleResultsEnabled = Registry.CurrentUser.OpenSubKey("Software\ActiveDossierUploader", False).GetValue("EnableBattleResults", -1)
        Catch ex As Exception
            sBattleResultsEnabled = -1
        End Try

        If sBattleResultsEnabled = -1 Then
            cRegistry.MyITSet("EnableBattleResults", "1")
            sBattleResultsEnabled = 1
        End If

        If sBattleResultsEnabled = 1 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Queues each .dat file, from the account's battle result folders and from the offline backup
    ''' folder, that is not yet sent and not nulled. When GetBattleResultsFolder returns Nothing,
    ''' neither place is scanned.
    ''' </summary>
    Public Sub FillBattleResultQueue()
        AddToLog("DEBUG FILL BRQ ", True)
        Dim dirBRList As Dictionary(Of String, String) = GetBattleResultsFolder()
        If dirBRList IsNot Nothing Then
            'Add archived files from the game folder to the upload queue
            For Each dirBR As KeyValuePair(Of String, String) In dirBRList
                If Not Directory.Exists(dirBR.Value) Then
                    AddToLog("Error: Cannot find Battle Results Folder: " & dirBR.Value, False)
                    Continue For
                End If

                Dim BRDirInfo As DirectoryInfo = New DirectoryInfo(dirBR.Value)
                Dim fils As FileInfo() = BRDirInfo.GetFiles("*.dat")
                For Each fil As FileInfo In fils
                    ' Sent state is keyed by name plus write time, so a rewritten file counts as
                    ' new. The sent check comes first, so the file is opened for the null check
                    ' only when it is unknown.
                    Dim md5Name As String = md5(fil.Name & fil.LastWriteTime).ToUpper

                    If HasFileBeenSent(md5Name) Then Continue For
                    If Not CheckForNulledBattleResultFile(fil) Then Continue For

                    AddToQueue(iQueueTypes.BattleResult, fil.FullName, False)
                Next
            Next

            'Add archived files from the local cache folder to the upload queue
            ' This directory will automatically be created on 1st access 
            If Directory.Exists(LocalCachePath & "\OfflineBackup\BattleResult") Then
                ' Backup files pass the same sent and null checks. A nulled one is skipped here
                ' but not deleted.
                Dim fils As FileInfo() = New DirectoryInfo(LocalCachePath & "\OfflineBackup\BattleResult").GetFiles("*.dat")
                For Each fil As FileInfo In fils
                    Dim md5Name As String = md5(fil.Name & fil.LastWriteTime).ToUpper

                    If HasFileBeenSent(md5Name) Then Continue For
                    If Not CheckForNulledBattleResultFile(fil) Then Continue For

                    AddToQueue(iQueueTypes.BattleResult, fil.FullName, False)
                Next
            End If
        End If

    End Sub

End Class
