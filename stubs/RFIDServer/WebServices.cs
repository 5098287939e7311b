// Stand-in for the RFID middleware's filter and reader web services, over the stand-in's own
// filters, readers and tag field. Their contracts are the client proxies of 008 (WSFilter) and
// 015 (localhost); SoapHost answers their requests with the methods of the same names here.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Threading;
using RenriTia.RFID;
using WSF = RenriTia.Tools.FilterWSClient.WSFilter;
using WSR = RenriTia.Tools.WebServiceClient.localhost;

namespace RFIDServer
{
	/// <summary>The tags a client session has received and not yet polled.</summary>
	public class TagSession
	{
		private const int MaxQueued = 1000;
		private readonly Queue<KeyValuePair<string, RFIDTag>> tags = new Queue<KeyValuePair<string, RFIDTag>>();
		public readonly string SourceId;
		public Delegate Handler;

		public TagSession(string sourceId)
		{
			SourceId = sourceId;
		}

		public void Add(string eventType, Hashtable paramHash)
		{
			RFIDTag[] received = paramHash == null ? null : paramHash["Tags"] as RFIDTag[];
			if (received == null)
				return;
			lock (tags)
			{
				foreach (RFIDTag tag in received)
					if (tags.Count < MaxQueued)
						tags.Enqueue(new KeyValuePair<string, RFIDTag>(eventType, tag));
				Monitor.PulseAll(tags);
			}
		}

		/// <summary>Up to count tags, waiting up to timeout milliseconds for the first.</summary>
		public List<KeyValuePair<string, RFIDTag>> Take(int count, int timeout)
		{
			List<KeyValuePair<string, RFIDTag>> taken = new List<KeyValuePair<string, RFIDTag>>();
			lock (tags)
			{
				if (tags.Count == 0)
					Monitor.Wait(tags, Math.Max(timeout, 0));
				while (tags.Count > 0 && taken.Count < count)
					taken.Add(tags.Dequeue());
			}
			return taken;
		}
	}

	/// <summary>The client sessions of a service by client id.</summary>
	public class TagSessions
	{
		private readonly Dictionary<string, TagSession> sessions = new Dictionary<string, TagSession>();

		/// <summary>Records the session under a new client id, which it returns.</summary>
		public string Open(TagSession session)
		{
			string id = Guid.NewGuid().ToString();
			lock (sessions) sessions[id] = session;
			return id;
		}

		/// <summary>The session of the client, or null when it has none.</summary>
		public TagSession Find(string id)
		{
			TagSession session;
			lock (sessions)
				return id != null && sessions.TryGetValue(id, out session) ? session : null;
		}

		/// <summary>Ends the session of the client and returns it, or null when it had none.</summary>
		public TagSession Close(string id)
		{
			lock (sessions)
			{
				TagSession session = Find(id);
				if (session != null)
					sessions.Remove(id);
				return session;
			}
		}
	}

	public class FilterService
	{
		private readonly Server server;
		private readonly TagSessions sessions = new TagSessions();

		public FilterService(Server server)
		{
			this.server = server;
		}

		public string[] GetFilters()
		{
			string[] filters = server.Filters.GetFilters();
			return filters.Length == 0 ? null : filters;
		}

		public string StartFilter(string filterID)
		{
			SimFilter filter = (SimFilter)server.Filters.GetFilter(filterID);
			TagSession session = new TagSession(filterID);
			RFIDEventHandler handler = delegate(object sender, RFIDEventArgs e)
			{
				RFIDFilterEventArgs args = (RFIDFilterEventArgs)e;
				session.Add(args.EventType.ToString(), args.ParamHash);
			};
			session.Handler = handler;
			filter.AddPassThroughEventReceivedHandler(handler);
			return sessions.Open(session);
		}

		public string StopFilter(string clientID)
		{
			TagSession session = Session(clientID);
			server.Filters.Filter(session.SourceId).RemovePassThroughEventReceivedHandler((RFIDEventHandler)session.Handler);
			sessions.Close(clientID);
			return clientID;
		}

