' Builds SqlCommand objects for the data-access classes from a connection, SQL text, a command
' type and zero or more parameters, using a connection string read from application settings. Each
' PrepareCommand overload leads to the five-argument form, which does the actual assignment. The
' shorter forms either supply CommandType.Text or wrap a single parameter in a one-element array
' before passing it on.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration

Namespace DataAccess
Public Class DataAccessHelper
    ''' <summary>
    ''' Read from the ConnectionString appSettings key when the class is first used and kept in this
    ''' shared field, so later edits to the settings are not read again here.
    ''' </summary>
    Private Shared conString As String = ConfigurationSettings.AppSettings("ConnectionString")
    Private Shared sqlCon As SqlConnection

    Public Shared ReadOnly Property ConnectionString() As Object
        Get
            Return conString
        End Get
    End Property

    Public Overloads Shared Sub PrepareCommand(ByVal paramSqlConn As SqlConnection, _
                                     ByVal paramSqlCmd As SqlCommand, _
                                     ByVal paramCommandText As String, _
                                     ByVal paramCommandType As System.Data.CommandType, _
                                     Optional ByVal paramSqlParameters() As SqlParameter = Nothing)
        Dim count As Integer

        paramSqlCmd.Connection = paramSqlConn
        paramSqlCmd.CommandText = paramCommandText
        paramSqlCmd.CommandType = paramCommandType
        ' A missing array adds nothing. Parameters are appended to any already on the command, so
        ' reusing a command for a second call keeps the earlier ones as well.
        If Not (paramSqlParameters Is Nothing) Then
            For count = 0 To (paramSqlParameters.Length - 1)
                paramSqlCmd.Parameters.Add(paramSqlParameters(count))
            Next
        End If
    End Sub

    Public Overloads Shared Sub PrepareCommand(ByVal paramSqlConn As SqlConnection, _
                                                ByVal paramSqlCmd As SqlCommand, _
                                                ByVal paramCommandText As String, _
                                                Optional ByVal paramSqlParameters() As SqlParameter = Nothing)
        ' Defaults to CommandType.Text, so paramCommandText runs as literal SQL.
        PrepareCommand(paramSqlConn, paramSqlCmd, paramCommandText, CommandType.Text, paramSqlParameters)
    End Sub

    Public Overloads Shared Sub PrepareCommand(ByVal paramSqlConn As SqlConnection, _
                                                ByVal paramSqlCmd As SqlCommand, _
                                                ByVal paramCommandText As String, _
                                                ByVal paramSqlParameter As SqlParameter)
        ' An upper bound of 0 gives a one-element array that holds just the given parameter.
        Dim sqlParameters(0) As SqlParameter

        sqlParameters(0) = paramSqlParameter

        PrepareCommand(paramSqlConn, paramSqlCmd, paramCommandText, sqlParameters)
    End Sub

    Public Overloads Shared Sub PrepareCommand(ByVal paramSqlConn As SqlConnection, _
                                                ByVal paramSqlCmd As SqlCommand, _
                                                ByVal paramCommandText As String, _
                                                ByVal paramCommandType As CommandType, _
                                                ByVal paramSqlParameter As SqlParameter)
        Dim sqlParameters(0) As SqlParameter

        sqlParameters(0) = paramSqlParameter

        PrepareCommand(paramSqlConn, paramSqlCmd, paramCommandText, paramCommandType, sqlParameters)
    End Sub
End Class
End Namespace
