' Runs the settings form. On load it reads each stored option through cRegistry, fills the
' controls, and lists the dossier files found in the dossier cache path, grouped by user and
' realm. Only after that does it attach the change handlers. From then on, most controls write
' their own registry key as soon as they change. Closing through btnClose also stores the chosen
' dossier row, the overrides and the token, then hands off to the uploader. The cached ATS and BRR
' flags drive the mod panel and are reread around each install or uninstall.
Imports Microsoft.Win32
Imports System.IO

Public Class Configuration

    ''' <summary>
    ''' Rebuilt from scratch by each GetDossiers call and bound to GridDossier through a
    ''' BindingSource, so the grid columns follow the order in which its columns are added.
    ''' </summary>
    Dim oTableDossier As New DataTable()
    Dim oTableBattleResult As New DataTable()
    ''' <summary>
    ''' Field initializers run once, when the form is constructed. After that, these flags change
    ''' only through the install and uninstall buttons and the choice of the WoT root.
    ''' </summary>
    Dim bATSStatus As Boolean = ModInstaller.GI.GetModStatus("ATS")
    Dim bBRRStatus As Boolean = ModInstaller.GI.GetModStatus("BRR")

    Public oBattleResultsFolder As DirectoryInfo

    ''' <summary>
    ''' Control values are set first and most change handlers are attached only at the end. This
    ''' keeps the initial assignments from running HandleChecks or the backup handlers while the
    ''' form is half filled. Handlers bound with Handles (for example chkLaunchQuickSummary or
    ''' rdDossierAutomatic) still fire here and write back the value just read.
    ''' </summary>
    Sub MyBase_Load() Handles MyBase.Load

        ' The third tab page (index 2) is removed each time the form loads, so it is never shown.
        TabControl1.TabPages.Remove(TabControl1.TabPages.Item(2))


        ' The stored user and realm only preselect a grid row; the override boxes below are filled
        ' separately from their own keys.
        GetDossiers(cRegistry.MyITGet("DossierUser"), cRegistry.MyITGet("DossierRealm"))
        txtUsername.Text = cRegistry.MyITGet("DossierUserOverride")
        txtRealm.Text = cRegistry.MyITGet("DossierRealmOverride")

        ' A stored value shorter than 3 characters counts as unset. For example, "0" (length 1) is
        ' replaced by the game root plus "\replays", and that path is saved at once.
        If cRegistry.MyITGet("ReplayDirectory").Trim.Length < 3 Then
            txtReplayDirectory.Text = ActiveDossierUploader.GetWoTRoot(False) & "\replays"
            cRegistry.MyITSet("ReplayDirectory", txtReplayDirectory.Text)
        Else
            txtReplayDirectory.Text = cRegistry.MyITGet("ReplayDirectory").Trim
        End If


        ' handle the decision what to do with Battle Results
        chkLaunchQuickSummary.Enabled = False
        ' Defaults before the stored choice is applied: battle results off and the summary
        ' checkbox disabled, which stays in force when EnableDossier is off.
        rdBattleResultReplaysEnable.Checked = False
        rdBattleResultEnable.Checked = False
        rdBattleResultDisable.Checked = True

        ' Check for wotreplays.org Settings
        If (ActiveDossierUploader.HasReplaysWoTReplaysOrgEnabled) Then
            chkWoTReplaysOrg.Checked = True
        End If

        ' Token
        txtToken.Text = cRegistry.MyITGet("Token").Trim

        ' The replays choice wins over the battle results choice when both report enabled, because
        ' it is tested first.
        If cRegistry.MyITGet("EnableDossier") Then   ' Decision stands, if enabled
            rdDossierAutomatic.Checked = True

            ' handle the decision what to do with Battle Results
            txtReplayDirectory.Enabled = False
            btnChangeReplays.Enabled = False
            lblDirectory.Enabled = False

            If (ActiveDossierUploader.HasReplaysEnabled) Then
                rdBattleResultDisable.Checked = False
                rdBattleResultEnable.Checked = False
                rdBattleResultReplaysEnable.Checked = True
                txtReplayDirectory.Enabled = True
                btnChangeReplays.Enabled = True
                lblDirectory.Enabled = True
                chkLaunchQuickSummary.Enabled = True
            ElseIf (ActiveDossierUploader.HasBattleResultsEnabled) Then
                rdBattleResultDisable.Checked = False
                rdBattleResultEnable.Checked = True
                rdBattleResultReplaysEnable.Checked = False
                txtReplayDirectory.Enabled = False
                btnChangeReplays.Enabled = False
                lblDirectory.Enabled = False
                chkLaunchQuickSummary.Enabled = True
            End If
        End If

        ' Runs whether or not EnableDossier is set, and re-asserts the disabled state when neither
        ' battle results nor replays are enabled.
        If (Not (ActiveDossierUploader.HasBattleResultsEnabled) And (Not (ActiveDossierUploader.HasReplaysEnabled))) Then
            rdBattleResultDisable.Checked = True
            rdBattleResultEnable.Checked = False
            rdBattleResultReplaysEnable.Checked = False
            chkLaunchQuickSummary.Enabled = False
        End If


        ' Backup
        If cRegistry.MyITGet("BackupDirectory").Trim.Length < 3 Then    ' workaround...
            ' Same rule as the replay directory: fewer than 3 characters falls back to the drive
            ' root, which is written back so later reads see a usable path.
            lblBackupDir.Text = "C:\"
            cRegistry.MyITSet("BackupDirectory", lblBackupDir.Text)
        Else
            lblBackupDir.Text = cRegistry.MyITGet("BackupDirectory").Trim
        End If

        ' The master Backup flag decides whether the backup sub-options and the directory controls
        ' can be edited; the sub-option check states below are restored either way.
        If cRegistry.MyITGet("Backup") Then ' Decision stands, if enabled
            chkBackup.Checked = True
            SetBackupOptions(True)
        Else
            SetBackupOptions(False)
        End If

        If cRegistry.MyITGet("BackupDossier") Then   ' Decision stands, if enabled
            chkBackupDossier.Checked = True
        End If

        If cRegistry.MyITGet("BackupBattleResults") Then   ' Decision stands, if enabled
            chkBackupBattleResults.Checked = True
        End If

        If cRegistry.MyITGet("BackupReplays") Then   ' Decision stands, if enabled
            chkBackupReplays.Checked = True
        End If

        If cRegistry.MyITGet("BackupJSON") Then   ' Decision stands, if enabled
            chkBackupJSON.Checked = True
        End If

        If cRegistry.MyITGet("DeleteReplays") Then  ' Decision stands, if enabled
            chkDeleteReplays.Checked = True
        End If

        If cRegistry.MyITGet("LaunchQuickSummary") Then  ' Decision stands, if enabled
            chkLaunchQuickSummary.Checked = True
        End If

        If cRegistry.MyITGet("EnableStartupMoveToBackground") Then ' Decision stands, if enabled
            chkStartupMoveToBackground.Checked = True
        End If

        If cRegistry.MyITGet("EnableExitMoveToBackground") Then ' Decision stands, if enabled
            chkExitMoveToBackground.Checked = True
        End If


        If cRegistry.MyITGet("DisableSystemProxy") Then    ' Decision stands, if enabled
            chkSystemProxy.Checked = True
        End If

        ' Persists EnableDossier from the radio state and enables or disables the grid and the
        ' battle results panel to match.
        HandleCheckDossier()

        ' The text labels are filled explicitly here because the ValueChanged handlers that
        ' normally update them are not attached yet. The polling value is stored in seconds and
        ' converted to the slider's interval scale.
        oThrottleSpeed.Value = ActiveDossierUploader.GetThrottleSpeed()
        txtThrottleSpeed.Text = ActiveDossierUploader.GetThrottleText(oThrottleSpeed.Value)

        oPollingInterval.Value = ActiveDossierUploader.ConvertSecondsToInterval(ActiveDossierUploader.GetPollingInterval())
        txtPollingInterval.Text = ActiveDossierUploader.GetPollingIntervalText(oPollingInterval.Value)

        lblWoTRoot.Text = cRegistry.MyITGet("WoTRoot").Trim

        ' Attached only after every control above has its final value, so none of these handlers
        ' writes the registry during load.
        AddHandler oPollingInterval.ValueChanged, AddressOf oPollingInterval_ValueChanged
        AddHandler oThrottleSpeed.ValueChanged, AddressOf oThrottleSpeed_ValueChanged
        AddHandler chkBackup.CheckedChanged, AddressOf chkBackup_CheckedChanged
        AddHandler chkBackupBattleResults.CheckedChanged, AddressOf chkBackupBattleResults_CheckedChanged
        AddHandler chkBackupDossier.CheckedChanged, AddressOf chkBackupDossier_CheckedChanged
        AddHandler chkBackupReplays.CheckedChanged, AddressOf chkBackupReplays_CheckedChanged
        AddHandler chkBackupJSON.CheckedChanged, AddressOf chkBackupJSON_CheckedChanged
        AddHandler rdBattleResultDisable.CheckedChanged, AddressOf HandleChecks
        AddHandler rdBattleResultEnable.CheckedChanged, AddressOf HandleChecks
        AddHandler rdBattleResultReplaysEnable.CheckedChanged, AddressOf HandleChecks
        AddHandler chkWoTReplaysOrg.CheckedChanged, AddressOf HandleChecks

        ' Shows the state held in the flags set by the field initializers when the form was
        ' constructed.
        PrintATSStatus()
        PrintBRRStatus()

    End Sub

    Private Sub rdDossierUploadDisable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Builds one table row per user and realm pair, not one per file. Each further file for the
    ''' same pair raises ConnectedDossiers and keeps the newest write time. For example, two .dat
    ''' files for the same user and realm written at 10:00 and 11:00 give one row with
    ''' ConnectedDossiers 2 and LastChange 11:00. The grid then lists the rows newest first and
    ''' tries to reselect the given user and realm.
    ''' </summary>
    Public Sub GetDossiers(ByVal sDossierName As String, ByVal sDossierRealm As String)

        oTableDossier.Clear()
        ' Columns are cleared as well as rows, so a repeated call does not add duplicate columns.
        oTableDossier.Columns.Clear()

        oTableDossier.Columns.Add("Path")
        oTableDossier.Columns.Add("File")
        oTableDossier.Columns.Add("User")
        oTableDossier.Columns.Add("Server")
        oTableDossier.Columns.Add("Realm")
        oTableDossier.Columns.Add("ConnectedDossiers")
        ' Typed as DateTime so the LastChange comparison and the descending sort work on dates
        ' rather than text.
        oTableDossier.Columns.Add("LastChange", System.Type.GetType("System.DateTime"))

        ' Without the folder or at least one .dat file, the program cannot continue, and End
        ' terminates the process right after the message.
        If Not Directory.Exists(ActiveDossierUploader.sDossierPath) OrElse Directory.GetFiles(ActiveDossierUploader.sDossierPath, "*.dat").Length = 0 Then
            MsgBox("Cannot find dossier cache path and dossier files. " & Chr(13) + Chr(10) & "Please verify your WoT installation." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & ActiveDossierUploader.sDossierPath, MsgBoxStyle.Critical)
            End
        End If

        For Each sFile As String In Directory.GetFiles(ActiveDossierUploader.sDossierPath, "*.dat")
            Dim oFileInfo As System.IO.FileInfo = New System.IO.FileInfo(sFile)
            ' Only files for which CheckForNulledDossierFile returns True are listed; the others
            ' are skipped silently.
            If ActiveDossierUploader.CheckForNulledDossierFile(oFileInfo) Then

                Dim sFileOnly As String = oFileInfo.Name
                ' Element 0 is treated as the server and element 1 as the user, matching the
                ' Server and User columns filled below.
                Dim aName() As String = ActiveDossierUploader.GetNameFromDossier(sFileOnly, False, True)

                Dim sServer As String = ActiveDossierUploader.GetServerRealm(aName(0))

                Dim dRows() As DataRow = Nothing
                Try
                    ' The filter is built by string concatenation. If it cannot be evaluated, the
                    ' exception is caught and that file is skipped instead of stopping the scan.
                    dRows = oTableDossier.Select("User='" & aName(1) & "' AND Realm='" & sServer & "'")
                Catch ex As Exception
                    Continue For
                End Try

                If dRows.Length = 0 Then
                    ' LoadDataRow with True accepts the new row at once, so the table holds no
                    ' pending changes.
                    oTableDossier.LoadDataRow(New Object() {oFileInfo.Directory, oFileInfo.Name, aName(1), aName(0), sServer, 1, oFileInfo.LastWriteTime}, True)
                Else
                    If dRows(0)("LastChange") < oFileInfo.LastWriteTime Then
                        dRows(0)("LastChange") = oFileInfo.LastWriteTime
                    End If
                    dRows(0)("ConnectedDossiers") = CInt(dRows(0)("ConnectedDossiers")) + 1
                    ' Accepts the edited row so the counter and date stay as committed values.
                    dRows(0).AcceptChanges()
                End If

            End If

        Next

        ' Reached when files existed but none passed the check, so the table stayed empty.
        If oTableDossier.Select.Length = 0 Then
            ActiveDossierUploader.ExitNoDossier()
        End If

        Dim oSource As New BindingSource()
        oSource.DataSource = oTableDossier
        ' Newest LastChange first, so with several accounts the most recently used one is at the
        ' top.
        oSource.Sort = "LastChange DESC"
        GridDossier.DataSource = oSource

        GridDossier.AutoGenerateColumns = True
        ' Grid indices follow the table's column order: 0 Path, 1 File, 2 User, 3 Server, 4 Realm,
        ' 5 ConnectedDossiers, 6 LastChange. The first three hidden ones are Path, File and
        ' Server.
        GridDossier.Columns(0).Visible = False
        GridDossier.Columns(1).Visible = False
        GridDossier.Columns(3).Visible = False
        GridDossier.Columns(2).Width = 300
        GridDossier.Columns(4).Width = 700

        GridDossier.Columns(5).HeaderText = "Connected Dossiers"
        GridDossier.Columns(6).Width = 100

        GridDossier.AutoResizeColumns()
        GridDossier.EditMode = DataGridViewEditMode.EditProgrammatically    ' Disable editing
        GridDossier.SelectionMode = DataGridViewSelectionMode.FullRowSelect ' Set to FullRowSelect

        ' A single row is always selected. With more rows, only a row whose user and realm match
        ' the stored values, ignoring case, is selected; if none match, the loop ends without a
        ' selection.
        If GridDossier.Rows.Count = 1 Then
            GridDossier.Rows(0).Selected = True
            Exit Sub
        Else
            For Each drow As DataGridViewRow In GridDossier.Rows
                drow.Selected = False
                If sDossierName.ToUpper = drow.Cells(2).Value.ToString.ToUpper And sDossierRealm.ToUpper = drow.Cells(4).Value.ToString.ToUpper Then
                    drow.Selected = True
                    Exit Sub
                End If
            Next
        End If

    End Sub

    Private Sub chkSystemProxy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSystemProxy.CheckedChanged
        If chkSystemProxy.Checked Then
            cRegistry.MyITSet("DisableSystemProxy", "1")
        Else
            cRegistry.MyITSet("DisableSystemProxy", "0")
        End If
    End Sub

    Private Sub GridDossier_Click(sender As Object, e As EventArgs) Handles GridDossier.Click
        If GridDossier.SelectedCells.Count = 0 Then Exit Sub
        ' Takes positions 2 and 4 of the selected cells, the same positions btnClose_Click saves
        ' as user and realm, and copies them into the override boxes.
        txtUsername.Text = GridDossier.SelectedCells(2).Value.ToString()
        txtRealm.Text = GridDossier.SelectedCells(4).Value.ToString()
    End Sub

    Private Sub GridDossier_DoubleClick(sender As Object, e As EventArgs) Handles GridDossier.DoubleClick
        btnClose.PerformClick()
    End Sub

    Private Sub GridBattleResults_DoubleClick(sender As Object, e As EventArgs)
        btnClose.PerformClick()
    End Sub

    ''' <summary>
    ''' This can run more than once per click, because it handles all three radios and
    ''' chkWoTReplaysOrg and also sets radio states itself. Each run derives the same registry
    ''' values from the current radio states, so repeated runs give the same result.
    ''' </summary>
    Sub HandleChecks()
        If (rdBattleResultDisable.Checked) Then
            cRegistry.MyITSet("EnableReplays", "0")
            cRegistry.MyITSet("EnableBattleResults", "0")
            txtReplayDirectory.Enabled = False
            btnChangeReplays.Enabled = False
            lblDirectory.Enabled = False
            chkWoTReplaysOrg.Enabled = False
            rdBattleResultEnable.Checked = False
            rdBattleResultReplaysEnable.Checked = False
            chkLaunchQuickSummary.Enabled = False
        ElseIf (rdBattleResultEnable.Checked) Then
            cRegistry.MyITSet("EnableReplays", "0")
            cRegistry.MyITSet("EnableBattleResults", "1")
            txtReplayDirectory.Enabled = False
            btnChangeReplays.Enabled = False
            lblDirectory.Enabled = False
            rdBattleResultDisable.Checked = False
            rdBattleResultReplaysEnable.Checked = False
            chkWoTReplaysOrg.Enabled = False
            chkLaunchQuickSummary.Enabled = True
        End If

        ' A separate If rather than ElseIf. When the replays radio is checked, it sets
        ' EnableReplays and EnableBattleResults to 1 and re-enables the directory controls,
        ' whatever the first block did.
        If (rdBattleResultReplaysEnable.Checked) Then
            cRegistry.MyITSet("EnableReplays", "1")
            cRegistry.MyITSet("EnableBattleResults", "1")
            txtReplayDirectory.Enabled = True
            btnChangeReplays.Enabled = True
            lblDirectory.Enabled = True
            rdBattleResultDisable.Checked = False
            rdBattleResultEnable.Checked = False
            chkWoTReplaysOrg.Enabled = True
            chkLaunchQuickSummary.Enabled = True
        End If

        ' wotreplays.org check
        If (chkWoTReplaysOrg.Checked) Then ' Decision stands, if enabled
            cRegistry.MyITSet("EnableReplaysWoTReplaysOrg", "1")
        Else
            cRegistry.MyITSet("EnableReplaysWoTReplaysOrg", "0")
        End If
    End Sub

    ''' <summary>
    ''' Called at load and from rdDossierAutomatic's handler. It keeps EnableDossier in the registry
    ''' equal to the radio state.
    ''' </summary>
    Sub HandleCheckDossier()
        If rdDossierAutomatic.Checked Then
            GridDossier.Enabled = True
            pnlBattleResults.Enabled = True
            cRegistry.MyITSet("EnableDossier", "1")
        Else
            GridDossier.Enabled = False
            pnlBattleResults.Enabled = False
            cRegistry.MyITSet("EnableDossier", "0")
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Runs before any settings are saved.
        ActiveDossierUploader.DeleteVBACache()

        ' The chosen user and realm and the overrides are stored only when a grid row is selected;
        ' otherwise the earlier stored values stay.
        If (GridDossier.SelectedRows.Count > 0) Then   ' Workaround
            cRegistry.MyITSet("DossierUser", GridDossier.SelectedCells(2).Value.ToString)
            cRegistry.MyITSet("DossierRealm", GridDossier.SelectedCells(4).Value.ToString)
            cRegistry.MyITSet("DossierUserOverride", txtUsername.Text.Trim)
            cRegistry.MyITSet("DossierRealmOverride", txtRealm.Text.Trim)
            ' Refills the uploader's dossier table for the chosen account right after it is saved.
            ActiveDossierUploader.FillDossierTable(GridDossier.SelectedCells(2).Value.ToString, GridDossier.SelectedCells(4).Value.ToString)
        End If


        ' Token
        cRegistry.MyITSet("Token", txtToken.Text.Trim)


        ' Runs after all settings above are written, just before the form closes.
        ActiveDossierUploader.CheckUploadingParameter()
        Me.Close()
    End Sub

    Private Sub chkStartupMoveToBackground_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStartupMoveToBackground.CheckedChanged
        HandleStartupMoveToBackground()
    End Sub

    Public Sub HandleStartupMoveToBackground()
        If chkStartupMoveToBackground.Checked Then
            cRegistry.MyITSet("EnableStartupMoveToBackground", "1")
        Else
            cRegistry.MyITSet("EnableStartupMoveToBackground", "0")
        End If
    End Sub

    Private Sub chkExitMoveToBackground_CheckedChanged(sender As Object, e As EventArgs) Handles chkExitMoveToBackground.CheckedChanged
        HandleExitMoveToBackground()
    End Sub

    Public Sub HandleExitMoveToBackground()
        If chkExitMoveToBackground.Checked Then
            cRegistry.MyITSet("EnableExitMoveToBackground", "1")
        Else
            cRegistry.MyITSet("EnableExitMoveToBackground", "0")
        End If
    End Sub

    Private Sub Checks_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        HandleChecks()
    End Sub

    Function GetReplayDirectory() As String
        Dim sDirectory As String = txtReplayDirectory.Text.Trim
        ' "none" and "0" both map to a fixed default install path. Any other text is used only if
        ' that directory exists; otherwise the drive root is used as the dialog start.
        If sDirectory = "none" Then
            Return "C:\Games\World_of_Tanks\replays"
        ElseIf sDirectory = "0" Then   ' Added by user
            Return "C:\Games\World_of_Tanks\replays"
        ElseIf System.IO.Directory.Exists(sDirectory) Then
            Return sDirectory
        Else
            Return "C:\"
        End If
    End Function


    Private Sub btnChangeReplays_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeReplays.Click
        Dim fbdSelectReplayDirectory As New FolderBrowserDialog()
        ' The current text only seeds the dialog's starting folder; nothing changes unless the
        ' user confirms with OK.
        fbdSelectReplayDirectory.SelectedPath = GetReplayDirectory()

        If fbdSelectReplayDirectory.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtReplayDirectory.Text = fbdSelectReplayDirectory.SelectedPath
            cRegistry.MyITSet("ReplayDirectory", fbdSelectReplayDirectory.SelectedPath)
        End If
        fbdSelectReplayDirectory.Dispose()
    End Sub

    Private Sub chkDossier_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        HandleCheckDossier()
    End Sub

    Private Sub btnChooseBackupDirectory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChooseBackupDirectory.Click
        Dim fbdSelectDirectory As New FolderBrowserDialog()
        ' An empty label would give the dialog no start folder, so the drive root is put in first.
        If lblBackupDir.Text.Trim.Length = 0 Then   ' Workaround
            lblBackupDir.Text = "C:\"
        End If
        fbdSelectDirectory.SelectedPath = lblBackupDir.Text

        If fbdSelectDirectory.ShowDialog() = Windows.Forms.DialogResult.OK Then
            lblBackupDir.Text = fbdSelectDirectory.SelectedPath
            cRegistry.MyITSet("BackupDirectory", fbdSelectDirectory.SelectedPath)
        End If
        fbdSelectDirectory.Dispose()
    End Sub

    Private Sub chkBackup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If chkBackup.Checked Then ' Decision stands, if enabled
            cRegistry.MyITSet("Backup", "1")
            ' Turning backup on with none of the dossier, battle results or replays options
            ' checked switches all three on. Their handlers then write BackupDossier,
            ' BackupBattleResults and BackupReplays as 1. The JSON option is not part of this
            ' test.
            If Not chkBackupDossier.Checked And Not chkBackupBattleResults.Checked And Not chkBackupReplays.Checked Then
                chkBackupBattleResults.Checked = True
                chkBackupDossier.Checked = True
                chkBackupReplays.Checked = True
            End If
            SetBackupOptions(True)
        Else
            cRegistry.MyITSet("Backup", "0")
            SetBackupOptions(False)
        End If
    End Sub

    ''' <summary>
    ''' The JSON option stays disabled whatever value is passed in; the other backup controls follow
    ''' bValue.
    ''' </summary>
    Public Sub SetBackupOptions(ByVal bValue As Boolean)
        chkBackupBattleResults.Enabled = bValue
        chkBackupDossier.Enabled = bValue
        chkBackupReplays.Enabled = bValue
        chkBackupJSON.Enabled = False ' Deprecated
        lblBackupDir.Enabled = bValue
        btnChooseBackupDirectory.Enabled = bValue
        lblBackupDirectoryLabel.Enabled = bValue
    End Sub

    Private Sub chkBackupDossier_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If chkBackupDossier.Checked Then ' Decision stands, if enabled
            cRegistry.MyITSet("BackupDossier", "1")
        Else
            cRegistry.MyITSet("BackupDossier", "0")
        End If
    End Sub

    Private Sub chkBackupBattleResults_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If chkBackupBattleResults.Checked Then ' Decision stands, if enabled
            cRegistry.MyITSet("BackupBattleResults", "1")
        Else
            cRegistry.MyITSet("BackupBattleResults", "0")
        End If
    End Sub

    Private Sub chkBackupReplays_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If chkBackupReplays.Checked Then ' Decision stands, if enabled
            cRegistry.MyITSet("BackupReplays", "1")
        Else
            cRegistry.MyITSet("BackupReplays", "0")
        End If
    End Sub

    Private Sub chkBackupJSON_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If chkBackupJSON.Checked Then ' Decision stands, if enabled
            cRegistry.MyITSet("BackupJSON", "1")
        Else
            cRegistry.MyITSet("BackupJSON", "0")
        End If
    End Sub

    Private Sub btnChooseDossierManually_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub rdDossierAutomatic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdDossierAutomatic.CheckedChanged
        HandleCheckDossier()
    End Sub

    Private Sub chkDeleteReplays_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDeleteReplays.CheckedChanged
        If chkDeleteReplays.Checked Then ' Decision stands, if enabled
            cRegistry.MyITSet("DeleteReplays", "1")
        Else
            cRegistry.MyITSet("DeleteReplays", "0")
        End If
    End Sub

    Private Sub chkLaunchQuickSummary_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLaunchQuickSummary.CheckedChanged
        If chkLaunchQuickSummary.Checked Then ' Decision stands, if enabled
            cRegistry.MyITSet("LaunchQuickSummary", "1")
        Else
            cRegistry.MyITSet("LaunchQuickSummary", "0")
        End If
    End Sub

    Private Sub oThrottleSpeed_ValueChanged(sender As Object, e As EventArgs)
        ' Only refreshes the label text for the new slider position.
        txtThrottleSpeed.Text = ActiveDossierUploader.GetThrottleText(oThrottleSpeed.Value)
    End Sub

    Private Sub oPollingInterval_ValueChanged(sender As Object, e As EventArgs)
        ' Only refreshes the label text for the new slider position.
        txtPollingInterval.Text = ActiveDossierUploader.GetPollingIntervalText(oPollingInterval.Value)
    End Sub

    Private Sub lblInfoBRR_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblInfoBRR.LinkClicked
        ' Starts the browser with a link to a specified page.
        ActiveDossierUploader.StartBrowser("http://www.jalvavex.net/brr")
    End Sub

    Private Sub lblInfoATS_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblInfoATS.LinkClicked
        ' Starts the browser with a link to a specified page.
        ActiveDossierUploader.StartBrowser("http://www.jalvavex.net/ats")
    End Sub

    ''' <summary>
    ''' The button caption and description switch between install and uninstall wording according to
    ''' bATSStatus.
    ''' </summary>
    Sub PrintATSStatus()
        ' The status comes from the cached flag, which is reread by the install buttons and when
        ' the WoT root is changed.
        lblATSStatus.Text = String.Format("Status: {0}", IIf(bATSStatus = True, "Installed", "NOT Installed"))
        If bATSStatus = True Then
            btnInstallATS.Text = "Uninstall ATS"
            lblATSText.Text = "ATS is installed. Click on the button to uninstall ATS."
        Else
            btnInstallATS.Text = "Install ATS"
            lblATSText.Text = "ATS needs to be installed. Click on the button to install ATS automatically as a Mod into your WoT Installation."
        End If
    End Sub

    Private Sub btnInstallATS_Click(sender As Object, e As EventArgs) Handles btnInstallATS.Click
        ' Install and uninstall need the program to be online. Otherwise nothing changes.
        If ActiveDossierUploader.iOnline <> ActiveDossierUploader.iServerStatus.Online Then
            MsgBox("Installing Mod is only possible while ADU is Online.", MsgBoxStyle.Exclamation, ActiveDossierUploader.Text)
            Return
        End If

        ' The status is read again before acting, so the toggle follows the current state rather
        ' than the flag cached when the form was created.
        bATSStatus = ActiveDossierUploader.HasATSEnabled()
        If bATSStatus = False Then
            ModInstaller.GI.InstallMod("ATS")
        Else
            ModInstaller.GI.UninstallMod("ATS")
        End If

        ' Read once more after the action, so the log and the labels show the actual outcome even
        ' if the install or uninstall had no effect.
        bATSStatus = ActiveDossierUploader.HasATSEnabled()
        If bATSStatus = True Then
            ActiveDossierUploader.AddToLog("ATS is installed", False)
        Else
            ActiveDossierUploader.AddToLog("ATS is not installed", False)
        End If

        PrintATSStatus()
    End Sub

    Private Sub btnInstallBRR_Click(sender As Object, e As EventArgs) Handles btnInstallBRR.Click
        ' Same online requirement as the ATS button; when offline, nothing is changed.
        If ActiveDossierUploader.iOnline <> ActiveDossierUploader.iServerStatus.Online Then
            MsgBox("Installing Mod is only possible while ADU is Online.", MsgBoxStyle.Exclamation, ActiveDossierUploader.Text)
            Return
        End If

        ' Reread before toggling for the same reason as in btnInstallATS_Click, then reread after
        ' the action to report the outcome.
        bBRRStatus = ActiveDossierUploader.HasBRREnabled()
        If bBRRStatus = False Then
            ModInstaller.GI.InstallMod("BRR")
        Else
            ModInstaller.GI.UninstallMod("BRR")
        End If

        bBRRStatus = ActiveDossierUploader.HasBRREnabled()
        If bBRRStatus = True Then
            ActiveDossierUploader.AddToLog("BRR is installed", False)
        Else
            ActiveDossierUploader.AddToLog("BRR is not installed", False)
        End If

        PrintBRRStatus()
    End Sub

    Sub PrintBRRStatus()
        ' Same wording switch as PrintATSStatus, driven by bBRRStatus.
        lblBRRStatus.Text = String.Format("Status: {0}", IIf(bBRRStatus = True, "Installed", "NOT Installed"))
        If bBRRStatus = True Then
            btnInstallBRR.Text = "Uninstall BRR"
            lblBRRText.Text = "BRR is installed. Click on the button to uninstall BRR."
        Else
            btnInstallBRR.Text = "Install BRR"
            lblBRRText.Text = "BRR needs to be installed. With BRR you will not miss any Battle Result! It scans for returning battles and downloads the outstanding Battle Result."
        End If
    End Sub

    Private Sub btnOpenADU_Click(sender As Object, e As EventArgs) Handles btnOpenADU.Click
        ' The folder must exist before Explorer is asked to open it. A failure to start Explorer
        ' is only logged.
        If Not Directory.Exists(ActiveDossierUploader.LocalCachePath) Then
            MsgBox("Cannot find local ADU", MsgBoxStyle.Critical)
            Return
        End If

        Try
            Process.Start(ActiveDossierUploader.LocalCachePath)
        Catch ex As Exception
            ActiveDossierUploader.AddToLog("Unable to start your explorer with the path: " & ex.Message.ToString, False)
        End Try
    End Sub

    Private Sub btnOpenWoT_Click(sender As Object, e As EventArgs) Handles btnOpenWoT.Click
        If Not Directory.Exists(ActiveDossierUploader.sDossierPath) Then
            MsgBox("Cannot find local WoT Dossier Cache Path", MsgBoxStyle.Critical)
            Return
        End If

        Try
            Process.Start(ActiveDossierUploader.sDossierPath)
        Catch ex As Exception
            ActiveDossierUploader.AddToLog("Unable to start your explorer with the path: " & ex.Message.ToString, False)
        End Try
    End Sub

    Private Sub btnReset_Click(sender As Object, e As EventArgs) Handles btnReset.Click
        ' Only Yes proceeds; No and Cancel leave everything untouched.
        If MsgBox("Really delete all settings and local cached data created by ADU?", MsgBoxStyle.YesNoCancel, "Reset ADU") = MsgBoxResult.Yes Then
            Try
                If Directory.Exists(ActiveDossierUploader.LocalCachePath) Then
                    ' Errors while deleting the cache folder or the registry key are swallowed, so
                    ' the reset goes on with whichever step still works.
                    Directory.Delete(ActiveDossierUploader.LocalCachePath, True)
                End If
            Catch ex As Exception
            End Try

            Try
                Registry.CurrentUser.DeleteSubKeyTree("Software\ActiveDossierUploader")
            Catch ex As Exception
            End Try
            MsgBox("ADU settings and data were deleted, exiting now.", MsgBoxStyle.Exclamation)
            End
        End If
    End Sub

    Private Sub btnChooseWoTRoot_Click(sender As Object, e As EventArgs) Handles btnChooseWoTRoot.Click
        ' Both the stored root and the asked flag are cleared before GetWoTRoot(True), so the
        ' lookup starts afresh.
        ActiveDossierUploader.sWoTRoot = String.Empty
        ActiveDossierUploader.bAskedForWoTRoot = False
        ActiveDossierUploader.sWoTRoot = ActiveDossierUploader.GetWoTRoot(True)
        lblWoTRoot.Text = ActiveDossierUploader.sWoTRoot
        ' The mod status depends on the game root, so both flags are reread and redisplayed after
        ' the root changes.
        bATSStatus = ActiveDossierUploader.HasATSEnabled()
        bBRRStatus = ActiveDossierUploader.HasBRREnabled()
        PrintATSStatus()
        PrintBRRStatus()
    End Sub

    Private Sub btnOpenBR_Click(sender As Object, e As EventArgs) Handles btnOpenBR.Click
        Dim folders As Dictionary(Of String, String) = ActiveDossierUploader.GetBattleResultsFolder()
        If folders Is Nothing Then
            MsgBox("Cannot find local WoT Battle Results Path", MsgBoxStyle.Critical)
            Return
        End If
        ' Only the first entry's value is opened, because the loop returns after one pass. An
        ' empty dictionary opens nothing and shows no message.
        For Each pair In folders
            Try
                Process.Start(pair.Value)
            Catch ex As Exception
                ActiveDossierUploader.AddToLog("Unable to start your explorer with the path: " & ex.Message.ToString, False)
            End Try
            Return
        Next
    End Sub

    Private Sub btnOpenWoTReplay_Click(sender As Object, e As EventArgs) Handles btnOpenWoTReplay.Click
        Dim folders As Dictionary(Of String, Integer) = ActiveDossierUploader.GetReplaysFolder()
        If folders Is Nothing Then
            MsgBox("Cannot find local WoT Replays Path", MsgBoxStyle.Critical)
            Return
        End If
        ' Here the folder path is the dictionary key, not the value. As above, only the first
        ' entry is opened.
        For Each pair In folders
            Try
                Process.Start(pair.Key)
            Catch ex As Exception
                ActiveDossierUploader.AddToLog("Unable to start your explorer with the path: " & ex.Message.ToString, False)
            End Try
            Return
        Next
    End Sub

    Private Sub lblGetTokenURL_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblGetTokenURL.LinkClicked
        ' Starts the browser with a link to a specified page.
        ActiveDossierUploader.StartBrowser("http://www.jalvavex.net/token.php")
    End Sub

    Private Sub rdDisableWoWSReplays_CheckedChanged(sender As Object, e As EventArgs) Handles rdDisableWoWSReplays.CheckedChanged
    End Sub

    Private Sub rdEnableWoWSReplays_CheckedChanged(sender As Object, e As EventArgs) Handles rdEnableWoWSReplays.CheckedChanged
    End Sub

    Private Sub chkDeleteWoWSReplays_CheckedChanged(sender As Object, e As EventArgs) Handles chkDeleteWoWSReplays.CheckedChanged
    End Sub

    Private Sub btnSelectWoWSReplayDirectory_Click(sender As Object, e As EventArgs) Handles btnSelectWoWSReplayDirectory.Click
        Dim fbdSelectWoWSReplayDirectory As New FolderBrowserDialog()
        ' The dialog's starting folder comes from GetWoWSReplayDirectory. The confirmed choice is
        ' shown in lblWoWSUploadDirectory and saved as WoWSReplayDirectory.
        fbdSelectWoWSReplayDirectory.SelectedPath = GetWoWSReplayDirectory()

        If fbdSelectWoWSReplayDirectory.ShowDialog() = Windows.Forms.DialogResult.OK Then
            lblWoWSUploadDirectory.Text = fbdSelectWoWSReplayDirectory.SelectedPath
            cRegistry.MyITSet("WoWSReplayDirectory", fbdSelectWoWSReplayDirectory.SelectedPath)
        End If
        fbdSelectWoWSReplayDirectory.Dispose()
    End Sub

    Public Function GetWoWSReplayDirectory() As String
        ' Reads txtReplayDirectory. "none" or "0" gives the fixed default path, an existing
        ' directory is returned as it stands, and anything else gives the drive root.
        Dim sDirectory As String = txtReplayDirectory.Text.Trim
        If sDirectory = "none" Or sDirectory = "0" Then
            Return "C:\Games\World_of_Warships\replays"
        ElseIf System.IO.Directory.Exists(sDirectory) Then
            Return sDirectory
        Else
            Return "C:\"
        End If
    End Function

End Class
