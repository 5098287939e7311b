' Fills a details-view list with the id and name of every non-deleted row in the PatientMaster
' table of the form's patient data set when the form loads.
Imports RenriTia.Examples.POFE.POFEEntity
Namespace Forms
Public Class FrmPatientUpdate

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Members "
    Private ds As PatientDataSet
    Private curRow As DataRow
#End Region

    Private Sub FrmPatientUpdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The wait cursor covers only the list build and is restored right after it.
        Cursor.Current = Cursors.WaitCursor

        BuildListView()

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub BuildListView()

        ' With an empty table the list view is left as it was, with its old columns and items.
        If ds.Tables("PatientMaster").Rows.Count > 0 Then
            With lvwPatient
                .BeginUpdate()
                .LabelEdit = False
                .FullRowSelect = True
                .GridLines = True
                .View = View.Details
                .AllowColumnReorder = True
                ' Items and columns are cleared first so each rebuild replaces the list rather
                ' than appending to it.
                .Items.Clear()
                .Columns.Clear()
                .Columns.Add("Id", 30, HorizontalAlignment.Left)
                .Columns.Add("Name", 150, HorizontalAlignment.Left)

                Dim row As DataRow
                Dim myLI As Windows.Forms.ListViewItem
                For Each row In ds.Tables("PatientMaster").Rows
                    ' Deleted rows are skipped because reading their field values throws.
                    If row.RowState <> DataRowState.Deleted Then
                        myLI = New ListViewItem(Convert.ToString(row("PatientId")))
                        myLI.SubItems.Add(Convert.ToString(row("Name")))
                        .Items.Add(myLI)
                    End If
                Next
                .EndUpdate()
            End With
        End If

    End Sub

End Class
End Namespace
