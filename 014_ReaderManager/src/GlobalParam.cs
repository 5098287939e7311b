/*
 * Holds process-wide static state shared by the reader manager forms: a reader factory, a
 * name-to-window table, the gateway and node collections, and temporary values kept while a
 * configuration is being entered. The window lookups create a form only on the first request for a
 * name and return the cached form after that. The XML helpers walk an RFIDConfig document
 * depth-first to find an element by name, either returning it or overwriting its inner XML and
 * handing back the updated text. Uniqueness checks scan gwArray and nodeArray for clashes of IP
 * and port, gateway and node number, or serial port. The string fields hold XML configuration
 * templates that callers edit with ChangeXMLTagVaue.
 */
using System;
using RenriTia.RFID;
using System.Collections;
using System.Windows.Forms;

namespace ReaderManager
{
	/// <summary>
	/// Global application state and reader configuration templates.
	/// </summary>
	public class GlobalParam
	{
		/// <summary>
		/// Starts as null and nothing in this class assigns it, so it must be set before anything
		/// uses it.
		/// </summary>
		public static IRFIDReaderFactory readerFactory = null;
		/// <summary>
		/// One table keyed by reader name serves both getGWWindowInstance and
		/// getReaderWindowInstance, so a name holds a single window of either form type.
		/// </summary>
		public static Hashtable objHashReaderWindow = new Hashtable();
		public static Hashtable objHashReader = new Hashtable();
		private static int iTempNode = 0;

		//temp value for condition check
		private static string sTempGW = "";
		private static string sTempIP = "";
		private static string sTempPort = "";
		private static string sTempCOM = "";
		/// <summary>
		/// Starts as true, unlike the other temporary values, which start empty or zero.
		/// </summary>
		private static bool bSetParam = true;
		public static GatewayArray gwArray = new GatewayArray();
		public static NodeArray nodeArray = new NodeArray ();

		/// <summary>
		/// These accessors do no validation and simply expose whatever value the last caller
		/// stored.
		/// </summary>
		public static string TempGateway
		{
			get{return sTempGW;}
			set{sTempGW = value;}
		}
		public static string TempIP
		{
			get{return sTempIP;}
			set{sTempIP = value;}
		}
		public static string TempPort
		{
			get{return sTempPort;}
			set{sTempPort = value;}
		}
		public static int TempNode
		{
			get{return iTempNode;}
			set{iTempNode = value;}
		}
		public static string TempCOM
		{
			get{return sTempCOM;}
			set{sTempCOM = value;}
		}
		public static bool ParamSet
		{
			get{return bSetParam;}
			set{bSetParam = value;}
		}
			#region Configuration Template

		//this function returns a new ReaderWindow or the exisiting ReaderWindow of a reader
		public static frmGWWindow getGWWindowInstance(string sReaderName)
		{
			// Stays null if the cast below fails, and that null is what the catch returns.
			frmGWWindow readerWindow =null;
			try
			{
				// A repeated name reuses the cached form, so anything set on it survives between
				// calls.
				if (objHashReaderWindow.ContainsKey(sReaderName)) 
					readerWindow = (frmGWWindow)objHashReaderWindow[sReaderName];
				else
				{
					readerWindow = new frmGWWindow();
					readerWindow.Tag = sReaderName;
					// ContainsKey above keeps this Add from meeting a duplicate key on the normal
					// path.
					objHashReaderWindow.Add(sReaderName, readerWindow);
				}
				return readerWindow;
			}
			catch
			{
				// If the stored window is of the other form type, the cast throws and the caller
				// gets null. If Add throws instead, the caller gets a new window that was never
				// registered.
				return readerWindow;
			}
		}
		#endregion

