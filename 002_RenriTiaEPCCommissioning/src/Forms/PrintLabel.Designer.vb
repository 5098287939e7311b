Namespace Forms
Partial Class PrintLabel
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
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cboLabelMaster As System.Windows.Forms.ComboBox
    Friend WithEvents lblLabelMaster As System.Windows.Forms.Label
    Friend WithEvents cboTradeItem As System.Windows.Forms.ComboBox
    Friend WithEvents lblTradeItem As System.Windows.Forms.Label
    Friend WithEvents cboReader As System.Windows.Forms.ComboBox
    Friend WithEvents lblReader As System.Windows.Forms.Label
    Friend WithEvents txtNoOfLabels As System.Windows.Forms.TextBox
    Friend WithEvents lblNoOfLabels As System.Windows.Forms.Label
    Friend WithEvents txtPurchaseOrder As System.Windows.Forms.TextBox
    Friend WithEvents lblPurchaseOrder As System.Windows.Forms.Label
    Friend WithEvents cboShippingType As System.Windows.Forms.ComboBox
    Friend WithEvents lblShippingType As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdPrint = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cboLabelMaster = New System.Windows.Forms.ComboBox
        Me.lblLabelMaster = New System.Windows.Forms.Label
        Me.cboTradeItem = New System.Windows.Forms.ComboBox
        Me.lblTradeItem = New System.Windows.Forms.Label
        Me.cboReader = New System.Windows.Forms.ComboBox
        Me.lblReader = New System.Windows.Forms.Label
        Me.txtNoOfLabels = New System.Windows.Forms.TextBox
        Me.lblNoOfLabels = New System.Windows.Forms.Label
        Me.txtPurchaseOrder = New System.Windows.Forms.TextBox
        Me.lblPurchaseOrder = New System.Windows.Forms.Label
        Me.cboShippingType = New System.Windows.Forms.ComboBox
        Me.lblShippingType = New System.Windows.Forms.Label
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdPrint)
        Me.GroupBox2.Controls.Add(Me.cmdCancel)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 224)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(376, 48)
        Me.GroupBox2.TabStop = False
        '
        'cmdPrint
        '
        Me.cmdPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdPrint.Location = New System.Drawing.Point(48, 16)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.TabIndex = 6
        Me.cmdPrint.Text = "&Print"
        '
        'cmdCancel
        '
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCancel.Location = New System.Drawing.Point(256, 16)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "&Cancel"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cboLabelMaster)
        Me.GroupBox1.Controls.Add(Me.lblLabelMaster)
        Me.GroupBox1.Controls.Add(Me.cboTradeItem)
        Me.GroupBox1.Controls.Add(Me.lblTradeItem)
        Me.GroupBox1.Controls.Add(Me.cboReader)
        Me.GroupBox1.Controls.Add(Me.lblReader)
        Me.GroupBox1.Controls.Add(Me.txtNoOfLabels)
        Me.GroupBox1.Controls.Add(Me.lblNoOfLabels)
        Me.GroupBox1.Controls.Add(Me.txtPurchaseOrder)
        Me.GroupBox1.Controls.Add(Me.lblPurchaseOrder)
        Me.GroupBox1.Controls.Add(Me.cboShippingType)
        Me.GroupBox1.Controls.Add(Me.lblShippingType)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(376, 216)
        Me.GroupBox1.TabStop = False
        '
        'cboLabelMaster
        '
        Me.cboLabelMaster.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLabelMaster.Location = New System.Drawing.Point(144, 24)
        Me.cboLabelMaster.Name = "cboLabelMaster"
        Me.cboLabelMaster.Size = New System.Drawing.Size(208, 20)
        Me.cboLabelMaster.TabIndex = 0
        '
        'lblLabelMaster
        '
        Me.lblLabelMaster.Location = New System.Drawing.Point(24, 24)
        Me.lblLabelMaster.Name = "lblLabelMaster"
        Me.lblLabelMaster.Size = New System.Drawing.Size(112, 20)
        Me.lblLabelMaster.Text = "Label"
        Me.lblLabelMaster.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboTradeItem
        '
        Me.cboTradeItem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTradeItem.Location = New System.Drawing.Point(144, 56)
        Me.cboTradeItem.Name = "cboTradeItem"
        Me.cboTradeItem.Size = New System.Drawing.Size(208, 20)
        Me.cboTradeItem.TabIndex = 1
        '
        'lblTradeItem
        '
        Me.lblTradeItem.Location = New System.Drawing.Point(24, 56)
        Me.lblTradeItem.Name = "lblTradeItem"
        Me.lblTradeItem.Size = New System.Drawing.Size(112, 20)
        Me.lblTradeItem.Text = "Trade Item"
        Me.lblTradeItem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboReader
        '
        Me.cboReader.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReader.Location = New System.Drawing.Point(144, 88)
        Me.cboReader.Name = "cboReader"
        Me.cboReader.Size = New System.Drawing.Size(208, 20)
        Me.cboReader.TabIndex = 2
        '
        'lblReader
        '
        Me.lblReader.Location = New System.Drawing.Point(24, 88)
        Me.lblReader.Name = "lblReader"
        Me.lblReader.Size = New System.Drawing.Size(112, 20)
        Me.lblReader.Text = "RFID Reader"
        Me.lblReader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNoOfLabels
        '
        Me.txtNoOfLabels.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNoOfLabels.Location = New System.Drawing.Point(144, 120)
        Me.txtNoOfLabels.Name = "txtNoOfLabels"
        Me.txtNoOfLabels.Size = New System.Drawing.Size(208, 20)
        Me.txtNoOfLabels.TabIndex = 3
        Me.txtNoOfLabels.MaxLength = 4
        Me.txtNoOfLabels.Text = "1"
        '
        'lblNoOfLabels
        '
        Me.lblNoOfLabels.Location = New System.Drawing.Point(24, 120)
        Me.lblNoOfLabels.Name = "lblNoOfLabels"
        Me.lblNoOfLabels.Size = New System.Drawing.Size(112, 20)
        Me.lblNoOfLabels.Text = "Number of Labels"
        Me.lblNoOfLabels.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPurchaseOrder
        '
        Me.txtPurchaseOrder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPurchaseOrder.Location = New System.Drawing.Point(144, 152)
        Me.txtPurchaseOrder.Name = "txtPurchaseOrder"
        Me.txtPurchaseOrder.Size = New System.Drawing.Size(208, 20)
        Me.txtPurchaseOrder.TabIndex = 4
        Me.txtPurchaseOrder.MaxLength = 20
        Me.txtPurchaseOrder.Text = ""
        '
        'lblPurchaseOrder
        '
        Me.lblPurchaseOrder.Location = New System.Drawing.Point(24, 152)
        Me.lblPurchaseOrder.Name = "lblPurchaseOrder"
        Me.lblPurchaseOrder.Size = New System.Drawing.Size(112, 20)
        Me.lblPurchaseOrder.Text = "Purchase Order"
        Me.lblPurchaseOrder.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboShippingType
        '
        Me.cboShippingType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboShippingType.Location = New System.Drawing.Point(144, 184)
        Me.cboShippingType.Name = "cboShippingType"
        Me.cboShippingType.Size = New System.Drawing.Size(208, 20)
        Me.cboShippingType.TabIndex = 5
        '
        'lblShippingType
        '
        Me.lblShippingType.Location = New System.Drawing.Point(24, 184)
        Me.lblShippingType.Name = "lblShippingType"
        Me.lblShippingType.Size = New System.Drawing.Size(112, 20)
        Me.lblShippingType.Text = "Shipping Type"
        Me.lblShippingType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PrintLabel
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(408, 280)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "PrintLabel"
        Me.Text = "Print Labels"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
End Namespace
