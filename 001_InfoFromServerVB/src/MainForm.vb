' Windows form that lists RFID servers and their readers in a tree, lets the user pick a reader
' command, fills a label and text box per parameter, runs the command and shows reader events in a
' rich text pane. Selecting a reader node sets mReader and fills the command combo from the
' reader's command code list, and that list's order is the index every later step uses to find the
' command again. Executing turns the typed strings into a Hashtable keyed by parameter opcode,
' attaches event handlers and calls the reader's Execute. Reader callbacks are formatted under a
' lock in HandlerOne, raised through a private event and marshalled to the UI thread before being
' appended to the pane.
Imports RenriTia.RFID

Public Class MainForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The arrays are created after InitializeComponent because they are handed gbxParameters,
        ' which the designer code creates.
        lblParamLabelArray = New LabelArray(Me, gbxParameters)
        txtParamTextBoxArray = New TextBoxArray(Me, gbxParameters)

    End Sub

    ''' <summary>
    ''' The single delegate instance attached to all four reader events; UnregisterReaderEvents
    ''' removes this same instance, so it must not be replaced while attached.
    ''' </summary>
    Private readerEventHandler As RFIDReaderEventHandler = Nothing
    ''' <summary>
    ''' True after RegisterEvents has attached both the reader and local handlers, so a second
    ''' execute detaches them first and DisplayEventData is not called twice per event.
    ''' </summary>
    Private readerEventStatus As Boolean
    ''' <summary>
    ''' Carries formatted event text from HandlerOne to DisplayEventData; it has a listener only
    ''' between AddLocalEventHandler and RemoveLocalEventHandler, and raising it with no listener
    ''' does nothing.
    ''' </summary>
    Private Event lEventHandler As LocalEventHandler
    ''' <summary>
    ''' Current reader, assigned only when a reader node is selected; the combo contents, parameter
    ''' lookups and execute all read commands from it by index.
    ''' </summary>
    Private mReader As IRFIDReader
    ''' <summary>
    ''' Lock object for HandlerOne so output from concurrent callbacks is built and raised one at a
    ''' time.
    ''' </summary>
    Private displayLockObject As Object = New Object

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Cursor.Current = Cursors.WaitCursor
        StatusBarText("Connecting to Servers & Readers ....")
        ' BuildTreeView reports its own errors in a message box, so the status text still reaches
        ' Execution Complete when a lookup fails.
        BuildTreeView()
        lblReaderDesc.Text = "No Reader Selected"
        StatusBarText("Execution Complete")
        Cursor.Current = Cursors.Default

    End Sub

#Region " Build Tree View "

    ''' <summary>
    ''' Rebuilds the tree from scratch: one top-level node per server tagged S, with one child per
    ''' reader tagged R, and tvwMain_AfterSelect uses those tags to tell the levels apart. EndUpdate
    ''' sits after the Catch so the tree resumes drawing even when a lookup throws.
    ''' </summary>
    Private Sub BuildTreeView()
        tvwMain.BeginUpdate()

        Dim lServerIds() As String
        Dim lReaderIds() As String

        tvwMain.Nodes.Clear()

        Try
            lServerIds = GetServerIds()

            For lServerCount As Integer = 0 To lServerIds.Length - 1
                tvwMain.Nodes.Add(New TreeNode(lServerIds(lServerCount)))
                ' Nodes are reached by loop index, which matches the node just added because the
                ' collection was cleared first.
                tvwMain.Nodes.Item(lServerCount).Tag = "S"
                tvwMain.Nodes.Item(lServerCount).ImageIndex = 0
                tvwMain.Nodes.Item(lServerCount).SelectedImageIndex = 1
                lReaderIds = GetReaderIds(lServerIds(lServerCount))
                ' GetReaderIds returns Nothing for a blank server id, and such a server is shown
                ' with no children.
                If Not lReaderIds Is Nothing Then
                    For lReaderCount As Integer = 0 To lReaderIds.Length - 1
                        tvwMain.Nodes.Item(lServerCount).Nodes.Add(New TreeNode(lReaderIds(lReaderCount)))
                        tvwMain.Nodes.Item(lServerCount).Nodes.Item(lReaderCount).Tag = "R"
                        tvwMain.Nodes.Item(lServerCount).Nodes.Item(lReaderCount).ImageIndex = 2
                        tvwMain.Nodes.Item(lServerCount).Nodes.Item(lReaderCount).SelectedImageIndex = 3
                    Next
                End If
            Next

        Catch lException As Exception
            MsgBox(lException.Message)
        End Try
        tvwMain.EndUpdate()

    End Sub

    Public Function GetServerIds() As String()
        Try
            Return RFIDUtilsDBM.GetServerIds
        Catch lException As Exception
            ' Any failure is rethrown as a plain Exception carrying only the message, which
            ' BuildTreeView shows in a message box.
            Throw New Exception(lException.Message)
        End Try
    End Function

    Public Function GetReaderIds(ByVal paramServerId As String) As String()
        ' A missing or blank id returns Nothing without calling the lookup.
        If paramServerId = Nothing Or paramServerId = String.Empty Then
            Return Nothing
        End If
        Return RFIDUtilsDBM.GetReaderIdsByServerId(paramServerId)
    End Function

