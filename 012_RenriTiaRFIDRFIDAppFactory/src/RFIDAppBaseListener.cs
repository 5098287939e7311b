/*
 * Abstract base of the remoted listener applications. It validates and loads an XML configuration
 * and subscribes one handler to each configured RFID filter. Received tags pass through a bounded
 * tag queue to a fetch thread, which calls the overridable EvtDataHandler. The lifecycle follows
 * IKTElement: Create opens the error report, Init builds the queue and handler, Connect subscribes
 * and starts a status thread, Start starts the fetch thread, and Stop, Disconnect and Close undo
 * these steps. Log and error messages go to two bounded in-memory queues, error records also to
 * the report file. Each state change is announced asynchronously to two handler lists.
 */
using System;
using System.IO;
using System.Xml;
using RenriTia.Core.Logger;
using System.Xml.Schema;
using System.Threading;
using System.Collections;
using System.Text;
using System.Xml.XPath;
using System.Runtime.Remoting.Messaging;
using RenriTia.RFID.KTRFIDApp;
using RenriTia.RFID;
using Listner = RenriTia.Application.ListnerApplication;
using RenriTia.Core.RemoteComponent;
using RenriTia.Core.KTElement;


namespace RenriTia.RFID.RFIDAppFactory
{
	[Serializable]
	public abstract class RFIDAppBaseListener : MarshalByRefObject, IRFIDApp, IDisposable, IKTElement
	{
		#region Constants
		/// <summary>
		/// The fetch thread takes up to NO_TAG tags at a time, waiting up to TIME_OUT milliseconds
		/// (also the status thread's period); the last LOG_SIZE log and error records are kept.
		/// </summary>
		private const int NO_TAG=2;
		private const int TIME_OUT=2000;
		protected const int LOG_SIZE=100;
		/// <summary>
		/// Static because StateChangeEventHandlerCallback, which logs failed handlers and is shared
		/// with the factory, is static.
		/// </summary>
		private static readonly ITraceLog m_Log = TraceLogManager.GetLogger(typeof(RFIDAppBaseListener));
		#endregion Constants
		#region Constructor
		/// <summary>
		/// A null lease keeps remoting from disconnecting the listener after idle time.
		/// </summary>
		public override object InitializeLifetimeService()
		{
			return null;
		}
		
		/// <summary>
		/// Dispose is Close, so threads stop, filters are unsubscribed and files closed; Close
		/// returns early once Closed, so a second call does nothing further.
		/// </summary>
		public void Dispose()
		{
			Close();
		}

		/// <summary>
		/// Reads the configuration that the application keeps in configBasePath, as appId.xml.
		/// </summary>
		public RFIDAppBaseListener(IRFIDFilterFactory filterFactory,string appId,string configBasePath) :
			this(filterFactory,appId,new MemoryStream(File.ReadAllBytes(Path.Combine(configBasePath,appId + ".xml"))),configBasePath)
		{
		}
		
		/// <summary>
		/// The fields that LoadConfigFile reads are set before InitXDoc runs. Save then writes the
		/// validated document to mConfigFileName, so a configuration given as a stream becomes the
		/// stored file. LoadConfigFile is virtual, so a subclass override runs here, before the
		/// subclass constructor body.
		/// </summary>
		public RFIDAppBaseListener(IRFIDFilterFactory filterFactory,string appId,Stream configStream,string configBasePath)
		{
			m_filterFactory = filterFactory;
			mAppID = appId;
			// The runtime class name, such as RFIDAppFileListener, which is the category that the
			// factory's ClassNames lists and creates by name.
			mAppCATEGORY = GetType().Name;
			mAppBasePath = configBasePath;
			// The same path that the file-path constructor reads, so a listener first built from a
			// stream is later rebuilt from this saved copy.
			mConfigFileName = Path.Combine(configBasePath,appId + ".xml");
			InitXDoc(configStream);
			Save();
		}
		#endregion Constructor
		
