<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Configuration
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Configuration))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtRealm = New System.Windows.Forms.TextBox()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.rdDossierAutomatic = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GridDossier = New System.Windows.Forms.DataGridView()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkExitMoveToBackground = New System.Windows.Forms.CheckBox()
        Me.chkLaunchQuickSummary = New System.Windows.Forms.CheckBox()
        Me.chkStartupMoveToBackground = New System.Windows.Forms.CheckBox()
        Me.chkSystemProxy = New System.Windows.Forms.CheckBox()
        Me.pnlBattleResults = New System.Windows.Forms.GroupBox()
        Me.chkDeleteReplays = New System.Windows.Forms.CheckBox()
        Me.chkWoTReplaysOrg = New System.Windows.Forms.CheckBox()
        Me.lblDirectory = New System.Windows.Forms.Label()
        Me.btnChangeReplays = New System.Windows.Forms.Button()
        Me.txtReplayDirectory = New System.Windows.Forms.Label()
        Me.rdBattleResultReplaysEnable = New System.Windows.Forms.RadioButton()
        Me.rdBattleResultEnable = New System.Windows.Forms.RadioButton()
        Me.rdBattleResultDisable = New System.Windows.Forms.RadioButton()
        Me.pnlBackup = New System.Windows.Forms.GroupBox()
        Me.lblBackupDirectoryLabel = New System.Windows.Forms.Label()
        Me.chkBackupJSON = New System.Windows.Forms.CheckBox()
        Me.btnChooseBackupDirectory = New System.Windows.Forms.Button()
        Me.lblBackupDir = New System.Windows.Forms.Label()
        Me.chkBackupReplays = New System.Windows.Forms.CheckBox()
        Me.chkBackup = New System.Windows.Forms.CheckBox()
        Me.chkBackupDossier = New System.Windows.Forms.CheckBox()
        Me.chkBackupBattleResults = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtPollingInterval = New System.Windows.Forms.Label()
        Me.oPollingInterval = New System.Windows.Forms.TrackBar()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.lblGetTokenURL = New System.Windows.Forms.LinkLabel()
        Me.lblTokenExplain = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtToken = New System.Windows.Forms.TextBox()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.lblBRRStatus = New System.Windows.Forms.Label()
        Me.lblInfoBRR = New System.Windows.Forms.LinkLabel()
        Me.lblBRRText = New System.Windows.Forms.Label()
        Me.btnInstallBRR = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.lblATSStatus = New System.Windows.Forms.Label()
        Me.lblInfoATS = New System.Windows.Forms.LinkLabel()
        Me.lblATSText = New System.Windows.Forms.Label()
        Me.btnInstallATS = New System.Windows.Forms.Button()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnChooseWoTRoot = New System.Windows.Forms.Button()
        Me.lblWoTRoot = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.chkDeleteWoWSReplays = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btnSelectWoWSReplayDirectory = New System.Windows.Forms.Button()
        Me.lblWoWSUploadDirectory = New System.Windows.Forms.Label()
        Me.rdEnableWoWSReplays = New System.Windows.Forms.RadioButton()
        Me.rdDisableWoWSReplays = New System.Windows.Forms.RadioButton()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.txtThrottleSpeed = New System.Windows.Forms.Label()
        Me.oThrottleSpeed = New System.Windows.Forms.TrackBar()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.btnOpenWoTReplay = New System.Windows.Forms.Button()
        Me.btnOpenBR = New System.Windows.Forms.Button()
        Me.btnOpenWoT = New System.Windows.Forms.Button()
        Me.btnOpenADU = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.GridDossier, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.pnlBattleResults.SuspendLayout()
        Me.pnlBackup.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.oPollingInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        CType(Me.oThrottleSpeed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.txtRealm)
        Me.GroupBox1.Controls.Add(Me.txtUsername)
        Me.GroupBox1.Controls.Add(Me.rdDossierAutomatic)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.GridDossier)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(589, 228)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dossier cache file"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(453, 177)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(40, 13)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Realm:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(30, 177)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(55, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Username"
        '
        'txtRealm
        '
        Me.txtRealm.Location = New System.Drawing.Point(456, 193)
        Me.txtRealm.Name = "txtRealm"
        Me.txtRealm.Size = New System.Drawing.Size(127, 21)
        Me.txtRealm.TabIndex = 10
        '
        'txtUsername
        '
        Me.txtUsername.Location = New System.Drawing.Point(28, 193)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(422, 21)
        Me.txtUsername.TabIndex = 9
        '
        'rdDossierAutomatic
        '
        Me.rdDossierAutomatic.Location = New System.Drawing.Point(6, 20)
        Me.rdDossierAutomatic.Name = "rdDossierAutomatic"
        Me.rdDossierAutomatic.Size = New System.Drawing.Size(385, 17)
        Me.rdDossierAutomatic.TabIndex = 7
        Me.rdDossierAutomatic.TabStop = True
        Me.rdDossierAutomatic.Text = "Enable Upload of Dossier cache file"
        Me.rdDossierAutomatic.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(25, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(211, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Select a Dossier cache account to monitor:"
        '
        'GridDossier
        '
        Me.GridDossier.AllowUserToAddRows = False
        Me.GridDossier.AllowUserToDeleteRows = False
        Me.GridDossier.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader
        Me.GridDossier.BackgroundColor = System.Drawing.SystemColors.Control
        Me.GridDossier.Location = New System.Drawing.Point(28, 56)
        Me.GridDossier.Name = "GridDossier"
        Me.GridDossier.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.GridDossier.ShowEditingIcon = False
        Me.GridDossier.ShowRowErrors = False
        Me.GridDossier.Size = New System.Drawing.Size(555, 100)
        Me.GridDossier.TabIndex = 1
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(227, 592)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "&Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkExitMoveToBackground)
        Me.GroupBox2.Controls.Add(Me.chkLaunchQuickSummary)
        Me.GroupBox2.Controls.Add(Me.chkStartupMoveToBackground)
        Me.GroupBox2.Controls.Add(Me.chkSystemProxy)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox2.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(589, 119)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Settings"
        '
        'chkExitMoveToBackground
        '
        Me.chkExitMoveToBackground.Location = New System.Drawing.Point(12, 43)
        Me.chkExitMoveToBackground.Name = "chkExitMoveToBackground"
        Me.chkExitMoveToBackground.Size = New System.Drawing.Size(224, 17)
        Me.chkExitMoveToBackground.TabIndex = 3
        Me.chkExitMoveToBackground.Text = "On Exit, move to background"
        Me.chkExitMoveToBackground.UseVisualStyleBackColor = True
        '
        'chkLaunchQuickSummary
        '
        Me.chkLaunchQuickSummary.Location = New System.Drawing.Point(12, 66)
        Me.chkLaunchQuickSummary.Name = "chkLaunchQuickSummary"
        Me.chkLaunchQuickSummary.Size = New System.Drawing.Size(224, 17)
        Me.chkLaunchQuickSummary.TabIndex = 2
        Me.chkLaunchQuickSummary.Text = "Launch Quick Summary automatically"
        Me.chkLaunchQuickSummary.UseVisualStyleBackColor = True
        '
        'chkStartupMoveToBackground
        '
        Me.chkStartupMoveToBackground.Location = New System.Drawing.Point(12, 20)
        Me.chkStartupMoveToBackground.Name = "chkStartupMoveToBackground"
        Me.chkStartupMoveToBackground.Size = New System.Drawing.Size(224, 17)
        Me.chkStartupMoveToBackground.TabIndex = 1
        Me.chkStartupMoveToBackground.Text = "On Startup, move to background"
        Me.chkStartupMoveToBackground.UseVisualStyleBackColor = True
        '
        'chkSystemProxy
        '
        Me.chkSystemProxy.Location = New System.Drawing.Point(12, 89)
        Me.chkSystemProxy.Name = "chkSystemProxy"
        Me.chkSystemProxy.Size = New System.Drawing.Size(224, 17)
        Me.chkSystemProxy.TabIndex = 0
        Me.chkSystemProxy.Text = "Disable detection of SystemProxy"
        Me.chkSystemProxy.UseVisualStyleBackColor = True
        '
        'pnlBattleResults
        '
        Me.pnlBattleResults.Controls.Add(Me.chkDeleteReplays)
        Me.pnlBattleResults.Controls.Add(Me.chkWoTReplaysOrg)
        Me.pnlBattleResults.Controls.Add(Me.lblDirectory)
        Me.pnlBattleResults.Controls.Add(Me.btnChangeReplays)
        Me.pnlBattleResults.Controls.Add(Me.txtReplayDirectory)
        Me.pnlBattleResults.Controls.Add(Me.rdBattleResultReplaysEnable)
        Me.pnlBattleResults.Controls.Add(Me.rdBattleResultEnable)
        Me.pnlBattleResults.Controls.Add(Me.rdBattleResultDisable)
        Me.pnlBattleResults.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlBattleResults.Location = New System.Drawing.Point(3, 355)
        Me.pnlBattleResults.Name = "pnlBattleResults"
        Me.pnlBattleResults.Size = New System.Drawing.Size(589, 182)
        Me.pnlBattleResults.TabIndex = 8
        Me.pnlBattleResults.TabStop = False
        Me.pnlBattleResults.Text = "Battle Results and Replays"
        '
        'chkDeleteReplays
        '
        Me.chkDeleteReplays.Location = New System.Drawing.Point(28, 89)
        Me.chkDeleteReplays.Name = "chkDeleteReplays"
        Me.chkDeleteReplays.Size = New System.Drawing.Size(363, 17)
        Me.chkDeleteReplays.TabIndex = 10
        Me.chkDeleteReplays.Text = "Delete local Replays after upload"
        Me.chkDeleteReplays.UseVisualStyleBackColor = True
        '
        'chkWoTReplaysOrg
        '
        Me.chkWoTReplaysOrg.Location = New System.Drawing.Point(28, 110)
        Me.chkWoTReplaysOrg.Name = "chkWoTReplaysOrg"
        Me.chkWoTReplaysOrg.Size = New System.Drawing.Size(288, 17)
        Me.chkWoTReplaysOrg.TabIndex = 9
        Me.chkWoTReplaysOrg.Text = "Upload Replays also to wotreplays.org"
        Me.chkWoTReplaysOrg.UseVisualStyleBackColor = True
        Me.chkWoTReplaysOrg.Visible = False
        '
        'lblDirectory
        '
        Me.lblDirectory.Location = New System.Drawing.Point(25, 130)
        Me.lblDirectory.Name = "lblDirectory"
        Me.lblDirectory.Size = New System.Drawing.Size(59, 13)
        Me.lblDirectory.TabIndex = 6
        Me.lblDirectory.Text = "Directory:"
        '
        'btnChangeReplays
        '
        Me.btnChangeReplays.Location = New System.Drawing.Point(28, 146)
        Me.btnChangeReplays.Name = "btnChangeReplays"
        Me.btnChangeReplays.Size = New System.Drawing.Size(160, 23)
        Me.btnChangeReplays.TabIndex = 5
        Me.btnChangeReplays.Text = "Select WoT Replay Directory"
        Me.btnChangeReplays.UseVisualStyleBackColor = True
        '
        'txtReplayDirectory
        '
        Me.txtReplayDirectory.Location = New System.Drawing.Point(90, 130)
        Me.txtReplayDirectory.Name = "txtReplayDirectory"
        Me.txtReplayDirectory.Size = New System.Drawing.Size(382, 13)
        Me.txtReplayDirectory.TabIndex = 4
        Me.txtReplayDirectory.Text = "none"
        '
        'rdBattleResultReplaysEnable
        '
        Me.rdBattleResultReplaysEnable.Location = New System.Drawing.Point(12, 66)
        Me.rdBattleResultReplaysEnable.Name = "rdBattleResultReplaysEnable"
        Me.rdBattleResultReplaysEnable.Size = New System.Drawing.Size(385, 17)
        Me.rdBattleResultReplaysEnable.TabIndex = 3
        Me.rdBattleResultReplaysEnable.TabStop = True
        Me.rdBattleResultReplaysEnable.Text = "Enable uploading of Battle Results and Replays"
        Me.rdBattleResultReplaysEnable.UseVisualStyleBackColor = True
        '
        'rdBattleResultEnable
        '
        Me.rdBattleResultEnable.Location = New System.Drawing.Point(12, 43)
        Me.rdBattleResultEnable.Name = "rdBattleResultEnable"
        Me.rdBattleResultEnable.Size = New System.Drawing.Size(385, 17)
        Me.rdBattleResultEnable.TabIndex = 2
        Me.rdBattleResultEnable.TabStop = True
        Me.rdBattleResultEnable.Text = "Enable uploading of Battle Results"
        Me.rdBattleResultEnable.UseVisualStyleBackColor = True
        '
        'rdBattleResultDisable
        '
        Me.rdBattleResultDisable.Location = New System.Drawing.Point(12, 20)
        Me.rdBattleResultDisable.Name = "rdBattleResultDisable"
        Me.rdBattleResultDisable.Size = New System.Drawing.Size(385, 17)
        Me.rdBattleResultDisable.TabIndex = 1
        Me.rdBattleResultDisable.TabStop = True
        Me.rdBattleResultDisable.Text = "Disable upload and analysis of Battle Results and Replays"
        Me.rdBattleResultDisable.UseVisualStyleBackColor = True
        '
        'pnlBackup
        '
        Me.pnlBackup.Controls.Add(Me.lblBackupDirectoryLabel)
        Me.pnlBackup.Controls.Add(Me.chkBackupJSON)
        Me.pnlBackup.Controls.Add(Me.btnChooseBackupDirectory)
        Me.pnlBackup.Controls.Add(Me.lblBackupDir)
        Me.pnlBackup.Controls.Add(Me.chkBackupReplays)
        Me.pnlBackup.Controls.Add(Me.chkBackup)
        Me.pnlBackup.Controls.Add(Me.chkBackupDossier)
        Me.pnlBackup.Controls.Add(Me.chkBackupBattleResults)
        Me.pnlBackup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBackup.Location = New System.Drawing.Point(3, 3)
        Me.pnlBackup.Name = "pnlBackup"
        Me.pnlBackup.Size = New System.Drawing.Size(589, 542)
        Me.pnlBackup.TabIndex = 9
        Me.pnlBackup.TabStop = False
        Me.pnlBackup.Text = "Backup"
        '
        'lblBackupDirectoryLabel
        '
        Me.lblBackupDirectoryLabel.Location = New System.Drawing.Point(32, 41)
        Me.lblBackupDirectoryLabel.Name = "lblBackupDirectoryLabel"
        Me.lblBackupDirectoryLabel.Size = New System.Drawing.Size(59, 13)
        Me.lblBackupDirectoryLabel.TabIndex = 8
        Me.lblBackupDirectoryLabel.Text = "Directory:"
        '
        'chkBackupJSON
        '
        Me.chkBackupJSON.AutoSize = True
        Me.chkBackupJSON.Enabled = False
        Me.chkBackupJSON.Location = New System.Drawing.Point(35, 110)
        Me.chkBackupJSON.Name = "chkBackupJSON"
        Me.chkBackupJSON.Size = New System.Drawing.Size(221, 17)
        Me.chkBackupJSON.TabIndex = 4
        Me.chkBackupJSON.Text = "Save Dossier and Battle Results as JSON"
        Me.chkBackupJSON.UseVisualStyleBackColor = True
        Me.chkBackupJSON.Visible = False
        '
        'btnChooseBackupDirectory
        '
        Me.btnChooseBackupDirectory.Location = New System.Drawing.Point(35, 58)
        Me.btnChooseBackupDirectory.Name = "btnChooseBackupDirectory"
        Me.btnChooseBackupDirectory.Size = New System.Drawing.Size(160, 23)
        Me.btnChooseBackupDirectory.TabIndex = 7
        Me.btnChooseBackupDirectory.Text = "Choose Backup Directory"
        Me.btnChooseBackupDirectory.UseVisualStyleBackColor = True
        '
        'lblBackupDir
        '
        Me.lblBackupDir.Location = New System.Drawing.Point(92, 42)
        Me.lblBackupDir.Name = "lblBackupDir"
        Me.lblBackupDir.Size = New System.Drawing.Size(231, 13)
        Me.lblBackupDir.TabIndex = 7
        Me.lblBackupDir.Text = "none"
        '
        'chkBackupReplays
        '
        Me.chkBackupReplays.AutoSize = True
        Me.chkBackupReplays.Location = New System.Drawing.Point(200, 87)
        Me.chkBackupReplays.Name = "chkBackupReplays"
        Me.chkBackupReplays.Size = New System.Drawing.Size(64, 17)
        Me.chkBackupReplays.TabIndex = 3
        Me.chkBackupReplays.Text = "Replays"
        Me.chkBackupReplays.UseVisualStyleBackColor = True
        '
        'chkBackup
        '
        Me.chkBackup.AutoSize = True
        Me.chkBackup.Location = New System.Drawing.Point(12, 21)
        Me.chkBackup.Name = "chkBackup"
        Me.chkBackup.Size = New System.Drawing.Size(175, 17)
        Me.chkBackup.TabIndex = 0
        Me.chkBackup.Text = "Backup to local Disk or to Cloud"
        Me.chkBackup.UseVisualStyleBackColor = True
        '
        'chkBackupDossier
        '
        Me.chkBackupDossier.AutoSize = True
        Me.chkBackupDossier.Location = New System.Drawing.Point(35, 87)
        Me.chkBackupDossier.Name = "chkBackupDossier"
        Me.chkBackupDossier.Size = New System.Drawing.Size(61, 17)
        Me.chkBackupDossier.TabIndex = 1
        Me.chkBackupDossier.Text = "Dossier"
        Me.chkBackupDossier.UseVisualStyleBackColor = True
        '
        'chkBackupBattleResults
        '
        Me.chkBackupBattleResults.AutoSize = True
        Me.chkBackupBattleResults.Location = New System.Drawing.Point(102, 87)
        Me.chkBackupBattleResults.Name = "chkBackupBattleResults"
        Me.chkBackupBattleResults.Size = New System.Drawing.Size(92, 17)
        Me.chkBackupBattleResults.TabIndex = 2
        Me.chkBackupBattleResults.Text = "Battle Results"
        Me.chkBackupBattleResults.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtPollingInterval)
        Me.GroupBox3.Controls.Add(Me.oPollingInterval)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(3, 235)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(589, 310)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Polling Interval"
        '
        'txtPollingInterval
        '
        Me.txtPollingInterval.AutoSize = True
        Me.txtPollingInterval.Location = New System.Drawing.Point(9, 129)
        Me.txtPollingInterval.Name = "txtPollingInterval"
        Me.txtPollingInterval.Size = New System.Drawing.Size(40, 13)
        Me.txtPollingInterval.TabIndex = 6
        Me.txtPollingInterval.Text = "Normal"
        '
        'oPollingInterval
        '
        Me.oPollingInterval.LargeChange = 1
        Me.oPollingInterval.Location = New System.Drawing.Point(12, 81)
        Me.oPollingInterval.Maximum = 6
        Me.oPollingInterval.Minimum = 1
        Me.oPollingInterval.Name = "oPollingInterval"
        Me.oPollingInterval.Size = New System.Drawing.Size(288, 45)
        Me.oPollingInterval.TabIndex = 5
        Me.oPollingInterval.TickStyle = System.Windows.Forms.TickStyle.Both
        Me.oPollingInterval.Value = 3
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(9, 38)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(304, 40)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Don't set this to low, as it can affect the performance of your computer. Recomme" & _
    "nded is a value of 30 seconds"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(9, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(387, 21)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Decide how often ADU should check for changes."
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(603, 574)
        Me.TabControl1.TabIndex = 11
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.pnlBattleResults)
        Me.TabPage1.Controls.Add(Me.GroupBox10)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(595, 548)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "WoT"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.lblGetTokenURL)
        Me.GroupBox10.Controls.Add(Me.lblTokenExplain)
        Me.GroupBox10.Controls.Add(Me.Label6)
        Me.GroupBox10.Controls.Add(Me.txtToken)
        Me.GroupBox10.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox10.Location = New System.Drawing.Point(3, 231)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(589, 124)
        Me.GroupBox10.TabIndex = 9
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Token"
        '
        'lblGetTokenURL
        '
        Me.lblGetTokenURL.AutoSize = True
        Me.lblGetTokenURL.Location = New System.Drawing.Point(73, 99)
        Me.lblGetTokenURL.Name = "lblGetTokenURL"
        Me.lblGetTokenURL.Size = New System.Drawing.Size(306, 13)
        Me.lblGetTokenURL.TabIndex = 11
        Me.lblGetTokenURL.TabStop = True
        Me.lblGetTokenURL.Text = "Get your personal Token: http://www.jalvavex.net/token.php"
        '
        'lblTokenExplain
        '
        Me.lblTokenExplain.Location = New System.Drawing.Point(25, 57)
        Me.lblTokenExplain.Name = "lblTokenExplain"
        Me.lblTokenExplain.Size = New System.Drawing.Size(466, 31)
        Me.lblTokenExplain.TabIndex = 10
        Me.lblTokenExplain.Text = "With your own personal Token you can protect your Profile. Only Dossier files uplo" & _
    "aded with your Token are accepted for your jalvaVex Profile."
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(25, 17)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(206, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Write or Paste your personal Token here:"
        '
        'txtToken
        '
        Me.txtToken.Location = New System.Drawing.Point(28, 33)
        Me.txtToken.Name = "txtToken"
        Me.txtToken.Size = New System.Drawing.Size(288, 21)
        Me.txtToken.TabIndex = 8
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.GroupBox5)
        Me.TabPage5.Controls.Add(Me.GroupBox4)
        Me.TabPage5.Controls.Add(Me.GroupBox8)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(595, 548)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "WoT Mods"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.lblBRRStatus)
        Me.GroupBox5.Controls.Add(Me.lblInfoBRR)
        Me.GroupBox5.Controls.Add(Me.lblBRRText)
        Me.GroupBox5.Controls.Add(Me.btnInstallBRR)
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox5.Location = New System.Drawing.Point(0, 179)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(595, 114)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Battle Results Retriever"
        '
        'lblBRRStatus
        '
        Me.lblBRRStatus.AutoSize = True
        Me.lblBRRStatus.Location = New System.Drawing.Point(28, 17)
        Me.lblBRRStatus.Name = "lblBRRStatus"
        Me.lblBRRStatus.Size = New System.Drawing.Size(88, 13)
        Me.lblBRRStatus.TabIndex = 19
        Me.lblBRRStatus.Text = "Status: unknown"
        '
        'lblInfoBRR
        '
        Me.lblInfoBRR.AutoSize = True
        Me.lblInfoBRR.Location = New System.Drawing.Point(205, 77)
        Me.lblInfoBRR.Name = "lblInfoBRR"
        Me.lblInfoBRR.Size = New System.Drawing.Size(128, 13)
        Me.lblInfoBRR.TabIndex = 18
        Me.lblInfoBRR.TabStop = True
        Me.lblInfoBRR.Text = "More Information on BRR"
        '
        'lblBRRText
        '
        Me.lblBRRText.Location = New System.Drawing.Point(28, 34)
        Me.lblBRRText.Name = "lblBRRText"
        Me.lblBRRText.Size = New System.Drawing.Size(447, 30)
        Me.lblBRRText.TabIndex = 17
        Me.lblBRRText.Text = "With BRR you will not miss any Battle Result! It scans for returning battles and d" & _
    "ownloads the outstanding Battle Result."
        '
        'btnInstallBRR
        '
        Me.btnInstallBRR.Location = New System.Drawing.Point(31, 67)
        Me.btnInstallBRR.Name = "btnInstallBRR"
        Me.btnInstallBRR.Size = New System.Drawing.Size(160, 23)
        Me.btnInstallBRR.TabIndex = 16
        Me.btnInstallBRR.Text = "Install BRR"
        Me.btnInstallBRR.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.lblATSStatus)
        Me.GroupBox4.Controls.Add(Me.lblInfoATS)
        Me.GroupBox4.Controls.Add(Me.lblATSText)
        Me.GroupBox4.Controls.Add(Me.btnInstallATS)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox4.Location = New System.Drawing.Point(0, 70)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(595, 109)
        Me.GroupBox4.TabIndex = 11
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Advanced Tank Statistics"
        '
        'lblATSStatus
        '
        Me.lblATSStatus.AutoSize = True
        Me.lblATSStatus.Location = New System.Drawing.Point(28, 17)
        Me.lblATSStatus.Name = "lblATSStatus"
        Me.lblATSStatus.Size = New System.Drawing.Size(88, 13)
        Me.lblATSStatus.TabIndex = 15
        Me.lblATSStatus.Text = "Status: unknown"
        '
        'lblInfoATS
        '
        Me.lblInfoATS.AutoSize = True
        Me.lblInfoATS.Location = New System.Drawing.Point(206, 77)
        Me.lblInfoATS.Name = "lblInfoATS"
        Me.lblInfoATS.Size = New System.Drawing.Size(127, 13)
        Me.lblInfoATS.TabIndex = 14
        Me.lblInfoATS.TabStop = True
        Me.lblInfoATS.Text = "More Information on ATS"
        '
        'lblATSText
        '
        Me.lblATSText.Location = New System.Drawing.Point(28, 34)
        Me.lblATSText.Name = "lblATSText"
        Me.lblATSText.Size = New System.Drawing.Size(447, 30)
        Me.lblATSText.TabIndex = 13
        Me.lblATSText.Text = "ATS needs to be installed. Click on the button to install ATS automatically as a M" & _
    "od into your WoT Installation"
        '
        'btnInstallATS
        '
        Me.btnInstallATS.Location = New System.Drawing.Point(31, 67)
        Me.btnInstallATS.Name = "btnInstallATS"
        Me.btnInstallATS.Size = New System.Drawing.Size(160, 23)
        Me.btnInstallATS.TabIndex = 12
        Me.btnInstallATS.Text = "Install ATS"
        Me.btnInstallATS.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Label3)
        Me.GroupBox8.Controls.Add(Me.btnChooseWoTRoot)
        Me.GroupBox8.Controls.Add(Me.lblWoTRoot)
        Me.GroupBox8.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox8.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(595, 70)
        Me.GroupBox8.TabIndex = 12
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "WoT Directory"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(28, 17)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Directory:"
        '
        'btnChooseWoTRoot
        '
        Me.btnChooseWoTRoot.Location = New System.Drawing.Point(31, 33)
        Me.btnChooseWoTRoot.Name = "btnChooseWoTRoot"
        Me.btnChooseWoTRoot.Size = New System.Drawing.Size(160, 23)
        Me.btnChooseWoTRoot.TabIndex = 8
        Me.btnChooseWoTRoot.Text = "Choose WoT Directory"
        Me.btnChooseWoTRoot.UseVisualStyleBackColor = True
        '
        'lblWoTRoot
        '
        Me.lblWoTRoot.Location = New System.Drawing.Point(93, 17)
        Me.lblWoTRoot.Name = "lblWoTRoot"
        Me.lblWoTRoot.Size = New System.Drawing.Size(382, 13)
        Me.lblWoTRoot.TabIndex = 7
        Me.lblWoTRoot.Text = "none"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GroupBox11)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(595, 548)
        Me.TabPage4.TabIndex = 6
        Me.TabPage4.Text = "WoWS"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.chkDeleteWoWSReplays)
        Me.GroupBox11.Controls.Add(Me.Label9)
        Me.GroupBox11.Controls.Add(Me.btnSelectWoWSReplayDirectory)
        Me.GroupBox11.Controls.Add(Me.lblWoWSUploadDirectory)
        Me.GroupBox11.Controls.Add(Me.rdEnableWoWSReplays)
        Me.GroupBox11.Controls.Add(Me.rdDisableWoWSReplays)
        Me.GroupBox11.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox11.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(595, 141)
        Me.GroupBox11.TabIndex = 9
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Replays"
        '
        'chkDeleteWoWSReplays
        '
        Me.chkDeleteWoWSReplays.Location = New System.Drawing.Point(28, 66)
        Me.chkDeleteWoWSReplays.Name = "chkDeleteWoWSReplays"
        Me.chkDeleteWoWSReplays.Size = New System.Drawing.Size(363, 17)
        Me.chkDeleteWoWSReplays.TabIndex = 10
        Me.chkDeleteWoWSReplays.Text = "Delete local Replays after upload"
        Me.chkDeleteWoWSReplays.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(25, 86)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(59, 13)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "Directory:"
        '
        'btnSelectWoWSReplayDirectory
        '
        Me.btnSelectWoWSReplayDirectory.Location = New System.Drawing.Point(28, 102)
        Me.btnSelectWoWSReplayDirectory.Name = "btnSelectWoWSReplayDirectory"
        Me.btnSelectWoWSReplayDirectory.Size = New System.Drawing.Size(160, 23)
        Me.btnSelectWoWSReplayDirectory.TabIndex = 5
        Me.btnSelectWoWSReplayDirectory.Text = "Select WoWS Replay Directory"
        Me.btnSelectWoWSReplayDirectory.UseVisualStyleBackColor = True
        '
        'lblWoWSUploadDirectory
        '
        Me.lblWoWSUploadDirectory.Location = New System.Drawing.Point(90, 86)
        Me.lblWoWSUploadDirectory.Name = "lblWoWSUploadDirectory"
        Me.lblWoWSUploadDirectory.Size = New System.Drawing.Size(382, 13)
        Me.lblWoWSUploadDirectory.TabIndex = 4
        Me.lblWoWSUploadDirectory.Text = "none"
        '
        'rdEnableWoWSReplays
        '
        Me.rdEnableWoWSReplays.Location = New System.Drawing.Point(12, 43)
        Me.rdEnableWoWSReplays.Name = "rdEnableWoWSReplays"
        Me.rdEnableWoWSReplays.Size = New System.Drawing.Size(385, 17)
        Me.rdEnableWoWSReplays.TabIndex = 3
        Me.rdEnableWoWSReplays.TabStop = True
        Me.rdEnableWoWSReplays.Text = "Enable uploading of Replays"
        Me.rdEnableWoWSReplays.UseVisualStyleBackColor = True
        '
        'rdDisableWoWSReplays
        '
        Me.rdDisableWoWSReplays.Location = New System.Drawing.Point(12, 20)
        Me.rdDisableWoWSReplays.Name = "rdDisableWoWSReplays"
        Me.rdDisableWoWSReplays.Size = New System.Drawing.Size(385, 17)
        Me.rdDisableWoWSReplays.TabIndex = 1
        Me.rdDisableWoWSReplays.TabStop = True
        Me.rdDisableWoWSReplays.Text = "Disable upload of Replays"
        Me.rdDisableWoWSReplays.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.pnlBackup)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(595, 548)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Backup"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox3)
        Me.TabPage3.Controls.Add(Me.GroupBox9)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(595, 548)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Settings"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.txtThrottleSpeed)
        Me.GroupBox9.Controls.Add(Me.oThrottleSpeed)
        Me.GroupBox9.Controls.Add(Me.Label5)
        Me.GroupBox9.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox9.Location = New System.Drawing.Point(3, 122)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(589, 113)
        Me.GroupBox9.TabIndex = 5
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Throttle Network Speed"
        '
        'txtThrottleSpeed
        '
        Me.txtThrottleSpeed.AutoSize = True
        Me.txtThrottleSpeed.Location = New System.Drawing.Point(9, 89)
        Me.txtThrottleSpeed.Name = "txtThrottleSpeed"
        Me.txtThrottleSpeed.Size = New System.Drawing.Size(40, 13)
        Me.txtThrottleSpeed.TabIndex = 8
        Me.txtThrottleSpeed.Text = "Normal"
        '
        'oThrottleSpeed
        '
        Me.oThrottleSpeed.LargeChange = 1
        Me.oThrottleSpeed.Location = New System.Drawing.Point(12, 41)
        Me.oThrottleSpeed.Maximum = 6
        Me.oThrottleSpeed.Minimum = 1
        Me.oThrottleSpeed.Name = "oThrottleSpeed"
        Me.oThrottleSpeed.Size = New System.Drawing.Size(288, 45)
        Me.oThrottleSpeed.TabIndex = 7
        Me.oThrottleSpeed.TickStyle = System.Windows.Forms.TickStyle.Both
        Me.oThrottleSpeed.Value = 3
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(9, 17)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(482, 21)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Throttle the download and upload speed used by ADU. Useful for slower connections"
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.GroupBox7)
        Me.TabPage6.Controls.Add(Me.GroupBox6)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(595, 548)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Debug"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.btnReset)
        Me.GroupBox7.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox7.Location = New System.Drawing.Point(3, 145)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(589, 76)
        Me.GroupBox7.TabIndex = 1
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Options"
        '
        'btnReset
        '
        Me.btnReset.Location = New System.Drawing.Point(36, 20)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(321, 23)
        Me.btnReset.TabIndex = 2
        Me.btnReset.Text = "Reset Active Dossier Uploader"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.btnOpenWoTReplay)
        Me.GroupBox6.Controls.Add(Me.btnOpenBR)
        Me.GroupBox6.Controls.Add(Me.btnOpenWoT)
        Me.GroupBox6.Controls.Add(Me.btnOpenADU)
        Me.GroupBox6.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox6.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(589, 142)
        Me.GroupBox6.TabIndex = 0
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Folders"
        '
        'btnOpenWoTReplay
        '
        Me.btnOpenWoTReplay.Location = New System.Drawing.Point(36, 107)
        Me.btnOpenWoTReplay.Name = "btnOpenWoTReplay"
        Me.btnOpenWoTReplay.Size = New System.Drawing.Size(321, 23)
        Me.btnOpenWoTReplay.TabIndex = 3
        Me.btnOpenWoTReplay.Text = "Open local World of Tanks Replay Folder"
        Me.btnOpenWoTReplay.UseVisualStyleBackColor = True
        '
        'btnOpenBR
        '
        Me.btnOpenBR.Location = New System.Drawing.Point(36, 78)
        Me.btnOpenBR.Name = "btnOpenBR"
        Me.btnOpenBR.Size = New System.Drawing.Size(321, 23)
        Me.btnOpenBR.TabIndex = 2
        Me.btnOpenBR.Text = "Open local World of Tanks Battle Results Folder"
        Me.btnOpenBR.UseVisualStyleBackColor = True
        '
        'btnOpenWoT
        '
        Me.btnOpenWoT.Location = New System.Drawing.Point(36, 49)
        Me.btnOpenWoT.Name = "btnOpenWoT"
        Me.btnOpenWoT.Size = New System.Drawing.Size(321, 23)
        Me.btnOpenWoT.TabIndex = 1
        Me.btnOpenWoT.Text = "Open local World of Tanks Dossier Cache Folder"
        Me.btnOpenWoT.UseVisualStyleBackColor = True
        '
        'btnOpenADU
        '
        Me.btnOpenADU.Location = New System.Drawing.Point(36, 20)
        Me.btnOpenADU.Name = "btnOpenADU"
        Me.btnOpenADU.Size = New System.Drawing.Size(321, 23)
        Me.btnOpenADU.TabIndex = 0
        Me.btnOpenADU.Text = "Open local Active Dossier Uploader Folder"
        Me.btnOpenADU.UseVisualStyleBackColor = True
        '
        'Configuration
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(627, 622)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnClose)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Configuration"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuration"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.GridDossier, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.pnlBattleResults.ResumeLayout(False)
        Me.pnlBackup.ResumeLayout(False)
        Me.pnlBackup.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.oPollingInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        CType(Me.oThrottleSpeed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage6.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents GridDossier As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkSystemProxy As System.Windows.Forms.CheckBox
    Friend WithEvents pnlBattleResults As System.Windows.Forms.GroupBox
    Friend WithEvents chkStartupMoveToBackground As System.Windows.Forms.CheckBox
    Friend WithEvents rdBattleResultReplaysEnable As System.Windows.Forms.RadioButton
    Friend WithEvents rdBattleResultEnable As System.Windows.Forms.RadioButton
    Friend WithEvents rdBattleResultDisable As System.Windows.Forms.RadioButton
    Friend WithEvents lblDirectory As System.Windows.Forms.Label
    Friend WithEvents btnChangeReplays As System.Windows.Forms.Button
    Friend WithEvents txtReplayDirectory As System.Windows.Forms.Label
    Friend WithEvents pnlBackup As System.Windows.Forms.GroupBox
    Friend WithEvents lblBackupDirectoryLabel As System.Windows.Forms.Label
    Friend WithEvents chkBackupJSON As System.Windows.Forms.CheckBox
    Friend WithEvents btnChooseBackupDirectory As System.Windows.Forms.Button
    Friend WithEvents lblBackupDir As System.Windows.Forms.Label
    Friend WithEvents chkBackupReplays As System.Windows.Forms.CheckBox
    Friend WithEvents chkBackup As System.Windows.Forms.CheckBox
    Friend WithEvents chkBackupDossier As System.Windows.Forms.CheckBox
    Friend WithEvents chkBackupBattleResults As System.Windows.Forms.CheckBox
    Friend WithEvents rdDossierAutomatic As System.Windows.Forms.RadioButton
    Friend WithEvents chkWoTReplaysOrg As System.Windows.Forms.CheckBox
    Friend WithEvents chkDeleteReplays As System.Windows.Forms.CheckBox
    Friend WithEvents chkLaunchQuickSummary As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtPollingInterval As System.Windows.Forms.Label
    Friend WithEvents oPollingInterval As System.Windows.Forms.TrackBar
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents lblBRRStatus As System.Windows.Forms.Label
    Friend WithEvents lblInfoBRR As System.Windows.Forms.LinkLabel
    Friend WithEvents lblBRRText As System.Windows.Forms.Label
    Friend WithEvents btnInstallBRR As System.Windows.Forms.Button
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents btnOpenWoT As System.Windows.Forms.Button
    Friend WithEvents btnOpenADU As System.Windows.Forms.Button
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents lblATSStatus As System.Windows.Forms.Label
    Friend WithEvents lblInfoATS As System.Windows.Forms.LinkLabel
    Friend WithEvents lblATSText As System.Windows.Forms.Label
    Friend WithEvents btnInstallATS As System.Windows.Forms.Button
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnChooseWoTRoot As System.Windows.Forms.Button
    Friend WithEvents lblWoTRoot As System.Windows.Forms.Label
    Friend WithEvents btnOpenBR As System.Windows.Forms.Button
    Friend WithEvents btnOpenWoTReplay As System.Windows.Forms.Button
    Friend WithEvents chkExitMoveToBackground As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents txtThrottleSpeed As System.Windows.Forms.Label
    Friend WithEvents oThrottleSpeed As System.Windows.Forms.TrackBar
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents lblGetTokenURL As System.Windows.Forms.LinkLabel
    Friend WithEvents lblTokenExplain As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtToken As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtRealm As System.Windows.Forms.TextBox
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents GroupBox11 As GroupBox
    Friend WithEvents chkDeleteWoWSReplays As CheckBox
    Friend WithEvents Label9 As Label
    Friend WithEvents btnSelectWoWSReplayDirectory As Button
    Friend WithEvents lblWoWSUploadDirectory As Label
    Friend WithEvents rdEnableWoWSReplays As RadioButton
    Friend WithEvents rdDisableWoWSReplays As RadioButton
End Class
