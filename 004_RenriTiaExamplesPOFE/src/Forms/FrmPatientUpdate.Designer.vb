Namespace Forms
Partial Class FrmPatientUpdate
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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
    Friend WithEvents ErrProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents gbxDetails As System.Windows.Forms.GroupBox
    Friend WithEvents lblId As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents gbxC As System.Windows.Forms.GroupBox
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdUpdate As System.Windows.Forms.Button
    Friend WithEvents lblLabelId As System.Windows.Forms.Label
    Friend WithEvents txtInsuranceProvider As System.Windows.Forms.TextBox
    Friend WithEvents txtPhysicianName As System.Windows.Forms.TextBox
    Friend WithEvents lblInsuranceProvider As System.Windows.Forms.Label
    Friend WithEvents lblPhysicianName As System.Windows.Forms.Label
    Friend WithEvents lvwPatient As System.Windows.Forms.ListView
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ErrProvider1 = New System.Windows.Forms.ErrorProvider
        Me.gbxDetails = New System.Windows.Forms.GroupBox
        Me.lblId = New System.Windows.Forms.Label
        Me.lblLabelId = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.txtInsuranceProvider = New System.Windows.Forms.TextBox
        Me.txtPhysicianName = New System.Windows.Forms.TextBox
        Me.lblName = New System.Windows.Forms.Label
        Me.lblInsuranceProvider = New System.Windows.Forms.Label
        Me.lblPhysicianName = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lvwPatient = New System.Windows.Forms.ListView
        Me.gbxC = New System.Windows.Forms.GroupBox
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdUpdate = New System.Windows.Forms.Button
        Me.gbxDetails.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.gbxC.SuspendLayout()
        Me.SuspendLayout()
        '
        'ErrProvider1
        '
        Me.ErrProvider1.ContainerControl = Me
        '
        'gbxDetails
        '
        Me.gbxDetails.Controls.Add(Me.lblId)
        Me.gbxDetails.Controls.Add(Me.lblLabelId)
        Me.gbxDetails.Controls.Add(Me.txtName)
        Me.gbxDetails.Controls.Add(Me.txtInsuranceProvider)
        Me.gbxDetails.Controls.Add(Me.txtPhysicianName)
        Me.gbxDetails.Controls.Add(Me.lblName)
        Me.gbxDetails.Controls.Add(Me.lblInsuranceProvider)
        Me.gbxDetails.Controls.Add(Me.lblPhysicianName)
        Me.gbxDetails.Enabled = False
        Me.gbxDetails.Location = New System.Drawing.Point(288, 0)
        Me.gbxDetails.Name = "gbxDetails"
        Me.gbxDetails.Size = New System.Drawing.Size(376, 360)
        Me.gbxDetails.TabIndex = 22
        Me.gbxDetails.TabStop = False
        Me.gbxDetails.Text = "Details"
        '
        'lblId
        '
        Me.lblId.Location = New System.Drawing.Point(144, 32)
        Me.lblId.Name = "lblId"
        Me.lblId.Size = New System.Drawing.Size(216, 16)
        Me.lblId.TabIndex = 22
        '
        'lblLabelId
        '
        Me.lblLabelId.Location = New System.Drawing.Point(24, 32)
        Me.lblLabelId.Name = "lblLabelId"
        Me.lblLabelId.Size = New System.Drawing.Size(80, 16)
        Me.lblLabelId.TabIndex = 21
        Me.lblLabelId.Text = "Id"
        '
        'txtName
        '
        Me.txtName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtName.Location = New System.Drawing.Point(144, 64)
        Me.txtName.MaxLength = 20
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(216, 20)
        Me.txtName.TabIndex = 0
        Me.txtName.Text = ""
        '
        'txtInsuranceProvider
        '
        Me.txtInsuranceProvider.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInsuranceProvider.Location = New System.Drawing.Point(144, 104)
        Me.txtInsuranceProvider.MaxLength = 20
        Me.txtInsuranceProvider.Name = "txtInsuranceProvider"
        Me.txtInsuranceProvider.Size = New System.Drawing.Size(216, 20)
        Me.txtInsuranceProvider.TabIndex = 1
        Me.txtInsuranceProvider.Text = ""
        '
        'txtPhysicianName
        '
        Me.txtPhysicianName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPhysicianName.Location = New System.Drawing.Point(144, 144)
        Me.txtPhysicianName.MaxLength = 20
        Me.txtPhysicianName.Name = "txtPhysicianName"
        Me.txtPhysicianName.Size = New System.Drawing.Size(216, 20)
        Me.txtPhysicianName.TabIndex = 2
        Me.txtPhysicianName.Text = ""
        '
        'lblName
        '
        Me.lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblName.Location = New System.Drawing.Point(24, 72)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(72, 16)
        Me.lblName.TabIndex = 14
        Me.lblName.Text = "Name"
        '
        'lblInsuranceProvider
        '
        Me.lblInsuranceProvider.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblInsuranceProvider.Location = New System.Drawing.Point(24, 112)
        Me.lblInsuranceProvider.Name = "lblInsuranceProvider"
        Me.lblInsuranceProvider.Size = New System.Drawing.Size(96, 16)
        Me.lblInsuranceProvider.TabIndex = 11
        Me.lblInsuranceProvider.Text = "Insurance Provider"
        '
        'lblPhysicianName
        '
        Me.lblPhysicianName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblPhysicianName.Location = New System.Drawing.Point(24, 152)
        Me.lblPhysicianName.Name = "lblPhysicianName"
        Me.lblPhysicianName.Size = New System.Drawing.Size(96, 16)
        Me.lblPhysicianName.TabIndex = 12
        Me.lblPhysicianName.Text = "Physician Name"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lvwPatient)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(272, 440)
        Me.GroupBox3.TabIndex = 24
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Select"
        '
        'lvwPatient
        '
        Me.lvwPatient.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvwPatient.Location = New System.Drawing.Point(16, 32)
        Me.lvwPatient.Name = "lvwPatient"
        Me.lvwPatient.Size = New System.Drawing.Size(240, 392)
        Me.lvwPatient.TabIndex = 0
        '
        'gbxC
        '
        Me.gbxC.Controls.Add(Me.cmdDelete)
        Me.gbxC.Controls.Add(Me.cmdCancel)
        Me.gbxC.Controls.Add(Me.cmdUpdate)
        Me.gbxC.Location = New System.Drawing.Point(288, 368)
        Me.gbxC.Name = "gbxC"
        Me.gbxC.Size = New System.Drawing.Size(376, 64)
        Me.gbxC.TabIndex = 23
        Me.gbxC.TabStop = False
        '
        'cmdDelete
        '
        Me.cmdDelete.Enabled = False
        Me.cmdDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDelete.Location = New System.Drawing.Point(151, 21)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.TabIndex = 8
        Me.cmdDelete.Text = "&Delete"
        '
        'cmdCancel
        '
        Me.cmdCancel.CausesValidation = False
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCancel.Location = New System.Drawing.Point(248, 21)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdUpdate
        '
        Me.cmdUpdate.Enabled = False
        Me.cmdUpdate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdUpdate.Location = New System.Drawing.Point(56, 21)
        Me.cmdUpdate.Name = "cmdUpdate"
        Me.cmdUpdate.TabIndex = 7
        Me.cmdUpdate.Text = "&Update"
        '
        'FrmPatientUpdate
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(672, 445)
        Me.Controls.Add(Me.gbxC)
        Me.Controls.Add(Me.gbxDetails)
        Me.Controls.Add(Me.GroupBox3)
        Me.Name = "FrmPatientUpdate"
        Me.Text = "Patient Details"
        Me.gbxDetails.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.gbxC.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
