Imports RenriTia.Examples.POFE.Forms

''' <summary>004's data jobs from its main window, against the SQL Server stand-in.</summary>
Public Class CatalogAndOrderTests
    Inherits POFEWindow

    ''' <summary>
    ''' A drug cannot be deleted while OrderDetail rows refer to it; once those lines are removed,
    ''' the same delete succeeds.
    ''' </summary>
    <Fact>
    Public Sub ADrugIsCreatedUpdatedAndDeletedButNotWhileItHasOrders()
        Dim name As String = Unique("Dr")
        Assert.Equal("Drug Created Successfully", NewDrug(name, "A", "10"))
        ' Kept as text because SelectItem matches the list view's first column; later queries pass
        ' CLng(id) to the numeric column.
        Dim id As String = Scalar("SELECT DrugId FROM DrugMaster WHERE DrugName = @p0", name).ToString()
        Dim form As Form = Menu("mnuDrugCatalog")
        SelectItem(form, "lvwTradeItem", id)
        ' NewDrug picked March as the expiry month, so selecting the drug must load that name back
        ' into the month combo.
        Assert.Equal("March", Field(form, "cboExpDateMon").Text)
        Field(form, "txtDrugStrength").Text = "500 mg"
        Click(form, "cmdModify")
        Assert.Equal("Drug Modified Successfully", boxes.Last)
        Assert.Equal("500 mg", Scalar("SELECT DrugStrength FROM DrugMaster WHERE DrugId = @p0", CLng(id)))

        ' An empty prefix leaves digits only, which OrderOf needs, since it converts the patient
        ' id with CLng.
        Dim patient As String = Unique("")
        NewOrder(patient, name, "5")
        form = Menu("mnuDrugCatalog")
        SelectItem(form, "lvwTradeItem", id)
        Click(form, "cmdDelete")
        Assert.Equal("Deletion Failed" & vbCrLf & "There may be orders for this drug", boxes.Last)

        ' Only the order's lines are deleted and its OrderMaster row stays, so the refusal seen
        ' before came from the lines.
        Scalar("DELETE FROM OrderDetail WHERE OrderId = @p0", OrderOf(patient))
        form = Menu("mnuDrugCatalog")
        SelectItem(form, "lvwTradeItem", id)
        Click(form, "cmdDelete")
        Assert.Equal("Drug Deleted Successfully", boxes.Last)
        Assert.Null(Scalar("SELECT DrugId FROM DrugMaster WHERE DrugId = @p0", CLng(id)))
    End Sub

    ''' <summary>
    ''' Order Entry is left open as an MDI child while a drug is saved; the check is that no box
    ''' starting with lowercase "operation Failed" appears.
    ''' </summary>
    <Fact>
    Public Sub SavingADrugWithNoOrderSelectedReportsSuccess()
        Menu("mnuOrderEntry")
        Assert.Equal("Drug Created Successfully", NewDrug(Unique("Dr"), "B", "10"))
        Assert.DoesNotContain(boxes.Texts, Function(t) t.StartsWith("operation Failed"))
    End Sub

    ''' <summary>
    ''' One order is rewritten four times: it grows from one line to three, then shrinks to a single
    ''' line of a different drug.
    ''' </summary>
    <Fact>
    Public Sub AnOrderIsCreatedUpdatedWithMoreThenFewerDrugsAndDeleted()
        Dim first As String = Unique("Dr1"), second As String = Unique("Dr2"), third As String = Unique("Dr3")
        NewDrug(first, "A", "10")
        NewDrug(second, "A", "10")
        NewDrug(third, "B", "10")
        Dim patient As String = Unique("")
        Assert.Equal("New Order Created", NewOrder(patient, first, "5"))
        Dim order As Long = OrderOf(patient)
        Assert.Equal(first & ":5", Lines(order))

        ' This is the Order Entry window that NewOrder left active, reused for every modification
        ' below.
        Dim form As Form = Main.ActiveMdiChild
        For Each drugs As String() In {New String() {first, "6"}, New String() {first, "6", second, "2"}, _
                                       New String() {first, "6", second, "2", third, "1"}, New String() {third, "4"}}
            SelectItem(form, "lvwOrderDetail", order.ToString())
            SetDrugs(form, drugs)
            Click(form, "cmdModify")
            Assert.Equal("Order Modifed", boxes.Last)
            ' The pairs are rebuilt in DetailId order: {first, "6", second, "2"} must read
            ' "first:6 second:2".
            Assert.Equal(String.Join(" ", Enumerable.Range(0, drugs.Length \ 2).Select(Function(i) drugs(2 * i) & ":" & drugs(2 * i + 1))), Lines(order))
        Next

        SelectItem(form, "lvwOrderDetail", order.ToString())
        Click(form, "cmdDelete")
        Assert.Equal("Order Deleted", boxes.Last)
        Assert.Null(Scalar("SELECT OrderId FROM OrderMaster WHERE OrderId = @p0", order))
    End Sub

    ''' <summary>
    ''' One of the order's lines is removed behind the open window; the delete must then fail and
    ''' leave the order and its other line in place.
    ''' </summary>
    <Fact>
    Public Sub AnOrderWhoseLineIsAlreadyGoneIsNotDeleted()
        Dim first As String = Unique("Dr1"), second As String = Unique("Dr2")
        NewDrug(first, "A", "10")
        NewDrug(second, "A", "10")
        Dim patient As String = Unique("")
        Assert.Equal("New Order Created", NewOrder(patient, first, "5", second, "2"))
        Dim order As Long = OrderOf(patient)
        Dim form As Form = Main.ActiveMdiChild
        SelectItem(form, "lvwOrderDetail", order.ToString())
        Scalar("DELETE FROM OrderDetail WHERE OrderId = @p0 AND Quantity = 5", order)
        Click(form, "cmdDelete")
        Assert.Equal("Order Delete Failed", boxes.Last)
        Assert.Equal(order, CLng(Scalar("SELECT OrderId FROM OrderMaster WHERE OrderId = @p0", order)))
        Assert.Equal(second & ":2", Lines(order))
    End Sub

    <Fact>
    Public Sub AnOrderWithoutPatientIdIsRefused()
        Dim drug As String = Unique("Dr")
        NewDrug(drug, "A", "10")
        ' An empty patient id is refused; this message starts with a capital O, unlike the text
        ' checked at 577.
        Assert.StartsWith("Operation Failed", NewOrder("", drug, "5"))
    End Sub

    ''' <summary>
    ''' Status 'B' shows the line as Processing and 'V' as Processed; the board's grids are re-read
    ''' from their DataSource each time.
    ''' </summary>
    <Fact>
    Public Sub TheOrderBoardShowsTheLinesByStatusAndFollowsChanges()
        Dim drug As String = Unique("Dr")
        NewDrug(drug, "A", "10")
        Dim patient As String = Unique("")
        NewOrder(patient, drug, "25")
        Dim order As Long = OrderOf(patient)
        Scalar("UPDATE OrderDetail SET Status = 'B' WHERE OrderId = @p0", order)
        Dim board As Form = Menu("mnuOrderManager")
        Dim processing As DataSet = CType(Field(board, "udgProcessing"), DataGrid).DataSource
        ' The board names its line table DrugMaster and its columns "Order Id" and "Order Status".
        Dim line As DataRow = processing.Tables("DrugMaster").Rows.Cast(Of DataRow)().Single(Function(r) CLng(r("Order Id")) = order)
        Assert.Equal("Processing", line("Order Status"))
        ' 25 in bottles of 10: 10, 10 and 5.
        Assert.Equal({10.0F, 10.0F, 5.0F}, line.GetChildRows("Drug_Bottle_Rel").Select(Function(b) CSng(b("Quantity"))).ToArray())

        ' The change is made in the database only, so WaitFor keeps checking until the board shows
        ' the line in its Processed grid.
        Scalar("UPDATE OrderDetail SET Status = 'V' WHERE OrderId = @p0", order)
        Assert.True(WaitFor(Function() CType(CType(Field(board, "udgProcessed"), DataGrid).DataSource, DataSet).Tables("DrugMaster").Rows.Cast(Of DataRow)().Any(Function(r) CLng(r("Order Id")) = order AndAlso r("Order Status").Equals("Processed"))))
    End Sub

    <Fact>
    Public Sub TheViewsListTheStoredDrugsAndOrders()
        Dim drug As String = Unique("Dr")
        NewDrug(drug, "A", "10")
        Dim patient As String = Unique("")
        NewOrder(patient, drug, "3")
        Dim view As Form = Menu("mnuVwDrugCatalog")
        Dim drugs As DataSet = CType(Field(view, "dgView"), DataGrid).DataSource
        Assert.Contains(drug, drugs.Tables("DrugMaster").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("DrugName"))))
        view = Menu("mnuVwOrder")
        Dim orders As DataSet = CType(Field(view, "dgView"), DataGrid).DataSource
        ' Rows.Find requires a primary key on OrderMaster; the child rows come from the OrderLines
        ' relation that FrmViewData adds.
        Dim row As DataRow = orders.Tables("OrderMaster").Rows.Find(OrderOf(patient))
        Assert.Single(row.GetChildRows("OrderLines"))
    End Sub

    <Fact>
    Public Sub ClosingTheProgramStopsItsReaderLine()
        ' The POFEWindow constructor started the program, so the reader thread must already be
        ' running before the close.
        Dim line As Threading.Thread = RenriTia.Examples.POFE.POFECommon.ReaderJobs.r1Thread
        Assert.True(line.IsAlive)
        main.Close()
        Assert.True(main.IsDisposed)
        ' Close returns only after the form is closed, so the thread must have ended by the time
        ' Close returns.
        Assert.False(line.IsAlive)
    End Sub
End Class
