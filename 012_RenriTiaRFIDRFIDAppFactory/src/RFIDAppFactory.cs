using System;
using System.IO;
using System.Xml;
using System.Reflection;
using RenriTia.Core.Logger;
using System.Threading;
using System.Collections;
using System.Collections.Generic;
using RenriTia.RFID.KTRFIDApp;

using RenriTia.Core.RemoteComponent;
using RenriTia.Core.KTElement;

namespace RenriTia.RFID.RFIDAppFactory
{
	/// <summary>
	/// Remoted factory of listener applications: it creates them by id and category (the listener
	/// class), keeps their configurations under its base path (AppConfig, appId.xml) and their list
	/// in RFIDAppFactory.xml, so that Init brings them back.
	/// </summary>
	public class RFIDAppFactory : MarshalByRefObject, IRFIDAppFactory, IDisposable, IKTElement
		{
		//private field declaration :
		private IRFIDFilterFactory  m_FilterFactory;
		private Hashtable m_AppHash;
		private SortedList m_AppInfoHash;
		private object m_AppHashLockObject;
		private     object      OnStateChangedLockObj;
		private static readonly ITraceLog m_Log = TraceLogManager.GetLogger(typeof(RFIDAppFactory));
		private string m_ConfigFileName;
		private string CONFIG_FILENAME;
		private  KTElementStates m_ElementState;
		private string m_BasePathAppConfig;
		private string m_BasePath;
		private string m_BasePathStd;

		private   System.Threading.Timer m_StateChangeEventTimer=null;
		private   StateChangeWatcher m_StateChangeWatcher=null;      

		#region Constructor
		public RFIDAppFactory(IRFIDFilterFactory filterFactory)
		{
			InitRFIDAppFactory(filterFactory);
		}

		public RFIDAppFactory(IRFIDFilterFactory filterFactory,string basePath) 
		{
			m_BasePath = basePath;
			InitRFIDAppFactory(filterFactory);
		}

		/// <summary>
		/// Without a base path the factory keeps its files in the program's folder.
		/// </summary>
		private void InitRFIDAppFactory(IRFIDFilterFactory filterFactory)
		{
			m_FilterFactory = filterFactory;
			m_AppHash = new Hashtable();
			m_AppInfoHash = new SortedList();
			m_AppHashLockObject = new object();
			OnStateChangedLockObj = new object();
			CONFIG_FILENAME = "RFIDAppFactory.xml";
			m_BasePathStd = AppDomain.CurrentDomain.BaseDirectory;
			if(m_BasePath == null)
				m_BasePath = m_BasePathStd;
			m_ConfigFileName = Path.Combine(m_BasePath,CONFIG_FILENAME);
			m_BasePathAppConfig = Path.Combine(m_BasePath,"AppConfig");
			m_StateChangeWatcher = new StateChangeWatcher();
		}
		#endregion Constructor

		#region Methods
		
		/// <summary>
		/// A null lease keeps the factory alive for as long as the hosting process runs.
		/// </summary>
		public override object InitializeLifetimeService()
		{
			// No expiry
			return null;
		}
		
		private IRFIDApp AddApp(string appId, string appCategory, Stream configStream)
		{
			return AddApp(appId,appCategory,configStream,false);
		}

		/// <summary>
		/// Makes the listener of the category, with the given configuration or else the one kept
		/// for appId, and takes it through Create, Init and Connect (and Start).
		/// </summary>
		private IRFIDApp AddApp(string appId, string appCategory, Stream configStream, bool startKTElement)
		{
			if(Array.IndexOf(ClassNames,appCategory) < 0)
				throw new ListnerException("Unknown application category {0}; the factory makes {1}.",appCategory,string.Join(", ",ClassNames));
			if(configStream == null && !CheckIfAppConfigFileExists(appId,false))
				throw new ListnerException("Application {0} has no configuration.",appId);
			Directory.CreateDirectory(m_BasePathAppConfig);
			object[] args = configStream == null ? new object[] {m_FilterFactory,appId,m_BasePathAppConfig}
				: new object[] {m_FilterFactory,appId,configStream,m_BasePathAppConfig};
			RFIDAppBaseListener app;
			try
			{
				app = (RFIDAppBaseListener)Activator.CreateInstance(Type.GetType(GetType().Namespace + "." + appCategory),args);
			}
			catch(TargetInvocationException ex)
			{
				throw new ListnerException("Application " + appId + " could not be created. " + ex.InnerException.Message,ex.InnerException);
			}
			try
			{
				app.Create();
				app.Init();
				app.Connect();
				if(startKTElement)
					app.Start();
			}
			catch(Exception)
			{
				app.Close();
				throw;
			}
			app.OnStateChanged += new StateChangeEventHandler(RFIDAppFactory_OnStateChanged);
			lock(m_AppHashLockObject)
			{
				m_AppHash[appId] = app;
				m_AppInfoHash[appId] = appCategory;
			}
			CheckAppState(null);
			return app;
		}

