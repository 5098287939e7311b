' Collects a new trade item from the form, checks that every field is filled, and saves it as a
' product catalog entry. cmdSubmit_Click first calls GetFormValues to copy trimmed control text
' into the val fields, then calls ValidateData on those fields, so the two must run in that order.
' The quantity box is also checked as focus leaves it, with errors shown through the form's error
' provider. A successful submit or a cancel disposes the form.
Option Strict Off
Option Explicit On

Namespace Forms
Partial Public Class CreateTradeItem
    ''' <summary>
    ''' Snapshot of the inputs, refreshed by GetFormValues on each submit; ValidateData and the
    ''' submit handler read only these fields, never the controls.
    ''' </summary>
    Dim valName As String
    Dim valDesc As String
    Dim valUPCCode As String
    Dim valUnitOfMeasure As String
    Dim valQty As Single
    Dim valMfrItmNo As String
    Dim valShpIntstr As String

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub GetFormValues()
        valName = txtName.Text.Trim
        valDesc = txtDesc.Text.Trim
        valUPCCode = txtUPCCode.Text.Trim
        valUnitOfMeasure = cboUnitOfMeasure.Text.Trim
        If txtQuantity.Text.Trim <> String.Empty Then
            If Not Single.TryParse(txtQuantity.Text.Trim, valQty) Then valQty = -1
        Else
            ' An empty quantity, like one that is not a number, becomes -1 so that ValidateData
            ' reports it as a missing mandatory field.
            valQty = -1
        End If
        valMfrItmNo = txtMfrItmNo.Text.Trim
        valShpIntstr = txtShipInstr.Text.Trim
    End Sub

    Private Function ValidateData() As Boolean
        Dim result As Boolean = False
        ' A quantity of 0 passes; only the -1 marker or a negative value fails.
        If valName = String.Empty Or _
           valDesc = String.Empty Or _
           valUPCCode = String.Empty Or _
           valUnitOfMeasure = String.Empty Or _
           valQty < 0 Or _
           valMfrItmNo = String.Empty Or _
           valShpIntstr = String.Empty Then
            result = False
        Else
            result = True
        End If
        Return result
    End Function

    Private Sub cmdSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSubmit.Click
        GetFormValues()
        If ValidateData() = True Then
            Dim tradeItem As New EPCEntity.ProductCatalog
            With tradeItem
                .Name = valName
                .Description = valDesc
                .UPCCode = valUPCCode
                .UnitOfMeasurememt = valUnitOfMeasure
                ' CLng rounds to the nearest whole number, with halves going to the even one, so
                ' 2.5 becomes 2 and 3.5 becomes 4.
                .Quantity = CLng(valQty)
                .ManufacturerItemNumber = valMfrItmNo
                .ShippingInstructions = valShpIntstr
                .Create()
            End With
            MsgBox("New Trade Item added successfully")
            Me.Dispose()
        Else
            MsgBox("One or more mandatory fields does't contain data")
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Dispose()
    End Sub

    Private Sub txtQuantity_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtQuantity.Validated
        ' Clears any message left by an earlier failed check once the value is accepted.
        ErrProvider1.SetError(txtQuantity, "")
    End Sub

    Private Sub txtQuantity_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtQuantity.Validating
        ' The check is skipped when focus moves to Cancel, so the user can always leave, and when
        ' there is no active control or it is still the quantity box.
        If Me.ActiveControl Is Nothing OrElse (Me.ActiveControl.Name = cmdCancel.Name Or _
           Me.ActiveControl.Name = "txtQuantity") Then
        Else
            Dim strErrorMessage As String = "Quantiy should be of positive numeric value"
            Try
                ' An empty box passes here and is caught later by ValidateData; text that is not a
                ' number throws and is handled by the Catch.
                If txtQuantity.Text.Trim <> String.Empty Then
                    If Convert.ToSingle(txtQuantity.Text.Trim) < 0 Then
                        e.Cancel = True
                    End If
                End If
            Catch ex As Exception
                e.Cancel = True
            Finally
                ' Cancelling keeps focus in the box, and selecting its text lets the user retype
                ' it at once.
                If e.Cancel Then
                    txtQuantity.Select(0, txtQuantity.Text.Length)
                    ErrProvider1.SetError(txtQuantity, strErrorMessage)
                End If
            End Try
        End If
    End Sub

    Private Sub CreateTradeItem_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With Me.cboUnitOfMeasure
            .Items.Add("Each")
            .Items.Add("Kit")
            .Items.Add("InnerPack")
            .Items.Add("Case")
            .Items.Add("Pallet")
            ' Preselecting "Each" means the unit of measure starts non-empty.
            .SelectedIndex = 0
        End With
    End Sub


End Class
End Namespace
