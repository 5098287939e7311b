' Holds application-wide form instances and reader job state, and starts the program by showing
' the splash dialog modally, then running Common.Initializer, then running the main form's message
' loop.
Option Strict Off

Imports RenriTia.Examples.POFE.POFECommon
Module [Global]
    Public rJobs As ReaderJobs = Nothing

    Public blnSplash As Boolean
    Public instFrmDrugCatalogUpdate As Forms.FrmDrugCatalogUpdate
    Public instFrmOrderUpdate As Forms.FrmOrderUpdate
    Public instFrmOrderManager As Forms.FrmOrderManager
    Public insFrmReaderManager As Forms.FrmReaderManager
    Public insFrmViewOrder As Forms.FrmViewData
    Public insFrmViewDrug As Forms.FrmViewData

    <STAThread()> _
    Sub Main()
        Dim FrmMain As Forms.FrmMain
        Dim FrmSplash As New Forms.FrmSplash
        FrmSplash.ShowDialog()

        ' Runs only after the splash dialog has closed.
        Common.Initializer()

        FrmMain = New Forms.FrmMain
        Application.Run(FrmMain)
    End Sub

End Module
