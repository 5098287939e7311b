Option Strict Off
Option Explicit On

Namespace Forms
''' <summary>
''' Lists the stored ship-from addresses; the one selected fills the fields, and Modify or Delete
''' acts on it through the entity. The fields and their validation are those of
''' CreateShipFromAddress.
''' </summary>
Partial Public Class ModifyShipFromAddress

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub ModifyShipFromAddress_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadAddresses()
    End Sub

    Private Sub LoadAddresses()
        With cboSelect
            ' GetAll returns a DataSet whose first table becomes the list; rebinding changes the
            ' selection and refills the fields.
            .DataSource = (New EPCEntity.ShipFromAddress).GetAll().Tables(0)
            .DisplayMember = "Name"
            ' SelectedValue then yields Ship_From_Id, which SelectedAddress stores as the entity's
            ' ShipID.
            .ValueMember = "Ship_From_Id"
        End With
    End Sub

    Private Sub cboSelect_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSelect.SelectedIndexChanged
        ' Items of a list bound to a DataTable are DataRowViews; the implicit cast relies on
        ' Option Strict Off.
        Dim row As DataRowView = cboSelect.SelectedItem
        If row Is Nothing Then Return
        ' Each name is both a column and a text box suffix, as "DandBNo" fills txtDandBNo; a NULL
        ' column shows as an empty string.
        For Each field As String In New String() {"Name", "Address1", "Address2", "City", "State", "Zip", "Phone1", "Phone2", "GlobalLocNo", "DandBNo", "ManufacturerNo"}
            GroupBox1.Controls("txt" & field).Text = row(field).ToString()
        Next
    End Sub

    Private Function SelectedAddress() As EPCEntity.ShipFromAddress
        Dim address As New EPCEntity.ShipFromAddress
        ' Only the ID comes from the selection; the other values come from the fields as edited.
        address.ShipID = Convert.ToInt64(cboSelect.SelectedValue)
        SetEntityValues(address)
        Return address
    End Function

    Private Sub cmdModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdModify.Click
        ' SelectedIndex is -1 when nothing is selected or there are no stored addresses.
        If cboSelect.SelectedIndex < 0 Then
            MsgBox("Select a Ship From Address")
        ElseIf ValidateData() = True Then
            SelectedAddress().Modify()
            MsgBox("Ship From Address modified successfully")
            ' Rebinding shows the stored values again; the fields follow whichever row is selected
            ' afterwards.
            LoadAddresses()
        Else
            MsgBox("One or more mandatory fields does't contain data")
        End If
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        If cboSelect.SelectedIndex < 0 Then
            MsgBox("Select a Ship From Address")
        Else
            ' Delete receives the ID together with the field values, and runs without validation.
            SelectedAddress().Delete()
            MsgBox("Ship From Address deleted successfully")
            LoadAddresses()
        End If
    End Sub

End Class
End Namespace
