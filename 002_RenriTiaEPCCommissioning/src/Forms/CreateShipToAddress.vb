Option Strict Off
Option Explicit On

Namespace Forms
Partial Public Class CreateShipToAddress

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Address 2, Phone 2 and D and B No are optional, as the entity stores them blank as NULL;
    ''' every other field is mandatory.
    ''' </summary>
    Protected Function ValidateData() As Boolean
        ' Unlike the ship-from form, no manufacturer number is asked for; Global Location No is
        ' the only mandatory field beyond name, address, city, state, zip and first phone.
        Return Not (txtName.Text.Trim = String.Empty Or txtAddress1.Text.Trim = String.Empty Or _
            txtCity.Text.Trim = String.Empty Or txtState.Text.Trim = String.Empty Or _
            txtZip.Text.Trim = String.Empty Or txtPhone1.Text.Trim = String.Empty Or _
            txtGlobalLocNo.Text.Trim = String.Empty)
    End Function

    ''' <summary>
    ''' Ten fields are copied trimmed, so an optional field left blank arrives as an empty string.
    ''' </summary>
    Protected Sub SetEntityValues(ByVal address As EPCEntity.ShipToAddress)
        With address
            .Name = txtName.Text.Trim
            .Address1 = txtAddress1.Text.Trim
            .Address2 = txtAddress2.Text.Trim
            .City = txtCity.Text.Trim
            .State = txtState.Text.Trim
            .ZipCode = txtZip.Text.Trim
            .Phone1 = txtPhone1.Text.Trim
            .Phone2 = txtPhone2.Text.Trim
            .GlobalLocNumber = txtGlobalLocNo.Text.Trim
            .DandBNumber = txtDandBNo.Text.Trim
        End With
    End Sub

    ''' <summary>
    ''' Validation runs before the entity is built, so a refusal keeps the form open with its text.
    ''' </summary>
    Private Sub cmdSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSubmit.Click
        If ValidateData() = True Then
            Dim address As New EPCEntity.ShipToAddress
            SetEntityValues(address)
            address.Create()
            MsgBox("New Ship To Address added successfully")
            ' The form is disposed only after the modal success message is dismissed.
            Me.Dispose()
        Else
            MsgBox("One or more mandatory fields does't contain data")
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Cancel stores nothing.
        Me.Dispose()
    End Sub

End Class
End Namespace
