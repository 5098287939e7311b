/*
 * Connects to a remote RFID filter factory over .NET Remoting, subscribes to one configured
 * filter's pass-through events, and hands the received tags to a subclass. The constructor reads
 * an XML config, opens an append-mode log, creates a TagQueue with one client, starts a
 * status-polling thread and registers a TCP channel for the server's callbacks. Incoming events
 * are turned into TAGWrapper objects and pushed into the queue on the callback thread. A separate
 * consumer thread pulls them and calls EvtDataHandler. The status thread sets m_ConnStatus and
 * raises a private event that re-subscribes to the filter and starts, resumes or suspends the
 * consumer thread.
 */
using System;
using RenriTia.RFID;
using System.Collections;
using System.Text;
using System.Threading;
using System.Xml;
using System.IO;
using RenriTia.Core.GenericException;
using System.Xml.XPath;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;
using System.Runtime.Serialization.Formatters;

namespace RenriTia.Application.ListnerApplication
{
	/// <summary>
	/// Subclasses must override GetConfigFileName, EvtDataHandler and LoadConfigFile, because the
	/// base versions throw.
	/// </summary>
	public abstract class CListnerAppBase
	{
		#region Members

		protected int 	m_WriteDelayMSec = 100;
		protected string m_strData = string.Empty;
		protected string m_ConfigFileName = string.Empty;
		
		/// <summary>
		/// Created and registered in the constructor and unregistered in Stop.
		/// </summary>
		private TcpChannel m_TcpChannel = null;
		private string m_FilterFactoryURL = string.Empty;
		private IRFIDFilterFactory m_filterFactory = null;
		private StreamWriter m_LogReport = null;
		private	RFIDEventHandler m_EvtHandlr = null;
		private	string m_LogReportFile = string.Empty;
		/// <summary>
		/// Passed to GetTags as its count argument on every consumer poll.
		/// </summary>
		private	const int NO_TAG = 2;
		/// <summary>
		/// In milliseconds. It is both the GetTags wait and the pause between status polls.
		/// </summary>
		private const int TIME_OUT = 2000;

		/// <summary>
		/// Default 1000. The constructor replaces it only with a positive BufferSize from the
		/// config.
		/// </summary>
		private int Q_SIZE = 1000;
		private TagQueue m_Queue = null;
		/// <summary>
		/// Returned by AddClient. It identifies this listener in the queue for GetTags,
		/// RegisterEvent and RemoveClient.
		/// </summary>
		private	string m_ClientID = string.Empty;
		private IRFIDFilter m_RFIDFilter = null;
		private	string m_FilterID = string.Empty;
		private	DataLossEventHandler m_QdataLossEHandlr;
		
		private Thread m_ThreadAtQue = null;
		private	Thread m_ThreadChkStatus = null;
		/// <summary>
		/// Loop flag for the consumer thread; m_ThrStatus is the loop flag for the status thread.
		/// </summary>
		private	bool m_pollFlag;
		private	bool m_ThrStatus;
		
		/// <summary>
		/// Starts as DISCONNECTED, the enum's default value, so the first successful status poll is
		/// seen as a change to CONNECTED.
		/// </summary>
		private	ConnectionState m_ConnStatus;
		private ListnerState m_lstnerState;
		
		protected enum ListnerState
		{
			STOPPED,
			STARTED
		}
		private delegate void ConnectionStateEvtHandler(object sender, EventArgs e);
		protected enum ConnectionState {DISCONNECTED,CONNECTED};
		#endregion
		