#End Region

#Region " Display Reader Commands in combobox "

    ''' <summary>
    ''' Runs on every selection change. For a reader node it detaches events before
    ''' DisplayReaderCommand replaces mReader, because UnregisterReaderEvents works on whatever
    ''' mReader holds at that moment; for a server node it disables the command controls.
    ''' </summary>
    Private Sub tvwMain_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwMain.AfterSelect
        Cursor.Current = Cursors.WaitCursor
        StatusBarText("Retrieving Reader Commands ....")
        cboReaderCommands.Items.Clear()
        Dim lReaderInfo() As String
        If tvwMain.SelectedNode.Tag = "R" Then
            UnregisterEvents()
            lReaderInfo = DisplayReaderCommand(tvwMain.SelectedNode.Text.Trim)
            For lCount As Integer = 0 To lReaderInfo.Length - 1
                cboReaderCommands.Items.Add(lReaderInfo(lCount))
            Next
            ' mReader was just assigned by DisplayReaderCommand, so its vendor and model describe
            ' the selected node.
            lblReaderDesc.Text = mReader.Vendor & " - " & mReader.Model
            cboReaderCommands.Enabled = True
            ' Execute stays disabled until a command is picked, which enables it in
            ' cboReaderCommands_SelectedIndexChanged.
            cmdExecute.Enabled = False
            gbxParameters.Visible = False
        Else
            lblReaderDesc.Text = "No Reader Selected"
            cboReaderCommands.Enabled = False
            cmdExecute.Enabled = False
            gbxParameters.Visible = False
        End If
        StatusBarText("Execution Complete")
        Cursor.Current = Cursors.Default
    End Sub

#End Region

#Region " Exit Menu Item "

    Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        ExitApplication()
    End Sub

#End Region

#Region " Execute Commands "

#Region " Get Reader "

    Private Function GetCurrentReader(ByVal paramReaderId As String) As IRFIDReader
        Return RFIDUtilsReader.GetReaderObjectByReaderId(paramReaderId)
    End Function

#End Region

#Region " Display Reader Commands "

    ''' <summary>
    ''' Returns the command descriptions in the same order as GetRFIDCommandCodeInfo, so a combo
    ''' index is also an index into that array; GetCommandParameters, GetParamInput and
    ''' ExecuteReaderCommand depend on this by asking the reader for the array again. An empty
    ''' command list gives a zero-length array because the upper bound is -1.
    ''' </summary>
    Private Function DisplayReaderCommand(ByVal paramReaderId As String) As String()
        mReader = GetCurrentReader(paramReaderId)

        Dim lReaderCmdCodeInfoArray() As RFIDCommandCodeInfo = mReader.GetRFIDCommandCodeInfo()
        Dim lReaderCommandSet(lReaderCmdCodeInfoArray.Length - 1) As String
        Dim lRCCInfo As RFIDCommandCodeInfo
        Dim lCommandArrayIndex As Integer = 0
        For Each lRCCInfo In lReaderCmdCodeInfoArray
            lReaderCommandSet(lCommandArrayIndex) = lRCCInfo.Description
            lCommandArrayIndex = lCommandArrayIndex + 1
        Next
        Return lReaderCommandSet
    End Function

#End Region

#Region " Event Handling "

    ''' <summary>
    ''' Returns False without attaching anything when no reader is selected; otherwise wraps
    ''' HandlerOne once and adds that one delegate to the sent, received, received-next and
    ''' exception events.
    ''' </summary>
    Public Function RegisterReaderEvents() As Boolean

        If mReader Is Nothing Then
            Return False
        End If

        readerEventHandler = EventWrapper.Create(New RFIDReaderEventHandler(AddressOf HandlerOne))

        ' Add the handlers
        mReader.AddReaderEventSentHandler(readerEventHandler)
        mReader.AddReaderEventReceivedHandler(readerEventHandler)
        mReader.AddReaderEventReceivedNextHandler(readerEventHandler)
        mReader.AddReaderEventExceptionHandler(readerEventHandler)
        Return True
    End Function

    ''' <summary>
    ''' Each call adds another subscription, so RegisterEvents uses readerEventStatus to keep it to
    ''' one.
    ''' </summary>
    Sub AddLocalEventHandler()
        AddHandler lEventHandler, AddressOf DisplayEventData
    End Sub

    Private Sub DisplayEventData(ByVal str As String)
        ' Events come on the server's callback thread; the pane is written on the window's own.
        If InvokeRequired Then
            BeginInvoke(New LocalEventHandler(AddressOf DisplayEventData), str)
            Return
        End If
        ' Display errors are written to the pane instead of propagating back to the event source.
        Try
            ResultOutput(str)
        Catch ex As Exception
            ErrorOutput("Error while displaying the event data " + vbCrLf + ex.Message + vbCrLf)
        End Try
    End Sub

    ''' <summary>
    ''' Turns one reader event into text and raises it on lEventHandler. With a parameter table, the
    ''' Select notes which known keys are present and the output is recomputed after every entry, so
    ''' the text raised is the one computed after the last entry, when all present keys are known.
    ''' Without a table the event's exception message is used, and with no args an empty string is
    ''' raised.
    ''' </summary>
    Private Sub HandlerOne(ByVal sender As Object, ByVal args As RFIDReaderEventArgs)
        ' Use the event to display Events Information

        SyncLock displayLockObject
            Try
                Dim lOutputStr As String = [String].Empty
                Dim lEventStr As String = [String].Empty

                If Not args Is Nothing Then
                    Dim lRFIDEventArgs As RFIDEventArgs
                    lRFIDEventArgs = args
                    lEventStr = lRFIDEventArgs.EventId & vbCrLf
                    lEventStr = lEventStr & lRFIDEventArgs.TimeStamp.ToString & vbCrLf

                    Dim lRFIDReaderEventArgs As RFIDReaderEventArgs
                    lRFIDReaderEventArgs = args

                    Dim lParam As Hashtable = lRFIDReaderEventArgs.ParamHash
                    If Not lParam Is Nothing Then
                        Dim lCommand As Object = Nothing
                        Dim lExecuteStatus As Object = Nothing
                        Dim lErrorCode As Object = Nothing
                        Dim lErrorDescription As Object = Nothing

                        Dim lDictEnum As IDictionaryEnumerator = lParam.GetEnumerator()
                        While lDictEnum.MoveNext()
                            Dim lDict As DictionaryEntry = lDictEnum.Current
                            Dim lKey As String = lDict.Key.ToString()
                            ' The key objects themselves are kept so the matching values can be
                            ' looked up in lParam below.
                            Select Case lKey
                                Case "Command", "CommandEcho"
                                    lCommand = lDict.Key
                                Case "ExecuteStatus"
                                    lExecuteStatus = lDict.Key
                                Case "ErrorCode"
                                    lErrorCode = lDict.Key
                                Case "ErrorDescription"
                                    lErrorDescription = lDict.Key
                            End Select

                            ' Handle different events in different ways.
                            If lRFIDReaderEventArgs.Action = PacketAction.CommandSent Then
                                lOutputStr = mReader.DisplayCmdParameters("Command sent : ", lParam)
                            ElseIf lRFIDReaderEventArgs.Action = PacketAction.ResponseReceived Or _
                                    lRFIDReaderEventArgs.Action = PacketAction.ResponseReceivedNext Then
                                If Not lCommand Is Nothing Then
                                    ' Got a command response.
                                    lOutputStr = mReader.DisplayCmdParameters("Response received : ", lParam)
                                ElseIf Not lExecuteStatus Is Nothing Then
                                    ' Got an execute async response
                                    Dim lExecuteStatusEnum As ExecuteStatus
                                    ' The stored value is converted to the ExecuteStatus
                                    ' enumeration so its name is printed rather than its number.
                                    lExecuteStatusEnum = lParam(lExecuteStatus)
                                    lOutputStr = lExecuteStatusEnum.ToString() + vbCrLf
                                    If Not lErrorCode Is Nothing Then
                                        Dim lErrCode As Object = lParam(lErrorCode)
                                        lOutputStr = lOutputStr + "Error Code : " + lErrCode.ToString() + vbCrLf
                                    End If
                                    If Not lErrorDescription Is Nothing Then
                                        Dim lErrDesc As String = CType(lParam(lErrorDescription), String)
                                        lOutputStr = lOutputStr + "Error Description : " + lErrDesc + vbCrLf
                                    End If
                                End If
                            End If
                        End While
                    Else
                        ' Exception case
                        Dim lException As Exception = lRFIDReaderEventArgs.Exception
                        If Not lException Is Nothing Then
                            lOutputStr = lException.Message
                        End If
                    End If

                End If
                ' Raised inside the lock; when the callback is off the UI thread, DisplayEventData
                ' only queues the text with BeginInvoke, so the lock is not held while the pane
                ' updates.
                RaiseEvent lEventHandler(lOutputStr)
            Catch lException As Exception
                ' Formatting errors travel the same path as normal output, so they appear in the
                ' pane.
                RaiseEvent lEventHandler(lException.Message)
            End Try
        End SyncLock
    End Sub

    ' Unregister reader events
    Public Function UnregisterReaderEvents() As Boolean

        ' Removes the same delegate from all four events and clears it; with no reader it returns
        ' False and leaves readerEventHandler as it was.
        If Not mReader Is Nothing Then
            ' Remove the handler we added earlier
            mReader.RemoveReaderEventSentHandler(readerEventHandler)
            mReader.RemoveReaderEventReceivedHandler(readerEventHandler)
            mReader.RemoveReaderEventReceivedNextHandler(readerEventHandler)
            mReader.RemoveReaderEventExceptionHandler(readerEventHandler)
            readerEventHandler = Nothing
            Return True
        Else
            Return False
        End If
    End Function

    Sub RemoveLocalEventHandler()
        RemoveHandler lEventHandler, AddressOf DisplayEventData
    End Sub

#End Region

#Region " Build Parameters "

#Region " Parameters controls "
    ''' <summary>
    ''' One label and one text box per parameter of the selected command, in ParameterInfo order;
    ''' cmdExecute_Click reads the text boxes back by the same index.
    ''' </summary>
    Private lblParamLabelArray As LabelArray    'Module level label array object
    Private txtParamTextBoxArray As TextBoxArray     'Module level textbox array object

#End Region

#Region " Select Reader Command "
    ''' <summary>
    ''' Rebuilds the parameter controls on every combo change, including the reset to -1 after an
    ''' execute, which only clears them and disables Execute. Each parameter gets a caption from
    ''' CreateCaption and a tooltip such as Description: ... [Type: System.Int32, Optional] on both
    ''' its label and its text box.
    ''' </summary>
    Private Sub cboReaderCommands_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboReaderCommands.SelectedIndexChanged
        'remove all parameters from the controls.
        lblParamLabelArray.RemoveAll()
        txtParamTextBoxArray.RemoveAll()

        'if the selected index is valid.
        If cboReaderCommands.SelectedIndex >= 0 Then
            'Enable the execute button.
            cmdExecute.Enabled = True

            Dim lParamInfo As RFIDParamInfo
            Dim lToolTipDesc As String
            'Get the arraylist of parameter info object in the selected command.
            Dim lCommandArrays As ArrayList = GetCommandParameters(cboReaderCommands.SelectedIndex)

            'create required no. of parameter controls and place them on the GUI.
            If lCommandArrays.Count > 0 Then
                For lCommandParamCounter As Integer = 0 To lCommandArrays.Count - 1
                    lParamInfo = CType(lCommandArrays(lCommandParamCounter), RFIDParamInfo)

                    lToolTipDesc = "Description: " & lParamInfo.ParamDescription & vbCrLf & _
                            "[Type: " & lParamInfo.ParamType.ToString
                    If lParamInfo.IsOptional Then
                        lToolTipDesc = lToolTipDesc & ", Optional"
                    End If
                    lToolTipDesc = lToolTipDesc & "]"

                    'add a label
                    lblParamLabelArray.AddNewLabel()
                    ' The newly added label sits at lCommandParamCounter because RemoveAll emptied
                    ' the array before the loop.
                    lblParamLabelArray(lCommandParamCounter).Text = CreateCaption(lParamInfo.ParamName.Trim)
                    'set tooltip for the label
                    ttpDesc.SetToolTip(lblParamLabelArray(lCommandParamCounter), lToolTipDesc)

                    ' add a textbox.
                    txtParamTextBoxArray.AddNewTextBox()
                    'set tooltip for the textbox
                    ttpDesc.SetToolTip(txtParamTextBoxArray(lCommandParamCounter), lToolTipDesc)
                Next
                gbxParameters.Visible = True
            Else
                ' A command without parameters hides the group box but leaves Execute enabled.
                gbxParameters.Visible = False
            End If
        Else
            cmdExecute.Enabled = False
        End If
    End Sub
#End Region

#Region " Get Reader Commands Parameters information "
    ''' <summary>
    ''' Maps a combo index back to its command code through the reader's code info list and returns
    ''' that command's ParameterInfo, whose order fixes the order of labels, text boxes and parsed
    ''' inputs.
    ''' </summary>
    Private Function GetCommandParameters(ByVal paramSelectedCommandId As Integer) As ArrayList
        Dim lRCCInfo As RFIDCommandCodeInfo
        Dim lRCInfo As RFIDCommandInfo
        Dim lCmdCodeInfoArray() As RFIDCommandCodeInfo = mReader.GetRFIDCommandCodeInfo()
        lRCCInfo = lCmdCodeInfoArray(paramSelectedCommandId)
        lRCInfo = mReader.GetRFIDCommandInfo(lRCCInfo.CmdCode)
        Return lRCInfo.ParameterInfo
    End Function

