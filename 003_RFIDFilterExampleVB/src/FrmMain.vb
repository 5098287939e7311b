' A Windows Forms window that shows a tree with one root node and the names from
' FilterUtilities.GetFilters beneath it, and writes results, errors and incoming event text to a
' rich text pane. Load subscribes DisplayEventData to the shared FilterUtilities.LocalMessage
' event before building the tree, and Closing removes that handler again. Picking a node tagged
' "F" passes its text to FilterUtilities.ConnectFilter. The tags "S" and "F" written in
' BuildTreeView are what AfterSelect checks. Every write goes through ResultOutput or ErrorOutput,
' which append at the end of the pane, and the menu handlers copy, clear or save that same pane.
Option Explicit On 
Option Strict On

Imports System
Imports System.Windows.Forms
Imports KTIEMS.SM

Imports RenriTia.Core.Logger
Imports RenriTia.Core.EMS

Public Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Used as the caption of the save confirmation box.
    ''' </summary>
    Private Const MESSAGEBOX_TITLE As String = "RFID Filter Example"

    ''' <summary>
    ''' Windows Forms controls, the clipboard and the common dialogs need a single-threaded
    ''' apartment.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New FrmMain)
    End Sub

    ''' <summary>
    ''' The logger is keyed to the declaring type, FrmMain. Callers test IsErrorEnabled before
    ''' building a message.
    ''' </summary>
    Private Shared ReadOnly log As ITraceLog = TraceLogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Rebuilds the tree from scratch: a root node tagged "S" with one child per filter name, each
    ''' tagged "F". Because the root's children start empty, child index intCount is always the node
    ''' just added. EndUpdate sits after the Try, so redrawing resumes even when fetching fails,
    ''' leaving whatever nodes were added before the error.
    ''' </summary>
    Private Sub BuildTreeView()
        tvwMain.BeginUpdate()
        tvwMain.Nodes.Clear()
        Try
            Dim strLayer As String = [Global].HostName()
            Dim intCount As Int32
            With tvwMain
                .Nodes.Add(New TreeNode(strLayer))
                .Nodes.Item(0).Tag = "S"
                Dim strFilters As String() = FilterUtilities.GetFilters()
                For intCount = 0 To strFilters.Length - 1
                    .Nodes.Item(0).Nodes.Add(New TreeNode(strFilters(intCount)))
                    .Nodes.Item(0).Nodes.Item(intCount).Tag = "F"
                Next
            End With
        Catch conf As InvalidConfigurationException
            If (log.IsErrorEnabled) Then
                log.Error("FrmMain::BuildTreeView() : Error creating TreeView. Unable to fetch data from configuration file.", conf)
            End If
            ErrorOutput("Error creating TreeView." & ControlChars.CrLf & "Unable to fetch data from configuration file.", conf)
        Catch ex As Exception
            If (log.IsErrorEnabled) Then
                log.Error("FrmMain::BuildTreeView() : Error creating TreeView.", ex)
            End If
            ErrorOutput("Error creating TreeView.", ex)
        End Try
        tvwMain.EndUpdate()
    End Sub

    ''' <summary>
    ''' Writes navy text at the caret. Every write moves the caret to the end, so SelectedText
    ''' appends. A newline is prefixed only when the pane already has text, so the first entry has
    ''' no blank line above it.
    ''' </summary>
    Private Sub ResultOutput(ByVal op As String)
        Dim strText As String = String.Empty
        With rtxtOutput
            .Focus()
            .SelectionColor = Color.Navy
            If .Text <> String.Empty Then
                strText = ControlChars.NewLine
            End If
            strText = strText & op
            .SelectedText = strText
            .SelectionStart = .Text.Length
            .ScrollToCaret()
        End With
    End Sub

    ''' <summary>
    ''' Same append scheme as ResultOutput, but in red. When an exception is given, two carriage
    ''' returns separate the message from "Error Details" and the exception's message.
    ''' </summary>
    Private Sub ErrorOutput(ByVal op As String, Optional ByVal ex As Exception = Nothing)
        With rtxtOutput
            Dim str As System.Text.StringBuilder = New System.Text.StringBuilder
            If .Text <> String.Empty Then str.Append(ControlChars.NewLine)
            str.Append(op)
            If ex IsNot Nothing Then
                str.Append(ControlChars.Cr, 2)
                str.Append("Error Details : ")
                str.Append(ex.Message)
            End If
            .Focus()
            .SelectionColor = Color.Red
            .SelectedText = str.ToString()
            .SelectionStart = .Text.Length
            .ScrollToCaret()
        End With
    End Sub

    ''' <summary>
    ''' Failures are only logged, because the form is already disposed by then and the pane can't be
    ''' written.
    ''' </summary>
    Private Sub ExitApplication()
        Try
            Me.Dispose()
            Application.Exit()
        Catch ex As Exception
            If (log.IsErrorEnabled) Then
                log.Error("FrmMain::ExitApplication() : Error during application exit.", ex)
            End If
        End Try
    End Sub

    Private Sub SaveOutput()
        dlgSave.Filter = "Rich Text Format(*.rtf)|*.rtf|Plain Text(*.txt)|*.txt"
        dlgSave.FilterIndex = 1
        dlgSave.AddExtension = True
        ' The default name carries the day, month and two-digit year, then the 24-hour time.
        ' FilterIndex 1 preselects the .rtf entry.
        dlgSave.FileName = "FilterLog_" & DateTime.Now.ToString("ddMMyy_HHmmss")
        If dlgSave.ShowDialog() = DialogResult.OK Then
            Dim filename As String = dlgSave.FileName
            ' For "Log.rtf", intIndex is 3 and Substring(4, 3) gives "rtf". A name with no dot
            ' gives -1, so the whole name is compared and falls to Case Else.
            Dim intIndex As Int32 = filename.LastIndexOf("."c)
            Dim strType As String = filename.Substring(intIndex + 1, filename.Length - (intIndex + 1))
            Dim streamType As RichTextBoxStreamType
            Select Case strType
                Case "rtf"
                    streamType = RichTextBoxStreamType.RichText
                Case "txt"
                    streamType = RichTextBoxStreamType.PlainText
                Case Else
                    streamType = RichTextBoxStreamType.PlainText
            End Select
            ' Any extension other than lower-case "rtf" saves as plain text.
            rtxtOutput.SaveFile(filename, streamType)
            MsgBox("File Successfully Saved", MsgBoxStyle.Information, MESSAGEBOX_TITLE)
        End If
    End Sub

    ''' <summary>
    ''' Calls from another thread are re-queued onto the window's thread and return at once. The
    ''' queued call re-enters this method and takes the direct path.
    ''' </summary>
    Private Sub DisplayEventData(ByVal str As String)
        ' Events come on the server's callback thread; the pane is written on the window's own.
        If InvokeRequired Then
            BeginInvoke(New FilterUtilities.LocalEventHandler(AddressOf DisplayEventData), str)
            Return
        End If
        Try
            ResultOutput(str)
        Catch ex As Exception
            If (log.IsErrorEnabled) Then
                log.Error("FrmMain::DisplayEventData() : Error creating Tree View.", ex)
            End If
            ErrorOutput("Error while displaying the event data " & ControlChars.NewLine & ex.Message & ControlChars.NewLine)
        End Try
    End Sub

    Private Sub FrmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Cursor.Current = Cursors.WaitCursor
        AddHandler FilterUtilities.LocalMessage, AddressOf DisplayEventData
        BuildTreeView()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub tvwMain_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvwMain.AfterSelect
        Cursor.Current = Cursors.WaitCursor
        With tvwMain
            ' Convert.ToString turns a missing Tag into an empty string. The root node and any
            ' untagged node are therefore ignored, and only filter nodes trigger ConnectFilter.
            If Convert.ToString(.SelectedNode.Tag) = "F" Then
                Try
                    FilterUtilities.ConnectFilter(.SelectedNode.Text)
                    lblSelFilter.Text = "Selected Filter : " & .SelectedNode.Text
                    ResultOutput("Selected Filter = " & .SelectedNode.Text)
                Catch ex As Exception
                    If (log.IsErrorEnabled) Then
                        log.Error("FrmMain::tvwMain_AfterSelect() : Error while displaying the Filter Events.", ex)
                    End If
                    ErrorOutput("Error while displaying the Filter Events " & ControlChars.NewLine & ex.Message & ControlChars.NewLine)
                End Try
            End If
        End With
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub FrmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Cursor.Current = Cursors.WaitCursor
        ' Detaching stops the shared event from calling into a form that is closing.
        RemoveHandler FilterUtilities.LocalMessage, AddressOf DisplayEventData
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub mnuRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRefresh.Click
        Cursor.Current = Cursors.WaitCursor
        ' The pane is cleared first, so any error from the rebuild appears on its own.
        rtxtOutput.Clear()
        BuildTreeView()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuExit.Click
        ExitApplication()
    End Sub

    Private Sub mnuClearAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuClearAll.Click
        rtxtOutput.Clear()
    End Sub

    Private Sub mnuCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCopy.Click
        rtxtOutput.Select(0, rtxtOutput.TextLength)
        rtxtOutput.Copy()
        ' Collapsing the selection to the end is needed, because the next write uses SelectedText
        ' and would otherwise replace the whole text.
        rtxtOutput.Select(rtxtOutput.TextLength, 0)
    End Sub

    Private Sub mnuSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSave.Click
        SaveOutput()
    End Sub

    Private Sub cmnuClearAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuClearAll.Click
        rtxtOutput.Clear()
    End Sub

    Private Sub cmnuCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuCopy.Click
        rtxtOutput.Select(0, rtxtOutput.TextLength)
        rtxtOutput.Copy()
        rtxtOutput.Select(rtxtOutput.TextLength, 0)
    End Sub

    Private Sub cmnuSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuSave.Click
        SaveOutput()
    End Sub
End Class