		public bool GetFilterStatus(string filterID)
		{
			return server.Filters.GetFilterStatus(filterID);
		}

		public string[] GetAttachedReaders(string filterID)
		{
			return server.Filters.Filter(filterID).ReaderIds;
		}

		public WSF.GetFilterInfoOutputParameter GetFilterInfo(string filterID)
		{
			SimFilter filter = server.Filters.Filter(filterID);
			WSF.GetFilterInfoOutputParameter info = new WSF.GetFilterInfoOutputParameter();
			info.filterId = filter.Id;
			info.filterName = filter.Name;
			info.filterCategory = "PassThrough";
			info.filterDescription = "Reads readers " + string.Join(", ", filter.ReaderIds) + " every "
				+ server.PollMilliseconds + " ms and passes on the tags read.";
			info.readerIds = filter.ReaderIds;
			return info;
		}

		public WSF.TagOutParameters PollTagData(string clientID, WSF.PollTagDataInputParameters pollTagDataInputParameters)
		{
			WSF.TagOutParameters result = new WSF.TagOutParameters();
			result.commandEcho = "PollTagData";
			TagSession session = Session(clientID);
			int dataLength = server.Filters.Filter(session.SourceId).DataLength;
			List<WSF.RFIDWSTag> tags = new List<WSF.RFIDWSTag>();
			foreach (KeyValuePair<string, RFIDTag> t in session.Take(pollTagDataInputParameters.noOfTag, pollTagDataInputParameters.timeOut))
			{
				WSF.RFIDWSTag tag = new WSF.RFIDWSTag();
				Fill(t.Value, t.Key, out tag.tagSerialNo, out tag.tagData, out tag.vendorName, out tag.description, out tag.tagName,
					out tag.readerId, out tag.tagSNSizeInBytes, out tag.tagDataSizeInBytes, out tag.tagDataXml, out tag.EPCTagSN_URN, out tag.eventType);
				tag.filterId = session.SourceId;
				int length = Math.Min(dataLength, tag.tagDataSizeInBytes);
				tag.tagData = length == 0 ? null : t.Value.GetTagData(0, length);
				tag.tagDataSizeInBytes = length;
				tags.Add(tag);
			}
			result.tags = tags.ToArray();
			result.numberOfTags = tags.Count;
			result.executeStatus = ExecuteStatus.Success.ToString();
			return result;
		}

		public string GetVersion()
		{
			return "1.0 (stand-in)";
		}

		private TagSession Session(string clientID)
		{
			TagSession session = sessions.Find(clientID);
			if (session == null)
				throw new ArgumentException("Client " + clientID + " has no session.");
			return session;
		}

		/// <summary>The fields of a web-service tag, which both services' tag classes share.</summary>
		public static void Fill(RFIDTag tag, string eventType, out string serial, out byte[] data, out string vendor, out string description,
			out string name, out string readerId, out int serialSize, out int dataSize, out string dataXml, out string urn, out string type)
		{
			serial = tag.TagSNBytes;
			data = tag.TagData;
			vendor = tag.VendorName;
			description = tag.Description;
			name = tag.TagType;
			readerId = tag.ReaderId;
			serialSize = tag.TagSN == null ? 0 : tag.TagSN.Length;
			dataSize = tag.TagData == null ? 0 : tag.TagData.Length;
			dataXml = tag.TagDataXml;
			urn = tag is EPCTag ? ((EPCTag)tag).EPCTagSN_URN : null;
			type = eventType;
		}
	}

	public class ReaderService
	{
		private readonly Server server;
		private readonly TagSessions sessions = new TagSessions();
		private readonly List<string> disabled = new List<string>();
		private readonly Dictionary<string, SortedDictionary<string, int>> aleListeners = new Dictionary<string, SortedDictionary<string, int>>(StringComparer.OrdinalIgnoreCase);
		private int aleCount;