#End Region

#Region " Build Parameters "
    ''' <summary>
    ''' Converts the typed strings into a Hashtable keyed by each parameter's OpCode for Execute.
    ''' Inputs are matched to ParameterInfo by position and converted by ParamType; a conversion or
    ''' range error on an optional parameter is dropped and its opcode left out, while on a required
    ''' one it aborts the whole build with that message.
    ''' </summary>
    Private Function GetParamInput(ByVal paramSelectedCommandId As Integer, ByVal paramInputParameters() As String) As Hashtable

        Dim lCommandParameters As Hashtable = New Hashtable
        Dim lRCCInfo As RFIDCommandCodeInfo
        Dim lRCInfo As RFIDCommandInfo
        Dim lCmdCodeInfoArray() As RFIDCommandCodeInfo = mReader.GetRFIDCommandCodeInfo()
        lRCCInfo = lCmdCodeInfoArray(paramSelectedCommandId)
        lRCInfo = mReader.GetRFIDCommandInfo(lRCCInfo.CmdCode)

        Dim lCmdParamInfoEleArr As ArrayList = lRCInfo.ParameterInfo
        Dim lCmdParamInfoEle As RFIDParamInfo
        'check for inconsistent number of argument
        Try
            ' Keeps the positional match between text boxes and parameter definitions.
            If lCmdParamInfoEleArr.Count <> paramInputParameters.Length Then
                Throw New Exception("Number of Parameters do not match" & vbCrLf)
            End If

            For ParamInfoNo As Integer = 0 To lCmdParamInfoEleArr.Count - 1
                lCmdParamInfoEle = CType(lCmdParamInfoEleArr(ParamInfoNo), RFIDParamInfo)
                Dim inputParameter As Object = paramInputParameters(ParamInfoNo)
                Try
                    ' The match is on the full type name; a type not listed here adds no entry for
                    ' that parameter.
                    Select Case lCmdParamInfoEle.ParamType.ToString
                        Case "System.Int32", "System.Byte"
                            Dim lInputByte As Integer = Convert.ToInt32(inputParameter)
                            ' Accepts MinVal <= value <= MaxVal; with MinVal 0 and MaxVal 255, 255
                            ' is stored and 256 gives Enter a value between 0 and 255. Non-numeric
                            ' text fails earlier in Convert.ToInt32.
                            If Not lInputByte < lCmdParamInfoEle.MinVal And Not lInputByte > lCmdParamInfoEle.MaxVal Then
                                lCommandParameters(lCmdParamInfoEle.OpCode) = lInputByte
                            Else
                                Throw New Exception( _
                                    "For " & lCmdParamInfoEle.ParamName & vbCrLf & _
                                    "Enter a value between " & lCmdParamInfoEle.MinVal.ToString & _
                                    " and " & lCmdParamInfoEle.MaxVal.ToString & vbCrLf)
                            End If

                        Case "System.Byte[]"
                            Dim lByte As Byte
                            Dim lBase As Integer = 10
                            Dim lInput As String
                            Dim lSepertorIndex As Integer = 0
                            Dim lByteList As ArrayList = New ArrayList()
                            Dim lTempByte() As Byte

                            ' Example: 0x1A, 20h 7 gives the tokens 0x1A (has an x, so base 16
                            ' gives 26), 20h (h removed, base 16 gives 32) and 7 (base 10). An x
                            ' or h counts only when it is not the token's first character.
                            Do
                                ' Tokens are split on a space or a comma, one token per pass; the
                                ' spaces after a separator go with it, so "1, 2" gives 1 and 2.
                                lSepertorIndex = inputParameter.IndexOfAny(New Char() {" "c, ","c})
                                lInput = inputParameter

                                ' With no separator, or one at index 0, the loop ends after this
                                ' pass and the whole remaining text is the token.
                                If lSepertorIndex > 0 Then
                                    lInput = inputParameter.Substring(0, lSepertorIndex)
                                    inputParameter = inputParameter.Substring(lSepertorIndex + 1).TrimStart(" "c)

                                End If
                                lInput = lInput.Trim

                                lBase = 10
                                If lInput.IndexOfAny(New Char() {"x"c, "X"c}) > 0 Then
                                    lBase = 16
                                ElseIf lInput.IndexOfAny(New Char() {"h"c, "H"c}) > 0 Then
                                    lInput = lInput.Remove(lInput.IndexOfAny(New Char() {"h"c, "H"c}), 1)
                                    lBase = 16
                                End If
                                ' A blank token, a malformed one or one above 255 makes
                                ' Convert.ToByte throw, which fails the whole parameter.
                                lByte = Convert.ToByte(lInput, lBase)
                                lByteList.Add(lByte)
                            Loop While lSepertorIndex > 0

                            ' The WRITEDATA byte count must equal the integer already stored under
                            ' NUMBER_OF_BYTES_TO_WRITE, so that parameter has to come earlier in
                            ' ParameterInfo. If it has not been stored yet, the lookup yields
                            ' Nothing, which is read as 0.
                            If lCmdParamInfoEle.ParamName.ToUpper() = "WRITEDATA" Then
                                Dim lCountParam As Integer = lCommandParameters(RFIDInParamOpCode.NUMBER_OF_BYTES_TO_WRITE)
                                If lByteList.Count <> lCountParam Then
                                    Throw New Exception( _
                                        "Enter " & lCountParam.ToString & " bytes." & vbCrLf)
                                End If
                            End If

                            ' For byte arrays MinVal and MaxVal bound how many bytes are given,
                            ' not their values.
                            If lByteList.Count < lCmdParamInfoEle.MinVal Or _
                                        lByteList.Count > lCmdParamInfoEle.MaxVal Then
                                Throw New Exception( _
                                    "For " & lCmdParamInfoEle.ParamName & vbCrLf & _
                                    "Enter minimum " & lCmdParamInfoEle.MinVal.ToString & _
                                    " and maximum " & lCmdParamInfoEle.MaxVal.ToString & vbCrLf)
                            End If
                            If lByteList.Count > 0 Then
                                ReDim lTempByte(lByteList.Count - 1)
                                lByteList.CopyTo(lTempByte)
                                lCommandParameters(lCmdParamInfoEle.OpCode) = lTempByte
                            End If

                        Case "System.Boolean"
                            ' True or false in any letter case convert directly; other text falls
                            ' back to an integer, so 0 gives False and 5 gives True, and text that
                            ' is neither fails the parameter.
                            Try
                                lCommandParameters(lCmdParamInfoEle.OpCode) = Convert.ToBoolean(inputParameter)
                            Catch

                                Dim lTempBool As Integer = Convert.ToInt32(inputParameter)

                                If lTempBool = 0 Then
                                    lCommandParameters(lCmdParamInfoEle.OpCode) = False
                                Else
                                    lCommandParameters(lCmdParamInfoEle.OpCode) = True
                                End If
                            End Try
                        Case "System.String"
                            ' Strings are stored exactly as typed, including an empty one.
                            lCommandParameters(lCmdParamInfoEle.OpCode) = inputParameter
                    End Select
                Catch lException As Exception
                    If Not lCmdParamInfoEle.IsOptional Then
                        Throw New Exception(lException.Message)
                    End If
                End Try

            Next
        Catch lException As Exception
            ' Rethrown with only the message, which ExecuteReaderCommand writes to the pane.
            Throw New Exception(lException.Message)
        End Try
        Return lCommandParameters

    End Function

