' Finds the player's dossier cache file, battle-result folders and replay files on disk, and feeds
' replays into the upload queue. Dossier file names are Base32-encoded "server;user" strings.
' GetNameFromDossier decodes them into a two-element array, and the realm, username,
' folder-matching and table-filling methods all build on that result. GetDossierFile caches
' matching files in oTableDossiers, rescans when the table is empty or more than a minute old, and
' returns the newest file. GetBattleResultsFolder and GetReplaysFolder return Nothing when it
' finds none, and FillReplaysQueue stops early in that case.
Imports System.IO
Imports Microsoft.Win32
Imports System.Text

Partial Public Class ActiveDossierUploader
    Inherits System.Windows.Forms.Form

#Region "BattleResultsFunctions"
    ''' <summary>
    ''' Returns True when any of the first 10 bytes is non-zero. Files shorter than 10 bytes return
    ''' False without being opened. A read error is swallowed and leaves the result False.
    ''' </summary>
    Public Function CheckForNulledBattleResultFile(ByVal oFile As FileInfo) As Boolean
        If oFile.Length < 10 Then
            AddToLog("CheckForNulledBattleResult: " & oFile.Name & ": File is ZERO", True)
            Return False
        End If


        Dim oFs As FileStream
        Dim oRead As BinaryReader
        ' Opening happens outside the Try, so an exception from a missing or locked file reaches
        ' the caller instead of producing False.
        oFs = New FileStream(oFile.FullName, FileMode.Open, FileAccess.Read)
        oRead = New BinaryReader(oFs)

        Dim bNotNulled As Boolean = False

        Try
            Dim bBuff As Byte() = oRead.ReadBytes(10)
            For Each b As Byte In bBuff
                If b > 0 Then
                    bNotNulled = True
                End If
            Next
        Catch ex As Exception
        End Try


        oRead.Close()
        oFs.Close()

        AddToLog("CheckForNulledBattleResult: " & oFile.Name & ": " & IIf(bNotNulled = True, "File is NOT NULLED", "NULL!"), True)

        Return bNotNulled
    End Function

    ''' <summary>
    ''' Returns {"?","?"} for a blank name or for decoded text without ";". GetBattleResultsFolder
    ''' compares element 0 against the dossier's user name.
    ''' </summary>
    Public Function GetNameFromBattleResultsFolder(ByVal sFolder As String) As String()
        Dim sReturn() As String = "?;?".Split(";")

        If sFolder.Trim.Length = 0 Then
            Return sReturn
        End If

        ' Decodes the Base32 folder name and passes it through ByteArrayToTextString and
        ' TextStringToByteArray. The resulting bytes are read as UTF-8, the same path
        ' GetNameFromDossier uses for the user field when bEncode is set.
        Dim sFile As String = System.Text.Encoding.UTF8.GetString(TextStringToByteArray(ByteArrayToTextString(Base32.FromBase32String(sFolder))))
        If sFile.Contains(";") Then
            sReturn = sFile.Split(";")
        End If

        Return sReturn



    End Function

    ''' <summary>
    ''' Returns Nothing when no dossier file resolves or the battle_results folder is absent.
    ''' Returns an empty dictionary when battle results are disabled. Otherwise returns every
    ''' battle_results subfolder whose decoded first field equals the dossier's user, with the full
    ''' path as both key and value.
    ''' </summary>
    Public Function GetBattleResultsFolder() As Dictionary(Of String, String)

        If GetDossierFile() Is Nothing Then
            Return Nothing
        End If

        If GetDossierFile.Exists = False Then
            Return Nothing
        End If

        Dim oDic As New Dictionary(Of String, String)

        If HasBattleResultsEnabled() = False Then
            Return oDic
        End If

        ' Element 1 of the decoded dossier name is the user. It is matched against element 0 of
        ' each decoded folder name.
        Dim oUserData() As String = GetNameFromDossier(GetDossierFile.Name, False, True)

        Dim sBaseDir As String = Environ("APPDATA") & "\Wargaming.net\WorldOfTanks\" & "battle_results"
        Dim sUserTarget As String = oUserData(1) & ";"

        If (Not Directory.Exists(sBaseDir)) Then Return Nothing

        For Each sD As String In Directory.GetDirectories(sBaseDir)
            Dim oDi As New DirectoryInfo(sD)
            Dim sUser As String = GetNameFromBattleResultsFolder(oDi.Name)(0) & ";"

            AddToLog("Checking Folder to Battleresults 1: " & sUserTarget, True)
            AddToLog("Checking Folder to Battleresults 2: " & sUser, True)

            If sUserTarget = sUser Then

                If Not oDic.ContainsValue(sD) Then
                    oDic.Add(sD, sD)
                    AddToLog("Adding Folder to Battleresults: " & sD, True)
                End If

            End If
        Next

        Return oDic

    End Function
