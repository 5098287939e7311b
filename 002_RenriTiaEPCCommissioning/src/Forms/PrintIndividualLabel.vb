' Collects the shipping details for one label in a numbered run of labels and stores them on the
' shared label item. On load, the form advances the label counter and, while the count is within
' the total, binds to Common.LabelItem and labels the tracking field by shipping type. The weight
' box is checked as the user leaves it. Continue reads every field, rejects an empty or negative
' value, writes the values onto the item, opens ViewLabel in the same MDI parent and disposes this
' form.
Option Strict On
Option Explicit On 
Namespace Forms
Public Class PrintIndividualLabel
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private labelItm As LabelItem
    Private Sub PrintIndividualLabel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The counter is advanced before the comparison, so the check below sees the new number.
        IncrementCurrentLabel()
        If CurrentLabelNumber <= NumberOfLabels Then
            Me.Text = "Details of Label " & CurrentLabelNumber.ToString & " of " & NumberOfLabels.ToString
            labelItm = Common.LabelItem
            If labelItm.ShippingType = "Parcel" Then
                Me.lblTrackBol.Text = "Tracking Number"
            Else
                Me.lblTrackBol.Text = "Bill of Landing"
            End If
        Else
            MsgBox("Current Label in more than total number of labels", MsgBoxStyle.Critical)
            ' Continue is disabled because labelItm stays Nothing on this path, and
            ' cmdContinue_Click would otherwise dereference it.
            Me.cmdContinue.Enabled = False
            Me.gbxDetails.Enabled = False
        End If
    End Sub
     
    Private valTrackBol As String
    Private valWeight As Single
    Private valSize As String

    Private Sub txtWeight_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWeight.Validated
        Me.ErrProvider1.SetError(Me.txtWeight, "")
    End Sub

    Private Sub txtWeight_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtWeight.Validating
        ' Validation is skipped when focus moves to Exit or stays on the weight box, so the user
        ' can leave without entering a valid weight.
        If Me.ActiveControl Is Nothing OrElse ((Me.ActiveControl.Name = Me.cmdExit.Name) Or Me.ActiveControl.Name = "txtWeight") Then
            Exit Sub
        End If
        Dim errorMsg As String = "Invalid Value"
        Try
            Dim weightValue As Single
            If Me.txtWeight.Text.Trim <> String.Empty Then
                ' Non-numeric text makes Convert.ToSingle throw and is caught below. For example,
                ' "-2" cancels, "abc" cancels through the Catch, "0" passes, and empty text passes
                ' here but is rejected later by ValidateData.
                weightValue = Convert.ToSingle(Me.txtWeight.Text.Trim)
                If weightValue < 0 Then
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
        Finally
            ' On cancel the text is selected and the error icon is shown; txtWeight_Validated
            ' clears the icon once the value is accepted.
            If e.Cancel Then
                Me.txtWeight.Select(0, Me.txtWeight.Text.Length)
                Me.ErrProvider1.SetError(Me.txtWeight, errorMsg)
            End If
        End Try
    End Sub

    Private Sub GetFormValues()
        valTrackBol = Me.txtTrackBol.Text.Trim
        If Me.txtWeight.Text.Trim <> String.Empty Then
            If Not Single.TryParse(Me.txtWeight.Text.Trim, valWeight) Then valWeight = -1
        Else
            ' -1 marks an empty weight, like one that is not a number, so ValidateData rejects it;
            ' a weight of 0 is accepted.
            valWeight = -1
        End If
        valSize = Me.txtDimension.Text.Trim
    End Sub

    Private Function ValidateData() As Boolean
        Dim valid As Boolean = False
        ' Any empty field fails, and so does a weight below 0, including the -1 that GetFormValues
        ' sets for empty or unparsable text.
        If valTrackBol = String.Empty Or valWeight < 0 Or valSize = String.Empty Then
            valid = False
        Else
            valid = True
        End If
        Return valid
    End Function

    Private Sub cmdContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdContinue.Click
        Call GetFormValues()
        If ValidateData() Then
            With labelItm
                ' One text box feeds either field, depending on shipping type, and the other field
                ' is cleared so that only one holds a value.
                If .ShippingType = "Parcel" Then
                    .TrackNumber = valTrackBol
                    .BillOfLanding = String.Empty
                Else
                    .TrackNumber = String.Empty
                    .BillOfLanding = valTrackBol
                End If
                .Weight = valWeight
                .Size = valSize
            End With
            Dim label As New ViewLabel
            label.MdiParent = Me.MdiParent
            label.Show()
            Me.Dispose()
        Else
            MsgBox("One or more mandatory fields does't contain data", MsgBoxStyle.OKOnly)
        End If
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Dispose()
    End Sub

End Class
End Namespace
