Imports RenriTia.Examples.POFE.DataAccess
Imports RenriTia.Examples.POFE.POFECommon

Namespace Forms
''' <summary>
''' A read-only list of the drug catalog, or of all orders, each opening onto its lines; the rows
''' are read again each time the window is shown.
''' </summary>
Public Class FrmViewData

    ''' <summary>
    ''' Shown in lblNoRec in place of the grid when the chosen table has no rows.
    ''' </summary>
    Private Const NOREC_MSG As String = "There are no records"

    ''' <summary>
    ''' Set once by the constructor; it picks both the data access class and the table that is
    ''' bound.
    ''' </summary>
    Private viewType As Common.DataType

    Public Sub New(ByVal type As Common.DataType)
        MyBase.New()
        InitializeComponent()
        viewType = type
        Me.Text = IIf(type = Common.DataType.DRUG, "View Drug Catalog", "View All Orders")
    End Sub

    ''' <summary>
    ''' VisibleChanged fires on hide as well as on show, so the early return limits the database
    ''' read to the moment the window appears.
    ''' </summary>
    Private Sub FrmViewData_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Not Me.Visible Then Return
        Dim ds As DataSet
        Dim table As String
        If viewType = Common.DataType.DRUG Then
            ds = (New DrugDA).GetAll()
            table = "DrugMaster"
        Else
            ds = (New OrderDA).GetAll()
            ' The OrderLines relation links each OrderMaster row to its OrderDetail rows by
            ' OrderId, so the grid can open an order onto its lines.
            ds.Relations.Add("OrderLines", ds.Tables("OrderMaster").Columns("OrderId"), ds.Tables("OrderDetail").Columns("OrderId"))
            table = "OrderMaster"
        End If
        ' With zero rows, the grid is hidden and the label shows NOREC_MSG instead.
        If ds.Tables(table).Rows.Count > 0 Then
            dgView.SetDataBinding(ds, table)
            dgView.Visible = True
            lblNoRec.Visible = False
        Else
            dgView.Visible = False
            lblNoRec.Text = NOREC_MSG
            lblNoRec.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Hiding keeps the form object, so showing it again raises VisibleChanged and reads the rows
    ''' anew.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Hide()
    End Sub

End Class
End Namespace
