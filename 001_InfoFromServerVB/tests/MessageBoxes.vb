Imports System.Reflection

''' <summary>
''' Answers the program's message boxes while a test runs: each box that opens is answered OK and
''' its text kept, so that a test can read what the user would have been told.
''' </summary>
Public Class MessageBoxes
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Private WithEvents timer As New Timer With {.Interval = 50}

    Public Sub New()
        timer.Start()
    End Sub

    Public ReadOnly Property Last As String
        Get
            Return If(Texts.Count = 0, Nothing, Texts(Texts.Count - 1))
        End Get
    End Property

    Private Sub CloseBoxes(sender As Object, e As EventArgs) Handles timer.Tick
        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
            Texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
            box.DialogResult = DialogResult.OK
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class
