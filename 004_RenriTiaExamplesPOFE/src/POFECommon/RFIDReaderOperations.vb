' Wraps a RenriTia RFID reader, found by reader ID, with helpers that write to a tag, read from it
' or read it continuously. Each helper returns the reader's output hashtable and also returns the
' tag bytes as strings. Each helper resolves the reader, picks a command code and builds string
' inputs in the order of that command's parameter list. It then calls ExecuteReaderCommand, where
' GetParamInput turns the strings into typed values keyed by parameter opcode before Execute runs.
' GetParamOutput scans the output table, throws on an error code or description, and turns the
' first returned tag's data into decimal strings. The Shared members attach one shared handler to
' a reader and re-raise its events through lEventHandler under a lock.
Imports System.Collections
Imports RenriTia.RFID

Namespace POFECommon
    Public Class RFIDReaderOperations

        Public Delegate Sub LocalEventHandler(ByVal args As RenriTia.RFID.RFIDReaderEventArgs)
        ''' <summary>
        ''' Shared, so one subscription receives events from every reader registered through
        ''' RegisterReaderEvents, whichever instance did the registering; HandlerOne is what raises
        ''' it.
        ''' </summary>
        Public Shared Event lEventHandler As LocalEventHandler
        Shared reader1EventStatus As Boolean
        Private rdInfo As RenriTia.RFID.DBReaderInfo()
        ''' <summary>
        ''' EventHandler object to receive the 
        ''' asynchronous notifications of read events from the reader
        ''' </summary>
        Private Shared readerEventHandler As RFIDReaderEventHandler = Nothing
        ''' <summary>
        ''' Held by HandlerOne for the whole RaiseEvent, across all readers sharing the one handler.
        ''' </summary>
        Private Shared displayLockObject As Object = New Object
        Private Shared checkError As Boolean = False
        ''Helper function to Write to RFID Tag
        Public Function WriteToTag(ByVal readerId As String, ByVal hexStringWithSep As String, ByVal startAddr As String, ByVal writeLen As String, ByVal timeOut As String, ByRef outputString() As String) As Hashtable
            ' Stays Nothing if anything throws before ExecuteReaderCommand returns; every failure,
            ' including one thrown by GetParamOutput, goes to the Catch below, which returns
            ' whatever this variable holds.
            Dim myHashTable As System.Collections.Hashtable
            Try
                ' Pads the payload with 0x00 tokens up to 18 byte tokens: with startAddr 2,
                ' writeLen 3 and payload "0x11 0x22 0x33", the result is two 0x00, the three
                ' payload bytes, then 13 more 0x00 for positions 5 to 17. The payload is inserted
                ' as given, so its own token count is not checked here.
                Dim composedBytes As String = CreateByteString(Convert.ToInt32(startAddr), Convert.ToInt32(writeLen), hexStringWithSep, 18) ''hexStringWithSep is actually payload
                Dim currentReader As RenriTia.RFID.IRFIDReader = RFIDReaderOperations.GetCurrentReader(readerId)
                ' Resolves to command code 2 when the reader lists it; GetParamInput later
                ' requires exactly one input string per parameter of this command.
                Dim readerCmdId As Integer = GetReaderCommand(currentReader, Common.ReaderCommandMode.Write)
                Dim parameters As ArrayList = GetCommandParameters(currentReader, readerCmdId)
                Dim paramCount As Integer = parameters.Count
                ' Sized from the command's parameter list so the count check in GetParamInput
                ' passes; the fixed slots below need at least three parameters, and a shorter
                ' array throws into the Catch.
                Dim inputParameters(paramCount - 1) As String
                ' The composed string goes in slot 2; if the command has a WRITEDATA parameter,
                ' its byte count must equal the value stored under the WD opcode by an earlier
                ' slot.
                inputParameters(0) = "0"  ''6C tag
                inputParameters(1) = "18" ''Start Address
                inputParameters(2) = composedBytes
                ' A Nothing timeout leaves slot 3 as Nothing; for an Int32 parameter,
                ' Convert.ToInt32 turns that into 0, which must still lie between the parameter's
                ' MinVal and MaxVal.
                If timeOut IsNot Nothing Then
                    inputParameters(3) = timeOut
                End If
                myHashTable = ExecuteReaderCommand(currentReader, readerCmdId, inputParameters)
                ' GetParamOutput throws when the table carries ErrorCode or ErrorDescription; the
                ' Catch then returns the table already assigned, and outputString keeps the value
                ' the caller passed in.
                outputString = GetParamOutput(myHashTable)
                Return myHashTable

            Catch ex As Exception
                Return myHashTable
            End Try

        End Function

        ''Helper function to continuosly Read from RFID Tag
        Public Function ReadContinuousFromTag(ByVal readerId As String, ByRef outputString() As String) As Hashtable
            Dim myHashTable As System.Collections.Hashtable
            'Read Values 
            Try
                Dim currentReader As RenriTia.RFID.IRFIDReader = RFIDReaderOperations.GetCurrentReader(readerId)
                Dim vendor As String = currentReader.Vendor
                Dim parameters As ArrayList = GetCommandParameters(currentReader, 4)
                Dim paramCount As Integer = parameters.Count
                Dim inputParameters(paramCount - 1) As String
                'Executing only one time
                myHashTable = ExecuteReaderCommand(currentReader, 4, Nothing)
                outputString = GetParamOutput(myHashTable)
                Return myHashTable

            Catch ex As Exception
                Return myHashTable
            End Try
        End Function

        ''Helper function to Read from RFID Tag
        Public Function ReadFromTag(ByVal readerId As String, ByVal startAddr As String, ByVal writeLen As String, ByVal timeOut As Integer, ByRef outputString() As String) As Hashtable
            Dim myHashTable As System.Collections.Hashtable
            Try
                Dim currentReader As RenriTia.RFID.IRFIDReader = RFIDReaderOperations.GetCurrentReader(readerId)
                Dim vendor As String = currentReader.Vendor
                ' Read mode maps to command code 0.
                Dim readerCmdId As Integer = GetReaderCommand(currentReader, Common.ReaderCommandMode.Read)
                Dim parameters As ArrayList = GetCommandParameters(currentReader, readerCmdId)
                Dim paramCount As Integer = parameters.Count
                Dim inputParameters(paramCount - 1) As String
                ' Inputs go in as strings in parameter order: start address, length, then timeout;
                ' GetParamInput converts each one to the declared type and range-checks it.
                inputParameters(0) = startAddr
                inputParameters(1) = writeLen
                ' Zero selects the default timeout: 0 is sent as "3000", while 500 is sent as
                ' "500".
                If timeOut <> 0 Then
                    inputParameters(2) = CStr(timeOut)
                Else
                    inputParameters(2) = CStr(3000)
                End If
                myHashTable = ExecuteReaderCommand(currentReader, readerCmdId, inputParameters)
                outputString = GetParamOutput(myHashTable)
                Return myHashTable
            Catch ex As Exception
                Return myHashTable
            End Try

        End Function
        'Note:
        ' The following functions are samples which demonstrate how to execute a command on the Reader
        ' Execution of any command gives output in the form of an output parameter hash table.

        ' Information required for command execution:
        ' 'Reader ID' of the reader on which the command is to be executed
        ' 'Command ID' of the command to be executed
        ' Array of parameters for the command

        ' Information required for decoding command execution output:
        ' 'Command ID' of the command that was executed
        ' Output parameter hash table

        ''' <summary>
        ''' Returns the functionalID of a reader based on command mode read/write
        ''' </summary>
        ''' <param name="mReader">current Reader</param>
        ''' <param name="mode">Command Mode</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetReaderCommand(ByRef mReader As IRFIDReader, Optional ByVal mode As Common.ReaderCommandMode = Common.ReaderCommandMode.Read) As Integer
            Dim currentReaderCmndCodeInfo As RFIDCommandCodeInfo
            ' Scans the reader's command codes and returns the first one equal to the code fixed
            ' for the mode: 0 for Read, 2 for Write, 4 for ContinuousBlockRead.
            Dim CmdCodes() As RFIDCommandCodeInfo = mReader.GetRFIDCommandCodeInfo
            Dim i As Integer = 0
            ' If no entry matches, the loop ends without a Return and the function yields
            ' Integer's default of 0, which is the Read code.
            For Each currentReaderCmndCodeInfo In CmdCodes
                Select Case mode
                    Case Common.ReaderCommandMode.Read
                        If Convert.ToInt32(currentReaderCmndCodeInfo.CmdCode) = 0 Then
                            Return Convert.ToInt32(currentReaderCmndCodeInfo.CmdCode)
                        End If
                    Case Common.ReaderCommandMode.Write
                        If Convert.ToInt32(currentReaderCmndCodeInfo.CmdCode) = 2 Then
                            Return Convert.ToInt32(currentReaderCmndCodeInfo.CmdCode)
                        End If
                    Case Common.ReaderCommandMode.ContinuousBlockRead
                        If Convert.ToInt32(currentReaderCmndCodeInfo.CmdCode) = 4 Then
                            Return Convert.ToInt32(currentReaderCmndCodeInfo.CmdCode)
                        End If
                End Select
            Next
        End Function

        ''' <summary>
        ''' Returns all the input parameters of a command based on the selected command
        ''' </summary>
        ''' <param name="mReader"></param>
        ''' <param name="paramSelectedCommandId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetCommandParameters(ByVal mReader As IRFIDReader, ByVal paramSelectedCommandId As Integer) As ArrayList
            Dim currentReaderCmndCodeInfo As RFIDCommandCodeInfo
            ' Same lookup as in ExecuteReaderCommand and GetParamInput; the ParameterInfo list
            ' returned here sets how many input strings the callers must supply.
            Dim CmdCodes() As RFIDCommandCodeInfo = mReader.GetRFIDCommandCodeInfo
            ' The loop variable is declared outside the loop, so an unmatched ID leaves it on the
            ' last entry, whose command info is then used; an empty code list leaves it Nothing.
            For Each currentReaderCmndCodeInfo In CmdCodes
                If Convert.ToInt32(currentReaderCmndCodeInfo.CmdCode) = paramSelectedCommandId Then
                    Exit For
                End If
            Next
            Dim mReaderCmdInfo As RFIDCommandInfo = mReader.GetRFIDCommandInfo(currentReaderCmndCodeInfo.CmdCode)
            Return mReaderCmdInfo.ParameterInfo
        End Function

        ''' <summary>
        ''' Executes a particular command ona Reader and returns the result as a HashTable
        ''' </summary>
        ''' <param name="mReader"></param>
        ''' <param name="paramSelectedCommandId"></param>
        ''' <param name="paramInputParameters"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ExecuteReaderCommand(ByVal mReader As IRFIDReader, ByVal paramSelectedCommandId As Integer, ByVal paramInputParameters As String()) As System.Collections.Hashtable
            Dim currentReaderCmndCodeInfo As RFIDCommandCodeInfo
            Dim CmdCodes() As RFIDCommandCodeInfo = mReader.GetRFIDCommandCodeInfo
            For Each currentReaderCmndCodeInfo In CmdCodes
                If Convert.ToInt32(currentReaderCmndCodeInfo.CmdCode) = paramSelectedCommandId Then
                    Exit For
                End If
            Next

            ' Any failure while building the inputs or executing is rethrown with an "Execution
            ' Failed" prefix and the inner message; the public helpers above catch it and return
            ' Nothing.
            Try
                Dim paramHastable As Hashtable = GetParamInput(mReader, paramSelectedCommandId, paramInputParameters)
                Dim outHashTable As System.Collections.Hashtable = Nothing
                ' The output table is returned exactly as Execute sets it through its third
                ' argument; that table is what GetParamOutput later scans.
                mReader.Execute(currentReaderCmndCodeInfo.CmdCode, paramHastable, outHashTable)
                Return outHashTable
            Catch ex As Exception
                Throw New System.Exception("Execution Failed" & vbCrLf & "Error Message: " & ex.Message)
            End Try
        End Function

        Private Function GetParamInput(ByVal mReader As IRFIDReader, ByVal paramSelectedCommandId As Integer, ByVal paramInputParameters As String()) As System.Collections.Hashtable
            Dim paramHastable As New System.Collections.Hashtable
            ' Nothing means no inputs, which gives an empty table; ReadContinuousFromTag runs its
            ' command this way.
            If paramInputParameters Is Nothing Then Return paramHastable
            Dim currentReaderCmndCodeInfo As RFIDCommandCodeInfo
            Dim CmdCodes() As RFIDCommandCodeInfo = mReader.GetRFIDCommandCodeInfo
            For Each currentReaderCmndCodeInfo In CmdCodes
                If Convert.ToInt32(currentReaderCmndCodeInfo.CmdCode) = paramSelectedCommandId Then
                    Exit For
                End If
            Next
            Dim mReaderCmdInfo As RFIDCommandInfo = mReader.GetRFIDCommandInfo(currentReaderCmndCodeInfo.CmdCode)
            Dim paramInfo As RFIDParamInfo
            Dim paramList As ArrayList = mReaderCmdInfo.ParameterInfo
            Dim paramValue As Object
            Dim bytetmp As Byte
            Dim byteValues As System.Collections.ArrayList
            Dim hexString As String
            Dim intTmp As Integer
            Dim radixVal As Integer
            Try
                ' Inputs are matched to parameters by position: the i-th string fills the i-th
                ' RFIDParamInfo, so order matters as much as count.
                If paramList.Count <> paramInputParameters.Length Then Throw New System.Exception("Number of Parameters do not match" & vbCrLf)
                ''Get the input parameters and pack them into object
                For iCountParamList As Integer = 0 To paramList.Count - 1
                    paramInfo = CType(paramList.Item(iCountParamList), RFIDParamInfo)
                    paramValue = paramInputParameters(iCountParamList)

                    ''Special case for Byte Array
                    Try
                        ' Each value is stored under the parameter's OpCode; types outside these
                        ' four cases fall through the Select and leave no entry.
                        Select Case paramInfo.ParamType.ToString()
                            Case "System.Int32", "System.Byte"
                                ' Byte parameters are also stored as Integer; the value must lie
                                ' within MinVal and MaxVal inclusive, so with a range of 0 to 255,
                                ' "300" is rejected.
                                intTmp = Convert.ToInt32(paramValue)
                                If intTmp >= paramInfo.MinVal And intTmp <= paramInfo.MaxVal Then
                                    paramHastable(paramInfo.OpCode) = intTmp
                                Else
                                    Throw New System.Exception("For " & paramInfo.ParamName & vbCrLf & "Enter a value between " & paramInfo.MinVal.ToString & " and " & paramInfo.MaxVal.ToString & vbCrLf)
                                End If
                            Case "System.Byte[]"
                                Dim paramFoundPos As Integer = 0
                                byteValues = New ArrayList()
                                ' Each pass takes one token off the front of paramValue; the loop
                                ' stops when no separator remains after position 0, and that last
                                ' pass parses the whole remainder. A separator at position 0, as
                                ' after "1,,2", ends the loop with ",2" as one token, which
                                ' Convert.ToByte rejects.
                                Do
                                    ' paramValue is typed Object, so these string calls are
                                    ' late-bound. Tokens split on a space or comma; the spaces
                                    ' after a separator go with it, so "1, 2, 3" gives 1, 2 and 3.
                                    ' Example: "0x1A,0x2B 3Ch" gives bytes 26, 43 and 60.
                                    paramFoundPos = paramValue.IndexOfAny(New Char() {" "c, ","c})
                                    hexString = CType(paramValue, String)
                                    If paramFoundPos > 0 Then
                                        hexString = paramValue.Substring(0, paramFoundPos)
                                        paramValue = paramValue.Substring(paramFoundPos + 1).TrimStart(" "c)
                                    End If

                                    hexString = hexString.Trim()
                                    radixVal = 10
                                    ' An x or X after the first character selects base 16, and
                                    ' Convert.ToByte accepts the 0x prefix itself; an h or H
                                    ' suffix is removed first. Tokens with neither are decimal, so
                                    ' "10" gives 10 and "10h" gives 16.
                                    If hexString.IndexOfAny(New Char() {"x"c, "X"c}) > 0 Then
                                        radixVal = 16
                                    ElseIf hexString.IndexOfAny(New Char() {"h"c, "H"c}) > 0 Then
                                        hexString = hexString.Remove(hexString.IndexOfAny(New Char() {"h"c, "H"c}), 1)
                                        radixVal = 16
                                    End If

                                    bytetmp = Convert.ToByte(hexString, radixVal)
                                    byteValues.Add(bytetmp)
                                Loop While paramFoundPos > 0

                                ' The expected length comes from the entry already stored under
                                ' the WD opcode, so that parameter must come before WRITEDATA in
                                ' the list; if it is absent, CInt of Nothing gives 0.
                                If paramInfo.ParamName.ToUpper() = "WRITEDATA" Then
                                    Dim writeLen As Integer = CInt(paramHastable(RFIDInParamOpCode.WD))
                                    If byteValues.Count <> writeLen Then
                                        Throw New System.Exception("Enter " & writeLen.ToString() & " bytes." & vbCrLf)
                                    End If
                                End If

                                ' Here MinVal and MaxVal bound the number of bytes, not the byte
                                ' values.
                                If byteValues.Count < paramInfo.MinVal Or byteValues.Count > paramInfo.MaxVal Then
                                    Throw New System.Exception("For " & paramInfo.ParamName & vbCrLf & "Enter minimum " & paramInfo.MinVal.ToString & " and maximum " & paramInfo.MaxVal.ToString & vbCrLf)
                                End If

                                ' An empty list stores nothing, so the opcode is missing from the
                                ' table.
                                If byteValues.Count > 0 Then
                                    Dim bytes As Byte() = New Byte(byteValues.Count - 1) {}
                                    byteValues.CopyTo(bytes)
                                    paramHastable(paramInfo.OpCode) = bytes
                                End If
                            Case "System.Boolean"

                                Try
                                    ' Accepts True or False text; anything else falls back to an
                                    ' integer, where "0" gives False and "5" gives True, and
                                    ' non-numeric text throws to the parameter's Catch.
                                    paramHastable(paramInfo.OpCode) = Convert.ToBoolean(paramValue)
                                Catch
                                    intTmp = Convert.ToInt32(paramValue)
                                    If intTmp = 0 Then
                                        paramHastable(paramInfo.OpCode) = False

                                    Else
                                        paramHastable(paramInfo.OpCode) = True
                                    End If
                                End Try
                            Case "System.String"
                                paramHastable(paramInfo.OpCode) = paramValue
                        End Select
                    Catch ex As Exception
                        ' Errors on optional parameters are dropped and the parameter is left out
                        ' of the table; a required one stops the loop with its original message.
                        If paramInfo.IsOptional = False Then
                            Throw New System.Exception(ex.Message)
                        End If
                    End Try
                Next iCountParamList
            Catch ex As Exception
                ' Rethrows with only the message, which ExecuteReaderCommand then prefixes with
                ' "Execution Failed".
                Throw New System.Exception(ex.Message)
            End Try
            Return paramHastable
        End Function

        ''Displays the Output Hastable
        Private Function GetParamOutput(ByRef outParamHashTable As Hashtable) As String()
            Dim isTagReceived As Boolean
            isTagReceived = False
            Dim isError As Boolean = False
            ' A Nothing table makes this call throw, and the calling helper's Catch absorbs it.
            Dim DicEnumerator As IDictionaryEnumerator = outParamHashTable.GetEnumerator
            Dim entry As DictionaryEntry
            Dim tag As RFIDTag
            Dim ParamErrorCodeReturned As String
            Dim ParamErrorDescriptionReturned As String

            ''Modified to display 6C tag information
            While DicEnumerator.MoveNext
                entry = DicEnumerator.Current

                ' ErrorCode and ErrorDescription may come in either order; both are collected
                ' before the throw below so the message carries both.
                If Convert.ToString(entry.Key) = "ErrorCode" Then
                    ParamErrorCodeReturned = Convert.ToString(outParamHashTable(entry.Key))
                    isTagReceived = False
                    isError = True
                End If

                If Convert.ToString(entry.Key) = "ErrorDescription" Then
                    ParamErrorDescriptionReturned &= entry.Value
                    isTagReceived = False
                    isError = True
                End If

                ' Only the first tag in the Tags value is kept; any others are ignored.
                If Convert.ToString(entry.Key) = "Tags" Then
                    tag = entry.Value(0)
                    isTagReceived = True
                End If
            End While
            ' An error wins over tag data, even when Tags is also present.
            If isError Then
                Throw New System.Exception("Error Code: " & ParamErrorCodeReturned & vbCrLf & "Error Description: " & ParamErrorDescriptionReturned)
            End If
            If Not tag Is Nothing Then
                Dim byteArrayValue() As Byte
                Dim ParamOutputs() As String
                ' Requests tag data with arguments 0 and 12, then renders each returned byte in
                ' decimal with a trailing space, so bytes 10 and 255 become "10 " and "255 ".
                byteArrayValue = tag.GetTagData(0, 12)
                ReDim ParamOutputs(byteArrayValue.Length - 1)
                For iCountList As Integer = 0 To byteArrayValue.Length - 1
                    ParamOutputs(iCountList) = byteArrayValue(iCountList).ToString & " "
                Next iCountList
                Return ParamOutputs
            Else
                ' No Tags entry yields Nothing, which the helpers pass on through outputString.
                Return Nothing
            End If
        End Function

        ''Registers the Reader Events
        ''Passing the ReaderID paramter
        Public Shared Function RegisterReaderEvents(ByVal readerId As String) As Boolean
            ' A reader ID that resolves to Nothing makes the overload below return False.
            Dim currentReader As RenriTia.RFID.IRFIDReader = RFIDReaderOperations.GetCurrentReader(readerId)
            Return RegisterReaderEvents(currentReader)
        End Function

        ''Register the Reader Events
        'Registers various events
        Public Shared Function RegisterReaderEvents(ByVal mReader As IRFIDReader) As Boolean
            Try
                If Not mReader Is Nothing Then
                    ' One Shared handler serves every reader, so UnregisterReaderEvents removes the
                    ' one each reader was given.
                    If readerEventHandler Is Nothing Then readerEventHandler = RenriTia.RFID.EventWrapper.Create(New RenriTia.RFID.RFIDReaderEventHandler(AddressOf HandlerOne))

                    ' Only the ReceivedNext event is subscribed; any exception from the reader
                    ' here makes the function return False.
                    mReader.AddReaderEventReceivedNextHandler(readerEventHandler)

                    Return True
                End If
                Return False
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''Thread Safe Handler code
        Private Shared Sub HandlerOne(ByVal sender As Object, ByVal args As RFIDReaderEventArgs)

            ' The lock serializes callbacks arriving from different readers or threads, so
            ' subscribers are not entered concurrently through this path; an exception from a
            ' subscriber is swallowed and never reaches the reader's callback.
            SyncLock displayLockObject
                If Not args Is Nothing Then
                    Try
                        RaiseEvent lEventHandler(args)
                    Catch
                    End Try
                End If
            End SyncLock
        End Sub

        ''Unregisters All Reader Events for ReaderID Passed
        Public Shared Function UnregisterReaderEvents(ByVal readerId As String) As Boolean
            Dim currentReader As RenriTia.RFID.IRFIDReader = RFIDReaderOperations.GetCurrentReader(readerId)
            Return UnregisterReaderEvents(currentReader)
        End Function

        ''Unregisters All Reader Events
        Public Shared Function UnregisterReaderEvents(ByVal mReader As IRFIDReader) As Boolean
            If Not mReader Is Nothing Then

                ' Removes the shared handler from all four reader events, not only the one
                ' RegisterReaderEvents added; unlike registration there is no Catch, so reader
                ' exceptions reach the caller.
                mReader.RemoveReaderEventSentHandler(readerEventHandler)
                mReader.RemoveReaderEventReceivedHandler(readerEventHandler)
                mReader.RemoveReaderEventReceivedNextHandler(readerEventHandler)
                mReader.RemoveReaderEventExceptionHandler(readerEventHandler)

                Return True
            End If

            Return False
        End Function

        ''' <summary>
        ''' Returns the Reader Object on the basis of Reader ID.
        ''' </summary>
        ''' <param name="paramReader1Id"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetCurrentReader(ByVal paramReader1Id As String) As IRFIDReader
            ' Every ID-based reader lookup in this class goes through here.
            Return RFIDUtilsReader.GetReaderObjectByReaderId(paramReader1Id)
        End Function

        ''Helper function to create ByteString
        Private Function CreateByteString(ByVal startAddr As Integer, ByVal writeLen As Integer, ByVal hexStringWithSep As String, ByVal totalLen As Integer) As String
            Dim i As Integer
            Dim sbAddrBytes As String = String.Empty
            Dim sbRestBytes As String = String.Empty
            Dim resultString As String = String.Empty
            ' Adds one "0x00" token per position before startAddr and one per position from
            ' startAddr + writeLen to totalLen - 1, joined by single spaces; when startAddr +
            ' writeLen is at least totalLen, the second loop does not run. Example: startAddr 1,
            ' writeLen 1, totalLen 4 gives "0x00", the payload, then "0x00 0x00".
            For i = 0 To startAddr - 1
                sbAddrBytes = sbAddrBytes & "0x00"
                If i <> startAddr - 1 Then
                    sbAddrBytes = sbAddrBytes & " "
                End If
            Next

            For i = startAddr + writeLen To totalLen - 1
                sbRestBytes = sbRestBytes & "0x00"
                If i <> totalLen - 1 Then
                    sbRestBytes = sbRestBytes & " "
                End If
            Next

            ' One space goes between the parts; an empty part adds none.
            resultString = (sbAddrBytes & " " & hexStringWithSep & " " & sbRestBytes).Trim()

            Return resultString
        End Function

    End Class

End Namespace
