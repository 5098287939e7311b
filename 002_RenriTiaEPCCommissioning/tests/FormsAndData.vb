''' <summary>
''' The controls of the program's windows by name, and the program's database read back through
''' SqlClient with the connection string of its App.config (shared by 002's and 004's tests).
''' </summary>
Public Module FormsAndData

    Public Function Field(form As Control, name As String) As Control
        Return form.Controls.Find(name, True).Single()
    End Function

    Public Sub Click(form As Control, button As String)
        CType(Field(form, button), Button).PerformClick()
    End Sub

    Public Function Scalar(sql As String, ParamArray values As Object()) As Object
        Using connection As New SqlConnection(System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))
            connection.Open()
            Dim command As New SqlCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return command.ExecuteScalar()
        End Using
    End Function

End Module
