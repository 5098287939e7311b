Imports System.Configuration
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

    Protected Shared Function Field(form As Control, name As String) As Control
        Return form.Controls.Find(name, True).Single()
    End Function

    Protected Shared Sub Click(form As Control, button As String)
        CType(Field(form, button), Button).PerformClick()
    End Sub

    ''' <summary>Picks the entry of a bound list whose display text is the one given.</summary>
    Protected Shared Sub Pick(form As Control, list As String, text As String)
        Dim box As ComboBox = Field(form, list)
        box.SelectedIndex = Enumerable.Range(0, box.Items.Count).First(Function(i) box.GetItemText(box.Items(i)) = text)
    End Sub

    Protected Shared Function Scalar(sql As String, ParamArray values As Object()) As Object
        Using connection As New SqlConnection(ConfigurationManager.AppSettings("ConnectionString"))
            connection.Open()
            Dim command As New SqlCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return command.ExecuteScalar()
        End Using
    End Function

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

    Protected Function NewTradeItem(name As String) As String
        Dim form As Form = Menu("mnuCreateTradeItm")
        For Each box As TextBox In Field(form, "GroupBox1").Controls.OfType(Of TextBox)()
            box.Text = If(box.Name = "txtName", name, If(box.Name = "txtQuantity", "3", "0614141000012"))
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