#End Region

#End Region

    ''' <summary>
    ''' Refuses certain command positions for two vendors before any input is read; otherwise it
    ''' collects one string per text box and runs the command. The combo is then reset to -1, which
    ''' through SelectedIndexChanged removes the parameter controls and disables Execute, so each
    ''' run needs a fresh command choice.
    ''' </summary>
    Private Sub cmdExecute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExecute.Click
        ' Validate the input

        Dim lValidCmd As Boolean = True

        If cboReaderCommands.SelectedIndex < 0 Then
            MsgBox("Select a Command", MsgBoxStyle.ApplicationModal Or MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical)
        Else

            Cursor.Current = Cursors.WaitCursor
            StatusBarText("Execution Command " & cboReaderCommands.Text & " ....")

            With cboReaderCommands
                ' Vendor names are upper-cased first, so the comparison ignores letter case.
                If mReader.Vendor.ToUpper = "EMS" Then
                    If .SelectedIndex = 5 Then
                        lValidCmd = False
                    End If
                End If

                If mReader.Vendor.ToUpper = "SAMSYS" Then
                    If .SelectedIndex = 2 Or .SelectedIndex = 5 Then
                        lValidCmd = False
                    End If
                End If
            End With

            If lValidCmd Then
                ' Sized from the text box count, which equals the command's parameter count
                ' because both come from the same ParameterInfo; GetParamInput still rejects a
                ' mismatch.
                Dim lParameters(txtParamTextBoxArray.Count - 1) As String
                For lParamCount As Integer = 0 To lParameters.Length - 1
                    lParameters(lParamCount) = txtParamTextBoxArray(lParamCount).Text
                Next

                ExecuteReaderCommand(cboReaderCommands.SelectedIndex, lParameters)
            Else
                MsgBox("Command can't be executed in this program", MsgBoxStyle.Information)
            End If

            Cursor.Current = Cursors.Default
            cboReaderCommands.SelectedIndex = -1
            StatusBarText("Execution Complete")
        End If

    End Sub

    ''' <summary>
    ''' Attaches handlers before Execute so events from this run reach the pane; if building the
    ''' parameters or executing throws, the error is written to the pane and the handlers are
    ''' detached again. After success they stay attached, so later responses keep arriving until
    ''' another execute or reader selection.
    ''' </summary>
    Public Sub ExecuteReaderCommand(ByVal paramSelectedCommandId As Integer, ByVal paramInputParameters() As String)
        RegisterEvents()
        Dim lCmdCodeInfoArray() As RFIDCommandCodeInfo = mReader.GetRFIDCommandCodeInfo()
        Dim lCmdCodeInfo As RFIDCommandCodeInfo = lCmdCodeInfoArray(paramSelectedCommandId)

        Try
            Dim lCommandParameters As Hashtable = GetParamInput(paramSelectedCommandId, paramInputParameters)
            Dim lMutableParams As Hashtable = Nothing
            mReader.Execute(lCmdCodeInfo.CmdCode, lCommandParameters, lMutableParams)
        Catch lException As Exception
            ErrorOutput("Execution Failed" & vbCrLf & "Error Message: " & lException.Message & vbCrLf)
            UnregisterEvents()
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing without a reader; otherwise detaches any earlier subscription so each event is
    ''' delivered to the pane only once.
    ''' </summary>
    Private Sub RegisterEvents()
        If Not mReader Is Nothing Then
            If readerEventStatus = True Then
                UnregisterEvents()
            End If
            RegisterReaderEvents()
            AddLocalEventHandler()
            readerEventStatus = True
        End If
    End Sub

    ''' <summary>
    ''' Also runs when nothing is attached: with no reader UnregisterReaderEvents just returns
    ''' False, and removing a local handler that was never added has no effect.
    ''' </summary>
    Private Sub UnregisterEvents()
        UnregisterReaderEvents()
        RemoveLocalEventHandler()
        readerEventStatus = False
    End Sub

