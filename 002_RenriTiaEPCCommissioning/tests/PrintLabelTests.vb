Imports RenriTia.EPCCommissioning.Forms
Imports RenriTia.RFID

''' <summary>
''' Print: labels commissioned as SSCC-96 tags through a reader of the RFID stand-in, from 002's
''' main window.
''' </summary>
Public Class PrintLabelTests
    Inherits MainWindow

    ''' <summary>Print > the label master, trade item, reader, two labels, PO and Parcel > Print.</summary>
    Private Function StartPrinting(po As String) As PrintIndividualLabel
        Dim name As String = Unique("Prt")
        NewLabelMaster(name)
        NewTradeItem(name)
        Dim form As Form = Menu("mnuPrintLabel")
        Pick(form, "cboLabelMaster", name)
        Pick(form, "cboTradeItem", name)
        Pick(form, "cboReader", "READER00001")
        Field(form, "txtNoOfLabels").Text = "2"
        Field(form, "txtPurchaseOrder").Text = po
        Click(form, "cmdPrint")
        Return main.MdiChildren.OfType(Of PrintIndividualLabel)().Last()
    End Function

    Private Function Preview(details As PrintIndividualLabel, weight As String) As ViewLabel
        Field(details, "txtTrackBol").Text = "1Z999"
        Field(details, "txtWeight").Text = weight
        Field(details, "txtDimension").Text = "10x10x10"
        Click(details, "cmdContinue")
        Return main.MdiChildren.OfType(Of ViewLabel)().LastOrDefault()
    End Function

    ''' <summary>The first bytes of the tag's memory, read through the RFID client library.</summary>
    Private Shared Function TagMemory() As Byte()
        Dim inParams As New Hashtable From {{RFIDInParamOpCode.StartAddress, 0}, {RFIDInParamOpCode.Length, 12}}
        Dim outParams As Hashtable = Nothing
        RFIDUtilsReader.GetReaderObjectByReaderId("READER00001").Execute(RFIDCommandOpCode.ReadTagData, inParams, outParams)
        Return CType(outParams("Tags"), RFIDTag())(0).TagData
    End Function

    Private Shared Function Bits(bytes As Byte(), first As Integer, count As Integer) As Long
        Dim value As Long = 0
        For i As Integer = first To first + count - 1
            value = value * 2 + ((bytes(i \ 8) >> (7 - i Mod 8)) And 1)
        Next
        Return value
    End Function

    <Fact>
    Public Sub LabelsAreCommissionedOntoTheTagInFrontOfTheReaderAndStoredWithSerialsCountingOnAcrossRuns()
        TagField.Place("E0070000A1B2C305 EMSLRP READER00001")
        Dim po As String = Unique("PO")
        Dim details As PrintIndividualLabel = StartPrinting(po)
        Assert.Equal("Details of Label 1 of 2", details.Text)
        Dim label1 As ViewLabel = Preview(details, "12.5")
        Click(label1, "cmdContinue")
        Assert.True(boxes.Last.StartsWith("SSCC Code successfully Created & Verified"), label1.ErrProvider1.GetError(label1.cmdContinue))
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM Label_Item WHERE PO = @p0 AND TrackNo = '1Z999' AND Weight = 12.5", po)))

        ' SSCC-96 of the configured company prefix 0614141, filter 2, extension digit 1 and the
        ' serial reference after the configured 100.
        Dim tag As Byte() = TagMemory()
        Assert.Equal(&H31L, Bits(tag, 0, 8))
        Assert.Equal(2L, Bits(tag, 8, 3))
        Assert.Equal(5L, Bits(tag, 11, 3))
        Assert.Equal(614141L, Bits(tag, 14, 24))
        Assert.Equal(1000000101L, Bits(tag, 38, 34))
        Assert.Equal(0L, Bits(tag, 72, 24))

        ' Label 2 follows; with no tag in front of the reader it is not written and nothing is stored.
        details = main.MdiChildren.OfType(Of PrintIndividualLabel)().Last()
        Assert.Equal("Details of Label 2 of 2", details.Text)
        TagField.Place()
        Dim label2 As ViewLabel = Preview(details, "3")
        Click(label2, "cmdContinue")
        Assert.Equal("Unable to write to Tag", boxes.Last)
        Assert.False(label2.IsDisposed)
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM Label_Item WHERE PO = @p0", po)))

        ' Another print run in the same session goes on from the serials used (label 2 took 102).
        TagField.Place("E0070000A1B2C305 EMSLRP READER00001")
        Dim label3 As ViewLabel = Preview(StartPrinting(Unique("PO")), "1")
        Click(label3, "cmdContinue")
        Assert.Equal(1000000103L, Bits(TagMemory(), 38, 34))
    End Sub

    <Fact>
    Public Sub AnEmptyOrNonNumericWeightIsRefused()
        Dim details As PrintIndividualLabel = StartPrinting(Unique("PO"))
        Assert.Null(Preview(details, ""))
        Assert.Equal("One or more mandatory fields does't contain data", boxes.Last)
        Assert.Null(Preview(details, "heavy"))
        Assert.Equal("One or more mandatory fields does't contain data", boxes.Last)
    End Sub
End Class
