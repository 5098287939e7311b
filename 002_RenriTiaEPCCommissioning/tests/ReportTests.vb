Imports CrystalDecisions.Windows.Forms
Imports RenriTia.EPCCommissioning.Forms

''' <summary>The three reports of 002's Reports menu, on label items the test stored.</summary>
Public Class ReportTests
    Inherits MainWindow

    ''' <summary>
    ''' Each xUnit test gets a new instance, so every test has its own purchase order and label
    ''' master name; Unique appends the current ticks modulo 10^11, and the assertions filter rows
    ''' by these values.
    ''' </summary>
    Private ReadOnly po As String = Unique("PO")
    Private ReadOnly name As String = Unique("Rpt")

    ''' <summary>
    ''' Builds the data each report test reads: a label master over three addresses named name &amp;
    ''' "T", "F" and "C", a trade item of the same name, and two label items stored directly through
    ''' LabelItem.Create, with no print run or tag.
    ''' </summary>
    Public Sub New()
        NewLabelMaster(name)
        NewTradeItem(name)
        For Each sscc As String In {"4900000001", "4900000002"}
            Dim item As New LabelItem
            With item
                ' Both ids are looked up by name, so NewLabelMaster and NewTradeItem must have
                ' finished first; ExecuteScalar returns the first column of the first row found.
                .LabelMasterId = CLng(Scalar("SELECT Label_Master_Id FROM Label_master WHERE Name = @p0", name))
                .ProductCatalogId = CLng(Scalar("SELECT Product_Catalog_Id FROM Product_Catalog WHERE Name = @p0", name))
                .PurchaseOrder = po
                .BillOfLanding = "BOL7"
                .Weight = 4
                .Size = "S"
                .ShippingType = "LTL"
                ' The items are created in this order, so the Advance Ship Notice expects
                ' 4900000001 then 4900000002, and the system log, newest first, expects the
                ' reverse.
                .SSCC = sscc
            End With
            item.Create()
        Next
    End Sub

    ''' <summary>Opens the report from the menu; its title and the rows it shows.</summary>
    Private Function Report(menuName As String, ByRef title As String) As DataRow()
        ' Field and each Single throw unless exactly one match exists; the title comes back
        ' through the ByRef argument, and the rows are copied out of the DataTable bound to the
        ' viewer's grid.
        Dim viewer As CrystalReportViewer = Field(Menu(menuName), "CrystalReportViewer1")
        title = viewer.Controls.OfType(Of Label)().Single().Text
        Return CType(viewer.Controls.OfType(Of DataGridView)().Single().DataSource, DataTable).Rows.Cast(Of DataRow)().ToArray()
    End Function

    <Fact>
    Public Sub OrdersProcessedCountsTheLabelsOfEachPurchaseOrder()
        Dim title As String = Nothing
        ' Single by purchase order skips rows that other tests left in the shared database; Labels
        ' must be 2 for the two items the constructor stored.
        Dim row As DataRow = Report("mnuOrdersProcessed", title).Single(Function(r) CStr(r("PurchaseOrder")) = po)
        Assert.Equal("Orders Processed", title)
        Assert.Equal(name, row("TradeItem"))
        Assert.Equal(2L, CLng(row("Labels")))
    End Sub

    <Fact>
    Public Sub TheAdvanceShipNoticeListsTheLabelItemsWithTheirAddresses()
        Dim title As String = Nothing
        Dim rows As DataRow() = Report("mnuASN", title).Where(Function(r) CStr(r("Label")) = name).ToArray()
        Assert.Equal("Advance Ship Notice", title)
        Assert.Equal({"4900000001", "4900000002"}, rows.Select(Function(r) CStr(r("SSCC"))).ToArray())
        Assert.All(rows, Sub(r)
                             Assert.Equal(name & "F", r("ShipFrom"))
                             Assert.Equal(name & "T", r("ShipTo"))
                             Assert.Equal(name & "C", r("Carrier"))
                             Assert.Equal("BOL7", r("BillOfLadingOrTrackingNo"))
                         End Sub)
    End Sub

    <Fact>
    Public Sub TheSystemLogListsTheLabelItemsNewestFirstOrNone()
        Dim title As String = Nothing
        ' Nothing is filtered here, so this test's two items must be the newest rows in the whole
        ' table for Take(2) to find them.
        Dim rows As DataRow() = Report("mnuSystemLogByDate", title)
        Assert.Equal("System Log By Date", title)
        Assert.Equal({"4900000002", "4900000001"}, rows.Take(2).Select(Function(r) CStr(r("SSCC"))).ToArray())
        Assert.True(DateTime.Now.Subtract(CDate(rows(0)("StoredOn"))).TotalMinutes < 5)

        ' Emptying Label_Item checks the zero-row case: the report still sets its title but
        ' returns no rows.
        Scalar("DELETE FROM Label_Item")
        Assert.Empty(Report("mnuSystemLogByDate", title))
        Assert.Equal("System Log By Date", title)
    End Sub
End Class
