Imports RenriTia.RFID
Imports RenriTia.Core.Logger
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Serialization.Formatters

''' <summary>
''' Shared-only helper that holds one remote filter factory, at most one connected filter and its
''' event handler, and turns filter events into text raised through LocalMessage.
''' </summary>
Public Class FilterUtilities

    ''' <summary>
    ''' Remoting proxy created by InitializeFilterFactory; it stays Nothing until GetFilters is
    ''' first called, and ConnectFilter depends on it being set.
    ''' </summary>
    Private Shared filterFactory As IRFIDFilterFactory = Nothing

    Private Shared filter As IRFIDFilter = Nothing

    ''' <summary>
    ''' One wrapped delegate is added to all three filter events, and the Remove calls need that
    ''' same instance, so it is kept until unregistering.
    ''' </summary>
    Private Shared filterEventHandler As RFIDEventHandler = Nothing

    ''' <summary>
    ''' Id of the connected filter, where String.Empty means none; ConnectFilter compares against it
    ''' to skip reconnecting the same id.
    ''' </summary>
    Private Shared selectedfilterId As String = String.Empty

    Private Shared ReadOnly log As ITraceLog = TraceLogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Public Shared Event LocalMessage As LocalEventHandler

    ''' <summary>
    ''' The first call builds the channel and the proxy. Later calls clear the selection and drop
    ''' the current filter's handlers, so a following ConnectFilter with the previous id connects
    ''' again instead of being skipped. Returns Nothing if the factory is still Nothing.
    ''' </summary>
    Public Shared Function GetFilters() As String()
        If filterFactory Is Nothing Then
            InitializeFilterFactory()
        Else
            ' Because the id is cleared before UnregisterFilterEvents runs, its message shows an
            ' empty filter name.
            selectedfilterId = String.Empty
            Call UnregisterFilterEvents()
            filter = Nothing
        End If
        Dim filtermenu() As String
        If Not filterFactory Is Nothing Then
            filtermenu = filterFactory.GetFilters
        End If
        Return filtermenu
    End Function

    ''' <summary>
    ''' Returns True only when a new id was connected. Calling again with the current id does
    ''' nothing, returns False and raises an empty message. If GetFilter throws, the new id is
    ''' already stored, so a retry with that id is skipped until GetFilters clears it.
    ''' </summary>
    Public Shared Function ConnectFilter(ByVal selectedfilter As String) As Boolean
        Dim connected As Boolean = False
        Dim strStatus As String = String.Empty
        Try
            If Not selectedfilterId = selectedfilter Then
                ' The previous filter's handlers are removed before the filter reference is
                ' replaced, because after that the old instance can no longer be reached.
                If Not selectedfilterId = String.Empty Then
                    Call UnregisterFilterEvents()
                End If
                selectedfilterId = selectedfilter
                filter = filterFactory.GetFilter(selectedfilterId)
                Call RegisterFilterEvents()
                strStatus = "Successfully connected to the filter " + selectedfilterId
                connected = True
                If log.IsDebugEnabled Then
                    log.Debug("FilterUtilities::ConnectFilter() : " & strStatus)
                End If
            End If
        Catch ex As Exception
            strStatus = "Unable to connect to the filter " + selectedfilterId
            connected = False
            If log.IsWarnEnabled Then
                log.Warn("FilterUtilities::ConnectFilter() : " & strStatus, ex)
            End If
        Finally
            ' Runs on every path, so listeners get the status text even when it is empty.
            Call OnLocalMessage(strStatus)
        End Try
        Return connected
    End Function

    Private Shared Sub InitializeFilterFactory()

        Dim tcpChannel As TcpChannel
        Dim clientFormatter As BinaryClientFormatterSinkProvider = Nothing
        Dim prop As IDictionary

        ' Create the Server Sink Provider for the Remote Channels and configure it to 
        ' allow the serialization of all objects
        Dim serverFormatter As BinaryServerFormatterSinkProvider = New BinaryServerFormatterSinkProvider()
        ' Full level lets incoming callback messages carry any serializable type, such as the
        ' event arguments.
        serverFormatter.TypeFilterLevel = TypeFilterLevel.Full

        prop = New Hashtable()
        ' The channel name is the port string, and registering a second channel with the same name
        ' fails, so this code must run only once, which GetFilters ensures through its Nothing
        ' check.
        prop("port") = Convert.ToInt32([Global].HostPort())
        prop("typeFilterLevel") = TypeFilterLevel.Full
        prop("name") = [Global].HostPort()

        ' Create the Tcp channel using the properties
        tcpChannel = New TcpChannel(prop, clientFormatter, serverFormatter)

        ' Registers the channel for use. A channel must be registered before 
        ' it can be used.
        ChannelServices.RegisterChannel(tcpChannel)
        Dim strURI As String = [Global].Protocol() & "://" & [Global].HostName() & ":" & [Global].RemotePort() & "/" & [Global].URI()
        ' Attempts to obtain proxy for an existing remote object.
        filterFactory = CType(Activator.GetObject(GetType(IRFIDFilterFactory), strURI), IRFIDFilterFactory)
    End Sub

    ''' <summary>
    ''' Wraps HandlerOne with EventWrapper.Create and subscribes that one delegate to the aggregate,
    ''' pass-through and exception events. Returns False without subscribing when no filter is set.
    ''' </summary>
    Private Shared Function RegisterFilterEvents() As Boolean
        If Not filter Is Nothing Then
            filterEventHandler = RenriTia.RFID.EventWrapper.Create(New RFIDEventHandler(AddressOf HandlerOne))
            filter.AddAggregateEventReceivedHandler(filterEventHandler)
            filter.AddPassThroughEventReceivedHandler(filterEventHandler)
            filter.AddFilterEventExceptionHandler(filterEventHandler)
            Call OnLocalMessage("Events for Filter " + selectedfilterId + " Registered ...")
            Return True
        Else
            If log.IsDebugEnabled Then
                log.Debug("FilterUtilities::RegisterFilterEvents() : Filter is null")
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' Mirrors RegisterFilterEvents: the stored delegate is removed from all three events and then
    ''' cleared.
    ''' </summary>
    Private Shared Function UnregisterFilterEvents() As Boolean
        If Not filter Is Nothing Then
            filter.RemoveAggregateEventReceivedHandler(filterEventHandler)
            filter.RemovePassThroughEventReceivedHandler(filterEventHandler)
            filter.RemoveFilterEventExceptionHandler(filterEventHandler)
            filterEventHandler = Nothing
            Call OnLocalMessage("Events for Filter " + selectedfilterId + " Unregistered ...")
            Return True
        Else
            If log.IsDebugEnabled Then
                log.Debug("FilterUtilities::UnregisterFilterEvents() : Filter is null")
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds one text message per event. Keys are found by their string form so that the original
    ''' key objects can index ParamHash. WRITE events show the parameters as a sent command. READ
    ''' events show them as a response when CommandEcho exists, and otherwise show the status plus
    ''' optional error lines. When ParamHash is missing, the exception message is used instead.
    ''' </summary>
    Private Shared Sub HandlerOne(ByVal sender As Object, ByVal args As RenriTia.RFID.RFIDEventArgs)
        Try
            Dim eventData As String = ""
            If Not args Is Nothing Then
                ' If args is not an RFIDFilterEventArgs, this cast throws and the Catch raises the
                ' exception text instead.
                Dim filterargs As RenriTia.RFID.RFIDFilterEventArgs = CType(args, RenriTia.RFID.RFIDFilterEventArgs)
                Dim paramHash As Hashtable = filterargs.ParamHash
                If Not paramHash Is Nothing Then
                    Dim echoKey As Object = Nothing
                    Dim statusKey As Object = Nothing
                    Dim errorcodekey As Object = Nothing
                    Dim errordescriptionkey As Object = Nothing
                    Dim paramHashEnum As IDictionaryEnumerator = paramHash.GetEnumerator
                    While paramHashEnum.MoveNext
                        Dim entry As DictionaryEntry = paramHashEnum.Current
                        Dim type As String = entry.Key.ToString
                        Select Case type
                            Case "CommandEcho"
                                echoKey = entry.Key
                            Case "ExecuteStatus"
                                statusKey = entry.Key
                            Case "ErrorCode"
                                errorcodekey = entry.Key
                            Case "ErrorDescription"
                                errordescriptionkey = entry.Key
                        End Select
                    End While
                    If (filterargs.Action = PacketAction.WRITE) Then
                        eventData += filter.DisplayCmdParameters(filterargs.ReaderId, "Command sent : ", paramHash)
                    ElseIf (filterargs.Action = PacketAction.READ) Then
                        If Not echoKey Is Nothing Then
                            eventData += filter.DisplayCmdParameters(filterargs.ReaderId, "Response received : ", paramHash)
                        ElseIf (Not statusKey Is Nothing) Then
                            Dim status As RenriTia.RFID.ExecuteStatus
                            status = paramHash(statusKey)
                            eventData += status.ToString
                            eventData += vbNewLine
                            If (Not errorcodekey Is Nothing) Then
                                Dim errorCode As RenriTia.RFID.EMS.EMSCommandErrors
                                errorCode = paramHash(errorcodekey)
                                eventData += "Error Code : " + CStr(errorCode)
                                eventData += vbNewLine
                            End If
                            If (Not errordescriptionkey Is Nothing) Then
                                Dim ErrorDescription As String = paramHash(errordescriptionkey)
                                eventData += "Error Description : " + ErrorDescription
                                eventData += vbNewLine
                            End If
                        End If
                    End If
                Else
                    Dim ex As Exception = filterargs.Exception
                    If Not ex Is Nothing Then
                        eventData = ex.Message
                    End If
                End If
            End If
            ' Raised even when nothing matched, so an empty string can reach listeners.
            Call OnLocalMessage(eventData)
        Catch ex As Exception
            Call OnLocalMessage(ex.ToString)
            If log.IsErrorEnabled Then
                log.Error("FilterUtilities::HandlerOne() : Unable to show filter events", ex)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Raising a Shared event that has no subscribers does nothing in VB.
    ''' </summary>
    Protected Shared Sub OnLocalMessage(ByVal str As String)
        RaiseEvent LocalMessage(str)
    End Sub

    ''' <summary>
    ''' Signature for LocalMessage listeners, which receive plain text only.
    ''' </summary>
    Public Delegate Sub LocalEventHandler(ByVal str As String)

End Class
