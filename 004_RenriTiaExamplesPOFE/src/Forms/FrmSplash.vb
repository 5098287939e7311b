Namespace Forms
''' <summary>
''' Shown modally before the main window; closes by itself after two seconds, or on a click.
''' </summary>
Public Class FrmSplash

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub FrmSplash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tmrClose.Start()
    End Sub

    Private Sub CloseSplash(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrClose.Tick, lblTitle.Click
        tmrClose.Stop()
        Me.Close()
    End Sub

End Class
End Namespace
