' Keeps copies of uploadable files under LocalCachePath\OfflineBackup and runs the upload queue
' that the rest of the form draws from. BackupOfflineFile writes copies into per-realm, per-type
' folders. HasOfflineFiles probes the possible backup folders and deletes any that are empty.
' UploadOfflineCache feeds what it finds back through AddToQueue. The queue is the DataTable
' oTableQueue: InitQueue builds its columns, AddToQueue adds rows, GetNextEntryFromQueue hands out
' the row with the lowest Rank, and ChangeQueueStatus moves rows through retry, failure and
' success. InitQueue must run before rows are added, and PrintQueueToGrid addresses grid columns
' by index, so it depends on InitQueue's column order.
Imports System.IO
Partial Public Class ActiveDossierUploader
    Inherits System.Windows.Forms.Form

#Region "Timer Offline checking"

    ''' <summary>
    ''' Copies sSource to OfflineBackup\&lt;realm string&gt;\&lt;type name&gt;, creating each folder
    ''' level on the way. Only the result for the innermost folder is checked, and on failure it
    ''' logs and returns.
    ''' </summary>
    Public Sub BackupOfflineFile(ByVal sSource As String, ByVal iType As Integer)
        For Each sDontCache As String In sDontCaches
            ' Slashes are normalised so that sDontCaches entries written with backslashes still
            ' match paths given with forward slashes; any match skips the backup silently.
            If sSource.Replace("/", "\").Contains(sDontCache) Then
                Exit Sub
            End If
        Next

        If Not File.Exists(sSource) Then
            AddToLog("DEBUG OFFLINE BACKUP NOT EXISTS " & sSource & " - " & System.Enum.GetName(GetType(iQueueTypes), iType), True)
            Exit Sub
        End If

        Dim tmpPath As String = Me.LocalCachePath & "\OfflineBackup"

        'New Path with users realm name in it
        CreateOfflineDirectory(tmpPath)
        tmpPath = tmpPath & "\" & GetUserRealmStringFromRegistry()
        CreateOfflineDirectory(tmpPath)

        ' The folder name is the enum member name for iType, so UploadOfflineCache and
        ' HasOfflineFiles look for folders named Dossier, BattleResult and Replay.
        tmpPath = tmpPath & "\" & System.Enum.GetName(GetType(iQueueTypes), iType)
        If Not CreateOfflineDirectory(tmpPath) Then
            AddToLog("Error: Cannot access Offline Backup Directory " & tmpPath, False)
            Exit Sub
        End If

        Dim tmpFI As FileInfo = New FileInfo(sSource)
        Dim tmpFile As String = tmpFI.Name

        ' Dossier copies are prefixed with the source's last write year, month, day, hour and
        ' minute, then the original name. Each write time of the same dossier therefore keeps its
        ' own backup. Other types keep their plain name and replace the earlier copy.
        If iType = iQueueTypes.Dossier Then
            tmpFile = String.Format("{0}\{1}{2}{3}_{4}{5}_{6}", tmpPath, _
            tmpFI.LastWriteTime.Year, EnsureDateTimeString(tmpFI.LastWriteTime.Month), EnsureDateTimeString(tmpFI.LastWriteTime.Day), EnsureDateTimeString(tmpFI.LastWriteTime.Hour), EnsureDateTimeString(tmpFI.LastWriteTime.Minute), tmpFI.Name)

        Else
            tmpFile = String.Format("{0}\{1}", tmpPath, tmpFI.Name)
        End If

        Try
            ' File.Copy without the overwrite flag throws when the target exists, so an existing
            ' copy is removed first. DeleteFile swallows its own errors, so a failed delete
            ' surfaces here as a failed copy.
            If File.Exists(tmpFile) Then
                DeleteFile(tmpFile)
            Else
                AddToLog("Creating offline backup for " & tmpFI.Name, False)
            End If

            File.Copy(sSource, tmpFile)
        Catch ex As Exception
            AddToLog("Error: Cannot create offline backup " & tmpFile, False)
            AddToLog(ex.Message.ToString, False)
        End Try

    End Sub

    ''' <summary>
    ''' Does nothing until a dossier file is known, because both the folder names and
    ''' HasOfflineFiles depend on it. HasOfflineFiles also clears out empty backup folders before
    ''' the scan.
    ''' </summary>
    Public Sub UploadOfflineCache()
        AddToLog("DEBUG OFFLINE CACHE VERIFY START", True)


        If Not Me.GetDossierFile Is Nothing Then
            AddToLog("DEBUG OFFLINE CACHE VERIFY FOR " & GetFullNameFromDossier(Me.GetDossierFile.Name), True)

            If Not HasOfflineFiles() Then
                AddToLog("DEBUG OFFLINE CACHE VERIFY NOTHING", True)
                Exit Sub
            End If

            AddToLog("DEBUG OFFLINE CACHE VERIFY BEGIN", True)

            HasOfflineFiles()


            'New Cache Folders with users name in them
            If Directory.Exists(LocalCachePath & "\OfflineBackup\" & GetFullNameFromDossier(Me.GetDossierFile.Name) & "\Dossier") Then

                ' Scans the folder named by GetFullNameFromDossier first, then the realm-string
                ' folder that BackupOfflineFile writes to. Every match goes to AddToQueue with
                ' bIgnoreMD5 False, so replays and battle results already marked as sent are
                ' deleted rather than queued.
                Dim oD As New DirectoryInfo(LocalCachePath & "\OfflineBackup\" & GetFullNameFromDossier(Me.GetDossierFile.Name) & "\Dossier")
                Dim oFiles As FileInfo() = oD.GetFiles("*.dat")
                Dim oFile As FileInfo
                For Each oFile In oFiles
                    AddToQueue(iQueueTypes.Dossier, oFile.FullName, False)
                Next

            End If
            ' Get Battle Result Files
            If Directory.Exists(LocalCachePath & "\OfflineBackup\" & GetFullNameFromDossier(Me.GetDossierFile.Name) & "\BattleResult") Then

                Dim oD As New DirectoryInfo(LocalCachePath & "\OfflineBackup\" & GetFullNameFromDossier(Me.GetDossierFile.Name) & "\BattleResult")
                Dim oFiles As FileInfo() = oD.GetFiles("*.dat")
                Dim oFile As FileInfo
                For Each oFile In oFiles
                    AddToQueue(iQueueTypes.BattleResult, oFile.FullName, False)
                Next
            End If
            ' Get Replay Files
            If Directory.Exists(LocalCachePath & "\OfflineBackup\" & GetFullNameFromDossier(Me.GetDossierFile.Name) & "\Replay") Then

                Dim oD As New DirectoryInfo(LocalCachePath & "\OfflineBackup\" & GetFullNameFromDossier(Me.GetDossierFile.Name) & "\Replay")
                ' Replays are queued only if IsValidReplay accepts them. Files already queued
                ' under the same MD5 are dropped by AddToQueue, which keeps repeated scans from
                ' adding duplicates.
                Dim oFiles As FileInfo() = oD.GetFiles("*.wotreplay")
                Dim oFile As FileInfo
                For Each oFile In oFiles
                    If IsValidReplay(oFile, False) Then
                        AddToQueue(iQueueTypes.Replay, oFile.FullName, False)
                    End If
                Next
            End If


            ' Get Dossier Files
            If Directory.Exists(LocalCachePath & "\OfflineBackup\" & GetUserRealmStringFromRegistry() & "\Dossier") Then

                Dim oD As New DirectoryInfo(LocalCachePath & "\OfflineBackup\" & GetUserRealmStringFromRegistry() & "\Dossier")
                Dim oFiles As FileInfo() = oD.GetFiles("*.dat")
                Dim oFile As FileInfo
                For Each oFile In oFiles
                    AddToQueue(iQueueTypes.Dossier, oFile.FullName, False)
                Next

            End If
            ' Get Battle Result Files
            If Directory.Exists(LocalCachePath & "\OfflineBackup\" & GetUserRealmStringFromRegistry() & "\BattleResult") Then

                Dim oD As New DirectoryInfo(LocalCachePath & "\OfflineBackup\" & GetUserRealmStringFromRegistry() & "\BattleResult")
                Dim oFiles As FileInfo() = oD.GetFiles("*.dat")
                Dim oFile As FileInfo
                For Each oFile In oFiles
                    AddToQueue(iQueueTypes.BattleResult, oFile.FullName, False)
                Next
            End If
            ' Get Replay Files
            If Directory.Exists(LocalCachePath & "\OfflineBackup\" & GetUserRealmStringFromRegistry() & "\Replay") Then

                Dim oD As New DirectoryInfo(LocalCachePath & "\OfflineBackup\" & GetUserRealmStringFromRegistry() & "\Replay")
                Dim oFiles As FileInfo() = oD.GetFiles("*.wotreplay")
                Dim oFile As FileInfo
                For Each oFile In oFiles
                    If IsValidReplay(oFile, False) Then
                        AddToQueue(iQueueTypes.Replay, oFile.FullName, False)
                    End If
                Next
            End If


            AddToLog("DEBUG OFFLINE CACHE VERIFY END", True)
        End If

    End Sub
    ''' <summary>
    ''' Returns True when sDirectory holds at least one file that matches the sExtension pattern.
    ''' Otherwise it tries to delete the directory. Directory.Delete without recursion fails on a
    ''' folder that still has other files or subfolders, and that failure is only logged.
    ''' </summary>
    Public Function DoHasOfflineFiles(ByVal sDirectory As String, ByVal sExtension As String) As Boolean
        If Not Directory.Exists(sDirectory) Then
            Return False
        End If
        Dim oDirInfo As New DirectoryInfo(sDirectory)
        ' iDossiers is reset on every call and counted only for paths containing "Dossier", so it
        ' reflects the last Dossier folder probed, not a total.
        iDossiers = 0
        If sDirectory.Contains("Dossier") Then
            iDossiers = iDossiers + oDirInfo.GetFiles(sExtension).Length
        End If

        If oDirInfo.GetFiles(sExtension).Length > 0 Then
            Return True
        Else
            Try
                Directory.Delete(sDirectory)
            Catch ex As Exception
                AddToLog("Error: Cannot delete directory " & ex.Message.ToString, True)
            End Try
            Return False
        End If
    End Function

    ''' <summary>
    ''' Probes candidate folders in a fixed order and stops at the first one with files: the flat
    ''' type folders, then folders named by the dossier file name, then by GetFullNameFromDossier,
    ''' then by the realm string. Because it returns early, empty folders later in the order are
    ''' only cleaned up on a call where nothing earlier matched.
    ''' </summary>
    Public Function HasOfflineFiles() As Boolean
        iDossiers = 0

        If Me.GetDossierFile Is Nothing Then
            Return False
        End If

        If DoHasOfflineFiles(LocalCachePath & "\OfflineBackup\Dossier", "*.dat") Then
            Return True
        End If

        If DoHasOfflineFiles(LocalCachePath & "\OfflineBackup\BattleResult", "*.dat") Then
            Return True
        End If

        If DoHasOfflineFiles(LocalCachePath & "\OfflineBackup\Replay", "*.wotreplay") Then
            Return True
        End If

        If DoHasOfflineFiles(LocalCachePath & "\OfflineBackup\" & Me.GetDossierFile.Name & "\Dossier", "*.dat") Then
            Return True
        End If

        If DoHasOfflineFiles(LocalCachePath & "\OfflineBackup\" & Me.GetDossierFile.Name & "\BattleResult", "*.dat") Then
            Return True
        End If

        If DoHasOfflineFiles(LocalCachePath & "\OfflineBackup\" & Me.GetDossierFile.Name & "\Replay", "*.wotreplay") Then
            Return True
        End If


        ' Once its three type subfolders have been probed and possibly deleted, the folder named
        ' after the dossier file is removed too if it is left completely empty.
        Dim oDirInfo As New DirectoryInfo(LocalCachePath & "\OfflineBackup\" & Me.GetDossierFile.Name)
        If oDirInfo.Exists Then
            If oDirInfo.GetDirectories().Length = 0 And oDirInfo.GetFiles.Length = 0 Then
                Try
                    oDirInfo.Delete()
                Catch ex As Exception
                    AddToLog("DEBUG HASOFFLINE PARENT DEL ", True)
                End Try
            End If

        End If

        If DoHasOfflineFiles(LocalCachePath & "\OfflineBackup\" & GetFullNameFromDossier(Me.GetDossierFile.Name) & "\Dossier", "*.dat") Then
            Return True
        End If

        If DoHasOfflineFiles(LocalCachePath & "\OfflineBackup\" & GetFullNameFromDossier(Me.GetDossierFile.Name) & "\BattleResult", "*.dat") Then
            Return True
        End If

        If DoHasOfflineFiles(LocalCachePath & "\OfflineBackup\" & GetFullNameFromDossier(Me.GetDossierFile.Name) & "\Replay", "*.wotreplay") Then
            Return True
        End If


        If DoHasOfflineFiles(LocalCachePath & "\OfflineBackup\" & GetUserRealmStringFromRegistry() & "\Dossier", "*.dat") Then
            Return True
        End If

        If DoHasOfflineFiles(LocalCachePath & "\OfflineBackup\" & GetUserRealmStringFromRegistry() & "\BattleResult", "*.dat") Then
            Return True
        End If

        If DoHasOfflineFiles(LocalCachePath & "\OfflineBackup\" & GetUserRealmStringFromRegistry() & "\Replay", "*.wotreplay") Then
            Return True
        End If

        Return False
    End Function

#End Region

#Region "Initialize Queue"
    ''' <summary>
    ''' Column order is part of the contract. PrintQueueToGrid hides and labels columns by position:
    ''' 1 is FileShort, 4 TypeName, 6 StatusName, 7 Rank, which is the sort key, and 11 Time.
    ''' </summary>
    Public Sub InitQueue()
        gridQueue.Columns.Clear()
        Me.oTableQueue.Clear()
        Me.oTableQueue.Columns.Clear()

        Me.oTableQueue.Columns.Add("File", Type.GetType("System.String"), "")
        Me.oTableQueue.Columns.Add("FileShort", Type.GetType("System.String"), "")
        Me.oTableQueue.Columns.Add("MD5", Type.GetType("System.String"), "")
        Me.oTableQueue.Columns.Add("Type", Type.GetType("System.Int32"), "")
        Me.oTableQueue.Columns.Add("TypeName", Type.GetType("System.String"), "")
        Me.oTableQueue.Columns.Add("Status", Type.GetType("System.Int32"), "")
        Me.oTableQueue.Columns.Add("StatusName", Type.GetType("System.String"), "")
        Me.oTableQueue.Columns.Add("Rank", Type.GetType("System.Int32"), "")
        Me.oTableQueue.Columns.Add("ErrorCount", Type.GetType("System.Int32"), "")
        Me.oTableQueue.Columns.Add("DateInserted", Type.GetType("System.DateTime"), "")
        Me.oTableQueue.Columns.Add("DateUploaded", Type.GetType("System.DateTime"), "")
        Me.oTableQueue.Columns.Add("Time", Type.GetType("System.String"), "")

    End Sub

    ''' <summary>
    ''' Logs and then deletes if the file exists. Exceptions are logged and swallowed, so callers
    ''' carry on even when the file stays on disk.
    ''' </summary>
    Public Sub DeleteFile(ByVal sFile As String)
        AddToLog("Deleting file " & sFile, True)
        If File.Exists(sFile) Then
            Try
                File.Delete(sFile)
            Catch ex As Exception
                AddToLog("Error: Cannot delete file, " & ex.Message.ToString, True)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Filters the file, fingerprints it, checks for duplicates and already-sent files, and builds
    ''' a display name. It then adds a Queued row. In offline mode, and for every battle result, it
    ''' swaps that row for the backup copy.
    ''' </summary>
    Public Sub AddToQueue(ByVal iType As Integer, ByVal sFile As String, ByVal bIgnoreMD5 As Boolean)
        If Not File.Exists(sFile) Then
            AddToLog("Error: File does not exists: " & sFile, True)
            Exit Sub
        End If
        Dim objFileInfo As FileInfo = New FileInfo(sFile)
        Dim iStatus As Integer = iQueueStatus.Queued
        ' Replays with the literal name temp.wotreplay are never queued.
        If objFileInfo.Name = "temp.wotreplay" Then
            ' Do not add Temp Replays in Queue
            Exit Sub
        End If
        Dim sShortname As String = objFileInfo.Name
        If iType = iQueueTypes.Dossier Then
            ' A dossier rejected by CheckForNulledDossierFile is deleted from disk after the user
            ' is told, and the configuration button is clicked so another dossier can be chosen.
            If Not CheckForNulledDossierFile(objFileInfo) Then
                AddToLog("Error: Dossier is corrupt and cannot be uploaded: " & objFileInfo.Name, False)
                MsgBox("Dossier is corrupt and cannot be upload. Please select another dossier.", MsgBoxStyle.Critical, Me.Text)
                Me.btnConfiguration.PerformClick()
                DeleteFile(objFileInfo.FullName)
                Exit Sub
            End If

        End If
        ' The fingerprint hashes the file name joined with its last write time converted to a
        ' string, not the file content. A rewritten file with the same name therefore counts as a
        ' new entry.
        Dim sMD5 As String = md5(objFileInfo.Name & objFileInfo.LastWriteTime).ToUpper
        ' A matching row blocks the add only while it is still pending (Queued, Error or
        ' Uploading). After Uploaded or Failed, the same file can be queued again. Rows marked
        ' deleted are excluded from Select.
        Dim tmpArrRows As DataRow() = Me.oTableQueue.Select("MD5='" & sMD5 & "' AND NOT Status=" & iQueueStatus.Uploaded & " AND NOT Status=" & iQueueStatus.Failed)
        If tmpArrRows.Length > 0 Then
            Exit Sub
        End If

        ' The counter moves before the sent check below, so skipped files still use up a number.
        ' This only leaves gaps in Rank.
        Me.iQueueNumber += 1
        Dim oRow As DataRow
        ' Testing if file has been Uploaded sucsessfull with this MD5, Offline files will be skipped.
        If Not bIgnoreMD5 And (iType = iQueueTypes.Replay Or iType = iQueueTypes.BattleResult) Then
            ' Only replays and battle results are checked against the sent cache. A sent file
            ' found inside OfflineBackup is deleted there.
            If HasFileBeenSent(sMD5) Then
                If sFile.Replace("/", "\").Contains("\OfflineBackup\") Then
                    DeleteFile(sFile)
                End If
                Exit Sub
            End If
        End If

        If iType = iQueueTypes.Dossier Then
            'Get Username of Accountname and Realm
            AddToLog("Dossier Add Queue: " & objFileInfo.Name, True)
            ' When the dossier's own account or realm differs from the installed one, both are
            ' shown, for example "Acc.R1 (Other.R2)". A " - offline" suffix marks files loaded
            ' from the backup folder.
            Dim tmpRealmUsername As String = getUsername(objFileInfo.Name)
            Dim tmpRealmName As String = getRealm(objFileInfo.Name)
            Dim tmpInstalledAccount As String = getUsername()
            Dim tmpInstalledRealm As String = getRealm()

            If Not tmpRealmUsername = tmpInstalledAccount Or Not tmpRealmName = tmpInstalledRealm Then
                sShortname = String.Format("{0}.{1} ({2}.{3}) {4}", tmpInstalledAccount, tmpInstalledRealm, tmpRealmUsername, tmpRealmName, IIf(sFile.Replace("/", "\").Contains("\OfflineBackup\"), " - offline", String.Empty))
            Else
                sShortname = String.Format("{0}.{1} {2}", tmpInstalledAccount, tmpInstalledRealm, IIf(sFile.Replace("/", "\").Contains("\OfflineBackup\"), " - offline", String.Empty))
            End If

        Else
            sShortname = String.Format("{0} {1}", sShortname, IIf(objFileInfo.FullName.Replace("/", "\").Contains("\OfflineBackup\"), " - offline", String.Empty))
        End If

        AddToLog("Add to Queue: " & objFileInfo.Name, True)
        oRow = Me.oTableQueue.Rows.Add()
        oRow("File") = objFileInfo.FullName
        oRow("FileShort") = sShortname
        oRow("MD5") = sMD5
        oRow("Type") = iType
        oRow("TypeName") = System.Enum.GetName(GetType(iQueueTypes), iType)
        oRow("Status") = iStatus
        oRow("StatusName") = System.Enum.GetName(GetType(iQueueStatus), iStatus)
        ' Offline dossiers get Rank 1 so GetNextEntryFromQueue hands them out first. Everything
        ' else gets the running counter, which keeps insertion order.
        If sFile.Replace("/", "\").Contains("\OfflineBackup\") And iType = iQueueTypes.Dossier Then
            oRow("Rank") = 1
        Else
            oRow("Rank") = Me.iQueueNumber
        End If
        oRow("DateInserted") = DateTime.Now
        oRow("Time") = DateTime.Now.ToShortTimeString
        oRow("ErrorCount") = 0

        ' AcceptChanges leaves the row Unchanged, so a later Delete removes it outright instead of
        ' leaving an Added row behind.
        oRow.AcceptChanges()
        BackupFile(objFileInfo.FullName, iType)
        lblMonitoring.Text = "Monitoring"
        ' Offline mode (either offline state) and every battle result take this path: the file is copied
        ' into OfflineBackup and the cache is rescanned, so the row that gets uploaded points at
        ' the backup copy.
        If (Me.iOnline = iServerStatus.Offline Or Me.iOnline = iServerStatus.OfflineByUser Or iType = iQueueTypes.BattleResult) Then
            ' The original row is removed only when it does not already point into OfflineBackup.
            ' Select ignores deleted rows, so the rescan in UploadOfflineCache can then add the
            ' backup copy without hitting the duplicate check.
            BackupOfflineFile(objFileInfo.FullName, iType)
            If Not sFile.Replace("/", "\").Contains("\OfflineBackup\") Then
                oRow.Delete()
            End If
            UploadOfflineCache()
        End If

        PrintQueueToGrid()
        If iStatus <> iQueueStatus.Automatic Then
            AddToLog("File added for upload: " & sShortname, False)
            AddToLog("File added for upload: " & objFileInfo.FullName & IIf(sFile.Replace("/", "\").Contains("\OfflineBackup\"), " - offline", String.Empty), True)
        End If

    End Sub


#End Region

#Region "Change Queue Values"
    ''' <summary>
    ''' Takes the lowest-Rank row that is Queued or Error. If that row is an Error whose last
    ''' attempt started less than 15 minutes ago, nothing is returned, even when other rows wait
    ''' behind it. For example, an attempt started at 10:00 that errored blocks until 10:15.
    ''' </summary>
    Public Function GetNextEntryFromQueue() As DataRow
        Dim oRows As DataRow() = Me.oTableQueue.Select("Status=" & iQueueStatus.Queued & " OR Status=" & iQueueStatus.Error, "Rank ASC")
        If oRows.Length > 0 Then
            If CInt(oRows(0).Item("Status")) = iQueueStatus.Error Then
                If CType(oRows(0).Item("DateUploaded"), Date) > DateTime.Now.AddMinutes(-15) Then
                    Return Nothing
                End If
            End If
        End If


        If oRows.Length > 0 Then
            ' DateUploaded records when this attempt started. VerifyUploading measures its
            ' 5-minute timeout from it, and the 15-minute retry wait above is measured from it
            ' too.
            oRows(0).Item("DateUploaded") = DateTime.Now
            oRows(0).Item("Status") = iQueueStatus.Uploading
            oRows(0).Item("StatusName") = System.Enum.GetName(GetType(iQueueStatus), iQueueStatus.Uploading)
            oRows(0).AcceptChanges()
            Me.gridQueue.Refresh()
            Return oRows(0)
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Returns the lowest-Rank row currently marked Uploading, or Nothing.
    ''' </summary>
    Public Function GetUploadingFromQueue() As DataRow
        Dim oRows As DataRow() = Me.oTableQueue.Select("Status=" & iQueueStatus.Uploading, "Rank ASC")
        If oRows.Length > 0 Then
            Return oRows(0)
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Does nothing for Nothing. Otherwise it commits the new rank and refreshes the grid and the
    ''' remaining count.
    ''' </summary>
    Public Sub ChangeQueueRank(ByVal oRow As DataRow, ByVal iNewRank As Integer)
        If Not oRow Is Nothing Then
            oRow.Item("Rank") = iNewRank
            AddToLog(String.Format("Setting Rank of {0} to {1}", oRow.Item("FileShort"), iNewRank), True)
            oRow.AcceptChanges()
            Me.gridQueue.Refresh()
            PrintRemaining()

        End If
    End Sub

    ''' <summary>
    ''' Applies a status change with its side effects. Errors count towards a limit, Failed and
    ''' Uploaded hashes go to AddToCache, uploaded offline copies are deleted, and the table keeps
    ''' at most six Uploaded rows. A nonzero iProgress only rewrites StatusName as a percentage and
    ''' skips the log line.
    ''' </summary>
    Public Sub ChangeQueueStatus(ByVal oRow As DataRow, ByVal iNewStatus As Integer, Optional ByVal iProgress As Integer = 0)
        If Not oRow Is Nothing Then

            ' Handle Error Out setting to be edited inside
            Dim iMaxErrorCount As Integer = 3
            Dim sMD5 As String = oRow.Item("MD5").ToString

            ' ErrorCount is raised before the limit test. Starting from 0, errors 1 to 3 are
            ' retried at rank 1000, and the 4th gives 4 > 3 and switches to Failed at rank 2000,
            ' behind everything else.
            If iNewStatus = iQueueStatus.Error Then
                'Increase Errorcount
                IncreaseErrorCountInQueue(oRow)
                ' Rank 1000 puts a retried row behind normally queued rows, whose ranks come from
                ' the running counter.
                oRow.Item("Rank") = 1000
                If CInt(oRow.Item("ErrorCount")) > iMaxErrorCount Then
                    iNewStatus = iQueueStatus.Failed
                    oRow.Item("Rank") = 2000
                    AddToLog("File marked as failed.", True)
                    ' Delete failed dossiers
                    If CInt(oRow.Item("Type")) = iQueueTypes.Dossier Or CInt(oRow.Item("Type")) = iQueueTypes.ATS Then
                        ' Failed dossier and ATS files are deleted from disk, but failed replays
                        ' and battle results stay where they are.
                        DeleteFile(oRow.Item("File").ToString)
                    End If

                Else
                    AddToLog(String.Format("Retrying {0} / {1} ", CInt(oRow.Item("ErrorCount")), iMaxErrorCount), True)
                End If
            End If

            'if File has x Errors mark as obsolete and add to MD5 Cache

            If iNewStatus = iQueueStatus.Failed Or iNewStatus = iQueueStatus.Uploaded Then
                ' Both outcomes record the hash, so the file counts as finished for AddToQueue's
                ' sent check whether it succeeded or gave up.
                AddToCache(sMD5)
            End If
            If iNewStatus = iQueueStatus.Uploaded Then
                'find out if Path contains \offlinebackup\ and delte file depending on type.
                If oRow.Item("File").ToString.Replace("/", "\").Contains("\OfflineBackup\") Then
                    DeleteFile(oRow.Item("File").ToString)
                End If

                ' Verifiy if user wants to delete Replays:
                If CInt(oRow.Item("Type")) = iQueueTypes.Replay Then
                    ' Replays are deleted after upload only when the DeleteReplays registry value
                    ' converts to True.
                    If CType(cRegistry.MyITGet("DeleteReplays"), Boolean) Then
                        DeleteFile(oRow.Item("File").ToString)
                    End If

                End If
            End If


            oRow.Item("Status") = iNewStatus
            If iProgress = 0 Then
                AddToLog("New Status for queued file: " & oRow.Item("File").ToString & " " & System.Enum.GetName(GetType(iQueueStatus), iNewStatus), True)
                oRow.Item("StatusName") = System.Enum.GetName(GetType(iQueueStatus), iNewStatus)
            Else
                oRow.Item("StatusName") = String.Format("Uploading, {0}%", iProgress)
            End If

            oRow.AcceptChanges()
            'Delete Succesfull Uploads from Table except the last 6
            Try
                ' One call trims at most one row: with seven Uploaded rows, the lowest-Rank one is
                ' removed. "Oldest" means lowest Rank here, so offline dossiers at Rank 1 go
                ' first. Errors during trimming are ignored.
                Dim oRows As DataRow() = Me.oTableQueue.Select("Status=" & iQueueStatus.Uploaded, "Rank ASC")
                If oRows.Length > 6 Then
                    ' Delete oldest one
                    oRows(0).Delete()
                    oRows(0).AcceptChanges()
                End If
            Catch ex As Exception

            End Try
            Me.gridQueue.Refresh()
            PrintRemaining()
        End If
    End Sub

    ''' <summary>
    ''' Finds the row by recomputing the name-and-write-time hash. The file must still have the name
    ''' and write time it had when queued. Only the first matching row is updated, whatever its
    ''' current status.
    ''' </summary>
    Public Sub ChangeQueueStatus(ByVal sFile As String, ByVal iNewStatus As Integer)
        ' Status including Error Check, Adding to Cache and delete when nessary
        Dim objFileInfo As FileInfo = New FileInfo(sFile)
        Dim sMD5 As String = md5(objFileInfo.Name & objFileInfo.LastWriteTime)

        Dim oRows() As DataRow = Me.oTableQueue.Select("MD5='" & sMD5 & "'")
        If oRows.Length = 0 Then
            AddToLog("File not in Queue: " & sFile, False)
            Exit Sub
        End If

        ChangeQueueStatus(oRows(0), iNewStatus, 0)


    End Sub


    ''' <summary>
    ''' Increments the first row with the same MD5, found by a fresh Select, and not necessarily the
    ''' row object passed in.
    ''' </summary>
    Public Sub IncreaseErrorCountInQueue(ByVal oRow As DataRow)
        Dim sMD5 As String = oRow.Item("MD5").ToString
        Dim oRows() As DataRow = Me.oTableQueue.Select("MD5='" & sMD5 & "'")
        If oRows.Length = 0 Then
            AddToLog("File not in Queue: " & oRow.Item("File").ToString, True)
            Exit Sub
        End If

        oRows(0).Item("ErrorCount") += 1
        oRows(0).AcceptChanges()
        Me.gridQueue.Refresh()
    End Sub

    ''' <summary>
    ''' True when any row has exactly the given status.
    ''' </summary>
    Public Function HasItemsInQueue(ByVal iStatus As Integer) As Boolean
        If Me.oTableQueue.Select("Status=" & iStatus).Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Any row still Uploading 5 minutes after its DateUploaded is switched to Error. This raises
    ''' its ErrorCount, so repeated timeouts end in Failed like any other error. For example, a row
    ''' picked at 10:00 and still uploading at 10:06 is marked as an error.
    ''' </summary>
    Public Sub VerifyUploading()
        Dim oDataRows As DataRow()
        oDataRows = Me.oTableQueue.Select("Status=" & iQueueStatus.Uploading)
        If oDataRows.Length = 0 Then
            Exit Sub
        End If

        For Each oRow As DataRow In oDataRows
            If IsDate(oRow.Item("DateUploaded")) Then
                If CType(oRow.Item("DateUploaded"), Date).AddMinutes(5) < DateTime.Now Then
                    AddToLog("Took too long: " & oRow.Item("File").ToString, True)
                    ChangeQueueStatus(oRow, iQueueStatus.Error, 0)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Counts Error rows that are still in their 15-minute wait as well, so True does not guarantee
    ''' that GetNextEntryFromQueue returns a row.
    ''' </summary>
    Public Function HasItemsInQueue() As Boolean
        If Me.oTableQueue.Select("Status=" & iQueueStatus.Queued).Length + Me.oTableQueue.Select("Status=" & iQueueStatus.Error).Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Counts pending rows of one type, meaning those Queued or waiting to retry after an error.
    ''' </summary>
    Public Function GetTypeItemCountFromQueue(ByVal iType As Integer) As Integer
        Return Me.oTableQueue.Select("Type=" & iType & " AND Status=" & iQueueStatus.Queued).Length + _
        Me.oTableQueue.Select("Type=" & iType & " AND Status=" & iQueueStatus.Error).Length
    End Function

    ''' <summary>
    ''' Rebinds the grid through a new BindingSource and shows only FileShort, TypeName, StatusName
    ''' and Time, sorted by Rank. Time is moved to display position 2. Setting bConfigured marks the
    ''' grid as prepared.
    ''' </summary>
    Public Sub PrintQueueToGrid()
        gridQueue.DataSource = Nothing
        Dim tmpDataSource As New BindingSource
        tmpDataSource.DataSource = Me.oTableQueue
        gridQueue.DataSource = tmpDataSource
        gridQueue.AutoGenerateColumns = True
        gridQueue.Columns(0).Visible = False
        gridQueue.Columns(1).Visible = True
        gridQueue.Columns(2).Visible = False
        gridQueue.Columns(3).Visible = False
        gridQueue.Columns(4).Visible = True
        gridQueue.Columns(5).Visible = False
        gridQueue.Columns(6).Visible = True
        gridQueue.Columns(7).Visible = False
        gridQueue.Columns(8).Visible = False
        gridQueue.Columns(9).Visible = False
        gridQueue.Columns(10).Visible = False
        gridQueue.Columns(11).Visible = True
        gridQueue.Sort(gridQueue.Columns(7), System.ComponentModel.ListSortDirection.Ascending)
        gridQueue.Columns(1).HeaderText = "File"
        gridQueue.Columns(1).Width = 680
        gridQueue.Columns(4).HeaderText = "Type"
        gridQueue.Columns(4).Width = 70
        gridQueue.Columns(6).HeaderText = "Status"
        gridQueue.Columns(6).Width = 130
        gridQueue.Columns(11).HeaderText = "Time"
        gridQueue.Columns(11).Width = 50
        gridQueue.Columns(11).DisplayIndex = 2
        gridQueue.EditMode = DataGridViewEditMode.EditProgrammatically
        gridQueue.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        gridQueue.AllowUserToOrderColumns = False
        Me.bConfigured = True
    End Sub

    ''' <summary>
    ''' Does nothing unless HasBattleResultsEnabled. A dossier result URL containing "/player/"
    ''' becomes the quick-summary link, with "/player/" turned into "/quick/" and "/silver"
    ''' appended.
    ''' </summary>
    Public Sub ParseQuickResult(sResult As String, oRow As DataRow)
        ' Check for Backend Quick Summary Button

        If HasBattleResultsEnabled() Then


            If CInt(oRow.Item("Type")) = iQueueTypes.Dossier Then
                If sResult.Contains("/player/") Then
                    Me.sPAQuick = sResult.Replace("/player/", "/quick/")

                    Me.sPAQuick = Me.sPAQuick + "/silver"
                    Me.btnQuickSummary.Enabled = True
                End If
            End If

            If Not Me.SummaryShown Then
                ' Launches the summary at most once while SummaryShown stays False, and only when
                ' the LaunchQuickSummary registry value converts to True. It uses whatever
                ' sPAQuick holds from the last dossier result.
                If (CInt(oRow.Item("Type")) = iQueueTypes.BattleResult Or CInt(oRow.Item("Type")) = iQueueTypes.Dossier) AndAlso CType(cRegistry.MyITGet("LaunchQuickSummary"), Boolean) Then

                    CallSummary(Me.sPAQuick)

                    Me.SummaryShown = True
                End If
            End If
        End If
    End Sub

#End Region

End Class
