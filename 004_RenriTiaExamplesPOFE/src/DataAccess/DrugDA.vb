' Moves the DrugMaster table of a DrugDataSet between the database and memory. GetAll fills a new
' dataset, while Create, Modify and Delete each open their own connection, attach one command from
' the matching Get...Command method, and let SqlDataAdapter.Update send the changed rows.
' Parameter names and sizes come from the constants at the top and are bound to dataset columns by
' name, so the SQL text taken from SQLHelper must use the same parameter names. When the dataset
' ends with no row errors its changes are accepted; otherwise False is returned.
Imports RenriTia.Examples.POFE.POFEEntity
Imports System.Data
Imports System.Data.SqlClient
Namespace DataAccess
''' <summary>
''' Service in charge of RDBMS connection for drug table
''' </summary>
Public Class DrugDA
    ' constant defines parameter for drug table
    Public Const DRUGID_PARAM As String = "@drugId"
    Public Const DRUGNAME_PARAM As String = "@drugName"
    Public Const CHEMICALNAME_PARAM As String = "@drugChemicalName"
    Public Const MANUFACTURER_PARAM As String = "@drugManufacturer"
    Public Const GTIN_PARAM As String = "@drugGtin"
    Public Const NDC_PARAM As String = "@drugNdc"
    Public Const LOTNUMBER_PARAM As String = "@drugLotNo"
    Public Const EXPIRYDATE_PARAM As String = "@drugExpDate"
    ' constant for defining drug fileds length
    Public Const DRUGID_LEN As Integer = 0
    ''' <summary>
    ''' VarChar sizes cap how many characters are sent: a 25-character drug name reaches the
    ''' database as its first 20.
    ''' </summary>
    Private Const DRUGNAME_LEN As Integer = 20
    Private Const CHEMICALNAME_LEN As Integer = 20
    Private Const MANUFACTURER_LEN As Integer = 20
    Private Const GTIN_LEN As Integer = 14
    Private Const NDC_LEN As Integer = 10
    Private Const LOTNUMBER_LEN As Integer = 10
    ''' <summary>
    ''' Zero is given as the size for fixed-size types such as DateTime and BigInt, where the size
    ''' plays no part.
    ''' </summary>
    Private Const EXPIRYDATE_LEN As Integer = 0
    ' Added by TFS1178 12/29/10
    Public Const DOSAGEFORM_PARAM As String = "@drugDosageForm"
    Public Const INTAKEINSTRUCTION_PARAM As String = "@drugIntakeInstr"
    Public Const DRUGSTRENGTH_PARAM As String = "@drugDrugStrength"
    Public Const MAXQTYPERBOTTLE_PARAM As String = "@maxQtyPerBottle"
    Private Const DOSAGEFORM_LEN As Integer = 15
    Private Const INTAKEINSTRUCTION_LEN As Integer = 50
    Private Const DRUGSTRENGTH_LEN As Integer = 25
    Private Const MAXQTYPERBOTTLE_LEN As Integer = 0
    ' Added by TFS1199 01/13/11
    Public Const DISPENSER_PARAM As String = "@drugDispenser"
    ''' <summary>
    ''' One character, matching the Char parameter both commands declare for Dispenser.
    ''' </summary>
    Public Const DISPENSER_LEN As Integer = 1

    ''' <summary>
    ''' Inserts the Added rows of DrugMaster and returns True only when no row is left with an
    ''' error. The connection is opened before Update and stays open throughout, and OnRowUpdated
    ''' reuses it for its identity query.
    ''' </summary>
    Public Function Create(ByRef dsDrug As DrugDataSet) As Boolean
        Dim bSuccess As Boolean = False
        Dim sqlConn As SqlConnection
        Dim sqlDa As SqlDataAdapter

        sqlConn = New SqlConnection(DataAccessHelper.ConnectionString)
        If sqlConn.State <> ConnectionState.Open Then sqlConn.Open()
        sqlDa = New SqlDataAdapter()
        ' Hooked only here, so Modify and Delete never re-read identity values.
        AddHandler sqlDa.RowUpdated, AddressOf OnRowUpdated
        sqlDa.InsertCommand = GetInsertCommand(sqlConn)
        Try
            ' Rows in states other than Added would need an update or delete command that this
            ' adapter does not have.
            sqlDa.Update(dsDrug, "DrugMaster")
            If dsDrug.HasErrors Then
                ' Clears the errors of the first row that reports one. AcceptChanges is skipped
                ' and the method returns False.
                dsDrug.Tables("DrugMaster").GetErrors()(0).ClearErrors()
            Else
                ' Marks every row unchanged so a later Update does not send it again.
                dsDrug.AcceptChanges()
                bSuccess = True
            End If
        Finally
            sqlConn.Dispose()
            sqlDa.Dispose()
        End Try
        Return bSuccess
    End Function

    ''' <summary>
    ''' Fill opens the closed connection itself and closes it when done, so no Open call is needed.
    ''' The rows land in the DrugMaster table of a new DrugDataSet and are marked unchanged.
    ''' </summary>
    Public Function GetAll() As DrugDataSet
        Dim dsDrug As DrugDataSet = New DrugDataSet()
        Dim sqlDa As SqlDataAdapter = New SqlDataAdapter()
        Dim sqlCmd As SqlCommand = New SqlCommand()
        Dim sqlConn As SqlConnection

        sqlConn = New SqlConnection(DataAccessHelper.ConnectionString)
        ' The three-argument call resolves to the overload that defaults to CommandType.Text with
        ' no parameters.
        DataAccessHelper.PrepareCommand(sqlConn, sqlCmd, SQLHelper.SQLGetAllDrug)
        sqlDa.SelectCommand = sqlCmd
        sqlDa.Fill(dsDrug, "DrugMaster")
        sqlDa.Dispose()
        sqlCmd.Dispose()
        Return dsDrug
    End Function
    ''' <summary>
    ''' Responsible for updating one record in drug table
    ''' </summary>
    ''' <param name="dsDrug">dataset used to provide the information 
    ''' to modify a record</param>
    ''' <returns>
    ''' True on success, false otherwise
    ''' </returns>
    Public Function Modify(ByRef dsDrug As DrugDataSet) As Boolean
        Dim bSuccess As Boolean = False
        Dim sqlConn As SqlConnection
        Dim sqlDa As SqlDataAdapter

        Try
            sqlConn = New SqlConnection(DataAccessHelper.ConnectionString)
            If sqlConn.State <> ConnectionState.Open Then sqlConn.Open()
            sqlDa = New SqlDataAdapter()
            sqlDa.UpdateCommand = GetUpdateCommand(sqlConn)
            sqlDa.Update(dsDrug, "DrugMaster")
            ' On a row error, the first error row is cleared and every pending edit is undone, so
            ' the dataset returns to its last accepted state and the method returns False.
            If dsDrug.HasErrors Then
                dsDrug.Tables("DrugMaster").GetErrors()(0).ClearErrors()
                dsDrug.RejectChanges()
            Else
                dsDrug.AcceptChanges()
                bSuccess = True
            End If
            sqlConn.Dispose()
            sqlDa.Dispose()
            Return bSuccess
        Catch e As Exception
            ' An exception also rolls back the pending edits and closes the connection before it
            ' is raised again to the caller.
            If Not sqlConn Is Nothing Then sqlConn.Dispose()
            If dsDrug.HasErrors Then
                dsDrug.Tables("DrugMaster").GetErrors()(0).ClearErrors()
            End If
            dsDrug.RejectChanges()
            Throw e
        End Try
    End Function

    ''' <summary>
    ''' Sends deleted DrugMaster rows through a command keyed on DrugId. Unlike Modify, a row error
    ''' leaves the other pending changes in place; only an exception rolls them back.
    ''' </summary>
    Public Function Delete(ByRef dsDrug As DrugDataSet) As Boolean
        Dim bSuccess As Boolean = False
        Dim sqlConn As SqlConnection
        Dim sqlDa As SqlDataAdapter

        Try
            sqlConn = New SqlConnection(DataAccessHelper.ConnectionString)
            If sqlConn.State <> ConnectionState.Open Then sqlConn.Open()
            sqlDa = New SqlDataAdapter()
            sqlDa.DeleteCommand = GetDeleteCommand(sqlConn)
            sqlDa.Update(dsDrug, "DrugMaster")
            If dsDrug.HasErrors Then
                dsDrug.Tables("DrugMaster").GetErrors()(0).ClearErrors()
            Else
                dsDrug.AcceptChanges()
                bSuccess = True
            End If
            sqlConn.Dispose()
            sqlDa.Dispose()
            Return bSuccess
        Catch e As Exception
            If Not sqlConn Is Nothing Then sqlConn.Dispose()
            If dsDrug.HasErrors Then
                dsDrug.Tables("DrugMaster").GetErrors()(0).ClearErrors()
            End If
            ' Undoing the changes brings back the rows marked deleted, so the caller sees them
            ' again after the exception.
            dsDrug.RejectChanges()
            Throw e
        End Try
    End Function

    Protected Shared Sub OnRowUpdated(ByVal sender As Object, ByVal e As SqlRowUpdatedEventArgs)
        Dim sqlCmd As SqlCommand = New SqlCommand("SELECT @@IDENTITY", e.Command.Connection)

        e.Row("DrugId") = sqlCmd.ExecuteScalar()
        e.Row.AcceptChanges()
    End Sub

    Private Function GetInsertCommand(ByRef sqlConn As SqlConnection) As SqlCommand
        Dim sqlCmd As SqlCommand = New SqlCommand(SQLHelper.SQLCreateDrug, sqlConn)

        sqlCmd.CommandType = CommandType.Text
        ' The last argument names the dataset column whose value is copied into the parameter for
        ' each row sent.
        sqlCmd.Parameters.Add(DRUGNAME_PARAM, SqlDbType.VarChar, DRUGNAME_LEN, "DrugName")
        sqlCmd.Parameters.Add(CHEMICALNAME_PARAM, SqlDbType.VarChar, CHEMICALNAME_LEN, "ChemicalName")
        sqlCmd.Parameters.Add(MANUFACTURER_PARAM, SqlDbType.VarChar, MANUFACTURER_LEN, "Manufacturer")
        sqlCmd.Parameters.Add(GTIN_PARAM, SqlDbType.VarChar, GTIN_LEN, "GTIN")
        sqlCmd.Parameters.Add(NDC_PARAM, SqlDbType.VarChar, NDC_LEN, "NDC")
        sqlCmd.Parameters.Add(LOTNUMBER_PARAM, SqlDbType.VarChar, LOTNUMBER_LEN, "LotNo")
        ' We assume that we can specify zero length for these parameters when declaring them 
        ' (since their lengths depend on the RDBMS typically)
        sqlCmd.Parameters.Add(EXPIRYDATE_PARAM, SqlDbType.DateTime, EXPIRYDATE_LEN, "ExpDate")
        ' Added by TFS1178 12/29/10
        sqlCmd.Parameters.Add(DOSAGEFORM_PARAM, SqlDbType.VarChar, DOSAGEFORM_LEN, "DosageForm")
        sqlCmd.Parameters.Add(INTAKEINSTRUCTION_PARAM, SqlDbType.VarChar, INTAKEINSTRUCTION_LEN, "IntakeInstr")
        sqlCmd.Parameters.Add(DRUGSTRENGTH_PARAM, SqlDbType.VarChar, DRUGSTRENGTH_LEN, "DrugStrength")
        sqlCmd.Parameters.Add(MAXQTYPERBOTTLE_PARAM, SqlDbType.VarChar, MAXQTYPERBOTTLE_LEN, "MaxQtyPerBottle")
        ' end of TFS1178 12/29/10
        ' Added by TFS1199 01/13/11
        sqlCmd.Parameters.Add(DISPENSER_PARAM, SqlDbType.Char, DISPENSER_LEN, "Dispenser")
        ' end of TFS1199 01/13/11
        Return sqlCmd
    End Function

    Private Function GetUpdateCommand(ByRef sqlConn As SqlConnection) As SqlCommand
        Dim sqlCmd As SqlCommand = New SqlCommand(SQLHelper.SQLModifyDrug, sqlConn)

        sqlCmd.CommandType = CommandType.Text
        ' DrugId is bound from the row along with the other columns, which gives the SQL text the
        ' key of the row being changed.
        sqlCmd.Parameters.Add(DRUGID_PARAM, SqlDbType.BigInt, DRUGID_LEN, "DrugId")
        sqlCmd.Parameters.Add(DRUGNAME_PARAM, SqlDbType.VarChar, DRUGNAME_LEN, "DrugName")
        sqlCmd.Parameters.Add(CHEMICALNAME_PARAM, SqlDbType.VarChar, CHEMICALNAME_LEN, "ChemicalName")
        sqlCmd.Parameters.Add(MANUFACTURER_PARAM, SqlDbType.VarChar, MANUFACTURER_LEN, "Manufacturer")
        sqlCmd.Parameters.Add(GTIN_PARAM, SqlDbType.VarChar, GTIN_LEN, "GTIN")
        sqlCmd.Parameters.Add(NDC_PARAM, SqlDbType.VarChar, NDC_LEN, "NDC")
        sqlCmd.Parameters.Add(LOTNUMBER_PARAM, SqlDbType.VarChar, LOTNUMBER_LEN, "LotNo")
        sqlCmd.Parameters.Add(EXPIRYDATE_PARAM, SqlDbType.DateTime, EXPIRYDATE_LEN, "ExpDate")
        ' Added by TFS1178 12/29/10
        sqlCmd.Parameters.Add(DOSAGEFORM_PARAM, SqlDbType.VarChar, DOSAGEFORM_LEN, "DosageForm")
        sqlCmd.Parameters.Add(INTAKEINSTRUCTION_PARAM, SqlDbType.VarChar, INTAKEINSTRUCTION_LEN, "IntakeInstr")
        sqlCmd.Parameters.Add(DRUGSTRENGTH_PARAM, SqlDbType.VarChar, DRUGSTRENGTH_LEN, "DrugStrength")
        sqlCmd.Parameters.Add(MAXQTYPERBOTTLE_PARAM, SqlDbType.Float, MAXQTYPERBOTTLE_LEN, "MaxQtyPerBottle")
        ' end of TFS1178 12/29/10
        ' Added by TFS1199 01/13/11
        sqlCmd.Parameters.Add(DISPENSER_PARAM, SqlDbType.Char, DISPENSER_LEN, "Dispenser")
        ' end of TFS1199 01/13/11
        Return sqlCmd
    End Function

    Private Function GetDeleteCommand(ByRef sqlConn As SqlConnection) As SqlCommand
        Dim sqlCmd As SqlCommand = New SqlCommand(SQLHelper.SQLDeleteDrug, sqlConn)

        sqlCmd.CommandType = CommandType.Text
        ' Only DrugId is bound, so the delete text can identify a row by its key alone.
        sqlCmd.Parameters.Add(DRUGID_PARAM, SqlDbType.BigInt, DRUGID_LEN, "DrugId")

        Return sqlCmd
    End Function

End Class 'DrugDA

End Namespace