		public ReaderService(Server server)
		{
			this.server = server;
		}

		private SimReader Reader(string readerId)
		{
			return (SimReader)server.GetRFIDReader(readerId);
		}

		public string[] GetReaders() { return server.GetReaders(); }
		public int GetReaderCount() { return server.GetReaders().Length; }
		public string GetVendorName(string readerId) { return Reader(readerId).Vendor; }
		public string GetModelName(string readerId) { return Reader(readerId).Model; }

		public string GetReaderInfo(string readerId)
		{
			string details;
			server.GetReaderInfo(readerId, out details);
			return details;
		}

		public WSR.RFIDReaderStates GetReaderState(string readerId)
		{
			SimReader reader = Reader(readerId);
			lock (disabled)
				if (disabled.Contains(reader.ReaderId))
					return WSR.RFIDReaderStates.Disabled;
			return reader.DriverStatus == RFIDReaderDriverStatus.Active ? WSR.RFIDReaderStates.Active : WSR.RFIDReaderStates.Inactive;
		}

		public void Enable(string readerId)
		{
			lock (disabled) disabled.Remove(Reader(readerId).ReaderId);
		}

		public void Disable(string readerId)
		{
			SimReader reader = Reader(readerId);
			lock (disabled)
				if (!disabled.Contains(reader.ReaderId))
					disabled.Add(reader.ReaderId);
		}

		/// <summary>A simulated reader has no connection to lose: it only has to exist.</summary>
		public void Reconnect(string readerId)
		{
			Reader(readerId);
		}

		/// <summary>Runs a reader command; a disabled reader refuses it.</summary>
		private Hashtable Execute(string readerId, RFIDCommandOpCode code, Hashtable inParams)
		{
			SimReader reader = Reader(readerId);
			Hashtable outParams;
			if (GetReaderState(readerId) == WSR.RFIDReaderStates.Disabled)
			{
				outParams = new Hashtable();
				outParams["ExecuteStatus"] = ExecuteStatus.Failure;
				outParams["ErrorDescription"] = "Reader " + readerId + " is disabled.";
				return outParams;
			}
			reader.Execute(code, inParams, out outParams);
			return outParams;
		}

		private static string Text(Hashtable outParams, string key)
		{
			return outParams[key] == null ? null : outParams[key].ToString();
		}

		/// <summary>The three fields that every command's result carries.</summary>
		private static void Result(Hashtable outParams, out string commandEcho, out string executeStatus, out string errorDescription)
		{
			commandEcho = Text(outParams, "CommandEcho");
			executeStatus = Text(outParams, "ExecuteStatus");
			errorDescription = Text(outParams, "ErrorDescription");
		}

		private static WSR.RFIDWSTag[] Tags(Hashtable outParams, string eventType)
		{
			List<WSR.RFIDWSTag> tags = new List<WSR.RFIDWSTag>();
			if (outParams["Tags"] is RFIDTag[])
				foreach (RFIDTag t in (RFIDTag[])outParams["Tags"])
					tags.Add(Tag(t, eventType));
			return tags.ToArray();
		}

		private static WSR.RFIDWSTag Tag(RFIDTag t, string eventType)
		{
			WSR.RFIDWSTag tag = new WSR.RFIDWSTag();
			FilterService.Fill(t, eventType, out tag.tagSerialNo, out tag.tagData, out tag.vendorName, out tag.description, out tag.tagName,
				out tag.readerId, out tag.tagSNSizeInBytes, out tag.tagDataSizeInBytes, out tag.tagDataXml, out tag.EPCTagSN_URN, out tag.eventType);
			return tag;
		}

		private static byte[] Bytes(short[] data, int length)
		{
			if (data == null)
				return null;
			byte[] bytes = new byte[Math.Min(length, data.Length)];
			for (int i = 0; i < bytes.Length; i++)
				bytes[i] = (byte)data[i];
			return bytes;
		}

