Imports System.Reflection
Imports RenriTia.EPCCommissioning.Forms

''' <summary>
''' 002's main window as the program shows it after its splash, the message boxes it raises, and
''' the database the program works on (read back through SqlClient).
''' </summary>
Public MustInherit Class MainWindow
    Implements IDisposable

    Protected ReadOnly main As New Main
    Protected ReadOnly boxes As New MessageBoxes

    Public Sub New()
        main.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        boxes.Dispose()
        If Not main.IsDisposed Then main.Dispose()
    End Sub

    ''' <summary>Clicks the main menu item of that name and returns the window it opened.</summary>
    Protected Function Menu(name As String) As Form
        CType(GetType(Main).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(main), MenuItem).PerformClick()
        Return main.MdiChildren.LastOrDefault()
    End Function

    ''' <summary>Picks the entry of a bound list whose display text is the one given.</summary>
    Protected Shared Sub Pick(form As Control, list As String, text As String)
        Dim box As ComboBox = Field(form, list)
        box.SelectedIndex = Enumerable.Range(0, box.Items.Count).First(Function(i) box.GetItemText(box.Items(i)) = text)
    End Sub

    ''' <summary>A name no earlier run has used, short enough for every name column.</summary>
    Protected Shared Function Unique(prefix As String) As String
        Return prefix & (DateTime.Now.Ticks Mod 100000000000L).ToString()
    End Function

    ''' <summary>Creates an address through the Address Book's New window of that menu item.</summary>
    Protected Function NewAddress(menuName As String, name As String) As String
        Dim form As Form = Menu(menuName)
        For Each box As TextBox In Field(form, "GroupBox1").Controls.OfType(Of TextBox)()
            box.Text = If(box.Name = "txtName", name, "12")
        Next
        Click(form, "cmdSubmit")
        Return boxes.Last
    End Function

    Protected Function NewTradeItem(name As String, Optional quantity As String = "3") As String
        Dim form As Form = Menu("mnuCreateTradeItm")
        For Each box As TextBox In Field(form, "GroupBox1").Controls.OfType(Of TextBox)()
            box.Text = If(box.Name = "txtName", name, If(box.Name = "txtQuantity", quantity, "0614141000012"))
        Next
        Click(form, "cmdSubmit")
        Return boxes.Last
    End Function

    ''' <summary>Creates a label master over three new addresses through File > New Label.</summary>
    Protected Function NewLabelMaster(name As String) As String
        NewAddress("mnuCreateSTAddr", name & "T")
        NewAddress("mnuCreateSFAddr", name & "F")
        NewAddress("mnuCreateCA", name & "C")
        Dim form As Form = Menu("mnuCreateLableMast")
        Field(form, "txtName").Text = name
        Pick(form, "cboShipToAdd", name & "T")
        Pick(form, "cboShipFromAdd", name & "F")
        Pick(form, "cboCarrier", name & "C")
        CType(Field(form, "cboUCC_Cd"), ComboBox).SelectedIndex = 0
        Click(form, "cmdSubmit")
        Return boxes.Last
    End Function
End Class
