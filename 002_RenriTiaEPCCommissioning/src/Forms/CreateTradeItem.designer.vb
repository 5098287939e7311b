Namespace Forms
Partial Class CreateTradeItem
#Region "designer"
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

    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdSubmit As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtDesc As System.Windows.Forms.TextBox
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents txtUPCCode As System.Windows.Forms.TextBox
    Friend WithEvents lblUPCCode As System.Windows.Forms.Label
    Friend WithEvents lblUnitOfMeasure As System.Windows.Forms.Label
    Friend WithEvents txtQuantity As System.Windows.Forms.TextBox
    Friend WithEvents lblQuantity As System.Windows.Forms.Label
    Friend WithEvents txtMfrItmNo As System.Windows.Forms.TextBox
    Friend WithEvents lblMfrItmNo As System.Windows.Forms.Label
    Friend WithEvents txtShipInstr As System.Windows.Forms.TextBox
    Friend WithEvents lblShipInstr As System.Windows.Forms.Label
    Friend WithEvents ErrProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents cboUnitOfMeasure As System.Windows.Forms.ComboBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdSubmit = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cboUnitOfMeasure = New System.Windows.Forms.ComboBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.txtDesc = New System.Windows.Forms.TextBox
        Me.txtUPCCode = New System.Windows.Forms.TextBox
        Me.txtQuantity = New System.Windows.Forms.TextBox
        Me.txtShipInstr = New System.Windows.Forms.TextBox
        Me.txtMfrItmNo = New System.Windows.Forms.TextBox
        Me.lblName = New System.Windows.Forms.Label
        Me.lblDesc = New System.Windows.Forms.Label
        Me.lblUPCCode = New System.Windows.Forms.Label
        Me.lblUnitOfMeasure = New System.Windows.Forms.Label
        Me.lblQuantity = New System.Windows.Forms.Label
        Me.lblMfrItmNo = New System.Windows.Forms.Label
        Me.lblShipInstr = New System.Windows.Forms.Label
        Me.ErrProvider1 = New System.Windows.Forms.ErrorProvider
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdCancel)
        Me.GroupBox2.Controls.Add(Me.cmdSubmit)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 296)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(376, 48)
        Me.GroupBox2.TabIndex = 15
        Me.GroupBox2.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.CausesValidation = False
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCancel.Location = New System.Drawing.Point(256, 16)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdSubmit
        '
        Me.cmdSubmit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSubmit.Location = New System.Drawing.Point(48, 16)
        Me.cmdSubmit.Name = "cmdSubmit"
        Me.cmdSubmit.TabIndex = 7
        Me.cmdSubmit.Text = "&Submit"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cboUnitOfMeasure)
        Me.GroupBox1.Controls.Add(Me.txtName)
        Me.GroupBox1.Controls.Add(Me.txtDesc)
        Me.GroupBox1.Controls.Add(Me.txtUPCCode)
        Me.GroupBox1.Controls.Add(Me.txtQuantity)
        Me.GroupBox1.Controls.Add(Me.txtShipInstr)
        Me.GroupBox1.Controls.Add(Me.txtMfrItmNo)
        Me.GroupBox1.Controls.Add(Me.lblName)
        Me.GroupBox1.Controls.Add(Me.lblDesc)
        Me.GroupBox1.Controls.Add(Me.lblUPCCode)
        Me.GroupBox1.Controls.Add(Me.lblUnitOfMeasure)
        Me.GroupBox1.Controls.Add(Me.lblQuantity)
        Me.GroupBox1.Controls.Add(Me.lblMfrItmNo)
        Me.GroupBox1.Controls.Add(Me.lblShipInstr)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(376, 288)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        '
        'cboUnitOfMeasure
        '
        Me.cboUnitOfMeasure.Location = New System.Drawing.Point(144, 136)
        Me.cboUnitOfMeasure.MaxLength = 20
        Me.cboUnitOfMeasure.Name = "cboUnitOfMeasure"
        Me.cboUnitOfMeasure.Size = New System.Drawing.Size(208, 21)
        Me.cboUnitOfMeasure.TabIndex = 3
        '
        'txtName
        '
        Me.txtName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtName.Location = New System.Drawing.Point(144, 32)
        Me.txtName.MaxLength = 20
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(208, 20)
        Me.txtName.TabIndex = 0
        Me.txtName.Text = ""
        '
        'txtDesc
        '
        Me.txtDesc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDesc.Location = New System.Drawing.Point(144, 64)
        Me.txtDesc.MaxLength = 20
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Size = New System.Drawing.Size(208, 20)
        Me.txtDesc.TabIndex = 1
        Me.txtDesc.Text = ""
        '
        'txtUPCCode
        '
        Me.txtUPCCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtUPCCode.Location = New System.Drawing.Point(144, 96)
        Me.txtUPCCode.MaxLength = 20
        Me.txtUPCCode.Name = "txtUPCCode"
        Me.txtUPCCode.Size = New System.Drawing.Size(208, 20)
        Me.txtUPCCode.TabIndex = 2
        Me.txtUPCCode.Text = ""
        '
        'txtQuantity
        '
        Me.txtQuantity.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtQuantity.Location = New System.Drawing.Point(144, 176)
        Me.txtQuantity.MaxLength = 20
        Me.txtQuantity.Name = "txtQuantity"
        Me.txtQuantity.Size = New System.Drawing.Size(208, 20)
        Me.txtQuantity.TabIndex = 4
        Me.txtQuantity.Text = "1"
        Me.ToolTip1.SetToolTip(Me.txtQuantity, "Quantity  is numeric")
        '
        'txtShipInstr
        '
        Me.txtShipInstr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtShipInstr.Location = New System.Drawing.Point(144, 248)
        Me.txtShipInstr.MaxLength = 20
        Me.txtShipInstr.Name = "txtShipInstr"
        Me.txtShipInstr.Size = New System.Drawing.Size(208, 20)
        Me.txtShipInstr.TabIndex = 6
        Me.txtShipInstr.Text = ""
        '
        'txtMfrItmNo
        '
        Me.txtMfrItmNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMfrItmNo.Location = New System.Drawing.Point(144, 216)
        Me.txtMfrItmNo.MaxLength = 20
        Me.txtMfrItmNo.Name = "txtMfrItmNo"
        Me.txtMfrItmNo.Size = New System.Drawing.Size(208, 20)
        Me.txtMfrItmNo.TabIndex = 5
        Me.txtMfrItmNo.Text = ""
        '
        'lblName
        '
        Me.lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblName.Location = New System.Drawing.Point(24, 32)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(72, 20)
        Me.lblName.TabIndex = 14
        Me.lblName.Text = "Item Name"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDesc
        '
        Me.lblDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblDesc.Location = New System.Drawing.Point(24, 64)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(88, 20)
        Me.lblDesc.TabIndex = 11
        Me.lblDesc.Text = "Item Description"
        Me.lblDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUPCCode
        '
        Me.lblUPCCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblUPCCode.Location = New System.Drawing.Point(24, 96)
        Me.lblUPCCode.Name = "lblUPCCode"
        Me.lblUPCCode.Size = New System.Drawing.Size(64, 20)
        Me.lblUPCCode.TabIndex = 12
        Me.lblUPCCode.Text = "UPC Code"
        Me.lblUPCCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUnitOfMeasure
        '
        Me.lblUnitOfMeasure.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblUnitOfMeasure.Location = New System.Drawing.Point(24, 136)
        Me.lblUnitOfMeasure.Name = "lblUnitOfMeasure"
        Me.lblUnitOfMeasure.Size = New System.Drawing.Size(88, 20)
        Me.lblUnitOfMeasure.TabIndex = 15
        Me.lblUnitOfMeasure.Text = "Unit of Measure"
        Me.lblUnitOfMeasure.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblQuantity
        '
        Me.lblQuantity.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblQuantity.Location = New System.Drawing.Point(24, 176)
        Me.lblQuantity.Name = "lblQuantity"
        Me.lblQuantity.Size = New System.Drawing.Size(64, 20)
        Me.lblQuantity.TabIndex = 16
        Me.lblQuantity.Text = "Quantity"
        Me.lblQuantity.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMfrItmNo
        '
        Me.lblMfrItmNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblMfrItmNo.Location = New System.Drawing.Point(24, 216)
        Me.lblMfrItmNo.Name = "lblMfrItmNo"
        Me.lblMfrItmNo.Size = New System.Drawing.Size(112, 20)
        Me.lblMfrItmNo.TabIndex = 13
        Me.lblMfrItmNo.Text = "Manufacturer Item No"
        Me.lblMfrItmNo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblShipInstr
        '
        Me.lblShipInstr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblShipInstr.Location = New System.Drawing.Point(24, 248)
        Me.lblShipInstr.Name = "lblShipInstr"
        Me.lblShipInstr.Size = New System.Drawing.Size(112, 20)
        Me.lblShipInstr.TabIndex = 20
        Me.lblShipInstr.Text = "Shipping Instructions"
        Me.lblShipInstr.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ErrProvider1
        '
        Me.ErrProvider1.ContainerControl = Me
        '
        'CreateTradeItem
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(408, 357)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.Name = "CreateTradeItem"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create Trade Item"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region


End Class
End Namespace
