' Entry point: shows the splash screen modally, then runs the Main form as the application's main
' window.
#Region "Imports"

Imports RenriTia.EPCCommissioning.Forms


#End Region


Module [Global]
	<STAThread()> _
	Sub Main()

        Dim m As RenriTia.EPCCommissioning.Forms.Main
        Dim Splash As Splash
        Splash = New Splash
        Splash.ShowDialog()
        m = New RenriTia.EPCCommissioning.Forms.Main
        Application.Run(m)
	End Sub
End Module
