' Drives four RFID reader stations that move order detail rows through the status codes Q, B, C,
' and then V or E, keeping an in-memory ReadOrderDataSet, the database and the tag contents in
' step. The constructor loads the reader ids, starts one worker thread per reader, starts
' continuous reads and hooks SenseNewTag. SenseNewTag stores each reader's latest result hashtable
' in a shared field and signals that reader's AutoResetEvent. Reader 1's worker takes rows from
' orderQueue, which FillQueue fills, and writes a tag with the detail id, dispenser and B. Readers
' 2 and 3 turn B tags of dispenser A or B into C with the quantity, and reader 4 checks the
' quantity and marks V or E. All state is Shared, so every instance works on the same queue,
' dataset and threads.
Imports RenriTia.RFID
Imports RenriTia.Examples.POFE.POFEEntity
Imports RenriTia.Examples.POFE.DataAccess
Imports System.Threading

Namespace POFECommon

	''' <summary>
	''' Summary description for ReaderJobs.
	''' </summary>
	Public Class ReaderJobs
		Implements IDisposable

		''' <summary>
		''' orderQueue holds DataRows waiting for reader 1. dsReadOrder keeps a merged copy of every
		''' loaded row, keyed by DetailId, which all four workers look up with Rows.Find. The thread
		''' fields are Shared, so a later instance's constructor aborts and replaces the threads of
		''' an earlier one.
		''' </summary>
		Public Shared orderQueue As RFIDReader.Queue
		Public Shared dsReadOrder As ReadOrderDataSet
		Public Shared r1Thread As Thread
		Public Shared r2Thread As Thread
		Public Shared r3Thread As Thread
		Public Shared r4Thread As Thread

		''' <summary>
		''' Each field holds the last result hashtable that SenseNewTag received for the matching
		''' reader. Workers 2 to 4 read it after their event is signaled, so a newer read may
		''' overwrite it before the worker gets to it.
		''' </summary>
		Private Shared hashParam1 As Hashtable
		Private Shared hashParam2 As Hashtable
		Private Shared hashParam3 As Hashtable
		Private Shared hashParam4 As Hashtable

		''' <summary>
		''' Filled from Common.GetReader in the constructor and compared case-insensitively in
		''' SenseNewTag.
		''' </summary>
		Private Shared readerId1 As String
		Private Shared readerId2 As String
		Private Shared readerId3 As String
		Private Shared readerId4 As String

		Private Const THREAD_NAME_R1 As String = "Reader1Thread"
		Private Const THREAD_NAME_R2 As String = "Reader2Thread"
		Private Const THREAD_NAME_R3 As String = "Reader3Thread"
		Private Const THREAD_NAME_R4 As String = "Reader4Thread"

		''' <summary>
		''' Tag byte layout: offsets 0-9 hold the detail id, 10 the dispenser, 11 the status and
		''' 12-16 the quantity. That gives 12 bytes without a quantity and 17 with one, matching the
		''' 12 and 17 passed to WriteToTag and GetTagData.
		''' </summary>
		Private Const TAG_DETAILID_LEN As Integer = 10
		Private Const TAG_DISPENSER_LEN As Integer = 1
		Private Const TAG_STATUS_LEN As Integer = 1
		Private Const TAG_QTY_LEN As Integer = 5

		''' /// <exclude />
		Public Delegate Sub JobIntermediateReaderEventHandler(ByVal disp As String)

		''' /// <exclude />
		Public Shared Event jobR3EventHandler As JobIntermediateReaderEventHandler

		''' /// <exclude />
		Public Delegate Sub DisplayReader1ReadItem(ByVal detId As Long)

		''' /// <exclude />
		Public Shared Event displayR1ReadItem As DisplayReader1ReadItem

		''' /// <exclude />
		Public Shared Event jobR2EventHandler As JobIntermediateReaderEventHandler

		''' /// <exclude />
		Public Delegate Sub JobFinalReaderEventHandler(ByVal detailId As String)

		''' /// <exclude />
		Public Shared Event jobFReaderEH As JobFinalReaderEventHandler

		''' /// <exclude />
		Public Delegate Sub AddQueueDataEventHandler(ByVal row As DataRow)

		''' /// <exclude />
		Public Shared Event addQDataEventHandler As AddQueueDataEventHandler

		''' <summary>
		''' Created unsignaled, so each worker blocks until SenseNewTag calls Set. An AutoResetEvent
		''' releases one wait per Set, and several Sets before a wait count as one.
		''' </summary>
		Private Shared waitEvent1 As New AutoResetEvent(False)
		Private Shared waitEvent2 As New AutoResetEvent(False)
		Private Shared waitEvent3 As New AutoResetEvent(False)
		Private Shared waitEvent4 As New AutoResetEvent(False)

		''' /// <exclude />
		Public Delegate Sub RemoveQueueDataEventHandler(ByVal detId As Long)

		''' /// <exclude />
		Public Shared Event removeQDataEventHandler As RemoveQueueDataEventHandler

		''' <summary>
		''' The order matters. Workers start first so they are already waiting when tag events
		''' begin, and FillQueue runs last so reader 1 has rows to dequeue. The hashtables returned
		''' by ReadContinuousFromTag are kept only in locals here; the workers get their data from
		''' the event instead.
		''' </summary>
		Public Sub New()
			Try
				orderQueue = New RFIDReader.Queue(Common.GetOrderQueueLength())
				dsReadOrder = New ReadOrderDataSet
				readerId1 = Common.GetReader("R1")
				readerId2 = Common.GetReader("R2")
				readerId3 = Common.GetReader("R3")
				readerId4 = Common.GetReader("R4")
				StartReaderThreads()
				RFIDReaderOperations.RegisterReaderEvents(readerId1)
				Dim hashParam As Hashtable = New RFIDReaderOperations().ReadContinuousFromTag(readerId1, Nothing)
				RFIDReaderOperations.RegisterReaderEvents(readerId2)
				Dim hashParam2 As Hashtable = New RFIDReaderOperations().ReadContinuousFromTag(readerId2, Nothing)
				RFIDReaderOperations.RegisterReaderEvents(readerId3)
				Dim hashParam3 As Hashtable = New RFIDReaderOperations().ReadContinuousFromTag(readerId3, Nothing)
				RFIDReaderOperations.RegisterReaderEvents(readerId4)
				Dim hashParam4 As Hashtable = New RFIDReaderOperations().ReadContinuousFromTag(readerId4, Nothing)
				' Attached only after all four readers are registered and reading, so events
				' raised before this line do not reach the workers.
				AddHandler RFIDReaderOperations.lEventHandler, AddressOf SenseNewTag
				FillQueue()
			Catch ex As Exception
				' On any failure, stop whichever worker threads were started, then rethrow a new
				' Exception that carries only the original message.
				If r1Thread IsNot Nothing AndAlso Not r1Thread.ThreadState = ThreadState.Stopped Then
					StopR1Thread()
				End If
				If r2Thread IsNot Nothing AndAlso Not r2Thread.ThreadState = ThreadState.Stopped Then
					StopR2Thread()
				End If
				If r3Thread IsNot Nothing AndAlso Not r3Thread.ThreadState = ThreadState.Stopped Then
					StopR3Thread()
				End If
				If r4Thread IsNot Nothing AndAlso Not r4Thread.ThreadState = ThreadState.Stopped Then
					StopR4Thread()
				End If
				Throw New Exception(ex.Message)
			End Try
		End Sub

		''' <summary>
		''' Returns the id loaded by the constructor; it is Nothing until an instance has been
		''' created.
		''' </summary>
		Public Shared ReadOnly Property Reader1ID() As String
			Get
				Return readerId1
			End Get
		End Property

		Public Shared ReadOnly Property Reader4ID() As String
			Get
				Return readerId4
			End Get
		End Property

		Public Shared ReadOnly Property Reader2ID() As String
			Get
				Return readerId2
			End Get
		End Property

		Public Shared ReadOnly Property Reader3ID() As String
			Get
				Return readerId3
			End Get
		End Property

		''' <summary>
		''' Tops the queue up to its capacity. For example, with GetOrderQueueLength() of 10 and 7
		''' rows queued, it asks OrderDA for 3 new detail rows. Nothing happens when the queue is
		''' full or when the data layer returns Nothing.
		''' </summary>
		Public Shared Sub FillQueue()
			If orderQueue.Size < orderQueue.Capacity Then
				Dim dsOD As ReadOrderDataSet = New OrderDA().GetNewOrderDetailList(Common.GetOrderQueueLength() - orderQueue.Size)
				If dsOD IsNot Nothing Then
					dsReadOrder.Merge(dsOD)
					Dim row As DataRow
					Dim curRow As DataRow
					For Each curRow In dsOD.Tables("ReadOrder").Rows
						' Each row is queued before its status update. If ModifyOrderDetailStatus
						' returns False, the row stays queued with its Q change pending and no add
						' event is raised.
						orderQueue.Enqueue(curRow)
						' Both the merged copy in dsReadOrder and the source row get Q, so a later
						' Find sees the same status as the row passed to the event.
						row = dsReadOrder.Tables("ReadOrder").Rows.Find(curRow("DetailId"))
						row("Status") = "Q"
						curRow("Status") = "Q"
						If New OrderDA().ModifyOrderDetailStatus(curRow("DetailId"), "Q") Then
							row.AcceptChanges()
							curRow.AcceptChanges()
							RaiseEvent addQDataEventHandler(curRow)
						End If
					Next curRow
				End If
			End If
		End Sub

		''' <summary>
		''' Aborts the worker, waits 500 ms, then Joins until it ends. The job methods' empty Catch
		''' blocks cannot keep the thread alive, because the runtime rethrows ThreadAbortException
		''' at the end of each Catch.
		''' </summary>
		Private Sub StopR1Thread()
			If r1Thread IsNot Nothing Then
				r1Thread.Abort()
				Thread.Sleep(500)
				r1Thread.Join()
			End If
		End Sub

		''' <summary>
		''' Stopping first means a restart never leaves two threads for the same reader.
		''' </summary>
		Private Sub StartR1Thread()
			StopR1Thread()
			r1Thread = New Thread(AddressOf JobReader1)
			r1Thread.Name = THREAD_NAME_R1
			r1Thread.Start()
		End Sub

		Private Sub StopR2Thread()
			If r2Thread IsNot Nothing Then
				r2Thread.Abort()
				Thread.Sleep(500)
				r2Thread.Join()
			End If
		End Sub

		Private Sub StartR2Thread()
			StopR2Thread()
			r2Thread = New Thread(AddressOf JobReader2)
			r2Thread.Name = THREAD_NAME_R2
			r2Thread.Start()
		End Sub

		Private Sub StopR3Thread()
			If r3Thread IsNot Nothing Then
				r3Thread.Abort()
				Thread.Sleep(500)
				r3Thread.Join()
			End If
		End Sub

		Private Sub StartR3Thread()
			StopR3Thread()
			r3Thread = New Thread(AddressOf JobReader3)
			r3Thread.Name = THREAD_NAME_R3
			r3Thread.Start()
		End Sub

		Private Sub StopR4Thread()
			If r4Thread IsNot Nothing Then
				r4Thread.Abort()
				Thread.Sleep(500)
				r4Thread.Join()
			End If
		End Sub

		Private Sub StartR4Thread()
			StopR4Thread()
			r4Thread = New Thread(AddressOf JobReader4)
			r4Thread.Name = THREAD_NAME_R4
			r4Thread.Start()
		End Sub

		''' <summary>
		''' The start order does not matter, because each worker blocks on its own event until
		''' SenseNewTag signals it.
		''' </summary>
		Private Sub StartReaderThreads()
			StartR1Thread()
			StartR2Thread()
			StartR3Thread()
			StartR4Thread()
		End Sub

		Private Sub StopReaderThreads()
			StopR1Thread()
			StopR2Thread()
			StopR3Thread()
			StopR4Thread()
		End Sub

		''' <summary>
		''' Runs without end on r1Thread. On each signal from reader 1 it takes the next queued row,
		''' marks it B in the dataset and database, and raises the remove event. It then writes the
		''' 12-character record of id, dispenser and B to the tag. Any exception in one pass is
		''' swallowed, and the loop waits for the next signal.
		''' </summary>
		Private Shared Sub JobReader1()
			Try
				While True
					waitEvent1.WaitOne()
					Dim row As DataRow

					Try
						If row Is Nothing Then
							orderQueue.Dequeue(row)
						End If
						' If row is still Nothing after Dequeue, this access throws and the Catch
						' drops the pass.
						Dim detId As Long = CLng(Convert.ToString(row("DetailId")))
						Dim disp As String = Convert.ToString(row("Dispenser"))
						Dim status As String = Convert.ToString(row("Status"))

						Dim dsRow As DataRow = dsReadOrder.Tables("ReadOrder").Rows.Find(detId)
						dsRow("Status") = "B"

						' If the database update fails, the dataset change is rolled back, but the
						' remove event and the tag write still go ahead.
						If New OrderDA().ModifyOrderDetailStatus(detId, "B") Then
							dsRow.AcceptChanges()
						Else
							dsRow.RejectChanges()
						End If
						RaiseEvent removeQDataEventHandler(detId)

						' For example, detId 42 with dispenser A gives "0000000042AB", sent as
						' twelve space-separated hex items starting "0x30 0x30".
						Dim writeString As String = CreateWriteString(detId, disp, "B")

						Dim writeResult As Hashtable = New RFIDReaderOperations().WriteToTag(readerId1, writeString, "0", "12", "3000", Nothing)
						' The write counts as successful only when the result hashtable has at
						' least one entry and none keyed ErrorDescription. An empty result is
						' treated as a failure.
						Dim isSuccess As Boolean = False
						Dim writeEnum As IDictionaryEnumerator = writeResult.GetEnumerator
						Do While writeEnum.MoveNext
							Dim writeEntry As DictionaryEntry = writeEnum.Current
							If Convert.ToString(writeEntry.Key) = "ErrorDescription" Then
								isSuccess = False
								Exit Do
							Else
								isSuccess = True
							End If
						Loop

						' displayR1ReadItem is raised only after a successful write. On failure
						' the row is not put back in the queue.
						If isSuccess Then
							RaiseEvent displayR1ReadItem(detId)
							row = Nothing
						End If
					Catch ex As Exception
					End Try
				End While

			Catch ex As Exception
			End Try

		End Sub

		''' <summary>
		''' Loops on r2Thread, handling tags seen by reader 2. It reads the first tag from the
		''' stored result and decodes its 12-byte record, and acts only on dispenser A with status
		''' B. It writes the 17-character record with status C and the row's Quantity. C is saved,
		''' and jobR2EventHandler is raised with the detail id, only if both the tag write and the
		''' database update succeed.
		''' </summary>
		Private Shared Sub JobReader2()
			Try
				While True
					waitEvent2.WaitOne()

					Dim readInfo As String
					Dim tag As RFIDTag
					Dim detIdString As String
					Dim temp(9) As String
					Dim disp As String
					Dim status As String
					Dim changedStatus As Boolean = False

					Dim stat As String
					Try
						' Scans entries until it meets either an ErrorDescription or a Tags entry,
						' and uses only the first tag in Tags. If neither key appears, tag stays
						' Nothing and nothing more is done.
						Dim paramEnum As IDictionaryEnumerator = hashParam2.GetEnumerator
						Do While paramEnum.MoveNext
							Dim paramEntry As DictionaryEntry = paramEnum.Current
							If Convert.ToString(paramEntry.Key) = "ErrorDescription" Then
								readInfo += "Error" + vbCrLf
								Exit Do
							End If
							If Convert.ToString(paramEntry.Key) = "Tags" Then
								tag = CType(paramEntry.Value(0), RFIDTag)
								readInfo += "Tag found" + vbCrLf
								Exit Do
							End If

						Loop

						If Not tag Is Nothing Then
							' The bytes hold character codes. Offsets 0-9 are kept as decimal
							' strings for the id, while offsets 10 and 11 become single
							' characters; for example, byte 65 at offset 10 gives dispenser "A".
							Dim retdata As Byte() = tag.GetTagData(0, 12)
							Dim idx As Integer = 0
							For idx = 0 To retdata.Length - 1
								If idx >= 0 And idx < TAG_DETAILID_LEN Then
									temp(idx) = retdata(idx).ToString()
								End If
								If idx = TAG_DETAILID_LEN Then
									disp = ConvertDecArrayToString(retdata(idx).ToString())
								End If
								If idx = 11 Then
									status = ConvertDecArrayToString(retdata(idx).ToString())
								End If
							Next idx

							For idx = 0 To 9
								readInfo &= temp(idx).ToString() & " "
							Next idx

							' Leading '0' codes are stripped, so the bytes of "0000000042" yield
							' "42".
							detIdString = ConvertDecArrayToString(temp)
						End If

						' In VB a Nothing string equals String.Empty, so a pass with no tag ends
						' here.
						If Not detIdString = String.Empty Then
							If Not disp = String.Empty Then
								If disp = "A" And status = "B" Then

									readInfo += (detIdString + " " + disp + " " + status + vbCrLf)

									Dim dsRow As DataRow = dsReadOrder.Tables("ReadOrder").Rows.Find(Convert.ToInt64(detIdString))
									If Not dsRow Is Nothing Then
										Dim quantity As Single = Convert.ToSingle(dsRow("Quantity"))
										' For example, id 42 with dispenser A and Quantity 3
										' produces "0000000042AC00003", which is seventeen
										' characters.
										Dim writeString As String = CreateWriteString(CType(detIdString, Long), disp, "C", quantity)

										Dim writeResult As Hashtable = New RFIDReaderOperations().WriteToTag(readerId2, writeString, "0", "17", "3000", Nothing)

										Dim isSuccess As Boolean = False
										Dim writeEnum As IDictionaryEnumerator = writeResult.GetEnumerator
										Do While writeEnum.MoveNext
											Dim writeEntry As DictionaryEntry = writeEnum.Current
											If Convert.ToString(writeEntry.Key) = "ErrorDescription" Then
												readInfo += (Convert.ToString(writeEntry.Value) + vbCrLf)
												isSuccess = False
												Exit Do
											Else
												isSuccess = True
											End If
										Loop

										' The dataset row changes only after the tag write
										' succeeds. A failed database update rolls it back, and no
										' event is raised.
										If isSuccess Then
											dsRow("Status") = "C"
											If New OrderDA().ModifyOrderDetailStatus(detIdString, "C") Then
												dsRow.AcceptChanges()
												stat = dsRow("Status")
												changedStatus = True
											Else
												dsRow.RejectChanges()
											End If
											readInfo += ("Successful" + vbCrLf)
										End If
									Else
										readInfo += ("Row not found" + vbCrLf)
									End If
								End If
							End If
						End If
						If changedStatus Then
							RaiseEvent jobR2EventHandler(detIdString)
						End If
					Catch ex As Exception
					End Try
				End While

			Catch ex As Exception
			End Try

		End Sub

		''' <summary>
		''' Same flow as JobReader2, but for reader 3. It accepts only dispenser B with status B and
		''' raises jobR3EventHandler, so tags with status B are split between the two stations by
		''' dispenser.
		''' </summary>
		Private Shared Sub JobReader3()
			Try
				While True
					waitEvent3.WaitOne()
					Dim readInfo As String
					Dim tag As RFIDTag
					Dim detIdString As String
					Dim temp(9) As String
					Dim disp As String
					Dim status As String
					Dim changedStatus As Boolean = False

					Dim stat As String
					Try
						Dim paramEnum As IDictionaryEnumerator = hashParam3.GetEnumerator
						Do While paramEnum.MoveNext
							Dim paramEntry As DictionaryEntry = paramEnum.Current
							If Convert.ToString(paramEntry.Key) = "ErrorDescription" Then
								readInfo += "Error" + vbCrLf
								Exit Do
							End If
							If Convert.ToString(paramEntry.Key) = "Tags" Then
								tag = CType(paramEntry.Value(0), RFIDTag)
								readInfo += "Tag found" + vbCrLf
								Exit Do
							End If

						Loop

						If Not tag Is Nothing Then
							Dim retdata As Byte() = tag.GetTagData(0, 12)
							Dim idx As Integer = 0
							For idx = 0 To retdata.Length - 1
								If idx >= 0 And idx < TAG_DETAILID_LEN Then
									temp(idx) = retdata(idx).ToString()
								End If
								If idx = TAG_DETAILID_LEN Then
									disp = ConvertDecArrayToString(retdata(idx).ToString())
								End If
								If idx = 11 Then
									status = ConvertDecArrayToString(retdata(idx).ToString())
								End If
							Next idx

							detIdString = ConvertDecArrayToString(temp)
						End If

						If Not detIdString = String.Empty Then
							If Not disp = String.Empty Then
								' A tag of dispenser A reaching reader 3, or any tag whose status
								' is not B, is ignored.
								If disp = "B" And status = "B" Then

									readInfo += (detIdString + " " + disp + " " + status + vbCrLf)

									Dim dsRow As DataRow = dsReadOrder.Tables("ReadOrder").Rows.Find(Convert.ToInt64(detIdString))
									If Not dsRow Is Nothing Then
										Dim quantity As Single = Convert.ToSingle(dsRow("Quantity"))
										Dim writeString As String = CreateWriteString(CType(detIdString, Long), disp, "C", quantity)

										Dim writeResult As Hashtable = New RFIDReaderOperations().WriteToTag(readerId3, writeString, "0", "17", "3000", Nothing)

										Dim isSuccess As Boolean = False
										Dim writeEnum As IDictionaryEnumerator = writeResult.GetEnumerator
										Do While writeEnum.MoveNext
											Dim writeEntry As DictionaryEntry = writeEnum.Current
											If Convert.ToString(writeEntry.Key) = "ErrorDescription" Then
												readInfo += (Convert.ToString(writeEntry.Value) + vbCrLf)
												isSuccess = False
												Exit Do
											Else
												isSuccess = True
											End If
										Loop

										If isSuccess Then
											dsRow("Status") = "C"
											If New OrderDA().ModifyOrderDetailStatus(detIdString, "C") Then
												dsRow.AcceptChanges()
												stat = dsRow("Status")
												changedStatus = True
											Else
												dsRow.RejectChanges()
											End If
											readInfo += ("Successful" + vbCrLf)
										End If
									Else
										readInfo += ("Row not found" + vbCrLf)
									End If
								End If
							End If
						End If
						If changedStatus Then
							RaiseEvent jobR3EventHandler(detIdString)
						End If
					Catch ex As Exception
					End Try
				End While

			Catch ex As Exception
			End Try

		End Sub

		''' <summary>
		''' Final check on r4Thread. It decodes the full 17-byte record, finds the row by id and
		''' compares the tag quantity with the row's Quantity. A C tag with a matching quantity is
		''' rewritten with status V, a mismatch or any status other than C or V marks the row E, and
		''' a V tag is left alone.
		''' </summary>
		Private Shared Sub JobReader4()
			Try
				While True

					waitEvent4.WaitOne()
					Try
						Dim readInfo As String
						Dim tag As RFIDTag
						Dim detIdString As String
						Dim temp(9) As String
						Dim disp As String
						Dim qty(4) As String
						Dim status As String
						Dim qtyString As String
						Dim changedStatus As Boolean = False
						Dim stat As String
						Dim paramEnum As IDictionaryEnumerator = hashParam4.GetEnumerator
						Do While paramEnum.MoveNext
							Dim paramEntry As DictionaryEntry = paramEnum.Current
							If Convert.ToString(paramEntry.Key) = "ErrorDescription" Then
								Exit Do
							End If
							If Convert.ToString(paramEntry.Key) = "Tags" Then
								tag = CType(paramEntry.Value(0), RFIDTag)
								Exit Do
							End If

						Loop

						If Not tag Is Nothing Then
							Dim retdata As Byte() = tag.GetTagData(0, 17)
							Dim idx As Integer = 0
							For idx = 0 To retdata.Length - 1
								If idx >= 0 And idx < TAG_DETAILID_LEN Then
									temp(idx) = retdata(idx).ToString()
								End If
								If idx = TAG_DETAILID_LEN Then
									disp = ConvertDecArrayToString(retdata(idx).ToString())
								End If
								If idx = 11 Then
									status = ConvertDecArrayToString(retdata(idx).ToString())
								End If
								If idx >= 12 And idx < 17 Then
									' Offsets 12-16 hold the five quantity characters.
									qty(idx - 12) = retdata(idx).ToString()

								End If
							Next idx
							readInfo += (vbCrLf)

							detIdString = ConvertDecArrayToString(temp)
							' The quantity loses its leading zeros too, so "00003" becomes "3",
							' while five zero bytes give an empty string.
							qtyString = ConvertDecArrayToString(qty)
							readInfo += (detIdString + " " + disp + " " + status + " " + qtyString)
						End If

						If Not detIdString = String.Empty Then
							Dim dsRow As DataRow = dsReadOrder.Tables("ReadOrder").Rows.Find(Convert.ToInt64(detIdString))
							If Not dsRow Is Nothing Then
								' An empty quantity becomes "-1" through VB's implicit conversion,
								' so Convert.ToSingle below gets -1 instead of throwing on an
								' empty string.
								If qtyString = String.Empty Then
									qtyString = -1
								End If
								Dim statusChanged As Boolean = False
								If status = "V" Then
									statusChanged = False
								End If
								If status = "C" Then
									Dim originalQty As Single = Convert.ToSingle(dsRow("Quantity"))
									' For example, Quantity 3 with tag "00003" compares 3 = 3 and
									' goes to V, while a tag reading "00005" takes the E branch.
									If originalQty = Convert.ToSingle(qtyString) Then
										Dim newStatus As String = "V"
										Dim writeString As String = CreateWriteString(CType(detIdString, Long), disp, newStatus, originalQty)

										Dim writeResult As Hashtable = New RFIDReaderOperations().WriteToTag(readerId4, writeString, "0", "17", "3000", Nothing)
										Dim writeEnum As IDictionaryEnumerator = writeResult.GetEnumerator
										Do While writeEnum.MoveNext
											Dim writeEntry As DictionaryEntry = writeEnum.Current
											If Convert.ToString(writeEntry.Key) = "ErrorDescription" Then
												readInfo &= (Convert.ToString(writeEntry.Value) + vbCrLf)
												statusChanged = False
												Exit Do
											Else
												statusChanged = True
											End If

										Loop
										' Set whatever the write loop found; statusChanged, taken
										' from the write result, decides whether V is saved.
										dsRow("Status") = "V"

									Else
										' On a quantity mismatch the row is marked E and will be
										' saved.
										Dim newStatus As String = "E"
										Dim writeString As String = CreateWriteString(CType(detIdString, Long), disp, newStatus, originalQty)
										statusChanged = True
										dsRow("Status") = "E"
									End If
								Else
									' A status other than C or V, such as a tag still at B, is
									' recorded as E.
									If status = "V" Then
										statusChanged = False
									Else
										statusChanged = True
										dsRow("Status") = "E"
									End If
								End If

								' statusChanged is True only when a new status must be saved. The status
								' event is raised only when the database update succeeds.
								If statusChanged Then
									If New OrderDA().ModifyOrderDetailStatus(detIdString, Convert.ToString(dsRow("Status"))) Then
										dsRow.AcceptChanges()
										changedStatus = True
									Else
										' Rolls back the pending V or E, so the dataset keeps the
										' last saved status.
										dsRow.RejectChanges()
									End If
								End If
							Else
								' For an unknown id no status is saved and no event is raised.
								changedStatus = False
							End If
						End If
						If changedStatus Then
							RaiseEvent jobFReaderEH(detIdString)
						End If
					Catch ex As Exception
					End Try
				End While

			Catch ex As Exception
			End Try

		End Sub

		''' <summary>
		''' Builds the tag record as a space-separated hex list. The id is left-padded with zeros to
		''' ten digits, then come the dispenser and status, then the quantity padded to five
		''' characters when qty is 0 or more. Values longer than their field are not cut, so id
		''' 12345678901 yields eleven digits. The default qty of -1 leaves the quantity out and
		''' gives the 12-character record.
		''' </summary>
		Private Shared Function CreateWriteString(ByVal dtId As Long, ByVal disp As String, ByVal status As String, Optional ByVal qty As Single = -1) As String
			Dim writeStr As String = String.Empty
			Dim qtyStr As String
			Dim detIdString As String = Convert.ToString(dtId)
			Dim iA As Integer
			For iA = 1 To (TAG_DETAILID_LEN - detIdString.Length)
				detIdString = "0" & detIdString
			Next iA
			If qty >= 0 Then
				qtyStr = Convert.ToString(qty)
				Dim iB As Integer
				For iB = 1 To (5 - qtyStr.Length)
					qtyStr = "0" & qtyStr
				Next iB
				writeStr = StringWithSeparator(ConvertToHex(Convert.ToString(detIdString & disp & status & qtyStr)), " ")
			Else
				writeStr = StringWithSeparator(ConvertToHex(Convert.ToString(detIdString & disp & status)), " ")
			End If
			Return writeStr
		End Function

		''' <summary>
		''' Pads the quantity to five characters and hex-encodes it the same way; for example, 3
		''' becomes "0x30 0x30 0x30 0x30 0x33".
		''' </summary>
		Private Shared Function CreateQuantityWriteString(ByVal qty As Single)
			Dim qtyString As String = CStr(qty)
			Dim i As Integer
			For i = 1 To (5 - qtyString.Length)
				qtyString = "0" & qtyString
			Next i
			Return StringWithSeparator(ConvertToHex(Convert.ToString(qtyString)), " ")
		End Function

		''' <summary>
		''' Hex-encodes each character of status; for example, "V" becomes "0x56".
		''' </summary>
		Private Shared Function CreateStatusWriteString(ByVal status As String)
			Return StringWithSeparator(ConvertToHex(status), " ")
		End Function

		''' <summary>
		''' Joins the items with the separator between them and none at the end. An empty array
		''' gives an empty string.
		''' </summary>
		Private Shared Function StringWithSeparator(ByVal hexValues As String(), ByVal separator As String) As String
			Dim i As Integer
			Dim strValue As String
			strValue = String.Empty
			For i = 0 To hexValues.Length - 1
				strValue = strValue + hexValues(i)

				If i < hexValues.Length - 1 Then
					strValue = strValue + separator
				End If
			Next i
			Return strValue
		End Function

		''' <summary>
		''' Produces one item per character: Asc gives its code and Hex its uppercase hex, with a 0x
		''' prefix, so "4" gives "0x34".
		''' </summary>
		Private Shared Function ConvertToHex(ByVal param As String) As String()
			Dim paramBytes(param.Length - 1) As String
			Dim i As Integer
			For i = 0 To (paramBytes.Length - 1)
				paramBytes(i) = Hex(Asc(param.Substring(i, 1)))
				paramBytes(i) = "0x" + paramBytes(i)
			Next i
			Return paramBytes
		End Function

		''' <summary>
		''' Turns one decimal byte string back into its character, so "86" gives "V". A non-numeric
		''' string throws.
		''' </summary>
		Private Shared Function ConvertDecArrayToString(ByVal paramValue As String) As String
			Dim returnValue As String = String.Empty
			returnValue = Chr(Convert.ToInt32(paramValue))
			Return returnValue
		End Function

		''' <summary>
		''' Rebuilds text from decimal byte strings, skipping every leading value up to and
		''' including 48, the code of '0'. Once a higher value appears, every later value is kept,
		''' zeros included. So "48","49","48","48" gives "100", and all-zero input gives an empty
		''' string.
		''' </summary>
		Private Shared Function ConvertDecArrayToString(ByVal paramValue As String()) As String
			Dim returnValue As String = String.Empty
			Dim valueStarted As Boolean = False
			Dim temp As Integer
			Dim i As Integer
			For i = 0 To (paramValue.Length - 1)
				temp = Convert.ToInt32(paramValue(i))
				If Not valueStarted Then
					If temp > Asc("0") Then
						returnValue = returnValue & Chr(temp)
						valueStarted = True
					End If
				Else
					returnValue &= Chr(temp)
				End If
			Next i
			Return returnValue
		End Function

		''' <summary>
		''' Runs on whichever thread raises lEventHandler. It matches the reader id
		''' case-insensitively, stores that reader's ParamHash and then signals its worker; ids
		''' matching none of the four are ignored. The field is written before Set, so a woken
		''' worker sees this result or a newer one.
		''' </summary>
		Private Shared Sub SenseNewTag(ByVal args As RFIDReaderEventArgs)
			Dim rId As String = args.ReaderId.ToUpper

			If rId = readerId1.ToUpper Then
				hashParam1 = args.ParamHash
				waitEvent1.Set()
			ElseIf rId = readerId2.ToUpper Then
				hashParam2 = args.ParamHash
				waitEvent2.Set()
			ElseIf rId = readerId3.ToUpper Then
				hashParam3 = args.ParamHash
				waitEvent3.Set()
			ElseIf rId = readerId4.ToUpper Then
				hashParam4 = args.ParamHash
				waitEvent4.Set()
			End If
		End Sub

#Region " IDisposable Support "
		Private disposed As Boolean = False

		''' <summary>
		''' Dispose(True) detaches the tag handler, unregisters reader 1's events and stops all four
		''' threads, while Dispose(False) only sets disposed.
		''' </summary>
		Private Sub Dispose(ByVal disposing As Boolean)
			If disposing Then
				RemoveHandler RFIDReaderOperations.lEventHandler, AddressOf SenseNewTag
				RFIDReaderOperations.UnregisterReaderEvents(readerId1)
				StopReaderThreads()
			End If
			disposed = True
		End Sub

		' Do not change or add Overridable to these methods.
		' Put cleanup code in Dispose(ByVal disposing As Boolean).
		Public Sub Dispose() Implements IDisposable.Dispose
			Dispose(True)
		End Sub
#End Region

	End Class
End Namespace