		private bool CheckIfAppConfigFileExists(string appId,bool deleteFile)
		{
			string configFile = Path.Combine(m_BasePathAppConfig,appId + ".xml");
			bool exists = File.Exists(configFile);
			if(exists && deleteFile)
				File.Delete(configFile);
			return exists;
		}
        
		private void RFIDAppFactory_OnStateChanged(object sender,StateChangeEventArgs args)
		{
			CheckAppState(null);
		}

		/// <summary>
		/// Brings back the applications that RFIDAppFactory.xml lists; one that fails is logged.
		/// </summary>
		private void CreateAppsFromConfig()
		{
			if(!File.Exists(m_ConfigFileName))
				return;
			XmlDocument xDoc = new XmlDocument();
			xDoc.Load(m_ConfigFileName);
			foreach(XmlElement app in xDoc.SelectNodes("/RFIDAppFactory/App"))
			{
				try
				{
					if(GetRFIDApp(app.GetAttribute("Id")) == null)
						AddApp(app.GetAttribute("Id"),app.GetAttribute("Category"),null);
				}
				catch(Exception ex)
				{
					m_Log.Error("Application " + app.GetAttribute("Id") + " could not be created.",ex);
				}
			}
		}
  
		/// <summary>
		/// Tells the subscribers when an application's state has changed.
		/// </summary>
		private void CheckAppState(object obj)
		{
			Hashtable changedAppsHash;
			lock(m_AppHashLockObject)
			{
				foreach(DictionaryEntry app in m_AppHash)
					m_StateChangeWatcher.SetAppState((string)app.Key,((IKTElement)app.Value).State);
				if(!m_StateChangeWatcher.CheckState(out changedAppsHash))
					return;
			}
			FireEventStateChanged();
		}
		#endregion Methods    

		#region StateChangeEventMethodImplementation
		
		#region EventDeclarationImplementation
		private StateChangeEventHandler m_StateChanged;
		public event StateChangeEventHandler _StateChanged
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
		#endregion StateChangeEventMethodImplementation

		#region StateChangeEventsImp
		#region EventDeclarationImplementation
		public event StateChangeEventHandler OnStateChanged
		{
			add
			{
				_StateChanged += value;
			}
			remove
			{
				_StateChanged -= value;
			}
		}
		#endregion
		
		#region EventFireImpl
		/// <summary>
		/// The event's arguments carry no states; its subscribers ask the factory for them.
		/// </summary>
		private void FireEventStateChanged(RFIDElementStateHash changedAppsHash)
		{
			FireEventStateChanged();
		}

		private void FireEventStateChanged()
		{
			FireEvent(OnStateChangedLockObj,ref m_StateChanged,new StateChangeEventArgs());
		}

		static void StateChangeEventHandlerCallback(IAsyncResult iResult) 
		{ 
			RFIDAppBaseListener.StateChangeEventHandlerCallback(iResult);
		} 

		/// <summary>
		/// Calls each subscriber asynchronously, as the applications do; one that cannot be called
		/// is removed.
		/// </summary>
		private void FireEvent(object lockObj,ref StateChangeEventHandler handler,StateChangeEventArgs args)
		{
			RFIDAppBaseListener.FireEvent(this,lockObj,ref handler,args,new AsyncCallback(StateChangeEventHandlerCallback));
		}
		#endregion
		#endregion

		#region Methods
		/// <summary>
		/// Null for an unknown appId.
		/// </summary>
		public IRFIDApp GetRFIDApp(string appId)
		{
			lock(m_AppHashLockObject)
				return (IRFIDApp)m_AppHash[appId];
		}
        
		public IRFIDApp GetOrCreateApp(string appId,string appCategory)
		{
			return GetOrCreateApp(appId,appCategory,null);
		}

		/// <summary>
		/// A new application starts when the factory has started.
		/// </summary>
		public IRFIDApp GetOrCreateApp(string appId,string appCategory,Stream configStream)
		{
			return GetOrCreateApp(appId,appCategory,configStream,m_ElementState == KTElementStates.Started);
		}

