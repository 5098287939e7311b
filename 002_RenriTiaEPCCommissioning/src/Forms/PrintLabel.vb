Option Strict Off
Option Explicit On

Imports RenriTia.EPCCommissioning.EPCEntity
Imports RenriTia.RFID

Namespace Forms
''' <summary>
''' Starts printing: the label master, trade item, reader, number of labels, purchase order and
''' shipping type chosen here become the Common values that PrintIndividualLabel and ViewLabel read.
''' </summary>
Partial Public Class PrintLabel

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub PrintLabel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With cboLabelMaster
            ' ValueMember is the key used later for LabelItem; DisplayMember is what the user
            ' sees.
            .DataSource = (New LabelMaster).GetAll().Tables(0)
            .ValueMember = "Label_Master_Id"
            .DisplayMember = "Name"
        End With
        With cboTradeItem
            .DataSource = (New ProductCatalog).GetAll().Tables(0)
            .ValueMember = "Product_Catalog_Id"
            .DisplayMember = "Name"
        End With
        ' The readers of every server the RFID client library knows.
        For Each serverId As String In RFIDUtilsDBM.GetServerIds()
            Dim readerIds As String() = RFIDUtilsDBM.GetReaderIdsByServerId(serverId)
            ' A server may return Nothing instead of a list of readers; such a server adds no
            ' entries.
            If Not readerIds Is Nothing Then cboReader.Items.AddRange(readerIds)
        Next
        With cboShippingType
            .Items.Add(SHIPPINGTYPE_PARCEL)
            .Items.Add(SHIPPINGTYPE_LTL)
            .Items.Add(SHIPPINGTYPE_FTL)
            ' The first shipping type is preselected, so ShippingType is never empty.
            .SelectedIndex = 0
        End With
    End Sub

    Private Function ValidateData() As Boolean
        Dim labels As Integer
        ' AndAlso binds more loosely than And, so every And term is evaluated, TryParse included,
        ' before the count is tested: "12" passes, while "0" and "abc" leave labels at zero or
        ' below and fail.
        Return cboLabelMaster.SelectedIndex >= 0 And cboTradeItem.SelectedIndex >= 0 And _
            cboReader.SelectedIndex >= 0 And txtPurchaseOrder.Text.Trim <> String.Empty And _
            Integer.TryParse(txtNoOfLabels.Text.Trim, labels) AndAlso labels > 0
    End Function

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        If ValidateData() Then
            ' The selected row supplies the GTIN, name and description without another query.
            Dim tradeItem As DataRowView = cboTradeItem.SelectedItem
            Dim item As New LabelItem
            With item
                .LabelMasterId = Convert.ToInt64(cboLabelMaster.SelectedValue)
                .ProductCatalogId = Convert.ToInt64(cboTradeItem.SelectedValue)
                .PurchaseOrder = txtPurchaseOrder.Text.Trim
                .ShippingType = cboShippingType.Text
                .GTIN = tradeItem("UPC_Code").ToString()
            End With
            Common.LabelItem = item
            ' ValidateData has already parsed this text as a positive Integer, so the conversion
            ' cannot fail here.
            Common.NumberOfLabels = Convert.ToInt32(txtNoOfLabels.Text.Trim)
            Common.RFIDReaderID = cboReader.Text
            Common.ProductName = tradeItem("Name").ToString()
            Common.ProductDescription = tradeItem("Desc").ToString()
            ' All the Common values are set before this call and before the details form opens.
            Common.InitializeCurrentLabel()
            Dim details As New PrintIndividualLabel
            ' Giving it the same MDI parent opens the details inside the main window, which stays
            ' after this form is disposed.
            details.MdiParent = Me.MdiParent
            details.Show()
            Me.Dispose()
        Else
            MsgBox("One or more mandatory fields does't contain data")
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Dispose()
    End Sub

End Class
End Namespace
