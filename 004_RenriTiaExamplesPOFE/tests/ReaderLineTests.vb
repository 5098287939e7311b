Imports RenriTia.Examples.POFE.POFECommon
Imports RenriTia.RFID

''' <summary>
''' 004's reader line from its main window: order lines queued, then written and verified on tags
''' that move between the stations' readers of the RFID stand-in (by its tag field file).
''' </summary>
Public Class ReaderLineTests
    Inherits POFEWindow

    Private ReadOnly drugA As String = Unique("DrA")
    Private ReadOnly drugB As String = Unique("DrB")

    Public Sub New()
        ' The line starts empty: lines of earlier runs are reset (which empties the queue) and removed.
        Click(Menu("mnuReaderManager"), "cmdReset")
        Scalar("DELETE FROM OrderDetail")
        NewDrug(drugA, "A", "10")
        NewDrug(drugB, "B", "10")
    End Sub

    Private Shared Function LineOf(patientId As String) As Long
        Return CLng(Scalar("SELECT DetailId FROM OrderDetail WHERE OrderId = @p0", OrderOf(patientId)))
    End Function

    Private Shared Function Status(detailId As Long) As String
        Return CStr(Scalar("SELECT Status FROM OrderDetail WHERE DetailId = @p0", detailId))
    End Function

    ''' <summary>Puts the tag in front of the reader and waits for the line to take the status.</summary>
    Private Shared Sub MoveTag(serial As String, reader As String, detailId As Long, expected As String)
        TagField.Place(serial & " EMSLRP " & reader)
        Assert.True(WaitFor(Function() Status(detailId) = expected), reader & ": " & Status(detailId) & " instead of " & expected)
        ' Station 1 marks the line before it writes the tag, so the tag moves on once it holds the mark.
        If expected = "B" Then Assert.True(WaitFor(Function() TagText(reader).Substring(11, 1) = "B"), TagText(reader))
    End Sub

    ''' <summary>The tag's first bytes, read through the RFID client library.</summary>
    Private Shared Function TagText(reader As String) As String
        Dim inParams As New Hashtable From {{RFIDInParamOpCode.StartAddress, 0}, {RFIDInParamOpCode.Length, 18}}
        Dim outParams As Hashtable = Nothing
        RFIDUtilsReader.GetReaderObjectByReaderId(reader).Execute(RFIDCommandOpCode.ReadTagData, inParams, outParams)
        Return Text.Encoding.ASCII.GetString(CType(outParams("Tags"), RFIDTag())(0).TagData)
    End Function

    <Fact>
    Public Sub LinesAreQueuedWrittenDispensedAndVerifiedStationByStation()
        Dim patientA As String = Unique(""), patientB As String = Unique("")
        NewOrder(patientA, drugA, "5")
        NewOrder(patientB, drugB, "7")
        Dim lineA As Long = LineOf(patientA), lineB As Long = LineOf(patientB)
        Assert.True(WaitFor(Function() Status(lineA) = "Q" AndAlso Status(lineB) = "Q"))

        MoveTag("E00700000000AA01", "READER00001", lineA, "B")
        Dim frame As String = lineA.ToString("D10") & "AB" & New String(Chr(0), 6)
        Assert.Equal(frame, TagText("READER00001"))
        MoveTag("E00700000000AA01", "READER00002", lineA, "C")
        Assert.Equal(lineA.ToString("D10") & "AC00005" & Chr(0), TagText("READER00002"))
        MoveTag("E00700000000AA01", "READER00004", lineA, "V")

        MoveTag("E00700000000BB02", "READER00001", lineB, "B")
        MoveTag("E00700000000BB02", "READER00003", lineB, "C")
        MoveTag("E00700000000BB02", "READER00004", lineB, "V")

        Dim board As Form = Menu("mnuOrderManager")
        Dim processed As DataSet = CType(Field(board, "udgProcessed"), DataGrid).DataSource
        Assert.Equal(2, processed.Tables("DrugMaster").Rows.Cast(Of DataRow)().Count(Function(r) r("Order Status").Equals("Processed")))
    End Sub

    <Fact>
    Public Sub AQuantityThatDoesNotMatchIsAnErrorAndResetStartsTheLinesAgain()
        Dim patient As String = Unique("")
        NewOrder(patient, drugA, "5")
        Dim line As Long = LineOf(patient)
        Assert.True(WaitFor(Function() Status(line) = "Q"))
        MoveTag("E00700000000CC03", "READER00001", line, "B")
        MoveTag("E00700000000CC03", "READER00002", line, "C")
        ' The quantity on the tag is changed to 9 before it reaches station 4.
        Dim inParams As New Hashtable From {{RFIDInParamOpCode.StartAddress, 12}, {RFIDInParamOpCode.WriteData, Text.Encoding.ASCII.GetBytes("00009")}}
        Dim outParams As Hashtable = Nothing
        RFIDUtilsReader.GetReaderObjectByReaderId("READER00002").Execute(RFIDCommandOpCode.WriteTagData, inParams, outParams)
        MoveTag("E00700000000CC03", "READER00004", line, "E")

        NewOrder(Unique(""), drugB, "3")
        Dim manager As Form = Menu("mnuReaderManager")
        Assert.True(WaitFor(Function() ReaderJobs.orderQueue.Size > 0))
        Click(manager, "cmdReset")
        Assert.Equal(0, ReaderJobs.orderQueue.Size)
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM OrderDetail WHERE Status <> 'A'")))
    End Sub
End Class
