' Drives the uploader window's log list, tray icon and buttons, and converts between polling and
' throttle settings. AddToLog is the central sink: every entry is appended to a daily file under
' LocalCachePath, then either echoed to the console or shown in ListBox1, where listBox1_DrawItem
' colours it by keywords in its text. The buttons and the tray menu act on shared form state:
' iOnline, bCancel, bDossier, oTableQueue and oWebClientQueue. Most tray menu items forward to a
' button through PerformClick, so both paths run the same handler. Exit paths cancel the queue
' through bCancel and HandleCancel before the process ends.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Threading
Imports Microsoft.Win32

Partial Public Class ActiveDossierUploader
    Inherits System.Windows.Forms.Form

#Region "Globals"

    ''' <summary>
    ''' Active upload client; StopUploading cancels, disposes and clears it, so code that uses it
    ''' must allow for Nothing.
    ''' </summary>
    Public WithEvents oWebClientQueue As ADUWebClient
#End Region

#Region "Status Codes"

    ''' <summary>
    ''' Maps a polling index from 1 to 6 to a display label and also saves that index's seconds
    ''' under "PollingInterval" on every call. For example, 4 gives the 5-minute label and saves
    ''' 300, while 7 gives "Custom Interval" and saves 60 through the fallback in
    ''' ConvertIntervalToSeconds.
    ''' </summary>
    Public Function GetPollingIntervalText(ByVal iPollingInterval As Integer) As String


        Dim strBack As String
        strBack = "Custom Interval"
        Select Case iPollingInterval
            Case 1
                strBack = "Frequent, every 30 Seconds"
            Case 2
                strBack = "Normal freqency, every Minute"
            Case 3
                strBack = "Less frequent, every 2 Minutes"
            Case 4
                strBack = "Even less frequent, every 5 Minutes"
            Case 5
                strBack = "Every 15 Minutes"
            Case 6
                strBack = "Almost disabled, every 60 Minutes"
        End Select
        MyITSet("PollingInterval", ConvertIntervalToSeconds(iPollingInterval))

        Return strBack
    End Function

    ''' <summary>
    ''' Returns a two-element array for throttle levels 2 to 6. Every other value, including 1 and
    ''' 0, falls to Case Else and gets {990000, 8192}.
    ''' </summary>
    Public Function ConvertSpeedToKBs(ByVal iThrottle As Integer) As Integer()
        Dim iSpeeds As Integer()
        Select Case iThrottle
            Case 2
                iSpeeds = {20000, 8192}
            Case 3
                iSpeeds = {10000, 2048}
            Case 4
                iSpeeds = {7000, 1024}
            Case 5
                iSpeeds = {5000, 512}
            Case 6
                iSpeeds = {1000, 256}
            Case Else
                iSpeeds = {990000, 8192}
        End Select
        Return iSpeeds
    End Function

    ''' <summary>
    ''' Converts Seconds to general Index
    ''' </summary>
    Public Function ConvertSecondsToInterval(ByVal iSeconds As Integer) As Integer
        ' Inverse of ConvertIntervalToSeconds for the six known values only. Any other seconds
        ' value, such as 45, maps to index 2, so custom intervals do not survive a round trip.
        Dim iInterval As Integer
        Select Case iSeconds
            Case 30 : iInterval = 1
            Case 60 : iInterval = 2
            Case 120 : iInterval = 3
            Case 300 : iInterval = 4
            Case 900 : iInterval = 5
            Case 3600 : iInterval = 6
            Case Else : iInterval = 2
        End Select
        Return iInterval
    End Function

    ''' <summary>
    ''' Unknown indexes fall back to 60 seconds, matching the index-2 fallback in
    ''' ConvertSecondsToInterval.
    ''' </summary>
    Public Function ConvertIntervalToSeconds(ByVal iInterval As Integer) As Integer
        Dim iBack As Integer
        Select Case iInterval
            Case 1 : iBack = 30
            Case 2 : iBack = 60
            Case 3 : iBack = 120
            Case 4 : iBack = 300
            Case 5 : iBack = 900
            Case 6 : iBack = 3600
            Case Else : iBack = 60
        End Select
        Return iBack
    End Function

#End Region

#Region "Queue Stuff"

    Sub StopUploading()
        ' Announces the stop only when rows are still waiting, so an idle stop leaves no log
        ' entry.
        If (HasItemsInQueue(iQueueStatus.Queued)) Then
            AddToLog(String.Format("Uploading stopped"))
        End If
        If (Not oWebClientQueue Is Nothing) Then

            ' Every row still waiting is marked Error before the client is torn down, so a
            ' cancelled upload is never left looking pending.
            Dim oRows As DataRow() = oTableQueue.Select("Status=" & iQueueStatus.Queued, "Rank ASC")
            If (oRows.Length > 0) Then
                For Each oRow As DataRow In oRows
                    ChangeQueueStatus(oRow, iQueueStatus.Error, 0)
                Next
            End If

            ' Cancel, CancelAsync and Dispose run in this order, and then the field is cleared so
            ' later calls see no client.
            oWebClientQueue.Cancel()
            oWebClientQueue.CancelAsync()
            oWebClientQueue.Dispose()
            oWebClientQueue = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns True after stopping when bCancel is set. The flag is not reset here, so callers that
    ''' set it own clearing it.
    ''' </summary>
    Function HandleCancel() As Boolean
        If (bCancel) Then
            StopUploading()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Encoding.Default uses the system code page, so characters outside it do not survive a round
    ''' trip through ByteArrayToTextString.
    ''' </summary>
    Function TextStringToByteArray(ByRef str As String) As Byte()
        Return System.Text.Encoding.Default.GetBytes(str)
    End Function

    Function ByteArrayToTextString(ByRef oBytes() As Byte) As String
        Return System.Text.Encoding.Default.GetString(oBytes)
    End Function

#End Region

#Region "Logging and Status Methods"

    ''' <summary>
    ''' Switches the tray icon and tooltip for a state from iStates. The change is logged only to
    ''' file and console, through bOnlyLog.
    ''' </summary>
    Public Sub ChangeStatus(ByVal iState As Integer)
        AddToLog("DEBUG CHANGE STATE TO " & _
                 System.Enum.GetName(GetType(iStates), iState), True)
        Try
            Select Case iState
                Case iStates.GREEN
                    Me.NotifyIcon1.Icon = My.Resources.nav_plain_green_161
                    Me.NotifyIcon1.Text = "Active Dossier Uploader"
                Case iStates.YELLOW
                    Me.NotifyIcon1.Icon = My.Resources.nav_plain_yellow_161
                    Me.NotifyIcon1.Text = "Uploading..."
                Case iStates.RED
                    Me.NotifyIcon1.Icon = My.Resources.nav_plain_red_161
                    Me.NotifyIcon1.Text = "Error occured during upload!"
                ' STOPPED uses the same icon and text as RED, but also brings a minimized window
                ' back so the user sees the failure.
                Case iStates.STOPPED
                    Me.NotifyIcon1.Icon = My.Resources.nav_plain_red_161
                    Me.NotifyIcon1.Text = "Error occured during upload!"
                    If (Me.WindowState = FormWindowState.Minimized) Then
                        OpenGUI()
                    End If
                ' DOSSIER changes only the tooltip and keeps the current icon.
                Case iStates.DOSSIER
                    Me.NotifyIcon1.Text = "I'm having a look at your dossier cache file...."
            End Select

            ' Refresh and DoEvents repaint at once, even when called in the middle of long work on
            ' the UI thread.
            Me.Refresh()
            Application.DoEvents()
        Catch e As Exception
            AddToLog("DEBUG CHANGE STATUS FAILED " & e.Message.ToString(), True)
        End Try
    End Sub

    ''' <summary>
    ''' Flattens CRLF into spaces and trims, so each call writes one file line. Failures while
    ''' writing the file are swallowed, so logging never throws to its caller.
    ''' </summary>
    Public Sub AddToLog(ByVal sText As String, Optional ByVal bOnlyLog As Boolean = False)
        sText = sText.Replace(vbCrLf, " ")
        sText = sText.Trim()
        If (Not Directory.Exists(LocalCachePath)) Then
            CreateDirectoryStructure(LocalCachePath)
        End If
        Try
            ' Builds the file name from the year plus the two-digit month and day from
            ' EnsureDateTimeString, so each day gets its own file. It opens in append mode and is
            ' closed after one line.
            Dim oStream As New System.IO.StreamWriter( _
                String.Format("{0}\Log_{1}{2}{3}.log", _
                              LocalCachePath, _
                              Date.Now.Year, _
                              EnsureDateTimeString(Date.Now.Month), _
                              EnsureDateTimeString(Date.Now.Day)) _
           , True)
            oStream.WriteLine(GetFormattedLogText(sText))
            oStream.Close()
        Catch ex As Exception

        End Try

        ' bOnlyLog routes the entry to the console instead of the list box; the file copy is
        ' written in both cases.
        If (bOnlyLog) Then
            Console.WriteLine(GetFormattedLogText(sText))
        Else
            ' Long text is split into 200-character list rows. A 450-character entry gives rows of
            ' 200, 200 and 50. An entry of exactly 400 gives two rows, because the loop takes the
            ' tail once the remainder no longer exceeds the chunk.
            Dim iChunk As Integer = 200
            ListBox1.BeginUpdate()
            If (sText.Length > iChunk) Then
                Dim i As Integer = 0
                Dim sPaste As String = sText
                Dim bReady As Boolean = False
                While (Not bReady)
                    If (sText.Length > i + iChunk) Then
                        sPaste = sText.Substring(i, iChunk)
                        ListBox1.Items.Add(GetFormattedLogText(sPaste))
                    Else
                        sPaste = sText.Substring(i)
                        ListBox1.Items.Add(GetFormattedLogText(sPaste))
                        Exit While
                    End If
                    i += iChunk
                End While
            Else
                ListBox1.Items.Add(GetFormattedLogText(sText))
            End If

            ' Selecting the last item and then clearing the selection scrolls the list to the
            ' newest entry without leaving a highlight. Any exception here is ignored.
            If (ListBox1.Items.Count > 10) Then
                Try
                    ListBox1.SelectedItem = ListBox1.Items(ListBox1.Items.Count - 1)
                    ListBox1.SelectedItem = Nothing
                Catch exArrow As Exception
                End Try
            End If
            ListBox1.EndUpdate()
            Application.DoEvents()
        End If

    End Sub

    ''' <summary>
    ''' Prefixes each entry with the executing assembly's version and the current long time string.
    ''' </summary>
    Public Function GetFormattedLogText(ByVal sText As String) As String
        Return String.Format("{0} {1}: {2}", _
                             System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString, _
                             System.DateTime.Now.ToLongTimeString, _
                             sText)
    End Function

