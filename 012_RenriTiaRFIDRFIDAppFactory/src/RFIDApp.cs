/*
 * Abstract remotable application whose members satisfy IRFIDApp, IDisposable and IKTElement but
 * carry no behaviour. Every property and record query returns null except State, which returns a
 * freshly constructed default KTElementStates. The AppDescription setter discards its value, and
 * every lifecycle method returns at once. It keeps no state, so the calls can be made in any
 * order.
 */
using System;
using System.IO;
using RenriTia.RFID.KTRFIDApp;

using RenriTia.Core.KTElement;
using RenriTia.Core.RemoteComponent;

namespace RenriTia.RFID.RFIDAppFactory
{
	public abstract class RFIDApp:MarshalByRefObject,IRFIDApp,IDisposable,IKTElement
	{
		#region Methods
		public RFIDApp()
		{
		}
	
		/// <summary>
		/// A null lease keeps remoting from disconnecting this object after idle time.
		/// </summary>
		public override object InitializeLifetimeService()
		{
			// No expiry
			return null;
		}
		
		#region PropertiesImplementation
		public string[] FilterIds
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
		
		public string AppName
		{
			get
			{
				return null;
			}
		}
		
		public string[] TellLogRecords(int recCount)
		{
			return null;
		}
		#endregion
		
		#region EventDeclarationImplementation
		private StateChangeEventHandler m_StateChanged;
		/// <summary>
		/// Both accessors are empty, so added handlers are never stored and m_StateChanged stays
		/// null.
		/// </summary>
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
		
		#region PropertiesImprl
		public string AppId
		{
			get
			{
				return null;
			}
		}
		
		public System.IO.Stream GetConfigFromFactory
		{
			get {return null;}
		}
		
		public string[] TellErrorRecords(int recCount)
		{
			return null;
		}
		
		public string AppCategory
		{
			get
			{
				return null;
			}			
		}
		
		public void Dispose()
		{
			
		}
		
		public void Start()
		{

		}		
		#endregion KTELEMENTIMPL
		
		#region Properties KTELEMENT
		
		public KTElementStates State
		{
			get
			{
				return new KTElementStates();
			}
		}
		
		public void Init()
		{
		}
		
		public void Disconnect()
		{
		}
		
		public void Create()
		{
		}
		
		public void Close()
		{
		}
		
		public void Connect()
		{
		}
		
		public void Stop()
		{
		}
		
		public string[] ClassNames
		{
			get
			{
				return null;
			}
		}

		public void Save()
		{
		}
		#endregion
		#endregion
	}
}