#End Region

#Region " Display messages on RichTextBox "

    ''' <summary>
    ''' Inserts the message at the pane's current selection, then moves the caret to the end so the
    ''' next write lands after it; ResultOutput does the same for normal output.
    ''' </summary>
    Private Sub ErrorOutput(ByVal paramErrorMsg As String)
        ' display messages
        With txtOutput
            .Focus() 'to get focus before appending the data
            .SelectedText = paramErrorMsg
            .SelectionStart = .Text.Length
            .ScrollToCaret()
        End With
    End Sub

    Private Sub ResultOutput(ByVal paramResultMsg As String)
        ' display messages
        With txtOutput
            .Focus() 'to get focus before appending the data
            .SelectedText = paramResultMsg
            .SelectionStart = .Text.Length
            .ScrollToCaret()
        End With
    End Sub

    Private Sub mnuClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuClear.Click
        txtOutput.Clear()
    End Sub

    Private Sub mnuCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCopy.Click
        ' Under Mono the first SelectAll of a pane that ends in a new line selects nothing.
        ' The caret goes back to the end, where ResultOutput and ErrorOutput insert.
        txtOutput.Select(0, txtOutput.TextLength)
        txtOutput.Copy()
        txtOutput.Select(txtOutput.TextLength, 0)
    End Sub

    ''' <summary>
    ''' The default file name carries a day, month, year and time stamp, and AddExtension appends
    ''' the chosen filter's extension when the user types none.
    ''' </summary>
    Private Sub mnuSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        dlgSave.Filter = "Rich Text Format(*.rtf)|*.rtf|Plain Text(*.txt)|*.txt"
        dlgSave.FilterIndex = 1
        dlgSave.AddExtension = True
        dlgSave.FileName = "RFIDLog_" & DateTime.Now.ToString("ddMMyy_HHmmss")
        If dlgSave.ShowDialog = DialogResult.OK Then
            Dim lFName As String = dlgSave.FileName
            Dim lLastDotIndex As Integer = lFName.LastIndexOf("."c)
            ' Only the text after the last dot picks the format: log.rtf saves rich text, while
            ' log.txt, log.RTF (the match is case-sensitive) or a name without a dot saves plain
            ' text. With no dot LastIndexOf gives -1, so the whole name is compared.
            Dim lExt As String = lFName.Substring(lLastDotIndex + 1, lFName.Length - (lLastDotIndex + 1))
            Dim lFt As RichTextBoxStreamType
            Select Case lExt
                Case "rtf"
                    lFt = RichTextBoxStreamType.RichText
                Case "txt"
                    lFt = RichTextBoxStreamType.PlainText
                Case Else
                    lFt = RichTextBoxStreamType.PlainText
            End Select

            txtOutput.SaveFile(lFName, lFt)
            MsgBox("File Successfully Saved", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information)
        End If
    End Sub

