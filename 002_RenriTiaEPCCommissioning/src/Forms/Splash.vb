Option Strict Off
Option Explicit On

Namespace Forms
''' <summary>
''' Shown modally before the main window; closes by itself after two seconds, or on a click.
''' </summary>
Partial Public Class Splash

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Splash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblAppName.Text = Common.ApplicationName
        tmrClose.Start()
    End Sub

    Private Sub CloseSplash(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrClose.Tick, lblAppName.Click
        tmrClose.Stop()
        Me.Close()
    End Sub

End Class
End Namespace
