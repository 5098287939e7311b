' Manages a growing list of Labels created at runtime and hosted on a form, or on a panel or group
' box within it, as chosen by the constructor. AddNewLabel adds each label to both the inherited
' list and the host, stacking it below the previous one. Remove and RemoveAll take labels from the
' end, so the list and the host stay in step.
#Region " 命名空间和引用库 "

Imports System.Windows.Forms
Imports System.Collections

#End Region

Public Class LabelArray
    Inherits CollectionBase '继承System.Collections.CollectionBase来自动管理集合，基本的集合操作都已经继承

#Region " 私有字段 "

    '用来保存Label所在的Form、Panel和GroupBox
    Private ReadOnly HostForm As Form
    Private ReadOnly HostPanel As Panel
    Private ReadOnly HostGroupBox As GroupBox

#End Region

#Region " 构造函数 "

    '将Label放在Form上
    Public Sub New(ByVal host As Form)
        HostForm = host
    End Sub


    '将Label放在Panel上
    Public Sub New(ByVal paramForm As Form, ByVal paramPanel As Panel)
        HostForm = paramForm
        HostPanel = paramPanel
    End Sub

    '将Label放在GroupBox上
    Public Sub New(ByVal paramForm As Form, ByVal paramGroupBox As GroupBox)
        HostForm = paramForm
        HostGroupBox = paramGroupBox
    End Sub

#End Region

#Region " 类函数 "

    '添加一个新的Label，返回的是创建的Label引用。
    Public Function AddNewLabel() As Label
        Dim NewLabel As New Label
        '向List中添加NewLabel（调用Add方法）
        Me.List.Add(NewLabel)
        '向窗体中添加一个Label
        HostForm.Controls.Add(NewLabel)
        ' Setting Parent moves the label out of the form's Controls and into the panel or group
        ' box.
        If Not (HostPanel Is Nothing) Then
            '如果指定Panel，则将Label放在Panel上
            NewLabel.Parent = HostPanel
        End If

        If Not (HostGroupBox Is Nothing) Then
            '如果指定GroupBox，则将Label放在GroupBox上
            NewLabel.Parent = HostGroupBox
        End If

        ' Count already includes the new label, so the first label gets Top 25, the second 50, and
        ' so on.
        NewLabel.Top = Me.Count * 25
        NewLabel.Left = 20
        NewLabel.Width = 100
        NewLabel.Text = ""

        Return NewLabel
    End Function

    '索引指示器
    Default Public ReadOnly Property Label(ByVal Index As Integer) As Label
        Get
            Return CType(Me.List(Index), Label)
        End Get
    End Property

    '删除一个Label
    Public Sub Remove()
        If Me.Count > 0 Then
            ' The label is detached from the same host it was placed on, and is read by index
            ' before RemoveAt so that the index is still valid.
            If Not (HostPanel Is Nothing) Then
                '如果指定了Panel，则从Panel中删除
                HostPanel.Controls.Remove(Label(Me.Count - 1))
            ElseIf Not (HostGroupBox Is Nothing) Then
                '如果指定了GroupBox，则从GroupBox中删除
                HostGroupBox.Controls.Remove(Label(Me.Count - 1))
            Else
                '否则说明Label直接放在Form上，从Form中删除
                HostForm.Controls.Remove(Label(Me.Count - 1))
            End If
            '在List中删除
            Me.List.RemoveAt(Me.Count - 1)
        End If
    End Sub

    '删除所有Label
    Public Sub RemoveAll()
        Dim i As Integer
        ' The loop bound is evaluated once, so Remove runs the original Count times, each time
        ' taking the current last label.
        For i = 0 To Me.Count - 1 Step 1
            Me.Remove()
        Next
    End Sub

#End Region

End Class