#End Region

#Region " Rest of Functions "

    Private Sub StatusBarText(ByVal paramDisplayText As String)
        stbPanel1.Text = paramDisplayText
    End Sub

#Region " Create Caption for User-Friendliness "

    Private Function CreateCaption(ByVal paramCaption As String) As Object
        'Local Variable Declarations 
        Dim lCaption As String
        Dim lReplaceChar As Char = " "c
        Dim lBegin As String
        Dim lOutPut As String
        Dim lExtractedChar As String
        ' Present the parameter names in user friendly format by adding spaces
        ' for e.g. if the parameter name is OrgDevice then this method returns
        ' the string "Org Device". This is achieved by replacing each capital
        ' letter in the parameter name with a space and then inserting the
        ' original capital letter after each of these spaces.
        lBegin = System.Text.RegularExpressions.Regex.Replace(paramCaption, "[A-Z]", lReplaceChar.ToString)
        lCaption = lBegin
        lOutPut = lBegin
        ' Working from the last space back means each insertion only shifts text to its right, so
        ' the next space found still has the same index as its capital in paramCaption. A name
        ' with no capitals leaves the loop at once and comes back trimmed.
        Do
            'Store in number variable and also compares
            Dim lTempIndex As Integer = lCaption.LastIndexOf(lReplaceChar)
            If lTempIndex < 0 Then Exit Do
            If lTempIndex > 0 Then
                lCaption = lCaption.Substring(0, lTempIndex)
            Else
                lCaption = String.Empty
            End If
            'store the desired character
            lExtractedChar = paramCaption.Chars(lTempIndex).ToString
            lOutPut = lOutPut.Insert((lTempIndex + 1), lExtractedChar)
        Loop While lCaption <> String.Empty
        Return lOutPut.Trim
    End Function

#End Region

#Region " Call this method from the server to exit the program "

    ''' <summary>
    ''' Exceptions from disposing the form or exiting are swallowed, so the call returns quietly
    ''' either way.
    ''' </summary>
    Public Sub ExitApplication()
        Try
            Me.Dispose()
            Application.Exit()
        Catch lException As Exception
        End Try
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Returns the form to its start-up state: rebuilds the tree, clears the pane and disables the
    ''' command controls until a reader is selected again.
    ''' </summary>
    Private Sub mnuRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        Cursor.Current = Cursors.WaitCursor
        StatusBarText("Connecting to Servers & Readers ....")
        BuildTreeView()
        lblReaderDesc.Text = "No Reader Selected"
        txtOutput.Clear()
        cboReaderCommands.Items.Clear()
        cboReaderCommands.Enabled = False
        cmdExecute.Enabled = False
        gbxParameters.Visible = False
        StatusBarText("Execution Complete")
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Signature shared by lEventHandler and by the BeginInvoke call in DisplayEventData.
    ''' </summary>
    Public Delegate Sub LocalEventHandler(ByVal str As String)

End Class
