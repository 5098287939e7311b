' Shows one of three Crystal Reports in a viewer control, chosen by an integer passed to the
' constructor. On Load, the form creates the matching report, applies the shared database logon
' and hands it to the viewer.
Namespace Forms
Public Class ReportViewer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read once on Load. Values 1, 2 and 3 each pick a report. Any other value, including the 0
    ''' set by the parameterless constructor, leaves the viewer empty.
    ''' </summary>
    Dim rptType As Integer
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        rptType = 0
    End Sub
    Public Sub New(ByVal reportType As Integer)
        MyBase.New()
        InitializeComponent()
        rptType = reportType
    End Sub



    Private Sub ReportViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Select Case rptType
            Case 1
                'System Log by Date
                LoadSystemLogByDateRpt()
            Case 2
                'Orders Processed Report
                LoadOrdersProcessedRpt()
            Case 3
                'ASN Report
                LoadASNRpt()
        End Select
    End Sub
    Private Sub LoadSystemLogByDateRpt()

        Dim rpt As New SystemLogDetByDate
        ' Credentials are set before the report reaches the viewer.
        rpt.SetDatabaseLogon(Common.DBUser, Common.DBPassword)
        Me.CrystalReportViewer1.ReportSource = rpt
    End Sub
    Private Sub LoadOrdersProcessedRpt()

        Dim rpt As New OrdersProccessedReport
        rpt.SetDatabaseLogon(Common.DBUser, Common.DBPassword)
        Me.CrystalReportViewer1.ReportSource = rpt
    End Sub
    Private Sub LoadASNRpt()

        Dim rpt As New ASNReport
        rpt.SetDatabaseLogon(Common.DBUser, Common.DBPassword)
        Me.CrystalReportViewer1.ReportSource = rpt
    End Sub
End Class
End Namespace
