' Shares one SqlConnection across the application. ConnectDB creates it on first use from the
' "ConnectionString" app setting and opens it whenever it is not open. DisconnectDB only closes
' it, so the same object is reopened later. PrepareCommand attaches a connection, text SQL and
' parameters to a command the caller created.
Imports System.configuration
Imports System.Data.SqlClient

#Region "Class Definition - DataAccessHelper"

Public Class DataAccessHelper

    ''' <summary>
    ''' Read once, when the class is first used; later changes to the setting are not picked up.
    ''' </summary>
    Private Shared conString As String = ConfigurationSettings.AppSettings("ConnectionString")

    Private Shared sqlCon As SqlConnection

#Region "Methods - ConnectDB"

    Public Shared Function ConnectDB() As SqlConnection
        Try
            If sqlCon Is Nothing Then

                sqlCon = New SqlConnection(conString)
            End If

            ' Checking the state rather than only Nothing lets a connection closed by DisconnectDB
            ' be reopened here.
            If sqlCon.State <> ConnectionState.Open Then
                sqlCon.Open()
            End If

            Return sqlCon

        Catch ex As Exception
            ' Any failure, including a bad connection string, is wrapped with the original kept as
            ' InnerException, which EPCMessageBox can list in its details.
            Throw New Exception("Unable to Connect DataBase", ex)
        End Try
    End Function

#End Region

#Region "Methods - DisconnectDB"

    Public Shared Sub DisconnectDB()
        If Not sqlCon Is Nothing Then
            If sqlCon.State <> ConnectionState.Closed Then
                sqlCon.Close()
            End If
        End If
    End Sub

#End Region

#Region "Methods - PrepareCommand"

    Public Shared Overloads Sub PrepareCommand(ByVal paramSqlConn As SqlConnection, _
                                    ByVal paramSqlCmd As SqlCommand, _
                                    ByVal paramCommandText As String, _
                                    Optional ByVal paramSqlParameters() As SqlParameter = Nothing)

        paramSqlCmd.Connection = paramSqlConn
        paramSqlCmd.CommandText = paramCommandText
        paramSqlCmd.CommandType = CommandType.Text

        ' Parameters are appended, not replaced, so reusing a command that already has parameters
        ' accumulates them.
        If Not paramSqlParameters Is Nothing Then
            For count As Integer = 0 To paramSqlParameters.Length - 1
                paramSqlCmd.Parameters.Add(paramSqlParameters(count))
            Next
        End If
    End Sub

    Public Shared Overloads Sub PrepareCommand(ByVal paramSqlConn As SqlConnection, _
                                    ByVal paramSqlCmd As SqlCommand, _
                                    ByVal paramCommandText As String, _
                                    ByVal paramSqlParameter As SqlParameter)

        ' The single parameter is wrapped in a one-element array so both overloads share one path.
        Dim arrSqlParameters(0) As SqlParameter
        arrSqlParameters(0) = paramSqlParameter

        PrepareCommand(paramSqlConn, paramSqlCmd, paramCommandText, arrSqlParameters)

    End Sub


#End Region


End Class

#End Region
