Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FrmReaderManager
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents txtTimerFillQueue As System.Windows.Forms.RichTextBox
    Friend WithEvents txtReader1 As System.Windows.Forms.RichTextBox
    Friend WithEvents lvwQueue As System.Windows.Forms.ListView
    Friend WithEvents gbxQueue As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblQueueSize As System.Windows.Forms.Label
    Friend WithEvents lblQueueCapacity As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdReset As System.Windows.Forms.Button
    Friend WithEvents gbxReader1 As System.Windows.Forms.GroupBox
    Friend WithEvents lvwReader1 As System.Windows.Forms.ListView
    Friend WithEvents lblR1CurrentDet As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents gbxReader2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblR2CurrentDet As System.Windows.Forms.Label
    Friend WithEvents lvwReader2 As System.Windows.Forms.ListView
    Friend WithEvents gbxReader3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblR3CurrentDet As System.Windows.Forms.Label
    Friend WithEvents lvwReader3 As System.Windows.Forms.ListView
    Friend WithEvents txtOutPut1 As System.Windows.Forms.RichTextBox
    Friend WithEvents gbxReader4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblR4CurrentDet As System.Windows.Forms.Label
    Friend WithEvents lvwReader4 As System.Windows.Forms.ListView
    Friend WithEvents txtOutPut2 As System.Windows.Forms.RichTextBox
    Friend WithEvents txtOutPut3 As System.Windows.Forms.RichTextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtOutPut2 = New System.Windows.Forms.RichTextBox
        Me.txtTimerFillQueue = New System.Windows.Forms.RichTextBox
        Me.txtReader1 = New System.Windows.Forms.RichTextBox
        Me.lvwQueue = New System.Windows.Forms.ListView
        Me.gbxQueue = New System.Windows.Forms.GroupBox
        Me.lblQueueSize = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblQueueCapacity = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdReset = New System.Windows.Forms.Button
        Me.gbxReader1 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblR1CurrentDet = New System.Windows.Forms.Label
        Me.lvwReader1 = New System.Windows.Forms.ListView
        Me.cmdExit = New System.Windows.Forms.Button
        Me.gbxReader2 = New System.Windows.Forms.GroupBox
        Me.lvwReader2 = New System.Windows.Forms.ListView
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblR2CurrentDet = New System.Windows.Forms.Label
        Me.gbxReader3 = New System.Windows.Forms.GroupBox
        Me.lvwReader3 = New System.Windows.Forms.ListView
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblR3CurrentDet = New System.Windows.Forms.Label
        Me.txtOutPut1 = New System.Windows.Forms.RichTextBox
        Me.gbxReader4 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblR4CurrentDet = New System.Windows.Forms.Label
        Me.lvwReader4 = New System.Windows.Forms.ListView
        Me.txtOutPut3 = New System.Windows.Forms.RichTextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.gbxQueue.SuspendLayout()
        Me.gbxReader1.SuspendLayout()
        Me.gbxReader2.SuspendLayout()
        Me.gbxReader3.SuspendLayout()
        Me.gbxReader4.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtOutPut2
        '
        Me.txtOutPut2.Location = New System.Drawing.Point(872, 8)
        Me.txtOutPut2.Name = "txtOutPut2"
        Me.txtOutPut2.Size = New System.Drawing.Size(24, 32)
        Me.txtOutPut2.TabIndex = 0
        Me.txtOutPut2.Text = ""
        Me.txtOutPut2.Visible = False
        '
        'txtTimerFillQueue
        '
        Me.txtTimerFillQueue.Location = New System.Drawing.Point(464, 80)
        Me.txtTimerFillQueue.Name = "txtTimerFillQueue"
        Me.txtTimerFillQueue.Size = New System.Drawing.Size(16, 16)
        Me.txtTimerFillQueue.TabIndex = 1
        Me.txtTimerFillQueue.Text = ""
        Me.txtTimerFillQueue.Visible = False
        '
        'txtReader1
        '
        Me.txtReader1.Location = New System.Drawing.Point(464, 112)
        Me.txtReader1.Name = "txtReader1"
        Me.txtReader1.Size = New System.Drawing.Size(16, 32)
        Me.txtReader1.TabIndex = 2
        Me.txtReader1.Text = ""
        Me.txtReader1.Visible = False
        '
        'lvwQueue
        '
        Me.lvwQueue.GridLines = True
        Me.lvwQueue.Location = New System.Drawing.Point(16, 64)
        Me.lvwQueue.Name = "lvwQueue"
        Me.lvwQueue.Size = New System.Drawing.Size(360, 136)
        Me.lvwQueue.TabIndex = 5
        '
        'gbxQueue
        '
        Me.gbxQueue.Controls.Add(Me.lblQueueSize)
        Me.gbxQueue.Controls.Add(Me.Label3)
        Me.gbxQueue.Controls.Add(Me.lblQueueCapacity)
        Me.gbxQueue.Controls.Add(Me.Label1)
        Me.gbxQueue.Controls.Add(Me.lvwQueue)
        Me.gbxQueue.Location = New System.Drawing.Point(48, 8)
        Me.gbxQueue.Name = "gbxQueue"
        Me.gbxQueue.Size = New System.Drawing.Size(408, 216)
        Me.gbxQueue.TabIndex = 6
        Me.gbxQueue.TabStop = False
        Me.gbxQueue.Text = "Queue Details   "
        '
        'lblQueueSize
        '
        Me.lblQueueSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQueueSize.Location = New System.Drawing.Point(216, 24)
        Me.lblQueueSize.Name = "lblQueueSize"
        Me.lblQueueSize.Size = New System.Drawing.Size(40, 23)
        Me.lblQueueSize.TabIndex = 9
        Me.lblQueueSize.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(168, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 23)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Size :"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblQueueCapacity
        '
        Me.lblQueueCapacity.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQueueCapacity.Location = New System.Drawing.Point(96, 24)
        Me.lblQueueCapacity.Name = "lblQueueCapacity"
        Me.lblQueueCapacity.Size = New System.Drawing.Size(40, 23)
        Me.lblQueueCapacity.TabIndex = 7
        Me.lblQueueCapacity.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(24, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 16)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Capacity :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdReset
        '
        Me.cmdReset.Location = New System.Drawing.Point(352, 712)
        Me.cmdReset.Name = "cmdReset"
        Me.cmdReset.Size = New System.Drawing.Size(288, 72)
        Me.cmdReset.TabIndex = 7
        Me.cmdReset.Text = "&Reset Orders to New"
        '
        'gbxReader1
        '
        Me.gbxReader1.Controls.Add(Me.Label4)
        Me.gbxReader1.Controls.Add(Me.lblR1CurrentDet)
        Me.gbxReader1.Controls.Add(Me.lvwReader1)
        Me.gbxReader1.Location = New System.Drawing.Point(528, 8)
        Me.gbxReader1.Name = "gbxReader1"
        Me.gbxReader1.Size = New System.Drawing.Size(392, 216)
        Me.gbxReader1.TabIndex = 8
        Me.gbxReader1.TabStop = False
        Me.gbxReader1.Text = "Reader 1 Details"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(16, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 23)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Status :"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblR1CurrentDet
        '
        Me.lblR1CurrentDet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblR1CurrentDet.Location = New System.Drawing.Point(72, 24)
        Me.lblR1CurrentDet.Name = "lblR1CurrentDet"
        Me.lblR1CurrentDet.Size = New System.Drawing.Size(184, 23)
        Me.lblR1CurrentDet.TabIndex = 7
        Me.lblR1CurrentDet.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lvwReader1
        '
        Me.lvwReader1.GridLines = True
        Me.lvwReader1.Location = New System.Drawing.Point(16, 56)
        Me.lvwReader1.Name = "lvwReader1"
        Me.lvwReader1.Size = New System.Drawing.Size(360, 136)
        Me.lvwReader1.TabIndex = 5
        '
        'cmdExit
        '
        Me.cmdExit.Location = New System.Drawing.Point(248, 712)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(88, 72)
        Me.cmdExit.TabIndex = 9
        Me.cmdExit.Text = "E&xit"
        '
        'gbxReader2
        '
        Me.gbxReader2.Controls.Add(Me.lvwReader2)
        Me.gbxReader2.Controls.Add(Me.Label2)
        Me.gbxReader2.Controls.Add(Me.lblR2CurrentDet)
        Me.gbxReader2.Location = New System.Drawing.Point(48, 248)
        Me.gbxReader2.Name = "gbxReader2"
        Me.gbxReader2.Size = New System.Drawing.Size(408, 208)
        Me.gbxReader2.TabIndex = 10
        Me.gbxReader2.TabStop = False
        Me.gbxReader2.Text = "Reader 2 Details   Status = "
        '
        'lvwReader2
        '
        Me.lvwReader2.GridLines = True
        Me.lvwReader2.Location = New System.Drawing.Point(16, 24)
        Me.lvwReader2.Name = "lvwReader2"
        Me.lvwReader2.Size = New System.Drawing.Size(360, 168)
        Me.lvwReader2.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 23)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Status :"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label2.Visible = False
        '
        'lblR2CurrentDet
        '
        Me.lblR2CurrentDet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblR2CurrentDet.Location = New System.Drawing.Point(72, 24)
        Me.lblR2CurrentDet.Name = "lblR2CurrentDet"
        Me.lblR2CurrentDet.Size = New System.Drawing.Size(184, 23)
        Me.lblR2CurrentDet.TabIndex = 7
        Me.lblR2CurrentDet.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblR2CurrentDet.Visible = False
        '
        'gbxReader3
        '
        Me.gbxReader3.Controls.Add(Me.lvwReader3)
        Me.gbxReader3.Controls.Add(Me.Label5)
        Me.gbxReader3.Controls.Add(Me.lblR3CurrentDet)
        Me.gbxReader3.Location = New System.Drawing.Point(528, 248)
        Me.gbxReader3.Name = "gbxReader3"
        Me.gbxReader3.Size = New System.Drawing.Size(392, 208)
        Me.gbxReader3.TabIndex = 11
        Me.gbxReader3.TabStop = False
        Me.gbxReader3.Text = "Reader 3 Details   Status = "
        '
        'lvwReader3
        '
        Me.lvwReader3.GridLines = True
        Me.lvwReader3.Location = New System.Drawing.Point(16, 24)
        Me.lvwReader3.Name = "lvwReader3"
        Me.lvwReader3.Size = New System.Drawing.Size(360, 168)
        Me.lvwReader3.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(16, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(48, 23)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Status :"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label5.Visible = False
        '
        'lblR3CurrentDet
        '
        Me.lblR3CurrentDet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblR3CurrentDet.Location = New System.Drawing.Point(72, 24)
        Me.lblR3CurrentDet.Name = "lblR3CurrentDet"
        Me.lblR3CurrentDet.Size = New System.Drawing.Size(184, 23)
        Me.lblR3CurrentDet.TabIndex = 7
        Me.lblR3CurrentDet.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblR3CurrentDet.Visible = False
        '
        'txtOutPut1
        '
        Me.txtOutPut1.Location = New System.Drawing.Point(952, 24)
        Me.txtOutPut1.Name = "txtOutPut1"
        Me.txtOutPut1.Size = New System.Drawing.Size(8, 32)
        Me.txtOutPut1.TabIndex = 12
        Me.txtOutPut1.Text = ""
        Me.txtOutPut1.Visible = False
        '
        'gbxReader4
        '
        Me.gbxReader4.Controls.Add(Me.Label6)
        Me.gbxReader4.Controls.Add(Me.lblR4CurrentDet)
        Me.gbxReader4.Controls.Add(Me.lvwReader4)
        Me.gbxReader4.Location = New System.Drawing.Point(48, 480)
        Me.gbxReader4.Name = "gbxReader4"
        Me.gbxReader4.Size = New System.Drawing.Size(392, 208)
        Me.gbxReader4.TabIndex = 13
        Me.gbxReader4.TabStop = False
        Me.gbxReader4.Text = "Reader 4 Details   Status = "
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(384, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(48, 23)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Status :"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label6.Visible = False
        '
        'lblR4CurrentDet
        '
        Me.lblR4CurrentDet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblR4CurrentDet.Location = New System.Drawing.Point(384, 56)
        Me.lblR4CurrentDet.Name = "lblR4CurrentDet"
        Me.lblR4CurrentDet.Size = New System.Drawing.Size(184, 23)
        Me.lblR4CurrentDet.TabIndex = 7
        Me.lblR4CurrentDet.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblR4CurrentDet.Visible = False
        '
        'lvwReader4
        '
        Me.lvwReader4.GridLines = True
        Me.lvwReader4.Location = New System.Drawing.Point(16, 24)
        Me.lvwReader4.Name = "lvwReader4"
        Me.lvwReader4.Size = New System.Drawing.Size(360, 168)
        Me.lvwReader4.TabIndex = 5
        '
        'txtOutPut3
        '
        Me.txtOutPut3.Location = New System.Drawing.Point(880, 16)
        Me.txtOutPut3.Name = "txtOutPut3"
        Me.txtOutPut3.Size = New System.Drawing.Size(32, 80)
        Me.txtOutPut3.TabIndex = 14
        Me.txtOutPut3.Text = ""
        Me.txtOutPut3.Visible = False
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(864, 72)
        Me.Label7.Name = "Label7"
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "Reader 4"
        Me.Label7.Visible = False
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(904, 328)
        Me.Label8.Name = "Label8"
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "Reader 3"
        Me.Label8.Visible = False
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(864, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "Reader 2"
        Me.Label9.Visible = False
        '
        'FrmReaderManager
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(976, 800)
        Me.ControlBox = False
        Me.Controls.Add(Me.gbxReader4)
        Me.Controls.Add(Me.gbxReader3)
        Me.Controls.Add(Me.gbxReader2)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.gbxReader1)
        Me.Controls.Add(Me.cmdReset)
        Me.Controls.Add(Me.gbxQueue)
        Me.Controls.Add(Me.txtReader1)
        Me.Controls.Add(Me.txtTimerFillQueue)
        Me.Controls.Add(Me.txtOutPut2)
        Me.Controls.Add(Me.txtOutPut3)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtOutPut1)
        Me.Controls.Add(Me.Label8)
        Me.Name = "FrmReaderManager"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Reader Manager"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.gbxQueue.ResumeLayout(False)
        Me.gbxReader1.ResumeLayout(False)
        Me.gbxReader2.ResumeLayout(False)
        Me.gbxReader3.ResumeLayout(False)
        Me.gbxReader4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
