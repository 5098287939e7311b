' Shows a message box titled with the configured application name. When details are requested, it
' appends the exception's message chain, one indented line per inner exception.
Imports System.Text

Public Class EPCMessageBox

		Public Overloads Shared Function Show(ByVal message As String, Optional ByVal ex As Exception = Nothing, Optional ByVal details As Boolean = False, Optional ByVal button As MsgBoxStyle = 0) As MsgBoxResult
		Dim currentException As Exception = ex
			Dim stringBuilder As New StringBuilder
			stringBuilder.Append(message)
			If ex IsNot Nothing Then
				If details Then
					stringBuilder.Append(vbCrLf)
					stringBuilder.Append(vbCrLf)
					stringBuilder.Append(vbCrLf)
					stringBuilder.Append("Details:")
					stringBuilder.Append(vbCrLf)

					Dim previousCount As Integer = 4
					While currentException IsNot Nothing
						stringBuilder.Append(vbCrLf)
						' This loop adds as many spaces as previousCount, which doubles each pass,
						' so successive messages are indented 4, 8 and then 16 spaces.
						For count As Integer = 1 To previousCount Step 2
							stringBuilder.Append("  ")
						Next
						stringBuilder.Append("--")
						previousCount = previousCount * 2
						stringBuilder.Append(currentException.Message)
						currentException = currentException.InnerException
					End While
				End If
			End If

			Return MsgBox(stringBuilder.ToString, button, Common.ApplicationName)

        End Function

    End Class
