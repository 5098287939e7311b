Namespace Forms
Partial Class FrmMain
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuDrugCatalog As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOrderEntry As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOrderManager As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReaderManager As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuVwDrugCatalog As System.Windows.Forms.MenuItem
    Friend WithEvents mnuVwOrder As System.Windows.Forms.MenuItem
    Friend WithEvents tmrFillQueue As System.Windows.Forms.Timer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.mnuDrugCatalog = New System.Windows.Forms.MenuItem()
        Me.mnuOrderEntry = New System.Windows.Forms.MenuItem()
        Me.mnuOrderManager = New System.Windows.Forms.MenuItem()
        Me.mnuReaderManager = New System.Windows.Forms.MenuItem()
        Me.mnuView = New System.Windows.Forms.MenuItem()
        Me.mnuVwDrugCatalog = New System.Windows.Forms.MenuItem()
        Me.mnuVwOrder = New System.Windows.Forms.MenuItem()
        Me.tmrFillQueue = New System.Windows.Forms.Timer(Me.components)
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDrugCatalog, Me.mnuOrderEntry, Me.mnuOrderManager, Me.mnuReaderManager, Me.mnuView})
        '
        'mnuDrugCatalog
        '
        Me.mnuDrugCatalog.Index = 0
        Me.mnuDrugCatalog.Text = "&Drug Catalog"
        '
        'mnuOrderEntry
        '
        Me.mnuOrderEntry.Index = 1
        Me.mnuOrderEntry.Text = "&Order Entry"
        '
        'mnuOrderManager
        '
        Me.mnuOrderManager.Index = 2
        Me.mnuOrderManager.Text = "Order &Manager"
        '
        'mnuReaderManager
        '
        Me.mnuReaderManager.Index = 3
        Me.mnuReaderManager.Text = "&Reader Manager"
        '
        'mnuView
        '
        Me.mnuView.Index = 4
        Me.mnuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuVwDrugCatalog, Me.mnuVwOrder})
        Me.mnuView.Text = "View"
        '
        'mnuVwDrugCatalog
        '
        Me.mnuVwDrugCatalog.Index = 0
        Me.mnuVwDrugCatalog.Text = "Drug Catalog"
        '
        'mnuVwOrder
        '
        Me.mnuVwOrder.Index = 1
        Me.mnuVwOrder.Text = "All Order"
        '
        'tmrFillQueue
        '
        Me.tmrFillQueue.Enabled = True
        Me.tmrFillQueue.Interval = 10000
        '
        'FrmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(608, 273)
        Me.IsMdiContainer = True
        Me.Menu = Me.MainMenu1
        Me.Name = "FrmMain"
        Me.Text = "Pharma Order FulFillment(POF) Application"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized

    End Sub

End Class
End Namespace