		#region MethodsImplementation
		/// <summary>
		/// Replaces the configuration: the filters are subscribed to again and the file is saved.
		/// A configuration that is refused, also for an unknown filter, leaves the old one in place.
		/// </summary>
		public virtual void SetFilterConfiguration(Stream configStream)
		{
			// A non-null filter array means subscribed; only then are the new ids checked against
			// the factory and the subscriptions redone at the end.
			bool connected = m_RFIDFilter != null;
			XmlDocument oldDoc = xDoc;
			// ValidateConfigFile replaces xDoc only on success, so if it throws nothing has
			// changed and no rollback is needed.
			ValidateConfigFile(configStream);
			try
			{
				// Only an exception from GetFilterStatus matters here, and it leads to the
				// rollback below; the boolean it returns is ignored.
				if(connected)
					foreach(XmlNode filterId in xDoc.SelectNodes("/ListnerAppConfig/FilterSettings/Filters/FilterID"))
						m_filterFactory.GetFilterStatus(filterId.InnerText);
				LoadConfigFile(xDoc);
			}
			catch
			{
				// Restoring and reloading the old document makes mFilters, the other settings and,
				// in subclasses, opened files match the old configuration again before the
				// exception is rethrown.
				xDoc = oldDoc;
				LoadConfigFile(xDoc);
				throw;
			}
			// The old subscriptions are removed only after the new configuration has loaded, and
			// before InitFilter subscribes to the new mFilters.
			RemoveFilterEvtHandler();
			Save();
			if(connected)
				InitFilter();
			AddRecord(mQLog,"Configuration replaced. " + CurrentDateTime());
		}
		
		/// <summary>
		/// Virtual so that subclasses such as the file listener can handle tag arrays; the base
		/// keeps a log record of them.
		/// </summary>
		public virtual void EvtDataHandler(Listner.TAGWrapper[] wsTags)
		{
			// The fetch loop never passes an empty array, because it skips batches of length zero.
			AddRecord(mQLog,wsTags.Length + " tag(s) received. " + CurrentDateTime());
		}
		
		/// <summary>
		/// Only flushes the report; Close closes it. The file listener override releases its own
		/// writer and then calls this base.
		/// </summary>
		public virtual void CloseInfo()
		{
			if(m_ErrorReport != null)
				m_ErrorReport.Flush();
		}

		/// <summary>
		/// Reads the settings that every listener has; subclasses add their own.
		/// </summary>
		public virtual void LoadConfigFile(XmlDocument xDoc)
		{
			XmlElement root = xDoc.DocumentElement;
			// An empty or absent Name attribute gives the application id as the name, since
			// GetAttribute returns an empty string for a missing attribute.
			mAppNAME = root.GetAttribute("Name").Length > 0 ? root.GetAttribute("Name") : mAppID;
			mAppDescription = root.GetAttribute("Description");
			XmlElement server = (XmlElement)xDoc.SelectSingleNode("/ListnerAppConfig/Server");
			m_FilterFactoryURL = server.GetAttribute("Protocol") + "://" + server.GetAttribute("HostName") + ":" +
				server.GetAttribute("RemotePort") + "/" + server.GetAttribute("URI");
			XmlNodeList filterIds = xDoc.SelectNodes("/ListnerAppConfig/FilterSettings/Filters/FilterID");
			// Follows document order; ValidateConfigFile guarantees that there is at least one
			// FilterID.
			mFilters = new string[filterIds.Count];
			for(int i = 0; i < filterIds.Count; i++)
				mFilters[i] = filterIds[i].InnerText;
			// FilterSettings exists because a FilterID under it was validated. An absent
			// BufferSize gives a queue of 1000 tags, and non-numeric text makes Convert.ToInt32
			// throw.
			mbufferSize = ((XmlElement)xDoc.SelectSingleNode("/ListnerAppConfig/FilterSettings")).GetAttribute("BufferSize");
			Q_SIZE = mbufferSize.Length > 0 ? Convert.ToInt32(mbufferSize) : 1000;
			// A relative LogFileName resolves under the base path. The name takes effect at the
			// next Create; a report that is already open is not reopened.
			m_ErrorReportFile = Path.Combine(mAppBasePath,xDoc.SelectSingleNode("/ListnerAppConfig/LogFileName").InnerText);
		}
		#endregion MethodsImplementation

		#region Methods
			#region PrivateFields
			protected   string mAppBasePath;
			protected   string mConfigFileName;
			/// <summary>
			/// The current validated configuration; besides ValidateConfigFile, only the rollback
			/// in SetFilterConfiguration assigns it.
			/// </summary>
			private     XmlDocument xDoc;
			protected   int m_WriteDelayMSec;    
			protected   System.String            m_strData; //string data to be written for current tag
			