		/// <summary>
		/// The application appId as it is, or else a new one of appCategory (see ClassNames) with
		/// configStream, or without it the configuration kept for appId.
		/// </summary>
		public IRFIDApp GetOrCreateApp(string appId,string appCategory,Stream configStream,bool startKTElement)
		{
			lock(m_AppHashLockObject)
			{
				IRFIDApp app = GetRFIDApp(appId);
				if(app == null)
				{
					app = AddApp(appId,appCategory,configStream,startKTElement);
					Save();
				}
				return app;
			}
		}

		public AppInfo GetAppInfo(string appId)
		{
			IRFIDApp app = GetRFIDApp(appId);
			if(app == null)
				return null;
			AppInfo appInfo = new AppInfo();
			appInfo.Name = app.AppName;
			appInfo.Description = app.AppDescription;
			appInfo.Category = app.AppCategory;
			appInfo.State = (int)((IKTElement)app).State;
			appInfo.LogRecCount = app.TellLogRecords(-1).Length;
			appInfo.ErrRecCount = app.TellErrorRecords(-1).Length;
			return appInfo;
		}
        
		/// <summary>
		/// Returns false with strAppInfo set to an empty string when GetAppInfo gives null (an
		/// unknown appId).
		/// </summary>
		public bool GetAppInfoString(string appId,out string strAppInfo)
		{
			strAppInfo = "";
			bool bRetVal = false;

			AppInfo objAppInfo = this.GetAppInfo(appId);
			if(objAppInfo != null)
			{
				bRetVal = true;

				// Builds six comma-separated fields, e.g. "Gate1,Dock
				// door,Portal,ASData,Log,NotError"; the last field has no trailing comma.
				strAppInfo = objAppInfo.Name + "," +
							 objAppInfo.Description + "," +
							 objAppInfo.Category + ",";

				// Only a started application yields ASData; every other state yields NotASData.
				if(objAppInfo.State == (int)KTElementStates.Started)
				{
					strAppInfo += "ASData,";
				}
				else
				{
					strAppInfo += "NotASData,";
				}

				// Zero or negative counts both map to NotLog; the error count at line 724 follows
				// the same rule.
				if(objAppInfo.LogRecCount > 0)
				{
					strAppInfo += "Log,";
				}
				else
				{
					strAppInfo += "NotLog,";
				}

				if(objAppInfo.ErrRecCount > 0)
				{
					strAppInfo += "Error";
				}
				else
				{
					strAppInfo += "NotError";
				}
			}
			return bRetVal;
		}

		/// <summary>
		/// The applications' ids, in order.
		/// </summary>
		public string[] GetRFIDApps()
		{
			lock(m_AppHashLockObject)
			{
				string[] appIds = new string[m_AppInfoHash.Count];
				m_AppInfoHash.Keys.CopyTo(appIds,0);
				return appIds;
			}
		}
		#endregion Methods

		#region Properties

		/// <summary>
		/// Closes the applications and forgets them; their files stay.
		/// </summary>
		public void Clear()
		{
			lock(m_AppHashLockObject)
			{
				foreach(DictionaryEntry app in m_AppHash)
				{
					((IKTElement)app.Value).Close();
					m_StateChangeWatcher.RemoveApp((string)app.Key);
				}
				m_AppHash.Clear();
				m_AppInfoHash.Clear();
			}
		}

		/// <summary>
		/// True when the application runs.
		/// </summary>
		public bool GetAppStatus(string appId)
		{
			IRFIDApp app = GetRFIDApp(appId);
			return app != null && ((IKTElement)app).State == KTElementStates.Started;
		}
		
		/// <summary>
		/// Closes the application and removes it with its configuration and error report; false
		/// when there is no such application.
		/// </summary>
		public bool DeleteApp(string appId)
		{
			lock(m_AppHashLockObject)
			{
				IRFIDApp app = GetRFIDApp(appId);
				if(app == null)
					return false;
				((IKTElement)app).Close();
				m_AppHash.Remove(appId);
				m_AppInfoHash.Remove(appId);
				m_StateChangeWatcher.RemoveApp(appId);
				DeleteAllLogs(appId);
				CheckIfAppConfigFileExists(appId,true);
				Save();
				return true;
			}
		}

		/// <summary>
		/// Deletes the error report that the application's configuration names.
		/// </summary>
		private void DeleteAllLogs(string appId)
		{
			XmlDocument xDoc = new XmlDocument();
			xDoc.Load(Path.Combine(m_BasePathAppConfig,appId + ".xml"));
			File.Delete(Path.Combine(m_BasePathAppConfig,xDoc.SelectSingleNode("/ListnerAppConfig/LogFileName").InnerText));
		}
		
