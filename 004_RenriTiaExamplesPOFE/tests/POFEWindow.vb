Imports System.Configuration
Imports System.Reflection
Imports RenriTia.Examples.POFE.Forms

''' <summary>
''' 004's main window as the program shows it (its reader line started), the message boxes it
''' raises and its database, read back through SqlClient.
''' </summary>
Public MustInherit Class POFEWindow
    Implements IDisposable

    Protected ReadOnly boxes As New MessageBoxes
    Protected ReadOnly main As FrmMain

    Public Sub New()
        ' Each run of the program starts with its windows not yet opened.
        For Each field As FieldInfo In GetType(FrmMain).Assembly.GetType("RenriTia.Examples.POFE.Global").GetFields()
            If GetType(Form).IsAssignableFrom(field.FieldType) Then field.SetValue(Nothing, Nothing)
        Next
        RenriTia.Examples.POFE.POFECommon.Common.Initializer()
        ' No tag stands at the stations when the line starts, so it takes no line for a tag that
        ' an earlier program left there.
        TagField.Place()
        main = New FrmMain
        main.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not main.IsDisposed Then main.Close()
        boxes.Dispose()
    End Sub

    ''' <summary>Clicks the main menu item of that name and returns the window it opened.</summary>
    Protected Function Menu(name As String) As Form
        CType(GetType(FrmMain).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(main), MenuItem).PerformClick()
        Return main.ActiveMdiChild
    End Function

    Protected Shared Sub Pick(form As Control, list As String, text As String)
        Dim box As ComboBox = Field(form, list)
        box.SelectedIndex = box.Items.IndexOf(text)
    End Sub

    ''' <summary>Selects the entry of a list view whose first column is the text given.</summary>
    Protected Shared Sub SelectItem(form As Control, list As String, text As String)
        Dim view As ListView = Field(form, list)
        view.SelectedItems.Clear()
        view.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = text).Selected = True
    End Sub

    Protected Shared Function Unique(prefix As String) As String
        Return prefix & (DateTime.Now.Ticks Mod 10000000000L).ToString()
    End Function

    ''' <summary>Creates a drug through the Drug Catalog window; returns what the window said.</summary>
    Protected Function NewDrug(name As String, dispenser As String, maxPerBottle As String) As String
        Dim form As Form = Menu("mnuDrugCatalog")
        Click(form, "cmdClear")
        Field(form, "txtDrugName").Text = name
        Field(form, "txtExpDateDay").Text = "15"
        Pick(form, "cboExpDateMon", "March")
        CType(Field(form, "cboExpDateYr"), ComboBox).SelectedIndex = 2
        Pick(form, "cboDosageForm", "Tablet")
        Pick(form, "cboDispenser", dispenser)
        Field(form, "txtMaxQtyPerBottle").Text = maxPerBottle
        Click(form, "cmdModify")
        Return boxes.Last
    End Function

    ''' <summary>Enters an order for a new patient through the Order Entry window.</summary>
    Protected Function NewOrder(patientId As String, ParamArray drugsAndQuantities As String()) As String
        Dim form As Form = Menu("mnuOrderEntry")
        Click(form, "cmdClear")
        Field(form, "txtPatientId").Text = patientId
        Field(form, "txtPatientName").Text = "Pat " & patientId
        Field(form, "txtPhysicianName").Text = "Dr Lee"
        Pick(form, "cboInsurance", "Medicare")
        SetDrugs(form, drugsAndQuantities)
        Click(form, "cmdModify")
        Return boxes.Last
    End Function

    Protected Shared Sub SetDrugs(form As Form, drugsAndQuantities As String())
        Field(form, "txtNoOfDrugs").Text = CStr(drugsAndQuantities.Length \ 2)
        For i As Integer = 0 To drugsAndQuantities.Length \ 2 - 1
            Pick(form, "cboDrugName" & (i + 1), drugsAndQuantities(2 * i))
            Field(form, "txtQty" & (i + 1)).Text = drugsAndQuantities(2 * i + 1)
        Next
    End Sub

    Protected Shared Function OrderOf(patientId As String) As Long
        Return CLng(Scalar("SELECT OrderId FROM OrderMaster WHERE PatientId = @p0", CLng(patientId)))
    End Function

    Protected Shared Function Lines(orderId As Long) As String
        Using connection As New SqlConnection(ConfigurationManager.AppSettings("ConnectionString"))
            connection.Open()
            Dim command As New SqlCommand("SELECT d.DrugName, l.Quantity FROM OrderDetail l INNER JOIN DrugMaster d ON d.DrugId = l.DrugId WHERE l.OrderId = @p0 ORDER BY l.DetailId", connection)
            command.Parameters.AddWithValue("@p0", orderId)
            Dim table As New DataTable
            table.Load(command.ExecuteReader())
            Return String.Join(" ", table.Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString() & ":" & r(1).ToString()))
        End Using
    End Function
End Class
