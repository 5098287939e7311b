Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents tvwMain As System.Windows.Forms.TreeView
    Friend WithEvents mnuMainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents pnlReaderCommands As System.Windows.Forms.Panel
    Friend WithEvents lblReaderCommands As System.Windows.Forms.Label
    Friend WithEvents cboReaderCommands As System.Windows.Forms.ComboBox
    Friend WithEvents lblReaderDesc As System.Windows.Forms.Label
    Friend WithEvents gbxParameters As System.Windows.Forms.GroupBox
    Friend WithEvents ttpDesc As System.Windows.Forms.ToolTip
    Friend WithEvents gbxExecute As System.Windows.Forms.GroupBox
    Friend WithEvents cmdExecute As System.Windows.Forms.Button
    Friend WithEvents gbxOutput As System.Windows.Forms.GroupBox
    Friend WithEvents txtOutput As System.Windows.Forms.RichTextBox
    Friend WithEvents mnuOutput As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClear As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCopy As System.Windows.Forms.MenuItem
    Friend WithEvents imgList As System.Windows.Forms.ImageList
    Friend WithEvents mnuSave As System.Windows.Forms.MenuItem
    Friend WithEvents dlgSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents stbMainStatus As System.Windows.Forms.StatusBar
    Friend WithEvents stbPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents mnuRefresh As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MainForm))
        Me.tvwMain = New System.Windows.Forms.TreeView
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        Me.mnuMainMenu = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuRefresh = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.mnuOutput = New System.Windows.Forms.MenuItem
        Me.mnuClear = New System.Windows.Forms.MenuItem
        Me.mnuCopy = New System.Windows.Forms.MenuItem
        Me.mnuSave = New System.Windows.Forms.MenuItem
        Me.pnlReaderCommands = New System.Windows.Forms.Panel
        Me.gbxExecute = New System.Windows.Forms.GroupBox
        Me.cmdExecute = New System.Windows.Forms.Button
        Me.gbxParameters = New System.Windows.Forms.GroupBox
        Me.lblReaderDesc = New System.Windows.Forms.Label
        Me.cboReaderCommands = New System.Windows.Forms.ComboBox
        Me.lblReaderCommands = New System.Windows.Forms.Label
        Me.ttpDesc = New System.Windows.Forms.ToolTip(Me.components)
        Me.gbxOutput = New System.Windows.Forms.GroupBox
        Me.txtOutput = New System.Windows.Forms.RichTextBox
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog
        Me.stbMainStatus = New System.Windows.Forms.StatusBar
        Me.stbPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.pnlReaderCommands.SuspendLayout()
        Me.gbxExecute.SuspendLayout()
        Me.gbxOutput.SuspendLayout()
        CType(Me.stbPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tvwMain
        '
        Me.tvwMain.ImageList = Me.imgList
        Me.tvwMain.Location = New System.Drawing.Point(0, 6)
        Me.tvwMain.Name = "tvwMain"
        Me.tvwMain.Size = New System.Drawing.Size(168, 336)
        Me.tvwMain.TabIndex = 41
        '
        'imgList
        '
        Me.imgList.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgList.TransparentColor = System.Drawing.Color.Transparent
        '
        'mnuMainMenu
        '
        Me.mnuMainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuOutput})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuRefresh, Me.mnuExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Index = 0
        Me.mnuRefresh.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.mnuRefresh.Text = "&Refesh"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 1
        Me.mnuExit.Shortcut = System.Windows.Forms.Shortcut.AltF4
        Me.mnuExit.Text = "E&xit"
        '
        'mnuOutput
        '
        Me.mnuOutput.Index = 1
        Me.mnuOutput.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuClear, Me.mnuCopy, Me.mnuSave})
        Me.mnuOutput.Text = "Output"
        '
        'mnuClear
        '
        Me.mnuClear.Index = 0
        Me.mnuClear.Shortcut = System.Windows.Forms.Shortcut.ShiftDel
        Me.mnuClear.Text = "&Clear All"
        '
        'mnuCopy
        '
        Me.mnuCopy.Index = 1
        Me.mnuCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.mnuCopy.Text = "&Copy"
        '
        'mnuSave
        '
        Me.mnuSave.Index = 2
        Me.mnuSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.mnuSave.Text = "&Save"
        '
        'pnlReaderCommands
        '
        Me.pnlReaderCommands.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlReaderCommands.Controls.Add(Me.gbxExecute)
        Me.pnlReaderCommands.Controls.Add(Me.gbxParameters)
        Me.pnlReaderCommands.Controls.Add(Me.lblReaderDesc)
        Me.pnlReaderCommands.Controls.Add(Me.cboReaderCommands)
        Me.pnlReaderCommands.Controls.Add(Me.lblReaderCommands)
        Me.pnlReaderCommands.Location = New System.Drawing.Point(173, 6)
        Me.pnlReaderCommands.Name = "pnlReaderCommands"
        Me.pnlReaderCommands.Size = New System.Drawing.Size(304, 336)
        Me.pnlReaderCommands.TabIndex = 22
        '
        'gbxExecute
        '
        Me.gbxExecute.Controls.Add(Me.cmdExecute)
        Me.gbxExecute.Location = New System.Drawing.Point(4, 247)
        Me.gbxExecute.Name = "gbxExecute"
        Me.gbxExecute.Size = New System.Drawing.Size(288, 64)
        Me.gbxExecute.TabIndex = 24
        Me.gbxExecute.TabStop = False
        '
        'cmdExecute
        '
        Me.cmdExecute.Enabled = False
        Me.cmdExecute.Location = New System.Drawing.Point(110, 23)
        Me.cmdExecute.Name = "cmdExecute"
        Me.cmdExecute.Size = New System.Drawing.Size(72, 32)
        Me.cmdExecute.TabIndex = 2
        Me.cmdExecute.Text = "&Execute"
        '
        'gbxParameters
        '
        Me.gbxParameters.Location = New System.Drawing.Point(4, 95)
        Me.gbxParameters.Name = "gbxParameters"
        Me.gbxParameters.Size = New System.Drawing.Size(288, 152)
        Me.gbxParameters.TabIndex = 23
        Me.gbxParameters.TabStop = False
        Me.gbxParameters.Text = "Parameters"
        Me.gbxParameters.Visible = False
        '
        'lblReaderDesc
        '
        Me.lblReaderDesc.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReaderDesc.ForeColor = System.Drawing.Color.Navy
        Me.lblReaderDesc.Location = New System.Drawing.Point(2, 8)
        Me.lblReaderDesc.Name = "lblReaderDesc"
        Me.lblReaderDesc.Size = New System.Drawing.Size(296, 16)
        Me.lblReaderDesc.TabIndex = 20
        Me.lblReaderDesc.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboReaderCommands
        '
        Me.cboReaderCommands.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReaderCommands.Enabled = False
        Me.cboReaderCommands.Location = New System.Drawing.Point(112, 56)
        Me.cboReaderCommands.Name = "cboReaderCommands"
        Me.cboReaderCommands.Size = New System.Drawing.Size(184, 21)
        Me.cboReaderCommands.TabIndex = 31
        '
        'lblReaderCommands
        '
        Me.lblReaderCommands.Location = New System.Drawing.Point(8, 59)
        Me.lblReaderCommands.Name = "lblReaderCommands"
        Me.lblReaderCommands.Size = New System.Drawing.Size(104, 24)
        Me.lblReaderCommands.TabIndex = 30
        Me.lblReaderCommands.Text = "Reader Commands"
        '
        'gbxOutput
        '
        Me.gbxOutput.Controls.Add(Me.txtOutput)
        Me.gbxOutput.Location = New System.Drawing.Point(480, 0)
        Me.gbxOutput.Name = "gbxOutput"
        Me.gbxOutput.Size = New System.Drawing.Size(464, 344)
        Me.gbxOutput.TabIndex = 21
        Me.gbxOutput.TabStop = False
        Me.gbxOutput.Text = "Output"
        '
        'txtOutput
        '
        Me.txtOutput.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOutput.ForeColor = System.Drawing.Color.Navy
        Me.txtOutput.HideSelection = False
        Me.txtOutput.Location = New System.Drawing.Point(8, 15)
        Me.txtOutput.Name = "txtOutput"
        Me.txtOutput.ReadOnly = True
        Me.txtOutput.Size = New System.Drawing.Size(448, 315)
        Me.txtOutput.TabIndex = 1
        Me.txtOutput.Text = ""
        Me.txtOutput.WordWrap = False
        '
        'stbMainStatus
        '
        Me.stbMainStatus.Location = New System.Drawing.Point(0, 371)
        Me.stbMainStatus.Name = "stbMainStatus"
        Me.stbMainStatus.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.stbPanel1})
        Me.stbMainStatus.ShowPanels = True
        Me.stbMainStatus.Size = New System.Drawing.Size(952, 22)
        Me.stbMainStatus.TabIndex = 42
        '
        'stbPanel1
        '
        Me.stbPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.stbPanel1.Text = "StatusBarPanel1"
        Me.stbPanel1.Width = 936
        '
        'MainForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(952, 393)
        Me.Controls.Add(Me.stbMainStatus)
        Me.Controls.Add(Me.pnlReaderCommands)
        Me.Controls.Add(Me.tvwMain)
        Me.Controls.Add(Me.gbxOutput)
        Me.Menu = Me.mnuMainMenu
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RFID SDK"
        Me.pnlReaderCommands.ResumeLayout(False)
        Me.gbxExecute.ResumeLayout(False)
        Me.gbxOutput.ResumeLayout(False)
        CType(Me.stbPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