			protected  string      m_ConfigFileName;
			private    string      m_FilterFactoryURL;
			/// <summary>
			/// Given by the constructor or, when null, obtained from m_FilterFactoryURL on the
			/// first InitFilter and reused afterwards.
			/// </summary>
			private    IRFIDFilterFactory m_filterFactory;
			private    RFIDEventHandler m_EvtHandlr;
			private    string      m_ErrorReportFile;
			protected  StreamWriter m_ErrorReport;
			/// <summary>
			/// Capacity of the TagQueue made in Init; a later reload does not resize a queue that
			/// already exists.
			/// </summary>
			private    int         Q_SIZE;
			private    Listner.TagQueue    m_Queue;
			private    Listner.DataLossEventHandler m_QdataLossEHandlr;
			/// <summary>
			/// This listener's client id on the queue; GetTags, RegisterEvent and RemoveClient all
			/// need it.
			/// </summary>
			private    string      m_ClientID;//e.g. Portal Server1-App2
			/// <summary>
			/// Null means not subscribed. SetFilterConfiguration tests it to decide whether to
			/// check the new filters and subscribe again.
			/// </summary>
			private    IRFIDFilter[]m_RFIDFilter;
			/// <summary>
			/// Set by Start and cleared by Stop; FetchQueInThread rereads it after each GetTags
			/// call.
			/// </summary>
			private    bool        m_pollFlag;
			private    Thread      m_ThreadAtQue;
			/// <summary>
			/// The status loop runs while this field refers to its own thread; Disconnect clears it
			/// to end the loop.
			/// </summary>
			private    Thread      m_ThreadChkStatus;
			#endregion PrivateFields
			
			#region privateMethods
			#region Initialization
			/// <summary>
			/// Always returns true; failures arrive as exceptions from validation or from loading.
			/// </summary>
			private bool InitXDoc(Stream configStream)
			{
				ValidateConfigFile(configStream);
				LoadConfigFile(xDoc);
				return true;
			}
			
			/// <summary>
			/// Loads the configuration; it must name the server, a filter and the log file.
			/// </summary>
			private void ValidateConfigFile(Stream configStream)
			{
				XmlDocument doc = new XmlDocument();
				doc.Load(configStream);
				// Only these three nodes are required here; other settings fall back to defaults
				// or are checked by subclasses.
				foreach(string path in new string[] {"/ListnerAppConfig/Server","/ListnerAppConfig/FilterSettings/Filters/FilterID","/ListnerAppConfig/LogFileName"})
				{
					if(doc.SelectSingleNode(path) == null)
						throw new ListnerException("The configuration of {0} has no {1}.",mAppID,path);
				}
				// xDoc is replaced only after the load and every check pass, so a rejected
				// document leaves the current one in place.
				xDoc = doc;
			}
			
			/// <summary>
			/// Day, month and year are joined with | and time parts with :, without zero padding (a
			/// minute of 7 prints as 7), followed by the DateTime tick count.
			/// </summary>
			protected string CurrentDateTime()
			{
				DateTime now = DateTime.Now;
				return "DATE = " + now.Day + "|" + now.Month + "|" + now.Year +
					"\tTIME = " + now.Hour + ":" + now.Minute + ":" + now.Second + "\t\tTICKS = " + now.Ticks;
			}
			
			/// <summary>
			/// Both the aggregate and the pass-through events go to the one handler that Init
			/// created. The array is assigned only after every filter has been subscribed. If a
			/// call throws part-way, m_RFIDFilter keeps its previous value, and filters subscribed
			/// earlier in this call stay subscribed.
			/// </summary>
			private void InitFilter()
			{
				if(m_filterFactory == null)
					m_filterFactory = (IRFIDFilterFactory)Activator.GetObject(typeof(IRFIDFilterFactory),m_FilterFactoryURL);
				IRFIDFilter[] filters = new IRFIDFilter[mFilters.Length];
				for(int i = 0; i < mFilters.Length; i++)
				{
					filters[i] = m_filterFactory.GetFilter(mFilters[i]);
					filters[i].AddAggregateEventReceivedHandler(m_EvtHandlr);
					filters[i].AddPassThroughEventReceivedHandler(m_EvtHandlr);
				}
				m_RFIDFilter = filters;
			}
			
			/// <summary>
			/// A failure on one filter is recorded and the loop goes on to the rest; the array is
			/// dropped either way.
			/// </summary>
			private void RemoveFilterEvtHandler()
			{
				if(m_RFIDFilter == null)
					return;
				foreach(IRFIDFilter filter in m_RFIDFilter)
				{
					try
					{
						filter.RemoveAggregateEventReceivedHandler(m_EvtHandlr);
						filter.RemovePassThroughEventReceivedHandler(m_EvtHandlr);
					}
					catch(Exception ex)
					{
						AddRecord(mQError,"Could not unregister from the filter. " + ex.Message);
					}
				}
				m_RFIDFilter = null;
			}
			
