Namespace Forms
Partial Class ModifyShipToAddress
#Region "designer"
    Inherits CreateShipToAddress

    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents cboSelect As System.Windows.Forms.ComboBox
    Friend WithEvents cmdModify As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblSelect = New System.Windows.Forms.Label
        Me.cboSelect = New System.Windows.Forms.ComboBox
        Me.cmdModify = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSelect
        '
        Me.lblSelect.Location = New System.Drawing.Point(40, 12)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(112, 20)
        Me.lblSelect.Text = "Ship To Address"
        Me.lblSelect.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboSelect
        '
        Me.cboSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSelect.Location = New System.Drawing.Point(160, 12)
        Me.cboSelect.Name = "cboSelect"
        Me.cboSelect.Size = New System.Drawing.Size(208, 21)
        '
        'GroupBox1 and GroupBox2 move down below the list
        '
        Me.GroupBox1.Top = Me.GroupBox1.Top + 40
        Me.GroupBox2.Top = Me.GroupBox2.Top + 40
        Me.GroupBox2.Controls.Add(Me.cmdModify)
        Me.GroupBox2.Controls.Add(Me.cmdDelete)
        Me.cmdSubmit.Visible = False
        '
        'cmdModify
        '
        Me.cmdModify.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdModify.Location = New System.Drawing.Point(48, 16)
        Me.cmdModify.Name = "cmdModify"
        Me.cmdModify.Text = "&Modify"
        '
        'cmdDelete
        '
        Me.cmdDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDelete.Location = New System.Drawing.Point(152, 16)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Text = "&Delete"
        '
        'ModifyShipToAddress
        '
        Me.AcceptButton = Me.cmdModify
        Me.ClientSize = New System.Drawing.Size(Me.ClientSize.Width, Me.ClientSize.Height + 40)
        Me.Controls.Add(Me.cboSelect)
        Me.Controls.Add(Me.lblSelect)
        Me.Name = "ModifyShipToAddress"
        Me.Text = "Modify / Delete Ship To Address"
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
End Namespace
