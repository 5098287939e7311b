' Previews one shipping label. On Continue, it writes an SSCC-96 byte sequence to an RFID tag,
' reads the tag back, and saves the label only when the read-back bytes match what was written.
' The click handler turns the bytes into space-separated "0x" hex text and sends the write and the
' read through vendor-specific methods for EMS and SAMSYS readers. Each of these picks a command
' code, sizes and fills a positional parameter array, and calls ExecuteReaderCommand. That method
' attaches reader event handlers, converts the strings into a typed table keyed by opcode with
' GetParamInput, and runs the command. The tag method then detaches the handlers and pulls the tag
' bytes out as decimal strings with GetParamOutput, and the form-level fields mReader,
' readerCommand, outParamHashTable and checkError carry state between these calls.
Imports System.IO
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports RenriTia.EPCCommissioning.EPCEntity
Imports RenriTia.EPCCommissioning.Admin
Imports RenriTia.EPCEntity
Imports RenriTia.Tools
Imports RenriTia.RFID

Namespace Forms
    Public Class ViewLabel

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

        End Sub

#Region "Delegate Declaration"
        ''' <summary>
        ''' Signature of the local event that HandlerOne raises with the text it built from each
        ''' reader event.
        ''' </summary>
        Delegate Sub LocalEventHandler(ByVal str As String)
#End Region

#Region "Local Variables Declarations"
        ''' <summary>
        ''' Set from Common.LabelItem at load; cmdContinue_Click gives it the verified SSCC and
        ''' calls Create on it.
        ''' </summary>
        Private labelItm As LabelItem
        ''' <summary>
        ''' Command code chosen by GetReadWriteCommand and shared by the tag methods; GetParamInput
        ''' declares a local of the same name that hides this field inside that method.
        ''' </summary>
        Private readerCommand As Integer
        ''' <summary>
        ''' Assigned by GetReadWriteCommand; GetCommandParameters, ExecuteReaderCommand,
        ''' GetParamInput and the event registration methods all read it, so a read or write must
        ''' start with GetReadWriteCommand.
        ''' </summary>
        Private mReader As RenriTia.RFID.IRFIDReader
        ''' <summary>
        ''' Keeps the wrapped delegate that was attached to the reader, because removing it from the
        ''' reader's events needs that same instance.
        ''' </summary>
        Private readerEventHandler As RenriTia.RFID.RFIDReaderEventHandler = Nothing
        ''' <summary>
        ''' Raised by HandlerOne and handled by DisplayEventData once AddLocalEventHandler has
        ''' attached it.
        ''' </summary>
        Private Event lEventHandler As LocalEventHandler
        ''' <summary>
        ''' True while handlers are attached; RegisterEvents checks it so that it never attaches
        ''' them a second time.
        ''' </summary>
        Private readerEventStatus As Boolean
        ''' <summary>
        ''' Lock object that serializes HandlerOne calls.
        ''' </summary>
        Private displayLockObject As New Object
        ''' <summary>
        ''' Output table from the most recent Execute; ExecuteReaderCommand clears it first, and the
        ''' tag methods then pass it to GetParamOutput.
        ''' </summary>
        Private outParamHashTable As Hashtable
        ''' <summary>
        ''' Set only by ErrorOutput; the tag methods turn it into a failed write (False) or a failed
        ''' read (Nothing).
        ''' </summary>
        Private checkError As Boolean = False
