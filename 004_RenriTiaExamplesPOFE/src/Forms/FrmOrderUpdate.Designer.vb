Namespace Forms
Partial Public Class FrmOrderUpdate
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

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

    Friend WithEvents gbxDetails As System.Windows.Forms.GroupBox
    Friend WithEvents lblId As System.Windows.Forms.Label
    Friend WithEvents txtPatientName As System.Windows.Forms.TextBox
    Friend WithEvents txtPatientId As System.Windows.Forms.TextBox
    Friend WithEvents txtNoOfDrugs As System.Windows.Forms.TextBox
    Friend WithEvents lblPatientName As System.Windows.Forms.Label
    Friend WithEvents lblInsurance As System.Windows.Forms.Label
    Friend WithEvents lblPatientId As System.Windows.Forms.Label
    Friend WithEvents lblNoOfDrugs As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ErrProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents gbxC As System.Windows.Forms.GroupBox
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents cmdModify As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lvwOrderDetail As System.Windows.Forms.ListView
    Friend WithEvents cboInsurance As System.Windows.Forms.ComboBox
    Friend WithEvents txtPhysicianName As System.Windows.Forms.TextBox
    Friend WithEvents lblPhysicianName As System.Windows.Forms.Label
    Friend WithEvents cboDrugName1 As System.Windows.Forms.ComboBox
    Friend WithEvents cboDrugName2 As System.Windows.Forms.ComboBox
    Friend WithEvents cboDrugName3 As System.Windows.Forms.ComboBox
    Friend WithEvents txtQty2 As System.Windows.Forms.TextBox
    Friend WithEvents txtQty3 As System.Windows.Forms.TextBox
    Friend WithEvents txtQty1 As System.Windows.Forms.TextBox
    Friend WithEvents gbxDrugList As System.Windows.Forms.GroupBox
    Friend WithEvents lblOrderId As System.Windows.Forms.Label
    Friend WithEvents lblOrderDetId3 As System.Windows.Forms.Label
    Friend WithEvents lblOrderDetId2 As System.Windows.Forms.Label
    Friend WithEvents lblOrderDetId1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.gbxDetails = New System.Windows.Forms.GroupBox
        Me.cboInsurance = New System.Windows.Forms.ComboBox
        Me.gbxDrugList = New System.Windows.Forms.GroupBox
        Me.lblOrderDetId3 = New System.Windows.Forms.Label
        Me.lblOrderDetId2 = New System.Windows.Forms.Label
        Me.lblOrderDetId1 = New System.Windows.Forms.Label
        Me.cboDrugName1 = New System.Windows.Forms.ComboBox
        Me.cboDrugName2 = New System.Windows.Forms.ComboBox
        Me.cboDrugName3 = New System.Windows.Forms.ComboBox
        Me.txtQty2 = New System.Windows.Forms.TextBox
        Me.txtQty3 = New System.Windows.Forms.TextBox
        Me.txtQty1 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblOrderId = New System.Windows.Forms.Label
        Me.lblId = New System.Windows.Forms.Label
        Me.txtPatientName = New System.Windows.Forms.TextBox
        Me.txtPhysicianName = New System.Windows.Forms.TextBox
        Me.txtPatientId = New System.Windows.Forms.TextBox
        Me.txtNoOfDrugs = New System.Windows.Forms.TextBox
        Me.lblPatientName = New System.Windows.Forms.Label
        Me.lblPhysicianName = New System.Windows.Forms.Label
        Me.lblInsurance = New System.Windows.Forms.Label
        Me.lblPatientId = New System.Windows.Forms.Label
        Me.lblNoOfDrugs = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ErrProvider1 = New System.Windows.Forms.ErrorProvider
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lvwOrderDetail = New System.Windows.Forms.ListView
        Me.gbxC = New System.Windows.Forms.GroupBox
        Me.cmdClear = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdExit = New System.Windows.Forms.Button
        Me.cmdModify = New System.Windows.Forms.Button
        Me.gbxDetails.SuspendLayout()
        Me.gbxDrugList.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.gbxC.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbxDetails
        '
        Me.gbxDetails.Controls.Add(Me.cboInsurance)
        Me.gbxDetails.Controls.Add(Me.gbxDrugList)
        Me.gbxDetails.Controls.Add(Me.lblOrderId)
        Me.gbxDetails.Controls.Add(Me.lblId)
        Me.gbxDetails.Controls.Add(Me.txtPatientName)
        Me.gbxDetails.Controls.Add(Me.txtPhysicianName)
        Me.gbxDetails.Controls.Add(Me.txtPatientId)
        Me.gbxDetails.Controls.Add(Me.txtNoOfDrugs)
        Me.gbxDetails.Controls.Add(Me.lblPatientName)
        Me.gbxDetails.Controls.Add(Me.lblPhysicianName)
        Me.gbxDetails.Controls.Add(Me.lblInsurance)
        Me.gbxDetails.Controls.Add(Me.lblPatientId)
        Me.gbxDetails.Controls.Add(Me.lblNoOfDrugs)
        Me.gbxDetails.Location = New System.Drawing.Point(288, 8)
        Me.gbxDetails.Name = "gbxDetails"
        Me.gbxDetails.Size = New System.Drawing.Size(376, 504)
        Me.gbxDetails.TabIndex = 25
        Me.gbxDetails.TabStop = False
        Me.gbxDetails.Text = "Details"
        '
        'cboInsurance
        '
        Me.cboInsurance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboInsurance.Location = New System.Drawing.Point(144, 144)
        Me.cboInsurance.Name = "cboInsurance"
        Me.cboInsurance.Size = New System.Drawing.Size(216, 21)
        Me.cboInsurance.TabIndex = 2
        '
        'gbxDrugList
        '
        Me.gbxDrugList.Controls.Add(Me.lblOrderDetId3)
        Me.gbxDrugList.Controls.Add(Me.lblOrderDetId2)
        Me.gbxDrugList.Controls.Add(Me.lblOrderDetId1)
        Me.gbxDrugList.Controls.Add(Me.cboDrugName1)
        Me.gbxDrugList.Controls.Add(Me.cboDrugName2)
        Me.gbxDrugList.Controls.Add(Me.cboDrugName3)
        Me.gbxDrugList.Controls.Add(Me.txtQty2)
        Me.gbxDrugList.Controls.Add(Me.txtQty3)
        Me.gbxDrugList.Controls.Add(Me.txtQty1)
        Me.gbxDrugList.Controls.Add(Me.Label2)
        Me.gbxDrugList.Controls.Add(Me.Label1)
        Me.gbxDrugList.Location = New System.Drawing.Point(16, 264)
        Me.gbxDrugList.Name = "gbxDrugList"
        Me.gbxDrugList.Size = New System.Drawing.Size(352, 216)
        Me.gbxDrugList.TabIndex = 23
        Me.gbxDrugList.TabStop = False
        Me.gbxDrugList.Text = "Drug List"
        '
        'lblOrderDetId3
        '
        Me.lblOrderDetId3.Location = New System.Drawing.Point(224, 184)
        Me.lblOrderDetId3.Name = "lblOrderDetId3"
        Me.lblOrderDetId3.TabIndex = 14
        Me.lblOrderDetId3.Visible = False
        '
        'lblOrderDetId2
        '
        Me.lblOrderDetId2.Location = New System.Drawing.Point(112, 184)
        Me.lblOrderDetId2.Name = "lblOrderDetId2"
        Me.lblOrderDetId2.TabIndex = 13
        Me.lblOrderDetId2.Visible = False
        '
        'lblOrderDetId1
        '
        Me.lblOrderDetId1.Location = New System.Drawing.Point(16, 184)
        Me.lblOrderDetId1.Name = "lblOrderDetId1"
        Me.lblOrderDetId1.TabIndex = 12
        Me.lblOrderDetId1.Visible = False
        '
        'cboDrugName1
        '
        Me.cboDrugName1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDrugName1.Location = New System.Drawing.Point(40, 88)
        Me.cboDrugName1.Name = "cboDrugName1"
        Me.cboDrugName1.Size = New System.Drawing.Size(112, 21)
        Me.cboDrugName1.TabIndex = 5
        '
        'cboDrugName2
        '
        Me.cboDrugName2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDrugName2.Location = New System.Drawing.Point(40, 120)
        Me.cboDrugName2.Name = "cboDrugName2"
        Me.cboDrugName2.Size = New System.Drawing.Size(112, 21)
        Me.cboDrugName2.TabIndex = 7
        '
        'cboDrugName3
        '
        Me.cboDrugName3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDrugName3.Location = New System.Drawing.Point(40, 152)
        Me.cboDrugName3.Name = "cboDrugName3"
        Me.cboDrugName3.Size = New System.Drawing.Size(112, 21)
        Me.cboDrugName3.TabIndex = 9
        '
        'txtQty2
        '
        Me.txtQty2.Location = New System.Drawing.Point(232, 120)
        Me.txtQty2.Name = "txtQty2"
        Me.txtQty2.TabIndex = 8
        Me.txtQty2.Text = ""
        '
        'txtQty3
        '
        Me.txtQty3.Location = New System.Drawing.Point(232, 152)
        Me.txtQty3.Name = "txtQty3"
        Me.txtQty3.TabIndex = 10
        Me.txtQty3.Text = ""
        '
        'txtQty1
        '
        Me.txtQty1.Location = New System.Drawing.Point(232, 88)
        Me.txtQty1.Name = "txtQty1"
        Me.txtQty1.TabIndex = 6
        Me.txtQty1.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(232, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Quantity"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(40, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Drug Name"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblOrderId
        '
        Me.lblOrderId.Location = New System.Drawing.Point(144, 32)
        Me.lblOrderId.Name = "lblOrderId"
        Me.lblOrderId.Size = New System.Drawing.Size(216, 16)
        Me.lblOrderId.TabIndex = 22
        '
        'lblId
        '
        Me.lblId.Location = New System.Drawing.Point(24, 32)
        Me.lblId.Name = "lblId"
        Me.lblId.Size = New System.Drawing.Size(80, 16)
        Me.lblId.TabIndex = 21
        Me.lblId.Text = "Id"
        '
        'txtPatientName
        '
        Me.txtPatientName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPatientName.Location = New System.Drawing.Point(144, 64)
        Me.txtPatientName.MaxLength = 20
        Me.txtPatientName.Name = "txtPatientName"
        Me.txtPatientName.Size = New System.Drawing.Size(216, 20)
        Me.txtPatientName.TabIndex = 0
        Me.txtPatientName.Text = ""
        '
        'txtPhysicianName
        '
        Me.txtPhysicianName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPhysicianName.Location = New System.Drawing.Point(144, 104)
        Me.txtPhysicianName.MaxLength = 20
        Me.txtPhysicianName.Name = "txtPhysicianName"
        Me.txtPhysicianName.Size = New System.Drawing.Size(216, 20)
        Me.txtPhysicianName.TabIndex = 1
        Me.txtPhysicianName.Text = ""
        '
        'txtPatientId
        '
        Me.txtPatientId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPatientId.Location = New System.Drawing.Point(144, 176)
        Me.txtPatientId.MaxLength = 9
        Me.txtPatientId.Name = "txtPatientId"
        Me.txtPatientId.Size = New System.Drawing.Size(216, 20)
        Me.txtPatientId.TabIndex = 3
        Me.txtPatientId.Text = ""
        Me.ToolTip1.SetToolTip(Me.txtPatientId, "Quantity  is numeric")
        '
        'txtNoOfDrugs
        '
        Me.txtNoOfDrugs.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNoOfDrugs.Location = New System.Drawing.Point(144, 216)
        Me.txtNoOfDrugs.MaxLength = 20
        Me.txtNoOfDrugs.Name = "txtNoOfDrugs"
        Me.txtNoOfDrugs.Size = New System.Drawing.Size(216, 20)
        Me.txtNoOfDrugs.TabIndex = 4
        Me.txtNoOfDrugs.Text = ""
        '
        'lblPatientName
        '
        Me.lblPatientName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblPatientName.Location = New System.Drawing.Point(24, 66)
        Me.lblPatientName.Name = "lblPatientName"
        Me.lblPatientName.Size = New System.Drawing.Size(72, 16)
        Me.lblPatientName.TabIndex = 14
        Me.lblPatientName.Text = "Patient Name"
        Me.lblPatientName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPhysicianName
        '
        Me.lblPhysicianName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblPhysicianName.Location = New System.Drawing.Point(24, 106)
        Me.lblPhysicianName.Name = "lblPhysicianName"
        Me.lblPhysicianName.Size = New System.Drawing.Size(96, 16)
        Me.lblPhysicianName.TabIndex = 11
        Me.lblPhysicianName.Text = "Physician's Name"
        Me.lblPhysicianName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblInsurance
        '
        Me.lblInsurance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblInsurance.Location = New System.Drawing.Point(24, 146)
        Me.lblInsurance.Name = "lblInsurance"
        Me.lblInsurance.Size = New System.Drawing.Size(104, 16)
        Me.lblInsurance.TabIndex = 12
        Me.lblInsurance.Text = "Insurance Provider"
        Me.lblInsurance.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPatientId
        '
        Me.lblPatientId.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblPatientId.Location = New System.Drawing.Point(24, 178)
        Me.lblPatientId.Name = "lblPatientId"
        Me.lblPatientId.Size = New System.Drawing.Size(64, 16)
        Me.lblPatientId.TabIndex = 16
        Me.lblPatientId.Text = "Patient Id"
        Me.lblPatientId.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNoOfDrugs
        '
        Me.lblNoOfDrugs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblNoOfDrugs.Location = New System.Drawing.Point(24, 218)
        Me.lblNoOfDrugs.Name = "lblNoOfDrugs"
        Me.lblNoOfDrugs.Size = New System.Drawing.Size(112, 16)
        Me.lblNoOfDrugs.TabIndex = 13
        Me.lblNoOfDrugs.Text = "No. of Drugs Ordered"
        Me.lblNoOfDrugs.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ErrProvider1
        '
        Me.ErrProvider1.ContainerControl = Me
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lvwOrderDetail)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(272, 576)
        Me.GroupBox3.TabIndex = 27
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Select"
        '
        'lvwOrderDetail
        '
        Me.lvwOrderDetail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvwOrderDetail.Location = New System.Drawing.Point(16, 32)
        Me.lvwOrderDetail.Name = "lvwOrderDetail"
        Me.lvwOrderDetail.Size = New System.Drawing.Size(240, 528)
        Me.lvwOrderDetail.TabIndex = 15
        '
        'gbxC
        '
        Me.gbxC.Controls.Add(Me.cmdClear)
        Me.gbxC.Controls.Add(Me.cmdDelete)
        Me.gbxC.Controls.Add(Me.cmdExit)
        Me.gbxC.Controls.Add(Me.cmdModify)
        Me.gbxC.Location = New System.Drawing.Point(288, 520)
        Me.gbxC.Name = "gbxC"
        Me.gbxC.Size = New System.Drawing.Size(376, 64)
        Me.gbxC.TabIndex = 26
        Me.gbxC.TabStop = False
        '
        'cmdClear
        '
        Me.cmdClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdClear.Location = New System.Drawing.Point(304, 19)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(56, 24)
        Me.cmdClear.TabIndex = 14
        Me.cmdClear.Text = "Clear"
        '
        'cmdDelete
        '
        Me.cmdDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDelete.Location = New System.Drawing.Point(112, 21)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.TabIndex = 12
        Me.cmdDelete.Text = "&Delete"
        '
        'cmdExit
        '
        Me.cmdExit.CausesValidation = False
        Me.cmdExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdExit.Location = New System.Drawing.Point(208, 21)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.TabIndex = 13
        Me.cmdExit.Text = "E&xit"
        '
        'cmdModify
        '
        Me.cmdModify.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdModify.Location = New System.Drawing.Point(16, 21)
        Me.cmdModify.Name = "cmdModify"
        Me.cmdModify.TabIndex = 11
        Me.cmdModify.Text = "&Update"
        '
        'FrmOrderUpdate
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(672, 605)
        Me.ControlBox = False
        Me.Controls.Add(Me.gbxC)
        Me.Controls.Add(Me.gbxDetails)
        Me.Controls.Add(Me.GroupBox3)
        Me.Name = "FrmOrderUpdate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Order Details"
        Me.gbxDetails.ResumeLayout(False)
        Me.gbxDrugList.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.gbxC.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region


End Class
End Namespace