#End Region


#Region "MultiLineStringsReplace"
    ''' <summary>
    ''' Normalizes a dossier file name. It strips ".dat" and decodes non-"login" names to
    ''' "server;user". It then rewrites known regional login-host variants onto a single master host
    ''' and re-encodes the result as uppercase Base32 plus ".dat". Names containing ".kr" or ".cn"
    ''' skip this and come back as the untouched original input, including any whitespace and
    ''' ".dat".
    ''' </summary>
    Public Function FilterLogins(ByVal sFile As String) As String
        Dim sFileOld As String = sFile

        sFile = sFile.Trim
        sFile = sFile.Replace(".dat", String.Empty)

        ' Text already starting with "login" is treated as plain "server;user". Anything else is
        ' assumed to be an encoded name and is decoded first.
        If sFile.StartsWith("login") = False Then
            Dim sU() As String = GetNameFromDossier(sFile, False, True)
            sFile = sU(0) & ";" & sU(1)
        End If


        Dim sFileKnown As String = sFile

        If sFile.Contains(".kr") Or sFile.Contains(".cn") Then
            Return sFileOld
        End If

        ' A port suffix survives the mapping, so "login.p2.worldoftanks.com:20014;user" becomes
        ' "login-master.worldoftanks.com:20014;user".
        sFile = sFile.Replace("login.p1-master.worldoftanks.com", "login-master.worldoftanks.com")
        sFile = sFile.Replace("login.p1.worldoftanks.com", "login-master.worldoftanks.com")
        sFile = sFile.Replace("login.p2-master.worldoftanks.com", "login-master.worldoftanks.com")
        sFile = sFile.Replace("login.p2.worldoftanks.com", "login-master.worldoftanks.com")
        sFile = sFile.Replace("login.p3-master.worldoftanks.com", "login-master.worldoftanks.com")
        sFile = sFile.Replace("login.p3.worldoftanks.com", "login-master.worldoftanks.com")
        sFile = sFile.Replace("login.p4.worldoftanks.com", "login-master.worldoftanks.com")
        sFile = sFile.Replace("login.p5.worldoftanks.com", "login-master.worldoftanks.com")

        sFile = sFile.Replace("login-p1-master.worldoftanks.com", "login-master.worldoftanks.com")
        sFile = sFile.Replace("login-p1.worldoftanks.com", "login-master.worldoftanks.com")
        sFile = sFile.Replace("login-p2-master.worldoftanks.com", "login-master.worldoftanks.com")
        sFile = sFile.Replace("login-p2.worldoftanks.com", "login-master.worldoftanks.com")
        sFile = sFile.Replace("login-p3-master.worldoftanks.com", "login-master.worldoftanks.com")
        sFile = sFile.Replace("login-p3.worldoftanks.com", "login-master.worldoftanks.com")
        sFile = sFile.Replace("login-p4.worldoftanks.com", "login-master.worldoftanks.com")
        sFile = sFile.Replace("login-p5.worldoftanks.com", "login-master.worldoftanks.com")


        sFile = sFile.Replace("login.p1-master.worldoftanks.eu", "login-master.worldoftanks.eu")
        sFile = sFile.Replace("login.p1.worldoftanks.eu", "login-master.worldoftanks.eu")
        sFile = sFile.Replace("login.p2-master.worldoftanks.eu", "login-master.worldoftanks.eu")
        sFile = sFile.Replace("login.p2.worldoftanks.eu", "login-master.worldoftanks.eu")
        sFile = sFile.Replace("login.p3-master.worldoftanks.eu", "login-master.worldoftanks.eu")
        sFile = sFile.Replace("login.p3.worldoftanks.eu", "login-master.worldoftanks.eu")
        sFile = sFile.Replace("login.p4.worldoftanks.eu", "login-master.worldoftanks.eu")
        sFile = sFile.Replace("login.p5.worldoftanks.eu", "login-master.worldoftanks.eu")

        ' Runs before the generic p-number collapse below. For example,
        ' "login.p3.worldoftanks.asia" becomes "login.p3.worldoftanks-sea.com" here and then
        ' "login.p1.worldoftanks-sea.com".
        sFile = sFile.Replace("worldoftanks.asia", "worldoftanks-sea.com")

        ' Hosts not rewritten to a master host above still have their pN number collapsed to p1.
        ' Because hosts listed above were already rewritten, these lines only touch the remaining
        ' ones.
        sFile = sFile.Replace("login.p2", "login.p1")
        sFile = sFile.Replace("login.p3", "login.p1")
        sFile = sFile.Replace("login.p4", "login.p1")
        sFile = sFile.Replace("login.p5", "login.p1")
        sFile = sFile.Replace("login.p6", "login.p1")
        sFile = sFile.Replace("login.p7", "login.p1")
        sFile = sFile.Replace("login.p8", "login.p1")
        sFile = sFile.Replace("login.p9", "login.p1")


        ' The label is only ever shown here and never hidden. Once any name is remapped it stays
        ' visible.
        If sFile <> sFileKnown Then
            lblRedirect.Visible = True
            lblRedirect.ToolTipText = "Profile merger is active for your dossier file."
            lblRedirect.Text = "Profile merger activated"
        End If

        ' The uppercasing and ".dat" suffix make the result look like a dossier file name, so
        ' GetNameFromDossier can decode it again.
        sFile = Base32.ToBase32String(System.Text.Encoding.Convert(Encoding.UTF8, Encoding.UTF8, TextStringToByteArray(sFile)), True)
        sFile = sFile.ToUpper & ".dat"


        Return sFile
    End Function

    ''' <summary>
    ''' Clearing both rows and columns means every FillDossierTable call starts from an empty table
    ''' with exactly these four columns.
    ''' </summary>
    Public Sub InitDossierTable()
        oTableDossiers.Clear()
        oTableDossiers.Columns.Clear()

        oTableDossiers.Columns.Add("File", Type.GetType("System.String"), "")
        oTableDossiers.Columns.Add("Account", Type.GetType("System.String"), "")
        oTableDossiers.Columns.Add("Server", Type.GetType("System.String"), "")
        ' LastChange must stay a DateTime so the "LastChange DESC" sort in GetDossierFile orders
        ' by time, not text.
        oTableDossiers.Columns.Add("LastChange", Type.GetType("System.DateTime"), "")
    End Sub

    ''' <summary>
    ''' Loads every non-nulled "*.dat" file in sDossierPath whose decoded user equals sUser and
    ''' whose GetServerRealm result equals sRealm. Each row holds the full path, user, realm and
    ''' last write time.
    ''' </summary>
    Public Sub FillDossierTable(ByVal sUser As String, ByVal sRealm As String)

        InitDossierTable()

        ' Returning here leaves the update time unchanged, so the next GetDossierFile call scans
        ' again.
        If Directory.Exists(sDossierPath) = False Then
            AddToLog("Error: Dossier cache path " & sDossierPath & " does not exist!", False)
            Return
        End If

        Dim oDir As New DirectoryInfo(sDossierPath)

        For Each fFile As FileInfo In oDir.GetFiles("*.dat")
            If CheckForNulledDossierFile(fFile) = True Then
                Dim oFileData() As String = GetNameFromDossier(fFile.Name, False, True)
                ' For example, server "login-master.worldoftanks.eu:20016" yields
                ' "worldoftanks.eu", so the stored DossierRealm must be in that form for a file to
                ' match.
                Dim sServerRealm As String = GetServerRealm(oFileData(0))

                If oFileData(1) = sUser And sServerRealm = sRealm Then
                    AddToLog("Fill Dossier Table: " & fFile.Name & " - " & fFile.LastWriteTime, True)
                    oTableDossiers.LoadDataRow(New Object() {fFile.FullName, sUser, sRealm, fFile.LastWriteTime}, True)
                End If
            End If

        Next

        ' Stamped only after a successful scan. GetDossierFile uses this value to decide when to
        ' rescan.
        oLastDossierTableUpdate = DateTime.Now
    End Sub

    ''' <summary>
    ''' Builds "user.server". The server comes from the FilterLogins-normalized sFile with its port
    ''' removed. The user comes from the newest file GetDossierFile returns.
    ''' </summary>
    Public Function GetFullNameFromDossier(ByVal sFile As String)

        sFile = FilterLogins(sFile)

        Dim sRealm As String = GetNameFromDossier(sFile, True, True)(0)

        ' Cuts at the last ":", so "login-master.worldoftanks.eu:20016" becomes
        ' "login-master.worldoftanks.eu".
        If sRealm.Contains(":") Then
            sRealm = sRealm.Substring(0, sRealm.LastIndexOf(":"))
        End If

        Return GetNameFromDossier(GetDossierFile.Name, True, True)(1) & "." & sRealm
    End Function

    ''' <summary>
    ''' Keeps the text from the first "worldoftanks" onward, then drops the port. For example,
    ''' "login-master.worldoftanks.eu:20016" gives "worldoftanks.eu:20016", then "worldoftanks.eu".
    ''' Servers without that substring only lose the port.
    ''' </summary>
    Public Function GetServerRealm(ByVal sServer As String) As String
        sServer = sServer.Trim()

        If sServer.Contains("worldoftanks") Then
            sServer = sServer.Substring(sServer.IndexOf("worldoftanks"))
        End If

        If sServer.Contains(":") Then
            sServer = sServer.Substring(0, sServer.IndexOf(":"))
        End If

        Return sServer
    End Function

    ''' <summary>
    ''' Blank registry values become "unknown", so the result always has the "user.realm" shape.
    ''' </summary>
    Public Function GetUserRealmStringFromRegistry() As String
        Dim sUserName As String = cRegistry.MyITGet("DossierUser")
        Dim sRealm As String = cRegistry.MyITGet("DossierRealm")

        If sUserName.Trim.Length = 0 Then
            sUserName = "unknown"
        End If

        If sRealm.Trim.Length = 0 Then
            sRealm = "unknown"
        End If

        Return String.Format("{0}.{1}", sUserName, sRealm)
    End Function

    ''' <summary>
    ''' Rescans when the table is empty or the last fill is more than a minute old. If still empty,
    ''' it shows the Configuration dialog modally and rescans once. If still empty after that, it
    ''' calls ExitNoDossier, clears bDossier and returns Nothing.
    ''' </summary>
    Public Function GetDossierFile() As FileInfo

        If oTableDossiers.Rows.Count = 0 Or oLastDossierTableUpdate < DateTime.Now.AddMinutes(-1) Then
            FillDossierTable(cRegistry.MyITGet("DossierUser"), cRegistry.MyITGet("DossierRealm"))
        End If

        If oTableDossiers.Rows.Count = 0 Then
            My.Forms.Configuration.ShowDialog()
            FillDossierTable(cRegistry.MyITGet("DossierUser"), cRegistry.MyITGet("DossierRealm"))
        End If

        If oTableDossiers.Rows.Count = 0 Then
            ExitNoDossier()
            bDossier = False
            Return Nothing
        End If

        ' Picks the row with the latest LastChange, i.e. the most recently written matching
        ' dossier file.
        Dim sFile As String = oTableDossiers.Select("", "LastChange DESC")(0)("File").ToString()

        ' The file can vanish between the scan and this call, because the table may be up to a
        ' minute old.
        If Not File.Exists(sFile) Then
            AddToLog("Error: Cannot find dossier cache file for upload", False)
            bDossier = False
            Return Nothing
        End If

        Return New FileInfo(sFile)
    End Function

    ''' <summary>
    ''' bFilter is False, so the name is decoded as it stands without login-host normalization.
    ''' </summary>
    Public Function getUsername(ByVal sDossier As String)
        Dim sReturn() As String = GetNameFromDossier(sDossier, False, True)
        Return sReturn(1)
    End Function

    ''' <summary>
    ''' An override shorter than two characters or equal to "0" counts as unset. In that case the
    ''' user name comes from the newest dossier file.
    ''' </summary>
    Public Function getUsername()

        Dim sReturn As String = cRegistry.MyITGet("DossierUserOverride").Trim
        If sReturn.Length < 2 Or sReturn = "0" Then
            sReturn = getUsername(GetDossierFile.Name)
        End If
        AddToLog("Using Username: " & sReturn, True)

        Return sReturn
    End Function

    ''' <summary>
    ''' Reduces the realm to its last dot segment and maps "com" to "na". For example, an override
    ''' of "worldoftanks.eu" gives "eu". A dossier server of "login-master.worldoftanks.com:20014"
    ''' gives "com" from the overload below, which becomes "na".
    ''' </summary>
    Public Function getRealm()

        Dim sReturn As String = cRegistry.MyITGet("DossierRealmOverride").Trim
        If sReturn.Length < 2 Or sReturn = "0" Then
            sReturn = getRealm(GetDossierFile.Name)
        End If


        If sReturn.Contains(".") Then
            sReturn = sReturn.Substring(sReturn.LastIndexOf(".") + 1)
        End If

        If sReturn = "com" Then sReturn = "na"

        AddToLog("Using Realm: " & sReturn, True)
        Return sReturn
    End Function

    ''' <summary>
    ''' For example, "login-master.worldoftanks.eu:20016" goes through GetServerRealm to
    ''' "worldoftanks.eu" and then to "eu".
    ''' </summary>
    Public Function getRealm(ByVal sDossier As String)
        Dim sReturn() As String = GetNameFromDossier(sDossier, False, True)
        Dim sServer As String = GetServerRealm(sReturn(0))

        If sServer.Contains(".") Then
            sServer = sServer.Substring(sServer.LastIndexOf(".") + 1)
        End If

        Return sServer
    End Function

    ''' <summary>
    ''' Accepts a path or a bare file name and returns {server, user}. It optionally normalizes the
    ''' name with FilterLogins, strips the extension and any prefix, Base32-decodes the rest and
    ''' splits it on ";". A failed decode is logged and the undecoded text is kept, which then
    ''' usually yields {"?","?"}.
    ''' </summary>
    Public Function GetNameFromDossier(ByVal sDossier As String, ByVal bFilter As Boolean, ByVal bEncode As Boolean) As String()

        Dim sReturn() As String = "?;?".Split(";")

        If sDossier.Trim.Length = 0 Then
            Return sReturn
        End If

        Dim f As New FileInfo(sDossier)

        Dim sFile As String = f.Name.Trim

        If bFilter = True Then
            sFile = FilterLogins(sFile)
        End If

        ' String.Replace removes every occurrence of the extension text, not only the trailing
        ' one.
        If f.Extension.Trim.Length > 0 Then
            sFile = sFile.Replace(f.Extension, String.Empty).Trim
        End If

        If sFile.ToLower.EndsWith(".dat") Then
            sFile = sFile.Replace(".dat", String.Empty).Trim
        End If


        ' Drops a 13-character prefix beginning with "20" plus its underscore. For example,
        ' "2015012312345_ABCD" becomes "ABCD".
        If sFile.StartsWith("20") And sFile.Length > 14 Then
            If (sFile.Substring(13, 1) = "_") Then
                sFile = sFile.Substring(14)
            End If
        End If

        Try
            sFile = ByteArrayToTextString(Base32.FromBase32String(sFile))
        Catch ex As Exception
            AddToLog("GetNameFromDossier Error: " & ex.Message, True)
        End Try

        If sFile.Contains(";") Then
            sReturn = sFile.Split(";")
        End If

        ' Index 1 always exists here, because both the default array and any split of text
        ' containing ";" have at least two elements.
        If bEncode = True Then
            sReturn(1) = System.Text.Encoding.UTF8.GetString(TextStringToByteArray(sReturn(1)))
        End If

        ' The "sample_player" user always gets this fixed server, whatever the file name says.
        If sReturn(1) = "sample_player" Then
            sReturn(0) = "login-master.worldoftanks.eu:20016"
        End If

        Return sReturn
    End Function

    ''' <summary>
    ''' Trims first. Names of 103 characters or fewer come back trimmed but otherwise unchanged.
    ''' </summary>
    Public Function GetShortDossierName(ByVal sDossier As String) As String
        sDossier = sDossier.Trim()

        If sDossier.Length > 103 Then
            ' Names over 103 characters become the first 10, "..." and the last 90, so a
            ' 120-character name comes back as 103 characters.
            sDossier = String.Format("{0}...{1}", sDossier.Substring(0, 10), sDossier.Substring(sDossier.Length - 90))
        End If

        Return sDossier
    End Function