			/// <summary>
			/// A background thread, so it does not keep the process alive.
			/// </summary>
			private void StartChkStatusThread() 
			{
				m_ThreadChkStatus = new Thread(new ThreadStart(ChkStatusFilterFactory));
				m_ThreadChkStatus.Name = "m_ThreadChkStatus";
				m_ThreadChkStatus.IsBackground = true;
				m_ThreadChkStatus.Start();
			}

			/// <summary>
			/// Keeps the last LOG_SIZE records of the queue; error records also go to the error report.
			/// </summary>
			protected void AddRecord(Queue records,string record)
			{
				// Locking on the queue also serializes writes to the error report. With LOG_SIZE
				// 100, the 101st record is enqueued and the oldest dequeued, so 100 remain.
				lock(records)
				{
					records.Enqueue(record);
					if(records.Count > LOG_SIZE)
						records.Dequeue();
					// A reference comparison with mQError decides whether the record also goes to
					// the report file.
					if(records == mQError && m_ErrorReport != null)
					{
						m_ErrorReport.WriteLine(record);
						m_ErrorReport.Flush();
					}
				}
			}

			private static string[] TellRecords(Queue records,int recCount)
			{
				// A negative count, or one larger than the number stored, gives everything;
				// otherwise the newest recCount records come back, oldest first. For example, with
				// 100 stored and recCount 3, indices 97 to 99 are copied; recCount 0 gives an
				// empty array.
				lock(records)
				{
					object[] all = records.ToArray();
					int count = recCount < 0 || recCount > all.Length ? all.Length : recCount;
					string[] result = new string[count];
					Array.Copy(all,all.Length - count,result,0,count);
					return result;
				}
			}
			#endregion Initialization

			#region RELATED TO WS TAGS
			/// <summary>
			/// The tags as text: serial, vendor, name, description, the data in hex and the fields
			/// of the tag's data XML.
			/// </summary>
			protected string ParseWsTag(Listner.TAGWrapper[] wsTags)
			{
				StringBuilder sb = new StringBuilder();
				foreach(Listner.TAGWrapper rfidTag in wsTags)
				{
					// Each field is printed only when it is non-null and non-empty.
					if(rfidTag.tagSerialNo != null && rfidTag.tagSerialNo.Length > 0)
						sb.Append("Tag Serial No.\t: " + rfidTag.tagSerialNo + "\r\n");
					if(rfidTag.vendorName != null && rfidTag.vendorName.Length > 0)
						sb.Append("Vendor Name\t: " + rfidTag.vendorName + "\r\n");
					if(rfidTag.tagName != null && rfidTag.tagName.Length > 0)
						sb.Append("Tag Name\t\t: " + rfidTag.tagName + "\r\n");
					if(rfidTag.description != null && rfidTag.description.Length > 0)
						sb.Append("Tag Description\t: " + rfidTag.description + "\r\n");
					if(rfidTag.tagData != null && rfidTag.tagData.Length > 0)
					{
						sb.Append("Tag Data is  -- \r\n");
						for(int j = 0; j < rfidTag.tagData.Length; j++)
						{
							// Sixteen bytes per line: a break comes before bytes 16, 32 and so on.
							// Twenty bytes give one line of 16 and one of 4, each byte as two hex
							// digits and two spaces.
							if(j != 0 && j % 16 == 0)
								sb.Append("\r\n");
							sb.Append(rfidTag.tagData[j].ToString("X2") + "  ");
						}
						sb.Append("\r\n");
					}
					if(rfidTag.tagDataXml != null && rfidTag.tagDataXml.Length > 0)
					{
						sb.Append("TAG DATA: -\r\n");
						// The XML is parsed anew for each tag; malformed tagDataXml makes this
						// method throw.
						XPathNodeIterator fields = new XPathDocument(new StringReader(rfidTag.tagDataXml)).CreateNavigator()
							.Select("/RFIDXFormData/TagDataTemplate/DataElements/DataElement");
						// Missing attributes print as empty strings.
						while(fields.MoveNext())
							sb.Append("\t\t" + fields.Current.GetAttribute("FieldName","") + " [ " +
								fields.Current.GetAttribute("FieldDataType","") + " ] : " + fields.Current.GetAttribute("FieldValue","") + "\r\n");
					}
					sb.Append("- - - - - - - - - - - - - - - - - - - - - - - -\r\n");
				}
				return sb.ToString();
			}        
			#endregion RELATED TO WS TAGS

