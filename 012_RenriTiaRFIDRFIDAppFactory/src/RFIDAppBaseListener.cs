using System;
using System.IO;
using System.Xml;
using RenriTia.Core.Logger;
using System.Xml.Schema;
using System.Threading;
using System.Collections;
using RenriTia.RFID.KTRFIDApp;
using Utils;
using RenriTia.Core.RemoteComponent;
using RenriTia.Core.KTElement;


namespace RenriTia.RFID.RFIDAppFactory
{
	/// <summary>
	/// Marked Serializable but derived from MarshalByRefObject, so when remoted it crosses as a
	/// proxy rather than by value.
	/// </summary>
	[Serializable]
	public abstract class RFIDAppBaseListener : MarshalByRefObject, IRFIDApp, IDisposable, IKTElement
	{
		#region Constants
		/// <summary>
		/// NO_TAG, TIME_OUT (2000, milliseconds by its name) and LOG_SIZE (100) are declared but
		/// not read by any code shown.
		/// </summary>
		private const int NO_TAG=2;
		private const int TIME_OUT=2000;
		protected const int LOG_SIZE=100;
		private static readonly ITraceLog m_Log;
		#endregion Constants
		#region Constructor
		/// <summary>
		/// A null lease means the listener never times out under remoting.
		/// </summary>
		public override object InitializeLifetimeService()
		{
			return null;
		}
		
		public void Dispose()
		{
		}

		/// <summary>
		/// The constructor ignores all arguments; no filter factory, id or config path is stored.
		/// </summary>
		public RFIDAppBaseListener(IRFIDFilterFactory filterFactory,string appId,string configBasePath)
		{
		}
		
		public RFIDAppBaseListener(IRFIDFilterFactory filterFactory,string appId,Stream configStream,string configBasePath)
		{
			
		}
		#endregion Constructor
		
		#region MethodsImplementation
		public virtual void SetFilterConfiguration(Stream configStream)
		{
		}
		
		/// <summary>
		/// Virtual so that subclasses such as the file listener can handle tag arrays; the base
		/// does nothing with wsTags, including null or empty arrays.
		/// </summary>
		public virtual void EvtDataHandler(TAGWrapper[] wsTags)
		{
		}
		
		public virtual void CloseInfo()
		{
		}

		public virtual void LoadConfigFile(XmlDocument xDoc)
		{
		}
		#endregion MethodsImplementation

		#region Methods
			#region PrivateFields
			protected   string mAppBasePath;
			protected   string mConfigFileName;
			private     XmlDocument xDoc;
			protected   int m_WriteDelayMSec;    
			protected   System.String            m_strData; //string data to be written for current tag
			
			protected  string      m_ConfigFileName;
			private    string      m_FilterFactoryURL;
			private    IRFIDFilterFactory m_filterFactory;
			private    RFIDEventHandler m_EvtHandlr;
			private    string      m_ErrorReportFile;
			protected  StreamWriter m_ErrorReport;
			private    int         Q_SIZE;
			private    TagQueue    m_Queue;
			private    DataLossEventHandler m_QdataLossEHandlr;
			private    string      m_ClientID;//e.g. Portal Server1-App2
			private    IRFIDFilter[]m_RFIDFilter;
			private    bool        m_pollFlag;
			private    Thread      m_ThreadAtQue;
			private    Thread      m_ThreadChkStatus;
			#endregion PrivateFields
			
			#region privateMethods
			#region Initialization
			/// <summary>
			/// Always returns false and reads nothing from configStream.
			/// </summary>
			private bool InitXDoc(Stream configStream)
			{
				return false;
			}
			
			private void ValidateConfigFile(Stream configStream)
			{
			
			}
			
			protected string CurrentDateTime()
			{
				return null;
			}
			
			private void InitFilter()
			{
			}
			
			private void RemoveFilterEvtHandler()
			{
			}
			
			private void StartChkStatusThread() 
			{
			}
			#endregion Initialization

			#region RELATED TO WS TAGS
			/// <summary>
			/// Always returns null, so callers building output from it must handle null.
			/// </summary>
			protected string ParseWsTag(TAGWrapper[] wsTags)
			{
				return null;
			}        
			#endregion RELATED TO WS TAGS

			#region Events
			private void FilterFactory_OnStateChanged(object sender,StateChangeEventArgs args)
			{
			}
							