		public WSR.ReadTagIDOutputParameters ReadTagID(string readerId)
		{
			Hashtable outParams = Execute(readerId, RFIDCommandOpCode.ReadTagID, new Hashtable());
			WSR.ReadTagIDOutputParameters result = new WSR.ReadTagIDOutputParameters();
			Result(outParams, out result.commandEcho, out result.executeStatus, out result.errorDescription);
			result.tags = Tags(outParams, "ReadTagID");
			result.numberOfTags = result.tags.Length;
			return result;
		}

		public WSR.ReadTagDataOutputParameters ReadTagData(string readerId, WSR.ReadTagDataInputParameters tagInputParam)
		{
			Hashtable inParams = new Hashtable();
			inParams[RFIDInParamOpCode.StartAddress] = tagInputParam.startAddress;
			inParams[RFIDInParamOpCode.Length] = tagInputParam.readLength;
			inParams[RFIDInParamOpCode.Timeout] = tagInputParam.timeout;
			Hashtable outParams = Execute(readerId, RFIDCommandOpCode.ReadTagData, inParams);
			WSR.ReadTagDataOutputParameters result = new WSR.ReadTagDataOutputParameters();
			Result(outParams, out result.commandEcho, out result.executeStatus, out result.errorDescription);
			result.tags = Tags(outParams, "ReadTagData");
			result.numberOfTags = result.tags.Length;
			return result;
		}

		public WSR.WriteTagIDOutputParameters WriteTagID(string readerId, WSR.WriteTagIDInputParameters inputParam)
		{
			Hashtable inParams = new Hashtable();
			inParams[RFIDInParamOpCode.WriteData] = Bytes(inputParam.writeData, inputParam.writeLength);
			Hashtable outParams = Execute(readerId, RFIDCommandOpCode.WriteTagID, inParams);
			WSR.WriteTagIDOutputParameters result = new WSR.WriteTagIDOutputParameters();
			Result(outParams, out result.commandEcho, out result.executeStatus, out result.errorDescription);
			return result;
		}

		public WSR.WriteTagDataOutputParameters WriteTagData(string readerId, WSR.WriteTagDataInputParameters inputParam)
		{
			Hashtable inParams = new Hashtable();
			inParams[RFIDInParamOpCode.StartAddress] = inputParam.startAddress;
			inParams[RFIDInParamOpCode.Timeout] = inputParam.timeout;
			inParams[RFIDInParamOpCode.WriteData] = Bytes(inputParam.writeData, inputParam.writeLength);
			Hashtable outParams = Execute(readerId, RFIDCommandOpCode.WriteTagData, inParams);
			WSR.WriteTagDataOutputParameters result = new WSR.WriteTagDataOutputParameters();
			Result(outParams, out result.commandEcho, out result.executeStatus, out result.errorDescription);
			return result;
		}

		public string RegisterClient(string readerID)
		{
			SimReader reader = Reader(readerID);
			TagSession session = new TagSession(reader.ReaderId);
			RFIDReaderEventHandler handler = delegate(object sender, RFIDReaderEventArgs e)
			{
				session.Add("ContinuousRead", e.ParamHash);
			};
			session.Handler = handler;
			reader.AddReaderEventReceivedNextHandler(handler);
			return sessions.Open(session);
		}

		public bool DeRegisterClient(string connID)
		{
			TagSession session = sessions.Close(connID);
			if (session == null)
				return false;
			Reader(session.SourceId).RemoveReaderEventReceivedNextHandler((RFIDReaderEventHandler)session.Handler);
			return true;
		}

		public WSR.RFIDWSTag[] PollTagData(string connID, WSR.PollTagDataInputParameters inputParam)
		{
			TagSession session = sessions.Find(connID);
			if (session == null)
				throw new ArgumentException("Client " + connID + " is not registered.");
			List<WSR.RFIDWSTag> tags = new List<WSR.RFIDWSTag>();
			foreach (KeyValuePair<string, RFIDTag> t in session.Take(inputParam.noOfTag, inputParam.timeOut))
				tags.Add(Tag(t.Value, t.Key));
			return tags.ToArray();
		}

