''' <summary>
''' 001's jobs through its main form, against the RFID server stand-in that the test command starts.
''' </summary>
Public Class MainFormTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test starts with its own
    ''' form and with the tag field the constructor placed.
    ''' </summary>
    Private ReadOnly form As New MainForm

    Public Sub New()
        ' The text splits on spaces into serial, type and reader, so one tag of type EMSLRP sits
        ' in front of READER00001 unless a test places others.
        TagField.Place("E0070000A1B2C301 EMSLRP READER00001")
        ' Showing the form runs its Load, which fills the tree and creates the handles that the
        ' clicks and selections below need.
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    Private Function Reader(id As String) As TreeNode
        ' The readers are the children of the first top node, the server; First throws when no
        ' child has that text, so a missing reader fails the test before any NotNull check.
        Return form.tvwMain.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = id)
    End Function

    ''' <summary>Selects the reader and the command, types the parameters and presses Execute.</summary>
    Private Sub Execute(readerId As String, command As String, ParamArray values As String())
        form.tvwMain.SelectedNode = Reader(readerId)
        form.cboReaderCommands.SelectedItem = command
        ' The parameter boxes are ordered by their Top position, so the values are typed in the
        ' order the fields appear, top to bottom.
        Dim boxes As List(Of TextBox) = form.gbxParameters.Controls.OfType(Of TextBox)().OrderBy(Function(b) b.Top).ToList()
        ' A command must get exactly as many values as it has parameter boxes; Continuous Read,
        ' for instance, takes none.
        Assert.Equal(values.Length, boxes.Count)
        For i As Integer = 0 To values.Length - 1
            boxes(i).Text = values(i)
        Next
        form.cmdExecute.PerformClick()
    End Sub

    <Fact>
    Public Sub TheTreeListsTheServerAndItsReaders()
        Assert.Equal("localhost", form.tvwMain.Nodes(0).Text)
        Assert.NotNull(Reader("READER00001"))
        Assert.NotNull(Reader("READER00020"))
        form.tvwMain.SelectedNode = Reader("READER00020")
        Assert.Equal("SAMSys - MP9320", form.lblReaderDesc.Text)
        Assert.Contains("Read Tag ID", form.cboReaderCommands.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub AWriteThenAReadShowsTheWrittenBytes()
        ' Three bytes go in at address 4, so the read of eight bytes from 0 below shows four zero
        ' bytes, then 41 42 43, then one zero byte.
        Execute("READER00001", "Write Tag Data", "4", "3", "0x41, 0x42 43h", "3000")
        ' The output text is the failure message, so a timeout shows what the form actually
        ' printed.
        Assert.True(WaitFor(Function() form.txtOutput.Text.Contains("Response received")), form.txtOutput.Text)
        form.mnuClear.PerformClick()
        Assert.Equal("", form.txtOutput.Text)

        Execute("READER00001", "Read Tag Data", "0", "8", "3000")
        Assert.True(WaitFor(Function() form.txtOutput.Text.Contains("00 00 00 00 41 42 43 00")), form.txtOutput.Text)
        Assert.Contains("Command sent", form.txtOutput.Text)
    End Sub

    <Fact>
    Public Sub AReaderErrorArrivesWithItsDescription()
        ' With no arguments the field file holds no tags, so every reader answers with no tag.
        TagField.Place()
        Execute("READER00001", "Read Tag Data", "0", "8", "3000")
        Assert.True(WaitFor(Function() form.txtOutput.Text.Contains("No tag in the field of reader READER00001")), form.txtOutput.Text)
        Assert.Contains("ErrorCode : NoTag", form.txtOutput.Text)
    End Sub

    <Fact>
    Public Sub TagsReadContinuouslyAreWrittenOnTheWindowsThreadAndCopiedAndLaterOutputFollows()
        Dim writers As New HashSet(Of Integer)
        AddHandler form.txtOutput.TextChanged, Sub() writers.Add(Threading.Thread.CurrentThread.ManagedThreadId)
        TagField.Place()
        Execute("READER00003", "Continuous Read")
        For Each serial As String In {"E0070000A1B2C311", "E0070000A1B2C312", "E0070000A1B2C313"}
            ' Each call rewrites the whole field, so only the newest serial is in front of
            ' READER00003.
            TagField.Place(serial & " EMSLRP READER00003")
            ' For E0070000A1B2C311, Substring(14) is "11", so the expected text is "A1 B2 C3 11".
            Dim shown As String = "A1 B2 C3 " & serial.Substring(14)
            Assert.True(WaitFor(Function() form.txtOutput.Text.Contains(shown)), form.txtOutput.Text)
        Next
        ' The program refuses Stop Continuous Read for EMS readers, so the test stops it at the server.
        RenriTia.RFID.RFIDUtilsReader.GetReaderObjectByReaderId("READER00003").Execute(RenriTia.RFID.RFIDCommandOpCode.StopContinuousRead, Nothing, Nothing)
        ' Every TextChanged handler ran on the test's own thread, the one that created the form.
        Assert.Equal({Threading.Thread.CurrentThread.ManagedThreadId}, writers)

        form.mnuCopy.PerformClick()
        Dim copied As String = form.txtOutput.Text
        Assert.Equal(copied, Clipboard.GetText())
        ' The next output goes after the copied text.
        Execute("READER00001", "Read Tag Data", "900", "8", "3000")
        Assert.StartsWith(copied, form.txtOutput.Text)
        Assert.Contains("Enter a value between 0 and 735", form.txtOutput.Text)
    End Sub

    <Theory>
    <InlineData("Read Tag Data", "900|8|3000", "For StartAddress" & vbCrLf & "Enter a value between 0 and 735")>
    <InlineData("Write Tag Data", "0|3|0x41 0x42|3000", "Enter 3 bytes.")>
    <InlineData("Write Tag Data", "0|1|0x1FF|3000", "Execution Failed")>
    Public Sub BadParametersAreRefusedWithTheirMessage(command As String, values As String, message As String)
        ' "900|8|3000" becomes three values, one for each parameter box.
        Execute("READER00001", command, values.Split("|"c))
        Assert.Contains(message, form.txtOutput.Text)
        ' A refused parameter never reaches the server, so the sent notice is absent.
        Assert.DoesNotContain("Command sent", form.txtOutput.Text)
    End Sub

    <Fact>
    Public Sub AnOptionalParameterThatDoesNotParseIsLeftOut()
        ' "soon" is typed into the only parameter box of Read Tag ID; the tag ID is still read and
        ' nothing fails.
        Execute("READER00001", "Read Tag ID", "soon")
        Assert.True(WaitFor(Function() form.txtOutput.Text.Contains("E0 07 00 00 A1 B2 C3 01")), form.txtOutput.Text)
        Assert.DoesNotContain("Execution Failed", form.txtOutput.Text)
    End Sub
End Class
