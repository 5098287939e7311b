' Writes an order made of patient, order-master and order-detail rows from a typed DataSet to SQL
' Server, and reads orders back. Create, Modify and Delete each open their own connection and one
' transaction, then run one SqlDataAdapter per table in a fixed order: parents first for inserts
' and updates, children first for deletes. After each table the DataSet's HasErrors decides
' whether the next table is written, and the last result picks commit plus AcceptChanges or
' rollback plus RejectChanges. On insert, the RowUpdated handlers read the new identity values
' back into the rows, and Create copies the new OrderId into the added detail rows before they are
' written. The other public methods run single status updates or fill whole tables.
Imports System.Data.SqlClient
Imports RenriTia.Examples.POFE.POFEEntity
Imports RCE = RenriTia.CHCS.RemoteComponentException
Imports RenriTia.Examples.POFE.Utils
Imports RenriTia.Examples.POFE.DataAccess

Namespace DataAccess
    Public Class OrderDA

#Region "Constants"

        ''' <summary>
        ''' Sizes of zero are passed with fixed-width types such as BigInt and Float, so the size
        ''' comes from the type; among these length constants only STATUS_LEN limits a value.
        ''' </summary>
        Const ORDERID_LEN As Integer = 0
        Const ORDERDATE_LEN As Integer = 0
        Const NUMBEROFORDERS_LEN As Integer = 0
        ''' <summary>
        ''' These names must match the placeholders in the SQLHelper statements they are bound to,
        ''' because ADO.NET matches parameters to text by name.
        ''' </summary>
        Public Const ORDERID_PARAM As String = "@orderId"
        Public Const ORDERDATE_PARAM As String = "@orderDate"
        Public Const NUMBEROFORDERS_PARAM As String = "@noOfOrders"
        Public Const DETAILID_PARAM As String = "@detailId"
        Public Const QUANTITY_PARAM As String = "@quantity"
        Public Const STATUS_PARAM As String = "@status"
        Const DETAILID_LEN As Integer = 0
        Const QUANTITY_LEN As Integer = 0
        ''' <summary>
        ''' A VarChar parameter of size 1 sends at most one character, so a status of "AB" reaches
        ''' the server as "A".
        ''' </summary>
        Const STATUS_LEN As Integer = 1
        Public Const QUANTITYPERBOTTLE_PARAM As String = "@qtyPerBottle"
        Const QUANTITYPERBOTTLE_LEN As Integer = 0

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Returns True only if the patient, order-master and order-detail tables are all written
        ''' without row errors and the transaction commits. dsOrder comes back with the generated
        ''' OrderId and DetailId values in its rows.
        ''' </summary>
        Public Function Create(ByRef dsOrder As OrderDataSet) As Boolean

            Dim orderDataAdapt As SqlDataAdapter

            Dim sqlConn As SqlConnection
            Dim sqlTrans As SqlTransaction
            Dim success As Boolean = False
            Dim tranCommit As Boolean = False

            Dim dr As DataRow

            sqlConn = New SqlConnection(DataAccessHelper.ConnectionString)

            If (sqlConn.State <> ConnectionState.Open) Then
                sqlConn.Open()
            End If

            'Start our SQL Transaction here so we can rollback if we need to
            'Have to insert and FK table first..therefore inserting patient first

            sqlTrans = sqlConn.BeginTransaction
            Try

                'Insert patient first
                Dim patientDataAdapt As SqlDataAdapter = New SqlDataAdapter

                ' Only an InsertCommand is set, so PatientMaster may hold only Added or Unchanged
                ' rows. A Modified or Deleted row makes Update throw, and Finally then rolls back.
                patientDataAdapt.InsertCommand = GetPatientInsertCommand(sqlConn)
                patientDataAdapt.InsertCommand.Transaction = sqlTrans
                patientDataAdapt.Update(dsOrder, "PatientMaster")

                ' HasErrors looks at every table of the DataSet, but the errors read and cleared
                ' come from PatientMaster only, and only its first error row is cleared.
                If dsOrder.HasErrors Then
                    Dim rowerror() As DataRow
                    rowerror = dsOrder.Tables("PatientMaster").GetErrors
                    rowerror(0).ClearErrors()
                    success = False

                Else
                    success = True
                End If

                patientDataAdapt = Nothing

                If success Then
                    orderDataAdapt = New SqlDataAdapter
                    ' The handler runs after each inserted master row, reads the identity value
                    ' inside the same transaction and stores it as the row's OrderId.
                    AddHandler orderDataAdapt.RowUpdated, AddressOf OnRowUpdatedOrderMaster
                    orderDataAdapt.InsertCommand = GetOrderMasterInsertCommand(sqlConn)
                    orderDataAdapt.InsertCommand.Transaction = sqlTrans
                    orderDataAdapt.Update(dsOrder, "OrderMaster")

                    If dsOrder.HasErrors Then
                        Dim rowerror() As DataRow
                        rowerror = dsOrder.Tables("OrderMaster").GetErrors
                        rowerror(0).ClearErrors()
                        success = False
                    Else
                        success = True
                        ' The last row of OrderMaster holds the identity just assigned. With two
                        ' new orders, for example ids 41 and 42, every added detail row below gets
                        ' 42.
                        dr = dsOrder.Tables("OrderMaster").Rows(dsOrder.Tables("OrderMaster").Rows.Count - 1)
                        valOrderId = dr("OrderId")

                    End If
                    RemoveHandler orderDataAdapt.RowUpdated, AddressOf OnRowUpdatedOrderMaster
                End If

                orderDataAdapt = Nothing


                If success Then
                    orderDataAdapt = New SqlDataAdapter
                    ' For each inserted detail whose DetailId is still zero or negative, this
                    ' handler replaces it with the identity value the server generated.
                    AddHandler orderDataAdapt.RowUpdated, AddressOf OnRowUpdatedOrderDetail

                    Dim orderDetailRow As DataRow
                    ' The detail rows must carry the new master's OrderId before their insert
                    ' runs, or the foreign key would point at a placeholder value. Rows that are
                    ' not in the Added state are left unchanged.
                    For Each orderDetailRow In dsOrder.Tables("OrderDetail").Rows
                        If orderDetailRow.RowState = DataRowState.Added Then
                            orderDetailRow("OrderId") = valOrderId

                        End If
                    Next


                    ' The detail insert binds OrderId, DrugId and Quantity. DetailId is left to
                    ' the server and filled in by the handler.
                    orderDataAdapt.InsertCommand = GetOrderDetailInsertCommand(sqlConn)
                    orderDataAdapt.InsertCommand.Transaction = sqlTrans
                    orderDataAdapt.Update(dsOrder, "OrderDetail")

                    If dsOrder.HasErrors Then
                        Dim rowerror() As DataRow
                        rowerror = dsOrder.Tables("OrderDetail").GetErrors
                        rowerror(0).ClearErrors()
                        success = False
                    Else
                        success = True
                        dr = dsOrder.Tables("OrderDetail").Rows(dsOrder.Tables("OrderDetail").Rows.Count - 1)
                        valDetailId = dr("DetailId")

                    End If
                    RemoveHandler orderDataAdapt.RowUpdated, AddressOf OnRowUpdatedOrderDetail
                End If

                orderDataAdapt = Nothing

                ' Commit and AcceptChanges go together, and so do Rollback and RejectChanges, so
                ' the DataSet's pending state follows the database outcome. Rows the adapter
                ' already accepted during Update are not reverted by RejectChanges.
                If success Then
                    sqlTrans.Commit()
                    dsOrder.AcceptChanges()
                Else
                    sqlTrans.Rollback()
                    dsOrder.RejectChanges()
                End If

                ' Marks the transaction as finished so Finally does not roll it back again. A
                ' second Rollback on a completed transaction would throw.
                tranCommit = True

                Return success

            Catch ex As Exception
                ' Finally rolls back; the caller gets the cause.
                Throw

            Finally

                ' Reached when an exception left the transaction open. The rollback happens here
                ' before the rethrown exception leaves the method.
                If tranCommit = False Then
                    sqlTrans.Rollback()
                End If
                sqlTrans.Dispose()
                sqlConn.Dispose()

            End Try
        End Function

        ''' <summary>
        ''' Same order as Create: patient, then order master, then details. It uses update commands,
        ''' and only the detail step also inserts and deletes. Returns True only when all three
        ''' steps finish without row errors and the transaction commits.
        ''' </summary>
        Public Function Modify(ByRef dsOrder As OrderDataSet) As Boolean
            Dim orderDataAdapt As SqlDataAdapter
            Dim success As Boolean = False
            Dim sqlConn As New SqlConnection(DataAccessHelper.ConnectionString)

            If (sqlConn.State <> ConnectionState.Open) Then
                sqlConn.Open()
            End If
            Dim sqlTrans As SqlTransaction = sqlConn.BeginTransaction
            Try

                'Update patient first
                Dim patientDataAdapt As SqlDataAdapter = New SqlDataAdapter
                ' Only an UpdateCommand is set, so PatientMaster must hold no Added or Deleted
                ' rows here. The same holds for OrderMaster below.
                patientDataAdapt.UpdateCommand = GetPatientUpdateCommand(sqlConn)
                patientDataAdapt.UpdateCommand.Transaction = sqlTrans
                patientDataAdapt.Update(dsOrder, "PatientMaster")

                If dsOrder.HasErrors Then
                    Dim rowerror() As DataRow
                    rowerror = dsOrder.Tables("PatientMaster").GetErrors
                    rowerror(0).ClearErrors()
                    success = False
                Else
                    success = True
                End If
                patientDataAdapt = Nothing

                If success Then

                    'Update order master
                    orderDataAdapt = New SqlDataAdapter
                    orderDataAdapt.UpdateCommand = GetOrderMasterUpdateCommand(sqlConn)
                    orderDataAdapt.UpdateCommand.Transaction = sqlTrans
                    orderDataAdapt.Update(dsOrder, "OrderMaster")
                    If dsOrder.HasErrors Then
                        Dim rowerror() As DataRow
                        rowerror = dsOrder.Tables("OrderMaster").GetErrors
                        rowerror(0).ClearErrors()
                        success = False
                    Else
                        success = True
                        Dim drOrderMaster As DataRow
                        drOrderMaster = dsOrder.Tables("OrderMaster").Rows(dsOrder.Tables("OrderMaster").Rows.Count - 1)

                    End If
                End If
                orderDataAdapt = Nothing

                If success Then
                    'Update Order Detail
                    orderDataAdapt = New SqlDataAdapter
                    ' The handler fills DetailId for newly inserted detail rows. Updated rows keep
                    ' their positive ids, and deleted rows are skipped.
                    AddHandler orderDataAdapt.RowUpdated, AddressOf OnRowUpdatedOrderDetail

                    orderDataAdapt.UpdateCommand = GetOrderDetailUpdateCommand(sqlConn)
                    orderDataAdapt.UpdateCommand.Transaction = sqlTrans

                    ' Nothing in Modify sets OrderId on added detail rows, so the caller must fill
                    ' it before calling.
                    orderDataAdapt.InsertCommand = GetOrderDetailInsertCommand(sqlConn)
                    orderDataAdapt.InsertCommand.Transaction = sqlTrans

                    ' Removed detail rows are deleted one by one by their DetailId, not as a whole
                    ' order.
                    orderDataAdapt.DeleteCommand = GetOrderDetailDeleteCommandByDetailId(sqlConn)
                    orderDataAdapt.DeleteCommand.Transaction = sqlTrans

                    orderDataAdapt.Update(dsOrder, "OrderDetail")

                    If dsOrder.HasErrors Then
                        Dim rowerror() As DataRow
                        rowerror = dsOrder.Tables("OrderDetail").GetErrors
                        rowerror(0).ClearErrors()
                        success = False
                    Else
                        success = True

                    End If
                    RemoveHandler orderDataAdapt.RowUpdated, AddressOf OnRowUpdatedOrderDetail
                End If
                orderDataAdapt = Nothing

                If success Then
                    sqlTrans.Commit()
                    dsOrder.AcceptChanges()

                Else
                    sqlTrans.Rollback()
                    dsOrder.RejectChanges()
                End If
            Catch
                ' A statement that throws rolls the transaction back before the error goes on.
                sqlTrans.Rollback()
                Throw
            Finally
                sqlTrans.Dispose()
                sqlConn.Dispose()
            End Try
            ' Reached after Finally has disposed the transaction and connection, so success
            ' already holds the commit decision.
            Return success
        End Function

        ''' <summary>
        ''' Writes status changes for the rows of a detail table without a transaction, so each
        ''' row's update stands alone. If any row reports an error, every pending change in the
        ''' table is rejected and the method returns False.
        ''' </summary>
        Public Function ModifyOrderDetailStatus(ByRef dtOrderDetail As OrderDetailDataTable) As Boolean

            Dim orderDetailDataAdapt As SqlDataAdapter
            Dim success As Boolean = False

            Dim sqlConn As New SqlConnection(DataAccessHelper.ConnectionString)

            If (sqlConn.State <> ConnectionState.Open) Then
                sqlConn.Open()
            End If

            'Update Order Detail
            orderDetailDataAdapt = New SqlDataAdapter

            ' Only an UpdateCommand is set, so the table must hold only Modified or Unchanged
            ' rows. The statement text is the same one the single-row overload below sends.
            orderDetailDataAdapt.UpdateCommand = GetOrderDetailStatusUpdateCommand(sqlConn)
            orderDetailDataAdapt.Update(dtOrderDetail)

            If dtOrderDetail.HasErrors Then
                Dim rowerror() As DataRow
                rowerror = dtOrderDetail.GetErrors
                rowerror(0).ClearErrors()
                dtOrderDetail.RejectChanges()
            Else
                dtOrderDetail.AcceptChanges()
                success = True
            End If

            sqlConn.Dispose()
            orderDetailDataAdapt.Dispose()
            Return success
        End Function

        ''' <summary>
        ''' Sets the status of one detail row. Returns True only when exactly one row is affected.
        ''' When an exception occurs, the empty Catch lets the function end without a Return, so the
        ''' caller gets False.
        ''' </summary>
        Public Function ModifyOrderDetailStatus(ByVal detailId As Long, ByVal status As String) As Boolean

            Dim success As Boolean = False
            Try
                Dim sqlConn As New SqlConnection(DataAccessHelper.ConnectionString)

                If (sqlConn.State <> ConnectionState.Open) Then
                    sqlConn.Open()
                End If

                Dim cmdText As String
                'Update Order Detail

                Dim cmd As New SqlCommand
                'Create new array of SqlParameters
                Dim parms(1) As SqlParameter

                'Create parameter for each query parameter
                ' and assign value for each query paramater
                parms(0) = New SqlParameter(STATUS_PARAM, SqlDbType.VarChar, STATUS_LEN)
                ' The status is sent as VarChar of size 1, so only its first character reaches the
                ' server.
                parms(0).Value = status

                parms(1) = New SqlParameter(DETAILID_PARAM, SqlDbType.BigInt, DETAILID_LEN)
                parms(1).Value = detailId

                'Load the commandtext and set the commandtype
                'Make the sql call
                DataAccessHelper.PrepareCommand(sqlConn, cmd, SQLHelper.SQLModifyOrderDetailStatus, parms)

                cmdText = cmdText + "Connection State = " + sqlConn.State.ToString + vbCrLf

                Dim i As Integer
                For i = 0 To parms.Length - 1
                    cmdText = cmdText + "Parameter " + i.ToString + " = " + Convert.ToString(parms(0).Value) + vbCrLf

                Next
                Dim NumOfRowsEffected As Integer
                NumOfRowsEffected = cmd.ExecuteNonQuery()

                cmd.Dispose()
                sqlConn.Dispose()

                ' IIf returns an Object that is converted to Boolean. Zero rows affected gives
                ' False, and so do two rows affected.
                success = IIf(NumOfRowsEffected = 1, True, False)
                Return success
            Catch ex As Exception

            End Try

        End Function

        ' Modify all order detail status
        Public Function ModifyAllOrderDetailStatus(ByVal status As String) As Boolean
            ' Applies one status value through the SQLModifyAllOrderDetailStatus statement,
            ' without a transaction. Returns True when at least one row changed and False when
            ' none did.
            Dim success As Boolean = False
            Dim sqlConn As New SqlConnection(DataAccessHelper.ConnectionString)
            If (sqlConn.State <> ConnectionState.Open) Then
                sqlConn.Open()
            End If
            'Update All Order Detail
            Dim cmd As New SqlCommand
            Dim parms As SqlParameter
            parms = New SqlParameter(STATUS_PARAM, SqlDbType.VarChar, STATUS_LEN)
            parms.Value = status
            DataAccessHelper.PrepareCommand(sqlConn, cmd, SQLHelper.SQLModifyAllOrderDetailStatus, parms)
            Dim NumOfRowsEffected As Integer
            NumOfRowsEffected = cmd.ExecuteNonQuery()
            cmd.Dispose()
            sqlConn.Dispose()
            success = IIf(NumOfRowsEffected > 0, True, False)
            Return success
        End Function

        ''' <summary>
        ''' Deletes in the reverse order of Create, details then master then patient, so no child
        ''' row still references a parent when the parent goes. Returns True only when all three
        ''' deletes succeed and commit.
        ''' </summary>
        Public Function Delete(ByRef dsOrder As OrderDataSet) As Boolean
            Dim orderDataAdapt As SqlDataAdapter
            Dim success As Boolean = False
            Dim sqlConn As New SqlConnection(DataAccessHelper.ConnectionString)

            If (sqlConn.State <> ConnectionState.Open) Then
                sqlConn.Open()
            End If
            Dim sqlTrans As SqlTransaction = sqlConn.BeginTransaction
            Try

                'Delete order detail first
                orderDataAdapt = New SqlDataAdapter

                ' Each deleted detail row passes its OrderId to the statement, so the delete is
                ' keyed by order rather than by detail.
                orderDataAdapt.DeleteCommand = GetOrderDetailDeleteCommandByOrderId(sqlConn)
                orderDataAdapt.DeleteCommand.Transaction = sqlTrans
                Try
                    ' With the adapter's default settings, a delete that affects zero rows raises
                    ' DBConcurrencyException and stops the update at that row.
                    orderDataAdapt.Update(dsOrder, "OrderDetail")
                Catch eCon As DBConcurrencyException
                    ' The row keeps its error, so the check below rolls back.
                End Try

                If dsOrder.HasErrors Then
                    Dim rowerror() As DataRow
                    rowerror = dsOrder.Tables("OrderDetail").GetErrors
                    rowerror(0).ClearErrors()
                    success = False
                Else
                    success = True
                End If

                orderDataAdapt = Nothing

                If success Then
                    'Delete order maser
                    orderDataAdapt = New SqlDataAdapter
                    ' Deleted master rows are sent with their OrderId. This step runs only after
                    ' every detail delete has succeeded.
                    orderDataAdapt.DeleteCommand = GetOrderMasterDeleteCommand(sqlConn)
                    orderDataAdapt.DeleteCommand.Transaction = sqlTrans
                    orderDataAdapt.Update(dsOrder, "OrderMaster")
                    If dsOrder.HasErrors Then
                        Dim rowerror() As DataRow
                        rowerror = dsOrder.Tables("OrderMaster").GetErrors
                        rowerror(0).ClearErrors()
                        success = False
                    Else
                        success = True
                    End If
                    orderDataAdapt = Nothing
                End If

                If success Then
                    'Delete patient
                    orderDataAdapt = New SqlDataAdapter
                    ' The patient goes last, after the orders that reference it are gone within
                    ' the same transaction.
                    orderDataAdapt.DeleteCommand = GetPatientDeleteCommand(sqlConn)
                    orderDataAdapt.DeleteCommand.Transaction = sqlTrans
                    orderDataAdapt.Update(dsOrder, "PatientMaster")
                    If dsOrder.HasErrors Then
                        Dim rowerror() As DataRow
                        rowerror = dsOrder.Tables("PatientMaster").GetErrors
                        rowerror(0).ClearErrors()
                        success = False
                    Else
                        success = True
                    End If


                    orderDataAdapt = Nothing

                End If
                If success Then
                    sqlTrans.Commit()
                    dsOrder.AcceptChanges()
                Else
                    sqlTrans.Rollback()
                    dsOrder.RejectChanges()
                End If
            Catch
                ' A statement that throws rolls the transaction back before the error goes on.
                sqlTrans.Rollback()
                Throw
            Finally
                sqlTrans.Dispose()
                sqlConn.Dispose()
            End Try
            Return success
        End Function

        ''' <summary>
        ''' Loads DrugMaster, PatientMaster, OrderMaster and OrderDetail into a new typed DataSet.
        ''' Parents are loaded before children, so any foreign-key constraint in the DataSet finds
        ''' each child's parent row already there.
        ''' </summary>
        Public Function GetAll() As OrderDataSet
            Dim dsOrder As New OrderDataSet
            Dim sqlDA As SqlDataAdapter
            Dim cmd As SqlCommand
            Dim sqlConn As New SqlConnection(DataAccessHelper.ConnectionString)

            cmd = New SqlCommand
            ' The connection is never opened here. If it is still closed, each Fill opens it and
            ' closes it again around its own query.
            DataAccessHelper.PrepareCommand(sqlConn, cmd, SQLHelper.SQLGetAllDrug)
            sqlDA = New SqlDataAdapter
            sqlDA.SelectCommand = cmd
            sqlDA.Fill(dsOrder, "DrugMaster")
            sqlDA = Nothing

            ' One SqlCommand is reused for all four queries. Clearing its parameters keeps values
            ' from the previous statement off the next one.
            cmd.Parameters.Clear()

            'Fill Patient
            DataAccessHelper.PrepareCommand(sqlConn, cmd, SQLHelper.SQLGetAllPatient)
            sqlDA = New SqlDataAdapter
            sqlDA.SelectCommand = cmd
            sqlDA.Fill(dsOrder, "PatientMaster")
            sqlDA = Nothing

            'Fill Order Master
            DataAccessHelper.PrepareCommand(sqlConn, cmd, SQLHelper.SQLGetAllOrderMaster)
            sqlDA = New SqlDataAdapter
            sqlDA.SelectCommand = cmd
            sqlDA.Fill(dsOrder, "OrderMaster")
            sqlDA = Nothing

            'Fill Order Detail
            DataAccessHelper.PrepareCommand(sqlConn, cmd, SQLHelper.SQLGetAllOrderDetail)
            sqlDA = New SqlDataAdapter
            sqlDA.SelectCommand = cmd
            sqlDA.Fill(dsOrder, "OrderDetail")
            sqlDA = Nothing

            cmd.Dispose()
            sqlConn.Dispose()

            Return dsOrder

        End Function

        ''' <summary>
        ''' Runs the GetOrders stored procedure and returns up to the requested number of rows, as
        ''' the procedure defines that, in the ReadOrder table. Any exception makes it return
        ''' Nothing, so callers must check for Nothing before using the result.
        ''' </summary>
        Public Function GetNewOrderDetailList(ByVal noOfRecords As Integer) As ReadOrderDataSet
            Dim dsReadOrder As New ReadOrderDataSet

            Try
                Dim sqlDA As SqlDataAdapter
                Dim cmd As SqlCommand
                Dim sqlConn As New SqlConnection(DataAccessHelper.ConnectionString)

                If (sqlConn.State <> ConnectionState.Open) Then
                    sqlConn.Open()
                End If

                cmd = New SqlCommand

                ' The name and value constructor infers the SQL type from the Integer argument, so
                ' @noOfOrders is sent as an Int.
                Dim parms As New SqlParameter(NUMBEROFORDERS_PARAM, noOfRecords)

                DataAccessHelper.PrepareCommand(sqlConn, cmd, "GetOrders", CommandType.StoredProcedure, parms)
                sqlDA = New SqlDataAdapter
                sqlDA.SelectCommand = cmd
                sqlDA.Fill(dsReadOrder, "ReadOrder")

                sqlDA.Dispose()
                cmd.Dispose()
                sqlConn.Dispose()

                Return dsReadOrder
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

#End Region

#Region "Private Create Methods"

        ''' <summary>
        ''' Binds only PatientId. The new OrderId comes from the server identity, read back by
        ''' OnRowUpdatedOrderMaster.
        ''' </summary>
        Private Function GetOrderMasterInsertCommand(ByRef sqlConn As SqlConnection) As SqlCommand
            Dim sqlCmd As SqlCommand
            sqlCmd = New SqlCommand(SQLHelper.SQLCreateOrderMaster, sqlConn)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.Parameters.Add("@patId", SqlDbType.BigInt, 0, "PatientId")
            Return sqlCmd
        End Function

        ''' <summary>
        ''' The insert takes PatientId from the row, so the patient key is supplied by the caller
        ''' and not generated. VarChar 20 sends at most 20 characters of each text column.
        ''' </summary>
        Private Function GetPatientInsertCommand(ByRef sqlConn As SqlConnection) As SqlCommand
            Dim sqlCmd As SqlCommand
            sqlCmd = New SqlCommand(SQLHelper.SQLCreatePatient, sqlConn)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.Parameters.Add("@patId", SqlDbType.BigInt, 0, "PatientId")
            sqlCmd.Parameters.Add("@patName", SqlDbType.VarChar, 20, "Name")
            sqlCmd.Parameters.Add("@patInsuranceProvider", SqlDbType.VarChar, 20, "InsuranceProvider")
            sqlCmd.Parameters.Add("@patPhysicianName", SqlDbType.VarChar, 20, "PhysicianName")
            Return sqlCmd
        End Function

        ''' <summary>
        ''' OrderId is bound from the row's current value, which Create has just set to the new
        ''' master id.
        ''' </summary>
        Private Function GetOrderDetailInsertCommand(ByRef sqlConn As SqlConnection) As SqlCommand
            Dim sqlCmd As SqlCommand
            sqlCmd = New SqlCommand(SQLHelper.SQLCreateOrderDetail, sqlConn)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.Parameters.Add(ORDERID_PARAM, SqlDbType.BigInt, 0, "OrderId")
            sqlCmd.Parameters.Add("@drugId", SqlDbType.BigInt, 0, "DrugId")
            sqlCmd.Parameters.Add(QUANTITY_PARAM, SqlDbType.Float, 0, "Quantity")
            Return sqlCmd
        End Function

        Private Function GetBottleMasterInsertCommand(ByRef sqlConn As SqlConnection) As SqlCommand
            Dim sqlCmd As SqlCommand
            sqlCmd = New SqlCommand(SQLHelper.SQLCreateBottleMaster, sqlConn)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.Parameters.Add(DETAILID_PARAM, SqlDbType.BigInt, 0, "DetailId")
            sqlCmd.Parameters.Add(QUANTITYPERBOTTLE_PARAM, SqlDbType.Float, 0, "QuantityinBottle")
            sqlCmd.Parameters.Add(QUANTITY_PARAM, SqlDbType.Float, 0, "TotalQuantity")

            Return sqlCmd
        End Function
#End Region

#Region "Private Modify Methods"

        ''' <summary>
        ''' Binds the same four columns as the insert command, each read from the row's current
        ''' values.
        ''' </summary>
        Private Function GetPatientUpdateCommand(ByRef sqlConn As SqlConnection) As SqlCommand
            Dim sqlCmd As SqlCommand
            sqlCmd = New SqlCommand(SQLHelper.SQLModifyPatient, sqlConn)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.Parameters.Add("@patId", SqlDbType.BigInt, 0, "PatientId")
            sqlCmd.Parameters.Add("@patName", SqlDbType.VarChar, 20, "Name")
            sqlCmd.Parameters.Add("@patInsuranceProvider", SqlDbType.VarChar, 20, "InsuranceProvider")
            sqlCmd.Parameters.Add("@patPhysicianName", SqlDbType.VarChar, 20, "PhysicianName")
            Return sqlCmd
        End Function

        ''' <summary>
        ''' Binds the PatientId and OrderId of each modified master row.
        ''' </summary>
        Private Function GetOrderMasterUpdateCommand(ByRef sqlConn As SqlConnection) As SqlCommand
            Dim sqlCmd As SqlCommand
            sqlCmd = New SqlCommand(SQLHelper.SQLModifyOrderMaster, sqlConn)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.Parameters.Add("@patId", SqlDbType.BigInt, 0, "PatientId")
            sqlCmd.Parameters.Add(ORDERID_PARAM, SqlDbType.BigInt, 0, "OrderId")
            Return sqlCmd
        End Function

        ''' <summary>
        ''' Status is sent as Char(1) here, while the single-row status overload sends it as VarChar
        ''' of the same length.
        ''' </summary>
        Private Function GetOrderDetailUpdateCommand(ByRef sqlConn As SqlConnection) As SqlCommand
            Dim sqlCmd As SqlCommand
            sqlCmd = New SqlCommand(SQLHelper.SQLModifyOrderDetail, sqlConn)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.Parameters.Add("@drugId", SqlDbType.BigInt, 0, "DrugId")
            sqlCmd.Parameters.Add(QUANTITY_PARAM, SqlDbType.Float, 0, "Quantity")
            sqlCmd.Parameters.Add(DETAILID_PARAM, SqlDbType.BigInt, 0, "DetailId")
            sqlCmd.Parameters.Add(STATUS_PARAM, SqlDbType.Char, 1, "Status")

            Return sqlCmd
        End Function

        ''' <summary>
        ''' Binds only DetailId and Status, so other edited columns of a row are not written by this
        ''' command.
        ''' </summary>
        Private Function GetOrderDetailStatusUpdateCommand(ByRef sqlConn As SqlConnection) As SqlCommand
            Dim sqlCmd As SqlCommand
            sqlCmd = New SqlCommand(SQLHelper.SQLModifyOrderDetailStatus, sqlConn)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.Parameters.Add(DETAILID_PARAM, SqlDbType.BigInt, 0, "DetailId")
            sqlCmd.Parameters.Add(STATUS_PARAM, SqlDbType.Char, 1, "Status")

            Return sqlCmd
        End Function