        /// <summary>
        /// Same lookup as getGWWindowInstance but for frmReaderWindow, sharing objHashReaderWindow;
        /// a name already mapped to a gateway window fails the cast and yields null.
        /// </summary>
        public static frmReaderWindow getReaderWindowInstance(string sReaderName)
        {
            frmReaderWindow readerWindow = null;
            try
            {
                if (objHashReaderWindow.ContainsKey(sReaderName))
                    readerWindow = (frmReaderWindow)objHashReaderWindow[sReaderName];
                else
                {
                    readerWindow = new frmReaderWindow();
                    readerWindow.Tag = sReaderName;
                    objHashReaderWindow.Add(sReaderName, readerWindow);
                }
                return readerWindow;
            }
            catch
            {
                return readerWindow;
            }
        }
		// replacing the desired node in xml file
		public static System.Xml.XmlNode ChangeValue(System.Xml.XmlNode xNode, string TagName, string TagValue )
		{
			// Depth-first walk that returns the node it was given. At each parent only the first
			// direct child with TagName is changed and its later siblings are skipped, but the
			// walk still continues into other subtrees.
			for (int i = 0; i < xNode.ChildNodes.Count ; i++)
			{
				if (xNode.ChildNodes[i].Name == TagName)
				{
					System.Xml.XmlNode xchildNoode = xNode.ChildNodes[i];
					// InnerXml parses TagValue as markup, so a value containing '<' or '&' is read
					// as XML rather than stored as literal text.
					xchildNoode.InnerXml = TagValue;
					xNode.ReplaceChild(xchildNoode, xNode.ChildNodes[i]);
					break;
				}
				else
				{
					System.Xml.XmlNode xchildNoode = xNode.ChildNodes[i];
					xchildNoode = ChangeValue (xchildNoode, TagName, TagValue);
					xNode.ReplaceChild(xchildNoode, xNode.ChildNodes[i]);
					// The recursive call returns the child it was passed, so this test is false
					// for a non-matching child and the loop moves on to the next sibling.
					if (xchildNoode.Name == TagName)
						break;
				}
			}
			return xNode;
		}

		/// <summary>
		/// Parses XmlString, edits it under the RFIDConfig root, and writes the whole document back
		/// through the ref parameter. If the string fails to parse or has no RFIDConfig root, the
		/// error is rethrown and XmlString keeps its old value.
		/// </summary>
		public static void ChangeXMLTagVaue(ref string XmlString, string TagName, string TagValue)
		{
			System.Xml.XmlDocument xDocument = new System.Xml.XmlDocument();
			try
			{
				xDocument.LoadXml(XmlString);
				System.Xml.XmlNode xNode = xDocument.SelectSingleNode("RFIDConfig");
				xNode = ChangeValue(xNode, TagName,TagValue);
				xDocument.ReplaceChild(xNode, xDocument.SelectSingleNode ("RFIDConfig"));
				XmlString = xDocument.InnerXml;
			}
			catch
			{
				throw;
			}
		}
		// check for existing entry
		public static bool NotUsedIP(string IPAddress, string Port)
		{
			// Returns false as soon as any gateway or node has this exact IP and port pair. The
			// comparison is ordinal string equality, so "2101" and " 2101" count as different.
			for (int i = 0; i < gwArray.Count; i++)
			{
				GateWay gw = gwArray[i];
				if (gw.HostIP == IPAddress &&
					gw.HostPort == Port)
					return false;
			}

			for (int i = 0; i < nodeArray.Count ; i++)
			{
				ReaderNode rd = nodeArray[i];
				if (rd.HostIP == IPAddress &&
					rd.HostPort == Port)
					return false;
			}
			return true;
		}

		//check for existing entry
		public static bool NotUsedNode(string gatewayID, int nodeNum)
		{
			// Only nodes are checked, and both fields must match. For example, gateway "G1" node 3
			// is free even when "G2" node 3 exists.
			for (int i = 0; i < nodeArray.Count ; i++)
			{
				ReaderNode rd = nodeArray[i];
				if (rd.GatewayID == gatewayID &&
					rd.NodeNumber == nodeNum)
					return false;
			}
			return true;
		}

		//check xml tags
		public static System.Xml.XmlNode GetXmlTag(System.Xml.XmlNode xNode, string TagName)
		{
			// Returns the first element named TagName in depth-first order. If there is none it
			// returns the node passed in, so callers must check Name to tell whether a match was
			// found.
			for (int i = 0; i < xNode.ChildNodes.Count ; i++)
			{
				if (xNode.ChildNodes[i].Name == TagName)
				{
					xNode = xNode.ChildNodes[i];
					break;
				}
				else
				{
					System.Xml.XmlNode xchildNoode = xNode.ChildNodes[i];
					xchildNoode = GetXmlTag(xchildNoode, TagName);
					// A recursive result only carries TagName when a descendant matched; otherwise
					// it is the child itself, and the search goes on to the next sibling.
					if (xchildNoode.Name == TagName)
					{
						xNode = xchildNoode;
						break;
					}
				}
			}
			return xNode;
		}

		//check for existing entry
		public static bool NotUsedCOM(string COM)
		{
			// Only nodes whose GatewayID is the empty string are compared, so a node under a
			// gateway with the same COMPort does not block that port.
			for (int i = 0; i < nodeArray.Count; i++)
			{
				ReaderNode rd = nodeArray[i];
				if (rd.GatewayID == "" && 
					rd.COMPort == COM)
					return false;
			}
			return true;
		}