		public CListnerAppBase()
		{
			try
			{
				XmlDocument xDoc = new XmlDocument();
				// GetConfigFileName is virtual and is called while the base constructor runs,
				// before the derived constructor body. An override must not rely on fields that
				// the derived constructor sets.
				xDoc.Load(GetConfigFileName);

				// A missing attribute makes SelectSingleNode return null, so .Value throws. The
				// catch below wraps that in a GenericAppException.
				string protocol		= xDoc.SelectSingleNode("/ListnerAppConfig/Server/@Protocol").Value;
				string hostNameStr	= xDoc.SelectSingleNode("/ListnerAppConfig/Server/@HostName").Value;
				string remotePortStr= xDoc.SelectSingleNode("/ListnerAppConfig/Server/@RemotePort").Value;
				string uriStr		= xDoc.SelectSingleNode("/ListnerAppConfig/Server/@URI").Value;
				string tcpPortStr	= xDoc.SelectSingleNode("/ListnerAppConfig/FilterSettings/@FilterPort").Value;
				string bufSizeStr	= xDoc.SelectSingleNode("/ListnerAppConfig/FilterSettings/@BufferSize").Value;
				
				m_FilterFactoryURL  = protocol + "://" + hostNameStr + ":" + remotePortStr + "/" + uriStr;
				m_FilterID			= xDoc.SelectSingleNode("/ListnerAppConfig/FilterSettings/Filters/FilterID").InnerText;
				m_LogReportFile		= xDoc.SelectSingleNode("/ListnerAppConfig/LogFileName").InnerText;

				if(m_LogReportFile == null || m_LogReportFile.Equals(string.Empty))
					throw new GenericAppException("LogFileName found null/empty.");

				// true opens the log in append mode, so each run adds to the existing file.
				m_LogReport = new StreamWriter(m_LogReportFile,true);
				try
				{
					if(bufSizeStr != null)
					{
						// A non-numeric BufferSize throws here and is logged, and the size stays
						// at 1000. Zero or a negative value silently keeps 1000.
						int lBufSize = Convert.ToInt32(bufSizeStr);
						if(lBufSize > 0)
							Q_SIZE = lBufSize;
					}
				}
				catch(Exception ee)
				{
					m_LogReport.WriteLine(string.Format("Could not use BufferSize defined in ConfigFile. {0}", ee.Message));
					m_LogReport.WriteLine("Proceeding with default size = 1000");
					m_LogReport.WriteLine();
				}

				m_Queue = new TagQueue(m_FilterID, Q_SIZE);
				m_ClientID = m_Queue.AddClient();

				// Logs any tag the queue reports as overwritten for this client.
				m_QdataLossEHandlr = new DataLossEventHandler(QDataLossEvtHandler);
				m_Queue.RegisterEvent(m_ClientID,m_QdataLossEHandlr);

				m_pollFlag = true;
				// Created but not started. Start runs it once the status thread reports CONNECTED.
				m_ThreadAtQue = new Thread(new ThreadStart(FetchQueInThread));
				m_ThreadAtQue.Name = "m_ThreadAtQue";
				// The status thread has not run yet, so m_ConnStatus is still DISCONNECTED. Here
				// InitAll only obtains the factory proxy, and the filter subscription waits for
				// the first CONNECTED change.
				InitAll();

				// Attached before the status thread starts, because raising the event with no
				// handler would throw a NullReferenceException on that thread.
				OnConnectionStateChanged += new ConnectionStateEvtHandler(ConnectionStateChanged);
				StartChkStatusThread();
				BinaryClientFormatterSinkProvider clientProv = null;
				BinaryServerFormatterSinkProvider provider = new BinaryServerFormatterSinkProvider();
				// Full deserialization is needed so that delegates and object references sent from
				// the server can be deserialized on this channel.
				provider.TypeFilterLevel = TypeFilterLevel.Full;

				IDictionary properties = new System.Collections.Hashtable();
				properties["port"] = tcpPortStr;
				properties["name"] = "RFIDFilter";
				properties["typeFilterLevel"] = TypeFilterLevel.Full;

				// Listens on FilterPort, which gives the server an endpoint to call the registered
				// event handler.
				m_TcpChannel = new TcpChannel(properties,clientProv,provider);
				ChannelServices.RegisterChannel(m_TcpChannel);

				// Runs last, with the same parsed document, after all base setup has succeeded.
				LoadConfigFile(xDoc);
			}
			catch (Exception e)
			{
				// Stop releases whatever was created so far and swallows its own errors, so the
				// wrapped original exception is the one the caller sees.
				Stop();
				throw new GenericAppException("[CListnerAppBase::CListnerAppBase] failed: " + e.Message, e);
			}
		}
		#region Abstract Methods

		public virtual string GetConfigFileName
		{
			get
			{
				throw new GenericAppException(" NOT implemented in Base class");
			}
		}

		public virtual void EvtDataHandler(TAGWrapper[] wsTags)
		{
			throw new GenericAppException(" NOT implemented in Base class");
		}

