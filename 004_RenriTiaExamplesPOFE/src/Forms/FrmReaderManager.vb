' Shows an RFID order pipeline as a queue list and four reader lists, each a five-column ListView
' built from the name and width constants below. On load it seeds the lists from the shared
' ReaderJobs.dsReadOrder "ReadOrder" table by status code, shows each reader's driver status, and
' then subscribes its public handlers to ReaderJobs events so that later queue and reader activity
' updates the lists. Each row-based update ends in one AddToListView overload, which refreshes an
' existing item with the same detail id or appends a new one, leaving only the latest change
' highlighted. Reset writes a status back through OrderDA, clears the lists and drains the shared
' queue.
Imports RenriTia.Examples.POFE.POFECommon
Imports RenriTia.RFID
Imports Utils
Namespace Forms
Public Class FrmReaderManager
    Inherits System.Windows.Forms.Form

    Private Const DETAILID_NM As String = "Detail Id"
    Private Const QTY_NM As String = "Quantity"
    Private Const DISP_NM As String = "Dispenser"
    Private Const STATUS_NM As String = "Status"
    Private Const TIME_NM As String = "Time"

    ''' <summary>
    ''' Column widths in pixels, passed to Columns.Add in the same order as the names above.
    ''' </summary>
    Private Const DETAILID_LEN As Integer = 60
    Private Const QTY_LEN As Integer = 75
    Private Const DISP_LEN As Integer = 72
    Private Const STATUS_LEN As Integer = 60
    Private Const TIME_LEN As Integer = 90

    ''' <summary>
    ''' Looked up once on load and used only to show driver status.
    ''' </summary>
    Dim reader1ID As IRFIDReader
    Dim reader2ID As IRFIDReader
    Dim reader3ID As IRFIDReader
    Dim reader4ID As IRFIDReader

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "Utility methods..."
    Public Sub AddQueueData(ByVal row As System.Data.DataRow)
        AddToListView(lvwQueue, row)
        lblQueueSize.Text = CStr(ReaderJobs.orderQueue.Size)
    End Sub

    ''' <summary>
    ''' Drops the matching item from the queue list, and the label shows "Processing" until
    ''' DisplayReader1ReadData replaces it.
    ''' </summary>
    Public Sub RemoveQueueData(ByVal detId As Long)
        RemoveFromListView(lvwQueue, detId)
        lblQueueSize.Text = CStr(ReaderJobs.orderQueue.Size)
        lblR1CurrentDet.Text = "Processing " + detId.ToString

    End Sub

    Public Sub DisplayReader1ReadData(ByVal detId As Long)
        lblR1CurrentDet.Text = "Last Order Processed is " + detId.ToString
        AddToListView(lvwReader1, detId)
    End Sub

    ''' <summary>
    ''' Convert.ToInt64 throws on non-numeric text, and Rows.Find needs a primary key on the table;
    ''' when no row matches, the list is left unchanged.
    ''' </summary>
    Public Sub OperationReader2(ByVal detailID As String)

        Dim row As System.Data.DataRow
        row = ReaderJobs.dsReadOrder.Tables("ReadOrder").Rows.Find(Convert.ToInt64(detailID))

        If Not row Is Nothing Then
            AddToListView(lvwReader2, row)
        End If

    End Sub

    Public Sub OperationReader3(ByVal detailID As String)

        Dim row As System.Data.DataRow
        row = ReaderJobs.dsReadOrder.Tables("ReadOrder").Rows.Find(Convert.ToInt64(detailID))

        If Not row Is Nothing Then
            AddToListView(lvwReader3, row)
        End If

    End Sub

    ''' <summary>
    ''' Fed by jobFReaderEH; works the same way as the reader 2 and 3 handlers, but targets the
    ''' fourth list.
    ''' </summary>
    Public Sub FinalReaderEvent(ByVal detailID As String)

        Dim row As System.Data.DataRow
        row = ReaderJobs.dsReadOrder.Tables("ReadOrder").Rows.Find(Convert.ToInt64(detailID))

        If Not row Is Nothing Then
            AddToListView(lvwReader4, row)
        End If

    End Sub

    ''' <summary>
    ''' Clears items as well as columns, so calling it after seeding empties the list; column order
    ''' fixes the subitem indexes used later, with 3 for Status and 4 for Time.
    ''' </summary>
    Private Sub BuildListView(ByRef lvw As ListView)
        With lvw
            .LabelEdit = False
            .FullRowSelect = True
            .GridLines = True
            .View = View.Details

            .AllowColumnReorder = True

            .Items.Clear()
            .Columns.Clear()

            .Columns.Add(DETAILID_NM, DETAILID_LEN, HorizontalAlignment.Left)
            .Columns.Add(QTY_NM, QTY_LEN, HorizontalAlignment.Left)
            .Columns.Add(DISP_NM, DISP_LEN, HorizontalAlignment.Left)
            .Columns.Add(STATUS_NM, STATUS_LEN, HorizontalAlignment.Left)
            .Columns.Add(TIME_NM, TIME_LEN, HorizontalAlignment.Left)
        End With
    End Sub

    ''' <summary>
    ''' Exit For stops at the first matching code, so a row is added once even if the array repeats
    ''' a code.
    ''' </summary>
    Private Sub AddToListView(ByRef lvw As ListView, ByVal status() As String)
        Dim dr As DataRow
        Dim cnt As Integer
        With lvw
            For Each dr In ReaderJobs.dsReadOrder.Tables("ReadOrder").Rows
                For cnt = 0 To status.Length - 1
                    If dr(STATUS_NM).ToString = status(cnt) Then
                        AddToListView(lvw, dr)
                        Exit For
                    End If
                Next
            Next
        End With
    End Sub

    ''' <summary>
    ''' Convert.ToString turns DBNull into an empty string, so a null status never matches a
    ''' non-empty code; for example, "Q" copies every row whose Status is Q.
    ''' </summary>
    Private Sub AddToListView(ByRef lvw As ListView, ByVal status As String)
        Dim dr As DataRow
        With lvw
            For Each dr In ReaderJobs.dsReadOrder.Tables("ReadOrder").Rows
                If Convert.ToString(dr(STATUS_NM)) = status Then
                    AddToListView(lvw, dr)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Every existing item is first reset to black on white, so only the item touched by this call
    ''' stays blue on WhiteSmoke; a Nothing row still clears the highlight.
    ''' </summary>
    Private Sub AddToListView(ByRef lvw As ListView, ByVal row As System.Data.DataRow)
        With lvw
            .BeginUpdate()
            Dim lvwItem As ListViewItem
            For Each lvwItem In .Items
                lvwItem.ForeColor = Color.Black
                lvwItem.BackColor = Color.White
            Next

            ' if the row is there and not deleted, then add to the list
            If Not row Is Nothing AndAlso row.RowState <> DataRowState.Deleted Then
                Dim lvi As ListViewItem = New ListViewItem(Convert.ToString(row("DetailId")))
                lvi.SubItems.Add(Convert.ToString(row(QTY_NM)))
                lvi.SubItems.Add(Convert.ToString(row(DISP_NM)))
                lvi.SubItems.Add(Convert.ToString(row(STATUS_NM)))
                ' The time shown is when the item was displayed, not a value from the row.
                lvi.SubItems.Add(Convert.ToString(DateTime.Now.ToShortTimeString))

                lvi.ForeColor = Color.Blue
                lvi.BackColor = Color.WhiteSmoke
                Dim add As Boolean = True
                ' Matches on the first column, for example "1001"; only status and time are
                ' refreshed, so quantity and dispenser keep their first values.
                For Each item As ListViewItem In lvw.Items
                    If (item.Text = lvi.Text) Then
                        item.SubItems(3).Text = Convert.ToString(row(STATUS_NM))
                        item.SubItems(4).Text = Convert.ToString(DateTime.Now.ToShortTimeString)
                        item.ForeColor = Color.Blue
                        item.BackColor = Color.WhiteSmoke
                        add = False
                        Exit For
                    End If
                Next
                If (add) Then
                    .Items.Add(lvi)
                End If

            End If
            ' Pairs with BeginUpdate so the list redraws once after all colour and item changes.
            .EndUpdate()
        End With
    End Sub

    ''' <summary>
    ''' A detail id with no matching row passes Nothing on, which only resets the colours.
    ''' </summary>
    Private Sub AddToListView(ByRef lvw As ListView, ByVal detId As Long)
        Dim row As System.Data.DataRow
        row = ReaderJobs.dsReadOrder.Tables("ReadOrder").Rows.Find(detId)
        AddToListView(lvw, row)
    End Sub

    ''' <summary>
    ''' Builds a four-column item with no time and no duplicate check, unlike the row overload.
    ''' </summary>
    Private Sub AddToListView(ByRef lvw As ListView, ByVal detId As Long, ByVal qty As Single, ByVal disp As String, ByVal status As String)
        With lvw
            .BeginUpdate()
            Dim lvi As ListViewItem = New ListViewItem(Convert.ToString(detId))
            With lvi
                .SubItems.Add(Convert.ToString(qty))
                .SubItems.Add(Convert.ToString(disp))
                .SubItems.Add(Convert.ToString(status))
            End With
            .Items.Add(lvi)
            .EndUpdate()
        End With
    End Sub

    ''' <summary>
    ''' Exit For is needed because removing an item while For Each walks Items would break the
    ''' enumeration; only the first match is removed.
    ''' </summary>
    Private Sub RemoveFromListView(ByRef lvw As ListView, ByVal detId As Long)
        With lvw
            .BeginUpdate()
            Dim item As ListViewItem
            For Each item In .Items
                If item.Text = Convert.ToString(detId) Then
                    .Items.Remove(item)
                    Exit For
                End If
            Next
            .EndUpdate()
        End With
    End Sub

