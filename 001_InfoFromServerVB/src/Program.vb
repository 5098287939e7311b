' Starts the application: Main builds MainForm and runs its message loop until the form closes.
#Region " 命名空间和引用库 "

Imports System.Windows.Forms
Imports System.Drawing

#End Region

#Region " Main入口函数 "

Module [Global]
    <STAThread()> _
    Sub Main()
        '-----
        '启动窗体
        '-----
        Dim f As New MainForm '注意一定要放在Application.Run方法之前，自动打开窗体，否则会先打开窗体，顺序错误。
        Application.Run(f)  '自动打开窗体
    End Sub
End Module

#End Region