		public virtual void LoadConfigFile(XmlDocument xDoc)
		{
			throw new GenericAppException("NOT implemented in Base class");
		}
		#endregion

		#region PrivateMethods

		/// <summary>
		/// Fields are not zero-padded, so 9:05:07 prints as "TIME = 9:5:7", followed by the raw
		/// tick count.
		/// </summary>
		protected string CurrentDateTime()
		{
			string curDateVal = "DATE = " + DateTime.Now.Day.ToString() + 
				"|" + DateTime.Now.Month.ToString() + 
				"|" + DateTime.Now.Year.ToString() + 

				"\tTIME = " + DateTime.Now.Hour.ToString() + 
				":" + DateTime.Now.Minute.ToString() + 
				":" + DateTime.Now.Second.ToString() + 
				"\t\tTICKS = " + DateTime.Now.Ticks;

			return curDateVal ;
		}

		/// <summary>
		/// Called from the constructor and on every change to CONNECTED. Activator.GetObject only
		/// builds a proxy and does not contact the server, so an unreachable server shows up later
		/// in the status thread's calls.
		/// </summary>
		private void InitAll( )
		{
			m_filterFactory = (IRFIDFilterFactory)Activator.GetObject(typeof(IRFIDFilterFactory),m_FilterFactoryURL);
			if(m_filterFactory == null)
				throw new GenericAppException("Invalid FilterFactory instance found.");

			if(m_ConnStatus == ConnectionState.CONNECTED)
			{
				// The handler of an earlier connection goes first, so events do not come twice.
				try { RemoveFilterEvtHandler(); } catch (Exception) { }
				GetFilterAndFilterHandler();
				if(m_RFIDFilter == null)
					throw new GenericAppException("Invalid Filter instace found");

				m_RFIDFilter.OnPassThroughEventReceived += m_EvtHandlr;
			}
		}

		/// <summary>
		/// Resolves the filter by m_FilterID and creates the handler instance. An empty ID or an
		/// unknown filter throws.
		/// </summary>
		private void GetFilterAndFilterHandler()
		{
			if(m_filterFactory == null)
				throw new GenericAppException("Invalid FilterFactory instance found.");

			if(!m_FilterID.Equals(string.Empty))
				m_RFIDFilter = m_filterFactory.GetFilter(m_FilterID);
			else
				throw new GenericAppException("[CListnerAppBase::GetFilterInstance] failed: ");

			if(m_RFIDFilter == null)
				throw new GenericAppException("[CListnerAppBase::GetFilterInstance] failed: ");

			try
			{
				// Stored in a field so that RemoveFilterEvtHandler can detach exactly this
				// instance later.
				m_EvtHandlr = EventWrapper.Create(new RFIDEventHandler(BaseFilterEventHandler));
			}
			catch(Exception ex)
			{
				throw new GenericAppException(string.Format("Could not register filter event handler {0}",ex.Message));
			}
		}

		private void RemoveFilterEvtHandler()
		{
			if(m_RFIDFilter != null)
				m_RFIDFilter.RemovePassThroughEventReceivedHandler(m_EvtHandlr);			
		}

		private void StartChkStatusThread()
		{
			m_ThrStatus = true;
			m_ThreadChkStatus = new System.Threading.Thread(new ThreadStart(ChkStatusFilterFactory));
			m_ThreadChkStatus.Name = "m_ThreadChkStatus";
			if(m_ThreadChkStatus.ThreadState == System.Threading.ThreadState.Unstarted)
				m_ThreadChkStatus.Start();

			// Gives the first status poll a chance to run before the constructor goes on to
			// register the channel.
			Thread.Sleep(500);
		}

