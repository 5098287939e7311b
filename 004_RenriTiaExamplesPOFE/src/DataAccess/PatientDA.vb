' Moves rows of a PatientDataSet's "PatientMaster" table between the dataset and SQL Server
' through a SqlDataAdapter. GetAll fills a new dataset from a query text held by SQLHelper.
' Create, Modify and Delete each open their own connection, give the adapter only the one command
' that matches their action, built by a private helper, and then push the table's changes. The
' helpers bind each parameter to a table column by name, so the adapter copies that column's value
' from each row it sends. After an update, if the dataset has errors, the first error row of the
' table has its errors cleared; otherwise all changes are accepted.
Option Strict On
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports RenriTia.Examples.POFE.POFEEntity

Namespace DataAccess
    Public Class PatientDA
#Region " Attributes and Properties "
        ''' <summary>
        ''' Parameter names used by the SQL texts in SQLHelper; the helpers below bind each one to a
        ''' column of the same meaning.
        ''' </summary>
        Public Const PATIENTID_PARAM As String = "@patId"
        Public Const PATIENTNAME_PARAM As String = "@patName"
        Public Const INSURANCEPROVIDER_PARAM As String = "@patInsuranceProvider"
        Public Const PHYSICIANNAME_PARAM As String = "@patPhysicianName"

        ''' <summary>
        ''' BigInt is a fixed-size type, so a size of 0 leaves the length to the type.
        ''' </summary>
        Public Const PATIENTID_LEN As Integer = 0
        ''' <summary>
        ''' For the text parameters, the size caps the characters sent to the database at 20.
        ''' </summary>
        Public Const PATIENTNAME_LEN As Integer = 20
        Public Const INSURANCEPROVIDER_LEN As Integer = 20
        Public Const PHYSICIANNAME_LEN As Integer = 20

#End Region

#Region " Member Methods "

        Public Sub Create(ByRef dsPatient As PatientDataSet)
            Dim sqlConn As SqlConnection = New SqlConnection(CType(DataAccessHelper.ConnectionString, String))
            If sqlConn.State <> ConnectionState.Open Then
                sqlConn.Open()
            End If
            Dim sqlDA As SqlDataAdapter = New SqlDataAdapter
            ' Each row is sent with its own PatientId, as OrderDA sends it; it is not an identity.
            sqlDA.InsertCommand = GetInsertCommand(sqlConn)
            ' Update runs the insert command once for each row of "PatientMaster" whose state is
            ' Added.
            sqlDA.Update(dsPatient, "PatientMaster")
            ' When errors are found, AcceptChanges is skipped, so the rows keep their pending
            ' state and can be sent again.
            If dsPatient.HasErrors Then
                'To remove this flag...
                dsPatient.Tables("PatientMaster").GetErrors(0).ClearErrors()
            Else
                ' Marks every row Unchanged, so a later Update does not send the same rows twice.
                dsPatient.AcceptChanges()
            End If
            ' Disposing the connection also closes it.
            sqlConn.Dispose()
            sqlDA.Dispose()
        End Sub

        Public Function GetAll() As PatientDataSet
            Dim ds As PatientDataSet = New PatientDataSet
            Dim sqlDA As SqlDataAdapter = New SqlDataAdapter
            Dim sqlCMD As SqlCommand = New SqlCommand
            Dim sqlConn As SqlConnection = New SqlConnection(CType(DataAccessHelper.ConnectionString, String))
            DataAccessHelper.PrepareCommand(sqlConn, sqlCMD, DataAccess.SQLHelper.SQLGetAllPatient)
            sqlDA.SelectCommand = sqlCMD
            ' Loads the query result into the dataset's "PatientMaster" table, which the other
            ' methods update by the same name.
            sqlDA.Fill(ds, "PatientMaster")
            sqlDA.Dispose()
            sqlCMD.Dispose()
            Return ds
        End Function

        Public Sub Modify(ByRef dsPatient As PatientDataSet)
            Dim sqlConn As SqlConnection = New SqlConnection(CType(DataAccessHelper.ConnectionString, String))
            If sqlConn.State <> ConnectionState.Open Then
                sqlConn.Open()
            End If
            Dim sqlDA As SqlDataAdapter = New SqlDataAdapter
            sqlDA.UpdateCommand = GetUpdateCommand(sqlConn)
            ' Runs the update command once for each row whose state is Modified.
            sqlDA.Update(dsPatient, "PatientMaster")
            If dsPatient.HasErrors Then
                'To remove this flag...
                dsPatient.Tables("PatientMaster").GetErrors(0).ClearErrors()
            Else
                dsPatient.AcceptChanges()
            End If
            sqlConn.Dispose()
            sqlDA.Dispose()
        End Sub
        'Delete...
        Public Sub Delete(ByRef dsPatient As PatientDataSet)
            Dim sqlConn As SqlConnection = New SqlConnection(CType(DataAccessHelper.ConnectionString, String))
            If sqlConn.State <> ConnectionState.Open Then
                sqlConn.Open()
            End If
            Dim sqlDA As SqlDataAdapter = New SqlDataAdapter
            sqlDA.DeleteCommand = GetDeleteCommand(sqlConn)
            ' Runs the delete command once for each row whose state is Deleted.
            sqlDA.Update(dsPatient, "PatientMaster")
            If dsPatient.HasErrors Then
                'To remove this flag...
                dsPatient.Tables("PatientMaster").GetErrors(0).ClearErrors()
            Else
                dsPatient.AcceptChanges()
            End If
            sqlConn.Dispose()
            sqlDA.Dispose()
        End Sub

