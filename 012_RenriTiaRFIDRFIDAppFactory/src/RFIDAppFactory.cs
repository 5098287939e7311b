using System;
using System.IO;
using RenriTia.Core.Logger;
using System.Threading;
using System.Collections;
using System.Collections.Generic;
using RenriTia.RFID.KTRFIDApp;
using Utils;

using RenriTia.Core.RemoteComponent;
using RenriTia.Core.KTElement;

namespace RenriTia.RFID.RFIDAppFactory
{
	/// <summary>
	/// Remoted factory holding application lookups; all shown operations are empty and return null,
	/// false or nothing.
	/// </summary>
	public class RFIDAppFactory : MarshalByRefObject, IRFIDAppFactory, IDisposable, IKTElement
		{
		//private field declaration :
		private IRFIDFilterFactory  m_FilterFactory;
		private Hashtable m_AppHash;
		private SortedList m_AppInfoHash;
		private object m_AppHashLockObject;
		private     object      OnStateChangedLockObj;
		private static readonly ITraceLog m_Log;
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
		}

		public RFIDAppFactory(IRFIDFilterFactory filterFactory,string basePath) 
		{
		}

		private void InitRFIDAppFactory(IRFIDFilterFactory filterFactory)
		{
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
			return null;
		}

		private IRFIDApp AddApp(string appId, string appCategory, Stream configStream, bool startKTElement)
		{
			return null;
		}

		private bool CheckIfAppConfigFileExists(string appId,bool deleteFile)
		{
			return false;
		}
        
		private void RFIDAppFactory_OnStateChanged(object sender,StateChangeEventArgs args)
		{
		}

		private void CreateAppsFromConfig()
		{
		}
  
		private void CheckAppState(object obj)
		{
		        
		}
		#endregion Methods    

		#region StateChangeEventMethodImplementation
		
		#region EventDeclarationImplementation
		private StateChangeEventHandler m_StateChanged;
		public event StateChangeEventHandler _StateChanged
		{
            add
			{
			}
			remove
			{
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
			}
			remove
			{
			}
		}
		#endregion
		
		#region EventFireImpl
		private void FireEventStateChanged(RFIDElementStateHash changedAppsHash)
		{
		}

		private void FireEventStateChanged()
		{
		}

		static void StateChangeEventHandlerCallback(IAsyncResult iResult) 
		{ 
		} 

		private void FireEvent(object lockObj,ref StateChangeEventHandler handler,StateChangeEventArgs args)
		{
		}
		#endregion
		#endregion

		#region Methods
		/// <summary>
		/// Always returns null, whatever the appId, so callers cannot tell an unknown id from a
		/// known one.
		/// </summary>
		public IRFIDApp GetRFIDApp(string appId)
		{
			return null;
		}
        
		public IRFIDApp GetOrCreateApp(string appId,string appCategory)
		{
			return null;
		}

		public IRFIDApp GetOrCreateApp(string appId,string appCategory,Stream configStream)
		{
			return null;
		}

		/// <summary>
		/// The shorter overloads and this one all return null; none creates or registers an app.
		/// </summary>
		public IRFIDApp GetOrCreateApp(string appId,string appCategory,Stream configStream,bool startKTElement)
		{
			return null;
		}

		public AppInfo GetAppInfo(string appId)
		{
			return null;
		}
        
		/// <summary>
		/// Returns false with strAppInfo set to an empty string when GetAppInfo gives null, which
		/// is always the case as shown.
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

				// Only State equal to 2 yields ASData; every other value, including 0 and negative
				// values, yields NotASData.
				if(objAppInfo.State == 2)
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

		public string[] GetRFIDApps()
		{
			return null;
		}
		#endregion Methods

		#region Properties

		public void Clear()
		{
		}

		public bool GetAppStatus(string appId)
		{
			return false;
		}
		
		/// <summary>
		/// Always returns false, meaning nothing is deleted, and no config file or logs are
		/// removed.
		/// </summary>
		public bool DeleteApp(string appId)
		{
			return false;
		}

		private void DeleteAllLogs(string appId)
		{
		}
		
		//For Windows Service Configurator
		public void DisableApp(string appId)
		{
		}

		public Stream GetAppConfiguration(string appId)
		{
			return null;
		}

		/// <summary>
		/// configStream is neither read nor closed here; the caller keeps ownership of it.
		/// </summary>
		public void SetAppConfiguration(string appId,Stream configStream)
		{
		}
		#endregion Properties

		#region FilterStateChange

		private void FilterFactory_OnStateChanged(object sender,StateChangeEventArgs args)
		{
		}
		#endregion FilterStateChange

		#region KTElementImplementation
		
		#region KTElementMethods
		public void Dispose()
		{
		}

		public void Create()
		{
            
		}

		public void Init()
		{
		}

		public void Connect()
		{
		}

		public void Start()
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
		/// Returns a new default state on every read.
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
        		
	}
}
