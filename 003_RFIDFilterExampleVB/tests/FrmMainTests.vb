''' <summary>
''' 003's jobs through its main form, against the RFID server stand-in that the test command starts.
''' </summary>
Public Class FrmMainTests
    Implements IDisposable

    Private ReadOnly form As New FrmMain

    Public Sub New()
        TagField.Place("0A0B0C0D EMSHMS READER00001")
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
        form.Dispose()
    End Sub

    <Fact>
    Public Sub TheTreeShowsTheServerAndItsFilters()
        Dim server As TreeNode = form.tvwMain.Nodes(0)
        Assert.Equal("localhost", server.Text)
        Assert.Equal({"DockDoor", "Shelf"}, server.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
    End Sub

    <Fact>
    Public Sub ASelectedFilterShowsItsEventsAsTheyArriveWrittenOnTheWindowsThreadAndCopied()
        Dim writers As New HashSet(Of Integer)
        AddHandler form.rtxtOutput.TextChanged, Sub() writers.Add(Threading.Thread.CurrentThread.ManagedThreadId)
        form.tvwMain.SelectedNode = form.tvwMain.Nodes(0).Nodes(0)
        Assert.Contains("Selected Filter = DockDoor", form.rtxtOutput.Text)
        Assert.True(WaitFor(Function() form.rtxtOutput.Text.Contains("[READER00001] Response received")), form.rtxtOutput.Text)
        Assert.Contains("0A 0B 0C 0D", form.rtxtOutput.Text)

        ' Taking the tag away changes the tags at the reader: an aggregate event.
        TagField.Place()
        Assert.True(WaitFor(Function() form.rtxtOutput.Text.Contains("Tags Changed")), form.rtxtOutput.Text)
        Assert.Equal({Threading.Thread.CurrentThread.ManagedThreadId}, writers)

        ' Copy takes the whole pane, and the next event goes after it.
        form.mnuCopy.PerformClick()
        Dim copied As String = form.rtxtOutput.Text
        Assert.Equal(copied, Clipboard.GetText())
        TagField.Place("0A0B0C0D EMSHMS READER00001")
        Assert.True(WaitFor(Function() form.rtxtOutput.Text.Length > copied.Length), form.rtxtOutput.Text)
        Assert.StartsWith(copied, form.rtxtOutput.Text)

        form.mnuClearAll.PerformClick()
        Assert.Equal("", form.rtxtOutput.Text)
    End Sub
End Class