		public WSR.StartContinuousReadOutputParameters StartContinuousRead(string readerId)
		{
			Hashtable outParams = Execute(readerId, RFIDCommandOpCode.ContinuousRead, new Hashtable());
			WSR.StartContinuousReadOutputParameters result = new WSR.StartContinuousReadOutputParameters();
			Result(outParams, out result.commandEcho, out result.executeStatus, out result.errorDescription);
			return result;
		}

		public WSR.StopContinuousReadOutputParameters StopContinuousRead(string readerId)
		{
			Hashtable outParams = Execute(readerId, RFIDCommandOpCode.StopContinuousRead, new Hashtable());
			WSR.StopContinuousReadOutputParameters result = new WSR.StopContinuousReadOutputParameters();
			Result(outParams, out result.commandEcho, out result.executeStatus, out result.errorDescription);
			return result;
		}

		/// <summary>The ALE listeners of a reader by id, with their report intervals in ms.</summary>
		private SortedDictionary<string, int> Listeners(string readerId)
		{
			string id = Reader(readerId).ReaderId;
			SortedDictionary<string, int> listeners;
			if (!aleListeners.TryGetValue(id, out listeners))
				aleListeners[id] = listeners = new SortedDictionary<string, int>();
			return listeners;
		}

		public WSR.AddALEOutputParameters AddALEListener(string readerId, WSR.AddALEInputParameters inputParam)
		{
			WSR.AddALEOutputParameters result = new WSR.AddALEOutputParameters();
			result.commandEcho = "Add ALE Listener";
			if (inputParam.timeInterval <= 0)
			{
				result.executeStatus = ExecuteStatus.Failure.ToString();
				result.errorDescription = "The time interval must be more than 0 ms.";
				return result;
			}
			lock (aleListeners)
			{
				result.ALEId = "ALE" + (++aleCount).ToString("00000");
				Listeners(readerId)[result.ALEId] = inputParam.timeInterval;
			}
			result.executeStatus = ExecuteStatus.Success.ToString();
			return result;
		}

		public WSR.GetALEOutputParameters GetALEListeners(string readerId)
		{
			WSR.GetALEOutputParameters result = new WSR.GetALEOutputParameters();
			result.commandEcho = "Get ALE Listeners";
			List<string> list = new List<string>();
			lock (aleListeners)
				foreach (KeyValuePair<string, int> l in Listeners(readerId))
					list.Add(l.Key + " (" + l.Value + " ms)");
			result.ALEList = list.ToArray();
			result.executeStatus = ExecuteStatus.Success.ToString();
			return result;
		}

		public WSR.RemoveALEOutputParameters RemoveALEListener(string readerId, WSR.RemoveALEInputParameters inputParam)
		{
			WSR.RemoveALEOutputParameters result = new WSR.RemoveALEOutputParameters();
			result.commandEcho = "Remove ALE Listener";
			bool removed;
			lock (aleListeners) removed = inputParam.ALEID != null && Listeners(readerId).Remove(inputParam.ALEID);
			result.executeStatus = (removed ? ExecuteStatus.Success : ExecuteStatus.Failure).ToString();
			if (!removed)
				result.errorDescription = "Reader " + readerId + " has no ALE listener " + inputParam.ALEID + ".";
			return result;
		}

		public WSR.RemoveAllALEOutputParameters RemoveAllALEListener(string readerId)
		{
			WSR.RemoveAllALEOutputParameters result = new WSR.RemoveAllALEOutputParameters();
			result.commandEcho = "Remove All ALE Listeners";
			lock (aleListeners) Listeners(readerId).Clear();
			result.executeStatus = ExecuteStatus.Success.ToString();
			return result;
		}

		public string GetVersion()
		{
			return "1.0 (stand-in)";
		}
	}
}
