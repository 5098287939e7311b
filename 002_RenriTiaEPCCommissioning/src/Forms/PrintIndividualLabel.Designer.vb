Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintIndividualLabel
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
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents cmdContinue As System.Windows.Forms.Button
    Friend WithEvents txtTrackBol As System.Windows.Forms.TextBox
    Friend WithEvents lblTrackBol As System.Windows.Forms.Label
    Friend WithEvents lblWeight As System.Windows.Forms.Label
    Friend WithEvents txtWeight As System.Windows.Forms.TextBox
    Friend WithEvents txtDimension As System.Windows.Forms.TextBox
    Friend WithEvents lblDimension As System.Windows.Forms.Label
    Friend WithEvents ErrProvider1 As System.Windows.Forms.ErrorProvider

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents gbxDetails As System.Windows.Forms.GroupBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cmdExit = New System.Windows.Forms.Button
        Me.cmdContinue = New System.Windows.Forms.Button
        Me.gbxDetails = New System.Windows.Forms.GroupBox
        Me.txtWeight = New System.Windows.Forms.TextBox
        Me.txtTrackBol = New System.Windows.Forms.TextBox
        Me.lblWeight = New System.Windows.Forms.Label
        Me.txtDimension = New System.Windows.Forms.TextBox
        Me.lblTrackBol = New System.Windows.Forms.Label
        Me.lblDimension = New System.Windows.Forms.Label
        Me.ErrProvider1 = New System.Windows.Forms.ErrorProvider
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox2.SuspendLayout()
        Me.gbxDetails.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdExit)
        Me.GroupBox2.Controls.Add(Me.cmdContinue)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 184)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(264, 48)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        '
        'cmdExit
        '
        Me.cmdExit.CausesValidation = False
        Me.cmdExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdExit.Location = New System.Drawing.Point(152, 15)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.TabIndex = 4
        Me.cmdExit.Text = "&Close"
        '
        'cmdContinue
        '
        Me.cmdContinue.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdContinue.Location = New System.Drawing.Point(32, 15)
        Me.cmdContinue.Name = "cmdContinue"
        Me.cmdContinue.Size = New System.Drawing.Size(88, 23)
        Me.cmdContinue.TabIndex = 3
        Me.cmdContinue.Text = "Pre&view Label"
        '
        'gbxDetails
        '
        Me.gbxDetails.Controls.Add(Me.txtWeight)
        Me.gbxDetails.Controls.Add(Me.txtTrackBol)
        Me.gbxDetails.Controls.Add(Me.lblWeight)
        Me.gbxDetails.Controls.Add(Me.txtDimension)
        Me.gbxDetails.Controls.Add(Me.lblTrackBol)
        Me.gbxDetails.Controls.Add(Me.lblDimension)
        Me.gbxDetails.Location = New System.Drawing.Point(16, 18)
        Me.gbxDetails.Name = "gbxDetails"
        Me.gbxDetails.Size = New System.Drawing.Size(264, 158)
        Me.gbxDetails.TabIndex = 11
        Me.gbxDetails.TabStop = False
        '
        'txtWeight
        '
        Me.txtWeight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWeight.Location = New System.Drawing.Point(128, 64)
        Me.txtWeight.MaxLength = 20
        Me.txtWeight.Name = "txtWeight"
        Me.txtWeight.Size = New System.Drawing.Size(112, 20)
        Me.txtWeight.TabIndex = 1
        Me.txtWeight.Text = ""
        Me.ToolTip1.SetToolTip(Me.txtWeight, "Weight  is numeric")
        '
        'txtTrackBol
        '
        Me.txtTrackBol.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTrackBol.Location = New System.Drawing.Point(128, 24)
        Me.txtTrackBol.MaxLength = 20
        Me.txtTrackBol.Name = "txtTrackBol"
        Me.txtTrackBol.Size = New System.Drawing.Size(112, 20)
        Me.txtTrackBol.TabIndex = 0
        Me.txtTrackBol.Text = ""
        '
        'lblWeight
        '
        Me.lblWeight.Location = New System.Drawing.Point(24, 60)
        Me.lblWeight.Name = "lblWeight"
        Me.lblWeight.Size = New System.Drawing.Size(100, 16)
        Me.lblWeight.TabIndex = 28
        Me.lblWeight.Text = "Weight"
        Me.lblWeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDimension
        '
        Me.txtDimension.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDimension.Location = New System.Drawing.Point(128, 104)
        Me.txtDimension.MaxLength = 20
        Me.txtDimension.Name = "txtDimension"
        Me.txtDimension.Size = New System.Drawing.Size(112, 20)
        Me.txtDimension.TabIndex = 2
        Me.txtDimension.Text = ""
        '
        'lblTrackBol
        '
        Me.lblTrackBol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblTrackBol.Location = New System.Drawing.Point(24, 24)
        Me.lblTrackBol.Name = "lblTrackBol"
        Me.lblTrackBol.Size = New System.Drawing.Size(96, 16)
        Me.lblTrackBol.TabIndex = 7
        Me.lblTrackBol.Text = "Track No or Bol"
        Me.lblTrackBol.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDimension
        '
        Me.lblDimension.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblDimension.Location = New System.Drawing.Point(24, 104)
        Me.lblDimension.Name = "lblDimension"
        Me.lblDimension.Size = New System.Drawing.Size(96, 16)
        Me.lblDimension.TabIndex = 6
        Me.lblDimension.Text = "Dimension"
        Me.lblDimension.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ErrProvider1
        '
        Me.ErrProvider1.ContainerControl = Me
        '
        'PrintIndividualLabel
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdExit
        Me.ClientSize = New System.Drawing.Size(296, 245)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.gbxDetails)
        Me.MaximizeBox = False
        Me.Name = "PrintIndividualLabel"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Print Individual Label"
        Me.GroupBox2.ResumeLayout(False)
        Me.gbxDetails.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
