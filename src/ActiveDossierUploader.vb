' Runs the main window of an uploader that queues game dossier, battle-result, replay and mod
' files for upload and shows queue counts, server state, throttle and polling settings. Load keeps
' the form hidden and invisible, builds the tables and reads the enabled features from the
' registry. Shown then puts the app in the tray or a window, checks the server, runs the version
' checks only when online, queues the dossier file and starts a first upload pass. A timer repeats
' the upload pass, and its interval is re-read from the registry on each tick. Several getters
' also update status labels or write the registry back as a side effect.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.IO.Compression
Imports System.Text


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ActiveDossierUploader
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled in Load from HasBattleResultsEnabled; CheckConfiguration reads it with bDossier to
    ''' decide whether to show the welcome prompt.
    ''' </summary>
    Dim bBattleResults As Boolean = False
    Dim bReplays As Boolean = False
    Dim oTimerADU As New Timer
    ''' <summary>
    ''' One "URL,label" string split on the comma, so index 0 holds the server URL and index 1 its
    ''' display name.
    ''' </summary>
    Public sActiveServer() As String = ("http://node1.uploadservice.example:82,Node1").Split(",")
    ''' <summary>
    ''' Written by the version worker on its own thread and read by the completed handler; any
    ''' non-empty text counts as an update notice.
    ''' </summary>
    Dim sVersionADU As String = String.Empty
    Public bModsUpdateCheck As Boolean = False
    Dim bDownloadError As Boolean = False
    Dim bConfirmedExit As Boolean = False
    Private oContextMenue As New ContextMenuStrip
    Private bFill As Boolean = False

    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnCopyLog As System.Windows.Forms.Button
    Friend WithEvents grpLog As System.Windows.Forms.GroupBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblServerStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnUpdateADU As System.Windows.Forms.Button
    Friend WithEvents lblDossiers As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblBattleResults As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblReplays As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnOffline As System.Windows.Forms.Button
    Friend WithEvents btnUploadReplay As System.Windows.Forms.Button
    Friend WithEvents lblMonitoring As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents gridQueue As System.Windows.Forms.DataGridView
    Friend WithEvents lblRedirect As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblLastCheck As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents grpFiles As System.Windows.Forms.GroupBox
    Friend WithEvents btnQuickSummary As System.Windows.Forms.Button
    Friend WithEvents lblPollingInterval As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblATS As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblModATS As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblModBRR As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblThrottleSpeed As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents lblCMHigh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblCMLow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblCMDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator

    'Async Upload and Download Resources
    Public WithEvents oWebAutoUpdate As New ADUWebClient
    Private sEXE_R As String = "http://www.uploadservice.example/download/ActiveDossierUploader.exe"
    Private sEXE_L As String = Application.ExecutablePath
    Private iOldPercent As Integer = 0
    ''' <summary>
    ''' The game's dossier cache folder under the user's APPDATA folder.
    ''' </summary>
    Public sDossierPath As String = Environ("APPDATA") & "\Wargaming.net\WorldOfTanks\dossier_cache"
    Private iDossiers As Integer = 0

    Private bDossier As Boolean = False
    ''' <summary>
    ''' Both dates start one month back; MyBase_Shown overwrites them when it finds a dossier file
    ''' at startup.
    ''' </summary>
    Private oDateLastDossierUpload As Date = Date.Now.AddMonths(-1)
    Private oDateLastDossierDate As Date = Date.Now.AddMonths(-1)
    Private sDossierFiles() As String = Nothing
    Public oTableDossiers As New DataTable
    Private oLastDossierTableUpdate As DateTime = DateTime.Now.AddDays(-1)
    Private sResponse() As String = Nothing
    Private oGlobalRow As DataRow = Nothing
    Private oCurrentRow As DataRow
    Private oSW As New Stopwatch
    Private oSentFiles As New DataTable
    Private oLastCheck As DateTime

    'Async Checking Resources
    Private sLastOfflineMessage As String = String.Empty
    Public WithEvents oWebClientCHECK As New ADUWebClient
    Private oTimer As New Timer
    Private iOnlinePrev As Integer = 0
    Private bChecking As Boolean = False
    Private oTableQueue As New DataTable
    Private iQueueNumber As Integer = 1

    'File Handling
    Private bConfigured As Boolean = False
    Private SummaryShown As Boolean = False

    'WoT Versionen
    Public sWoTVersions() As String = ("0.9.16,0.9.17,0.9.17.0,0.9.17.1,0.9.17.2,0.9.18,0.9.18.0,0.9.18.1,0.9.18.2").Split(",")

    ''' <summary>
    ''' sPAURL and sPAQuick start as the same URL with the assembly version appended; MyBase_Shown
    ''' replaces sPAURL with the ProfileURL registry value when that value is not blank.
    ''' </summary>
    Dim sPAURL As String = String.Format("http://www.uploadservice.example/wot.php?ref=ADU{0}", System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString)
    Dim sPAQuick As String = String.Format("http://www.uploadservice.example/wot.php?ref=ADU{0}", System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString)
    Public LocalCachePath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\ActiveDossierUploader"
    Public sWebServer As String = "http://www.uploadservice.example:82"
    ''' <summary>
    ''' Rnd() is evaluated once, when the field is initialised, and its value becomes the rnd query
    ''' parameter.
    ''' </summary>
    Public sVersionModsServer As String = "http://www.uploadservice.example:82/adu/mods.xml?rnd=" & Rnd()
    Public sVersionModsLocal As String = LocalCachePath & "\mods.xml"
    Public sVersionADUServer As String = "http://www.uploadservice.example:82/adu/adu.xml?rnd=" & Rnd()
    Public sVersionADULocal As String = LocalCachePath & "\version.xml"
    Public iOnline As Integer = 0
    ''' <summary>
    ''' Splitting on commas gives four entries: one folder fragment wrapped in backslashes and three
    ''' name prefixes.
    ''' </summary>
    Public sDontCaches() As String = "\OfflineBackup\,jalvaVex_VD_,jalvaVex_MD_,jalvaVex_EX_".Split(",")
    Dim iErrors As Integer = 0
    Public bCancel As Boolean = False
    Private bRetry As Boolean = False
    Public sWoTRoot As String = String.Empty
    Public bAskedForWoTRoot As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Order matters here: the tables and queue are set up and the feature flags are read before
    ''' CheckConfiguration, which depends on bDossier and bBattleResults.
    ''' </summary>
    Public Sub MyBase_Load() Handles MyBase.Load
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf ExceptionHandler
        lblLastCheck.Text = CStr(DateTime.Now)
        lblLastCheck.ToolTipText = "The last time ADU checked for new and modified files"
        lblRedirect.Visible = False
        StartPosition = FormStartPosition.CenterScreen
        ' CInt converts the stored strings. The saved position is used only when both coordinates
        ' are positive and IsOnScreen accepts them; otherwise the CenterScreen start position
        ' applies. Because And does not short-circuit, IsOnScreen is called even when a coordinate
        ' is zero.
        Dim iLeft As Integer = CInt(cRegistry.MyITGet("ADU_Location_L"))
        Dim iTop As Integer = CInt(cRegistry.MyITGet("ADU_Location_T"))
        If iLeft > 0 And iTop > 0 And IsOnScreen(iLeft, iTop) Then
            Me.Left = iLeft
            Me.Top = iTop
        End If
        ' The handler is attached only after the saved coordinates are applied, so restoring the
        ' position does not reach it.
        AddHandler Me.LocationChanged, AddressOf MyBase_LocationChanged
        ' The app starts as Offline; MyBase_Shown later sets OfflineByUser or runs the real server
        ' check.
        ChangeServerStatus(iServerStatus.Offline, True)
        Text = String.Format("Active Dossier Uploader v{0}", System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString)
        ' The form stays hidden and transparent until MyBase_Shown decides between tray and
        ' window; hidden, it is not in the taskbar. Setting ShowInTaskbar here would make Mono
        ' recreate the window handle and leave the first window on screen.
        Me.Visible = False
        Opacity = 0
        ListBox1.DrawMode = DrawMode.OwnerDrawFixed
        ListBox1.Items.Clear()
        InitDossierTable()
        InitQueue()
        btnUploadManually.Enabled = False
        ChangeStatus(iStates.GREEN)
        ' CBool turns the stored registry text into the dossier flag; later code in Load and Shown
        ' depends on this flag.
        bDossier = CBool(cRegistry.MyITGet("EnableDossier"))
        bBattleResults = HasBattleResultsEnabled()
        bReplays = HasReplaysEnabled()
        CheckConfiguration()
    End Sub

    ''' <summary>
    ''' End stops the whole process right after the message box closes, so nothing after the call
    ''' runs.
    ''' </summary>
    Public Sub ExitNoDossier()
        AddToLog("Error: Cannot find suitable dossier cache file for upload", False)
        MsgBox("Cannot find any suitable dossier cache file. " & vbCrLf & "WoT will create it automatically next time you enter the Hangar.", MsgBoxStyle.Critical, Text)
        End
    End Sub

    Public Sub MyBase_Shown() Handles MyBase.Shown
        ReadFileSent()
        AddToLog(Text, False)
        ' A stored 1 starts the app in the tray; any other number shows the window at full opacity
        ' and adds it to the taskbar.
        If CInt(cRegistry.MyITGet("EnableStartupMoveToBackground")) = 1 Then
            MoveToTray()
        Else
            ShowTrayIcon()
            Me.Visible = True
            ShowInTaskbar = True
            Opacity = 100
        End If
        ' The return value is not used; the call updates the throttle label and normalises the
        ' stored setting.
        GetThrottleSpeed()
        ' With dossier upload disabled, Shown returns here. It then skips the server and version
        ' checks, log cleanup, the startup upload, the profile URL override and the mod label
        ' click handlers.
        If Not bDossier Then
            NothingToDo()
            Exit Sub
        End If
        If cRegistry.MyITGet("Offline") = "1" Then
            ChangeServerStatus(iServerStatus.OfflineByUser, False)
        End If
        ' OfflineByUser (set just above from the registry) skips the server check. Version
        ' checks then also do not run, because they need Online.
        If iOnline <> iServerStatus.OfflineByUser Then
            CheckServerStatus()
        End If
        If iOnline = iServerStatus.Online Then
            CheckForNewVersionADU()
            CheckForNewVersionMods()
        End If
        CleanUpLog()
        CheckUploadingParameter()
        ADUSleep(2000)
        If GetDossierFile() IsNot Nothing Then
            ' The dossier's write time is kept so that later polls can compare against it.
            AddToQueue(iQueueTypes.Dossier, GetDossierFile().FullName, False)
            oDateLastDossierDate = GetDossierFile().LastWriteTime
            oDateLastDossierUpload = DateTime.Now
            FillAndUploadQueues(iSources.Startup, False, False)
        End If
        ' Because of Trim, a value that holds only whitespace leaves the default sPAURL in place.
        Dim sProfileURL As String = cRegistry.MyITGet("ProfileURL").Trim
        If sProfileURL.Length > 0 Then
            sPAURL = sProfileURL
        End If
        AddHandler lblModATS.Click, AddressOf lblModATS_Click
        AddHandler lblModBRR.Click, AddressOf lblModBRR_Click
    End Sub

    ''' <summary>
    ''' Waits for the worker to finish. It sleeps 10 ms per pass and pumps messages with DoEvents,
    ''' so the window stays responsive, but other event handlers can run during the wait.
    ''' </summary>
    Public Sub CheckForNewVersionADU()
        Dim oBW As New System.ComponentModel.BackgroundWorker
        AddHandler oBW.DoWork, AddressOf oBW_VersionADU_Work
        AddHandler oBW.RunWorkerCompleted, AddressOf oBW_VersionADU_Completed
        oBW.WorkerReportsProgress = False
        oBW.WorkerSupportsCancellation = True
        oBW.RunWorkerAsync()
        While oBW.IsBusy
            System.Threading.Thread.Sleep(10)
            Application.DoEvents()
        End While
    End Sub

    ''' <summary>
    ''' Runs on the worker thread and only stores the result text; the completed handler does all UI
    ''' work.
    ''' </summary>
    Private Sub oBW_VersionADU_Work(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Dim oVersion As New VersionADU
        sVersionADU = oVersion.CheckForNewVersion().Trim
    End Sub

    Private Sub oBW_VersionADU_Completed(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        ' An empty result means no update notice: nothing is logged and the update button stays as
        ' it was.
        If sVersionADU.Length > 0 Then
            AddToLog(sVersionADU, False)
            HandleTrayMessage()
            btnUpdateADU.Enabled = True
        End If
    End Sub

    Public Sub CheckForNewVersionMods()
        Dim oBW As New System.ComponentModel.BackgroundWorker
        AddHandler oBW.DoWork, AddressOf oBW_VersionMods_Work
        AddHandler oBW.RunWorkerCompleted, AddressOf oBW_VersionMods_Completed
        oBW.WorkerReportsProgress = False
        oBW.WorkerSupportsCancellation = True
        oBW.RunWorkerAsync()
        While oBW.IsBusy
            System.Threading.Thread.Sleep(10)
            Application.DoEvents()
        End While
    End Sub

    Private Sub oBW_VersionMods_Work(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Dim oVersion As New VersionMods
        oVersion.CheckForNewVersion()
    End Sub

    Private Sub oBW_VersionMods_Completed(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        ' Loads the local mods.xml into ModInstaller before asking it for new version strings.
        ModInstaller.GI.XMLToDB(LocalCachePath & "\mods.xml")
        Dim sMods() As String = "ATS,BRR".Split(","c)
        For Each sMod As String In sMods
            ' A mod is skipped only when it is that mod and it is disabled. For example, ATS with
            ' ATS disabled makes the first clause false, so it is skipped, while BRR is judged
            ' only by HasBRREnabled. And does not short-circuit, so both enable checks run for
            ' each mod.
            If Not (sMod = "ATS" And Not HasATSEnabled()) AndAlso Not (sMod = "BRR" And Not HasBRREnabled()) Then
                Dim sNewVersion As String = ModInstaller.GI.GetNewVersionString(sMod)
                If sNewVersion.Length > 0 Then
                    AddToLog(sNewVersion, False)
                    ' The mod is uninstalled and then installed again; GetModStatus afterwards
                    ' decides whether success or failure is logged.
                    ModInstaller.GI.UninstallMod(sMod)
                    ModInstaller.GI.InstallMod(sMod)
                    If ModInstaller.GI.GetModStatus(sMod) Then
                        AddToLog("Important: Successfull updated " & sMod & ", please restart WoT to have the changes in place", False)
                    Else
                        AddToLog("Mod could not be updated automatically: " & sMod, False)
                    End If
                End If
            End If
        Next
        ' The two checks run once more after the loop and their results are discarded;
        ' bModsUpdateCheck is set only after all of this.
        HasATSEnabled()
        HasBRREnabled()
        bModsUpdateCheck = True
    End Sub

    ''' <summary>
    ''' The interval is re-read from the registry on every tick, so a changed polling setting takes
    ''' effect from the next tick.
    ''' </summary>
    Public Sub oTimerADU_Tick(ByVal sender As Object, ByVal e As EventArgs)
        oTimerADU.Interval = 1000 * GetPollingInterval()
        FillAndUploadQueues(iSources.Timer, False, False)
    End Sub

    Public Sub StopTimerADU()
        If oTimerADU IsNot Nothing Then
            oTimerADU.Stop()
        End If
        ' After this the field is Nothing, so ResetTimerADU has to run before the timer is used
        ' again.
        oTimerADU = Nothing
    End Sub

    Public Sub ResetTimerADU()
        StopTimerADU()
        oTimerADU = New Timer
        ' The timer is new, so this RemoveHandler finds no handler; only the AddHandler below
        ' attaches one.
        RemoveHandler oTimerADU.Tick, AddressOf oTimerADU_Tick
        AddHandler oTimerADU.Tick, AddressOf oTimerADU_Tick
        ' The polling interval is in seconds, so 60 becomes 60000 ms.
        oTimerADU.Interval = 1000 * GetPollingInterval()
        oTimerADU.Enabled = True
        oTimerADU.Start()
    End Sub

    Public Sub CleanUpLog()
        AddToLog("Deleting old logfiles", True)
        ' Deletes .log files whose last write time is more than seven days old.
        ' DirectoryInfo.GetFiles throws when LocalCachePath does not exist.
        For Each oFile As FileInfo In New DirectoryInfo(LocalCachePath).GetFiles("*.log")
            If oFile.LastWriteTime < DateTime.Now.AddDays(-7) Then
                AddToLog("Deleting old logfile " & oFile.Name, False)
                DeleteFile(oFile.FullName)
            End If
        Next
    End Sub

    Public Sub CheckUploadingParameter()
        If Not HasBattleResultsEnabled() Then
            AddToLog("Notice: Battle Results are not analyzed. Check configuration to enable analyzing of each Battle with credits income/expenditure.", False)
            lblBattleResults.ForeColor = Color.Red
        Else
            lblBattleResults.ForeColor = Color.Green
        End If
        If Not HasReplaysEnabled() Then
            AddToLog("Notice: Replays are not uploaded. Check configuration to enable upload of each Replay.", False)
            lblReplays.ForeColor = Color.Red
        Else
            lblReplays.ForeColor = Color.Green
        End If
        If Not HasBRREnabled() Then
            AddToLog("Warning: BRR Battle Results Retriever is not enabled. You can lose Battle Results! Enable BRR to improve the quality of your statistics (Configuration, Mods).", False)
        End If
        If Not HasATSEnabled() Then
            AddToLog("Notice: ATS Advanced Tank Statistics is not enabled. No Information about Crew, Modules and Tanks in your Garage available.", False)
            lblATS.ForeColor = Color.Red
        Else
            lblATS.ForeColor = Color.Green
        End If
    End Sub

    Public Sub PrintRemaining()
        ' FormatNumber with zero decimals rounds each count and adds the culture's digit grouping,
        ' for example 1234 becomes "1,234" in an English culture.
        lblDossiers.Text = String.Format("{0}", FormatNumber(GetTypeItemCountFromQueue(iQueueTypes.Dossier), 0))
        lblBattleResults.Text = String.Format("{0}", FormatNumber(GetTypeItemCountFromQueue(iQueueTypes.BattleResult), 0))
        lblReplays.Text = String.Format("{0}", FormatNumber(GetTypeItemCountFromQueue(iQueueTypes.Replay), 0))
        lblATS.Text = String.Format("{0}", FormatNumber(GetTypeItemCountFromQueue(iQueueTypes.ATS), 0))
    End Sub

    Private Sub ToolTip_Popup(ByVal sender As Object, ByVal e As PopupEventArgs) Handles ToolTip1.Popup
        ToolStripStatusLabel1.Text = CType(sender, ToolTip).GetToolTip(e.AssociatedControl)
    End Sub

    Public Sub NothingToDo()
        AddToLog("Nothing to do. Please execute the configuration and enable dossier file upload.", False)
        AddToLog("DEBUG NOTHING", True)
    End Sub

    Public Sub CheckConfiguration()
        If Not bDossier And Not bBattleResults Then
            MsgBox("Welcome to the Active Dossier Uploader!" & vbCrLf & vbCrLf & "This Tool enables you to automatically upload your locally stored Dossier cache file, Battle Results and Replays to jalvaVex!" & vbCrLf & vbCrLf & "To enable automatic uploading you need to enable dossier file upload and select a dossier cache file." & vbCrLf, MsgBoxStyle.Information, Text)
            btnConfiguration.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Encodes the text as ASCII, so any non-ASCII character becomes "?" before hashing. Hex()
    ''' gives uppercase digits without a leading zero, so single digits are padded, and the result
    ''' is always 32 uppercase hex characters.
    ''' </summary>
    Public Function md5(ByVal strString As String) As String
        Dim oMD5Provider As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim bytInput() As Byte, bytHash() As Byte
        Dim sResult As String = ""
        Dim sHex As String = ""
        bytInput = System.Text.Encoding.ASCII.GetBytes(strString)
        bytHash = oMD5Provider.ComputeHash(bytInput)
        For i As Integer = 0 To bytHash.Length - 1
            sHex = Hex(bytHash(i))
            If Len(sHex) = 1 Then
                sHex = "0" & sHex
            End If
            sResult &= sHex
        Next
        Return sResult
    End Function

    Public Sub ListBox1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ListBox1.KeyDown
        ' "=" binds tighter than And, so this is true only when Ctrl is held and the key is C.
        If e.Control And e.KeyCode = Keys.C Then
            CopyListBoxToClipboard(ListBox1)
        End If
    End Sub

    Public Sub CopyListBoxToClipboard(ByVal lb As ListBox)
        Dim sb As New StringBuilder
        For i As Integer = 0 To lb.Items.Count - 1
            sb.Append(lb.Items(i).ToString)
            sb.Append(vbCrLf)
        Next
        ' The queue table is printed on every copy, even when the list box is empty.
        PrintTable(oTableQueue, True)
        ' The clipboard is set only for non-empty text. Any exception from SetText is logged and
        ' not passed on.
        If sb.Length > 0 Then
            Try
                My.Computer.Clipboard.SetText(sb.ToString)
            Catch ex As Exception
                AddToLog("Error: Cannot set text to clipboard " & ex.Message.ToString, True)
            End Try
        End If
    End Sub

    Public Function GetBase32FromName(ByVal sName As String) As String
        sName = sName.Trim
        Dim sResult As String
        ' Empty or whitespace-only names give "-" instead of an encoded string.
        If sName.Length = 0 Then
            sResult = "-"
        Else
            sResult = Base32.ToBase32String(TextStringToByteArray(sName), True)
        End If
        Return sResult
    End Function

    ''' <summary>
    ''' Returns a speed level from 1 to 6. Non-numeric text counts as "1", and CInt rounds decimal
    ''' text, for example "2.5" becomes 2. Zero shows "Custom Speed" but returns 1. Negative values
    ''' become 1 and values above 6 become 6, so a stored "9" returns 6 and shows "Throttled to 1
    ''' kb/s".
    ''' </summary>
    Public Function GetThrottleSpeed() As Integer
        Dim iResult As Integer
        Dim sSpeed As String = cRegistry.MyITGet("ThrottleSpeed").Trim
        If Not IsNumeric(sSpeed) Then
            sSpeed = "1"
        End If
        Dim iSpeed As Integer = CInt(sSpeed)
        If iSpeed = 0 Then
            SetThrottleSpeedText(iSpeed)
            iResult = 1
        ElseIf IsNumeric(iSpeed) Then
            If iSpeed < 0 Then
                iSpeed = 1
            End If
            If iSpeed > 6 Then
                iSpeed = 6
            End If
            SetThrottleSpeedText(iSpeed)
            iResult = iSpeed
        Else
            iResult = 1
        End If
        Return iResult
    End Function

    Public Sub SetThrottleSpeedText(ByVal iThrottleSpeed As Integer)
        lblThrottleSpeed.Text = String.Format("{0}", GetThrottleText(iThrottleSpeed))
    End Sub

    ''' <summary>
    ''' Besides returning the label text, this writes the level to the registry. Through
    ''' GetThrottleSpeed, a stored "9" is rewritten as "6" and a non-numeric value as "1"; any level
    ''' outside 1 to 6 gets the text "Custom Speed".
    ''' </summary>
    Public Function GetThrottleText(ByVal iThrottleSpeed As Integer) As String
        Dim sText As String = "Custom Speed"
        Select Case iThrottleSpeed
            Case 1
                sText = "High Speed"
            Case 2
                sText = "Throttled to 20 kb/s"
            Case 3
                sText = "Throttled to 10 kb/s"
            Case 4
                sText = "Throttled to 7 kb/s"
            Case 5
                sText = "Throttled to 5 kb/s"
            Case 6
                sText = "Throttled to 1 kb/s"
        End Select
        cRegistry.MyITSet("ThrottleSpeed", CStr(iThrottleSpeed))
        Return sText
    End Function

    Public Sub SetPollingIntervalText(ByVal iInterval As Integer)
        ' The label text comes from the seconds value after ConvertSecondsToInterval maps it and
        ' GetPollingIntervalText formats it.
        lblPollingInterval.Text = String.Format("Polling: {0}", GetPollingIntervalText(ConvertSecondsToInterval(iInterval)))
    End Sub

    ''' <summary>
    ''' Returns the polling interval in seconds; unlike the throttle getter, it does not write the
    ''' registry. Non-numeric text counts as 60. Zero updates the label with 0 and returns 30. Any
    ''' other value below 5, including negatives, becomes 30, so "3" returns 30, while "120" returns
    ''' 120.
    ''' </summary>
    Public Function GetPollingInterval() As Integer
        Dim iResult As Integer
        Dim sInterval As String = cRegistry.MyITGet("PollingInterval").Trim
        If Not IsNumeric(sInterval) Then
            sInterval = "60"
        End If
        Dim iInterval As Integer = CInt(sInterval)
        If iInterval = 0 Then
            SetPollingIntervalText(iInterval)
            iResult = 30
        ElseIf IsNumeric(iInterval) Then
            If iInterval < 5 Then
                iInterval = 30
            End If
            SetPollingIntervalText(iInterval)
            iResult = iInterval
        Else
            iResult = 30
        End If
        Return iResult
    End Function
End Class
