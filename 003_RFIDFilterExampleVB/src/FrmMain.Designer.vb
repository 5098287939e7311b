Partial Class FrmMain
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

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tvwMain As System.Windows.Forms.TreeView
    Friend WithEvents gbxOutput As System.Windows.Forms.GroupBox
    Friend WithEvents rtxtOutput As System.Windows.Forms.RichTextBox
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents mnuClearAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOutput As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents dlgSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents cmnuOutput As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnuClearAll As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuCopy As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuSave As System.Windows.Forms.MenuItem
    Friend WithEvents lblSelFilter As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.tvwMain = New System.Windows.Forms.TreeView
        Me.gbxOutput = New System.Windows.Forms.GroupBox
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.rtxtOutput = New System.Windows.Forms.RichTextBox
        Me.cmnuOutput = New System.Windows.Forms.ContextMenu
        Me.cmnuClearAll = New System.Windows.Forms.MenuItem
        Me.cmnuCopy = New System.Windows.Forms.MenuItem
        Me.cmnuSave = New System.Windows.Forms.MenuItem
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblSelFilter = New System.Windows.Forms.Label
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuRefresh = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.mnuOutput = New System.Windows.Forms.MenuItem
        Me.mnuClearAll = New System.Windows.Forms.MenuItem
        Me.mnuCopy = New System.Windows.Forms.MenuItem
        Me.mnuSave = New System.Windows.Forms.MenuItem
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Panel1.SuspendLayout()
        Me.gbxOutput.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.tvwMain)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(200, 341)
        Me.Panel1.TabIndex = 0
        '
        'tvwMain
        '
        Me.tvwMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwMain.ImageIndex = -1
        Me.tvwMain.Location = New System.Drawing.Point(0, 0)
        Me.tvwMain.Name = "tvwMain"
        Me.tvwMain.SelectedImageIndex = -1
        Me.tvwMain.Size = New System.Drawing.Size(200, 341)
        Me.tvwMain.TabIndex = 0
        '
        'gbxOutput
        '
        Me.gbxOutput.Controls.Add(Me.Panel3)
        Me.gbxOutput.Controls.Add(Me.Panel2)
        Me.gbxOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbxOutput.Location = New System.Drawing.Point(200, 0)
        Me.gbxOutput.Name = "gbxOutput"
        Me.gbxOutput.Size = New System.Drawing.Size(448, 341)
        Me.gbxOutput.TabIndex = 1
        Me.gbxOutput.TabStop = False
        Me.gbxOutput.Text = "Output"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.rtxtOutput)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 64)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(442, 274)
        Me.Panel3.TabIndex = 3
        '
        'rtxtOutput
        '
        Me.rtxtOutput.ContextMenu = Me.cmnuOutput
        Me.rtxtOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtxtOutput.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtxtOutput.HideSelection = False
        Me.rtxtOutput.Location = New System.Drawing.Point(0, 0)
        Me.rtxtOutput.Name = "rtxtOutput"
        Me.rtxtOutput.ReadOnly = True
        Me.rtxtOutput.Size = New System.Drawing.Size(442, 274)
        Me.rtxtOutput.TabIndex = 0
        Me.rtxtOutput.Text = ""
        Me.rtxtOutput.WordWrap = False
        '
        'cmnuOutput
        '
        Me.cmnuOutput.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuClearAll, Me.cmnuCopy, Me.cmnuSave})
        '
        'cmnuClearAll
        '
        Me.cmnuClearAll.Index = 0
        Me.cmnuClearAll.Text = "Clear &All"
        '
        'cmnuCopy
        '
        Me.cmnuCopy.Index = 1
        Me.cmnuCopy.Text = "&Copy"
        '
        'cmnuSave
        '
        Me.cmnuSave.Index = 2
        Me.cmnuSave.Text = "&Save"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblSelFilter)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(3, 16)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(442, 48)
        Me.Panel2.TabIndex = 2
        '
        'lblSelFilter
        '
        Me.lblSelFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelFilter.Location = New System.Drawing.Point(0, 13)
        Me.lblSelFilter.Name = "lblSelFilter"
        Me.lblSelFilter.Size = New System.Drawing.Size(232, 23)
        Me.lblSelFilter.TabIndex = 1
        Me.lblSelFilter.Text = "Selected Filter : "
        Me.lblSelFilter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuOutput})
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
        Me.mnuRefresh.Text = "&Refresh"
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
        Me.mnuOutput.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuClearAll, Me.mnuCopy, Me.mnuSave})
        Me.mnuOutput.Text = "&Output"
        '
        'mnuClearAll
        '
        Me.mnuClearAll.Index = 0
        Me.mnuClearAll.Shortcut = System.Windows.Forms.Shortcut.ShiftDel
        Me.mnuClearAll.Text = "Clear &All"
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
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(200, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 341)
        Me.Splitter1.TabIndex = 2
        Me.Splitter1.TabStop = False
        '
        'FrmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(648, 341)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.gbxOutput)
        Me.Controls.Add(Me.Panel1)
        Me.Menu = Me.mnuMain
        Me.Name = "FrmMain"
        Me.Text = "RFID Filter Example"
        Me.Panel1.ResumeLayout(False)
        Me.gbxOutput.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