			#region Events
			private void FilterFactory_OnStateChanged(object sender,StateChangeEventArgs args)
			{
				AddRecord(mQLog,"The filter factory's state changed. " + CurrentDateTime());
			}
							
			/// <summary>
			/// Queues the tags of a filter's aggregate or pass-through event for the fetch thread,
			/// while the application is started.
			/// </summary>
			private void BaseFilterEventHandler(object sender, RFIDEventArgs args)
			{
				RFIDFilterEventArgs evt = args as RFIDFilterEventArgs;
				// An event that is not RFIDFilterEventArgs, has no ParamHash, or whose Tags entry
				// is not an RFIDTag array is ignored.
				RFIDTag[] tags = evt == null || evt.ParamHash == null ? null : evt.ParamHash[RFIDFilterEventArgs.HashKeys.Tags] as RFIDTag[];
				// Tags arriving while the state is not Started are dropped, not buffered.
				if(tags == null || m_ElementState != KTElementStates.Started)
					return;
				foreach(RFIDTag tag in tags)
				{
					Listner.TAGWrapper tagWrapper = new Listner.TAGWrapper();
					if(tag.TagData != null && tag.TagData.Length > 0)
					{
						tagWrapper.tagData = tag.TagData;
						tagWrapper.tagDataSizeInBytes = tag.TagData.Length;
						tagWrapper.PrintedTagData = tag.PrintTagData();
					}
					if(tag.TagSN != null && tag.TagSN.Length > 0)
					{
						tagWrapper.tagSerialNo = tag.TagSNBytes;
						tagWrapper.tagSNSizeInBytes = tag.TagSN.Length;
						// The EPC URN is filled in only for EPC tags that have a serial number.
						if(tag.IsEPCTag)
							tagWrapper.EPCTagURN = ((EPCTag)tag).EPCTagSN_URN;
					}
					tagWrapper.tagDataXml = tag.TagDataXml;
					tagWrapper.PrintedTagSN = tag.PrintTagSN();
					tagWrapper.description = tag.Description;
					tagWrapper.vendorName = tag.VendorName;
					// The tag's class name, not a name supplied by the reader.
					tagWrapper.tagName = tag.GetType().Name;
					tagWrapper.filterId = evt.FilterId;
					tagWrapper.filterName = evt.FilterName;
					tagWrapper.filterEventID = evt.EventId;
					tagWrapper.filterEventType = evt.EventType;
					// reportSet is set only for pass-through events.
					if(evt.EventType == FilterEvent.PassThroughReceived && evt.ReportSet != null)
						tagWrapper.reportSet = evt.ReportSet.ToString();
					tagWrapper.antennaId = tag.AntennaId;
					tagWrapper.antennaName = tag.AntennaName;
					tagWrapper.readCount = tag.TagReadCount;
					// The time the listener received the tag, in the current culture's default
					// format.
					tagWrapper.timeStamp = DateTime.Now.ToString();
					tagWrapper.readerId = tag.ReaderId;
					tagWrapper.readerName = tag.ReaderName;
					// The fetch thread takes the tags from here; a tag that the queue loses is
					// reported to QDataLossEvtHandler, registered in Init.
					m_Queue.AddTag(tagWrapper);
				}
			}
		
			private void QDataLossEvtHandler(Listner.TagQueue sender, Listner.DataLossEventArgs evt)
			{
				// The overwritten tag is formatted with ParseWsTag, so its details reach the error
				// queue and the report file.
				AddRecord(mQError,"DataLoss found: the buffer was read slower than it was written. " + CurrentDateTime() +
					"\r\n" + ParseWsTag(new Listner.TAGWrapper[] {evt.tagOverWritten}));
			}
			private void ListnerApp_OnStateChanged(object sender,StateChangeEventArgs args)
			{
				AddRecord(mQLog,"State " + m_ElementState + ". " + CurrentDateTime());
			}
			#endregion Events
			
