Imports System.IO

''' <summary>
''' Puts tags in front of the stand-in server's readers by rewriting its tag field file (named by
''' RFID_FIELD, which the test command sets).
''' </summary>
Public Module TagField
    Public Sub Place(ParamArray tags As String())
        Dim lines As New List(Of String)
        For Each t As String In tags
            Dim parts As String() = t.Split(" "c)
            lines.Add(String.Format("<Tag serial=""{0}"" type=""{1}"" reader=""{2}"" />", parts(0), parts(1), parts(2)))
        Next
        File.WriteAllText(Environment.GetEnvironmentVariable("RFID_FIELD"), "<Field>" & String.Join("", lines) & "</Field>")
    End Sub

    ''' <summary>Lets the form handle its messages until the condition holds or twenty seconds pass.</summary>
    Public Function WaitFor(condition As Func(Of Boolean)) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(20)
        While DateTime.Now < until
            Application.DoEvents()
            If condition() Then Return True
            Threading.Thread.Sleep(50)
        End While
        Return condition()
    End Function
End Module