#End Region

#Region "Button Events & GUI handling"

    Private Sub btnVisit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVisit.Click
        StartBrowser(sPAURL)
    End Sub

    ''' <summary>
    ''' Any link shorter than 10 characters, including an empty one, is replaced by the default
    ''' profile page.
    ''' </summary>
    Public Sub StartBrowser(ByVal sLink As String)
        If (sLink.Length < 10) Then
            sLink = "http://www.dossier-stats.example/wot.php"
        End If
        Try
            Process.Start(sLink)
        Catch ex As Exception
            AddToLog("Unable to start your default browser: " & ex.Message.ToString, False)
            AddToLog("Open your Browser like Chrome, Firefox, Opera or Internet Explorer and visit this Page:", False)
            AddToLog(sLink, False)
        End Try
    End Sub

    Private Sub btnVisitSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVisitSupport.Click
        StartBrowser("http://www.dossier-stats.example/support.php")
    End Sub

    Private Sub btnDonate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDonate.Click
        ' Appends the running assembly version to the page's ref parameter.
        StartBrowser(String.Format("http://www.dossier-stats.example/about.php?ref=ADU{0}", _
                             System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString))
    End Sub

    Private Sub ActiveDossierUploader_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ResizeControls()
    End Sub

    Private Sub ActiveDossierUploader_MaximizedBoundsChanged(sender As Object, e As EventArgs) Handles Me.MaximizedBoundsChanged
        ResizeControls()
    End Sub

    ''' <summary>
    ''' Keeps the log list 30 pixels narrower than the form. Both resize events call it.
    ''' </summary>
    Sub ResizeControls()
        ListBox1.Width = Width - 30
    End Sub

    Private Sub btnUploadManually_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUploadManually.Click
        ' The button stays disabled for the whole attempt, and each branch at the end enables it
        ' again.
        btnUploadManually.Enabled = False
        AddToLog("DEBUG CLICKED BTNMANUALLY", True)
        ' bOfflineByUser records that the user had gone offline, so both branches below restore
        ' offline after the attempt.
        Dim bOfflineByUser As Boolean = False
        If (iOnline = iServerStatus.OfflineByUser) Then
            AddToLog("Temporary leaving Offline by User", False)
            bOfflineByUser = True
        End If
        ' Queues are filled and uploaded first, and then the server status is checked again.
        FillAndUploadQueues(iSources.Manually, False, False)
        CheckServerStatus()
        ' A user-chosen offline state is overridden here so the manual upload can go ahead. The
        ' one-second ADUSleep lets the status change settle before it is checked again.
        If (Not iOnline = iServerStatus.Online) Then
            If (iOnline = iServerStatus.OfflineByUser) Then
                ChangeServerStatus(iServerStatus.Online, True)
            End If
        End If
        ADUSleep(1000)
        If (Not iOnline = iServerStatus.Online) Then
            AddToLog("Manually uploading not possibile, Server is offline.", False)
            btnUploadManually.Enabled = True
            If (bOfflineByUser) Then
                ChangeServerStatus(iServerStatus.OfflineByUser, True)
                AddToLog("Changed back to Offline by User", False)
            End If
        Else
            ' The upload runs only when the server is online. In both branches a user who was
            ' offline before is put back to offline afterwards.
            UploadFromQueue()
            If (bOfflineByUser) Then
                ChangeServerStatus(iServerStatus.OfflineByUser, True)
                AddToLog("Changed back to Offline by User", False)
            End If
            btnUploadManually.Enabled = True
        End If
    End Sub

    Private Sub btnConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfiguration.Click
        AddToLog("DEBUG CLICKED BTNCONFIGURATION", True)
        ' Setting bCancel and calling HandleCancel stops active uploads before the configuration
        ' dialog opens.
        bCancel = True
        HandleCancel()
        Dim frm As New Configuration
        frm.ShowDialog()
        ' Settings are read again after the modal dialog closes, because the user may have changed
        ' them.
        bDossier = MyITGet("EnableDossier")
        bBattleResults = HasBattleResultsEnabled()

        ' Each guard ends by calling NothingToDo when dossier upload is off, no dossier rows are
        ' known, or the dossier file is missing.
        If Not bDossier Then
            NothingToDo()
            Exit Sub
        End If

        If oTableDossiers.Rows.Count = 0 Then
            NothingToDo()
            Exit Sub
        End If

        If Not GetDossierFile().Exists Then
            NothingToDo()
            Exit Sub
        End If

        ' Clears the whole queue and then queues the current dossier again, so work from the old
        ' configuration does not linger.
        oTableQueue.Rows.Clear()
        ChangeDossier(GetDossierFile().FullName, True)

        FillAndUploadQueues(iSources.Configuration, False, False)

        AskForMods()


        ' Removing each handler before adding it keeps exactly one subscription, however often the
        ' button is clicked. In VB, RemoveHandler on a handler that is not attached does nothing.
        RemoveHandler lblModBRR.Click, AddressOf lblModBRR_Click
        RemoveHandler lblModATS.Click, AddressOf lblModATS_Click

        AddHandler lblModATS.Click, AddressOf lblModATS_Click
        AddHandler lblModBRR.Click, AddressOf lblModBRR_Click
    End Sub

    Public Sub AskForMods()
        ' Runs only while online. A non-empty reminder value means the question was already
        ' handled. The reminder is set to 1 whatever the user answers, so each mod is offered at
        ' most once.
        If (iOnline = iServerStatus.Online) Then
            'ATS
            If (MyITGetNotZero("Reminder_ATS").Trim.Length = 0) Then
                If (Not HasATSEnabled()) Then
                    If (MsgBox("Enable Advanced Tank Statistics? This will collect more data from your garage like tank and crew configuration.", vbQuestion + vbYesNo, Me.Text) = vbYes) Then
                        ModInstaller.GI.InstallMod("ATS")
                        ' HasATSEnabled is called again after installing, so the result of the new
                        ' install is picked up.
                        HasATSEnabled()
                    End If
                End If
                MyITSet("Reminder_ATS", 1)
            End If
            'BRR
            If (MyITGetNotZero("Reminder_BRR").Trim.Length = 0) Then
                If (Not HasBRREnabled()) Then
                    If (MsgBox("Enable Battle Results Retriever? Don't ever miss a Battle Result.", vbQuestion + vbYesNo, Me.Text) = vbYes) Then
                        ModInstaller.GI.InstallMod("BRR")
                        HasBRREnabled()
                    End If
                End If
                MyITSet("Reminder_BRR", 1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A missing file disables manual upload and opens the configuration dialog. Otherwise the
    ''' change is logged, shown in the list only when bMessage is True.
    ''' </summary>
    Public Sub ChangeDossier(ByVal sDossier As String, ByVal bMessage As Boolean)
        AddToLog("DEBUG CHANGE DOSSIER: " & sDossier, True)

        If (Not File.Exists(sDossier)) Then
            AddToLog("Error: Cannot find Dossier cache file")
            btnUploadManually.Enabled = False
            btnConfiguration.PerformClick()
        Else
            If (bMessage) Then
                AddToLog(String.Format("Changed dossier to {0}.{1}", getUsername(GetDossierFile().Name), getRealm(GetDossierFile().Name)))
            Else
                AddToLog(String.Format("Changed dossier to {0}.{1}", getUsername(GetDossierFile().Name), getRealm(GetDossierFile().Name)), True)
            End If
            ' While online, the dossier is queued and its last-write time is recorded, so
            ' FillQueues will not queue the same unchanged file again. If the time cannot be read,
            ' the current time is used.
            If (iOnline = iServerStatus.Online) Then
                AddToQueue(iQueueTypes.Dossier, GetDossierFile().FullName, False)
                Try
                    oDateLastDossierDate = GetDossierFile().LastWriteTime
                Catch ex As Exception
                    oDateLastDossierDate = Date.Now
                End Try
                oDateLastDossierUpload = Date.Now
            End If
        End If
    End Sub

    ''' <summary>
    ''' When the move-to-background setting is on, closing the window is cancelled and the window is
    ''' hidden to the tray.
    ''' </summary>
    Private Sub MyBase_Closing(ByVal Source As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If (MyITGet("EnableExitMoveToBackground")) Then
            e.Cancel = True
            MoveToTray()
        End If
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' With the same setting, Exit only hides the window to the tray.
        If (MyITGet("EnableExitMoveToBackground")) Then
            MoveToTray()
            Exit Sub
        End If

        Dim bExit As Boolean = True

        ' DoExit ends the process with End, so nothing after a DoExit call runs. When offline, the
        ' pending queue is never offered for upload.
        If (Not bDossier) Then
            DoExit()
            Exit Sub
        Else
            ' Queues are refreshed before counting, so the prompt reports the current backlog.
            FillBattleResultQueue()
            FillReplaysQueue()
            FillATSQueue()
            If (iOnline <> iServerStatus.Online) Then
                DoExit()
            End If
        End If

        If (HasItemsInQueue()) Then
            ' The count is the sum of Dossier, BattleResult, Replay and ATS items.
            If (MsgBox(String.Format("There are {0} files remaining for upload", GetTypeItemCountFromQueue(iQueueTypes.Dossier) + _
                                                                                 GetTypeItemCountFromQueue(iQueueTypes.BattleResult) + _
                                                                                 GetTypeItemCountFromQueue(iQueueTypes.Replay) + _
                                                                                 GetTypeItemCountFromQueue(iQueueTypes.ATS) _
                                     ) & vbCrLf & vbCrLf & _
                              "Do you want to upload the remaining files?" & vbCrLf, vbQuestion + vbYesNo, Me.Text) = vbYes) Then
                bConfirmedExit = True
                UploadFromQueue()
                ' If the user chooses to upload, bExit is set to False and the application keeps
                ' running while the queue is sent.
                bExit = False
                bConfirmedExit = True
            Else
                bExit = True
                AddToLog("Exit with active queue", True)
            End If
        End If
        If (bExit) Then
            DoExit()
        End If
    End Sub

    ''' <summary>
    ''' Cancels uploads and hides the tray icon before End. End stops the process at once, so the
    ''' Closing handler does not run.
    ''' </summary>
    Sub DoExit()
        bCancel = True
        HandleCancel()
        Me.NotifyIcon1.Visible = False
        AddToLog("DEBUG REGULAR EXIT", True)
        End
    End Sub

    Private Sub btnMoveToBackground_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveToBackground.Click
        MoveToTray()
    End Sub

    Sub ShowTrayIcon()
        ' The remove-then-add pattern keeps one handler per tray event, even when the icon is
        ' shown many times.
        RemoveHandler NotifyIcon1.Click, AddressOf NotifyIcon1_Click
        RemoveHandler NotifyIcon1.MouseDoubleClick, AddressOf NotifyIcon1_DoubleClick
        RemoveHandler NotifyIcon1.BalloonTipClicked, AddressOf NotifyIcon1_BalloonTipClicked

        AddHandler NotifyIcon1.Click, AddressOf NotifyIcon1_Click
        AddHandler NotifyIcon1.MouseDoubleClick, AddressOf NotifyIcon1_DoubleClick
        AddHandler NotifyIcon1.BalloonTipClicked, AddressOf NotifyIcon1_BalloonTipClicked

        Me.NotifyIcon1.Visible = True
    End Sub

    Sub MoveToTray()

        ShowTrayIcon()
        ' Minimizing and hiding leaves only the tray icon. The balloon then appears because the
        ' form is no longer visible.
        Me.WindowState = FormWindowState.Minimized
        Me.Visible = False
        HandleTrayMessage()
    End Sub

    Sub HandleTrayMessage()
        ' Balloons are shown only while the window is hidden. A non-empty sVersionADU is shown as
        ' a warning instead of the watching message.
        If (Not Me.Visible) Then
            NotifyIcon1.BalloonTipTitle = Me.Text
            If (sVersionADU.Length > 0) Then
                NotifyIcon1.BalloonTipIcon = ToolTipIcon.Warning
                NotifyIcon1.BalloonTipText = sVersionADU
                NotifyIcon1.ShowBalloonTip(3000)
            Else
                NotifyIcon1.BalloonTipIcon = ToolTipIcon.Info
                NotifyIcon1.BalloonTipText = "ADU is watching your game files."
                NotifyIcon1.ShowBalloonTip(3000)
                MyITSet("NotifyWatchingReminder", "1")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Overload for any message; like the overload above it, it does nothing while the window is
    ''' visible.
    ''' </summary>
    Sub HandleTrayMessage(ByVal sMessage As String, ByVal oIcon As ToolTipIcon)
        If (Not Me.Visible) Then
            Me.NotifyIcon1.BalloonTipTitle = Me.Text
            Me.NotifyIcon1.BalloonTipIcon = oIcon
            Me.NotifyIcon1.BalloonTipText = sMessage
            NotifyIcon1.ShowBalloonTip(3000)
        End If
    End Sub

    Sub NotifyIcon1_BalloonTipClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        OpenGUI()
    End Sub

    Sub NotifyIcon1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        OpenGUI()
    End Sub

    ''' <summary>
    ''' Rebuilds the tray menu on every click, so the Online or Offline item matches the current
    ''' iOnline. Open is disabled while the window is already visible.
    ''' </summary>
    Private Sub NotifyIcon1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        oContextMenue.Items.Clear()
        Dim tsOpen As New ToolStripMenuItem("&Open...")
        tsOpen.Image = My.Resources.chart_line_16
        AddHandler tsOpen.Click, AddressOf oOpenGUI_Click
        oContextMenue.Items.Add(tsOpen)
        tsOpen.Enabled = Not Me.Visible
        oContextMenue.Items.Add("-")

        ' Only one of Go Offline or Go Online is added, chosen by whether the status is exactly
        ' Online.
        If (iOnline = iServerStatus.Online) Then
            Dim tsOffline As New ToolStripMenuItem("Go O&ffline")
            tsOffline.Image = My.Resources.nav_plain_red_16
            AddHandler tsOffline.Click, AddressOf oGoOffline_Click
            oContextMenue.Items.Add(tsOffline)
        Else
            Dim tsOnline As New ToolStripMenuItem("Go &Online")
            tsOnline.Image = My.Resources.nav_plain_green_16
            AddHandler tsOnline.Click, AddressOf oGoOnline_Click
            oContextMenue.Items.Add(tsOnline)
        End If
        oContextMenue.Items.Add("-")
        Dim tsConfiguration As New ToolStripMenuItem("&Configuration")
        tsConfiguration.Image = btnConfiguration.Image
        AddHandler tsConfiguration.Click, AddressOf oConfiguration_Click
        oContextMenue.Items.Add(tsConfiguration)
        oContextMenue.Items.Add("-")

        Dim tsSupport As New ToolStripMenuItem("Get &Support")
        tsSupport.Image = btnDonate.Image
        AddHandler tsSupport.Click, AddressOf oSupport_Click
        oContextMenue.Items.Add(tsSupport)

        Dim tsInvest As New ToolStripMenuItem("&Donate")
        tsInvest.Image = btnDonate.Image
        AddHandler tsInvest.Click, AddressOf oDonate_Click
        oContextMenue.Items.Add(tsInvest)

        oContextMenue.Items.Add("-")
        Dim tsProfile As New ToolStripMenuItem("&Visit your &Profile")
        tsProfile.Image = btnVisit.Image
        AddHandler tsProfile.Click, AddressOf oVisitYourProfile_Click
        oContextMenue.Items.Add(tsProfile)

        Dim tsQuickSummary As New ToolStripMenuItem("&Quick Summary")
        tsQuickSummary.Image = btnQuickSummary.Image
        AddHandler tsQuickSummary.Click, AddressOf oQuickSummary_Click
        oContextMenue.Items.Add(tsQuickSummary)

        oContextMenue.Items.Add("-")
        Dim tsCheckAndUpload As New ToolStripMenuItem("Check and &Upload")
        tsCheckAndUpload.Image = btnUploadManually.Image
        AddHandler tsCheckAndUpload.Click, AddressOf oCheckAndUpload_Click
        oContextMenue.Items.Add(tsCheckAndUpload)

        oContextMenue.Items.Add("-")
        Dim tsExit As New ToolStripMenuItem("E&xit ADU")
        tsExit.Image = btnExit.Image
        AddHandler tsExit.Click, AddressOf oExit_Click
        oContextMenue.Items.Add(tsExit)

        Me.NotifyIcon1.ContextMenuStrip = oContextMenue
    End Sub

    Sub oOpenGUI_Click()
        OpenGUI()
    End Sub

    ''' <summary>
    ''' OpenGUI runs first so the summary opens with the main window visible.
    ''' </summary>
    Sub oQuickSummary_Click()
        OpenGUI()
        btnQuickSummary.PerformClick()
    End Sub

    Sub oCheckAndUpload_Click()
        HandleTrayMessage("Performing Check and Upload...", ToolTipIcon.Info)
        btnUploadManually.PerformClick()
    End Sub

    Sub oDonate_Click()
        btnDonate.PerformClick()
    End Sub

    Sub oSupport_Click()
        btnVisitSupport.PerformClick()
    End Sub

    Sub oConfiguration_Click()
        OpenGUI()
        btnConfiguration.PerformClick()
    End Sub

    ''' <summary>
    ''' Go Online and Go Offline both click btnOffline, whose handler chooses the direction from
    ''' iOnline.
    ''' </summary>
    Sub oGoOnline_Click()
        btnOffline.PerformClick()
    End Sub

    Sub oGoOffline_Click()
        btnOffline.PerformClick()
    End Sub

    Sub oVisitYourProfile_Click()
        btnVisit.PerformClick()
    End Sub

    Sub oExit_Click()
        DoExit()
    End Sub

    ''' <summary>
    ''' Setting TopMost to True and then False brings the window to the front without leaving it
    ''' always on top.
    ''' </summary>
    Sub OpenGUI()
        Me.Visible = True
        Me.TopMost = True
        Me.TopMost = False
        Me.Opacity = 100
        Me.ShowInTaskbar = True
        Me.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Owner-draws each log row. The keyword checks run in order and a later match replaces an
    ''' earlier colour, so a row containing both "SUCCESS" and "FAILED" is drawn in Crimson. Any
    ''' drawing error is ignored.
    ''' </summary>
    Private Sub listBox1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox1.DrawItem
        e.DrawBackground()
        Dim oBrush As Brush = Brushes.Black
        ' Index -1 occurs when the list has no items; only the background is drawn then.
        If (e.Index > -1) Then
            Try
                If (ListBox1.Items(e.Index).ToString().ToUpper.Contains("NOTICE")) Then
                    oBrush = Brushes.DarkOrange
                End If
                If (ListBox1.Items(e.Index).ToString().ToUpper.Contains("SUCCESS")) Then
                    oBrush = Brushes.DarkGreen
                End If
                If (ListBox1.Items(e.Index).ToString().ToUpper.Contains("ERROR OCCURRED")) Then
                    oBrush = Brushes.Crimson
                End If
                If (ListBox1.Items(e.Index).ToString().ToUpper.Contains("ERROR: ")) Then
                    oBrush = Brushes.Crimson
                End If
                If (ListBox1.Items(e.Index).ToString().ToUpper.Contains("FAILED")) Then
                    oBrush = Brushes.Crimson
                End If
                If (ListBox1.Items(e.Index).ToString().ToUpper.Contains("IMPORTANT: ")) Then
                    oBrush = Brushes.Crimson
                End If
                If (ListBox1.Items(e.Index).ToString().ToUpper.Contains("ALERT: ")) Then
                    oBrush = Brushes.DarkRed
                End If
                If (ListBox1.Items(e.Index).ToString().ToUpper.Contains("WARNING: ")) Then
                    oBrush = Brushes.Red
                End If
                If (ListBox1.Items(e.Index).ToString().ToUpper.Contains("DEBUG: ")) Then
                    oBrush = Brushes.Gray
                End If
                If ((ListBox1.Items(e.Index).ToString().ToUpper.Contains("OFFLINE: ") Or ListBox1.Items(e.Index).ToString().ToUpper.Contains("ONLINE: "))) Then
                    oBrush = Brushes.Blue
                End If

                ' A new font is created for each row and disposed after drawing.
                Dim oFont As New Font("Tahoma", 8.25, FontStyle.Regular, GraphicsUnit.Point, 0)
                e.Graphics.DrawString(ListBox1.Items(e.Index), _
                                     oFont, _
                                     oBrush, _
                                     New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                oFont.Dispose()
            Catch ex As Exception
            End Try

        End If
    End Sub

    Private Sub btnCopyLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyLog.Click
        CopyListBoxToClipboard(ListBox1)
        AddToLog("DEBUG COPY LOG", True)
        MsgBox("The content of the Log has been copied to your Clipboard." & vbCrLf & vbCrLf & _
                       "In case you need help, use Paste (CTRL-V) to insert the content to the support thread, so Dorlalia can have a look what is going wrong." & vbCrLf, vbInformation, Me.Text)
    End Sub

    ''' <summary>
    ''' Handler for unhandled exceptions. It dumps the queue table, logs the message, shows the full
    ''' exception text in a dialog and then ends the process with End.
    ''' </summary>
    Private Sub ExceptionHandler(ByVal sender As System.Object, ByVal e As UnhandledExceptionEventArgs)
        PrintTable(oTableQueue, True)
        Dim ex As Exception = DirectCast(e.ExceptionObject, Exception)
        Dim myErr As String = ex.Message.ToString
        ' Only the logged copy is cut to 500 characters; the dialog shows the full message and
        ' stack trace.
        If (myErr.Length > 500) Then
            myErr = myErr.Substring(0, 500)
        End If
        AddToLog("DEBUG EXCEPTION " & ex.Message & " " & myErr, True)

        Dim frm As New ReportError()
        frm.txtError.Text = "Error occured. Please Copy&Paste and report to support@dossier-stats.example - Thanks."
        frm.txtError.Text += vbCrLf & vbCrLf & ex.Message & vbCrLf & vbCrLf & ex.ToString()
        frm.txtError.Text += vbCrLf & vbCrLf
        If (ex.InnerException IsNot Nothing) Then
            frm.txtError.Text += ex.InnerException.ToString
        End If
        frm.ShowDialog()
        frm.Dispose()
        End
    End Sub

    ''' <summary>
    ''' Pads one-digit values with a zero: 7 becomes "07" and 12 stays "12".
    ''' </summary>
    Public Function EnsureDateTimeString(ByVal iValue As Integer) As String
        Dim s As String = iValue.ToString
        If (s.Length = 1) Then
            s = "0" & s
        End If
        Return s
    End Function

    Private Sub btnOffline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOffline.Click
        ' When online, the user goes offline and "Offline" is saved as 1. When checking or offline
        ' by user, a connection check runs. Any other status skips both and only fills the queues.
        If (iOnline = iServerStatus.Online) Then
            ChangeServerStatus(iServerStatus.OfflineByUser, False)
            MyITSet("Offline", "1")
        ElseIf ((iOnline = iServerStatus.Checking) Or (iOnline = iServerStatus.OfflineByUser)) Then
            AddToLog("Trying to connect...")
            ' Moves oLastCheck back one day before CheckServerStatus runs, so the last check looks
            ' a day old.
            oLastCheck = Date.Now.AddDays(-1)
            ChangeServerStatus(iServerStatus.Checking, False)
            CheckServerStatus()
            ' A status still at Checking means there is no connection yet. Only Online clears the
            ' saved offline flag and runs the version checks.
            If (iOnline = iServerStatus.Checking) Then
                AddToLog("Offline: Have to stay offline, but will check for connectivity regulary")
            ElseIf (iOnline = iServerStatus.Online) Then
                MyITSet("Offline", "0")
                CheckForNewVersionADU()
                CheckForNewVersionMods()
            End If
        End If
        ' Runs in every branch, so queues are filled after each toggle.
        FillAndUploadQueues(iSources.Manually, False, False)
    End Sub

    ''' <summary>
    ''' Fills every queue, starting with the offline cache. The dossier is queued again only if more
    ''' than 15 minutes have passed since its last upload and its last-write time has changed.
    ''' </summary>
    Public Sub FillQueues()
        AddToLog("DEBUG FILL START", True)
        UploadOfflineCache()
        FillBattleResultQueue()
        FillReplaysQueue()
        FillATSQueue()
        If (Not GetDossierFile() Is Nothing) Then
            ' For example, with the last upload 10 minutes ago nothing is queued and "MIN10" is
            ' logged. After 20 minutes with an unchanged file, "LWT" is logged instead.
            If (oDateLastDossierUpload < Date.Now.AddMinutes(-15)) Then
                ' Refresh reads the file attributes again before the last-write time is compared.
                GetDossierFile().Refresh()
                If (oDateLastDossierDate <> GetDossierFile().LastWriteTime) Then
                    AddToQueue(iQueueTypes.Dossier, GetDossierFile().FullName, True)
                    oDateLastDossierDate = GetDossierFile().LastWriteTime
                    oDateLastDossierUpload = Date.Now
                Else
                    AddToLog("DOSSIER ADD LWT", True)
                End If
            Else
                AddToLog("DOSSIER ADD MIN10", True)
            End If
        End If
        PrintRemaining()
        AddToLog("DEBUG FILL END", True)
    End Sub

#End Region
End Class