		/// <summary>
		/// Renders tags as readable text for the log and for subclasses. It returns an empty string
		/// if an error occurs, after logging it.
		/// </summary>
		protected string ParseWsTag( TAGWrapper[] wsTags )
		{
			try
			{
				// Serializes calls that can come from the consumer thread, through subclasses, and
				// from the data-loss callback.
				lock(this)
				{
					if( wsTags.Length < 0)
						return String.Empty ;

					string strData = string.Empty ;

					foreach( TAGWrapper rfidTag in wsTags )
					{
						if(rfidTag.tagSerialNo != null &&  rfidTag.tagSerialNo.Length > 0)
							strData += "Tag Serial No.\t: " + rfidTag.tagSerialNo + "\r\n";

						if(rfidTag.vendorName != null &&  rfidTag.vendorName.Length > 0)
							strData += "Vendor Name\t: " + rfidTag.vendorName + "\r\n";						

						if(rfidTag.tagName != null &&  rfidTag.tagName.Length > 0)
							strData += "Tag Name\t\t: " + rfidTag.tagName + "\r\n";

						if(rfidTag.description != null &&  rfidTag.description.Length > 0)
							strData += "Tag Description\t: " + rfidTag.description + "\r\n";

						if(rfidTag.tagData != null && rfidTag.tagData.Length > 0)
						{
							StringBuilder sb = new StringBuilder();
							sb.Append("Tag Data is  -- ");
							sb.Append(Environment.NewLine);
							sb.Append("-----------------------------------------");
							sb.Append(Environment.NewLine);
							// Hex dump of 16 bytes per line. For example, 20 bytes print as 16
							// values, a line break, and then 4 values.
							for(int j= 0; j < rfidTag.tagData.Length; j++)
							{
								if(j!=0 && j%16 == 0)
									sb.Append(Environment.NewLine);
								sb.Append(rfidTag.tagData[j].ToString("X2") + "  ");
							}
							sb.Append(Environment.NewLine);
							sb.Append("-----------------------------------------");
							sb.Append(Environment.NewLine);
							strData+=sb.ToString();
						}
						
						if(rfidTag.tagDataXml != null && !rfidTag.tagDataXml.Equals(string.Empty))
						{
							strData += "\r\n";
							strData += "- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -";
							strData += "\r\n";
							strData += "TAG DATA: -";
							strData += "\r\n";

							// Encoded as ASCII, so any non-ASCII character in the XML becomes '?'
							// before it is parsed.
							MemoryStream memoryStream = new MemoryStream( Encoding.ASCII.GetBytes( rfidTag.tagDataXml ) );
							using( StreamReader streamReader = new StreamReader( memoryStream ) )
							{
								if( streamReader.BaseStream.CanSeek )
									streamReader.BaseStream.Seek( 0, SeekOrigin.Begin );

								using( XmlTextReader xmlTextReader = new XmlTextReader( streamReader ) )
								{
									// With no resolver, no external DTDs or entities referenced by
									// the XML are fetched.
									xmlTextReader.XmlResolver = null;
									XPathDocument xPathDocument = new XPathDocument( xmlTextReader, XmlSpace.Preserve );
									XPathNavigator xPathNavigator = xPathDocument.CreateNavigator();

									string xPath = @"/RFIDXFormData/TagDataTemplate/DataElements/DataElement";
									XPathNodeIterator xPathNodeIterator = xPathNavigator.Select( xPath );
									while( xPathNodeIterator.MoveNext() )
									{
										string fieldName = xPathNodeIterator.Current.GetAttribute( "FieldName", "" );
										string value = xPathNodeIterator.Current.GetAttribute( "FieldValue", "" );
										string type = xPathNodeIterator.Current.GetAttribute( "FieldDataType", "" );	
										// Each data element prints as a tab-indented "FieldName [
										// FieldDataType ] : FieldValue" line.
										strData += "\t\t" + fieldName + " [ " + type +" ] : " + value + "\r\n";
									}
								}
							}
						}
						strData += "- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -";
						strData += "\r\n";
					}
					return strData ;
				}
			}
			catch(Exception exp)
			{
				m_LogReport.WriteLine(string.Format("[CListnerAppBase::ParseWsTag] Error : {0}",exp.Message));
				return string.Empty;
			}
		}

