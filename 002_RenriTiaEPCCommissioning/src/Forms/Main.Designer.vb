Namespace Forms
    Partial Public Class Main
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
        Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
        Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
        Friend WithEvents mnuAddrBook As System.Windows.Forms.MenuItem
        Friend WithEvents mnuVwSTAddr As System.Windows.Forms.MenuItem
        Friend WithEvents mnuVwSFAddr As System.Windows.Forms.MenuItem
        Friend WithEvents mnuVwCA As System.Windows.Forms.MenuItem
        Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
        Friend WithEvents mnuCreateLableMast As System.Windows.Forms.MenuItem
        Friend WithEvents mnuProductCat As System.Windows.Forms.MenuItem
        Friend WithEvents mnuCreateTradeItm As System.Windows.Forms.MenuItem
        Friend WithEvents mnuVwPC As System.Windows.Forms.MenuItem
        Friend WithEvents mnuPrintLabel As System.Windows.Forms.MenuItem
        Friend WithEvents mnuReports As System.Windows.Forms.MenuItem
        Friend WithEvents mnuSystemLogByDate As System.Windows.Forms.MenuItem
        Friend WithEvents mnuVwLabel As System.Windows.Forms.MenuItem
        Friend WithEvents mnuCreateSFAddr As System.Windows.Forms.MenuItem
        Friend WithEvents mnuModifyTradeItm As System.Windows.Forms.MenuItem
        Friend WithEvents mnuModDelCA As System.Windows.Forms.MenuItem
        Friend WithEvents mnuOrdersProcessed As System.Windows.Forms.MenuItem
        Friend WithEvents mnuASN As System.Windows.Forms.MenuItem
        Friend WithEvents mnuShipToAddr As System.Windows.Forms.MenuItem
        Friend WithEvents mnuShipFromAddr As System.Windows.Forms.MenuItem
        Friend WithEvents mnuCarrierA As System.Windows.Forms.MenuItem
        Friend WithEvents mnuModDelSFAddr As System.Windows.Forms.MenuItem
        Friend WithEvents mnuModDelSTAddr As System.Windows.Forms.MenuItem
        Friend WithEvents mnuCreateCA As System.Windows.Forms.MenuItem
        Friend WithEvents mnuCreateSTAddr As System.Windows.Forms.MenuItem
        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.MainMenu1 = New System.Windows.Forms.MainMenu
            Me.MenuItem1 = New System.Windows.Forms.MenuItem
            Me.mnuCreateLableMast = New System.Windows.Forms.MenuItem
            Me.mnuExit = New System.Windows.Forms.MenuItem
            Me.mnuPrintLabel = New System.Windows.Forms.MenuItem
            Me.mnuAddrBook = New System.Windows.Forms.MenuItem
            Me.mnuShipFromAddr = New System.Windows.Forms.MenuItem
            Me.mnuCreateSFAddr = New System.Windows.Forms.MenuItem
            Me.mnuModDelSFAddr = New System.Windows.Forms.MenuItem
            Me.mnuShipToAddr = New System.Windows.Forms.MenuItem
            Me.mnuCreateSTAddr = New System.Windows.Forms.MenuItem
            Me.mnuModDelSTAddr = New System.Windows.Forms.MenuItem
            Me.mnuCarrierA = New System.Windows.Forms.MenuItem
            Me.mnuCreateCA = New System.Windows.Forms.MenuItem
            Me.mnuModDelCA = New System.Windows.Forms.MenuItem
            Me.mnuReports = New System.Windows.Forms.MenuItem
            Me.mnuSystemLogByDate = New System.Windows.Forms.MenuItem
            Me.mnuOrdersProcessed = New System.Windows.Forms.MenuItem
            Me.mnuASN = New System.Windows.Forms.MenuItem
            Me.MenuItem12 = New System.Windows.Forms.MenuItem
            Me.mnuVwSTAddr = New System.Windows.Forms.MenuItem
            Me.mnuVwSFAddr = New System.Windows.Forms.MenuItem
            Me.mnuVwCA = New System.Windows.Forms.MenuItem
            Me.mnuVwPC = New System.Windows.Forms.MenuItem
            Me.mnuVwLabel = New System.Windows.Forms.MenuItem
            Me.mnuProductCat = New System.Windows.Forms.MenuItem
            Me.mnuCreateTradeItm = New System.Windows.Forms.MenuItem
            Me.mnuModifyTradeItm = New System.Windows.Forms.MenuItem
            '
            'MainMenu1
            '
            Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.mnuPrintLabel, Me.mnuAddrBook, Me.mnuReports, Me.MenuItem12, Me.mnuProductCat})
            '
            'MenuItem1
            '
            Me.MenuItem1.Index = 0
            Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCreateLableMast, Me.mnuExit})
            Me.MenuItem1.Text = "&File"
            '
            'mnuCreateLableMast
            '
            Me.mnuCreateLableMast.Index = 0
            Me.mnuCreateLableMast.Text = "New &Label"
            '
            'mnuExit
            '
            Me.mnuExit.Index = 1
            Me.mnuExit.Shortcut = System.Windows.Forms.Shortcut.AltF4
            Me.mnuExit.Text = "E&xit"
            '
            'mnuPrintLabel
            '
            Me.mnuPrintLabel.Index = 1
            Me.mnuPrintLabel.Text = "&Print"
            '
            'mnuAddrBook
            '
            Me.mnuAddrBook.Index = 2
            Me.mnuAddrBook.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuShipFromAddr, Me.mnuShipToAddr, Me.mnuCarrierA})
            Me.mnuAddrBook.Text = "&Address Book"
            '
            'mnuShipFromAddr
            '
            Me.mnuShipFromAddr.Index = 0
            Me.mnuShipFromAddr.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCreateSFAddr, Me.mnuModDelSFAddr})
            Me.mnuShipFromAddr.Text = "Ship &From Address"
            '
            'mnuCreateSFAddr
            '
            Me.mnuCreateSFAddr.Index = 0
            Me.mnuCreateSFAddr.Text = "New"
            '
            'mnuModDelSFAddr
            '
            Me.mnuModDelSFAddr.Index = 1
            Me.mnuModDelSFAddr.Text = "Modify or Delete"
            '
            'mnuShipToAddr
            '
            Me.mnuShipToAddr.Index = 1
            Me.mnuShipToAddr.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCreateSTAddr, Me.mnuModDelSTAddr})
            Me.mnuShipToAddr.Text = "Ship To Address"
            '
            'mnuCreateSTAddr
            '
            Me.mnuCreateSTAddr.Index = 0
            Me.mnuCreateSTAddr.Text = "New"
            '
            'mnuModDelSTAddr
            '
            Me.mnuModDelSTAddr.Index = 1
            Me.mnuModDelSTAddr.Text = "Modify or Delete"
            '
            'mnuCarrierA
            '
            Me.mnuCarrierA.Index = 2
            Me.mnuCarrierA.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCreateCA, Me.mnuModDelCA})
            Me.mnuCarrierA.Text = "&Carrier Address"
            '
            'mnuCreateCA
            '
            Me.mnuCreateCA.Index = 0
            Me.mnuCreateCA.Text = "New"
            '
            'mnuModDelCA
            '
            Me.mnuModDelCA.Index = 1
            Me.mnuModDelCA.Text = "Modify or Delete"
            '
            'mnuReports
            '
            Me.mnuReports.Index = 3
            Me.mnuReports.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSystemLogByDate, Me.mnuOrdersProcessed, Me.mnuASN})
            Me.mnuReports.Text = "&Reports"
            '
            'mnuSystemLogByDate
            '
            Me.mnuSystemLogByDate.Index = 0
            Me.mnuSystemLogByDate.Text = "System Log By Date"
            '
            'mnuOrdersProcessed
            '
            Me.mnuOrdersProcessed.Index = 1
            Me.mnuOrdersProcessed.Text = "Orders Processed"
            '
            'mnuASN
            '
            Me.mnuASN.Index = 2
            Me.mnuASN.Text = "ASN"
            '
            'MenuItem12
            '
            Me.MenuItem12.Index = 4
            Me.MenuItem12.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuVwSTAddr, Me.mnuVwSFAddr, Me.mnuVwCA, Me.mnuVwPC, Me.mnuVwLabel})
            Me.MenuItem12.Text = "&View"
            '
            'mnuVwSTAddr
            '
            Me.mnuVwSTAddr.Index = 0
            Me.mnuVwSTAddr.Text = "Ship to address"
            '
            'mnuVwSFAddr
            '
            Me.mnuVwSFAddr.Index = 1
            Me.mnuVwSFAddr.Text = "Ship from address"
            '
            'mnuVwCA
            '
            Me.mnuVwCA.Index = 2
            Me.mnuVwCA.Text = "Carrier address"
            '
            'mnuVwPC
            '
            Me.mnuVwPC.Index = 3
            Me.mnuVwPC.Text = "Product catalog"
            '
            'mnuVwLabel
            '
            Me.mnuVwLabel.Index = 4
            Me.mnuVwLabel.Text = "Label"
            '
            'mnuProductCat
            '
            Me.mnuProductCat.Index = 5
            Me.mnuProductCat.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCreateTradeItm, Me.mnuModifyTradeItm})
            Me.mnuProductCat.Text = "Product Catalo&g"
            '
            'mnuCreateTradeItm
            '
            Me.mnuCreateTradeItm.Index = 0
            Me.mnuCreateTradeItm.Text = "Ne&w Trade Item"
            '
            'mnuModifyTradeItm
            '
            Me.mnuModifyTradeItm.Index = 1
            Me.mnuModifyTradeItm.Text = "&Modify or Delete Trade Item"
            '
            'Main
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(728, 510)
            Me.IsMdiContainer = True
            Me.Menu = Me.MainMenu1
            Me.Name = "Main"
            Me.Text = "EPC Commissioning Application"
            Me.WindowState = System.Windows.Forms.FormWindowState.Maximized

        End Sub

    End Class
End Namespace
