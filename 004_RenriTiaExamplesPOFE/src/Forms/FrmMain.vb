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
        ' Each screen is kept as one instance in a Glogal field, so a second menu click reuses it
        ' instead of opening a duplicate.
        If Glogal.instFrmDrugCatalogUpdate Is Nothing Then
            Glogal.instFrmDrugCatalogUpdate = New FrmDrugCatalogUpdate
            ' MdiParent is set before Show so the child opens inside this MDI container.
            Glogal.instFrmDrugCatalogUpdate.MdiParent = Me
            Glogal.instFrmDrugCatalogUpdate.Show()
        Else
            ' Show redisplays a hidden child, and BringToFront raises it above the other children.
            Glogal.instFrmDrugCatalogUpdate.Show()
            Glogal.instFrmDrugCatalogUpdate.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' 新建菜单点击
    ''' </summary>
    Private Sub mnuOrderEntry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles mnuOrderEntry.Click
        If Glogal.instFrmOrderUpdate Is Nothing Then
            Glogal.instFrmOrderUpdate = New FrmOrderUpdate
            Glogal.instFrmOrderUpdate.MdiParent = Me
            Glogal.instFrmOrderUpdate.Show()
        Else
            Glogal.instFrmOrderUpdate.Show()
            Glogal.instFrmOrderUpdate.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' 编辑菜单点击 
    ''' </summary>
    Private Sub mnuOrderManager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles mnuOrderManager.Click
        '打开详情页
        If Glogal.instFrmOrderManager Is Nothing Then
            Glogal.instFrmOrderManager = New FrmOrderManager
            Glogal.instFrmOrderManager.MdiParent = Me
            Glogal.instFrmOrderManager.Show()
        Else
            Glogal.instFrmOrderManager.Show()
            Glogal.instFrmOrderManager.BringToFront()
        End If
    End Sub

    Private Sub mnuVwDrugCatalog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles mnuVwDrugCatalog.Click
        '打开详情页
        If Glogal.insFrmViewDrug Is Nothing Then
            ' The drug and order listings share FrmViewData, told apart by DataType and held in
            ' separate fields, so both can be open at once.
            Glogal.insFrmViewDrug = New RenriTia.Examples.POFE.Forms.FrmViewData(RenriTia.Examples.POFE.POFECommon.Common.DataType.DRUG)
            Glogal.insFrmViewDrug.MdiParent = Me
            Glogal.insFrmViewDrug.Show()

        Else
            Glogal.insFrmViewDrug.Show()
            Glogal.insFrmViewDrug.BringToFront()
        End If
    End Sub


    Private Sub mnuReaderManager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles mnuReaderManager.Click
        '打开详情页
        Try
            ' Only this screen wraps opening in Try, so a failure shows as a message box instead
            ' of propagating.
            If Glogal.insFrmReaderManager Is Nothing Then
                Glogal.insFrmReaderManager = New FrmReaderManager
                Glogal.insFrmReaderManager.MdiParent = Me
                Glogal.insFrmReaderManager.Show()

            Else
                Glogal.insFrmReaderManager.Show()
                Glogal.insFrmReaderManager.BringToFront()
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub mnuVwOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles mnuVwOrder.Click
        '打开详情页
        If Glogal.insFrmViewOrder Is Nothing Then
            Glogal.insFrmViewOrder = New RenriTia.Examples.POFE.Forms.FrmViewData(RenriTia.Examples.POFE.POFECommon.Common.DataType.SALESORDER)
            Glogal.insFrmViewOrder.MdiParent = Me
            Glogal.insFrmViewOrder.Show()
        Else
            Glogal.insFrmViewOrder.Show()
            Glogal.insFrmViewOrder.BringToFront()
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
        ' The timer is enabled in the designer and keeps ticking whatever the reader jobs' state,
        ' so the tick is skipped while the shared order queue is Nothing.
        RenriTia.Examples.POFE.POFECommon.ReaderJobs.FillQueue()
    End Sub

    Private Sub FrmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' This replaces the designer's 10000 ms interval. A value below 1 makes Interval
            ' throw, and then the reader jobs below are never created.
            tmrFillQueue.Interval = RenriTia.Examples.POFE.POFECommon.Common.GetTimers("T0")
            '读卡程序开始 
            Glogal.rJobs = New RenriTia.Examples.POFE.POFECommon.ReaderJobs

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 关闭程序
    ''' </summary>
    Private Sub FrmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Cursor.Current = Cursors.WaitCursor

        ' The reader jobs are disposed before the window closes, and the wait cursor covers that
        ' call.
        If Not Glogal.rJobs Is Nothing Then Glogal.rJobs.Dispose()

        Cursor.Current = Cursors.Default
    End Sub


End Class


End Namespace