		/// <summary>
		/// Runs on the remoting thread that delivers the filter's event. Only the entry keyed
		/// HashKeys.Tags whose value is an array is used. Each RFIDTag in it is copied into a
		/// TAGWrapper and queued.
		/// </summary>
		private void BaseFilterEventHandler(object sender, RFIDEventArgs args)
		{
			bool bHandlerInProgress = false;
			try
			{
				if(bHandlerInProgress)
					return;

				bHandlerInProgress = true;
				
				if(args != null)
				{
					RFIDFilterEventArgs evt = (RFIDFilterEventArgs) args;

					Hashtable myHash = evt.ParamHash;

					if(myHash != null)
					{
						IDictionaryEnumerator enumerator = myHash.GetEnumerator();
						
						while(enumerator.MoveNext())
						{
							System.Type hashVal = enumerator.Value.GetType();
							
							string hashKey = enumerator.Key.ToString();
							
							if(hashKey.Equals(RFIDFilterEventArgs.HashKeys.Tags))
							{
								if(hashVal.IsArray)
								{
									// The array must really be RFIDTag[]. Any other element type
									// fails this cast and is wrapped and rethrown below.
									RFIDTag[] uidArrayVal = (RFIDTag[]) enumerator.Value;
									
									foreach(RFIDTag uidObject in uidArrayVal)
									{
										TAGWrapper tagWrapper = new TAGWrapper();
										if(uidObject.TagData != null && uidObject.TagData.Length > 0)
										{
											tagWrapper.tagData = uidObject.TagData;
											tagWrapper.tagDataSizeInBytes = uidObject.TagData.Length;
											tagWrapper.PrintedTagData = uidObject.PrintTagData();
										}
										
										if(uidObject.TagSN != null &&  uidObject.TagSN.Length > 0)
										{
											tagWrapper.tagSerialNo = uidObject.TagSNBytes;
											if(uidObject.IsEPCTag)
												tagWrapper.EPCTagURN = ((EPCTag)uidObject).EPCTagSN_URN;
										}
										
										if(uidObject.TagDataXml != null && !uidObject.Equals(string.Empty))
											tagWrapper.tagDataXml = uidObject.TagDataXml;
										
										tagWrapper.PrintedTagSN = uidObject.PrintTagSN();
										tagWrapper.description = uidObject.Description;
										tagWrapper.filterId = evt.FilterId;
										tagWrapper.filterEventID = evt.EventId;
										tagWrapper.filterName = evt.FilterName;
										tagWrapper.filterEventType = evt.EventType;
 
										if(evt.EventType == FilterEvent.PassThroughReceived)
											tagWrapper.reportSet = evt.ReportSet.ToString();
										tagWrapper.vendorName = uidObject.VendorName;
										tagWrapper.antennaId = uidObject.AntennaId;
										tagWrapper.antennaName = uidObject.AntennaName;
										tagWrapper.readCount = uidObject.TagReadCount;
										// The time stamp records when this listener received the
										// tag, not when the reader read it.
										tagWrapper.timeStamp = DateTime.Now.ToString();
										tagWrapper.readerId = uidObject.ReaderId;
										tagWrapper.readerName = uidObject.ReaderName;
										string[] typeNameParts = uidObject.GetType().ToString().Split(new char[] {'.'});

										// The last segment of the runtime type name, so a tag of
										// type X.Y.EPCTag gets the tagName "EPCTag".
										tagWrapper.tagName = typeNameParts[typeNameParts.Length-1];

										m_Queue.AddTag(tagWrapper);
									}
								}
								else
								{
									ArrayList uidVal = (ArrayList) enumerator.Value;
								}
							}
						}
					}
					else
					{
						GenericAppException exp = new GenericAppException("FilterEventHandler HashParameter found null.",evt.Exception);
					}
				}
			}
			catch (GenericAppException ex)
			{
				throw ex;
			}
			catch (Exception ex)
			{
				throw new GenericAppException("[CListnerAppBase::BaseFilterEventHandler] failed: " + ex.Message, ex);
			}
			finally
			{
				bHandlerInProgress = false;
			}
		}
		
		/// <summary>
		/// Raised from the status thread. On CONNECTED it re-subscribes and either starts the
		/// consumer the first time or resumes it. On DISCONNECTED it suspends a running consumer.
		/// </summary>
		private void ConnectionStateChanged(object sender, EventArgs e)
		{
			if(m_ConnStatus == ConnectionState.CONNECTED)
			{
				InitAll();

				if(m_ThreadAtQue != null && m_ThreadAtQue.ThreadState == ThreadState.Unstarted)
					Start();
				else if (m_ThreadAtQue != null && m_ThreadAtQue.ThreadState == ThreadState.Suspended)
					m_ThreadAtQue.Resume(); 
			}
			else if(m_ConnStatus == ConnectionState.DISCONNECTED)
			{
				if(m_ThreadAtQue != null && m_ThreadAtQue.ThreadState == ThreadState.Running)
					m_ThreadAtQue.Suspend();
			}
		}

