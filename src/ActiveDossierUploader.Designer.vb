Partial Class ActiveDossierUploader
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ActiveDossierUploader))
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.btnVisit = New System.Windows.Forms.Button()
        Me.btnVisitSupport = New System.Windows.Forms.Button()
        Me.btnUploadManually = New System.Windows.Forms.Button()
        Me.btnConfiguration = New System.Windows.Forms.Button()
        Me.btnDonate = New System.Windows.Forms.Button()
        Me.btnMoveToBackground = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnQuickSummary = New System.Windows.Forms.Button()
        Me.btnUploadReplay = New System.Windows.Forms.Button()
        Me.btnOffline = New System.Windows.Forms.Button()
        Me.btnUpdateADU = New System.Windows.Forms.Button()
        Me.btnCopyLog = New System.Windows.Forms.Button()
        Me.grpLog = New System.Windows.Forms.GroupBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblServerStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblRedirect = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblLastCheck = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblThrottleSpeed = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblPollingInterval = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblMonitoring = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblModATS = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblModBRR = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblDossiers = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblBattleResults = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblReplays = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblATS = New System.Windows.Forms.ToolStripStatusLabel()
        Me.gridQueue = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.grpFiles = New System.Windows.Forms.GroupBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.lblCMHigh = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblCMLow = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblCMDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Panel3.SuspendLayout()
        Me.grpLog.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.gridQueue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpFiles.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListBox1
        '
        Me.ListBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListBox1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(3, 17)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(986, 200)
        Me.ListBox1.TabIndex = 0
        '
        'btnVisit
        '
        Me.btnVisit.Image = My.Resources.Resources.chart_line_32
        Me.btnVisit.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnVisit.Location = New System.Drawing.Point(13, 11)
        Me.btnVisit.Name = "btnVisit"
        Me.btnVisit.Size = New System.Drawing.Size(78, 70)
        Me.btnVisit.TabIndex = 0
        Me.btnVisit.Text = "&Performance Analyzer"
        Me.btnVisit.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnVisit.UseVisualStyleBackColor = True
        '
        'btnVisitSupport
        '
        Me.btnVisitSupport.Image = My.Resources.Resources.help2_32
        Me.btnVisitSupport.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnVisitSupport.Location = New System.Drawing.Point(815, 11)
        Me.btnVisitSupport.Name = "btnVisitSupport"
        Me.btnVisitSupport.Size = New System.Drawing.Size(78, 70)
        Me.btnVisitSupport.TabIndex = 3
        Me.btnVisitSupport.Text = "&Get Support"
        Me.btnVisitSupport.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnVisitSupport.UseVisualStyleBackColor = True
        '
        'btnUploadManually
        '
        Me.btnUploadManually.Image = My.Resources.Resources.server_from_client_32
        Me.btnUploadManually.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnUploadManually.Location = New System.Drawing.Point(265, 11)
        Me.btnUploadManually.Name = "btnUploadManually"
        Me.btnUploadManually.Size = New System.Drawing.Size(78, 70)
        Me.btnUploadManually.TabIndex = 0
        Me.btnUploadManually.Text = "Check and Upload"
        Me.btnUploadManually.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnUploadManually.UseVisualStyleBackColor = True
        '
        'btnConfiguration
        '
        Me.btnConfiguration.Image = My.Resources.Resources.wrench_32
        Me.btnConfiguration.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnConfiguration.Location = New System.Drawing.Point(553, 11)
        Me.btnConfiguration.Name = "btnConfiguration"
        Me.btnConfiguration.Size = New System.Drawing.Size(88, 70)
        Me.btnConfiguration.TabIndex = 3
        Me.btnConfiguration.Text = "&Configuration"
        Me.btnConfiguration.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.btnConfiguration, "&Configuration")
        Me.btnConfiguration.UseVisualStyleBackColor = True
        '
        'btnDonate
        '
        Me.btnDonate.Image = My.Resources.Resources.information_32
        Me.btnDonate.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnDonate.Location = New System.Drawing.Point(731, 11)
        Me.btnDonate.Name = "btnDonate"
        Me.btnDonate.Size = New System.Drawing.Size(78, 70)
        Me.btnDonate.TabIndex = 2
        Me.btnDonate.Text = "&Donate && About"
        Me.btnDonate.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnDonate.UseVisualStyleBackColor = True
        '
        'btnMoveToBackground
        '
        Me.btnMoveToBackground.Image = My.Resources.Resources.window_next_32
        Me.btnMoveToBackground.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnMoveToBackground.Location = New System.Drawing.Point(469, 11)
        Me.btnMoveToBackground.Name = "btnMoveToBackground"
        Me.btnMoveToBackground.Size = New System.Drawing.Size(78, 70)
        Me.btnMoveToBackground.TabIndex = 1
        Me.btnMoveToBackground.Text = "&Move to Background"
        Me.btnMoveToBackground.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnMoveToBackground.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Image = My.Resources.Resources.exit_32
        Me.btnExit.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnExit.Location = New System.Drawing.Point(901, 11)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(78, 70)
        Me.btnExit.TabIndex = 4
        Me.btnExit.Text = "E&xit"
        Me.btnExit.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "Active Dossier Uploader"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btnUploadManually)
        Me.Panel3.Controls.Add(Me.btnQuickSummary)
        Me.Panel3.Controls.Add(Me.btnUploadReplay)
        Me.Panel3.Controls.Add(Me.btnOffline)
        Me.Panel3.Controls.Add(Me.btnUpdateADU)
        Me.Panel3.Controls.Add(Me.btnVisit)
        Me.Panel3.Controls.Add(Me.btnConfiguration)
        Me.Panel3.Controls.Add(Me.btnExit)
        Me.Panel3.Controls.Add(Me.btnDonate)
        Me.Panel3.Controls.Add(Me.btnMoveToBackground)
        Me.Panel3.Controls.Add(Me.btnVisitSupport)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(1, 1)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New System.Windows.Forms.Padding(10)
        Me.Panel3.Size = New System.Drawing.Size(992, 94)
        Me.Panel3.TabIndex = 25
        '
        'btnQuickSummary
        '
        Me.btnQuickSummary.Enabled = False
        Me.btnQuickSummary.Image = My.Resources.Resources.flash_yellow_32
        Me.btnQuickSummary.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnQuickSummary.Location = New System.Drawing.Point(97, 11)
        Me.btnQuickSummary.Name = "btnQuickSummary"
        Me.btnQuickSummary.Size = New System.Drawing.Size(78, 70)
        Me.btnQuickSummary.TabIndex = 8
        Me.btnQuickSummary.Text = "&Quick Summary"
        Me.btnQuickSummary.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnQuickSummary.UseVisualStyleBackColor = True
        '
        'btnUploadReplay
        '
        Me.btnUploadReplay.Image = My.Resources.Resources.film_32
        Me.btnUploadReplay.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnUploadReplay.Location = New System.Drawing.Point(367, 11)
        Me.btnUploadReplay.Name = "btnUploadReplay"
        Me.btnUploadReplay.Size = New System.Drawing.Size(78, 70)
        Me.btnUploadReplay.TabIndex = 7
        Me.btnUploadReplay.Text = "&Upload Replays"
        Me.btnUploadReplay.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnUploadReplay.UseVisualStyleBackColor = True
        '
        'btnOffline
        '
        Me.btnOffline.Image = My.Resources.Resources.nav_plain_red_32
        Me.btnOffline.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnOffline.Location = New System.Drawing.Point(181, 11)
        Me.btnOffline.Name = "btnOffline"
        Me.btnOffline.Size = New System.Drawing.Size(78, 70)
        Me.btnOffline.TabIndex = 6
        Me.btnOffline.Text = "&Work Offline"
        Me.btnOffline.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnOffline.UseVisualStyleBackColor = True
        '
        'btnUpdateADU
        '
        Me.btnUpdateADU.Enabled = False
        Me.btnUpdateADU.Image = My.Resources.Resources.replace2_32
        Me.btnUpdateADU.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnUpdateADU.Location = New System.Drawing.Point(647, 11)
        Me.btnUpdateADU.Name = "btnUpdateADU"
        Me.btnUpdateADU.Size = New System.Drawing.Size(78, 70)
        Me.btnUpdateADU.TabIndex = 5
        Me.btnUpdateADU.Text = "&Update ADU"
        Me.btnUpdateADU.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.btnUpdateADU, "&Update ADU")
        Me.btnUpdateADU.UseVisualStyleBackColor = True
        '
        'btnCopyLog
        '
        Me.btnCopyLog.Image = My.Resources.Resources.clipboard_32
        Me.btnCopyLog.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnCopyLog.Location = New System.Drawing.Point(884, 132)
        Me.btnCopyLog.Name = "btnCopyLog"
        Me.btnCopyLog.Size = New System.Drawing.Size(78, 70)
        Me.btnCopyLog.TabIndex = 2
        Me.btnCopyLog.Text = "&Copy Log to Clipboard"
        Me.btnCopyLog.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnCopyLog.UseVisualStyleBackColor = True
        '
        'grpLog
        '
        Me.grpLog.Controls.Add(Me.btnCopyLog)
        Me.grpLog.Controls.Add(Me.ListBox1)
        Me.grpLog.Controls.Add(Me.StatusStrip1)
        Me.grpLog.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpLog.Location = New System.Drawing.Point(1, 357)
        Me.grpLog.Name = "grpLog"
        Me.grpLog.Size = New System.Drawing.Size(992, 245)
        Me.grpLog.TabIndex = 26
        Me.grpLog.TabStop = False
        Me.grpLog.Text = "Log"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblServerStatus, Me.ToolStripStatusLabel1, Me.lblRedirect, Me.lblLastCheck, Me.lblThrottleSpeed, Me.lblPollingInterval, Me.lblMonitoring, Me.lblModATS, Me.lblModBRR, Me.lblDossiers, Me.lblBattleResults, Me.lblReplays, Me.lblATS})
        Me.StatusStrip1.Location = New System.Drawing.Point(3, 217)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.ShowItemToolTips = True
        Me.StatusStrip1.Size = New System.Drawing.Size(986, 25)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 3
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblServerStatus
        '
        Me.lblServerStatus.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblServerStatus.Image = My.Resources.Resources.nav_plain_yellow_16
        Me.lblServerStatus.Name = "lblServerStatus"
        Me.lblServerStatus.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.lblServerStatus.Size = New System.Drawing.Size(51, 20)
        Me.lblServerStatus.Text = "Init..."
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(388, 20)
        Me.ToolStripStatusLabel1.Spring = True
        '
        'lblRedirect
        '
        Me.lblRedirect.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.lblRedirect.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblRedirect.Image = My.Resources.Resources.nav_up_right_blue_16
        Me.lblRedirect.Name = "lblRedirect"
        Me.lblRedirect.Size = New System.Drawing.Size(20, 20)
        '
        'lblLastCheck
        '
        Me.lblLastCheck.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.lblLastCheck.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastCheck.Image = My.Resources.Resources.clock_16
        Me.lblLastCheck.Name = "lblLastCheck"
        Me.lblLastCheck.Size = New System.Drawing.Size(102, 20)
        Me.lblLastCheck.Text = "00.00.00 00:00"
        '
        'lblThrottleSpeed
        '
        Me.lblThrottleSpeed.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.lblThrottleSpeed.Name = "lblThrottleSpeed"
        Me.lblThrottleSpeed.Size = New System.Drawing.Size(73, 20)
        Me.lblThrottleSpeed.Text = "No Throttling"
        '
        'lblPollingInterval
        '
        Me.lblPollingInterval.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.lblPollingInterval.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPollingInterval.Name = "lblPollingInterval"
        Me.lblPollingInterval.Size = New System.Drawing.Size(103, 20)
        Me.lblPollingInterval.Text = "Initializing polling..."
        '
        'lblMonitoring
        '
        Me.lblMonitoring.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.lblMonitoring.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblMonitoring.Image = My.Resources.Resources.eye_16
        Me.lblMonitoring.Name = "lblMonitoring"
        Me.lblMonitoring.Size = New System.Drawing.Size(45, 20)
        Me.lblMonitoring.Text = "Idle"
        '
        'lblModATS
        '
        Me.lblModATS.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.lblModATS.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblModATS.Name = "lblModATS"
        Me.lblModATS.Size = New System.Drawing.Size(30, 20)
        Me.lblModATS.Text = "ATS"
        '
        'lblModBRR
        '
        Me.lblModBRR.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.lblModBRR.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblModBRR.Name = "lblModBRR"
        Me.lblModBRR.Size = New System.Drawing.Size(31, 20)
        Me.lblModBRR.Text = "BRR"
        '
        'lblDossiers
        '
        Me.lblDossiers.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.lblDossiers.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblDossiers.Image = My.Resources.Resources.chart_line_16
        Me.lblDossiers.Name = "lblDossiers"
        Me.lblDossiers.Size = New System.Drawing.Size(33, 20)
        Me.lblDossiers.Text = "0"
        Me.lblDossiers.ToolTipText = "Dossiers waiting for upload"
        '
        'lblBattleResults
        '
        Me.lblBattleResults.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.lblBattleResults.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblBattleResults.Image = My.Resources.Resources.battle_16
        Me.lblBattleResults.Name = "lblBattleResults"
        Me.lblBattleResults.Size = New System.Drawing.Size(33, 20)
        Me.lblBattleResults.Text = "0"
        Me.lblBattleResults.ToolTipText = "Battle Results waiting for upload"
        '
        'lblReplays
        '
        Me.lblReplays.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblReplays.Image = My.Resources.Resources.film_16
        Me.lblReplays.Name = "lblReplays"
        Me.lblReplays.Size = New System.Drawing.Size(29, 20)
        Me.lblReplays.Text = "0"
        Me.lblReplays.ToolTipText = "Replays waiting for upload"
        '
        'lblATS
        '
        Me.lblATS.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.lblATS.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblATS.Image = My.Resources.Resources.document_chart_16
        Me.lblATS.Name = "lblATS"
        Me.lblATS.Size = New System.Drawing.Size(33, 20)
        Me.lblATS.Text = "0"
        '
        'gridQueue
        '
        Me.gridQueue.AllowUserToAddRows = False
        Me.gridQueue.AllowUserToDeleteRows = False
        Me.gridQueue.BackgroundColor = System.Drawing.SystemColors.Control
        Me.gridQueue.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridQueue.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1})
        Me.gridQueue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridQueue.GridColor = System.Drawing.SystemColors.Control
        Me.gridQueue.Location = New System.Drawing.Point(3, 17)
        Me.gridQueue.Name = "gridQueue"
        Me.gridQueue.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.gridQueue.Size = New System.Drawing.Size(986, 242)
        Me.gridQueue.TabIndex = 4
        '
        'Column1
        '
        Me.Column1.HeaderText = "Column1"
        Me.Column1.Name = "Column1"
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'grpFiles
        '
        Me.grpFiles.Controls.Add(Me.gridQueue)
        Me.grpFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpFiles.Location = New System.Drawing.Point(1, 95)
        Me.grpFiles.Name = "grpFiles"
        Me.grpFiles.Size = New System.Drawing.Size(992, 262)
        Me.grpFiles.TabIndex = 27
        Me.grpFiles.TabStop = False
        Me.grpFiles.Text = "Queue"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblCMHigh, Me.lblCMLow, Me.ToolStripMenuItem1, Me.lblCMDelete})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(230, 98)
        '
        'lblCMHigh
        '
        Me.lblCMHigh.Image = My.Resources.Resources.arrow2_up_green_16
        Me.lblCMHigh.Name = "lblCMHigh"
        Me.lblCMHigh.Size = New System.Drawing.Size(229, 22)
        Me.lblCMHigh.Text = "Set uploading priority to high"
        '
        'lblCMLow
        '
        Me.lblCMLow.Image = My.Resources.Resources.arrow2_down_red_16
        Me.lblCMLow.Name = "lblCMLow"
        Me.lblCMLow.Size = New System.Drawing.Size(229, 22)
        Me.lblCMLow.Text = "Set uploading priority to low"
        '
        'lblCMDelete
        '
        Me.lblCMDelete.Image = My.Resources.Resources.delete_16
        Me.lblCMDelete.Name = "lblCMDelete"
        Me.lblCMDelete.Size = New System.Drawing.Size(229, 22)
        Me.lblCMDelete.Text = "Remove from Queue"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(226, 6)
        '
        'ActiveDossierUploader
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(994, 603)
        Me.Controls.Add(Me.grpFiles)
        Me.Controls.Add(Me.grpLog)
        Me.Controls.Add(Me.Panel3)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "ActiveDossierUploader"
        Me.Padding = New System.Windows.Forms.Padding(1)
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Active Dossier Uploader"
        Me.Panel3.ResumeLayout(False)
        Me.grpLog.ResumeLayout(False)
        Me.grpLog.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.gridQueue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFiles.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents btnVisit As System.Windows.Forms.Button
    Friend WithEvents btnVisitSupport As System.Windows.Forms.Button
    Friend WithEvents btnUploadManually As System.Windows.Forms.Button
    Friend WithEvents btnConfiguration As System.Windows.Forms.Button
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents btnMoveToBackground As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnDonate As System.Windows.Forms.Button

End Class