			#region Fetch Thread
			/// <summary>
			/// Hands the queued tags to EvtDataHandler until the application stops; a failure is an
			/// error record.
			/// </summary>
			private void FetchQueInThread() 
			{
				while(m_pollFlag)
				{
					try
					{
						Listner.TagQueue.Status status;
						// Waits up to TIME_OUT ms for up to NO_TAG tags, so when idle the loop
						// rereads m_pollFlag about every TIME_OUT ms; status is not used.
						Listner.TAGWrapper[] tags = m_Queue.GetTags(m_ClientID,NO_TAG,out status,TIME_OUT);
						if(tags.Length > 0)
							EvtDataHandler(tags);
					}
					catch(Exception exp)
					{
						// Catching everything keeps the thread alive: a failed batch is recorded
						// and not retried, and the next GetTags follows.
						AddRecord(mQError,"Error in handling the tags. " + CurrentDateTime() + " Error = " + exp.Message);
					}
				}
			}
			#endregion
			
			/// <summary>
			/// Checks the filters every TIME_OUT milliseconds while connected; when they are back after
			/// a failure, subscribes to them again.
			/// </summary>
			private void ChkStatusFilterFactory()
			{
				// Starts as true because Connect subscribes to the filters before starting this
				// thread.
				bool connected = true;
				try
				{
					// Ends when Disconnect clears m_ThreadChkStatus; its Interrupt wakes the Sleep
					// with the ThreadInterruptedException caught below.
					while(m_ThreadChkStatus == Thread.CurrentThread)
					{
						Thread.Sleep(TIME_OUT);
						string error = null;
						try
						{
							// Every filter is checked; the last disabled one names the error.
							foreach(string filterId in mFilters)
							{
								if(!m_filterFactory.GetFilterStatus(filterId))
									error = "Filter " + filterId + " is disabled.";
							}
							// Subscribes again only on recovery, removing the old subscriptions
							// first so that the handler is not attached twice.
							if(error == null && !connected)
							{
								RemoveFilterEvtHandler();
								InitFilter();
								connected = true;
								AddRecord(mQLog,"[ConnectionStatus CONNECTED] " + CurrentDateTime());
							}
						}
						catch(Exception exs)
						{
							error = "Error in connection. [verify connection to server-service]: " + exs.Message;
						}
						// Only the first failure after a healthy period is recorded. A long outage
						// gives one DISCONNECTED record, then one CONNECTED record when it ends;
						// failures of the resubscription itself are not recorded again.
						if(error != null && connected)
						{
							connected = false;
							AddRecord(mQError,"[ConnectionStatus DISCONNECTED] " + CurrentDateTime() + " " + error);
						}
					}
				}
				catch(ThreadInterruptedException)
				{
				}
			}
			#endregion privateMethods

			#region StateChangeEventMethodImplementation
			/// <summary>
			/// OnStateChanged1 and _StateChanged share one handler list; OnStateChanged has its own.
			/// </summary>
			public event StateChangeEventHandler OnStateChanged1
			{
				add
				{
					lock(OnStateChangedLockObj)
						m_StateChangeHandler += value;
				}
				remove
				{
					lock(OnStateChangedLockObj)
						m_StateChangeHandler -= value;
				}
			}

			/// <summary>
			/// Forwards to OnStateChanged1, so both events add to and remove from
			/// m_StateChangeHandler.
			/// </summary>
			public event StateChangeEventHandler _StateChanged
			{
				add
				{
					OnStateChanged1 += value;
				}
				remove
				{
					OnStateChanged1 -= value;
				}
			}
			#endregion StateChangeEventMethodImplementation

			#region StateChangeEventsImp
			#region EventDeclarationImplementation
			private StateChangeEventHandler m_StateChanged;
			/// <summary>
			/// AddApp in the factory subscribes here so that it re-checks application states.
			/// </summary>
			public event StateChangeEventHandler OnStateChanged
			{
				add
				{
					lock(OnStateChangedLockObj)
						m_StateChanged += value;
				}
				remove
				{
					lock(OnStateChangedLockObj)
						m_StateChanged -= value;
				}
			}
			#endregion
			
			#region EventFireImpl
			private delegate void ConnectionStateEvtHandler(object sender, System.EventArgs e);
			private StateChangeEventHandler m_StateChangeHandler;

			/// <summary>
			/// Both lists get the same args object. Each is read under the shared lock and invoked
			/// asynchronously, so this method does not wait for the handlers.
			/// </summary>
			private void FireEventStateChanged()
			{
				StateChangeEventArgs args = new StateChangeEventArgs();
				FireEvent(OnStateChangedLockObj,ref m_StateChanged,args);
				FireEvent(OnStateChangedLockObj,ref m_StateChangeHandler,args);
			}