		//For Windows Service Configurator
		public void DisableApp(string appId)
		{
			IRFIDApp app = GetRFIDApp(appId);
			if(app != null)
				((IKTElement)app).Stop();
		}

		/// <summary>
		/// A copy of the application's configuration; null when it has none.
		/// </summary>
		public Stream GetAppConfiguration(string appId)
		{
			if(!CheckIfAppConfigFileExists(appId,false))
				return null;
			return new MemoryStream(File.ReadAllBytes(Path.Combine(m_BasePathAppConfig,appId + ".xml")));
		}

		/// <summary>
		/// configStream is read but not closed here; the caller keeps ownership of it.
		/// </summary>
		public void SetAppConfiguration(string appId,Stream configStream)
		{
			RFIDAppBaseListener app = (RFIDAppBaseListener)GetRFIDApp(appId);
			if(app == null)
				throw new ListnerException("Application {0} does not exist.",appId);
			app.SetFilterConfiguration(configStream);
		}
		#endregion Properties

		#region FilterStateChange

		private void FilterFactory_OnStateChanged(object sender,StateChangeEventArgs args)
		{
			CheckAppState(null);
		}
		#endregion FilterStateChange

		#region KTElementImplementation
		
		#region KTElementMethods
		public void Dispose()
		{
			Close();
		}

		public void Create()
		{
			Directory.CreateDirectory(m_BasePathAppConfig);
			m_ElementState = KTElementStates.Created;
		}

		/// <summary>
		/// Brings back the applications kept under the base path.
		/// </summary>
		public void Init()
		{
			CreateAppsFromConfig();
			m_ElementState = KTElementStates.Initialized;
		}

		/// <summary>
		/// The applications connect to their filters as they are made; those that Disconnect
		/// left disconnected connect again.
		/// </summary>
		public void Connect()
		{
			lock(m_AppHashLockObject)
			{
				foreach(IKTElement app in m_AppHash.Values)
					if(app.State == KTElementStates.Disconnected)
						app.Connect();
			}
			m_ElementState = KTElementStates.Connected;
		}

		/// <summary>
		/// Starts the applications and the timer that watches their states.
		/// </summary>
		public void Start()
		{
			lock(m_AppHashLockObject)
			{
				foreach(IKTElement app in m_AppHash.Values)
					app.Start();
			}
			m_StateChangeEventTimer = new System.Threading.Timer(new TimerCallback(CheckAppState),null,1000,1000);
			m_ElementState = KTElementStates.Started;
		}

		public void Stop()
		{
			if(m_StateChangeEventTimer != null)
				m_StateChangeEventTimer.Dispose();
			m_StateChangeEventTimer = null;
			lock(m_AppHashLockObject)
			{
				foreach(IKTElement app in m_AppHash.Values)
					app.Stop();
			}
			m_ElementState = KTElementStates.Stopped;
		}

		public void Disconnect()
		{
			lock(m_AppHashLockObject)
			{
				foreach(IKTElement app in m_AppHash.Values)
					app.Disconnect();
			}
			m_ElementState = KTElementStates.Disconnected;
		}

		/// <summary>
		/// Writes the list of applications, with their categories, to RFIDAppFactory.xml.
		/// </summary>
		public void Save()
		{
			XmlDocument xDoc = new XmlDocument();
			XmlElement root = (XmlElement)xDoc.AppendChild(xDoc.CreateElement("RFIDAppFactory"));
			lock(m_AppHashLockObject)
			{
				foreach(DictionaryEntry entry in m_AppInfoHash)
				{
					XmlElement app = (XmlElement)root.AppendChild(xDoc.CreateElement("App"));
					app.SetAttribute("Id",(string)entry.Key);
					app.SetAttribute("Category",(string)entry.Value);
				}
			}
			xDoc.Save(m_ConfigFileName);
		}

		public void Close()
		{
			Stop();
			Clear();
			m_ElementState = KTElementStates.Closed;
		}
		#endregion KTELEMENTMethods            

		#region KTElementProperties
		public KTElementStates State
		{
			get{return m_ElementState;}
		}
		
		/// <summary>
		/// The listener classes that the factory makes; an application's category is one of them.
		/// </summary>
		public string[] ClassNames
		{
			get{return new string[] {typeof(RFIDAppFileListener).Name,typeof(RFIDAppTCPSocketListener).Name};}
		}
		#endregion KTELEMENTProperties
		#endregion KTElementImplementation
        		
	}
}