		// check if an ip address
		public static bool IsIPAddress(string IPAddress)
		{
			string[] IPBytes;
			int i, value;
			// A null argument throws here, outside the try. A string of four dot-separated numbers
			// from 0 to 255 passes; three parts fail the count, a part of 300 fails the range, and
			// an empty or non-numeric part fails the Int16 conversion.
			IPBytes = IPAddress.Split('.');
			if (IPBytes.Length != 4) return false;
			for (i = 0; i < IPBytes.Length; i++)
			{
				try
				{
					value = Convert.ToInt16(IPBytes[i].ToString());
					if (value < 0 || value > 255)
						return false;
				}
				catch
				{
					return false;
				}
			}
			return true;
		}

		/// <summary>
		/// These templates are public static mutable strings, so passing one by ref to
		/// ChangeXMLTagVaue changes it for every later reader of the field. This one has an empty
		/// RFIDHostIp and a default port.
		/// </summary>
		public static string xmlFileGateWay = @"<?xml version='1.0' encoding='utf-8'?>
		<RFIDConfig xmlns:xsi='http://www.w3.org/2001/XMLSchema-instance'>
		<EMSConfig>
		<ABXProtocol>Gateway</ABXProtocol>
		<UsingMUX32>false</UsingMUX32>
		<Communication>Ethernet</Communication>
		</EMSConfig>
		<EtherSettings>
		<RFIDHostIp></RFIDHostIp>
		<RFIDHostPort>2101</RFIDHostPort>
		</EtherSettings>
		<ReaderInfo>
		<Vendor>EMS</Vendor>
		<Model>GWY-01-TCP-01</Model>
		</ReaderInfo>
		</RFIDConfig>";

		/// <summary>
		/// Multiplexed-serial node template whose MuxSettings holds an empty MuxReaderId and NodeNo
		/// 1. The commented-out EmulationType is a comment node that the tag walkers visit but
		/// never match by name.
		/// </summary>
		public static string xmlFileNodes = @"<?xml version='1.0' encoding='utf-8' ?>
		<RFIDConfig xmlns:xsi='http://www.w3.org/2001/XMLSchema-instance'>
		<EMSConfig>
		<ABXProtocol>ABX Fast, without CheckSum</ABXProtocol>
		<UsingMUX32>false</UsingMUX32>
		<!--<EmulationType>LRP75/76</EmulationType>-->
		<TagType>Mifare</TagType>
		<ContinuousRead>
		<ContinuousAddr>0</ContinuousAddr>
		<ContinuousLength>0</ContinuousLength>
		<ContinuousDelay>0</ContinuousDelay>
		</ContinuousRead>
		<OperatingMode>Normal Mode</OperatingMode>
		<CommunicationMedia>RS232</CommunicationMedia>
		<Communication>Mux</Communication>
		<MuxSettings>
		<MuxReaderId></MuxReaderId>
		<NodeNo>1</NodeNo>
		<TagPresence>false</TagPresence>
		</MuxSettings>		
		<ReleaseInfo>
		<MajorRelease>0</MajorRelease>
		<MinorRelease>0</MinorRelease>
		<CorrectionRelease>0</CorrectionRelease>
		<PointRelease>0</PointRelease>
		</ReleaseInfo>
		</EMSConfig>
  
		<portSettings>
		<BaudRate>9600</BaudRate>
		<DataBits>8</DataBits>
		<StopBits>1</StopBits>
		<Parity>None</Parity>
		<ComPort>COM1</ComPort>
		</portSettings>
  	
		<ReaderInfo>
		<Vendor>EMS</Vendor>
		<Model>HF-0405-485-01</Model>
		</ReaderInfo>
		</RFIDConfig>";

		/// <summary>
		/// Serial variant with no MuxSettings section, so a change by name to MuxReaderId or NodeNo
		/// finds no element and edits nothing.
		/// </summary>
		public static string xmlFile232Nodes = @"<?xml version='1.0' encoding='utf-8' ?>
		<RFIDConfig xmlns:xsi='http://www.w3.org/2001/XMLSchema-instance'>
		<EMSConfig>
		<ABXProtocol>ABX Standard</ABXProtocol>
		<UsingMUX32>false</UsingMUX32>
		<!--<EmulationType>LRP75/76</EmulationType> -->
		<TagType>Mifare</TagType>
		<ContinuousRead>
		<ContinuousAddr>0</ContinuousAddr>
		<ContinuousLength>0</ContinuousLength>
		<ContinuousDelay>0</ContinuousDelay>
		</ContinuousRead>
		<OperatingMode>Normal Mode</OperatingMode>
		<CommunicationMedia>RS232</CommunicationMedia>
		<Communication>Serial</Communication>
		<ReleaseInfo>
		<MajorRelease>0</MajorRelease>
		<MinorRelease>0</MinorRelease>
		<CorrectionRelease>0</CorrectionRelease>
		<PointRelease>0</PointRelease>
		</ReleaseInfo>
		
