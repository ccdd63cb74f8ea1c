Imports Active_Dossier_Uploader.Tests.Harness
Imports Q = Active_Dossier_Uploader.ActiveDossierUploader.iQueueStatus

''' <summary>
''' One test for each job of the program (numbers as in the jobs list), then the rules the jobs
''' rest on. Each test drives the program's own form as a user reaches it.
''' </summary>
Public Class JobTests
    ''' <summary>
    ''' The battle result file that Fresh copies in with the game data. Job04 compares the uploaded
    ''' bytes with it and Job09 compares the backup copy with it, so it must match the file Fresh
    ''' lays out.
    ''' </summary>
    Private Shared ReadOnly sBattleResult As String = Path.Combine(sGame, "Wargaming.net", "WorldOfTanks", "battle_results", "KRSXG5CQNRQXSZLSHNSXK", "1234567.dat")

    ''' <summary>
    ''' Returns the first queue row whose Type column equals iType. The tests read type 1 after a
    ''' dossier upload, type 2 for the battle result and type 4 for an ATS file. First throws when
    ''' no row of that type is queued, so a test fails here rather than on a later null.
    ''' </summary>
    Private Shared Function RowOf(ByVal iType As Integer) As DataRow
        Return QueueRows().First(Function(r) CInt(r("Type")) = iType)
    End Function

    ''' <summary>
    ''' Lists every file under the cache's OfflineBackup folder, subfolders included. A missing
    ''' folder gives an empty array, so Assert.Empty holds both before any backup exists and after
    ''' the folder is gone.
    ''' </summary>
    Private Shared Function OfflineFiles() As String()
        Dim sDir As String = Path.Combine(sCache, "OfflineBackup")
        If Not Directory.Exists(sDir) Then Return New String() {}
        Return Directory.GetFiles(sDir, "*.*", SearchOption.AllDirectories)
    End Function

    ''' <summary>Puts the installed ATS mod in place and one ATS file with sContent.</summary>
    Private Shared Sub ATSInstalledWithFile(ByVal sName As String, ByVal sContent As String)
        ' Job13 expects the ATS label to create and remove this same marker file, so writing it by
        ' hand puts things as they would be after an install.
        Dim sMod As String = Path.Combine(sWoT, "res_mods", "0.9.18", "scripts", "client", "gui", "mods")
        Directory.CreateDirectory(sMod)
        File.WriteAllText(Path.Combine(sMod, "jalvaVex_ATS.txt"), "ATS")
        ' The data file goes in its own jalvaVex folder under the WoT root. Job06 expects its
        ' content to be uploaded verbatim, and Job07 passes an empty string to get it rejected.
        Directory.CreateDirectory(Path.Combine(sWoT, "jalvaVex"))
        File.WriteAllText(Path.Combine(sWoT, "jalvaVex", sName), sContent)
    End Sub

    ''' <summary>Runs the program with sScenario as a child process on fresh settings; returns its folder once it ended.</summary>
    Private Shared Function EndedChild(ByVal sScenario As String) As String
        ' The server runs first, so the http_proxy that StartServer sets is in the environment the
        ' child process inherits.
        StartServer()
        Fresh()
        ' Fresh has just deleted sGame, so Child copies the build into an empty folder each time.
        Dim sDir As String = Path.Combine(sGame, "child")
        ' WaitForExit returns False after two minutes, so a child stuck on an unanswered dialog
        ' fails the test instead of hanging it.
        Assert.True(Child(sScenario, sDir).WaitForExit(120000))
        Return sDir
    End Function

    ''' <summary>
    ''' Clears the selection, then selects every grid row whose third cell holds the row's MD5, so
    ''' the context-menu labels act only on that queue entry.
    ''' </summary>
    Private Shared Sub SelectRow(ByVal oRow As DataRow)
        ADU.gridQueue.ClearSelection()
        For Each oGridRow As DataGridViewRow In ADU.gridQueue.Rows
            If oGridRow.Cells(2).Value.ToString = oRow("MD5").ToString Then oGridRow.Selected = True
        Next
    End Sub

    <Fact>
    Public Sub Job01_03_StartFindsTheAccountsDossierAndUploadsIt()
        ' Start alone, with no click, is expected to find the account's dossier, upload it once
        ' and store the profile address.
        StartServer()
        Fresh()
        Start()
        UI(Sub()
               Assert.True(ADU.Visible)
               Assert.Equal("ONLINE", ADU.lblServerStatus.Text)
               Assert.Equal("Custom Speed", ADU.lblThrottleSpeed.Text)
               Assert.StartsWith("Polling: ", ADU.lblPollingInterval.Text)
               Assert.Equal(sDossier, ADU.GetDossierFile().Name)
           End Sub)
        Dim sFiles() As String = Uploaded("dossier")
        Assert.Single(sFiles)
        ' The test server stores the upload as received, so the stored file must match the
        ' dossier_cache file byte for byte.
        Assert.Equal(File.ReadAllBytes(Path.Combine(sGame, "Wargaming.net", "WorldOfTanks", "dossier_cache", sDossier)), File.ReadAllBytes(sFiles(0)))
        Assert.Equal(Q.Uploaded, CType(RowOf(1)("Status"), Q))
        ' The address holds the realm and player that Fresh stored, so the upload path must also
        ' have saved ProfileURL to the settings.
        Assert.Equal("http://www.uploadservice.example/player/eu/TestPlayer", cRegistry.MyITGet("ProfileURL"))
    End Sub

    <Fact>
    Public Sub Job02_GoOfflineAndOnlineIsKeptInTheRegistry()
        StartServer()
        ' Starts offline from the stored setting. Each btnOffline click must flip both the label
        ' and the stored value, and clicking twice covers both directions.
        Fresh("Offline", "1")
        Start()
        UI(Sub()
               Assert.Equal("OFFLINE (by User)", ADU.lblServerStatus.Text)
               ADU.btnOffline.PerformClick()
               Assert.Equal("ONLINE", ADU.lblServerStatus.Text)
               Assert.Equal("0", cRegistry.MyITGet("Offline"))
               ADU.btnOffline.PerformClick()
               Assert.Equal("OFFLINE (by User)", ADU.lblServerStatus.Text)
               Assert.Equal("1", cRegistry.MyITGet("Offline"))
           End Sub)
    End Sub

    <Fact>
    Public Sub Job04_BattleResultIsUploadedOnceAndRememberedAsSent()
        StartServer()
        Fresh()
        Start()
        ' UI waits for the click to return and the assertions follow at once, so the test relies
        ' on the manual upload finishing inside PerformClick.
        UI(Sub() ADU.btnUploadManually.PerformClick())
        Dim sFiles() As String = Uploaded("battleresult")
        Assert.Single(sFiles)
        Assert.Equal(File.ReadAllBytes(sBattleResult), File.ReadAllBytes(sFiles(0)))
        Assert.Equal(Q.Uploaded, CType(RowOf(2)("Status"), Q))
        Assert.DoesNotContain("Cannot create offline backup", LogText())
        ' A sent file is remembered by its MD5 in UploadedQueue.txt in the cache, which is what
        ' keeps it from being uploaded again.
        Assert.Contains(CStr(RowOf(2)("MD5")), File.ReadAllText(Path.Combine(sCache, "UploadedQueue.txt")))
    End Sub

    <Fact>
    Public Sub Job05_ReplaysOfTheRightAgeAreUploadedAndDeletedWhenAsked()
        StartServer()
        ' Fresh dates every replay an hour back. sNew is then set to now, so only the older replay
        ' has the age to be uploaded and, with DeleteReplays, removed.
        Fresh("EnableReplays", "1", "EnableBattleResults", "1", "DeleteReplays", "1")
        Dim sReplay As String = Path.Combine(sWoT, "replays", "20170101_1200_test.wotreplay")
        Dim sNew As String = Path.Combine(sWoT, "replays", "20170102_1200_new.wotreplay")
        File.Copy(sReplay, sNew)
        File.SetLastWriteTime(sNew, DateTime.Now)
        ' The bytes are read before Start because the program is expected to delete the source
        ' replay after uploading it.
        Dim bReplay() As Byte = File.ReadAllBytes(sReplay)
        Start()
        Dim sFiles() As String = Uploaded("replay")
        Assert.Single(sFiles)
        Assert.Equal(bReplay, File.ReadAllBytes(sFiles(0)))
        Assert.False(File.Exists(sReplay))
        Assert.True(File.Exists(sNew))
    End Sub

    <Fact>
    Public Sub Job06_ATSFilesAreUploaded()
        StartServer()
        ' Stores the version a label install stores (Job13 checks 1.2), next to the hand-placed
        ' mod files.
        Fresh("Version_ATS", "1.2")
        ATSInstalledWithFile("jalvaVex_garage.json", "{""tanks"": []}")
        Start()
        Dim sFiles() As String = Uploaded("ats")
        Assert.Single(sFiles)
        Assert.Equal("{""tanks"": []}", File.ReadAllText(sFiles(0)))
    End Sub

    <Fact>
    Public Sub Job07_BadTokenAndRejectedFileLeaveTheRowInError()
        ' The server demands "secret" while the program sends "wrong-token", so the dossier is
        ' refused once and its row is left in Error with ErrorCount 1. The Finally block restarts
        ' the server without a token even when an assertion throws, since StartServer restarts
        ' only when the token differs.
        StartServer("secret")
        Try
            Fresh("Token", "wrong-token")
            Start()
            Assert.Empty(Uploaded("dossier"))
            Assert.Equal(Q.Error, CType(RowOf(1)("Status"), Q))
            Assert.Equal(1, CInt(RowOf(1)("ErrorCount")))
        Finally
            StartServer()
        End Try
        ' Second half: an empty ATS file is expected to be refused, with the reason in the log and
        ' row type 4 left in Error.
        Fresh("Version_ATS", "1.2")
        ATSInstalledWithFile("jalvaVex_empty.json", "")
        Start()
        Assert.Equal(Q.Error, CType(RowOf(4)("Status"), Q))
        Assert.Contains("Cannot upload faile, reason: Empty file", LogText())
    End Sub

    <Fact>
    Public Sub Job08_OfflineCacheIsUploadedWhenOnlineAgainThenRemoved()
        StartServer()
        ' While offline nothing is sent, and the dossier is kept in OfflineBackup under a name
        ' ending in "_" plus its own name. Going online must send both queued files and empty the
        ' backup.
        Fresh("Offline", "1")
        Start()
        Assert.Empty(Uploaded("dossier"))
        Assert.Contains(OfflineFiles(), Function(s) s.EndsWith("_" & sDossier))
        UI(Sub() ADU.btnOffline.PerformClick())
        Assert.Single(Uploaded("dossier"))
        Assert.Single(Uploaded("battleresult"))
        Assert.Empty(OfflineFiles())
        ' A queued file that is gone by then is marked NotFound and not uploaded.
        Fresh("Offline", "1")
        Start()
        ' The File column holds the source path. Deleting it before going online must make the
        ' upload skip the row and mark it NotFound.
        File.Delete(CStr(RowOf(2)("File")))
        UI(Sub() ADU.btnOffline.PerformClick())
        Assert.Equal(Q.NotFound, CType(RowOf(2)("Status"), Q))
        Assert.Empty(Uploaded("battleresult"))
    End Sub

    <Fact>
    Public Sub Job09_ConfigurationBackupCopiesQueuedBattleResults()
        StartServer()
        Dim sBackup As String = Path.Combine(sGame, "backup")
        ' Dossier uploads start disabled with a backup folder set, and the dialog turns automatic
        ' mode and backups on. OnDialog is armed before the click because the dialog is modal and
        ' the click returns only after it closes.
        Fresh("EnableDossier", "0", "BackupDirectory", sBackup)
        Start()
        UI(Sub()
               OnDialog("Configuration", Sub(f)
                                            CType(f, Configuration).rdDossierAutomatic.Checked = True
                                            CType(f, Configuration).chkBackup.Checked = True
                                            CType(f, Configuration).btnClose.PerformClick()
                                        End Sub)
               ADU.btnConfiguration.PerformClick()
           End Sub)
        Assert.Equal("1", cRegistry.MyITGet("BackupBattleResults"))
        ' The copy is expected under the original name with an ADU_ prefix, at any depth below
        ' sBackup.
        Dim sCopies() As String = Directory.GetFiles(sBackup, "ADU_1234567.dat", SearchOption.AllDirectories)
        Assert.Single(sCopies)
        Assert.Equal(File.ReadAllBytes(sBattleResult), File.ReadAllBytes(sCopies(0)))
    End Sub

    <Fact>
    Public Sub Job10_PriorityReordersAndRemoveTakesTheRowOut()
        StartServer()
        ' Offline keeps both rows queued. The dossier is set low and the battle result high, and
        ' QueueRows sorts by Rank ascending, so the battle result must come first and the dossier
        ' last.
        Fresh("Offline", "1")
        Start()
        UI(Sub()
               SelectRow(RowOf(1))
               ADU.lblCMLow.PerformClick()
               SelectRow(RowOf(2))
               ADU.lblCMHigh.PerformClick()
           End Sub)
        Dim oRows() As DataRow = QueueRows()
        Assert.Equal(2, CInt(oRows(0)("Type")))
        Assert.Equal(1, CInt(oRows(oRows.Length - 1)("Type")))
        UI(Sub()
               SelectRow(RowOf(2))
               ' The delete confirmation is modal, so the Yes answer has to be armed before the
               ' click that opens it.
               AnswerMessageBox(DialogResult.Yes)
               ADU.lblCMDelete.PerformClick()
           End Sub)
        Assert.DoesNotContain(QueueRows(), Function(r) CInt(r("Type")) = 2)
    End Sub

    <Fact>
    Public Sub Job11_CheckAndUploadFromOfflineFollowsPollingAndThrottle()
        StartServer()
        ' Appends 3000 zero bytes to the dossier. At the 1 kb/s the label shows for speed 6 this
        ' takes about 3 s, which the 2500 ms lower bound checks.
        Fresh("Offline", "1", "PollingInterval", "120", "ThrottleSpeed", "6")
        Dim sFile As String = Path.Combine(sGame, "Wargaming.net", "WorldOfTanks", "dossier_cache", sDossier)
        File.WriteAllBytes(sFile, File.ReadAllBytes(sFile).Concat(New Byte(2999) {}).ToArray)
        Start()
        Dim oWatch As Stopwatch = Stopwatch.StartNew
        UI(Sub() ADU.btnUploadManually.PerformClick())
        Assert.InRange(oWatch.ElapsedMilliseconds, 2500, 60000)
        Assert.Single(Uploaded("dossier"))
        UI(Sub()
               Assert.Equal("OFFLINE (by User)", ADU.lblServerStatus.Text)
               Assert.Equal("Throttled to 1 kb/s", ADU.lblThrottleSpeed.Text)
               ' oTimerADU is private, so it is read by reflection. The stored polling value 120
               ' must give an interval of 120000 ms.
               Dim oTimer As Timer = CType(GetType(ActiveDossierUploader).GetField("oTimerADU", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(ADU), Timer)
               Assert.Equal(120000, oTimer.Interval)
           End Sub)
    End Sub

    <Fact>
    Public Sub Job13_ModLabelInstallsAndUninstallsATS()
        StartServer()
        Fresh()
        Start()
        Dim sFile As String = Path.Combine(sWoT, "res_mods", "0.9.18", "scripts", "client", "gui", "mods", "jalvaVex_ATS.txt")
        UI(Sub()
               ' The same label toggles the mod: the first click installs it and stores version
               ' 1.2, and the second click removes the file and clears the status.
               ADU.lblModATS.PerformClick()
               Assert.True(File.Exists(sFile))
               Assert.True(ModInstaller.GI.GetModStatus("ATS"))
               Assert.Equal("1.2", cRegistry.MyITGet("Version_ATS"))
               ADU.lblModATS.PerformClick()
               Assert.False(File.Exists(sFile))
               Assert.False(ModInstaller.GI.GetModStatus("ATS"))
           End Sub)
    End Sub

    <Fact>
    Public Sub Job14_LogGoesToListAndFileOldLogsAreDeletedCopyFillsClipboard()
        StartServer()
        Fresh()
        Start()
        ' A log file dated eight days back is expected to be deleted by CleanUpLog, while today's
        ' log keeps the new line, as LogText shows.
        Dim sOld As String = Path.Combine(sCache, "Log_20000101.log")
        File.WriteAllText(sOld, "old")
        File.SetLastWriteTime(sOld, DateTime.Now.AddDays(-8))
        UI(Sub()
               ADU.AddToLog("Notice: a line for the log")
               Assert.EndsWith("Notice: a line for the log", ADU.ListBox1.Items(ADU.ListBox1.Items.Count - 1).ToString)
               ADU.CleanUpLog()
               ' Copying the log shows a message box, so OK is armed before the click; the
               ' clipboard must then hold the list lines.
               AnswerMessageBox(DialogResult.OK)
               ADU.btnCopyLog.PerformClick()
               Assert.Contains("Notice: a line for the log", Clipboard.GetText())
           End Sub)
        Assert.Contains("Notice: a line for the log", LogText())
        Assert.False(File.Exists(sOld))
    End Sub

    <Fact>
    Public Sub Job15_LinksStartTheBrowserOrGoToTheLog()
        StartServer()
        Fresh()
        Start()
        UI(Sub()
               ' Only the log is checked: both the profile address and the ATS link address must
               ' appear in the list. OnLinkClicked is protected, so it is invoked by reflection to
               ' raise LinkClicked.
               ADU.btnVisit.PerformClick()
               OnDialog("Configuration", Sub(f)
                                            Dim oLink As LinkLabel = CType(f, Configuration).lblInfoATS
                                            GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oLink, {New LinkLabelLinkClickedEventArgs(oLink.Links(0))})
                                            CType(f, Configuration).btnClose.PerformClick()
                                        End Sub)
               ADU.btnConfiguration.PerformClick()
               Dim sItems As String = String.Join(vbLf, ADU.ListBox1.Items.Cast(Of Object))
               Assert.Contains("http://www.uploadservice.example/player/eu/TestPlayer", sItems)
               Assert.Contains("http://www.jalvavex.net/ats", sItems)
           End Sub)
    End Sub

    <Fact>
    Public Sub Job16_17_TrayHidesAndOpensTheWindowClosingMovesToTray()
        StartServer()
        Fresh("EnableExitMoveToBackground", "1")
        ' Under Mono each new handle of the form is a new top-level window, and one made while the
        ' form is first shown leaves the old window on screen: the form keeps its first handle.
        Dim iHandles As Integer = 0
        ' The handler is attached before Start so that the first handle is counted. Reopening from
        ' the tray must leave the count at 1.
        UI(Sub() AddHandler ADU.HandleCreated, Sub() iHandles += 1)
        Start()
        UI(Sub()
               ADU.btnMoveToBackground.PerformClick()
               Assert.False(ADU.Visible)
               Assert.True(ADU.NotifyIcon1.Visible)
               ' NotifyIcon has no PerformClick, so the private click handler is invoked by
               ' reflection. The menu must then hold these items in this order, and item 0 reopens
               ' the window.
               GetType(ActiveDossierUploader).GetMethod("NotifyIcon1_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ADU, {ADU, EventArgs.Empty})
               Dim oMenu As ContextMenuStrip = ADU.NotifyIcon1.ContextMenuStrip
               Assert.Equal({"&Open...", "Go O&ffline", "&Configuration", "Get &Support", "&Donate", "&Visit your &Profile", "&Quick Summary", "Check and &Upload", "E&xit ADU"},
                            oMenu.Items.OfType(Of ToolStripMenuItem).Select(Function(i) i.Text).ToArray)
               oMenu.Items(0).PerformClick()
               Assert.True(ADU.Visible)
               Assert.Equal(1, iHandles)
               ' With EnableExitMoveToBackground set, Close must only hide the form, leaving it
               ' undisposed.
               ADU.Close()
               Assert.False(ADU.Visible)
               Assert.False(ADU.IsDisposed)
           End Sub)
    End Sub

    <Fact>
    Public Sub Job17_ExitEndsTheProgram()
        Dim sDir As String = EndedChild("exit")
        ' The child keeps its log under its own HOME, and taking element 0 throws if no log was
        ' written.
        Assert.Contains("DEBUG REGULAR EXIT", File.ReadAllText(Directory.GetFiles(Path.Combine(sDir, "home", ".config", "ActiveDossierUploader"), "*.log")(0)))
    End Sub

    <Fact>
    Public Sub Job18_ConfigurationSavesWhatTheMainWindowUses()
        StartServer()
        Fresh()
        Start()
        ' The callback runs in a timer tick inside the modal loop. A throw there would reach the
        ' ThreadException handler, which only prints it, so the results are carried out and
        ' asserted after the dialog closes.
        Dim oClickError As Exception = Nothing
        Dim bReplaysOrg As Boolean = False
        UI(Sub()
               OnDialog("Configuration", Sub(f)
                                            Dim oConfig As Configuration = CType(f, Configuration)
                                            Assert.Equal(1, oConfig.GridDossier.SelectedRows.Count)
                                            ' A click on the grid with no account selected, as when none matched.
                                            oConfig.GridDossier.ClearSelection()
                                            Try
                                                GetType(DataGridView).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oConfig.GridDossier, {EventArgs.Empty})
                                            Catch ex As Exception
                                                oClickError = ex
                                            End Try
                                            oConfig.GridDossier.Rows(0).Selected = True
                                            oConfig.txtToken.Text = "my-token"
                                            oConfig.rdBattleResultDisable.Checked = True
                                            ' Picking battle results with replays must enable the
                                            ' replays option, and its Enabled state is read at
                                            ' that moment.
                                            oConfig.rdBattleResultReplaysEnable.Checked = True
                                            bReplaysOrg = oConfig.chkWoTReplaysOrg.Enabled
                                            ' The expected readbacks are throttle 3 shown as
                                            ' "Throttled to 10 kb/s", and polling control 4 read
                                            ' as 300 by GetPollingInterval.
                                            oConfig.oThrottleSpeed.Value = 3
                                            oConfig.oPollingInterval.Value = 4
                                            oConfig.btnClose.PerformClick()
                                        End Sub)
               ADU.btnConfiguration.PerformClick()
               Assert.Null(oClickError)
               Assert.True(bReplaysOrg)
               Assert.Equal("my-token", cRegistry.MyITGet("Token"))
               Assert.True(ADU.HasReplaysEnabled())
               Assert.Equal(3, ADU.GetThrottleSpeed())
               Assert.Equal("Throttled to 10 kb/s", ADU.lblThrottleSpeed.Text)
               Assert.Equal(300, ADU.GetPollingInterval())
               Assert.Equal("TestPlayer", cRegistry.MyITGet("DossierUser"))
           End Sub)
        Assert.Single(Uploaded("replay"))
    End Sub

    <Fact>
    Public Sub Job19_ResetDeletesSettingsAndCacheAndEnds()
        Dim sDir As String = EndedChild("reset")
        ' Mono keeps the user registry under HOME/.mono/registry. The reset must remove both that
        ' key folder, checked under its lowercase path, and the .config folder.
        Assert.False(Directory.Exists(Path.Combine(sDir, "home", ".mono", "registry", "CurrentUser", "software", "activedossieruploader")))
        Assert.False(Directory.Exists(Path.Combine(sDir, "home", ".config", "ActiveDossierUploader")))
    End Sub

    <Fact>
    Public Sub Job20_UnhandledExceptionShowsReportErrorThenEnds()
        StartServer()
        Fresh()
        Dim oChild As Process = Child("error", Path.Combine(sGame, "child"))
        ' Standard output is read to the end before waiting, so the child cannot block on a full
        ' pipe. ChildScenario writes the ReportError text there before clicking OK.
        Dim sOutput As String = oChild.StandardOutput.ReadToEnd
        Assert.True(oChild.WaitForExit(120000))
        Assert.Contains("Error occured. Please Copy&Paste", sOutput)
        Assert.Contains("Test fault 20", sOutput)
    End Sub

    <Fact>
    Public Sub Job12_UpdateStartsTheNewExeOrRestoresTheOldOne()
        StartServer()
        Fresh()
        Dim sServed As String = Path.Combine(sWww, "download", "ActiveDossierUploader.exe")
        Dim bOld() As Byte = File.ReadAllBytes(Path.Combine(sBin, "ActiveDossierUploader.Tests.exe"))
        ' First run: with no served exe the update cannot start a new program. The child is
        ' expected to log the failure, restore its own exe unchanged, and log "Restoring..." and
        ' ": Done".
        If File.Exists(sServed) Then File.Delete(sServed)
        Dim sDir As String = Path.Combine(sGame, "child1")
        Dim oChild As Process = Child("update", sDir)
        Dim sLog As String = String.Empty
        ' Polls the child's log every 100 ms for up to 600 rounds, about a minute, and stops early
        ' once both markers appear.
        For i As Integer = 1 To 600
            Threading.Thread.Sleep(100)
            If Directory.Exists(Path.Combine(sDir, "home", ".config", "ActiveDossierUploader")) Then
                For Each sFile As String In Directory.GetFiles(Path.Combine(sDir, "home", ".config", "ActiveDossierUploader"), "*.log")
                    sLog = File.ReadAllText(sFile)
                Next
            End If
            If sLog.Contains("Restoring...") AndAlso sLog.Contains(": Done") Then Exit For
        Next
        oChild.Kill()
        Assert.Contains("Error: Cannot start updated ADU", sLog)
        Assert.Equal(bOld, File.ReadAllBytes(Path.Combine(sDir, "ActiveDossierUploader.Tests.exe")))

        Directory.CreateDirectory(Path.GetDirectoryName(sServed))
        ' Second run: the real program is served, so the child must keep its old exe as _OLD, put
        ' the served bytes in place, start it and exit.
        File.Copy(Path.Combine(sBin, "ActiveDossierUploader.exe"), sServed)
        sDir = Path.Combine(sGame, "child2")
        Dim sExe As String = Path.Combine(sDir, "ActiveDossierUploader.Tests.exe")
        Assert.True(Child("update", sDir).WaitForExit(120000))
        Assert.Equal(bOld, File.ReadAllBytes(sExe & "_OLD"))
        Assert.Equal(File.ReadAllBytes(sServed), File.ReadAllBytes(sExe))
        Dim oStarted As New List(Of Integer)
        For Each sProc As String In Directory.GetDirectories("/proc")
            Try
                ' Finds the started program by scanning each /proc entry's cmdline for the exe
                ' path. Entries that vanish or cannot be read throw and are skipped.
                If File.ReadAllText(Path.Combine(sProc, "cmdline")).Contains(sExe) Then oStarted.Add(CInt(Path.GetFileName(sProc)))
            Catch ex As Exception
            End Try
        Next
        ' The processes are killed before the assertion, so a failure leaves none of them running.
        For Each iPid As Integer In oStarted
            Process.GetProcessById(iPid).Kill()
        Next
        Assert.NotEmpty(oStarted)
    End Sub

    <Fact>
    Public Sub Rules_DossierNamesDecodeAndLoginsMapToTheirMasterExceptKoreaAndChina()
        StartServer()
        Fresh()
        Start()
        UI(Sub()
               ' A name with a date-time prefix must still decode to the login server and player.
               ' A name that is not Base32 must give "?" for both.
               Assert.Equal({"login-master.worldoftanks.eu:20016", "TestPlayer"}, ADU.GetNameFromDossier("20170101_1200_" & sDossier, False, True))
               Assert.Equal({"?", "?"}, ADU.GetNameFromDossier("not-base32!.dat", False, True))
               ' A periphery login (p2) must be mapped to the master dossier name and show
               ' lblRedirect, while a .kr login must be returned unchanged.
               Dim sPeriphery As String = Base32.ToBase32String(Text.Encoding.UTF8.GetBytes("login.p2.worldoftanks.eu:20016;TestPlayer"), True) & ".dat"
               Assert.Equal(sDossier, ADU.FilterLogins(sPeriphery))
               Assert.True(ADU.lblRedirect.Visible)
               Assert.Equal("login.p1.worldoftanks.kr;TestPlayer.dat", ADU.FilterLogins("login.p1.worldoftanks.kr;TestPlayer.dat"))
           End Sub)
    End Sub

    <Fact>
    Public Sub Rules_PollingAndThrottleSettingsAreBounded()
        StartServer()
        Fresh()
        Start()
        UI(Sub()
               ' Pairs of stored value and expected result: 5 is kept, while 3 and 0 give 30 and a
               ' non-number gives 60.
               For Each oCase In {({"3", 30}), ({"5", 5}), ({"abc", 60}), ({"0", 30})}
                   cRegistry.MyITSet("PollingInterval", oCase(0))
                   Assert.Equal(oCase(1), ADU.GetPollingInterval())
               Next
               ' Throttle values above 6 are clamped to 6, and 0, negative and non-numeric values
               ' all give 1.
               For Each oCase In {({"9", 6}), ({"-2", 1}), ({"0", 1}), ({"x", 1})}
                   cRegistry.MyITSet("ThrottleSpeed", oCase(0))
                   Assert.Equal(oCase(1), ADU.GetThrottleSpeed())
               Next
               Assert.Equal({1000, 256}, ADU.ConvertSpeedToKBs(6))
           End Sub)
    End Sub

    <Fact>
    Public Sub Rules_ErrorsAreRetriedThreeTimesThenFailedAndWaitFifteenMinutes()
        StartServer()
        Fresh("Offline", "1")
        Start()
        UI(Sub()
               Dim oRow As DataRow = RowOf(2)
               For i As Integer = 1 To 3
                   ' Three calls with status code 3 must put the row in Error at Rank 1000. Every
                   ' other row then gets one such call and a current DateUploaded, so nothing may
                   ' be picked next.
                   ADU.ChangeQueueStatus(oRow, 3)
               Next
               Assert.Equal(Q.Error, CType(oRow("Status"), Q))
               Assert.Equal(1000, CInt(oRow("Rank")))
               For Each oOther As DataRow In QueueRows()
                   If oOther IsNot oRow Then ADU.ChangeQueueStatus(oOther, 3)
                   oOther("DateUploaded") = DateTime.Now
               Next
               Assert.Null(ADU.GetNextEntryFromQueue())
               ' Moving DateUploaded 16 minutes back must let a row be picked again, marked
               ' Uploading. A fourth call on oRow must then make it Failed at Rank 2000 and count
               ' it as sent by MD5.
               For Each oOther As DataRow In QueueRows()
                   oOther("DateUploaded") = DateTime.Now.AddMinutes(-16)
               Next
               Dim oNext As DataRow = ADU.GetNextEntryFromQueue()
               Assert.Equal(Q.Uploading, CType(oNext("Status"), Q))
               ADU.ChangeQueueStatus(oRow, 3)
               Assert.Equal(Q.Failed, CType(oRow("Status"), Q))
               Assert.Equal(2000, CInt(oRow("Rank")))
               Assert.True(ADU.HasFileBeenSent(CStr(oRow("MD5"))))
           End Sub)
    End Sub

End Class