			/// <summary>
			/// EndInvoke collects each handler's outcome, so an exception thrown inside a handler
			/// is logged instead of lost.
			/// </summary>
			internal static void StateChangeEventHandlerCallback(IAsyncResult iResult) 
			{ 
				try
				{
					((StateChangeEventHandler)((AsyncResult)iResult).AsyncDelegate).EndInvoke(iResult);
				}
				catch(Exception ex)
				{
					m_Log.Warn("A state change handler failed.",ex);
				}
			} 

			/// <summary>
			/// Taking the handler by ref lets a caller pass the field itself.
			/// </summary>
			private void FireEvent(object lockObj,ref StateChangeEventHandler handler,StateChangeEventArgs args)
			{
				FireEvent(this,lockObj,ref handler,args,new AsyncCallback(StateChangeEventHandlerCallback));
			}

			/// <summary>
			/// Calls each subscriber asynchronously, with callback at its end; one that cannot be
			/// called is removed. The factory's events go through here too.
			/// </summary>
			internal static void FireEvent(object sender,object lockObj,ref StateChangeEventHandler handler,StateChangeEventArgs args,AsyncCallback callback)
			{
				StateChangeEventHandler handlers;
				lock(lockObj)
					handlers = handler;
				if(handlers == null)
					return;
				foreach(StateChangeEventHandler subscriber in handlers.GetInvocationList())
				{
					try
					{
						// BeginInvoke needs a delegate with a single target, so the invocation
						// list is walked.
						subscriber.BeginInvoke(sender,args,callback,null);
					}
					catch(Exception)
					{
						// The ref chain from FireEventStateChanged reaches the field itself, so
						// the subscriber that failed is dropped for later rounds.
						lock(lockObj)
							handler -= subscriber;
					}
				}
			}
			#endregion
			#endregion 

			#region KTElementImplementation
		
			#region KTElementMethods

			/// <summary>
			/// Opens the error report.
			/// </summary>
			public void Create()
			{
				// Opens in append mode, so reports from earlier runs are kept.
				m_ErrorReport = new StreamWriter(m_ErrorReportFile,true);
				m_ElementState = KTElementStates.Created;
				FireEventStateChanged();
			}

			/// <summary>
			/// Makes the tag queue, the application's client of it and the filter event handler.
			/// </summary>
			public void Init()
			{
				// Must precede Connect and Start: InitFilter subscribes m_EvtHandlr, and the fetch
				// thread reads m_Queue and m_ClientID.
				m_Queue = new Listner.TagQueue(mAppID,Q_SIZE);
				m_ClientID = m_Queue.AddClient();
				m_QdataLossEHandlr = new Listner.DataLossEventHandler(QDataLossEvtHandler);
				m_Queue.RegisterEvent(m_ClientID,m_QdataLossEHandlr);
				m_EvtHandlr = EventWrapper.Create(new RFIDEventHandler(BaseFilterEventHandler));
				m_ElementState = KTElementStates.Initialized;
				FireEventStateChanged();
			}

			/// <summary>
			/// Subscribes to the filters and starts the status thread.
			/// </summary>
			public void Connect()
			{
				// The status thread starts only after the subscriptions succeed; if InitFilter
				// throws, the state is unchanged and the exception reaches the caller.
				InitFilter();
				StartChkStatusThread();
				m_ElementState = KTElementStates.Connected;
				FireEventStateChanged();
			}

			/// <summary>
			/// Virtual so that derived listeners can override start-up; unlike the other lifecycle
			/// methods here, it alone can be replaced. Starts the fetch thread.
			/// </summary>
			public virtual void Start()
			{
				// A second Start while Started returns, so only one fetch thread runs.
				if(m_ElementState == KTElementStates.Started)
					return;
				// Set before the thread starts; otherwise the loop could read false and exit at
				// once.
				m_pollFlag = true;
				m_ThreadAtQue = new Thread(new ThreadStart(FetchQueInThread));
				m_ThreadAtQue.Name = "m_ThreadAtQue";
				m_ThreadAtQue.IsBackground = true;
				m_ThreadAtQue.Start();
				AddRecord(mQLog,"ListnerState.STARTED: " + CurrentDateTime());
				m_ElementState = KTElementStates.Started;
				FireEventStateChanged();
			}

			public void Stop()
			{
				// Only a started listener stops. Join waits for the fetch loop to end, including
				// any EvtDataHandler call in progress. The Stopped state then makes
				// BaseFilterEventHandler drop further tags.
				if(m_ElementState != KTElementStates.Started)
					return;
				m_pollFlag = false;
				m_Queue.Abort();
				m_ThreadAtQue.Join();
				AddRecord(mQLog,"ListnerState.STOPPED: " + CurrentDateTime());
				m_ElementState = KTElementStates.Stopped;
				FireEventStateChanged();
			}

