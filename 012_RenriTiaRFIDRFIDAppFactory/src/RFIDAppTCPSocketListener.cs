using System;
using System.Collections;
using System.Xml;
using System.IO;
using System.Text;
using RenriTia.Core.KTElement;
using RenriTia.Core.Logger;
using RenriTia.Core.Utils;
using System.Net.Sockets;
using RenriTia.RFID;
using Listner = RenriTia.Application.ListnerApplication;


namespace RenriTia.RFID.RFIDAppFactory
{
	/// <summary>
	/// Listener that receives tag arrays through EvtDataHandler and passes them on over a TCP
	/// connection set by protocol, host and port: one RFIDEvent element per filter event, written
	/// in packets of PacketSize bytes.
	/// </summary>
	public class RFIDAppTCPSocketListener : RFIDAppBaseListener
	{
		
		#region private data

		/// <summary>
		/// Guards filterEventIndex so that two event batches never take the same index.
		/// </summary>
		private   Object TCPacketIndexLock = new Object();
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
		private Object evtHandleLock = new Object();
		private Object genXMLLock = new Object();

		
		#endregion private data

		#region trace log
		private static readonly ITraceLog m_Log;
		#endregion

		static RFIDAppTCPSocketListener()
		{
			m_Log = TraceLogManager.GetLogger(typeof(RFIDAppTCPSocketListener));
		}

		//constructor
		#region constructor
		public RFIDAppTCPSocketListener(IRFIDFilterFactory filterFactory, string appId, string configBasePath) : 
			base(filterFactory, appId, configBasePath)
		{
		} //RFIDAppTCPSocketListener()
		
		
		public RFIDAppTCPSocketListener(IRFIDFilterFactory filterFactory, 
			string appId, Stream configStream, string configBasePath) : 
			base(filterFactory,
				appId,
				configStream,
				configBasePath)
		{
		} //RFIDAppTCPSocketListener()
		#endregion constructor

		/// <summary>
		/// Closes the connection; the next tags connect to the new host and port.
		/// </summary>
		public override void SetFilterConfiguration(Stream configStream)
		{
			lock(evtHandleLock)
			{
				CloseInfo();
				base.SetFilterConfiguration(configStream);
			}
		}
		public override void LoadConfigFile(XmlDocument xDoc)
		{
			base.LoadConfigFile(xDoc);
			XmlElement settings = (XmlElement)xDoc.SelectSingleNode("/ListnerAppConfig/TCPListnerSettings");
			if(settings == null)
				throw new ListnerException("The configuration of {0} has no TCPListnerSettings.",AppId);
			m_Protocol = settings.GetAttribute("Protocol");
			m_Host = settings.GetAttribute("Host");
			m_Port = Convert.ToInt32(settings.GetAttribute("Port"));
			m_PacketSize = settings.GetAttribute("PacketSize").Length > 0 ? Convert.ToInt32(settings.GetAttribute("PacketSize")) : 0;
		}
		/// <summary>
		/// The tags by their filter event id.
		/// </summary>
		private Hashtable eventWiseTags(Listner.TAGWrapper[] wsTags)
		{
			Hashtable events = new Hashtable();
			foreach(Listner.TAGWrapper tag in wsTags)
			{
				string eventId = tag.filterEventID == null ? "" : tag.filterEventID;
				if(events[eventId] == null)
					events[eventId] = new ArrayList();
				((ArrayList)events[eventId]).Add(tag);
			}
			return events;
		}
		/// <summary>
		/// Sends the XML of each event; a connection error goes to the error report, and the tags
		/// are dropped.
		/// </summary>
		public override void EvtDataHandler(Listner.TAGWrapper[] wsTags)
		{
			lock(evtHandleLock)
			{
				string statusMsg;
				if(!isTCPClientConnected && !connectTCP(out statusMsg))
				{
					writeStatusFile(statusMsg);
					return;
				}
				foreach(ArrayList eventTags in eventWiseTags(wsTags).Values)
				{
					Stream xml = generateXML((Listner.TAGWrapper[])eventTags.ToArray(typeof(Listner.TAGWrapper)));
					try
					{
						byte[] packet = new byte[m_PacketSize > 0 ? m_PacketSize : (int)xml.Length];
						int count;
						while((count = xml.Read(packet,0,packet.Length)) > 0)
							m_TcpStream.Write(packet,0,count);
					}
					catch(IOException ex)
					{
						CloseInfo();
						writeStatusFile("Sending to " + m_Host + ":" + m_Port + " failed. " + ex.Message);
						return;
					}
				}
			}
			base.EvtDataHandler(wsTags);
		}
		
		public override void CloseInfo()
		{
			if(m_TcpStream != null)
				m_TcpStream.Close();
			if(m_TcpClient != null)
				m_TcpClient.Close();
			m_TcpStream = null;
			m_TcpClient = null;
			isTCPClientConnected = false;
			base.CloseInfo();
		}