		/// <summary>
		/// Wraps the one overwritten tag in a one-element array so ParseWsTag can format it for the
		/// log.
		/// </summary>
		private void QDataLossEvtHandler(TagQueue sender, DataLossEventArgs evt)
		{
			if(evt != null)
			{
				TAGWrapper[] tags = new TAGWrapper[1];
				tags[0] = evt.tagOverWritten;
					
				string output = ParseWsTag(tags);

				m_LogReport.WriteLine();
				m_LogReport.WriteLine("###########################################################################################");
				m_LogReport.WriteLine("*** -> DataLoss Found : ReadTime from Buffer is less then Write in Buffer.");
				m_LogReport.WriteLine("DateTime= " + CurrentDateTime());
				m_LogReport.WriteLine(output);
				m_LogReport.WriteLine("###########################################################################################");
			}
		}

		/// <summary>
		/// Consumer loop. It polls the queue with a TIME_OUT wait, and a subclass error is logged
		/// without ending the loop. Any other failure is rethrown to the outer catch, which ends
		/// the thread silently.
		/// </summary>
		private void FetchQueInThread()
		{
			try
			{
				while(m_pollFlag == true)
				{
					try
					{
						TagQueue.Status status;
						TAGWrapper[] tags = null;
						if(m_Queue != null && m_ClientID != null && m_ClientID.Length > 0)
							tags = m_Queue.GetTags(m_ClientID, NO_TAG, out status, TIME_OUT);
			
					if(tags != null && tags.Length > 0)
					{
						try
						{
							EvtDataHandler(tags);
						}
						catch (Exception exp)
						{
							m_LogReport.WriteLine();
							m_LogReport.WriteLine("***");
							m_LogReport.WriteLine(string.Format("Error in saving data. {0}",CurrentDateTime()));
							m_LogReport.WriteLine(string.Format("Error = {0}",exp.Message));
							m_LogReport.WriteLine();
						}
					}
					}
				
					catch (Exception e)
					{
						throw new GenericAppException(string.Format("[CListnerAppBase::FetchQueInThread Failed : {0}",e.Message));
					}
				}
			}
			catch (Exception)
			{
				
			}
	
		}

		/// <summary>
		/// Polls the factory every TIME_OUT ms. The filter counts as down if its status is false or
		/// the factory lists no filters.
		/// </summary>
		private void ChkStatusFilterFactory() 
		{
			while(m_ThrStatus)
			{
				try
				{
					bool bStatus = false;
					string[] filters = null;
					try
					{
						bStatus = m_filterFactory.GetFilterStatus(m_FilterID);
						filters = m_filterFactory.GetFilters();
					}
					catch(Exception exs)
					{
						throw new GenericAppException("ERROR : Action on filter factory failed",exs);
					}
				 
					// This branch sets DISCONNECTED and raises the event on every poll while the
					// filter stays down, not only on the change.
					if( bStatus == false || filters == null || filters.Length <=0)
					{
						m_LogReport.WriteLine();
						m_LogReport.WriteLine("------------------------------STATUS-----------------------------------------");
						m_LogReport.Write("[ConnectionStatus DISCONNECTED]\t\t");
						m_LogReport.WriteLine(CurrentDateTime());
						m_ConnStatus = ConnectionState.DISCONNECTED ;
						OnConnectionStateChanged(this,new EventArgs());
						m_LogReport.WriteLine("-----------------------------------------------------------------------------");
						m_LogReport.WriteLine();
						m_LogReport.WriteLine();
					}
					else if(m_ConnStatus != ConnectionState.CONNECTED)
					{
						m_LogReport.WriteLine();
						m_LogReport.WriteLine("------------------------------STATUS-----------------------------------------");
						m_LogReport.Write("[ConnectionStatus CONNECTED]\t");
						m_LogReport.WriteLine(CurrentDateTime());
						m_ConnStatus= ConnectionState.CONNECTED;
						OnConnectionStateChanged(this,new EventArgs());
						m_LogReport.WriteLine("-----------------------------------------------------------------------------");
						m_LogReport.WriteLine();
						m_LogReport.WriteLine();
					}
				}
				catch (Exception exp)
				{
					m_LogReport.WriteLine();
					m_LogReport.WriteLine("------------------------------STATUS-----------------------------------------");
					m_LogReport.Write("[ConnectionStatus DISCONNECTED]\t\t");
					m_LogReport.WriteLine(CurrentDateTime());
					m_LogReport.Write(string.Format("Error in connection.[verify connection to server-service]: {0}\t-\t",exp.Message));
					m_LogReport.WriteLine();
					m_LogReport.WriteLine("-----------------------------------------------------------------------------");
					m_LogReport.WriteLine();
					m_LogReport.WriteLine();

					// When the factory call fails, the event is raised only if the state was
					// CONNECTED, so repeated failures log but do not re-raise it.
					if(m_ConnStatus == ConnectionState.CONNECTED)
					{
						m_ConnStatus = ConnectionState.DISCONNECTED;
						OnConnectionStateChanged(this,new EventArgs());
					}

				}
				Thread.Sleep(TIME_OUT);
			}
		}
		#endregion