			public void Disconnect()
			{
				// The field is cleared before Interrupt, so the loop condition fails when the
				// thread wakes. Joining before RemoveFilterEvtHandler keeps the status thread from
				// subscribing again afterwards. With no status thread, only the unsubscription
				// runs, and it returns early when nothing is subscribed.
				Thread chkStatus = m_ThreadChkStatus;
				m_ThreadChkStatus = null;
				if(chkStatus != null)
				{
					chkStatus.Interrupt();
					chkStatus.Join();
				}
				RemoveFilterEvtHandler();
				m_ElementState = KTElementStates.Disconnected;
				FireEventStateChanged();
			}

			/// <summary>
			/// Saves the configuration under the base path.
			/// </summary>
			public void Save()
			{
				// Overwrites the file with the in-memory document, including a Description set
				// through AppDescription.
				xDoc.Save(mConfigFileName);
			}

			public void Close()
			{
				// Stop and Disconnect each accept the state they find, so Close works from any
				// earlier state; m_Queue is null if Init never ran.
				if(m_ElementState == KTElementStates.Closed)
					return;
				Stop();
				Disconnect();
				CloseInfo();
				if(m_Queue != null)
					m_Queue.RemoveClient(m_ClientID);
				if(m_ErrorReport != null)
					m_ErrorReport.Close();
				m_ErrorReport = null;
				m_ElementState = KTElementStates.Closed;
				FireEventStateChanged();
			}
			#endregion KTELEMENTMethods            

			#region KTElementProperties
			public KTElementStates State
			{
				get{return m_ElementState;}
			}
		
			public string[] ClassNames
			{
				// The full name with its namespace, unlike the short name in AppCategory.
				get{return new string[] {GetType().FullName};}
			}
			#endregion KTELEMENTProperties
			#endregion KTElementImplementation

			#region Properties Implementation
			public string[] TellErrorRecords(int recCount)
			{
				// Counts as TellLogRecords does; the factory passes -1 to count them all.
				return TellRecords(mQError,recCount);
			}
        
			/// <summary>
			/// The last recCount records, oldest first; a negative count gives all of them.
			/// </summary>
			public string[] TellLogRecords(int recCount)
			{
				return TellRecords(mQLog,recCount);
			}
        
			public  String AppConfigFile
			{
				get
				{
					return mConfigFileName;
				}
			}
        
			public string AppId
			{
				get
				{
					return mAppID;
				}
			}
        
			public string AppName
			{
				get
				{
					return mAppNAME;
				}
			}

			public string AppDescription
			{
				get
				{
					return mAppDescription;
				}
				set
				{
					// The new value is stored in the document and saved at once, so a later reload
					// reads the same Description back.
					mAppDescription = value;
					xDoc.DocumentElement.SetAttribute("Description",value);
					Save();
				}
			}

			/// <summary>
			/// The listener's class name, which the factory creates it by.
			/// </summary>
			public string AppCategory
			{
				get{return mAppCATEGORY;}
			}

			public string[] FilterIds
			{
				get
				{
					// The ids in configuration order, as last loaded.
					return mFilters;
				}
			}

			public string BasePath
			{
				get
				{
					return mAppBasePath;
				}
				set
				{
					// Only the field changes. mConfigFileName keeps the old directory, while the
					// next LoadConfigFile resolves LogFileName, and in the file listener Location,
					// under the new path.
					mAppBasePath = value;
				}
			}

			#endregion
			#region PrivateFields
			/// <summary>
			/// Held to LOG_SIZE entries by AddRecord; each queue is also its own lock.
			/// </summary>
			protected Queue        mQLog = new Queue();
			protected Queue     mQError = new Queue();
			private   string    mAppID;
			private   string    mAppNAME;
			private   string    mAppCATEGORY;
			private   string    mbufferSize;
			private   string    mAppDescription;
			private   string[]  mFilters;
			/// <summary>
			/// Set only by the lifecycle methods; read on the filter event thread to decide whether
			/// tags are queued.
			/// </summary>
			private   KTElementStates  m_ElementState;
			
			/// <summary>
			/// Guards both handler lists, so the accessors of the three events and FireEvent share
			/// one lock.
			/// </summary>
			private object OnStateChangedLockObj = new object();
			#endregion PrivateFields    
		#endregion Methods
	}
}