#End Region

        Private Sub ViewLabel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' Shows the label's place in the batch, for example label 2 of 5 gives "Preview Label
            ' 2 of 5".
            Me.Text = "Preview Label " & CurrentLabelNumber.ToString & " of " & NumberOfLabels.ToString
            Try
                ' The shared item is kept in labelItm so the Continue handler can store the SSCC
                ' on it and persist it after verification.
                labelItm = Common.LabelItem
                Me.lblContentDesc.Text = Common.ProductDescription
                Me.lblContentName.Text = Common.ProductName
                ' The += appends to the caption already in the label, after three spaces; the
                ' dimension label below works the same way.
                Me.lblWt.Text += "   " + Common.LabelItem.Weight.ToString
                Me.lblDimension.Text += "   " + Common.LabelItem.Size.ToString
                ' These three are blanked first so they stay empty when the label master lookup
                ' finds no row.
                Me.lblCarrierName.Text = ""
                Me.lblShipFromName.Text = ""
                Me.lblShipToName.Text = ""
                If Common.LabelItem.TrackNumber <> String.Empty Then
                    Me.lblTrackBolLabel.Text = "Tracking Number"
                    Me.lblTrackBol.Text = Common.LabelItem.TrackNumber
                End If
                ' This is checked after the tracking number, so when both values are present the
                ' BOL caption and value replace the tracking ones.
                If Common.LabelItem.BillOfLanding <> String.Empty Then
                    Me.lblTrackBolLabel.Text = "BOL Number"
                    Me.lblTrackBol.Text = Common.LabelItem.BillOfLanding
                End If
                Dim ds As System.Data.DataSet
                Dim labelMasterObj As New LabelMaster
                ds = labelMasterObj.GetDetailsByLabelId(Common.LabelItem.LabelMasterId)
                ' Only the first row of the first table is read; a DBNull in any of the three
                ' columns makes its CType cast throw, and the Catch below reports it.
                If ds.Tables(0).Rows.Count > 0 Then
                    Me.lblShipFromName.Text = CType(ds.Tables(0).Rows(0)("ShipFromName"), String)
                    Me.lblShipToName.Text = CType(ds.Tables(0).Rows(0)("ShipToName"), String)
                    Me.lblCarrierName.Text = CType(ds.Tables(0).Rows(0)("CarrierName"), String)
                End If

            Catch ex As Exception
                ' On failure the form stays open, showing whatever fields were filled before the
                ' exception.
                MsgBox("Operation Failed" + vbCrLf + vbCrLf + "Details:" + vbCrLf + ex.Message)
            Finally
            End Try
        End Sub

        Private Sub cmdContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdContinue.Click
            Cursor.Current = Cursors.WaitCursor
            Dim hexStringWithSep As String
            Dim recvData() As String
            Dim bytesWritten As Byte()
            Dim bytesRead As Byte()

            ' Clears any error icon left by an earlier failed attempt; WriteToTag and ReadFromTag
            ' set it again if this attempt fails.
            ErrProvider1.SetError(cmdContinue, "")
            Try
                ' These bytes are both the data to write and the reference for the read-back
                ' comparison.
                bytesWritten = CreateSSCC96()
                ' Example: bytes {48, 5} become {"0x30","0x5"} and then "0x30 0x5"; Hex does not
                ' zero-pad, and GetParamInput still reads each token as base 16 because it
                ' contains an x.
                hexStringWithSep = StringWithSeparator(ConvertToHex(bytesWritten), " ")
                ' False covers an unsupported vendor, a reader-reported error and any exception;
                ' when there is detail, it is already on the error provider.
                If WriteToTag(hexStringWithSep) = False Then
                    MsgBox("Unable to write to Tag", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly)
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End If
                'Now do a reverse calculation
                'Return the serial ref and decode the SSCC
                recvData = ReadFromTag()
                ' Nothing means the vendor is unsupported, the read threw, checkError was set, or
                ' the reader returned no tag.
                If Not recvData Is Nothing Then
                    ' The read values are decimal text, so {"48","5"} becomes {48, 5}.
                    bytesRead = ConvertStringArrayToByteArray(recvData)
                    Dim objSSCCComponents As String
                    objSSCCComponents = DecodeSSCC(bytesRead)
                    ' Both sides are rendered the same way, as concatenated decimal values, so
                    ' {48, 5} gives "485" for the written and the read bytes alike.
                    Dim write As String = ConvertByteArrayToString(bytesWritten)
                    Dim read As String = ConvertByteArrayToString(bytesRead)
                    ' This string equality is the only verification; on a mismatch no label is
                    ' created and the form stays open for another attempt.
                    If write = read Then
                        Dim buildString As New System.Text.StringBuilder
                        buildString.Append("SSCC Code successfully Created & Verified")
                        buildString.Append(vbCrLf)
                        buildString.Append("Wrote = " + write)
                        buildString.Append(vbCrLf)
                        buildString.Append("Read  = " + read)
                        buildString.Append(vbCrLf)
                        buildString.Append(vbCrLf)
                        ' CompanyPrefix, CurrentSerialReference, ExtensionDigit and FilterValue
                        ' are shared values read as they stand at this moment.
                        buildString.Append("Company Prefix = ")
                        buildString.Append(CompanyPrefix)
                        buildString.Append(vbCrLf)
                        buildString.Append("Serial Reference = ")
                        buildString.Append(CurrentSerialReference)
                        buildString.Append(vbCrLf)
                        buildString.Append("Extension Digit = ")
                        buildString.Append(ExtensionDigit)
                        buildString.Append(vbCrLf)
                        buildString.Append("Filter Value = ")
                        buildString.Append(FilterValue)

                        MsgBox(buildString.ToString)
                        'Label Create
                        labelItm.SSCC = read
                        labelItm.Create()
                        ' While labels remain in the batch, the next label's form opens under the
                        ' same MDI parent; after the last label nothing further opens.
                        If CurrentLabelNumber < NumberOfLabels Then
                            Dim printIndividualLabelDialog As New PrintIndividualLabel
                            printIndividualLabelDialog.MdiParent = Me.MdiParent
                            printIndividualLabelDialog.Show()
                        End If
                        ' The form is disposed after a verified write whether or not another label
                        ' form was opened.
                        Dispose()
                    Else
                        MsgBox("Verification Failed" + vbCrLf + "SSCC and Tag Value Mismatch")
                    End If
                Else
                    MsgBox("Read/Write operation to Tag Failed", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly)
                End If
            Catch ex As Exception
                MsgBox("Operation Failed" + vbCrLf + vbCrLf + "Details:" + vbCrLf + ex.Message)
            Finally
                ' Runs on every path, including the early Exit Sub after a failed write.
                Cursor.Current = Cursors.Default
            End Try

        End Sub

        ''' <summary>
        ''' Despite its name, it maps each character to its character code in hex with no prefix,
        ''' for example "AB" gives {"41","42"}; an empty string gives an empty array because the
        ''' upper bound is -1.
        ''' </summary>
        Private Function ConvertToDec(ByVal param As String) As String()
            Dim value As String
            Dim i As Integer
            value = param
            Dim values(param.Length - 1) As String
            For i = 0 To values.Length - 1
                values(i) = Hex(Asc(value.Substring(i, 1)))
            Next
            Return values
        End Function

        ''' <summary>
        ''' Example: {"0x30","0x5"} with " " gives "0x30 0x5"; a single element gets no separator
        ''' and an empty array gives an empty string.
        ''' </summary>
        Private Function StringWithSeparator(ByVal hexValues As String(), ByVal separator As String) As String
            Dim tempString As String
            Dim value As Integer
            tempString = String.Empty
            For value = 0 To hexValues.Length - 1
                tempString = tempString + hexValues(value)
                'separator would be added after every element except the last element of the array
                If value < hexValues.Length - 1 Then
                    tempString = tempString + separator
                End If
            Next
            Return tempString
        End Function


        ''' <summary>
        ''' Like ConvertToDec but with a "0x" prefix, so "A" gives {"0x41"}; ConvertHexArrayToString
        ''' reverses it.
        ''' </summary>
        Private Function ConvertToHex(ByVal param As String) As String()
            Dim value As String
            Dim i As Integer
            value = param
            Dim values(param.Length - 1) As String
            For i = 0 To values.Length - 1
                values(i) = Hex(Asc(value.Substring(i, 1)))
                values(i) = "0x" + values(i)
            Next
            Return values
        End Function

        ''' <summary>
        ''' Each byte becomes unpadded hex with "0x", so 10 gives "0xA" and 255 gives "0xFF".
        ''' </summary>
        Private Function ConvertToHex(ByVal param As Byte()) As String()
            Dim i As Integer
            Dim values(param.Length - 1) As String
            For i = 0 To values.Length - 1
                values(i) = Hex(param(i))
                values(i) = "0x" + values(i)
            Next
            Return values
        End Function

        ''' <summary>
        ''' StringBuilder.Append(Byte) writes the decimal value, and no separator is added, so {48,
        ''' 5} gives "485".
        ''' </summary>
        Private Function ConvertByteArrayToString(ByVal param As Byte()) As String
            Dim oString As New System.Text.StringBuilder
            Dim ch As Byte
            For Each ch In param
                oString.Append(ch)
            Next
            Return oString.ToString
        End Function

        ''' <summary>
        ''' Drops the first two characters, taken as the "0x" prefix, and parses the rest as base
        ''' 16, so {"0x41","0x42"} gives "AB"; an element shorter than two characters throws.
        ''' </summary>
        Private Function ConvertHexArrayToString(ByVal paramValue As String()) As String
            Dim stringValue As String = String.Empty
            Dim value As Integer
            For value = 0 To paramValue.Length - 1
                stringValue = stringValue + CType(Chr(Convert.ToInt32(paramValue(value).Substring(2), 16)), String)
            Next
            Return stringValue
        End Function

        ''' <summary>
        ''' Each element is a decimal character code, so {"65","66"} gives "AB".
        ''' </summary>
        Private Function ConvertDecArrayToString(ByVal paramValue As String()) As String
            Dim stringValue As String = String.Empty
            Dim value As Integer
            For value = 0 To paramValue.Length - 1
                stringValue = stringValue + CType(Chr(Convert.ToInt32(paramValue(value))), String)
            Next
            Return stringValue
        End Function

        ''' <summary>
        ''' Each entry is parsed as a decimal byte, the format GetParamOutput produces; non-numeric
        ''' text or a value outside 0 to 255 throws, and the caller's Catch reports it.
        ''' </summary>
        Private Function ConvertStringArrayToByteArray(ByVal paramValue As String()) As Byte()
            Dim ctr As Integer
            Dim bytesData(paramValue.Length - 1) As Byte
            For ctr = 0 To paramValue.Length - 1
                bytesData(ctr) = Convert.ToByte(paramValue(ctr))
            Next
            Return bytesData
        End Function

#Region "Read Write Tag Methods"
        ''' <summary>
        ''' The vendor name is upper-cased before matching, so case does not matter. The vendor
        ''' methods throw on reader errors instead of returning False; this Catch turns the
        ''' exception into an error-provider message and a False result.
        ''' </summary>
        Private Function WriteToTag(ByVal hexStringWithSep As String) As Boolean
            Dim sReaderVendor As String
            Dim errStr As String
            Try
                sReaderVendor = GetCurrentReader(RFIDReaderID).Vendor.ToUpper()
                Select Case sReaderVendor
                    Case "EMS"
                        Return WriteToEMSReaderTag(hexStringWithSep)
                    Case "SAMSYS"
                        Return WriteToSAMSYSReaderTag(hexStringWithSep)
                    Case Else
                        ' An unrecognised vendor returns False without setting any error text.
                        Return False
                End Select
            Catch ex As Exception
                errStr = "Write Operation Failed" + vbCrLf + ex.Message
                ErrProvider1.SetError(cmdContinue, errStr)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Same dispatch as WriteToTag, for reading; it returns Nothing for an unknown vendor or
        ''' any exception, with the message on the error provider.
        ''' </summary>
        Private Function ReadFromTag() As String()
            Dim sReaderVendor As String
            Dim errStr As String
            Try
                sReaderVendor = GetCurrentReader(RFIDReaderID).Vendor.ToUpper()

                Select Case sReaderVendor
                    Case "EMS"
                        Return ReadFromEMSReaderTag()
                    Case "SAMSYS"
                        Return ReadFromSAMSYSReaderTag()
                    Case Else
                        Return Nothing
                End Select
            Catch ex As Exception
                errStr = "Write Operation Failed" + vbCrLf + ex.Message
                ErrProvider1.SetError(cmdContinue, errStr)
                Return Nothing
            End Try
        End Function

        'Writing tag for EMS reader
        Private Function WriteToEMSReaderTag(ByVal hexStringWithSep As String) As Boolean
            ' The EMS write takes four positional values in the order of the reader's parameter
            ' list; a reader error comes back through GetParamOutput as an exception, which is
            ' rethrown to WriteToTag.
            Dim readerParamArray As ArrayList
            'Get the write command id
            Try
                ' Besides returning code 2 for an EMS write, this call sets mReader, which
                ' GetCommandParameters reads on the next line.
                readerCommand = GetReadWriteCommand(RFIDReaderID, True)
                'Get parameters for the command
                readerParamArray = GetCommandParameters(readerCommand)
                ' The array is sized to the reader's declared parameter count so GetParamInput's
                ' count check passes; the four assignments need at least four slots, and any slots
                ' past them stay Nothing.
                Dim paramValue(readerParamArray.Count - 1) As String
                paramValue(0) = "0"
                paramValue(1) = "12"
                ' GetParamInput's Byte[] branch splits this text on spaces and parses each token
                ' as base 16.
                paramValue(2) = hexStringWithSep
                paramValue(3) = "3000"

                ' ExecuteReaderCommand detaches the handlers itself when it throws, so the
                ' UnregisterEvents call below only matters on the success path.
                ExecuteReaderCommand(readerCommand, paramValue)
                UnregisterEvents()
                'Process the output
                Dim paraOutArray As String()
                ' The returned array is not used for a write; the call still matters because
                ' GetParamOutput throws when the output has an ErrorCode or ErrorDescription
                ' entry.
                paraOutArray = GetParamOutput(outParamHashTable)
                ' Success here means ErrorOutput has not set checkError.
                Return Not checkError
            Catch ex As Exception
                ' Only the message is carried forward; WriteToTag catches it and shows it on the
                ' error provider.
                Throw New Exception(ex.Message)
            End Try
        End Function

        Private Function ReadFromEMSReaderTag() As String()
            'This would be used to read the value from the tag
            Dim readerParamArray As ArrayList
            'Get the read command id
            Try
                ' Code 0 is the EMS read command.
                readerCommand = GetReadWriteCommand(RFIDReaderID, False)
                'Get parameters for the command
                readerParamArray = GetCommandParameters(readerCommand)
                ' Three values are filled; any further declared parameters stay Nothing and go
                ' through GetParamInput's normal conversion.
                Dim paramValue(readerParamArray.Count - 1) As String
                paramValue(0) = "0"
                paramValue(1) = "12"
                paramValue(2) = "3000"

                ExecuteReaderCommand(readerCommand, paramValue)
                UnregisterEvents()
                'Process the output
                Dim paraOutArray As String()
                ' For EMS this holds 12 bytes from offset 0 of the tag data, as decimal strings,
                ' or Nothing when the output has no "Tags" entry.
                paraOutArray = GetParamOutput(outParamHashTable)
                If checkError Then
                    Return Nothing
                Else
                    Return paraOutArray
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        'Writing tag for SAMSYS reader
        Private Function WriteToSAMSYSReaderTag(ByVal hexStringWithSep As String) As Boolean

            ' The SAMSYS write supplies only the data bytes; the slots for the reader's other
            ' parameters are left Nothing.
            Dim readerParamArray As ArrayList
            'Get the write command id
            Try
                ' Code 3 is the SAMSYS write command.
                readerCommand = GetReadWriteCommand(RFIDReaderID, True)
                'Get parameters for the command
                readerParamArray = GetCommandParameters(readerCommand)
                Dim paramValue(readerParamArray.Count - 1) As String
                ' GetParamInput converts the Nothing slots like any other value and ignores a
                ' failed conversion only for optional parameters.
                paramValue(0) = hexStringWithSep
                ExecuteReaderCommand(readerCommand, paramValue)
                UnregisterEvents()
                'Process the output
                Dim paraOutArray As String()
                paraOutArray = GetParamOutput(outParamHashTable)
                Return Not checkError
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Private Function ReadFromSAMSYSReaderTag() As String()
            Dim readerParamArray As ArrayList
            'Get the read command id
            Try
                ' Code 1 is the SAMSYS read command.
                readerCommand = GetReadWriteCommand(RFIDReaderID, False)
                'Get parameters for the command
                readerParamArray = GetCommandParameters(readerCommand)
                ' Every slot is Nothing, but the array itself is not, so GetParamInput still runs
                ' its count check and converts each parameter instead of returning an empty table.
                Dim paramValue(readerParamArray.Count - 1) As String
                'There are no parameters passed for SAMSYS read operation
                'but there could be an ExtensionData Byte which is anyway not used by SSCC96
                ExecuteReaderCommand(readerCommand, paramValue)
                UnregisterEvents()
                'Process the output
                Dim paraOutArray As String()
                ' For SAMSYS the returned strings are the decimal values of the tag's TagSN bytes.
                paraOutArray = GetParamOutput(outParamHashTable)
                If checkError Then
                    Return Nothing
                Else
                    Return paraOutArray
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

#End Region
#Region "Reader Method Calls"

#Region "Get Commands Parameters Methods"
        ''' <summary>
        ''' Vendor and direction select a fixed code (EMS read 0, EMS write 2, SAMSYS read 1, SAMSYS
        ''' write 3), which is returned only if the reader's command list contains it; otherwise
        ''' selectedCommandId keeps the Integer default of 0. It also stores the reader in mReader
        ''' for the other reader methods.
        ''' </summary>
        Private Function GetReadWriteCommand(ByVal paramReaderId As String, Optional ByVal writeMode As Boolean = False) As Integer
            '**********************************************************************
            '############################### CAUTION #################################
            '########################## Take Care while modifying ###################
            '*************************************************************************
            'Get the reader object from cache
            Dim command As RenriTia.RFID.RFIDCommandCodeInfo
            Dim selectedCommandId As Integer

            ' The reader is looked up by id on every call rather than cached between commands.
            mReader = GetCurrentReader(paramReaderId)
            Dim commandCodeInfo As RenriTia.RFID.RFIDCommandCodeInfo() = mReader.GetRFIDCommandCodeInfo
            Dim selectedIndexValue As Integer = 0
            For Each command In commandCodeInfo
                If (Not writeMode) Then
                    If (mReader.Vendor.ToUpper() = "EMS") Then
                        If (Convert.ToInt32(command.CmdCode) = 0) Then
                            selectedCommandId = Convert.ToInt32(command.CmdCode)
                            Exit For
                        End If
                    End If

                    If (mReader.Vendor.ToUpper() = "SAMSYS") Then
                        If (Convert.ToInt32(command.CmdCode) = 1) Then
                            selectedCommandId = Convert.ToInt32(command.CmdCode)
                            Exit For
                        End If
                    End If
                Else
                    If (mReader.Vendor.ToUpper() = "EMS") Then
                        If (Convert.ToInt32(command.CmdCode) = 2) Then
                            selectedCommandId = Convert.ToInt32(command.CmdCode)
                            Exit For
                        End If
                    End If

                    If (mReader.Vendor.ToUpper() = "SAMSYS") Then
                        If (Convert.ToInt32(command.CmdCode) = 3) Then
                            selectedCommandId = Convert.ToInt32(command.CmdCode)
                            Exit For
                        End If
                    End If
                End If
            Next

            GetReadWriteCommand = selectedCommandId

        End Function

        ' Param will contain the selected command Id of the Command from the UI
        Private Function GetCommandParameters(ByVal paramSelectedCommandId As Integer) As ArrayList
            '**********************************************************************
            '############################### CAUTION #################################
            '########################## Take Care while modifying ###################
            '*************************************************************************
            Dim command As RenriTia.RFID.RFIDCommandCodeInfo
            ' Uses the mReader stored by GetReadWriteCommand. When no code matches, the loop
            ' variable is left on the last entry visited, so the parameters of that command are
            ' returned.
            Dim commandCodeInfo As RenriTia.RFID.RFIDCommandCodeInfo()
            commandCodeInfo = mReader.GetRFIDCommandCodeInfo
            For Each command In commandCodeInfo
                If Convert.ToInt32(command.CmdCode) = paramSelectedCommandId Then
                    Exit For
                End If
            Next
            'Below Function Would return the command Info from the selected Reader
            Dim rdrCommandInfo As RenriTia.RFID.RFIDCommandInfo
            rdrCommandInfo = mReader.GetRFIDCommandInfo(command.CmdCode)
            ' The order of this list fixes the positions the callers fill in paramValue, and
            ' GetParamInput pairs values with parameters in the same order.
            Return rdrCommandInfo.ParameterInfo
        End Function

#End Region
#Region "Execute Command Method Call"
        Public Sub ExecuteReaderCommand(ByVal paramSelectedCommandId As Integer, ByVal paramInputParameters As String())
            Dim command As RenriTia.RFID.RFIDCommandCodeInfo
            Dim commandCodeInfo As RenriTia.RFID.RFIDCommandCodeInfo()
            Dim inputParamHashTable As Hashtable
            ' Handlers are attached before Execute so that the sent and received events for this
            ' command reach HandlerOne.
            RegisterEvents()
            commandCodeInfo = mReader.GetRFIDCommandCodeInfo
            For Each command In commandCodeInfo
                If Convert.ToInt32(command.CmdCode) = paramSelectedCommandId Then
                    Exit For
                End If
            Next

            Try
                inputParamHashTable = GetParamInput(paramSelectedCommandId, paramInputParameters)
                ' Cleared so a previous command's output cannot pass for this one's; the field is
                ' handed to Execute, and callers read it afterwards.
                outParamHashTable = Nothing
                mReader.Execute(command.CmdCode, inputParamHashTable, outParamHashTable)
            Catch ex As Exception
                ' The handlers are removed and the exception is passed on to the caller.
                UnregisterEvents()
                ' The bare Throw keeps the original exception for the calling tag method, which
                ' wraps its message.
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Turns positional strings into a table keyed by each parameter's OpCode, with each value
        ''' converted according to the parameter's ParamType.
        ''' </summary>
        Private Function GetParamInput(ByVal paramSelectedCommandId As Integer, ByVal paramInputParameters As String()) As Hashtable
            '**********************************************************************
            '############################### CAUTION #################################
            '########################## Take Care while modifying ###################
            '*************************************************************************
            Dim readerCommand As RenriTia.RFID.RFIDCommandCodeInfo
            Dim rdrCmdInOutParamStringArray As New Hashtable
            Dim readerParamArray As ArrayList
            'Return an empty table if no paramters are selected for the command
            If (paramInputParameters Is Nothing) Then
                ' Only a Nothing array counts as no parameters; an array whose elements are
                ' Nothing still goes through the full conversion.
                Return rdrCmdInOutParamStringArray
            End If

            ' Param will contain the selected command Id of the Command from the UI
            Dim commandCodeInfo As RenriTia.RFID.RFIDCommandCodeInfo()
            commandCodeInfo = mReader.GetRFIDCommandCodeInfo
            For Each readerCommand In commandCodeInfo
                If Convert.ToInt32(readerCommand.CmdCode) = paramSelectedCommandId Then
                    Exit For
                End If
            Next
            'Below Function Would return the command Info from the selected Reader
            Dim rdrCommandInfo As RenriTia.RFID.RFIDCommandInfo
            rdrCommandInfo = mReader.GetRFIDCommandInfo(readerCommand.CmdCode)
            readerParamArray = rdrCommandInfo.ParameterInfo
            Try
                ' Example: if the reader declares four parameters but three values arrive, the
                ' whole command is rejected before anything is sent.
                If readerParamArray.Count <> paramInputParameters.Length Then
                    Throw New Exception("Number of Parameters do not match" + vbCrLf)
                End If
                Dim paramInfo As RenriTia.RFID.RFIDParamInfo
                Dim index As Integer
                Dim paramObjectValue As Object
                Dim value As Integer
                Dim mioArray As ArrayList
                Dim maxIndRange As Integer
                Dim inStrArray As String
                Dim modeValue As Byte
                Dim paramRadix As Integer
                Dim bytesWritten As Byte()
                Dim writeDataValue As Integer
                Dim Result As Integer
                For index = 0 To readerParamArray.Count - 1
                    paramInfo = readerParamArray.Item(index)
                    paramObjectValue = paramInputParameters(index)
                    Try
                        Select Case paramInfo.ParamType.ToString
                            Case "System.Int32", "System.Byte"
                                value = Convert.ToInt32(paramObjectValue)
                                ' Bounds are inclusive, so with MinVal 0 and MaxVal 255 the value
                                ' "300" is rejected; non-numeric text throws while converting, and
                                ' both cases go to the inner Catch.
                                If value >= paramInfo.MinVal And value <= paramInfo.MaxVal Then
                                    rdrCmdInOutParamStringArray(paramInfo.OpCode) = value
                                Else
                                    Throw New Exception("For " + paramInfo.ParamName + vbCrLf + "Enter a value between " + paramInfo.MinVal.ToString + " and " + paramInfo.MaxVal.ToString + vbCrLf)
                                End If
                            Case "System.Byte[]"
                                maxIndRange = 0
                                mioArray = New ArrayList()
                                ' Trace for "0x30 0x5": the separator is at index 4, so "0x30" is
                                ' taken and "0x5" remains; the next search finds no separator, so
                                ' "0x5" is the last token. A separator at index 0 also ends the
                                ' loop, and the whole remaining text is then parsed as one token.
                                Do
                                    maxIndRange = CInt(paramObjectValue.IndexOfAny(New Char() {" "c, ","c}))
                                    inStrArray = CStr(paramObjectValue)
                                    If maxIndRange > 0 Then
                                        inStrArray = paramObjectValue.Substring(0, maxIndRange)
                                        paramObjectValue = paramObjectValue.Substring(maxIndRange + 1)
                                    End If
                                    inStrArray = inStrArray.Trim()
                                    paramRadix = 10
                                    ' Only an x or h after the first character switches to base
                                    ' 16; any other token is parsed as decimal.
                                    If inStrArray.IndexOfAny(New Char() {"x"c, "X"c}) > 0 Then
                                        paramRadix = 16
                                    ElseIf inStrArray.IndexOfAny(New Char() {"h"c, "H"c}) > 0 Then
                                        ' Example: "1Fh" becomes "1F", which parses to 31; for
                                        ' "0x1F", Convert.ToByte with base 16 accepts the prefix
                                        ' itself.
                                        inStrArray = inStrArray.Remove(inStrArray.IndexOfAny(New Char() {"h"c, "H"c}), 1)
                                        paramRadix = 16
                                    End If
                                    ' A token above 255 or with invalid digits throws, and the
                                    ' whole parameter fails.
                                    modeValue = Convert.ToByte(inStrArray, paramRadix)
                                    mioArray.Add(modeValue)
                                Loop While (maxIndRange > 0)
                                ' The byte count must equal the number stored earlier under the
                                ' WriteText opcode, so that parameter has to come before WRITEDATA
                                ' in the list; if it is absent, the expected count reads as 0.
                                If paramInfo.ParamName.ToUpper = "WRITEDATA" Then
                                    writeDataValue = rdrCmdInOutParamStringArray.Item(RenriTia.RFID.RFIDInParamOpCode.E_RFIDParam_WriteText)
                                    If mioArray.Count <> writeDataValue Then
                                        Throw New Exception("Enter " + writeDataValue.ToString + " bytes." + vbCrLf)
                                    End If
                                End If
                                ' This bounds the number of bytes, not their values.
                                If mioArray.Count < paramInfo.MinVal Or mioArray.Count > paramInfo.MaxVal Then
                                    Throw New Exception("For " + paramInfo.ParamName + vbCrLf + "Enter minimum " + _
                                    paramInfo.MinVal.ToString + " and maximum " + paramInfo.MaxVal.ToString + vbCrLf)
                                End If
                                If mioArray.Count > 0 Then
                                    bytesWritten = New Byte(mioArray.Count - 1) {}
                                    mioArray.CopyTo(bytesWritten)
                                    rdrCmdInOutParamStringArray(paramInfo.OpCode) = bytesWritten
                                End If
                            ' "True" or "false" parse directly; otherwise the text is read as a
                            ' number, with "0" giving False and any other number True, and
                            ' non-numeric text fails into the inner Catch.
                            Case "System.Boolean"
                                Try
                                    rdrCmdInOutParamStringArray(paramInfo.OpCode) = _
                                    Convert.ToBoolean(paramObjectValue)
                                Catch
                                    Result = Convert.ToInt32(paramObjectValue)
                                    If Result = 0 Then
                                        rdrCmdInOutParamStringArray(paramInfo.OpCode) = False
                                    Else
                                        rdrCmdInOutParamStringArray(paramInfo.OpCode) = True
                                    End If
                                End Try
                            ' Strings are stored unchanged; a ParamType not listed here produces
                            ' no table entry.
                            Case "System.String"
                                rdrCmdInOutParamStringArray(paramInfo.OpCode) = paramObjectValue
                        End Select
                    Catch ex As Exception
                        ' A failed optional parameter is dropped and simply left out of the table;
                        ' a failed required parameter aborts the whole conversion with its
                        ' message.
                        If (Not paramInfo.IsOptional) Then
                            Throw New Exception(ex.Message)
                        End If
                    End Try
                Next
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            GetParamInput = rdrCmdInOutParamStringArray
        End Function
        'This method will get the output params from out procedure and convert it to String as SAMs reader returns bytes as output params
        Private Function GetParamOutput(ByVal outParamHashTable As Hashtable) As String()
            ' Turns the Execute output into decimal strings of the tag bytes, or Nothing when
            ' there is no tag; a reader error in the output becomes an exception. The parameter
            ' hides the field of the same name, and callers pass that field.
            Dim key As DictionaryEntry
            Dim rfidtag As RenriTia.RFID.RFIDTag
            Dim isError As Boolean = False
            Dim errCode, errDesc As String
            Dim hasKey As Boolean = False

            ' If Execute left the table Nothing, GetEnumerator throws and the calling tag method
            ' passes the exception up.
            Dim item As IDictionaryEnumerator = outParamHashTable.GetEnumerator()
            While item.MoveNext()
                key = CType(item.Current, DictionaryEntry)
                ' An ErrorCode or ErrorDescription entry leads to the throw after the loop, even
                ' when a tag was also returned.
                If (Convert.ToString(key.Key) = "ErrorCode") Then
                    errCode = Convert.ToString(outParamHashTable(key.Key))
                    isError = False
                    hasKey = True
                End If
                If (Convert.ToString(key.Key) = "ErrorDescription") Then
                    errDesc += CType(key.Value, String)
                    isError = False
                    hasKey = True
                End If
                If (Convert.ToString(key.Key) = "Tags") Then
                    ' Only the first element of the "Tags" collection is used.
                    rfidtag = CType(key.Value(0), RFIDTag)
                    isError = True
                End If
            End While
            If hasKey Then
                Throw New Exception("Error Code: " + errCode + vbCrLf + "Error Description: " + errDesc)
            End If
            ' The vendor is looked up again here because EMS and SAMSYS expose the tag bytes
            ' differently.
            If Not (rfidtag Is Nothing) Then
                Dim vendor As String = GetCurrentReader(RFIDReaderID).Vendor.ToUpper()
                Dim bytesReceived As Byte()
                Select Case vendor
                    Case "EMS"
                        ' For EMS, 12 bytes starting at offset 0 of the tag data are read; for
                        ' SAMSYS, the TagSN bytes are used.
                        bytesReceived = rfidtag.GetTagData(0, 12)
                    Case "SAMSYS"
                        bytesReceived = rfidtag.TagSN
                    Case Else
                        bytesReceived = Nothing
                End Select

                Dim resultStr(bytesReceived.Length - 1) As String
                Dim idx As Integer
                For idx = 0 To bytesReceived.Length - 1
                    ' Each byte becomes decimal text, so {48, 5} gives {"48","5"};
                    ' ConvertStringArrayToByteArray reverses this.
                    resultStr(idx) = bytesReceived(idx).ToString
                Next
                GetParamOutput = resultStr
            Else
                GetParamOutput = Nothing
            End If
        End Function
#End Region
#End Region
#Region "Local and Reader Event Handler Methods"
        ''' <summary>
        ''' Does nothing while no reader is set. If handlers are already attached, they are removed
        ''' first so each event reaches HandlerOne once.
        ''' </summary>
        Private Sub RegisterEvents()
            If Not (mReader Is Nothing) Then
                If readerEventStatus = True Then
                    UnregisterEvents()
                End If
                RegisterReaderEvents()
                AddLocalEventHandler()
                readerEventStatus = True
            End If
        End Sub

        ''' <summary>
        ''' Called whether or not anything was registered; removing a handler that is not attached
        ''' to lEventHandler has no effect.
        ''' </summary>
        Private Sub UnregisterEvents()
            UnregisterReaderEvents()
            RemoveLocalEventHandler()
            readerEventStatus = False
        End Sub

        'Reader Event method registartion
        Public Function RegisterReaderEvents() As Boolean
            If Not (mReader Is Nothing) Then
                ' One delegate is attached to all four reader events and stored in
                ' readerEventHandler so that UnregisterReaderEvents can remove the same instance.
                readerEventHandler = RenriTia.RFID.EventWrapper.Create(New RenriTia.RFID.RFIDReaderEventHandler(AddressOf HandlerOne))
                mReader.AddReaderEventSentHandler(readerEventHandler)
                mReader.AddReaderEventReceivedHandler(readerEventHandler)
                mReader.AddReaderEventReceivedNextHandler(readerEventHandler)
                mReader.AddReaderEventExceptionHandler(readerEventHandler)
                Return True
            Else
                Return False
            End If
        End Function

        'Local event hadler registartion
        Public Sub AddLocalEventHandler()
            ' Connects DisplayEventData to the local event that HandlerOne raises.
            AddHandler lEventHandler, AddressOf DisplayEventData
        End Sub

        'This method processes all the asynchronous events triggerred during by the reader
        Private Sub DisplayEventData(ByVal str As String)
            Try
                'UnRegister this exception if an unknown crash happens.
            Catch ex As Exception
            End Try
        End Sub

        'Reader Events Handler
        Private Sub HandlerOne(ByVal sender As Object, ByVal args As RenriTia.RFID.RFIDReaderEventArgs)
            ' The SyncLock makes concurrent calls to this handler run one at a time.
            SyncLock (displayLockObject)
                Try
                    'RFIDReaderEventArgs - Event Args for RFID Event Handler
                    Dim commKey, execStatusKey, errCodeKey, errDescKey As Object
                    Dim execStatus As RenriTia.RFID.ExecuteStatus
                    Dim errCode As Object
                    Dim errDescr As String
                    Dim rdrRfidEventArgs As RenriTia.RFID.RFIDEventArgs
                    Dim rdrRfidReaderEventArgs As RenriTia.RFID.RFIDReaderEventArgs
                    Dim rdrHashTable As Hashtable
                    Dim displayData As String = String.Empty
                    Dim header As String = String.Empty
                    Dim paramEnumerator As IDictionaryEnumerator
                    If Not (args Is Nothing) Then
                        rdrRfidEventArgs = args
                        header = rdrRfidEventArgs.EventId + vbCrLf
                        header += rdrRfidEventArgs.TimeStamp.ToString + vbCrLf
                        rdrRfidReaderEventArgs = args
                        rdrHashTable = rdrRfidReaderEventArgs.ParamHash
                        If Not (rdrHashTable Is Nothing) Then
                            commKey = Nothing
                            execStatusKey = Nothing
                            errCodeKey = Nothing
                            errDescKey = Nothing
                            paramEnumerator = rdrHashTable.GetEnumerator()
                            ' displayData is rebuilt on every entry from the keys seen so far, so
                            ' the final text comes from the last pass, after every key in the
                            ' table has been seen.
                            While paramEnumerator.MoveNext()
                                Dim de As DictionaryEntry = CType(paramEnumerator.Current, DictionaryEntry)
                                Dim hashKey As String = de.Key.ToString
                                Select Case hashKey
                                    Case "Command", "CommandEcho"
                                        commKey = de.Key
                                    Case "ExecuteStatus"
                                        execStatusKey = de.Key
                                    Case "ErrorCode"
                                        errCodeKey = de.Key
                                    Case "ErrorDescription"
                                        errDescKey = de.Key
                                End Select
                                'As the reader event is either of sent or received
                                If rdrRfidReaderEventArgs.Action = RenriTia.RFID.PacketAction.Request Then
                                    displayData = mReader.DisplayCmdParameters("Command sent : ", rdrHashTable)
                                ElseIf (rdrRfidReaderEventArgs.Action = RenriTia.RFID.PacketAction.Response Or rdrRfidReaderEventArgs.Action = RenriTia.RFID.PacketAction.ReceivedNext) Then
                                    If Not (commKey Is Nothing) Then
                                        displayData = mReader.DisplayCmdParameters("Response received : ", rdrHashTable)
                                    ElseIf Not (execStatusKey Is Nothing) Then
                                        ' These assignments replace the text rather than append to
                                        ' it: with ExecuteStatus, ErrorCode and ErrorDescription
                                        ' all present, only the "Error Description : ..." line
                                        ' remains.
                                        execStatus = CType(rdrHashTable(execStatusKey), RenriTia.RFID.ExecuteStatus)
                                        displayData = execStatus.ToString + vbCrLf
                                        If Not (errCodeKey Is Nothing) Then
                                            errCode = rdrHashTable(errCodeKey)
                                            displayData = "Error Code : " + errCode.ToString + vbCrLf
                                        End If
                                        If Not (errDescKey Is Nothing) Then
                                            errDescr = CType(rdrHashTable(errDescKey), String)
                                            displayData = "Error Description : " + errDescr + vbCrLf
                                        End If
                                    End If
                                End If
                            End While
                        Else
                            ' When there is no parameter table, the event's exception message is
                            ' used; without an exception displayData stays empty.
                            Dim exp As Exception
                            exp = rdrRfidReaderEventArgs.Exception
                            If Not (exp Is Nothing) Then
                                displayData = exp.Message
                            End If
                        End If
                    End If
                    ' The event is raised even when displayData is empty; if building the text
                    ' throws, the exception message is raised instead.
                    RaiseEvent lEventHandler(displayData)
                Catch ex As Exception
                    RaiseEvent lEventHandler(ex.Message)
                End Try
            End SyncLock
        End Sub

        'This function will Unregister all the Reader Events
        Public Function UnregisterReaderEvents() As Boolean
            ' Returns True after removing the handlers, or the Boolean default False when no
            ' reader is set.
            If Not (mReader Is Nothing) Then
                mReader.RemoveReaderEventSentHandler(readerEventHandler)
                mReader.RemoveReaderEventReceivedHandler(readerEventHandler)
                mReader.RemoveReaderEventReceivedNextHandler(readerEventHandler)
                mReader.RemoveReaderEventExceptionHandler(readerEventHandler)
                ' Cleared so the next RegisterReaderEvents creates a fresh wrapper.
                readerEventHandler = Nothing
                UnregisterReaderEvents = True
            Else
            End If
        End Function

        'Local Event Handler UnRegistration
        Public Sub RemoveLocalEventHandler()
            RemoveHandler lEventHandler, AddressOf DisplayEventData
        End Sub

#End Region

        'Following functions are for displaying the result/error
        Private Sub ErrorOutput(ByVal paramErrorMsg As String)
            ' Setting SelectedText inserts at the caret, and moving the caret to the end makes the
            ' next message append. This method also sets checkError, which the tag methods then
            ' report as a failure.
            With Me.txtOutput
                .Focus()
                .SelectedText = paramErrorMsg
                .SelectionStart = .Text.Length
                .ScrollToCaret()
            End With
            checkError = True
        End Sub

        ''' <summary>
        ''' Appends text the same way as ErrorOutput but leaves checkError unchanged.
        ''' </summary>
        Private Sub ResultOutput(ByVal paramResultMsg As String)
            With Me.txtOutput
                .Focus()
                .SelectedText = paramResultMsg
                .SelectionStart = .Text.Length
                .ScrollToCaret()
            End With
        End Sub

        ''' <summary>
        ''' Each call looks the reader up by id again.
        ''' </summary>
        Private Function GetCurrentReader(ByVal paramReaderId As String) As RenriTia.RFID.IRFIDReader
            GetCurrentReader = RenriTia.RFID.RFIDUtilsReader.GetReaderObjectByReaderId(paramReaderId)
        End Function

        Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
            ' Closes the preview without writing a tag or creating the label.
            Dispose()
        End Sub
    End Class
End Namespace