#End Region

#Region "Private Delete Methods"

        ''' <summary>
        ''' Each delete command binds only its key column, read from the deleted row.
        ''' </summary>
        Private Function GetPatientDeleteCommand(ByRef sqlConn As SqlConnection) As SqlCommand
            Dim sqlCmd As SqlCommand
            sqlCmd = New SqlCommand(SQLHelper.SQLDeletePatient, sqlConn)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.Parameters.Add("@patId", SqlDbType.BigInt, 0, "PatientId")
            Return sqlCmd
        End Function

        Private Function GetOrderMasterDeleteCommand(ByRef sqlConn As SqlConnection) As SqlCommand
            Dim sqlCmd As SqlCommand
            sqlCmd = New SqlCommand(SQLHelper.SQLDeleteOrderMaster, sqlConn)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.Parameters.Add(ORDERID_PARAM, SqlDbType.BigInt, 0, "OrderId")
            Return sqlCmd
        End Function

        ''' <summary>
        ''' Used by Modify to remove individual detail rows.
        ''' </summary>
        Private Function GetOrderDetailDeleteCommandByDetailId(ByRef sqlConn As SqlConnection) As SqlCommand
            Dim sqlCmd As SqlCommand
            sqlCmd = New SqlCommand(SQLHelper.SQLDeleteOrderDetailByDetailId, sqlConn)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.Parameters.Add(DETAILID_PARAM, SqlDbType.BigInt, 0, "DetailId")
            Return sqlCmd
        End Function

        ''' <summary>
        ''' Used by Delete, where details are removed by their order's id.
        ''' </summary>
        Private Function GetOrderDetailDeleteCommandByOrderId(ByRef sqlConn As SqlConnection) As SqlCommand
            Dim sqlCmd As SqlCommand
            sqlCmd = New SqlCommand(SQLHelper.SQLDeleteOrderDetailByOrderId, sqlConn)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.Parameters.Add(ORDERID_PARAM, SqlDbType.BigInt, 0, "OrderId")
            Return sqlCmd
        End Function

#End Region

#Region "Asyn Call Back"

        ''' <summary>
        ''' These instance fields carry the ids read back during one Create call from one step to
        ''' the next, so calls running on the same instance share them.
        ''' </summary>
        Dim valOrderId As Long
        Dim valDetailId As Long
        Shared detailIdBeforUpdt(2) As Long
        Shared detailIdAfterUpdt(2) As Long
        Shared detailRowPos As Integer = 0

        Protected Shared Sub OnRowUpdatedOrderMaster(ByVal sender As Object, ByVal e As SqlRowUpdatedEventArgs)
            Dim sqlcmd As New SqlCommand("SELECT @@IDENTITY", e.Command.Connection)
            sqlcmd.Transaction = e.Command.Transaction
            e.Row("OrderId") = sqlcmd.ExecuteScalar()
            ' Marks the row Unchanged as soon as its OrderId is written.
            e.Row.AcceptChanges()

        End Sub

        ''' <summary>
        ''' Column 0 is read as the detail id. A value of zero or below, for example -1 on a new
        ''' row, gets the server identity, while an updated row with DetailId 57 is left alone.
        ''' RowUpdated also fires for deletes, and reading a deleted row's value would throw, so
        ''' deleted rows are skipped.
        ''' </summary>
        Protected Shared Sub OnRowUpdatedOrderDetail(ByVal sender As Object, ByVal e As SqlRowUpdatedEventArgs)

            Dim sqlcmd As New SqlCommand("SELECT @@IDENTITY", e.Command.Connection)
            sqlcmd.Transaction = e.Command.Transaction

            If e.Row.RowState <> DataRowState.Deleted Then
                If Convert.ToInt64(e.Row(0)) <= 0 Then
                    ' BeginEdit opens an edit that AcceptChanges ends, leaving the row Unchanged
                    ' with its new id.
                    e.Row.BeginEdit()
                    e.Row("DetailId") = sqlcmd.ExecuteScalar()
                    e.Row.AcceptChanges()
                End If
            End If

        End Sub
        ''' <summary>
        ''' Follows the same pattern as the detail handler for BottleId, again testing column 0 for
        ''' a value of zero or below.
        ''' </summary>
        Protected Shared Sub OnRowUpdatedBottle(ByVal sender As Object, ByVal e As SqlRowUpdatedEventArgs)
            Dim sqlcmd As New SqlCommand("SELECT @@IDENTITY", e.Command.Connection)
            sqlcmd.Transaction = e.Command.Transaction
            If e.Row.RowState <> DataRowState.Deleted Then
                If Convert.ToInt64(e.Row(0)) <= 0 Then
                    e.Row("BottleId") = sqlcmd.ExecuteScalar()
                    e.Row.AcceptChanges()
                End If
            End If

        End Sub

#End Region


#Region "Constructor"

        ''' <summary>
        ''' The class keeps no state beyond the id fields, so the constructor only calls the base
        ''' constructor.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

#End Region

    End Class


End Namespace