		#region XML generation
		/// <summary>
		/// An RFIDEvent element with the event's sequence number, ids and type, and its tags.
		/// </summary>
		private Stream generateXML(Listner.TAGWrapper[] wsTags)
		{
			lock(genXMLLock)
			{
				MemoryStream xmlStream = new MemoryStream();
				XmlTextWriter xmlWriter = new XmlTextWriter(xmlStream,new UTF8Encoding(false));
				xmlWriter.WriteStartElement("RFIDEvent");
				xmlWriter.WriteAttributeString("SequenceNo",createSequenceNo());
				xmlWriter.WriteAttributeString("AppId",AppId);
				xmlWriter.WriteAttributeString("EventId",wsTags[0].filterEventID);
				xmlWriter.WriteAttributeString("EventType",wsTags[0].filterEventType.ToString());
				xmlWriter.WriteAttributeString("FilterId",wsTags[0].filterId);
				xmlWriter.WriteAttributeString("FilterName",wsTags[0].filterName);
				if(wsTags[0].filterEventType == FilterEvent.AggregateReceived)
					aggregateTagXML(wsTags,xmlWriter);
				else
					passThroughTagXML(wsTags,xmlWriter);
				xmlWriter.WriteEndElement();
				xmlWriter.Flush();
				xmlStream.Position = 0;
				return xmlStream;
			}
		} //generateXML()

		/// <summary>
		/// The tags now in front of the reader: who they are and where.
		/// </summary>
		private void aggregateTagXML(Listner.TAGWrapper[] wsTags, XmlTextWriter xmlWriter) 
		{
			foreach(Listner.TAGWrapper tag in wsTags)
			{
				xmlWriter.WriteStartElement("Tag");
				xmlWriter.WriteAttributeString("SerialNo",tag.tagSerialNo);
				xmlWriter.WriteAttributeString("TagName",tag.tagName);
				xmlWriter.WriteAttributeString("ReaderId",tag.readerId);
				xmlWriter.WriteAttributeString("TimeStamp",tag.timeStamp);
				xmlWriter.WriteEndElement();
			}
		}
		/// <summary>
		/// The tags as read, with the report set, the antenna, the read count and the data in hex.
		/// </summary>
		private void passThroughTagXML(Listner.TAGWrapper[] wsTags, XmlTextWriter xmlWriter) 
		{ 
			xmlWriter.WriteAttributeString("ReportSet",wsTags[0].reportSet);
			foreach(Listner.TAGWrapper tag in wsTags)
			{
				xmlWriter.WriteStartElement("Tag");
				xmlWriter.WriteAttributeString("SerialNo",tag.tagSerialNo);
				xmlWriter.WriteAttributeString("TagName",tag.tagName);
				xmlWriter.WriteAttributeString("VendorName",tag.vendorName);
				xmlWriter.WriteAttributeString("ReaderId",tag.readerId);
				xmlWriter.WriteAttributeString("AntennaId",tag.antennaId);
				xmlWriter.WriteAttributeString("ReadCount",tag.readCount.ToString());
				xmlWriter.WriteAttributeString("TimeStamp",tag.timeStamp);
				xmlWriter.WriteAttributeString("Data",tag.tagData == null ? "" : BitConverter.ToString(tag.tagData).Replace("-",""));
				xmlWriter.WriteEndElement();
			}
		}
		#endregion

		private string createSequenceNo()
		{
			lock(TCPacketIndexLock)
			{
				filterEventIndex++;
				return filterEventIndex.ToString("D10");
			}
		}
		
		/// <summary>
		/// On failure statusMsg carries the reason, and it is never null once this returns.
		/// </summary>
		private bool connectTCP(out string statusMsg)
		{
			statusMsg = "";
			if(string.Compare(m_Protocol,"TCP",true) != 0)
			{
				statusMsg = "Protocol " + m_Protocol + " is not supported.";
				return false;
			}
			try
			{
				m_TcpClient = new TcpClient(m_Host,m_Port);
				m_TcpStream = m_TcpClient.GetStream();
				isTCPClientConnected = true;
				AddRecord(mQLog,"Connected to " + m_Host + ":" + m_Port + ". " + CurrentDateTime());
				return true;
			}
			catch(SocketException ex)
			{
				statusMsg = "Could not connect to " + m_Host + ":" + m_Port + ". " + ex.Message;
				return false;
			}
		}

		/// <summary>
		/// The error goes to the error records and the error report.
		/// </summary>
		private void writeStatusFile(string errMsg)
		{
			m_Log.Warn(errMsg);
			AddRecord(mQError,errMsg + " " + CurrentDateTime());
		}
	} //class RFIDAppTCPSocketListener
} //namespace RenriTia.RFID.RFIDAppFactory
