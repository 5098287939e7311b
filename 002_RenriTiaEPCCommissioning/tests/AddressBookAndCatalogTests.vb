Imports System.Collections
Imports RenriTia.EPCCommissioning.Forms

''' <summary>002's data jobs from its main window, against the SQL Server stand-in.</summary>
Public Class AddressBookAndCatalogTests
    Inherits MainWindow

    <Theory>
    <InlineData("mnuCreateSFAddr", "ShipFromAddress")>
    <InlineData("mnuCreateSTAddr", "ShipToAddress")>
    <InlineData("mnuCreateCA", "CarrierAddress")>
    Public Sub ANewAddressIsStored(menuName As String, table As String)
        ' The queries below filter on this name, so they count only the row this test makes.
        Dim name As String = Unique("New")
        Assert.Contains("added successfully", NewAddress(menuName, name))
        ' @p0 is bound to the name; the city of 12 is what NewAddress types.
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM " & table & " WHERE Name = @p0 AND City = '12'", name)))
    End Sub

    <Fact>
    Public Sub AnAddressWithoutItsMandatoryFieldsIsRefused()
        Dim form As Form = Menu("mnuCreateSFAddr")
        Field(form, "txtName").Text = Unique("Part")
        Click(form, "cmdSubmit")
        ' Last holds the text of the newest message box, which the timer answered OK.
        Assert.Equal("One or more mandatory fields does't contain data", boxes.Last)
        ' A refused submit leaves the form open and stores nothing, as the count below shows.
        Assert.False(form.IsDisposed)
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM ShipFromAddress WHERE Name = @p0", Field(form, "txtName").Text)))
    End Sub

    <Theory>
    <InlineData("mnuCreateSFAddr", "mnuModDelSFAddr", "ShipFromAddress")>
    <InlineData("mnuCreateSTAddr", "mnuModDelSTAddr", "ShipToAddress")>
    <InlineData("mnuCreateCA", "mnuModDelCA", "CarrierAddress")>
    Public Sub AnAddressIsModifiedThenDeleted(createMenu As String, modifyMenu As String, table As String)
        Dim name As String = Unique("Mod")
        NewAddress(createMenu, name)
        Dim form As Form = Menu(modifyMenu)
        ' Picking by displayed name fires SelectedIndexChanged, which fills the fields from the
        ' stored row.
        Pick(form, "cboSelect", name)
        Assert.Equal("12", Field(form, "txtCity").Text)
        Field(form, "txtCity").Text = "Dayton"
        Click(form, "cmdModify")
        Assert.Contains("modified successfully", boxes.Last)
        Assert.Equal("Dayton", Scalar("SELECT City FROM " & table & " WHERE Name = @p0", name))

        ' Modify reloads the list and may move the selection, so the row is picked again before
        ' Delete.
        Pick(form, "cboSelect", name)
        Click(form, "cmdDelete")
        Assert.Contains("deleted successfully", boxes.Last)
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM " & table & " WHERE Name = @p0", name)))
    End Sub

    <Fact>
    Public Sub ATradeItemIsCreatedModifiedAndDeleted()
        Dim name As String = Unique("Item")
        ' A quantity of "three" does not parse, so the item is refused and no row is stored.
        Assert.Equal("One or more mandatory fields does't contain data", NewTradeItem(name, "three"))
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM Product_Catalog WHERE Name = @p0", name)))
        Assert.Equal("New Trade Item added successfully", NewTradeItem(name))
        Dim form As Form = Menu("mnuModifyTradeItm")
        Pick(form, "cboSelect", name)
        ' The stored quantity of 3 comes back through the row as the text "3".
        Assert.Equal("3", Field(form, "txtQuantity").Text)
        Field(form, "txtQuantity").Text = "7"
        Click(form, "cmdModify")
        Assert.Equal(7L, CLng(Scalar("SELECT Quantity FROM Product_Catalog WHERE Name = @p0", name)))

        Pick(form, "cboSelect", name)
        Field(form, "txtShipInstr").Text = ""
        Click(form, "cmdModify")
        Assert.Equal("One or more mandatory fields does't contain data", boxes.Last)
        ' Picking again refills the fields from the stored row, restoring the shipping
        ' instructions that the refused modify left blank.
        Pick(form, "cboSelect", name)
        Field(form, "txtQuantity").Text = "seven"
        Click(form, "cmdModify")
        Assert.Equal("One or more mandatory fields does't contain data", boxes.Last)

        ' Delete uses only the selected ID, so the unparsed quantity does not stop it.
        Click(form, "cmdDelete")
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM Product_Catalog WHERE Name = @p0", name)))
    End Sub

    <Fact>
    Public Sub ANewLabelListsTheAddressesAndIsStoredButSGTINIsRefused()
        Dim name As String = Unique("Lbl")
        Assert.Equal("Label added successfully", NewLabelMaster(name))
        Assert.Equal("SSCC-18", Scalar("SELECT UCC_Cd FROM Label_master WHERE Name = @p0", name))

        Dim form As Form = Menu("mnuCreateLableMast")
        Dim ucc As ComboBox = Field(form, "cboUCC_Cd")
        ' The second UCC option raises the refusal message, and the form puts the selection back
        ' to none.
        ucc.SelectedIndex = 1
        Assert.Equal("The application currently doesn't support this option", boxes.Last)
        Assert.Equal(-1, ucc.SelectedIndex)
    End Sub

    <Fact>
    Public Sub AViewListsTheStoredRowsOrSaysThereAreNone()
        Dim name As String = Unique("View")
        NewAddress("mnuCreateSFAddr", name)
        Dim view As Form = Menu("mnuVwSFAddr")
        Dim grid As DataGrid = Field(view, "dgView")
        Assert.True(grid.Visible)
        ' The grid's rows are read through the CurrencyManager for its data source and member,
        ' which sees the bound list whatever its type.
        Dim rows As IList = CType(view.BindingContext(grid.DataSource, grid.DataMember), CurrencyManager).List
        Assert.Contains(name, rows.Cast(Of DataRowView)().Select(Function(r) CStr(r("Name"))).ToList())

        ' With every label master row deleted, the label view must show its empty state.
        Scalar("DELETE FROM Label_master")
        view = Menu("mnuVwLabel")
        Assert.False(Field(view, "dgView").Visible)
        Assert.Equal("There are no records", Field(view, "lblNoRec").Text)
    End Sub

    <Fact>
    Public Sub FileExitClosesTheProgram()
        Menu("mnuExit")
        ' Exit disposes the main window itself, not only the form that holds the menu.
        Assert.True(main.IsDisposed)
    End Sub
End Class