		#region PublicMethods
		/// <summary>
		/// Does nothing while DISCONNECTED and nothing if already STARTED. The consumer thread is
		/// started only while it is still Unstarted, because a thread cannot be started twice.
		/// </summary>
		public virtual void Start()
		{
			try
			{
				if(m_ConnStatus == ConnectionState.DISCONNECTED)  
				{
					m_LogReport.Write("Start could not proceed.Connection state is DISCONNECTED-\t");
					m_LogReport.WriteLine(CurrentDateTime());
					m_LogReport.WriteLine();
					return;
				}
				else if(m_lstnerState == ListnerState.STARTED)
				{
					return;
				}
				m_lstnerState = ListnerState.STARTED;
				if(m_ThreadAtQue.ThreadState == ThreadState.Unstarted)
					m_ThreadAtQue.Start();
				m_LogReport.WriteLine();
				m_LogReport.WriteLine("ListnerState.STARTED:-");
				m_LogReport.WriteLine(CurrentDateTime());
			}
			catch (Exception e)
			{
				throw new GenericAppException("[CListnerAppBase::Start]",e);
			}
		}

        /// <summary>
        /// The status thread stops first so that it cannot raise more state events during teardown.
        /// The log is then closed before the STOPPED check, so a listener that never started still
        /// releases its channel and log.
        /// </summary>
        public virtual void Stop()
        {
            try
            {
                m_ThrStatus = false;
                if (m_ThreadChkStatus != null)
                {
                    m_ThreadChkStatus.Abort();
                    m_ThreadChkStatus.Join(500);
                    m_ThreadChkStatus = null;
                }
                if (m_TcpChannel != null)
                {
                    ChannelServices.UnregisterChannel(m_TcpChannel);
                    m_TcpChannel = null;
                }
                m_LogReport.WriteLine();
                m_LogReport.WriteLine("ListnerState.STOPPED:-");
                m_LogReport.WriteLine(CurrentDateTime());
                m_LogReport.Close();

                if (m_lstnerState == ListnerState.STOPPED)
                    return;
                m_pollFlag = false;
                if (m_ThreadAtQue != null)
                {
                    // A suspended thread is resumed first, since Abort on a suspended thread
                    // throws ThreadStateException.
                    if ((m_ThreadAtQue.ThreadState & ThreadState.Suspended) != 0)
                        m_ThreadAtQue.Resume();
                    m_ThreadAtQue.Abort();
                    m_ThreadAtQue.Join(500);
                    m_ThreadAtQue = null;
                }
                if (m_Queue != null)
                    m_Queue.RemoveClient(m_ClientID);
                try
                {
                    RemoveFilterEvtHandler();
                }
                catch (Exception e)
                {
                    throw new GenericAppException(string.Format("Could not Unregister Filter {0}", e.Message));
                }
                m_filterFactory = null;
                m_RFIDFilter = null;
                m_lstnerState = ListnerState.STOPPED;
            }
            catch (Exception)
            {

            }
        }
        #endregion

		#region Events
		/// <summary>
		/// Private, with ConnectionStateChanged as its only subscriber, attached in the
		/// constructor.
		/// </summary>
		private	event ConnectionStateEvtHandler OnConnectionStateChanged;
		#endregion
	}
}
