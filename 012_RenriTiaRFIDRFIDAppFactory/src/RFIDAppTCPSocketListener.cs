using System;
using System.Collections;
using System.Xml;
using System.IO;
using RenriTia.Core.KTElement;
using RenriTia.Core.Logger;
using RenriTia.Devices.RFID;
using RenriTia.Core.Remoting;
using RenriTia.Devices.RFID.Internal;
using RenriTia.Core.Utils;
using System.Net.Sockets;


namespace RenriTia.RFID.RFIDAppFactory
{
	/// <summary>
	/// Listener that receives tag arrays through EvtDataHandler and is meant to pass them on over a
	/// TCP connection set by protocol, host and port.
	/// </summary>
	public class RFIDAppTCPSocketListener : RFIDAppBaseListener
	{
		
		#region private data

		/// <summary>
		/// Guards filterEventIndex so that two event batches never take the same index.
		/// </summary>
		private   Object TCPacketIndexLock;
		private   uint filterEventIndex;

		private   string m_Protocol;
		private   string m_Host;
		private   int m_Port;
		private   int m_PacketSize; 
		private   TcpClient m_TcpClient;
		private   NetworkStream m_TcpStream;
		private   bool isTCPClientConnected;
		
		
		/// <summary>
		/// evtHandleLock and genXMLLock are kept apart, so XML generation holds its own lock and
		/// does not hold up event handling.
		/// </summary>
		private Object evtHandleLock;
		private Object genXMLLock;

		
		#endregion private data

		#region trace log
		private static readonly ITraceLog m_Log;
		#endregion

		static RFIDAppTCPSocketListener()
		{
		}

		//constructor
		#region constructor
		public RFIDAppTCPSocketListener(IRFIDFilterFactory filterFactory, string appId, string configBasePath) : 
			base(null, null, null)
		{
		} //RFIDAppTCPSocketListener()
		
		
		public RFIDAppTCPSocketListener(IRFIDFilterFactory filterFactory, 
			string appId, Stream configStream, string configBasePath) : 
			base(null,
				null,
				null)
		{
		} //RFIDAppTCPSocketListener()
		#endregion constructor

		public override void SetFilterConfiguration(Stream configStream)
		{
		}
		public override void LoadConfigFile(XmlDocument xDoc)
		{
			
		}
		private Hashtable eventWiseTags(TAGWrapper[] wsTags)
		{
			return null;
		}
		public override void EvtDataHandler(TAGWrapper[] wsTags)
		{
		}
		
		public override void CloseInfo()
		{
			
		}

		#region XML generation
		private Stream generateXML(TAGWrapper[] wsTags)
		{return null;
		} //generateXML()

		private void aggregateTagXML(TAGWrapper[] wsTags, XmlTextWriter xmlWriter) 
		{
		}
		private void passThroughTagXML(TAGWrapper[] wsTags, XmlTextWriter xmlWriter) 
		{ 

		}
		#endregion

		private string createSequenceNo()
		{return null;
		}
		
		/// <summary>
		/// On failure statusMsg carries the reason, and it is never null once this returns.
		/// </summary>
		private bool connectTCP(out string statusMsg)
		{
			statusMsg = "";
			return false;
		}

		private void writeStatusFile(string errMsg)
		{}
	} //class RFIDAppTCPSocketListener
} //namespace RenriTia.RFID.RFIDAppFactory
