' Serves as the application's MDI parent window. Each menu handler that opens a form builds a new
' child, sets this window as its MdiParent and shows it. View items all open ViewData, told apart
' only by the number they pass, while report items go through ShowReport to ReportViewer. Load
' initializes the shared serial reference in Common before any menu can be used. ExitApplication
' tears down this window and ends the application.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Namespace Forms
    Partial Public Class Main

        ''' <summary>
        ''' InitializeComponent must run first, because it creates the menu items whose Click events
        ''' the Handles clauses below are bound to.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        End Sub

        ''' <summary>
        ''' Load fires before the window is first shown, so this runs before any menu item can open
        ''' PrintLabel or another child.
        ''' </summary>
        Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' Once per run, so that the serials go on counting across print runs.
            Common.InitializeSerialReference()
        End Sub

        Private Sub mnuVwSTAddr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVwSTAddr.Click
            ' Each view menu item opens the same ViewData form and differs only in the number
            ' passed to its constructor: 1 here, and 2, 3, 4 and 5 in the other view handlers.
            Dim frmViewData As New ViewData(1)
            frmViewData.MdiParent = Me
            frmViewData.Show()

        End Sub

        Private Sub mnuVwSFAddr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVwSFAddr.Click
            Dim frmViewData As New ViewData(2)
            frmViewData.MdiParent = Me
            frmViewData.Show()

        End Sub

        Private Sub mnuVwCA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVwCA.Click
            Dim frmViewData As New ViewData(3)
            frmViewData.MdiParent = Me
            frmViewData.Show()

        End Sub

        Private Sub mnuCreateLableMast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCreateLableMast.Click
            Dim frmCrtLablMast As New CreateLabelMaster()
            frmCrtLablMast.MdiParent = Me
            frmCrtLablMast.Show()

        End Sub

        Private Sub mnuCreateTradeItm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCreateTradeItm.Click
            Dim frmCrtTradItm As New CreateTradeItem()
            frmCrtTradItm.MdiParent = Me
            frmCrtTradItm.Show()

        End Sub

        Private Sub mnuVwPC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVwPC.Click
            Dim frmViewData As New ViewData(4)
            frmViewData.MdiParent = Me
            frmViewData.Show()

        End Sub

        Private Sub mnuOpenLable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Dim frmViewLabl As New ViewLabel()
            frmViewLabl.MdiParent = Me
            frmViewLabl.Show()

        End Sub

        Private Sub mnuPrintLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintLabel.Click
            ' The wait cursor covers PrintLabel's construction and first display, and is reset
            ' afterwards whether Show succeeds or fails.
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Dim frmPrntLabl As New PrintLabel()
            frmPrntLabl.MdiParent = Me
            Try
                frmPrntLabl.Show()
            Catch ex As System.Exception
                frmPrntLabl.Dispose()
            End Try
            System.Windows.Forms.Cursor.Current = Cursors.Default

        End Sub


        Public Sub ExitApplication()
            ' The main window is disposed before Application.Exit is called, and an exception from
            ' either call is ignored so that exiting never raises. Being Public, it lets code
            ' outside this form end the application the same way.
            Try
                Me.Dispose()
                Application.Exit()
            Catch ex As Exception
            End Try
        End Sub

        Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
            ExitApplication()

        End Sub

        Private Sub mnuSystemLogByDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSystemLogByDate.Click
            ' Report items pass 1 here, 2 for orders processed and 3 for ASN; ShowReport turns the
            ' number into the ReportViewer constructor argument.
            ShowReport(1)

        End Sub

        Private Sub mnuVwLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVwLabel.Click
            Dim frmViewData As New ViewData(5)
            frmViewData.MdiParent = Me
            frmViewData.Show()

        End Sub

        Private Sub mnuModifyTradeItm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuModifyTradeItm.Click
            Dim frmModifyTradeItm As New ModifyTradeItem
            frmModifyTradeItm.MdiParent = Me
            frmModifyTradeItm.Show()

        End Sub

        Private Sub mnuOrdersProcessed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOrdersProcessed.Click
            ShowReport(2)

        End Sub

        Private Sub ShowReport(ByVal reportType As String)
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' reportType is declared as a String, so an Integer argument such as 2 becomes "2" on
            ' the call and is turned back into 2 by CInt here. A non-numeric string would make
            ' CInt throw before the viewer is created.
            Dim frm As New ReportViewer(CInt(reportType))
            frm.MdiParent = Me
            frm.Show()
            System.Windows.Forms.Cursor.Current = Cursors.Default

        End Sub

        Private Sub mnuASN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuASN.Click
            ShowReport(3)

        End Sub

        Private Sub mnuCreateSFAddr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCreateSFAddr.Click
            Dim frmCrtShipFromAddr As New CreateShipFromAddress()
            frmCrtShipFromAddr.MdiParent = Me
            frmCrtShipFromAddr.Show()

        End Sub

        Private Sub mnuCreateCA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCreateCA.Click
            Dim frmCrtCarrAddr As New CreateCarrierAddress()
            frmCrtCarrAddr.MdiParent = Me
            frmCrtCarrAddr.Show()

        End Sub

        Private Sub mnuCreateSTAddr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCreateSTAddr.Click
            Dim frmCrtShipToAddr As New CreateShipToAddress()
            frmCrtShipToAddr.MdiParent = Me
            frmCrtShipToAddr.Show()

        End Sub

        Private Sub mnuModDelCA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuModDelCA.Click
            Dim frmCrtCarrAddr As New ModifyCarrierAddress()
            frmCrtCarrAddr.MdiParent = Me
            frmCrtCarrAddr.Show()

        End Sub

        Private Sub mnuModDelSTAddr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuModDelSTAddr.Click
            Dim frmModifyShipToAddr As New ModifyShipToAddress()
            frmModifyShipToAddr.MdiParent = Me
            frmModifyShipToAddr.Show()

        End Sub

        Private Sub mnuModDelSFAddr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuModDelSFAddr.Click
            ' As with every create and modify handler, each click makes a new instance, so several
            ' copies of the same form can be open side by side.
            Dim frmModifyShipFromAddr As New ModifyShipFromAddress()
            frmModifyShipFromAddr.MdiParent = Me
            frmModifyShipFromAddr.Show()

        End Sub
    End Class
End Namespace