#End Region


#Region "BattleResultsRetrieverMainApp"
    ''' <summary>
    ''' Asks ModInstaller.GI for the "BRR" mod status and mirrors it to the Mod_BRR registry value
    ''' as "1" or "0". It also sets lblModBRR's tooltip and colour to match. The active tooltip
    ''' includes the Version_BRR registry value.
    ''' </summary>
    Public Function HasBRREnabled() As Boolean

        Dim bStatus As Boolean = ModInstaller.GI.GetModStatus("BRR")
        AddToLog("DEBUG: BRR Status: " & bStatus, True)

        If bStatus = True Then
            cRegistry.MyITSet("Mod_BRR", "1")

            lblModBRR.ToolTipText = $"Battle Results Retriever v{cRegistry.MyITGet("Version_BRR")} is activated. Click here to uninstall it."
            lblModBRR.ForeColor = Color.Green
            Return True
        Else
            cRegistry.MyITSet("Mod_BRR", "0")
            lblModBRR.ToolTipText = $"Battle Results Retriever can be used to retrieve missed Battle Results. Click here to install it."
            lblModBRR.ForeColor = Color.Red
            Return False
        End If


    End Function
#End Region


#Region "ReplayFunctions"
    ''' <summary>
    ''' Scans the replay folders and queues each "201*.wotreplay" file that has not been sent. The
    ''' file must have been written within the last 21 days but at least 15 minutes ago, be at most
    ''' 2,000,000 bytes and pass IsValidReplay. It then queues unsent files from the offline backup
    ''' folders.
    ''' </summary>
    Public Sub FillReplaysQueue()

        AddToLog("DEBUG FILL RPQ", True)

        Dim oDic As Dictionary(Of String, Integer) = GetReplaysFolder()

        ' Nothing means no dossier file was found. In that case the offline backup folders below
        ' are not scanned either.
        If oDic Is Nothing Then Return

        ' HasWoWSReplaysEnabled returns False, so this dictionary is empty and adds no folders.
        Dim oDicWoWS As Dictionary(Of String, Integer) = GetWoWSReplaysFolder()
        For Each oItem As KeyValuePair(Of String, Integer) In oDicWoWS
            oDic.Add(oItem.Key, oItem.Value)
        Next

        ' The dictionary value is the queue type passed to AddToQueue: Replay for WoT replays,
        ' ReplayWoWS for WoWS replays.
        For Each oItem As KeyValuePair(Of String, Integer) In oDic
            If Not Directory.Exists(oItem.Key) Then
                AddToLog("Error: Cannot find Replay Folder: " & oItem.Key, False)
                Continue For
            End If

            Dim oDir As New DirectoryInfo(oItem.Key)


            ' Every folder, whatever its queue type, is scanned with the same "201*.wotreplay"
            ' pattern.
            For Each fFile As FileInfo In oDir.GetFiles("201*.wotreplay")

                ' The sent-check key hashes the name plus the default string form of
                ' LastWriteTime. A file rewritten with a new timestamp therefore counts as unsent
                ' again.
                Dim sFilemd5 As String = md5(fFile.Name & fFile.LastWriteTime).ToUpper()

                If HasFileBeenSent(sFilemd5) Then Continue For

                If fFile.LastWriteTime < DateTime.Now.AddDays(-21) Then Continue For

                ' On a 12:00 scan, a file written at 11:50 is skipped and picked up on a later
                ' scan once it is 15 minutes old.
                If fFile.LastWriteTime <= DateTime.Now.AddMinutes(-15) Then

                    If fFile.Length > 2000000 Then
                        AddToLog("Skipping because too big: " & fFile.Name & " (" & fFile.Length & ")", True)
                        Continue For
                    End If

                    If IsValidReplay(fFile, False) = True Then
                        AddToQueue(oItem.Value, fFile.FullName, False)
                    End If
                End If

            Next


        Next

        ' Backup files bypass the age and size limits. Invalid ones are deleted rather than left
        ' for the next scan.
        If Directory.Exists(LocalCachePath & "\OfflineBackup\Replay") Then
            For Each fFile As FileInfo In New DirectoryInfo(LocalCachePath & "\OfflineBackup\Replay").GetFiles("*.wotreplay")
                Dim sFilemd5 As String = md5(fFile.Name & fFile.LastWriteTime).ToUpper()

                If HasFileBeenSent(sFilemd5) Then Continue For

                If IsValidReplay(fFile, False) = True Then
                    AddToQueue(iQueueTypes.Replay, fFile.FullName, False)
                Else
                    DeleteFile(fFile.FullName)
                End If

            Next
        End If


        If Directory.Exists(LocalCachePath & "\OfflineBackup\WoWSReplay") Then
            For Each fFile As FileInfo In New DirectoryInfo(LocalCachePath & "\OfflineBackup\WoWSReplay").GetFiles("*.wowsreplay")
                Dim sFilemd5 As String = md5(fFile.Name & fFile.LastWriteTime).ToUpper()

                If HasFileBeenSent(sFilemd5) Then Continue For

                If IsValidReplay(fFile, False) = True Then
                    AddToQueue(iQueueTypes.ReplayWoWS, fFile.FullName, False)
                Else
                    DeleteFile(fFile.FullName)
                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' A missing key or value, or one that cannot convert to Integer, lands on -1. That is
    ''' persisted as "1" and treated as enabled. Only the value 1 returns True.
    ''' </summary>
    Public Function HasReplaysWoTReplaysOrgEnabled() As Boolean
        Dim iReplayOrg As Integer = 0
        Try
            iReplayOrg = Registry.CurrentUser.OpenSubKey("Software\ActiveDossierUploader", False).GetValue("EnableReplaysWoTReplaysOrg", -1)
        Catch ex As Exception
            iReplayOrg = -1
        End Try

        If iReplayOrg = -1 Then
            cRegistry.MyITSet("EnableReplaysWoTReplaysOrg", "1")
            iReplayOrg = 1
        End If

        If iReplayOrg = 1 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Opens a multi-select dialog starting in the first existing replay folder. It queues each
    ''' chosen file as a Replay, then starts FillAndUploadQueues with the ReplayManually source.
    ''' </summary>
    Private Sub btnUploadReplay_Click(sender As Object, e As EventArgs) Handles btnUploadReplay.Click

        Dim ofD As New OpenFileDialog
        ofD.Filter = "WoT Replays (*.wotreplay)|*.wotreplay"

        ' GetReplaysFolder resolves the dossier file first, so this can trigger a rescan or the
        ' Configuration dialog.
        Dim oDic As Dictionary(Of String, Integer) = GetReplaysFolder()

        If oDic IsNot Nothing Then
            For Each oItem As KeyValuePair(Of String, Integer) In oDic
                If Directory.Exists(oItem.Key) Then
                    ofD.InitialDirectory = oItem.Key
                    Exit For
                End If
            Next
        End If

        ofD.CheckFileExists = True
        ofD.CheckPathExists = True
        ofD.DefaultExt = "wotreplay"
        ofD.Multiselect = True

        If ofD.ShowDialog() <> DialogResult.OK Then Exit Sub

        For Each sFile In ofD.FileNames
            ' A missing file or "temp.wotreplay" is skipped, and the rest of the selection is
            ' queued.
            If Not File.Exists(sFile) Then Continue For
            If sFile.Contains("temp.wotreplay") Then Continue For

            AddToQueue(iQueueTypes.Replay, sFile, True)
        Next

        FillAndUploadQueues(iSources.ReplayManually, False, False)
    End Sub

    ''' <summary>
    ''' Returns Nothing without a dossier file, and an empty dictionary when replays are disabled or
    ''' ReplayDirectory does not exist. Otherwise returns that one folder mapped to the Replay queue
    ''' type. Each GetDossierFile call here may rescan the dossier folder.
    ''' </summary>
    Public Function GetReplaysFolder() As Dictionary(Of String, Integer)

        Dim oDic As New Dictionary(Of String, Integer)

        If GetDossierFile() Is Nothing Then
            Return Nothing
        End If

        If GetDossierFile.Exists = False Then
            Return Nothing
        End If

        If HasReplaysEnabled() = False Then
            Return oDic
        End If

        Dim sReplayDirectory As String = cRegistry.MyITGet("ReplayDirectory")

        If Not Directory.Exists(sReplayDirectory) Then
            Return oDic
        End If

        oDic.Add(sReplayDirectory, iQueueTypes.Replay)

        Return oDic
    End Function

    Public Function GetWoWSReplaysFolder() As Dictionary(Of String, Integer)

        Dim oDic As New Dictionary(Of String, Integer)

        If HasWoWSReplaysEnabled() = False Then
            Return oDic
        End If

        Dim sReplayDirectory As String = cRegistry.MyITGet("WoWSReplayDirectory")

        If Not Directory.Exists(sReplayDirectory) Then
            Return oDic
        End If

        oDic.Add(sReplayDirectory, iQueueTypes.ReplayWoWS)

        Return oDic
    End Function

    ''' <summary>
    ''' True only when both EnableReplays and EnableBattleResults equal 1. A missing EnableReplays
    ''' is persisted as "0", while a missing EnableBattleResults stays -1 without being written. A
    ''' missing key makes oKS Nothing, and the resulting exception sets both values to -1.
    ''' </summary>
    Public Function HasReplaysEnabled() As Boolean
        Dim iReplay As Integer = 0
        Dim iReplayBattleResult As Integer = 0

        Try
            Dim oKS As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\ActiveDossierUploader", False)
            iReplay = oKS.GetValue("EnableReplays", -1)
            iReplayBattleResult = oKS.GetValue("EnableBattleResults", -1)
            oKS.Close()
        Catch ex As Exception
            iReplay = -1
            iReplayBattleResult = -1
        End Try

        If iReplay = -1 Then
            cRegistry.MyITSet("EnableReplays", "0")
            iReplay = 0
        End If

        If iReplay = 1 And iReplayBattleResult = 1 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Always False, so GetWoWSReplaysFolder always returns an empty dictionary.
    ''' </summary>
    Public Function HasWoWSReplaysEnabled() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Skips an 8-byte header, reads an Int32 length and that many bytes as text. The replay is
    ''' valid when that text contains "clientVersionFromXml". With bCheckBR, the next two
    ''' length-prefixed blocks must also be non-empty after trimming.
    ''' </summary>
    Public Function IsValidReplay(ByVal oFile As FileInfo, ByVal bCheckBR As Boolean) As Boolean

        If Not File.Exists(oFile.FullName) Then Return False

        Dim bReturn As Boolean = False


        Dim oFs As FileStream = Nothing
        Dim oRead As BinaryReader = Nothing
        Try
            oFs = New FileStream(oFile.FullName, FileMode.Open, FileAccess.Read)
            oRead = New BinaryReader(oFs)

            oRead.ReadInt64()
            Dim iLen As Integer = oRead.ReadInt32
            ' ReadBytes returns fewer bytes when the file is shorter than iLen. A negative length,
            ' or a file ending before an Int32, throws into the Catch and yields False.
            Dim bBuff As Byte() = oRead.ReadBytes(iLen)

            Dim sVal As String = ByteArrayToTextString(bBuff).Trim

            If sVal.Length > 0 Then
                If sVal.Contains("clientVersionFromXml") Then
                    If bCheckBR = False Then
                        bReturn = True
                    Else
                        iLen = oRead.ReadInt32
                        bBuff = oRead.ReadBytes(iLen)
                        sVal = ByteArrayToTextString(bBuff).Trim

                        If sVal.Length > 0 Then

                            iLen = oRead.ReadInt32
                            bBuff = oRead.ReadBytes(iLen)
                            sVal = ByteArrayToTextString(bBuff).Trim

                            If sVal.Length > 0 Then
                                bReturn = True
                            End If
                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            AddToLog("Error while opening Replay: " & oFile.Name, True)
            bReturn = False
        End Try

        ' Runs on every path, because the Catch swallows all read errors.
        If oRead IsNot Nothing Then oRead.Close()
        If oFs IsNot Nothing Then
            oFs.Close()

            oFs.Dispose()
        End If

        If Not bReturn Then
            AddToLog("Replay is not valid: " & oFile.Name & " " & bReturn, True)
        End If

        Return bReturn
    End Function
#End Region

End Class
