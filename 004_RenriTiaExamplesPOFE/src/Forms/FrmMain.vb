' Main MDI window that opens each child screen from its menu and runs the reader job in the
' background. It keeps one instance per screen in shared [Global] fields, so repeated clicks reuse
' the window. The drug and sales-order views share one viewer class, told apart by a data-type
' argument. On load it sets the queue timer's interval from a setting and creates the reader job
' object. Each timer tick then asks the job class to fill its order queue, and closing disposes
' that job object.
Namespace Forms
Public Class FrmMain

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' 制御菜单点击
    ''' </summary>
    Private Sub mnuDrugCatalog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles mnuDrugCatalog.Click
        ' Each screen is kept as one instance in a Global field, so a second menu click reuses it
        ' instead of opening a duplicate.
        If [Global].instFrmDrugCatalogUpdate Is Nothing Then
            [Global].instFrmDrugCatalogUpdate = New FrmDrugCatalogUpdate
            ' Setting MdiParent before Show makes the screen open inside this main window rather
            ' than as a separate top-level window.
            [Global].instFrmDrugCatalogUpdate.MdiParent = Me
            [Global].instFrmDrugCatalogUpdate.Show()
        Else
            ' Show is called as well as BringToFront, so a screen that was hidden becomes visible
            ' again before it is raised.
            [Global].instFrmDrugCatalogUpdate.Show()
            [Global].instFrmDrugCatalogUpdate.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' 新建菜单点击
    ''' </summary>
    Private Sub mnuOrderEntry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles mnuOrderEntry.Click
        If [Global].instFrmOrderUpdate Is Nothing Then
            [Global].instFrmOrderUpdate = New FrmOrderUpdate
            [Global].instFrmOrderUpdate.MdiParent = Me
            [Global].instFrmOrderUpdate.Show()
        Else
            [Global].instFrmOrderUpdate.Show()
            [Global].instFrmOrderUpdate.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' 编辑菜单点击 
    ''' </summary>
    Private Sub mnuOrderManager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles mnuOrderManager.Click
        '打开详情页
        If [Global].instFrmOrderManager Is Nothing Then
            [Global].instFrmOrderManager = New FrmOrderManager
            [Global].instFrmOrderManager.MdiParent = Me
            [Global].instFrmOrderManager.Show()
        Else
            [Global].instFrmOrderManager.Show()
            [Global].instFrmOrderManager.BringToFront()
        End If
    End Sub

    Private Sub mnuVwDrugCatalog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles mnuVwDrugCatalog.Click
        '打开详情页
        If [Global].insFrmViewDrug Is Nothing Then
            ' The viewer is built with the DRUG data type. The sales-order menu uses the same
            ' class with SALESORDER, held in a separate Global field, so both views can be open at
            ' once.
            [Global].insFrmViewDrug = New RenriTia.Examples.POFE.Forms.FrmViewData(RenriTia.Examples.POFE.POFECommon.Common.DataType.DRUG)
            [Global].insFrmViewDrug.MdiParent = Me
            [Global].insFrmViewDrug.Show()

        Else
            [Global].insFrmViewDrug.Show()
            [Global].insFrmViewDrug.BringToFront()
        End If
    End Sub


    Private Sub mnuReaderManager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles mnuReaderManager.Click
        '打开详情页
        Try
            ' Unlike the other menu handlers, this one catches any exception from creating or
            ' showing the reader screen and shows it in a message box instead of letting it
            ' propagate.
            If [Global].insFrmReaderManager Is Nothing Then
                [Global].insFrmReaderManager = New FrmReaderManager
                [Global].insFrmReaderManager.MdiParent = Me
                [Global].insFrmReaderManager.Show()

            Else
                [Global].insFrmReaderManager.Show()
                [Global].insFrmReaderManager.BringToFront()
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub mnuVwOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles mnuVwOrder.Click
        '打开详情页
        If [Global].insFrmViewOrder Is Nothing Then
            [Global].insFrmViewOrder = New RenriTia.Examples.POFE.Forms.FrmViewData(RenriTia.Examples.POFE.POFECommon.Common.DataType.SALESORDER)
            [Global].insFrmViewOrder.MdiParent = Me
            [Global].insFrmViewOrder.Show()
        Else
            [Global].insFrmViewOrder.Show()
            [Global].insFrmViewOrder.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' 中心接受客户端请求
    ''' -1.获取数据
    '''         -a)读取待处理订单队列
    ''' -2.处理请求
    ''' </summary>
    Private Sub tmrFillQueue_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrFillQueue.Tick
        '停止后多次出发时间导致 
        If RenriTia.Examples.POFE.POFECommon.ReaderJobs.orderQueue Is Nothing Then Exit Sub
        ' FillQueue runs only while the shared order queue exists. A tick that fires while the
        ' queue is Nothing returns without doing anything.
        RenriTia.Examples.POFE.POFECommon.ReaderJobs.FillQueue()
    End Sub

    Private Sub FrmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The interval comes from the timer setting keyed "T0". Both steps share one Try, so
            ' if reading the setting throws, the reader job object is never created and the error
            ' is only shown in a message box.
            tmrFillQueue.Interval = RenriTia.Examples.POFE.POFECommon.Common.GetTimers("T0")
            '读卡程序开始 
            [Global].rJobs = New RenriTia.Examples.POFE.POFECommon.ReaderJobs

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 关闭程序
    ''' </summary>
    Private Sub FrmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Cursor.Current = Cursors.WaitCursor

        ' Dispose runs only if loading managed to create the job object. The wait cursor is shown
        ' while it runs and is set back to the default afterward.
        If Not [Global].rJobs Is Nothing Then [Global].rJobs.Dispose()

        Cursor.Current = Cursors.Default
    End Sub


End Class


End Namespace