#End Region


    ''' <summary>
    ''' If any step throws, the remaining steps, including the event subscriptions, are skipped and
    ''' only a message is shown.
    ''' </summary>
    Private Sub FrmReaderManager_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            lblQueueCapacity.Text = (ReaderJobs.orderQueue.Capacity).ToString
            lblQueueSize.Text = CStr(ReaderJobs.orderQueue.Size)
            lblR1CurrentDet.Text = ""
            reader1ID = RFIDReaderOperations.GetCurrentReader(ReaderJobs.Reader1ID)
            reader2ID = RFIDReaderOperations.GetCurrentReader(ReaderJobs.Reader2ID)
            reader3ID = RFIDReaderOperations.GetCurrentReader(ReaderJobs.Reader3ID)
            reader4ID = RFIDReaderOperations.GetCurrentReader(ReaderJobs.Reader4ID)

            BuildListView(lvwQueue)
            BuildListView(lvwReader1)
            BuildListView(lvwReader2)
            BuildListView(lvwReader3)
            BuildListView(lvwReader4)
            ' Each list is seeded with the rows of one status code; reader 3's list starts empty.
            AddToListView(lvwQueue, "Q")
            AddToListView(lvwReader1, "B")
            AddToListView(lvwReader2, "C")
            AddToListView(lvwReader4, "V")

            lblR1CurrentDet.Text = ReaderStatus(reader1ID)
            lblR2CurrentDet.Text = ReaderStatus(reader2ID)
            lblR3CurrentDet.Text = ReaderStatus(reader3ID)
            lblR4CurrentDet.Text = ReaderStatus(reader4ID)
            ' Appends the status to the designer caption rather than replacing it.
            gbxReader2.Text = gbxReader2.Text + ReaderStatus(reader2ID)
            gbxReader3.Text = gbxReader3.Text + ReaderStatus(reader3ID)
            gbxReader4.Text = gbxReader4.Text + ReaderStatus(reader4ID)
            ' Handlers are attached after seeding, so events raised before this point are not
            ' shown.
            AddHandler ReaderJobs.addQDataEventHandler, AddressOf AddQueueData
            AddHandler ReaderJobs.displayR1ReadItem, AddressOf DisplayReader1ReadData
            AddHandler ReaderJobs.jobR2EventHandler, AddressOf OperationReader2
            AddHandler ReaderJobs.jobR3EventHandler, AddressOf OperationReader3
            AddHandler ReaderJobs.jobFReaderEH, AddressOf FinalReaderEvent
            AddHandler ReaderJobs.removeQDataEventHandler, AddressOf RemoveQueueData

        Catch ex As Exception
            MsgBox("Unable to Connect Readers")
        End Try
    End Sub

    ''' <summary>
    ''' IIf returns Object, which the String return converts; any exception, such as a Nothing
    ''' reader, yields "Inactive".
    ''' </summary>
    Private Function ReaderStatus(ByVal rd As IRFIDReader) As String
        Try
            Return IIf(Convert.ToInt32(rd.DriverStatus) = RFIDReaderDriverStatus.Active, "Active", "Inactive")

        Catch ex As Exception
            Return "Inactive"
        End Try
    End Function

    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        Dim resetOK As Boolean
        Dim order As New Examples.POFE.DataAccess.OrderDA


        ' If the database update fails, the sub returns before any part of the UI is cleared.
        resetOK = order.ModifyAllOrderDetailStatus("A")
        If Not resetOK Then
            MsgBox("Reset Failed")
            Exit Sub
        End If
        txtOutPut1.Text = String.Empty
        txtOutPut2.Text = String.Empty
        txtOutPut3.Text = String.Empty
        txtTimerFillQueue.Text = String.Empty

        lvwQueue.Items.Clear()
        lvwReader1.Items.Clear()
        lvwReader2.Items.Clear()
        lvwReader3.Items.Clear()
        lvwReader4.Items.Clear()
        lblR1CurrentDet.Text = ReaderStatus(reader1ID)
        lblR2CurrentDet.Text = ReaderStatus(reader2ID)
        lblR3CurrentDet.Text = ReaderStatus(reader3ID)
        lblR4CurrentDet.Text = ReaderStatus(reader4ID)
        Dim fromQueue As Object
        ' VB evaluates the upper bound once, so Dequeue shrinking the queue does not shorten the
        ' loop; a size of 5 runs five dequeues.
        For index As Integer = 1 To ReaderJobs.orderQueue.Size
            ReaderJobs.orderQueue.Dequeue(fromQueue)
        Next
        ' Set directly to 0 because the loop above drained the queue it counted.
        lblQueueSize.Text = CStr(0)
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        ' Hide keeps the form instance and its ReaderJobs subscriptions alive, so it can be shown
        ' again without reloading.
        Hide()
    End Sub
End Class
End Namespace
