Namespace Forms
Partial Class FrmDrugCatalogUpdate
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblLotNo As System.Windows.Forms.Label
    Friend WithEvents lblNDC As System.Windows.Forms.Label
    Friend WithEvents gbxDetails As System.Windows.Forms.GroupBox
    Friend WithEvents txtManufacturer As System.Windows.Forms.TextBox
    Friend WithEvents txtDrugName As System.Windows.Forms.TextBox
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cboExpDateMon As System.Windows.Forms.ComboBox
    Friend WithEvents lblExpDate As System.Windows.Forms.Label
    Friend WithEvents txtExpDateDay As System.Windows.Forms.TextBox
    Friend WithEvents gbxC As System.Windows.Forms.GroupBox
    Friend WithEvents lblGTIN As System.Windows.Forms.Label
    Friend WithEvents lblId As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtGTIN As System.Windows.Forms.TextBox
    Friend WithEvents cboExpDateYr As System.Windows.Forms.ComboBox
    Friend WithEvents lblManufacturer As System.Windows.Forms.Label
    Friend WithEvents lblChemicalName As System.Windows.Forms.Label
    Friend WithEvents lblDosageForm As System.Windows.Forms.Label
    Friend WithEvents lblDrugName As System.Windows.Forms.Label
    Friend WithEvents txtNDC As System.Windows.Forms.TextBox
    Friend WithEvents lblIntakeInstr As System.Windows.Forms.Label
    Friend WithEvents lblDrugStrength As System.Windows.Forms.Label
    Friend WithEvents cboDosageForm As System.Windows.Forms.ComboBox
    Friend WithEvents txtIntakeInstr As System.Windows.Forms.TextBox
    Friend WithEvents txtDrugStrength As System.Windows.Forms.TextBox
    Friend WithEvents txtLotNo As System.Windows.Forms.TextBox
    Friend WithEvents lblDispenser As System.Windows.Forms.Label
    Friend WithEvents cboDispenser As System.Windows.Forms.ComboBox
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents lblMaxQtyPerBottle As System.Windows.Forms.Label
    Friend WithEvents lvwTradeItem As System.Windows.Forms.ListView
    Friend WithEvents txtMaxQtyPerBottle As System.Windows.Forms.TextBox
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents lblDrugId As System.Windows.Forms.Label
    Friend WithEvents cmdModify As System.Windows.Forms.Button
    Friend WithEvents ErrProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtChemicalName As System.Windows.Forms.TextBox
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.gbxDetails = New System.Windows.Forms.GroupBox
        Me.cboDispenser = New System.Windows.Forms.ComboBox
        Me.lblDispenser = New System.Windows.Forms.Label
        Me.txtMaxQtyPerBottle = New System.Windows.Forms.TextBox
        Me.txtDrugStrength = New System.Windows.Forms.TextBox
        Me.txtIntakeInstr = New System.Windows.Forms.TextBox
        Me.cboDosageForm = New System.Windows.Forms.ComboBox
        Me.lblMaxQtyPerBottle = New System.Windows.Forms.Label
        Me.lblDrugStrength = New System.Windows.Forms.Label
        Me.lblIntakeInstr = New System.Windows.Forms.Label
        Me.lblDosageForm = New System.Windows.Forms.Label
        Me.cboExpDateYr = New System.Windows.Forms.ComboBox
        Me.txtExpDateDay = New System.Windows.Forms.TextBox
        Me.lblDrugId = New System.Windows.Forms.Label
        Me.lblId = New System.Windows.Forms.Label
        Me.cboExpDateMon = New System.Windows.Forms.ComboBox
        Me.txtDrugName = New System.Windows.Forms.TextBox
        Me.txtChemicalName = New System.Windows.Forms.TextBox
        Me.txtManufacturer = New System.Windows.Forms.TextBox
        Me.txtGTIN = New System.Windows.Forms.TextBox
        Me.txtLotNo = New System.Windows.Forms.TextBox
        Me.txtNDC = New System.Windows.Forms.TextBox
        Me.lblDrugName = New System.Windows.Forms.Label
        Me.lblChemicalName = New System.Windows.Forms.Label
        Me.lblManufacturer = New System.Windows.Forms.Label
        Me.lblExpDate = New System.Windows.Forms.Label
        Me.lblGTIN = New System.Windows.Forms.Label
        Me.lblNDC = New System.Windows.Forms.Label
        Me.lblLotNo = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ErrProvider1 = New System.Windows.Forms.ErrorProvider
        Me.gbxC = New System.Windows.Forms.GroupBox
        Me.cmdClear = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdExit = New System.Windows.Forms.Button
        Me.cmdModify = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lvwTradeItem = New System.Windows.Forms.ListView
        Me.gbxDetails.SuspendLayout()
        Me.gbxC.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbxDetails
        '
        Me.gbxDetails.Controls.Add(Me.cboDispenser)
        Me.gbxDetails.Controls.Add(Me.lblDispenser)
        Me.gbxDetails.Controls.Add(Me.txtMaxQtyPerBottle)
        Me.gbxDetails.Controls.Add(Me.txtDrugStrength)
        Me.gbxDetails.Controls.Add(Me.txtIntakeInstr)
        Me.gbxDetails.Controls.Add(Me.cboDosageForm)
        Me.gbxDetails.Controls.Add(Me.lblMaxQtyPerBottle)
        Me.gbxDetails.Controls.Add(Me.lblDrugStrength)
        Me.gbxDetails.Controls.Add(Me.lblIntakeInstr)
        Me.gbxDetails.Controls.Add(Me.lblDosageForm)
        Me.gbxDetails.Controls.Add(Me.cboExpDateYr)
        Me.gbxDetails.Controls.Add(Me.txtExpDateDay)
        Me.gbxDetails.Controls.Add(Me.lblDrugId)
        Me.gbxDetails.Controls.Add(Me.lblId)
        Me.gbxDetails.Controls.Add(Me.cboExpDateMon)
        Me.gbxDetails.Controls.Add(Me.txtDrugName)
        Me.gbxDetails.Controls.Add(Me.txtChemicalName)
        Me.gbxDetails.Controls.Add(Me.txtManufacturer)
        Me.gbxDetails.Controls.Add(Me.txtGTIN)
        Me.gbxDetails.Controls.Add(Me.txtLotNo)
        Me.gbxDetails.Controls.Add(Me.txtNDC)
        Me.gbxDetails.Controls.Add(Me.lblDrugName)
        Me.gbxDetails.Controls.Add(Me.lblChemicalName)
        Me.gbxDetails.Controls.Add(Me.lblManufacturer)
        Me.gbxDetails.Controls.Add(Me.lblExpDate)
        Me.gbxDetails.Controls.Add(Me.lblGTIN)
        Me.gbxDetails.Controls.Add(Me.lblNDC)
        Me.gbxDetails.Controls.Add(Me.lblLotNo)
        Me.gbxDetails.Location = New System.Drawing.Point(288, 8)
        Me.gbxDetails.Name = "gbxDetails"
        Me.gbxDetails.Size = New System.Drawing.Size(376, 504)
        Me.gbxDetails.TabIndex = 19
        Me.gbxDetails.TabStop = False
        Me.gbxDetails.Text = "Details"
        '
        'cboDispenser
        '
        Me.cboDispenser.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDispenser.Location = New System.Drawing.Point(144, 456)
        Me.cboDispenser.Name = "cboDispenser"
        Me.cboDispenser.Size = New System.Drawing.Size(121, 21)
        Me.cboDispenser.TabIndex = 13
        '
        'lblDispenser
        '
        Me.lblDispenser.Location = New System.Drawing.Point(24, 456)
        Me.lblDispenser.Name = "lblDispenser"
        Me.lblDispenser.TabIndex = 33
        Me.lblDispenser.Text = "Dispenser ID"
        '
        'txtMaxQtyPerBottle
        '
        Me.txtMaxQtyPerBottle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMaxQtyPerBottle.Location = New System.Drawing.Point(144, 424)
        Me.txtMaxQtyPerBottle.MaxLength = 0
        Me.txtMaxQtyPerBottle.Name = "txtMaxQtyPerBottle"
        Me.txtMaxQtyPerBottle.TabIndex = 12
        Me.txtMaxQtyPerBottle.Text = ""
        '
        'txtDrugStrength
        '
        Me.txtDrugStrength.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDrugStrength.Location = New System.Drawing.Point(144, 392)
        Me.txtDrugStrength.MaxLength = 15
        Me.txtDrugStrength.Name = "txtDrugStrength"
        Me.txtDrugStrength.TabIndex = 11
        Me.txtDrugStrength.Text = ""
        '
        'txtIntakeInstr
        '
        Me.txtIntakeInstr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIntakeInstr.Location = New System.Drawing.Point(144, 360)
        Me.txtIntakeInstr.MaxLength = 50
        Me.txtIntakeInstr.Name = "txtIntakeInstr"
        Me.txtIntakeInstr.TabIndex = 10
        Me.txtIntakeInstr.Text = ""
        '
        'cboDosageForm
        '
        Me.cboDosageForm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDosageForm.Location = New System.Drawing.Point(144, 328)
        Me.cboDosageForm.Name = "cboDosageForm"
        Me.cboDosageForm.Size = New System.Drawing.Size(216, 21)
        Me.cboDosageForm.TabIndex = 9
        '
        'lblMaxQtyPerBottle
        '
        Me.lblMaxQtyPerBottle.Location = New System.Drawing.Point(24, 424)
        Me.lblMaxQtyPerBottle.Name = "lblMaxQtyPerBottle"
        Me.lblMaxQtyPerBottle.Size = New System.Drawing.Size(112, 23)
        Me.lblMaxQtyPerBottle.TabIndex = 28
        Me.lblMaxQtyPerBottle.Text = "Max Quantity / bottle"
        '
        'lblDrugStrength
        '
        Me.lblDrugStrength.Location = New System.Drawing.Point(24, 392)
        Me.lblDrugStrength.Name = "lblDrugStrength"
        Me.lblDrugStrength.TabIndex = 27
        Me.lblDrugStrength.Text = "Drug Strength"
        '
        'lblIntakeInstr
        '
        Me.lblIntakeInstr.Location = New System.Drawing.Point(24, 360)
        Me.lblIntakeInstr.Name = "lblIntakeInstr"
        Me.lblIntakeInstr.TabIndex = 26
        Me.lblIntakeInstr.Text = "Intake Direction"
        '
        'lblDosageForm
        '
        Me.lblDosageForm.Location = New System.Drawing.Point(24, 328)
        Me.lblDosageForm.Name = "lblDosageForm"
        Me.lblDosageForm.TabIndex = 25
        Me.lblDosageForm.Text = "Drug Dosage Form"
        '
        'cboExpDateYr
        '
        Me.cboExpDateYr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboExpDateYr.Location = New System.Drawing.Point(288, 288)
        Me.cboExpDateYr.Name = "cboExpDateYr"
        Me.cboExpDateYr.Size = New System.Drawing.Size(72, 21)
        Me.cboExpDateYr.TabIndex = 8
        '
        'txtExpDateDay
        '
        Me.txtExpDateDay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtExpDateDay.Location = New System.Drawing.Point(144, 288)
        Me.txtExpDateDay.MaxLength = 2
        Me.txtExpDateDay.Name = "txtExpDateDay"
        Me.txtExpDateDay.Size = New System.Drawing.Size(56, 20)
        Me.txtExpDateDay.TabIndex = 6
        Me.txtExpDateDay.Text = ""
        '
        'lblDrugId
        '
        Me.lblDrugId.Location = New System.Drawing.Point(144, 32)
        Me.lblDrugId.Name = "lblDrugId"
        Me.lblDrugId.Size = New System.Drawing.Size(216, 16)
        Me.lblDrugId.TabIndex = 22
        '
        'lblId
        '
        Me.lblId.Location = New System.Drawing.Point(24, 32)
        Me.lblId.Name = "lblId"
        Me.lblId.Size = New System.Drawing.Size(80, 16)
        Me.lblId.TabIndex = 21
        Me.lblId.Text = "Id"
        '
        'cboExpDateMon
        '
        Me.cboExpDateMon.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboExpDateMon.Location = New System.Drawing.Point(208, 288)
        Me.cboExpDateMon.MaxLength = 20
        Me.cboExpDateMon.Name = "cboExpDateMon"
        Me.cboExpDateMon.Size = New System.Drawing.Size(80, 21)
        Me.cboExpDateMon.TabIndex = 7
        '
        'txtDrugName
        '
        Me.txtDrugName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDrugName.Location = New System.Drawing.Point(144, 64)
        Me.txtDrugName.MaxLength = 20
        Me.txtDrugName.Name = "txtDrugName"
        Me.txtDrugName.Size = New System.Drawing.Size(216, 20)
        Me.txtDrugName.TabIndex = 0
        Me.txtDrugName.Text = ""
        '
        'txtChemicalName
        '
        Me.txtChemicalName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtChemicalName.Location = New System.Drawing.Point(144, 104)
        Me.txtChemicalName.MaxLength = 20
        Me.txtChemicalName.Name = "txtChemicalName"
        Me.txtChemicalName.Size = New System.Drawing.Size(216, 20)
        Me.txtChemicalName.TabIndex = 1
        Me.txtChemicalName.Text = ""
        '
        'txtManufacturer
        '
        Me.txtManufacturer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtManufacturer.Location = New System.Drawing.Point(144, 144)
        Me.txtManufacturer.MaxLength = 20
        Me.txtManufacturer.Name = "txtManufacturer"
        Me.txtManufacturer.Size = New System.Drawing.Size(216, 20)
        Me.txtManufacturer.TabIndex = 2
        Me.txtManufacturer.Text = ""
        '
        'txtGTIN
        '
        Me.txtGTIN.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtGTIN.Location = New System.Drawing.Point(144, 176)
        Me.txtGTIN.MaxLength = 14
        Me.txtGTIN.Name = "txtGTIN"
        Me.txtGTIN.Size = New System.Drawing.Size(216, 20)
        Me.txtGTIN.TabIndex = 3
        Me.txtGTIN.Text = ""
        Me.ToolTip1.SetToolTip(Me.txtGTIN, "Quantity  is numeric")
        '
        'txtLotNo
        '
        Me.txtLotNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLotNo.Location = New System.Drawing.Point(144, 256)
        Me.txtLotNo.MaxLength = 10
        Me.txtLotNo.Name = "txtLotNo"
        Me.txtLotNo.Size = New System.Drawing.Size(216, 20)
        Me.txtLotNo.TabIndex = 5
        Me.txtLotNo.Text = ""
        '
        'txtNDC
        '
        Me.txtNDC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNDC.Location = New System.Drawing.Point(144, 216)
        Me.txtNDC.MaxLength = 10
        Me.txtNDC.Name = "txtNDC"
        Me.txtNDC.Size = New System.Drawing.Size(216, 20)
        Me.txtNDC.TabIndex = 4
        Me.txtNDC.Text = ""
        '
        'lblDrugName
        '
        Me.lblDrugName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblDrugName.Location = New System.Drawing.Point(24, 72)
        Me.lblDrugName.Name = "lblDrugName"
        Me.lblDrugName.Size = New System.Drawing.Size(72, 16)
        Me.lblDrugName.TabIndex = 14
        Me.lblDrugName.Text = "Drug Name"
        '
        'lblChemicalName
        '
        Me.lblChemicalName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblChemicalName.Location = New System.Drawing.Point(24, 112)
        Me.lblChemicalName.Name = "lblChemicalName"
        Me.lblChemicalName.Size = New System.Drawing.Size(88, 16)
        Me.lblChemicalName.TabIndex = 11
        Me.lblChemicalName.Text = "Chemical Name"
        '
        'lblManufacturer
        '
        Me.lblManufacturer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblManufacturer.Location = New System.Drawing.Point(24, 152)
        Me.lblManufacturer.Name = "lblManufacturer"
        Me.lblManufacturer.Size = New System.Drawing.Size(72, 16)
        Me.lblManufacturer.TabIndex = 12
        Me.lblManufacturer.Text = "Manufacturer"
        '
        'lblExpDate
        '
        Me.lblExpDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblExpDate.Location = New System.Drawing.Point(24, 296)
        Me.lblExpDate.Name = "lblExpDate"
        Me.lblExpDate.Size = New System.Drawing.Size(88, 16)
        Me.lblExpDate.TabIndex = 15
        Me.lblExpDate.Text = "Expiration Date"
        '
        'lblGTIN
        '
        Me.lblGTIN.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblGTIN.Location = New System.Drawing.Point(24, 176)
        Me.lblGTIN.Name = "lblGTIN"
        Me.lblGTIN.Size = New System.Drawing.Size(64, 16)
        Me.lblGTIN.TabIndex = 16
        Me.lblGTIN.Text = "GTIN"
        '
        'lblNDC
        '
        Me.lblNDC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblNDC.Location = New System.Drawing.Point(24, 216)
        Me.lblNDC.Name = "lblNDC"
        Me.lblNDC.Size = New System.Drawing.Size(128, 16)
        Me.lblNDC.TabIndex = 13
        Me.lblNDC.Text = "NDC"
        '
        'lblLotNo
        '
        Me.lblLotNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblLotNo.Location = New System.Drawing.Point(24, 256)
        Me.lblLotNo.Name = "lblLotNo"
        Me.lblLotNo.Size = New System.Drawing.Size(112, 16)
        Me.lblLotNo.TabIndex = 20
        Me.lblLotNo.Text = "Lot Number"
        '
        'ErrProvider1
        '
        Me.ErrProvider1.ContainerControl = Me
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
        Me.gbxC.TabIndex = 20
        Me.gbxC.TabStop = False
        '
        'cmdClear
        '
        Me.cmdClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdClear.Location = New System.Drawing.Point(304, 24)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(56, 24)
        Me.cmdClear.TabIndex = 17
        Me.cmdClear.Text = "Clear"
        '
        'cmdDelete
        '
        Me.cmdDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDelete.Location = New System.Drawing.Point(112, 25)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.TabIndex = 15
        Me.cmdDelete.Text = "&Delete"
        '
        'cmdExit
        '
        Me.cmdExit.CausesValidation = False
        Me.cmdExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdExit.Location = New System.Drawing.Point(208, 25)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.TabIndex = 16
        Me.cmdExit.Text = "E&xit"
        '
        'cmdModify
        '
        Me.cmdModify.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdModify.Location = New System.Drawing.Point(16, 25)
        Me.cmdModify.Name = "cmdModify"
        Me.cmdModify.TabIndex = 14
        Me.cmdModify.Text = "&Update"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lvwTradeItem)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(272, 576)
        Me.GroupBox3.TabIndex = 21
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Select"
        '
        'lvwTradeItem
        '
        Me.lvwTradeItem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvwTradeItem.Location = New System.Drawing.Point(16, 32)
        Me.lvwTradeItem.Name = "lvwTradeItem"
        Me.lvwTradeItem.Size = New System.Drawing.Size(240, 528)
        Me.lvwTradeItem.TabIndex = 18
        '
        'FrmDrugCatalogUpdate
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(672, 597)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.gbxDetails)
        Me.Controls.Add(Me.gbxC)
        Me.Name = "FrmDrugCatalogUpdate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Drug Catalog"
        Me.gbxDetails.ResumeLayout(False)
        Me.gbxC.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
