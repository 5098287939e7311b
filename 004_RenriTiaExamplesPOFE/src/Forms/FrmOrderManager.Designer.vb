Namespace Forms
Partial Class FrmOrderManager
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

    Friend WithEvents udgInQueue As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents udgNew As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents udgProcessing As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents udgProcessed As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents lblProcessed As System.Windows.Forms.Label
    Friend WithEvents lblProcessing As System.Windows.Forms.Label
    Friend WithEvents lblInQueue As System.Windows.Forms.Label
    Friend WithEvents lblNew As System.Windows.Forms.Label
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lblProcessed = New System.Windows.Forms.Label
        Me.udgProcessed = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.lblProcessing = New System.Windows.Forms.Label
        Me.udgProcessing = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.lblInQueue = New System.Windows.Forms.Label
        Me.udgInQueue = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.lblNew = New System.Windows.Forms.Label
        Me.udgNew = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.cmdClose = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.udgProcessed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udgProcessing, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udgInQueue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udgNew, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblProcessed
        '
        Me.lblProcessed.Location = New System.Drawing.Point(512, 376)
        Me.lblProcessed.Name = "lblProcessed"
        Me.lblProcessed.Size = New System.Drawing.Size(272, 24)
        Me.lblProcessed.TabIndex = 3
        Me.lblProcessed.Text = "No Records to Show"
        Me.lblProcessed.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'udgProcessed
        '
        Me.udgProcessed.Cursor = System.Windows.Forms.Cursors.Default
        Me.udgProcessed.Location = New System.Drawing.Point(504, 368)
        Me.udgProcessed.Name = "udgProcessed"
        Me.udgProcessed.Size = New System.Drawing.Size(462, 248)
        Me.udgProcessed.TabIndex = 2
        Me.udgProcessed.Text = "Order Details"
        '
        'lblProcessing
        '
        Me.lblProcessing.Location = New System.Drawing.Point(24, 376)
        Me.lblProcessing.Name = "lblProcessing"
        Me.lblProcessing.Size = New System.Drawing.Size(272, 24)
        Me.lblProcessing.TabIndex = 4
        Me.lblProcessing.Text = "No Records to Show"
        Me.lblProcessing.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'udgProcessing
        '
        Me.udgProcessing.Cursor = System.Windows.Forms.Cursors.Default
        Me.udgProcessing.Location = New System.Drawing.Point(16, 368)
        Me.udgProcessing.Name = "udgProcessing"
        Me.udgProcessing.Size = New System.Drawing.Size(462, 248)
        Me.udgProcessing.TabIndex = 2
        Me.udgProcessing.Text = "Order Details"
        '
        'lblInQueue
        '
        Me.lblInQueue.Location = New System.Drawing.Point(512, 56)
        Me.lblInQueue.Name = "lblInQueue"
        Me.lblInQueue.Size = New System.Drawing.Size(272, 24)
        Me.lblInQueue.TabIndex = 4
        Me.lblInQueue.Text = "No Records to Show"
        Me.lblInQueue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'udgInQueue
        '
        Me.udgInQueue.Cursor = System.Windows.Forms.Cursors.Default
        Me.udgInQueue.Location = New System.Drawing.Point(504, 48)
        Me.udgInQueue.Name = "udgInQueue"
        Me.udgInQueue.Size = New System.Drawing.Size(462, 248)
        Me.udgInQueue.TabIndex = 0
        Me.udgInQueue.Text = "Order Details"
        '
        'lblNew
        '
        Me.lblNew.Location = New System.Drawing.Point(16, 56)
        Me.lblNew.Name = "lblNew"
        Me.lblNew.Size = New System.Drawing.Size(272, 24)
        Me.lblNew.TabIndex = 4
        Me.lblNew.Text = "No Records to Show"
        Me.lblNew.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'udgNew
        '
        Me.udgNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.udgNew.Location = New System.Drawing.Point(16, 48)
        Me.udgNew.Name = "udgNew"
        Me.udgNew.Size = New System.Drawing.Size(462, 248)
        Me.udgNew.TabIndex = 1
        Me.udgNew.Text = "Order Details"
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdClose.Location = New System.Drawing.Point(448, 656)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(104, 24)
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Text = "&Close"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 24)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Order New"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(504, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Order in Queue"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(16, 344)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 24)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Order in Process"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(504, 344)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 24)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Order Processed"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 2000
        '
        'FrmOrderManager
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(992, 717)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.udgNew)
        Me.Controls.Add(Me.lblNew)
        Me.Controls.Add(Me.udgInQueue)
        Me.Controls.Add(Me.lblInQueue)
        Me.Controls.Add(Me.udgProcessing)
        Me.Controls.Add(Me.udgProcessed)
        Me.Controls.Add(Me.lblProcessed)
        Me.Controls.Add(Me.lblProcessing)
        Me.Name = "FrmOrderManager"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Order Manager"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.udgProcessed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udgProcessing, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udgInQueue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udgNew, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