#End Region

#Region "Private Methods"

        Private Function GetInsertCommand(ByRef sqlConn As SqlConnection) As SqlCommand
            ' The command is created on the caller's open connection, which the adapter then uses
            ' for every row.
            Dim sqlCMD As SqlCommand = New SqlCommand(SQLHelper.SQLCreatePatient, sqlConn)
            ' Text means the SQLHelper string is run as SQL, not as the name of a stored
            ' procedure.
            sqlCMD.CommandType = CommandType.Text
            ' The source column name makes the adapter fill this parameter from each row's
            ' "PatientId" value.
            sqlCMD.Parameters.Add(PATIENTID_PARAM, BigInt, PATIENTID_LEN, "PatientId")
            sqlCMD.Parameters.Add(PATIENTNAME_PARAM, VarChar, PATIENTNAME_LEN, "Name")
            sqlCMD.Parameters.Add(INSURANCEPROVIDER_PARAM, VarChar, INSURANCEPROVIDER_LEN, "InsuranceProvider")
            sqlCMD.Parameters.Add(PHYSICIANNAME_PARAM, VarChar, PHYSICIANNAME_LEN, "PhysicianName")
            Return sqlCMD
        End Function

        Private Function GetUpdateCommand(ByRef sqlConn As SqlConnection) As SqlCommand
            Dim sqlCMD As SqlCommand = New SqlCommand(SQLHelper.SQLModifyPatient, sqlConn)
            sqlCMD.CommandType = CommandType.Text
            sqlCMD.Parameters.Add(PATIENTID_PARAM, BigInt, PATIENTID_LEN, "PatientId")
            sqlCMD.Parameters.Add(PATIENTNAME_PARAM, SqlDbType.Char, PATIENTNAME_LEN, "Name")
            sqlCMD.Parameters.Add(INSURANCEPROVIDER_PARAM, VarChar, INSURANCEPROVIDER_LEN, "InsuranceProvider")
            sqlCMD.Parameters.Add(PHYSICIANNAME_PARAM, VarChar, PHYSICIANNAME_LEN, "PhysicianName")
            Return sqlCMD
        End Function

        Private Function GetDeleteCommand(ByRef sqlConn As SqlConnection) As SqlCommand
            Dim sqlCMD As SqlCommand = New SqlCommand(SQLHelper.SQLDeletePatient, sqlConn)
            sqlCMD.CommandType = CommandType.Text
            ' Only the id is bound, so the delete text can refer to @patId alone.
            sqlCMD.Parameters.Add(PATIENTID_PARAM, BigInt, PATIENTID_LEN, "PatientId")
            Return sqlCMD
        End Function

#End Region

    End Class
End Namespace
