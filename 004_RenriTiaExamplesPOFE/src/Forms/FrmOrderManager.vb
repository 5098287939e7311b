' Shows drug orders grouped by line status in four grids and keeps those grids current on a timer.
' The source order data set is read through OrderDA. For each status group, CreateDataSet builds a
' fresh three-table set of orders, drug lines and bottles. A FillDataSet overload then fills that
' set and splits each line's quantity into bottles. On load, each working set is copied into the
' matching *Act set that its grid binds to. On each Timer1 tick the working sets are rebuilt, and
' a group is copied and rebound only when CheckNewRow sees its order or line count change.
Namespace Forms
Public Class FrmOrderManager

    Private Const NOREC_MSG As String = "There are no records"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "Variable Declaration"

    Private viewType As Integer
    ''' <summary>
    ''' Source data reloaded by PopulateData. FillDataSet reads its OrderMaster, PatientMaster,
    ''' OrderDetail and DrugMaster tables. Its Rows.Find calls need PatientMaster keyed on patient
    ''' id and DrugMaster keyed on drug id.
    ''' </summary>
    Private dsOrder As POFEEntity.OrderDataSet
    Private aValueListInQueue, aValueListNew, aValueListProcessing, aValueListProcessed As Infragistics.Win.ValueList

    ''' <summary>
    ''' Working sets, rebuilt from dsOrder by the InitializerOrder methods on load and on every
    ''' tick. DataBind never binds them to a grid; it binds the *Act copies.
    ''' </summary>
    Private dsInQueue As DataSet
    Private dsNew As DataSet
    Private dsProcessing As DataSet
    Private dsProcessed As DataSet


    ''' <summary>
    ''' Snapshots bound to the grids. Each is replaced with a Copy of its working set on load, and
    ''' afterwards only when CheckNewRow reports a count change, so the grids are not rebound on
    ''' every tick.
    ''' </summary>
    Private dsInQueueAct As DataSet
    Private dsNewAct As DataSet
    Private dsProcessingAct As DataSet
    Private dsProcessedAct As DataSet

    ''' <summary>
    ''' Column names of the display tables. DISPENSER_FIELD is also used to read the source
    ''' DrugMaster row, so it must match that source column's name as well.
    ''' </summary>
    Private Const ORDERID_FIELD As String = "Order Id"
    Private Const PATIENTID_FIELD As String = "Patient Id"
    Private Const PATIENTNAME_FIELD As String = "Patient Name"
    Private Const PHYSICIANNAME_FIELD As String = "Physician's Name"
    Private Const INSURANCEPROVIDER_FIELD As String = "Insurance Provider"
    Private Const DRUGSL_FIELD As String = "Drug Sl"
    Private Const DRUGID_FIELD As String = "Drug Id"
    Private Const DRUGNAME_FIELD As String = "Drug Name"
    Private Const QUANTITY_FIELD As String = "Quantity"
    Private Const INTAKEINS_FIELD As String = "Intake Instructions"
    Private Const DISPENSER_FIELD As String = "Dispenser"
    Private Const STATUS_FIELD As String = "Order Status"
    Private Const MAXPERBOTTLE_FIELD As String = "Quantity/Bottle"
    Private Const NUMBEROFBOTTLES_FIELD As String = "NoOfBottles"
    Private Const BOTTLETABLE_NAME As String = "Bottle"
    Private Const BOTTLESLNO_FIELD As String = "Bottle No."
    Private Const QUANTITYINBOTTLE_FIELD As String = "Quantity"

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Reloads dsOrder from OrderDA.GetAll. Every FillDataSet call reads from this set, so it must
    ''' run before the InitializerOrder methods.
    ''' </summary>
    Private Sub PopulateData()
        dsOrder = New POFEEntity.OrderDataSet
        dsOrder = New DataAccess.OrderDA().GetAll
    End Sub

    ''' <summary>
    ''' Builds the empty three-level display set. Because ds is ByRef, the caller's field is
    ''' replaced by a new DataSet on every call, which drops any earlier rows. OrderMaster is keyed
    ''' on order id and DrugMaster on the per-set serial Drug Sl. The two relations link each order
    ''' to its lines and each line to its bottles. Adding a relation also adds a foreign-key
    ''' constraint by default, so a child row can only be added after its parent row exists.
    ''' </summary>
    Private Sub CreateDataSet(ByRef ds As DataSet)
        ds = New DataSet
        Dim dcArr(0) As DataColumn

        Dim dtOrderMaster As New DataTable("OrderMaster")
        Dim dcCollection As DataColumnCollection = dtOrderMaster.Columns
        dtOrderMaster.Columns.Add(ORDERID_FIELD, Type.GetType("System.Int64"))
        dtOrderMaster.Columns.Add(PATIENTID_FIELD, Type.GetType("System.Int64"))
        dtOrderMaster.Columns.Add(PATIENTNAME_FIELD, Type.GetType("System.String"))
        dtOrderMaster.Columns.Add(PHYSICIANNAME_FIELD, Type.GetType("System.String"))
        dtOrderMaster.Columns.Add(INSURANCEPROVIDER_FIELD, Type.GetType("System.String"))

        dcArr(0) = dtOrderMaster.Columns(ORDERID_FIELD)

        dtOrderMaster.PrimaryKey = dcArr
        ds.Tables.Add(dtOrderMaster)


        Dim dtDrugMaster As New DataTable("DrugMaster")
        dcCollection = dtDrugMaster.Columns
        dtDrugMaster.Columns.Add(DRUGSL_FIELD, Type.GetType("System.Int64"))
        dtDrugMaster.Columns.Add(DRUGID_FIELD, Type.GetType("System.Int64"))
        dtDrugMaster.Columns.Add(ORDERID_FIELD, Type.GetType("System.Int64"))
        dtDrugMaster.Columns.Add(DRUGNAME_FIELD, Type.GetType("System.String"))
        ' Stored as text; FillDataSet converts it back to Single when it works out the bottle
        ' count.
        dtDrugMaster.Columns.Add(MAXPERBOTTLE_FIELD, Type.GetType("System.String"))
        dtDrugMaster.Columns.Add(QUANTITY_FIELD, Type.GetType("System.Single"))
        dtDrugMaster.Columns.Add(INTAKEINS_FIELD, Type.GetType("System.String"))
        dtDrugMaster.Columns.Add(DISPENSER_FIELD, Type.GetType("System.String"))
        dtDrugMaster.Columns.Add(STATUS_FIELD, Type.GetType("System.String"))

        dcArr = New DataColumn(0) {}
        dcArr(0) = dtDrugMaster.Columns(DRUGSL_FIELD)

        dtDrugMaster.PrimaryKey = dcArr
        ds.Tables.Add(dtDrugMaster)


        ' Bottle rows have no key of their own; they are tied to their line only through Drug Sl.
        Dim dtBottleMaster As New DataTable(BOTTLETABLE_NAME)
        dcCollection = dtDrugMaster.Columns
        dtBottleMaster.Columns.Add(DRUGSL_FIELD, Type.GetType("System.Int64"))
        dtBottleMaster.Columns.Add(BOTTLESLNO_FIELD, Type.GetType("System.Int64"))
        dtBottleMaster.Columns.Add(DRUGID_FIELD, Type.GetType("System.Int64"))
        dtBottleMaster.Columns.Add(QUANTITY_FIELD, Type.GetType("System.Single"))
        ds.Tables.Add(dtBottleMaster)

        ds.Relations.Add("Order_Drug_Rel", ds.Tables("OrderMaster").Columns(ORDERID_FIELD), ds.Tables("DrugMaster").Columns(ORDERID_FIELD))
        ds.Relations.Add("Drug_Bottle_Rel", ds.Tables("DrugMaster").Columns(DRUGSL_FIELD), ds.Tables(BOTTLETABLE_NAME).Columns(DRUGSL_FIELD))
    End Sub
    ''' <summary>
    ''' Fills ds, which CreateDataSet must have built, with the orders that have at least one detail
    ''' line whose Status code equals status. Each order row is added first so that its lines can
    ''' satisfy the relation, and it is deleted afterwards if no line matched. Since that row was
    ''' only added, Delete removes it from the table, so Rows.Count counts only orders that kept
    ''' lines.
    ''' </summary>
    Private Sub FillDataSet(ByRef ds As DataSet, ByVal status As String)
        ' Serial for line rows, counted across all orders in this call. Drug Sl therefore starts
        ' at 1 and is unique within ds, as the DrugMaster key requires.
        Dim drgsl As Integer = 0
        Dim newrowOrder, newrowDrug, newrowBottle As DataRow
        Dim oldRowOrder, oldRowDrug, oldRowPatient, oldRowBottle As DataRow
        Dim matchedLines As Integer
        Dim lngMaxQty As Single
        Dim sglRem, sglMaxQty As Single
        Dim intNumOfBottle As Integer
        Dim bottleNo As Integer
        Dim vStatus As String

        ' Maps the one-letter status code to the text shown in the Order Status column; B and C
        ' both read as Processing.
        Select Case status
            Case "A"
                vStatus = "New"
            Case "B"
                vStatus = "Processing"
            Case "C"
                vStatus = "Processing"
            Case "Q"
                vStatus = "In Queue"
            Case "V"
                vStatus = "Processed"
            Case "E"
                vStatus = "Error"
        End Select

        For Each oldRowOrder In dsOrder.Tables("OrderMaster").Rows
            newrowOrder = ds.Tables(0).NewRow
            newrowOrder(0) = oldRowOrder("OrderId")
            newrowOrder(1) = oldRowOrder("PatientId")

            ' Find returns Nothing when the patient id has no row, and the next line would then
            ' throw.
            oldRowPatient = dsOrder.Tables("PatientMaster").Rows.Find(newrowOrder(1))
            newrowOrder(2) = oldRowPatient("Name")
            newrowOrder(3) = oldRowPatient("PhysicianName")
            newrowOrder(4) = oldRowPatient("InsuranceProvider")
            ds.Tables(0).Rows.Add(newrowOrder)
            matchedLines = 0
            ' Scans every detail row for each order, so the work grows with the number of orders
            ' times the number of detail rows.
            For Each oldRowDrug In dsOrder.Tables("OrderDetail").Rows
                If oldRowDrug("OrderId") = oldRowOrder("OrderId") Then
                    If oldRowDrug("Status").ToString = status Then
                        matchedLines = matchedLines + 1
                        drgsl = drgsl + 1
                        newrowDrug = ds.Tables(1).NewRow
                        newrowDrug(DRUGSL_FIELD) = drgsl
                        newrowDrug(DRUGID_FIELD) = oldRowDrug("DrugId")
                        newrowDrug(ORDERID_FIELD) = oldRowDrug("OrderId")
                        ' Despite the variable name, this is the drug record that supplies the
                        ' name, intake instructions, dispenser and bottle size.
                        oldRowBottle = dsOrder.Tables("DrugMaster").Rows.Find(newrowDrug(DRUGID_FIELD))
                        newrowDrug(DRUGNAME_FIELD) = oldRowBottle("DrugName")
                        newrowDrug(QUANTITY_FIELD) = oldRowDrug("Quantity")
                        newrowDrug(INTAKEINS_FIELD) = oldRowBottle("IntakeInstr")
                        newrowDrug(DISPENSER_FIELD) = oldRowBottle(DISPENSER_FIELD)
                        newrowDrug(STATUS_FIELD) = vStatus
                        newrowDrug(MAXPERBOTTLE_FIELD) = oldRowBottle("MaxQtyPerBottle")

                        ' Bottle split: the quotient of quantity by max per bottle, plus one when
                        ' a remainder is left. For quantity 25 and max 10, Mod gives 5 and
                        ' Fix(2.5) gives 2, so 3 bottles. For 20 and 10 there is no remainder, so
                        ' 2 bottles. A quantity of 0 gives no bottles.
                        lngMaxQty = newrowDrug(QUANTITY_FIELD)
                        intNumOfBottle = 0
                        sglMaxQty = newrowDrug(MAXPERBOTTLE_FIELD)
                        sglRem = lngMaxQty Mod sglMaxQty
                        intNumOfBottle = CInt(Fix(lngMaxQty / sglMaxQty))

                        If sglRem <> 0 Then
                            intNumOfBottle += 1
                        End If
                        ' The line row is added before its bottles so that the Drug_Bottle_Rel
                        ' constraint finds the parent.
                        ds.Tables(1).Rows.Add(newrowDrug)

                        For bottleNo = 1 To intNumOfBottle
                            newrowBottle = ds.Tables(BOTTLETABLE_NAME).NewRow
                            newrowBottle(DRUGSL_FIELD) = newrowDrug(DRUGSL_FIELD)
                            newrowBottle(BOTTLESLNO_FIELD) = bottleNo
                            newrowBottle(DRUGID_FIELD) = newrowDrug(DRUGID_FIELD)
                            ' Every bottle holds the maximum except the last, which holds the
                            ' remainder when there is one; the 25/10 case yields 10, 10 and 5.
                            If bottleNo = intNumOfBottle Then
                                If sglRem <> 0 Then
                                    newrowBottle(QUANTITY_FIELD) = sglRem
                                Else
                                    newrowBottle(QUANTITY_FIELD) = sglMaxQty
                                End If
                            Else
                                newrowBottle(QUANTITY_FIELD) = sglMaxQty
                            End If
                            ds.Tables(BOTTLETABLE_NAME).Rows.Add(newrowBottle)
                        Next
                    End If
                End If
            Next
            If matchedLines = 0 Then
                newrowOrder.Delete()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Works like the single-code overload, but a line matches when its Status equals any code in
    ''' status. Its Order Status text comes from the code at the same index.
    ''' </summary>
    Private Sub FillDataSet(ByRef ds As DataSet, ByVal status() As String)
        Dim drgsl As Integer = 0
        Dim newrowOrder, newrowDrug, newrowBottle As DataRow
        Dim oldRowOrder, oldRowDrug, oldRowPatient, oldRowBottle As DataRow
        Dim i, k As Integer
        Dim lngMaxQty As Single
        Dim sglRem, sglMaxQty As Single
        Dim intNumOfBottle As Integer
        Dim bottleNo As Integer
        ' Parallel to status: vStatus(k) is the display text for status(k).
        Dim vStatus(status.Length - 1) As String
        Dim matchedLines As Integer

        For k = 0 To status.Length - 1
            Select Case status(k)
                Case "A"
                    vStatus(k) = "New"
                Case "B"
                    vStatus(k) = "Processing"
                Case "C"
                    vStatus(k) = "Processing"
                Case "Q"
                    vStatus(k) = "In Queue"
                Case "V"
                    vStatus(k) = "Processed"
                Case "E"
                    vStatus(k) = "Error"
            End Select
        Next

        For Each oldRowOrder In dsOrder.Tables("OrderMaster").Rows
            newrowOrder = ds.Tables(0).NewRow
            newrowOrder(0) = oldRowOrder("OrderId")
            newrowOrder(1) = oldRowOrder("PatientId")

            oldRowPatient = dsOrder.Tables("PatientMaster").Rows.Find(newrowOrder(1))
            newrowOrder(2) = oldRowPatient("Name")
            newrowOrder(3) = oldRowPatient("PhysicianName")
            newrowOrder(4) = oldRowPatient("InsuranceProvider")
            ds.Tables(0).Rows.Add(newrowOrder)
            matchedLines = 0
            For Each oldRowDrug In dsOrder.Tables("OrderDetail").Rows
                If oldRowDrug("OrderId") = oldRowOrder("OrderId") Then
                    ' Codes are tried in array order. Exit For after the first match keeps a line
                    ' from being added twice when the array repeats a code.
                    For i = 0 To status.Length - 1
                        If oldRowDrug("Status").ToString = status(i) Then
                            matchedLines = matchedLines + 1
                            drgsl = drgsl + 1
                            newrowDrug = ds.Tables(1).NewRow
                            newrowDrug(DRUGSL_FIELD) = drgsl
                            newrowDrug(DRUGID_FIELD) = oldRowDrug("DrugId")
                            newrowDrug(ORDERID_FIELD) = oldRowDrug("OrderId")
                            oldRowBottle = dsOrder.Tables("DrugMaster").Rows.Find(newrowDrug(DRUGID_FIELD))
                            newrowDrug(DRUGNAME_FIELD) = oldRowBottle("DrugName")
                            newrowDrug(QUANTITY_FIELD) = oldRowDrug("Quantity")
                            newrowDrug(INTAKEINS_FIELD) = oldRowBottle("IntakeInstr")
                            newrowDrug(DISPENSER_FIELD) = oldRowBottle(DISPENSER_FIELD)
                            newrowDrug(STATUS_FIELD) = vStatus(i)
                            newrowDrug(MAXPERBOTTLE_FIELD) = oldRowBottle("MaxQtyPerBottle")


                            lngMaxQty = newrowDrug(QUANTITY_FIELD)
                            intNumOfBottle = 0
                            sglMaxQty = newrowDrug(MAXPERBOTTLE_FIELD)
                            sglRem = lngMaxQty Mod sglMaxQty
                            intNumOfBottle = CInt(Fix(lngMaxQty / sglMaxQty))

                            If sglRem <> 0 Then
                                intNumOfBottle += 1
                            End If
                            ds.Tables(1).Rows.Add(newrowDrug)

                            For bottleNo = 1 To intNumOfBottle
                                newrowBottle = ds.Tables(BOTTLETABLE_NAME).NewRow
                                newrowBottle(DRUGSL_FIELD) = newrowDrug(DRUGSL_FIELD)
                                newrowBottle(BOTTLESLNO_FIELD) = bottleNo
                                newrowBottle(DRUGID_FIELD) = newrowDrug(DRUGID_FIELD)
                                If bottleNo = intNumOfBottle Then
                                    If sglRem <> 0 Then
                                        newrowBottle(QUANTITY_FIELD) = sglRem
                                    Else
                                        newrowBottle(QUANTITY_FIELD) = sglMaxQty
                                    End If
                                Else
                                    newrowBottle(QUANTITY_FIELD) = sglMaxQty
                                End If
                                ds.Tables(BOTTLETABLE_NAME).Rows.Add(newrowBottle)
                            Next
                            Exit For
                        End If
                    Next
                End If
            Next
            If matchedLines = 0 Then
                newrowOrder.Delete()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds dsNew from code A. It shows the label instead of the grid when no order kept a
    ''' line.
    ''' </summary>
    Private Sub InitializerOrderNew()
        CreateDataSet(dsNew)
        FillDataSet(dsNew, "A")
        If dsNew.Tables(0).Rows.Count = 0 Then
            udgNew.Visible = False
            lblNew.Visible = True
        Else
            udgNew.Visible = True
            lblNew.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for code Q. Visibility follows the working set, even on ticks where the bound
    ''' copy is not refreshed.
    ''' </summary>
    Private Sub InitializerOrderInQueue()
        CreateDataSet(dsInQueue)
        FillDataSet(dsInQueue, "Q")
        If dsInQueue.Tables(0).Rows.Count = 0 Then
            udgInQueue.Visible = False
            lblInQueue.Visible = True
        Else
            udgInQueue.Visible = True
            lblInQueue.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Codes B and C both land in the processing group through the array overload.
    ''' </summary>
    Private Sub InitializerOrderProcessing()
        CreateDataSet(dsProcessing)
        Dim s() As String = New String() {"B", "C"}
        FillDataSet(dsProcessing, s)
        If dsProcessing.Tables(0).Rows.Count = 0 Then
            udgProcessing.Visible = False
            lblProcessing.Visible = True
        Else
            udgProcessing.Visible = True
            lblProcessing.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Codes V and E share this group; each line's Order Status tells Processed apart from Error.
    ''' </summary>
    Private Sub InitializerOrderProcessed()
        CreateDataSet(dsProcessed)
        Dim s() As String = New String() {"V", "E"}
        FillDataSet(dsProcessed, s)
        If dsProcessed.Tables(0).Rows.Count = 0 Then
            udgProcessed.Visible = False
            lblProcessed.Visible = True
        Else
            udgProcessed.Visible = True
            lblProcessed.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Binds each grid to the first table (OrderMaster) of its snapshot. It reads the *Act fields,
    ''' so they must be assigned before it runs.
    ''' </summary>
    Private Sub DataBind()
        udgInQueue.SetDataBinding(dsInQueueAct, dsInQueueAct.Tables(0).TableName)
        udgNew.SetDataBinding(dsNewAct, dsNewAct.Tables(0).TableName)
        udgProcessed.SetDataBinding(dsProcessedAct, dsProcessedAct.Tables(0).TableName)
        udgProcessing.SetDataBinding(dsProcessingAct, dsProcessingAct.Tables(0).TableName)

    End Sub