		</EMSConfig>
		<portSettings>
		<BaudRate>9600</BaudRate>
		<DataBits>8</DataBits>
		<StopBits>1</StopBits>
		<Parity>None</Parity>
		<ComPort>COM1</ComPort>
		</portSettings>
		<ReaderInfo>
		<Vendor>EMS</Vendor>
		<Model>HF-0405-232-01</Model>
		</ReaderInfo>
		</RFIDConfig>";

		/// <summary>
		/// Includes both EtherSettings and portSettings plus an Authentication block. Its single
		/// Antenna element is the one a by-name change would reach.
		/// </summary>
		public static string xmlAlienReader = @"<?xml version='1.0' encoding='utf-8'?>
		<RFIDConfig xmlns:xsi='http://www.w3.org/2001/XMLSchema-instance'>
		<EtherSettings>
		<RFIDHostIp>192.168.0.102</RFIDHostIp>
		<RFIDHostPort>6000</RFIDHostPort>
		</EtherSettings>
		<portSettings>
		<BaudRate>9600</BaudRate>
		<DataBits>8</DataBits>
		<StopBits>1</StopBits>
		<Parity>None</Parity>
		<ComPort>COM1</ComPort>
		</portSettings>
		<Authentication>
		<UserName>alien</UserName>
		<Password>password</Password>
		</Authentication>
		<ALIENConfig>
		<Communication>Ethernet</Communication>
		<ReaderOperationMode>Autonomous</ReaderOperationMode>
		<SelectedAntennas>
		<Antenna>Antenna0</Antenna>
		</SelectedAntennas>
		<CombineAntennaTagReads>true</CombineAntennaTagReads>
		<AntennaSequence>0</AntennaSequence>
		</ALIENConfig>
		<ReaderInfo>
		<Vendor>ALIEN</Vendor>
		<Model>ALR9780</Model>
		</ReaderInfo>
		</RFIDConfig>";

		/// <summary>
		/// Lists four Antenna elements under one parent; ChangeValue and GetXmlTag each reach only
		/// the first of them.
		/// </summary>
		public static string xmlSAMSysReader = @"<?xml version='1.0' encoding='utf-8'?>
		<RFIDConfig xmlns:xsi='http://www.w3.org/2001/XMLSchema-instance'>
		<SAMSysConfig>
		<Communication>Ethernet</Communication>
		<RFMode>RF Polled</RFMode>
		<SelectedAntennas>
		<Antenna>Antenna1</Antenna>
		<Antenna>Antenna2</Antenna>
		<Antenna>Antenna3</Antenna>
		<Antenna>Antenna4</Antenna>
		</SelectedAntennas>
		<RFWhenIdle>false</RFWhenIdle>
		<AntennasInReverseOrder>false</AntennasInReverseOrder>
		<AntennaHopping>false</AntennaHopping>
		<MUXFailureMessages>false</MUXFailureMessages>
		<InventoryOperations>1</InventoryOperations>
		<TagAlertBeeper>false</TagAlertBeeper>
		<TagTypeSelected>EMM 4102 - (T_EM)</TagTypeSelected>
		<DigitalIO>false</DigitalIO>
		<TagRFIO>false</TagRFIO>
		<AntennaReporting>false</AntennaReporting>
		<RFGateIO>false</RFGateIO>
		<QueueTagInventory>false</QueueTagInventory>
		<InventoryReportInterval>1</InventoryReportInterval>
		<DigitalIOPulseLength>5</DigitalIOPulseLength>
		</SAMSysConfig>
		<EtherSettings>
		<RFIDHostIp>192.168.0.62</RFIDHostIp>
		<RFIDHostPort>6000</RFIDHostPort>
		</EtherSettings>
		<portSettings>
		<BaudRate>9600</BaudRate>
		<DataBits>8</DataBits>
		<StopBits>1</StopBits>
		<Parity>None</Parity>
		<ComPort>COM1</ComPort>
		</portSettings>
		<ReaderInfo>
		<Vendor>SAMSys</Vendor>
		<Model>MP9320</Model>
		</ReaderInfo>
		</RFIDConfig>";
	}

}
