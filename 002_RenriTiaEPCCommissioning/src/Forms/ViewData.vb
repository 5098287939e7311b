' Shows one of five reference lists (ship-to addresses, ship-from addresses, carriers, product
' catalog or label masters) in a read-only data grid, chosen by an integer given to the
' constructor. On Load the form dispatches on that integer to one loader, which fetches every
' record through the matching entity's GetAll and builds a table style from the first table. The
' style gets one fixed-width, read-only text column for each field of the first row, and the grid
' is then bound to the returned data set. When that table has no rows the grid is hidden and a
' label shows a no-records message instead. The close button disposes the form.
Imports System.Data.OleDb
Imports RenriTia.EPCCommissioning.Shared.LoggingUtil
Imports RenriTia.EPCCommissioning.EPCEntity
Namespace Forms
Partial Public Class ViewData

    ''' <summary>
    ''' Stores the view selector, where 1 to 5 pick the list that ViewData_Load shows; it must be
    ''' set before the form loads because Load reads it only once.
    ''' </summary>
    Public Sub New(ByVal type As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        viewType = type

    End Sub

    ''' <summary>
    ''' Leaves viewType at 0, which matches no case in ViewData_Load, so no data is fetched, the
    ''' title gets no suffix and the grid and label keep their designer state.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        viewType = 0
    End Sub

#Region "Private Constants"

    ''' <summary>
    ''' Every loader puts this text in lblNoRec when its fetched table has no rows.
    ''' </summary>
    Private Const NOREC_MSG As String = "There are no records"

#End Region

#Region "Private Variables"

    ''' <summary>
    ''' Written only by the constructors and read once when the form loads.
    ''' </summary>
    Private viewType As Integer

#End Region

#Region "EventProcs"

    ''' <summary>
    ''' Runs once when the form first loads; exactly one loader runs for values 1 to 5, and any
    ''' other value falls through the Select Case with no action.
    ''' </summary>
    Private Sub ViewData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim ds As DataSet

        Select Case viewType
            Case 1
                ViewShipToAddress(ds)                       'Ship to Address
            Case 2
                ViewShipFromAddress(ds)                     'Ship From Address
            Case 3
                ViewCarrierAddress(ds)                      'Carrier Address
            Case 4
                ViewProductCatalog(ds)                      'Product Catalog
            Case 5
                ViewLabelMaster(ds)                         'Label Master
        End Select

    End Sub

    ''' <summary>
    ''' Fetches all ship-to records and lays out ten grid columns by position, from Name at index 0
    ''' to DandBNo at index 9; the other four loaders follow this same pattern, differing only in
    ''' entity, table name, title suffix and column list.
    ''' </summary>
    Private Sub ViewShipToAddress(ByVal ds As DataSet)
        ' Appends to whatever title the designer set, so the window caption names the list being
        ' shown.
        Me.Text = Me.Text + " Ship To Address"
        'This gets Ship To Address data and binds it to datagrid
        Dim oShipTo As New ShipToAddress
        ' The parameter is overwritten here with the fetched set; only its first table is read
        ' below.
        ds = oShipTo.GetAll
        Dim ts As New DataGridTableStyle
        Dim tboxCol() As DataGridTextBoxColumn
        ' The grid applies a table style only to the table whose name equals MappingName, so this
        ' string must match the table name used in SetDataBinding below.
        ts.MappingName = "ShipToAddress"
        ' This check must come before the Rows(0) access below, which would throw on an empty
        ' table.
        If ds.Tables(0).Rows.Count > 0 Then
            dgView.Visible = True
            lblNoRec.Visible = False
            lblNoRec.Text = String.Empty
            'get the Length of an array
            Dim len As Integer = ds.Tables(0).Rows(0).ItemArray.Length
            ReDim tboxCol(len - 1)
            Dim count As Integer
            For count = 0 To tboxCol.Length - 1
                tboxCol(count) = New DataGridTextBoxColumn
                ' Every column is read-only, so the grid can only be viewed, not edited.
                tboxCol(count).ReadOnly = True
                ' The field a column maps to depends only on its position, so the cases must
                ' follow the order the columns are expected in; an index with no case still gets a
                ' read-only column, but with no mapping name set.
                Select Case count
                    Case 0
                        With tboxCol(count)
                            .MappingName = "Name"
                            .HeaderText = "Name"
                            .Width = 120
                        End With
                    Case 1
                        With tboxCol(count)
                            .MappingName = "Address1"
                            .HeaderText = "Address 1"
                            .Width = 120
                        End With
                    Case 2
                        With tboxCol(count)
                            .MappingName = "Address2"
                            .HeaderText = "Address 2"
                            .Width = 120
                        End With
                    Case 3
                        With tboxCol(count)
                            .MappingName = "City"
                            .HeaderText = "City"
                            .Width = 100
                        End With
                    Case 4
                        With tboxCol(count)
                            .MappingName = "State"
                            .HeaderText = "State"
                            .Width = 100
                        End With
                    Case 5
                        With tboxCol(count)
                            .MappingName = "Zip"
                            .HeaderText = "Zip Code"
                            .Width = 70
                        End With
                    Case 6
                        With tboxCol(count)
                            .MappingName = "Phone1"
                            .HeaderText = "Phone 1"
                            .Width = 70
                        End With
                    Case 7
                        With tboxCol(count)
                            .MappingName = "Phone2"
                            .HeaderText = "Phone 2"
                            .Width = 70
                        End With
                    Case 8
                        With tboxCol(count)
                            .MappingName = "GlobalLocNo"
                            .HeaderText = "Global Location Number"
                            .Width = 120
                        End With
                    Case 9
                        With tboxCol(count)
                            .MappingName = "DandBNo"
                            .HeaderText = "DandB Number"
                            .Width = 120
                        End With
                End Select
                ' Styles are added in index order, which sets the order the columns appear in the
                ' grid.
                ts.GridColumnStyles.Add(tboxCol(count))
            Next
            ' SetDataBinding sets the data source and the data member together, naming the table
            ' by its string name. The table style is added after the binding.
            With dgView
                .DataSource = ds.Tables(0)
                .SetDataBinding(ds, "ShipToAddress")
                .TableStyles.Add(ts)
            End With
        Else
            ' The empty case hides the grid entirely and shows the message in its place.
            dgView.Visible = False
            lblNoRec.Visible = True
            lblNoRec.Text = NOREC_MSG
        End If
    End Sub

    ''' <summary>
    ''' Follows the ship-to pattern with eleven positions, adding ManufacturerNo at index 10 and
    ''' giving DandBNo a width of 90 instead of 120.
    ''' </summary>
    Private Sub ViewShipFromAddress(ByVal ds As DataSet)
        Me.Text = Me.Text + " Ship From Address"
        'This gets Ship From Address data and binds it to datagrid
        Dim oShipFrom As New ShipFromAddress
        ds = oShipFrom.GetAll
        Dim ts As New DataGridTableStyle
        Dim tboxCol() As DataGridTextBoxColumn
        ' Must equal the table name passed to SetDataBinding below for these column styles to
        ' apply.
        ts.MappingName = "ShipFromAddress"
        If ds.Tables(0).Rows.Count > 0 Then
            dgView.Visible = True
            lblNoRec.Visible = False
            lblNoRec.Text = String.Empty
            'get the Length of an array
            Dim len As Integer = ds.Tables(0).Rows(0).ItemArray.Length
            ' For eleven columns len is 11, so indices 0 to 10 are allocated, which covers Case
            ' 10.
            ReDim tboxCol(len - 1)
            Dim count As Integer
            For count = 0 To tboxCol.Length - 1
                tboxCol(count) = New DataGridTextBoxColumn
                tboxCol(count).ReadOnly = True
                ' Positions 0 to 8 map to the same fields as the ship-to list; only positions 9
                ' and 10 differ.
                Select Case count
                    Case 0
                        With tboxCol(count)
                            .MappingName = "Name"
                            .HeaderText = "Name"
                            .Width = 120
                        End With
                    Case 1
                        With tboxCol(count)
                            .MappingName = "Address1"
                            .HeaderText = "Address 1"
                            .Width = 120
                        End With
                    Case 2
                        With tboxCol(count)
                            .MappingName = "Address2"
                            .HeaderText = "Address 2"
                            .Width = 120
                        End With
                    Case 3
                        With tboxCol(count)
                            .MappingName = "City"
                            .HeaderText = "City"
                            .Width = 100
                        End With
                    Case 4
                        With tboxCol(count)
                            .MappingName = "State"
                            .HeaderText = "State"
                            .Width = 100
                        End With
                    Case 5
                        With tboxCol(count)
                            .MappingName = "Zip"
                            .HeaderText = "Zip Code"
                            .Width = 70
                        End With
                    Case 6
                        With tboxCol(count)
                            .MappingName = "Phone1"
                            .HeaderText = "Phone 1"
                            .Width = 70
                        End With
                    Case 7
                        With tboxCol(count)
                            .MappingName = "Phone2"
                            .HeaderText = "Phone 2"
                            .Width = 70
                        End With
                    Case 8
                        With tboxCol(count)
                            .MappingName = "GlobalLocNo"
                            .HeaderText = "Global Location Number"
                            .Width = 120
                        End With
                    Case 9
                        With tboxCol(count)
                            .MappingName = "DandBNo"
                            .HeaderText = "DandB Number"
                            .Width = 90
                        End With
                    Case 10
                        With tboxCol(count)
                            .MappingName = "ManufacturerNo"
                            .HeaderText = "Manufacturer Number"
                            .Width = 120
                        End With
                End Select
                ts.GridColumnStyles.Add(tboxCol(count))
            Next
            ' Binds by the table name given in the style, so the style and the data member refer
            ' to the same table.
            With dgView
                .DataSource = ds.Tables(0)
                .SetDataBinding(ds, "ShipFromAddress")
                .TableStyles.Add(ts)
            End With
        Else
            ' Reached when GetAll returns a first table with no rows.
            dgView.Visible = False
            lblNoRec.Visible = True
            lblNoRec.Text = NOREC_MSG
        End If
    End Sub

    ''' <summary>
    ''' Follows the ship-to pattern with nine positions, replacing the location and DandB fields
    ''' with SCAC at index 8.
    ''' </summary>
    Private Sub ViewCarrierAddress(ByVal ds As DataSet)
        Me.Text = Me.Text + " Carrier Address"
        'This gets Carrier Address data and binds it to datagrid
        Dim oCarrierAddress As New CarrierAddress
        ds = oCarrierAddress.GetAll
        Dim ts As New DataGridTableStyle
        Dim tboxCol() As DataGridTextBoxColumn
        ' Matched against the table name in the binding below.
        ts.MappingName = "CarrierAddress"
        If ds.Tables(0).Rows.Count > 0 Then
            dgView.Visible = True
            lblNoRec.Visible = False
            lblNoRec.Text = String.Empty
            'get the Length of an array
            Dim len As Integer = ds.Tables(0).Rows(0).ItemArray.Length
            ' For nine columns len is 9, so indices 0 to 8 are allocated, matching Cases 0 to 8.
            ReDim tboxCol(len - 1)
            Dim count As Integer
            For count = 0 To tboxCol.Length - 1
                tboxCol(count) = New DataGridTextBoxColumn
                tboxCol(count).ReadOnly = True
                Select Case count
                    Case 0
                        With tboxCol(count)
                            .MappingName = "Name"
                            .HeaderText = "Name"
                            .Width = 120
                        End With
                    Case 1
                        With tboxCol(count)
                            .MappingName = "Address1"
                            .HeaderText = "Address 1"
                            .Width = 120
                        End With
                    Case 2
                        With tboxCol(count)
                            .MappingName = "Address2"
                            .HeaderText = "Address 2"
                            .Width = 120
                        End With
                    Case 3
                        With tboxCol(count)
                            .MappingName = "City"
                            .HeaderText = "City"
                            .Width = 100
                        End With
                    Case 4
                        With tboxCol(count)
                            .MappingName = "State"
                            .HeaderText = "State"
                            .Width = 100
                        End With
                    Case 5
                        With tboxCol(count)
                            .MappingName = "Zip"
                            .HeaderText = "Zip Code"
                            .Width = 70
                        End With
                    Case 6
                        With tboxCol(count)
                            .MappingName = "Phone1"
                            .HeaderText = "Phone 1"
                            .Width = 70
                        End With
                    Case 7
                        With tboxCol(count)
                            .MappingName = "Phone2"
                            .HeaderText = "Phone 2"
                            .Width = 70
                        End With
                    Case 8
                        With tboxCol(count)
                            ' The narrow width of 50 fits a short code field.
                            .MappingName = "SCAC"
                            .HeaderText = "SCAC"
                            .Width = 50
                        End With
                End Select
                ts.GridColumnStyles.Add(tboxCol(count))
            Next
            With dgView
                .DataSource = ds.Tables(0)
                ' Uses the same name as the style's MappingName so the styled columns are shown.
                .SetDataBinding(ds, "CarrierAddress")
                .TableStyles.Add(ts)
            End With
        Else
            dgView.Visible = False
            lblNoRec.Visible = True
            lblNoRec.Text = NOREC_MSG
        End If
    End Sub

    ''' <summary>
    ''' Follows the ship-to pattern with seven positions, from Name to ShipInstr, and right-aligns
    ''' the Quantity column.
    ''' </summary>
    Private Sub ViewProductCatalog(ByVal ds As DataSet)
        Me.Text = Me.Text + " Product Catalog"
        'This gets Product Catalog data and binds it to datagrid
        Dim oProductCatalog As New ProductCatalog
        ds = oProductCatalog.GetAll
        Dim ts As New DataGridTableStyle
        Dim tboxCol() As DataGridTextBoxColumn
        ' The same string is used for the binding's data member below; the style applies only to a
        ' table carrying this name.
        ts.MappingName = "ProcuctCatalog"
        If ds.Tables(0).Rows.Count > 0 Then
            dgView.Visible = True
            lblNoRec.Visible = False
            lblNoRec.Text = String.Empty
            'get the Length of an array
            Dim len As Integer = ds.Tables(0).Rows(0).ItemArray.Length
            ' For seven columns len is 7, giving indices 0 to 6 and matching Cases 0 to 6.
            ReDim tboxCol(len - 1)
            Dim count As Integer
            For count = 0 To tboxCol.Length - 1
                tboxCol(count) = New DataGridTextBoxColumn
                tboxCol(count).ReadOnly = True
                Select Case count
                    Case 0
                        With tboxCol(count)
                            .MappingName = "Name"
                            .HeaderText = "Name"
                            .Width = 120
                        End With
                    Case 1
                        With tboxCol(count)
                            .MappingName = "Desc"
                            .HeaderText = "Description"
                            ' Description gets the widest column in this list, at 200.
                            .Width = 200
                        End With
                    Case 2
                        With tboxCol(count)
                            .MappingName = "UPC_Code"
                            .HeaderText = "UPC Code"
                            .Width = 70
                        End With
                    Case 3
                        With tboxCol(count)
                            .MappingName = "UnitOfMeasure"
                            .HeaderText = "Unit of Measure"
                            .Width = 70
                        End With
                    Case 4
                        With tboxCol(count)
                            .MappingName = "Quantity"
                            .HeaderText = "Quantity"
                            .Width = 50
                            ' Right alignment lines up the digits of the quantity values in the
                            ' column.
                            .Alignment = HorizontalAlignment.Right
                        End With
                    Case 5
                        With tboxCol(count)
                            .MappingName = "MfrItmNo"
                            .HeaderText = "Manufacturer Item Number"
                            .Width = 100
                        End With
                    Case 6
                        With tboxCol(count)
                            .MappingName = "ShipInstr"
                            .HeaderText = "Shipping Instructions"
                            .Width = 150
                        End With
                End Select
                ts.GridColumnStyles.Add(tboxCol(count))
            Next
            With dgView
                .DataSource = ds.Tables(0)
                ' The data member string here and the style's MappingName above must be identical
                ' for the column layout to take effect.
                .SetDataBinding(ds, "ProcuctCatalog")
                .TableStyles.Add(ts)
            End With
        Else
            ' An empty catalog shows the no-records message instead of the grid.
            dgView.Visible = False
            lblNoRec.Visible = True
            lblNoRec.Text = NOREC_MSG
        End If
    End Sub

    ''' <summary>
    ''' Follows the ship-to pattern with five positions, from Name to UCC_Cd; its title suffix is
    ''' just " Label".
    ''' </summary>
    Private Sub ViewLabelMaster(ByVal ds As DataSet)
        Me.Text = Me.Text + " Label"
        'This gets Label Master data and binds it to datagrid
        Dim oLabelMaster As New LabelMaster
        ds = oLabelMaster.GetAll
        Dim ts As New DataGridTableStyle
        Dim tboxCol() As DataGridTextBoxColumn
        ' Matched against the table name passed to SetDataBinding below.
        ts.MappingName = "LabelMaster"
        If ds.Tables(0).Rows.Count > 0 Then
            dgView.Visible = True
            lblNoRec.Visible = False
            lblNoRec.Text = String.Empty
            'get the Length of an array
            Dim len As Integer = ds.Tables(0).Rows(0).ItemArray.Length
            ' For five columns len is 5, giving indices 0 to 4 and matching Cases 0 to 4.
            ReDim tboxCol(len - 1)
            Dim count As Integer
            For count = 0 To tboxCol.Length - 1
                tboxCol(count) = New DataGridTextBoxColumn
                tboxCol(count).ReadOnly = True
                Select Case count
                    Case 0
                        With tboxCol(count)
                            .MappingName = "Name"
                            .HeaderText = "Name"
                            .Width = 150
                        End With
                    Case 1
                        With tboxCol(count)
                            ' This position holds whatever value the label table stores for its
                            ' ship-to address.
                            .MappingName = "ShipToAdd"
                            .HeaderText = "Ship To Address"
                            .Width = 150
                        End With
                    Case 2
                        With tboxCol(count)
                            .MappingName = "ShipFromAdd"
                            .HeaderText = "Ship From Address"
                            .Width = 150
                        End With
                    Case 3
                        With tboxCol(count)
                            .MappingName = "Carrier"
                            .HeaderText = "Carrier"
                            .Width = 150
                        End With
                    Case 4
                        With tboxCol(count)
                            .MappingName = "UCC_Cd"
                            .HeaderText = "UCC Code"
                            .Width = 70
                        End With
                End Select
                ts.GridColumnStyles.Add(tboxCol(count))
            Next
            With dgView
                .DataSource = ds.Tables(0)
                ' The table name here must match the style's MappingName for these five column
                ' definitions to be used.
                .SetDataBinding(ds, "LabelMaster")
                .TableStyles.Add(ts)
            End With
        Else
            ' Reached when GetAll returns a first table with no rows.
            dgView.Visible = False
            lblNoRec.Visible = True
            lblNoRec.Text = NOREC_MSG
        End If
    End Sub

    ''' <summary>
    ''' Dispose closes the window and releases the form, so a caller keeping a reference cannot show
    ''' it again and needs a new instance with a new view type.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Dispose()
    End Sub
#End Region

End Class
End Namespace