#End Region

#Region "Event handlers"


    ''' <summary>
    ''' Order matters: dsOrder must be loaded before the initializers read it, and the snapshots
    ''' must exist before DataBind uses them.
    ''' </summary>
    Private Sub FrmOrderManager_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PopulateData()

        InitializerOrderInQueue()
        InitializerOrderNew()
        InitializerOrderProcessed()
        InitializerOrderProcessing()

        ' Copy takes both structure and rows, so later rebuilds of the working sets leave the
        ' bound snapshots untouched.
        dsInQueueAct = dsInQueue.Copy()
        dsNewAct = dsNew.Copy()
        dsProcessedAct = dsProcessed.Copy()
        dsProcessingAct = dsProcessing.Copy()

        DataBind()
        ' Each grid layout gets a value list keyed by its bound table's name, which is OrderMaster
        ' for all four.
        aValueListNew = udgNew.DisplayLayout.ValueLists.Add(dsNewAct.Tables(0).TableName)
        aValueListInQueue = udgInQueue.DisplayLayout.ValueLists.Add(dsInQueueAct.Tables(0).TableName)
        aValueListProcessed = udgProcessed.DisplayLayout.ValueLists.Add(dsProcessedAct.Tables(0).TableName)
        aValueListProcessing = udgProcessing.DisplayLayout.ValueLists.Add(dsProcessingAct.Tables(0).TableName)


    End Sub

    ''' <summary>
    ''' Hides rather than closes, so the form keeps its data sets and can be shown again.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Polls the source: it reloads dsOrder, rebuilds all four working sets and replaces each
    ''' snapshot whose counts changed. DataBind runs at most once per tick, and only if some
    ''' snapshot was replaced.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim bRetVal As Boolean = False

        PopulateData()

        InitializerOrderInQueue()
        InitializerOrderNew()
        InitializerOrderProcessed()
        InitializerOrderProcessing()


        If CheckNewRow(dsInQueue, dsInQueueAct) Then
            dsInQueueAct = dsInQueue.Copy()
            bRetVal = True
        End If

        If CheckNewRow(dsNew, dsNewAct) Then
            dsNewAct = dsNew.Copy()
            bRetVal = True
        End If

        If CheckNewRow(dsProcessed, dsProcessedAct) Then
            dsProcessedAct = dsProcessed.Copy()
            bRetVal = True
        End If

        If CheckNewRow(dsProcessing, dsProcessingAct) Then
            dsProcessingAct = dsProcessing.Copy()
            bRetVal = True
        End If

        If bRetVal = True Then
            DataBind()
        End If
    End Sub

    ''' <summary>
    ''' Reports a change when either the order count or the line count differs between the fresh set
    ''' and the bound snapshot. Bottle rows and field values are not compared, so a change that
    ''' keeps both counts equal, such as a new quantity, is not picked up. For example, 3 orders
    ''' with 5 lines against 3 orders with 4 lines returns True.
    ''' </summary>
    Private Function CheckNewRow(ByVal newDataSet As DataSet, ByVal oldDataSet As DataSet)
        Dim rCount As Integer = newDataSet.Tables(0).Rows.Count
        Dim drCount As Integer = newDataSet.Tables(1).Rows.Count

        Dim rCountAct As Integer = oldDataSet.Tables(0).Rows.Count
        Dim drCountAct As Integer = oldDataSet.Tables(1).Rows.Count

        If (rCount = rCountAct And drCount = drCountAct) Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub udgInQueue_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles udgInQueue.InitializeLayout

    End Sub

#End Region

End Class
End Namespace