			private void BaseFilterEventHandler(object sender, RFIDEventArgs args)
			{
			}
		
			private void QDataLossEvtHandler(TagQueue sender, DataLossEventArgs evt)
			{
			}
			private void ListnerApp_OnStateChanged(object sender,StateChangeEventArgs args)
			{
			}
			#endregion Events
			
			#region Fetch Thread
			private void FetchQueInThread() 
			{
			}
			#endregion
			
			private void ChkStatusFilterFactory()
			{
			}
			#endregion privateMethods

			#region StateChangeEventMethodImplementation
			/// <summary>
			/// OnStateChanged1, _StateChanged and OnStateChanged all have empty accessors;
			/// subscribing to any of them has no effect.
			/// </summary>
			public event StateChangeEventHandler OnStateChanged1
			{
				add
				{
				}
				remove
				{
				}
			}

			public event StateChangeEventHandler _StateChanged
			{
				add
				{
				}
				remove
				{
				}
			}
			#endregion StateChangeEventMethodImplementation

			#region StateChangeEventsImp
			#region EventDeclarationImplementation
			private StateChangeEventHandler m_StateChanged;
			public event StateChangeEventHandler OnStateChanged
			{
				add
				{
				}
				remove
				{
				}
			}
			#endregion
			
			#region EventFireImpl
			private delegate void ConnectionStateEvtHandler(object sender, System.EventArgs e);
			private StateChangeEventHandler m_StateChangeHandler;

			private void FireEventStateChanged()
			{
			}

			static void StateChangeEventHandlerCallback(IAsyncResult iResult) 
			{ 
			} 

			/// <summary>
			/// Taking the handler by ref lets a caller pass the field itself; this body is empty,
			/// so nothing is invoked and lockObj is unused.
			/// </summary>
			private void FireEvent(object lockObj,ref StateChangeEventHandler handler,StateChangeEventArgs args)
			{
			}
			#endregion
			#endregion 

			#region KTElementImplementation
		
			#region KTElementMethods

			public void Create()
			{
			}

			public void Init()
			{
			}

			public void Connect()
			{
			}

			/// <summary>
			/// Virtual so that derived listeners can override start-up; unlike the other lifecycle
			/// methods here, it alone can be replaced.
			/// </summary>
			public virtual void Start()
			{
			}

			public void Stop()
			{
			}

			public void Disconnect()
			{
			}

			public void Save()
			{
			}

			public void Close()
			{

			}
			#endregion KTELEMENTMethods            

			#region KTElementProperties
			/// <summary>
			/// Each read yields a new default KTElementStates, so state changes are never
			/// observable.
			/// </summary>
			public KTElementStates State
			{
				get{return new KTElementStates();}
			}
		
			public string[] ClassNames
			{
				get{return null;}
			}
			#endregion KTELEMENTProperties
			#endregion KTElementImplementation

			#region Properties Implementation
			public string[] TellErrorRecords(int recCount)
			{
				return null;
			}
        
			/// <summary>
			/// recCount is ignored and null is always returned; mQLog and mQError are never read
			/// here.
			/// </summary>
			public string[] TellLogRecords(int recCount)
			{
				return null;
			}
        
			public  String AppConfigFile
			{
				get
				{
					return null;
				}
			}
        
			public string AppId
			{
				get
				{
					return null;
				}
			}
        
			public string AppName
			{
				get
				{
					return null;
				}
			}

			public string AppDescription
			{
				get
				{
					return null;
				}
				set
				{
				}
			}

			public string AppCategory
			{
				get{return null;}
			}

			public string[] FilterIds
			{
				get
				{
					return null;
				}
			}

			/// <summary>
			/// The setter discards the value and the getter always returns null.
			/// </summary>
			public string BasePath
			{
				get
				{
					return null;
				}
				set
				{
				}
			}

			#endregion
			#region PrivateFields
			protected Queue        mQLog;
			protected Queue     mQError;
			private   string    mAppID;
			private   string    mAppNAME;
			private   string    mAppCATEGORY;
			private   string    mbufferSize;
			private   string    mAppDescription;
			private   string[]  mFilters;
			private   KTElementStates  m_ElementState;
			
			/// <summary>
			/// This lock object is never assigned, so locking on it as declared would throw
			/// ArgumentNullException.
			/// </summary>
			private object OnStateChangedLockObj;
			#endregion PrivateFields    
		#endregion Methods
	}
}
