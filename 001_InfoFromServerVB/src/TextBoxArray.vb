''' <summary>
''' Keeps an ordered list of runtime-created text boxes, adding each to a host form and, if a panel
''' or group box was given, moving it there. New boxes go on the end and are stacked by count.
''' Removal takes the last box and detaches it from its container before dropping it from the list.
''' </summary>
Public Class TextBoxArray
    Inherits CollectionBase


    Dim HostForm As System.Windows.Forms.Form
    Dim HostPanel As System.Windows.Forms.Panel
    Dim HostGroupBox As System.Windows.Forms.GroupBox

    Public Sub New(ByVal host As System.Windows.Forms.Form)
        HostForm = host
    End Sub

    Public Sub New(ByVal paramForm As System.Windows.Forms.Form, ByVal paramPanel As System.Windows.Forms.Panel)
        HostForm = paramForm
        HostPanel = paramPanel
    End Sub

    Sub New(ByVal paramForm As System.Windows.Forms.Form, ByVal paramGroupBox As System.Windows.Forms.GroupBox)
        HostForm = paramForm
        HostGroupBox = paramGroupBox
    End Sub

    Public Function AddNewTextBox() As System.Windows.Forms.TextBox

        Dim MyTextBox As New System.Windows.Forms.TextBox
        List.Add(MyTextBox)

        HostForm.Controls.Add(MyTextBox)

        ' Setting Parent moves the box from the form's controls into the panel.
        If HostPanel Is Nothing = False Then
            MyTextBox.Parent = HostPanel
        End If

        If HostGroupBox Is Nothing = False Then
            MyTextBox.Parent = HostGroupBox
        End If

        ' Count already includes the new box, so the first sits at Top 25 and the second at 50.
        MyTextBox.Top = Count * 25
        MyTextBox.Left = 130
        MyTextBox.Width = 100
        MyTextBox.Text = ""

        Return MyTextBox
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As System.Windows.Forms.TextBox
        Get
            Return List.Item(Index)
        End Get
    End Property
    Sub Remove()
        ' Does nothing when the list is empty.
        If Count > 0 Then
            If HostPanel Is Nothing = False Then
                HostPanel.Controls.Remove(Me(Count - 1))
            ElseIf HostGroupBox Is Nothing = False Then
                HostGroupBox.Controls.Remove(Me(Count - 1))
            Else
                HostForm.Controls.Remove(Me(Count - 1))
            End If
            List.RemoveAt(Count - 1)
        End If
    End Sub

    Sub RemoveAll()
        Dim intSubIndex As Integer
        ' The loop bound is read once, so each Remove call still runs once per original box even
        ' as Count shrinks.
        For intSubIndex = 0 To Count - 1
            Remove()
        Next
    End Sub

End Class
