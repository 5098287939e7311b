Option Strict Off
Option Explicit On

Namespace Forms
''' <summary>
''' Lists the stored trade items; the one selected fills the fields of CreateTradeItem, and Modify
''' or Delete acts on it through the entity.
''' </summary>
Partial Public Class ModifyTradeItem

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub ModifyTradeItem_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadTradeItems()
    End Sub

    Private Sub LoadTradeItems()
        With cboSelect
            .DataSource = (New EPCEntity.ProductCatalog).GetAll().Tables(0)
            .DisplayMember = "Name"
            ' SelectedValue then yields Product_Catalog_Id, which the entity receives as
            ' ProductCatalogID.
            .ValueMember = "Product_Catalog_Id"
        End With
    End Sub

    Private Sub cboSelect_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSelect.SelectedIndexChanged
        Dim row As DataRowView = cboSelect.SelectedItem
        If row Is Nothing Then Return
        ' The column names differ from the control names, as UPC_Code fills txtUPCCode, so each
        ' field is copied by hand; a NULL column shows as an empty string.
        txtName.Text = row("Name").ToString()
        txtDesc.Text = row("Desc").ToString()
        txtUPCCode.Text = row("UPC_Code").ToString()
        cboUnitOfMeasure.Text = row("UnitOfMeasure").ToString()
        txtQuantity.Text = row("Quantity").ToString()
        txtMfrItmNo.Text = row("MfrItmNo").ToString()
        txtShipInstr.Text = row("ShipInstr").ToString()
    End Sub

    ''' <summary>
    ''' The trade item selected, with the values of the fields; Nothing when a mandatory field is
    ''' empty, as CreateTradeItem requires them all, or the quantity is not a number.
    ''' </summary>
    Private Function SelectedTradeItem() As EPCEntity.ProductCatalog
        ' The unit of measure is checked through the combo box's Text, so a typed value counts as
        ' well as a picked one.
        For Each field As Control In New Control() {txtName, txtDesc, txtUPCCode, cboUnitOfMeasure, txtQuantity, txtMfrItmNo, txtShipInstr}
            If field.Text.Trim = String.Empty Then Return Nothing
        Next
        Dim quantity As Single
        ' This TryParse guards the conversion further down, so "seven" returns Nothing instead of
        ' throwing.
        If Not Single.TryParse(txtQuantity.Text.Trim, quantity) Then Return Nothing
        Dim tradeItem As New EPCEntity.ProductCatalog
        With tradeItem
            .ProductCatalogID = Convert.ToInt64(cboSelect.SelectedValue)
            .Name = txtName.Text.Trim
            .Description = txtDesc.Text.Trim
            .UPCCode = txtUPCCode.Text.Trim
            .UnitOfMeasurememt = cboUnitOfMeasure.Text.Trim
            ' Quantity is stored as a whole number, and CLng rounds halves to even: "3.7" gives 4,
            ' "2.5" gives 2.
            .Quantity = CLng(Convert.ToSingle(txtQuantity.Text.Trim))
            .ManufacturerItemNumber = txtMfrItmNo.Text.Trim
            .ShippingInstructions = txtShipInstr.Text.Trim
        End With
        Return tradeItem
    End Function

    Private Sub cmdModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdModify.Click
        If cboSelect.SelectedIndex < 0 Then
            MsgBox("Select a Trade Item")
        ElseIf SelectedTradeItem() Is Nothing Then
            MsgBox("One or more mandatory fields does't contain data")
        Else
            ' The entity is built a second time from the same fields, so the check and the stored
            ' values agree.
            SelectedTradeItem().Modify()
            MsgBox("Trade Item modified successfully")
            LoadTradeItems()
        End If
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        If cboSelect.SelectedIndex < 0 Then
            MsgBox("Select a Trade Item")
        Else
            ' Delete needs only the selected ID, so it goes through even when the fields are empty
            ' or the quantity does not parse.
            Dim tradeItem As New EPCEntity.ProductCatalog
            tradeItem.ProductCatalogID = Convert.ToInt64(cboSelect.SelectedValue)
            tradeItem.Delete()
            MsgBox("Trade Item deleted successfully")
            ' Rebinding shows the stored items; the fields follow the row selected afterwards.
            LoadTradeItems()
        End If
    End Sub

End Class
End Namespace
