Namespace Forms
Partial Public Class CreateLabelMaster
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

    Friend WithEvents lblShipToAdd As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdSubmit As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblUCC_Cd As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents cboShipToAdd As System.Windows.Forms.ComboBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblShipFromAdd As System.Windows.Forms.Label
    Friend WithEvents cboShipFromAdd As System.Windows.Forms.ComboBox
    Friend WithEvents lblCarrier As System.Windows.Forms.Label
    Friend WithEvents cboCarrier As System.Windows.Forms.ComboBox
    Friend WithEvents cboUCC_Cd As System.Windows.Forms.ComboBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblName = New System.Windows.Forms.Label
        Me.cboUCC_Cd = New System.Windows.Forms.ComboBox
        Me.cboCarrier = New System.Windows.Forms.ComboBox
        Me.cboShipFromAdd = New System.Windows.Forms.ComboBox
        Me.cboShipToAdd = New System.Windows.Forms.ComboBox
        Me.lblUCC_Cd = New System.Windows.Forms.Label
        Me.lblCarrier = New System.Windows.Forms.Label
        Me.lblShipFromAdd = New System.Windows.Forms.Label
        Me.lblShipToAdd = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdSubmit = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtName)
        Me.GroupBox1.Controls.Add(Me.lblName)
        Me.GroupBox1.Controls.Add(Me.cboUCC_Cd)
        Me.GroupBox1.Controls.Add(Me.cboCarrier)
        Me.GroupBox1.Controls.Add(Me.cboShipFromAdd)
        Me.GroupBox1.Controls.Add(Me.cboShipToAdd)
        Me.GroupBox1.Controls.Add(Me.lblUCC_Cd)
        Me.GroupBox1.Controls.Add(Me.lblCarrier)
        Me.GroupBox1.Controls.Add(Me.lblShipFromAdd)
        Me.GroupBox1.Controls.Add(Me.lblShipToAdd)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(272, 240)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'txtName
        '
        Me.txtName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtName.Location = New System.Drawing.Point(128, 32)
        Me.txtName.MaxLength = 30
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(120, 20)
        Me.txtName.TabIndex = 0
        Me.txtName.Text = ""
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(24, 32)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(56, 24)
        Me.lblName.TabIndex = 8
        Me.lblName.Text = "Name"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboUCC_Cd
        '
        Me.cboUCC_Cd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUCC_Cd.Location = New System.Drawing.Point(128, 200)
        Me.cboUCC_Cd.Name = "cboUCC_Cd"
        Me.cboUCC_Cd.Size = New System.Drawing.Size(121, 21)
        Me.cboUCC_Cd.TabIndex = 4
        '
        'cboCarrier
        '
        Me.cboCarrier.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCarrier.Location = New System.Drawing.Point(128, 160)
        Me.cboCarrier.Name = "cboCarrier"
        Me.cboCarrier.Size = New System.Drawing.Size(121, 21)
        Me.cboCarrier.TabIndex = 3
        '
        'cboShipFromAdd
        '
        Me.cboShipFromAdd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboShipFromAdd.Location = New System.Drawing.Point(128, 120)
        Me.cboShipFromAdd.Name = "cboShipFromAdd"
        Me.cboShipFromAdd.Size = New System.Drawing.Size(121, 21)
        Me.cboShipFromAdd.TabIndex = 2
        '
        'cboShipToAdd
        '
        Me.cboShipToAdd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboShipToAdd.Location = New System.Drawing.Point(128, 72)
        Me.cboShipToAdd.Name = "cboShipToAdd"
        Me.cboShipToAdd.Size = New System.Drawing.Size(121, 21)
        Me.cboShipToAdd.TabIndex = 1
        '
        'lblUCC_Cd
        '
        Me.lblUCC_Cd.Location = New System.Drawing.Point(24, 200)
        Me.lblUCC_Cd.Name = "lblUCC_Cd"
        Me.lblUCC_Cd.Size = New System.Drawing.Size(64, 23)
        Me.lblUCC_Cd.TabIndex = 3
        Me.lblUCC_Cd.Text = "UCC Code"
        Me.lblUCC_Cd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCarrier
        '
        Me.lblCarrier.Location = New System.Drawing.Point(24, 160)
        Me.lblCarrier.Name = "lblCarrier"
        Me.lblCarrier.Size = New System.Drawing.Size(48, 23)
        Me.lblCarrier.TabIndex = 2
        Me.lblCarrier.Text = "Carrier"
        Me.lblCarrier.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblShipFromAdd
        '
        Me.lblShipFromAdd.Location = New System.Drawing.Point(24, 120)
        Me.lblShipFromAdd.Name = "lblShipFromAdd"
        Me.lblShipFromAdd.Size = New System.Drawing.Size(104, 23)
        Me.lblShipFromAdd.TabIndex = 1
        Me.lblShipFromAdd.Text = "Ship From Address"
        Me.lblShipFromAdd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblShipToAdd
        '
        Me.lblShipToAdd.Location = New System.Drawing.Point(24, 72)
        Me.lblShipToAdd.Name = "lblShipToAdd"
        Me.lblShipToAdd.Size = New System.Drawing.Size(88, 24)
        Me.lblShipToAdd.TabIndex = 0
        Me.lblShipToAdd.Text = "Ship To Address"
        Me.lblShipToAdd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdCancel)
        Me.GroupBox2.Controls.Add(Me.cmdSubmit)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 256)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(272, 48)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCancel.Location = New System.Drawing.Point(176, 15)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdSubmit
        '
        Me.cmdSubmit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSubmit.Location = New System.Drawing.Point(24, 15)
        Me.cmdSubmit.Name = "cmdSubmit"
        Me.cmdSubmit.TabIndex = 5
        Me.cmdSubmit.Text = "&Submit"
        '
        'CreateLabelMaster
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(296, 317)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.Name = "CreateLabelMaster"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create Label"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
