// Stand-in for the RFID middleware server: the reader factory and the filter factory it
// publishes, the filters, and the text formatting of parameter tables.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Threading;
using System.Xml;
using RenriTia.RFID;

namespace RFIDServer
{
	public class Server : MarshalByRefObject, IRFIDReaderFactory
	{
		private readonly Dictionary<string, SimReader> readers = new Dictionary<string, SimReader>(StringComparer.OrdinalIgnoreCase);
		private readonly string configFolder;

		public readonly Field Field;
		public readonly FilterFactory Filters;
		public readonly int PollMilliseconds;

		/// <summary>Loads the readers and filters of the server's configuration file.</summary>
		public Server(string configPath, string fieldPath)
		{
			XmlDocument doc = new XmlDocument();
			doc.Load(configPath);
			XmlElement root = doc.DocumentElement;
			Field = new Field(fieldPath);
			PollMilliseconds = Convert.ToInt32(root.GetAttribute("pollMilliseconds"));
			configFolder = Path.Combine(Path.GetTempPath(), "RFIDServer-" + root.GetAttribute("port"));
			Directory.CreateDirectory(configFolder);
			foreach (XmlElement e in root.SelectNodes("Reader"))
				AddReader(e.GetAttribute("id"), e.GetAttribute("vendor"), e.GetAttribute("model"),
					new MemoryStream(Encoding.UTF8.GetBytes(e.InnerXml)));
			Filters = new FilterFactory(this, root.SelectNodes("Filter"));
		}

		public override object InitializeLifetimeService() { return null; }

		public IEnumerable<SimReader> Readers
		{
			get { lock (readers) return new List<SimReader>(readers.Values); }
		}

		private SimReader AddReader(string id, string vendor, string model, Stream config)
		{
			string configFile = Path.Combine(configFolder, id + ".xml");
			using (FileStream file = File.Create(configFile))
				config.CopyTo(file);
			SimReader reader;
			if (model.IndexOf("GWY", StringComparison.OrdinalIgnoreCase) >= 0)
				reader = new EMSGatewayReader(this, id, vendor, model, configFile);
			else if (model.IndexOf("485", StringComparison.Ordinal) >= 0)
				reader = new EMS485Reader(this, id, vendor, model, configFile);
			else if (model.IndexOf("422", StringComparison.Ordinal) >= 0)
				reader = new EMS422Reader(this, id, vendor, model, configFile);
			else if (model.IndexOf("232", StringComparison.Ordinal) >= 0)
				reader = new EMS232Reader(this, id, vendor, model, configFile);
			else
				reader = new SimReader(this, id, vendor, model, configFile);
			lock (readers) readers[id] = reader;
			Console.WriteLine("Reader " + id + " [" + vendor + " " + model + "]");
			return reader;
		}

		private SimReader Reader(string readerId)
		{
			SimReader reader;
			lock (readers)
				if (readerId == null || !readers.TryGetValue(readerId, out reader))
					throw new ArgumentException("Reader " + readerId + " does not exist.");
			return reader;
		}

		#region IRFIDReaderFactory

		/// <summary>The reader ids in order, so that a gateway comes before the nodes created after it.</summary>
		public string[] GetReaders()
		{
			List<string> ids;
			lock (readers) ids = new List<string>(readers.Keys);
			ids.Sort(StringComparer.OrdinalIgnoreCase);
			return ids.ToArray();
		}

		public string[] GetReaders(string readerType)
		{
			List<string> ids = new List<string>();
			foreach (string id in GetReaders())
				if (string.Equals(Reader(id).Vendor, readerType, StringComparison.OrdinalIgnoreCase))
					ids.Add(id);
			return ids.ToArray();
		}

		public void GetReaderStatus(string readerId, out bool active)
		{
			active = Reader(readerId).DriverStatus == RFIDReaderDriverStatus.Active;
		}

		public void GetReaderInfo(string readerId, out ReaderInfo info)
		{
			SimReader reader = Reader(readerId);
			info = new ReaderInfo();
			info.VendorName = reader.Vendor;
			info.ModelName = reader.Model;
		}

		public void GetReaderInfo(string readerId, out string details)
		{
			SimReader r = Reader(readerId);
			details = "Reader Id : " + r.ReaderId + "\r\n"
				+ "Vendor : " + r.Vendor + "\r\n"
				+ "Model : " + r.Model + "\r\n"
				+ "Driver Status : " + r.DriverStatus + "\r\n"
				+ "Configuration : " + r.ConfigFile + "\r\n"
				+ "--\r\n"
				+ "Event Listeners\r\n"
				+ "Sent : " + r.ListenerCount(PacketAction.Sent) + "\r\n"
				+ "Received : " + r.ListenerCount(PacketAction.Received) + "\r\n"
				+ "Received Next : " + r.ListenerCount(PacketAction.ReceivedNext) + "\r\n"
				+ "Exception : " + r.ExceptionListenerCount + "\r\n";
		}

		public IRFIDReader GetRFIDReader(string readerId)
		{
			return Reader(readerId);
		}

		public IRFIDReader GetOrCreateReader(string readerId)
		{
			return Reader(readerId);
		}

		public IRFIDReader GetOrCreateReader(string readerId, string vendor, string model, Stream config)
		{
			lock (readers)
				if (readers.ContainsKey(readerId))
					return readers[readerId];
			return AddReader(readerId, vendor, model, config);
		}

		public void ShutdownReader(string readerId)
		{
			Reader(readerId).Shutdown();
		}

		public void DeleteReader(string readerId)
		{
			Reader(readerId).Shutdown();
			lock (readers) readers.Remove(readerId);
			Console.WriteLine("Reader " + readerId + " deleted");
		}

		#endregion


		/// <summary>
		/// Whether two handlers are the same: equal, or wrappers of the same target and method (the
		/// target's Equals is asked, which for a client's wrapper is answered by the client).
		/// </summary>
		public static bool SameHandler(Delegate a, Delegate b)
		{
			try
			{
				return a.Equals(b) || (a.Method == b.Method && a.Target != null && a.Target.Equals(b.Target));
			}
			catch (Exception)
			{
				// The client behind one of them is gone.
				return false;
			}
		}

		public static string Display(string caption, Hashtable paramHash)
		{
			StringBuilder sb = new StringBuilder(caption).Append("\r\n");
			if (paramHash == null)
				return sb.Append("\t(none)\r\n").ToString();
			List<string> keys = new List<string>();
			Hashtable byName = new Hashtable();
			foreach (DictionaryEntry entry in paramHash)
			{
				keys.Add(entry.Key.ToString());
				byName[entry.Key.ToString()] = entry.Value;
			}
			keys.Sort(StringComparer.Ordinal);
			foreach (string key in keys)
			{
				object value = byName[key];
				sb.Append('\t').Append(key).Append(" : ");
				if (value is byte[])
					sb.Append(BitConverter.ToString((byte[])value).Replace("-", " ")).Append("\r\n");
				else if (value is RFIDTag[])
				{
					sb.Append(((RFIDTag[])value).Length).Append(" tag(s)\r\n");
					foreach (RFIDTag tag in (RFIDTag[])value)
						sb.Append("\t\t").Append(tag.Description).Append("\r\n\t\t").Append(tag.PrintTagSN())
							.Append(tag.TagData == null ? "" : "\t\t" + tag.PrintTagData());
				}
				else if (value is string[])
					sb.Append("\r\n\t\t").Append(string.Join("\r\n\t\t", (string[])value)).Append("\r\n");
				else
					sb.Append(value).Append("\r\n");
			}
			return sb.ToString();
		}
	}

	/// <summary>The filters of the server's configuration.</summary>
	public class FilterFactory : MarshalByRefObject, IRFIDFilterFactory
	{
		private readonly Dictionary<string, SimFilter> filters = new Dictionary<string, SimFilter>(StringComparer.OrdinalIgnoreCase);

		public FilterFactory(Server server, XmlNodeList config)
		{
			foreach (XmlElement e in config)
			{
				filters[e.GetAttribute("id")] = new SimFilter(server, e.GetAttribute("id"), e.GetAttribute("name"),
					e.GetAttribute("readers").Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries));
				filters[e.GetAttribute("id")].DataLength = e.HasAttribute("dataLength") ? Convert.ToInt32(e.GetAttribute("dataLength")) : 0;
			}
		}

		public override object InitializeLifetimeService() { return null; }
		
		public string[] GetFilters()
		{
			lock (filters) return new List<string>(filters.Keys).ToArray();
		}

		/// <summary>Hands out the filter and enables it.</summary>
		public IRFIDFilter GetFilter(string filterId)
		{
			SimFilter filter = Filter(filterId);
			filter.Enabled = true;
			return filter;
		}

		public bool GetFilterStatus(string filterId)
		{
			return Filter(filterId).Enabled;
		}

		public void DisableFilter(string filterId)
		{
			Filter(filterId).Enabled = false;
		}

		public SimFilter Filter(string filterId)
		{
			SimFilter filter;
			lock (filters)
				if (filterId == null || !filters.TryGetValue(filterId, out filter))
					throw new ArgumentException("Filter " + filterId + " does not exist.");
			return filter;
		}

	}

	/// <summary>
	/// A filter over some readers: while enabled and listened to, it reads their fields every poll;
	/// each read with tags is a PassThrough event, and a change of the tags at a reader is an
	/// Aggregate event.
	/// </summary>
	public class SimFilter : MarshalByRefObject, IRFIDFilter
	{
		private readonly Server server;
		private readonly string id, name;
		private readonly string[] readerIds;
		private readonly Listeners<RFIDEventHandler> aggregate = new Listeners<RFIDEventHandler>();
		private readonly Listeners<RFIDEventHandler> passThrough = new Listeners<RFIDEventHandler>();
		private readonly Listeners<RFIDEventHandler> exception = new Listeners<RFIDEventHandler>();
		private readonly Dictionary<string, string> lastTags = new Dictionary<string, string>();
		private readonly Timer timer;
		public volatile bool Enabled = true;
		/// <summary>The bytes of each tag's data, from its start, that the filter's web-service clients get.</summary>
		public int DataLength;

		public SimFilter(Server server, string id, string name, string[] readerIds)
		{
			this.server = server;
			this.id = id;
			this.name = name;
			this.readerIds = readerIds;
			timer = new Timer(Poll, null, server.PollMilliseconds, server.PollMilliseconds);
		}

		public override object InitializeLifetimeService() { return null; }

		public string Id { get { return id; } }
		public string Name { get { return name; } }
		public string[] ReaderIds { get { return readerIds; } }

		public event RFIDEventHandler OnAggregateEventReceived
		{
			add { aggregate.Add(value); }
			remove { aggregate.Remove(value); }
		}

		public event RFIDEventHandler OnPassThroughEventReceived
		{
			add { passThrough.Add(value); }
			remove { passThrough.Remove(value); }
		}

		public event RFIDEventHandler OnFilterEventException
		{
			add { exception.Add(value); }
			remove { exception.Remove(value); }
		}

		public void AddAggregateEventReceivedHandler(RFIDEventHandler handler) { aggregate.Add(handler); }
		public void AddPassThroughEventReceivedHandler(RFIDEventHandler handler) { passThrough.Add(handler); }
		public void AddFilterEventExceptionHandler(RFIDEventHandler handler) { exception.Add(handler); }
		public void RemoveAggregateEventReceivedHandler(RFIDEventHandler handler) { aggregate.Remove(handler); }
		public void RemovePassThroughEventReceivedHandler(RFIDEventHandler handler) { passThrough.Remove(handler); }
		public void RemoveFilterEventExceptionHandler(RFIDEventHandler handler) { exception.Remove(handler); }

		public string DisplayCmdParameters(string readerId, string caption, Hashtable paramHash)
		{
			return Server.Display("[" + readerId + "] " + caption, paramHash);
		}

		private void Poll(object state)
		{
			lock (timer)
			{
				if (!Enabled)
					return;
				if (aggregate.Count + passThrough.Count + exception.Count == 0)
					return;
				foreach (string readerId in readerIds)
				{
					try
					{
						List<RFIDTag> tags = server.Field.TagsAt(readerId);
						StringBuilder serials = new StringBuilder();
						foreach (RFIDTag tag in tags)
							serials.Append(Field.Hex(tag.TagSN)).Append(' ');
						string previous;
						lastTags.TryGetValue(readerId, out previous);
						lastTags[readerId] = serials.ToString();
						if (tags.Count > 0)
							Raise(passThrough, Event(readerId, FilterEvent.PassThroughReceived, tags));
						if (previous != null && previous != serials.ToString())
							Raise(aggregate, Event(readerId, FilterEvent.AggregateReceived, tags));
					}
					catch (Exception ex)
					{
						RFIDFilterEventArgs args = new RFIDFilterEventArgs();
						args.FilterId = id;
						args.FilterName = name;
						args.ReaderId = readerId;
						args.EventType = FilterEvent.FilterException;
						args.Exception = new Exception(ex.Message);
						Raise(exception, args);
					}
				}
			}
		}

		private RFIDFilterEventArgs Event(string readerId, FilterEvent type, List<RFIDTag> tags)
		{
			RFIDFilterEventArgs args = new RFIDFilterEventArgs();
			args.FilterId = id;
			args.FilterName = name;
			args.ReaderId = readerId;
			args.EventType = type;
			args.Action = PacketAction.Received;
			args.ReportSet = tags.Count + " tag(s) at " + readerId;
			args.ParamHash = new Hashtable();
			args.ParamHash["CommandEcho"] = type == FilterEvent.PassThroughReceived ? "Read Tags" : "Tags Changed";
			args.ParamHash["ExecuteStatus"] = ExecuteStatus.Success;
			args.ParamHash[RFIDFilterEventArgs.HashKeys.Tags] = tags.ToArray();
			return args;
		}

		private void Raise(Listeners<RFIDEventHandler> list, RFIDFilterEventArgs args)
		{
			list.Raise("Filter " + id, h => h(this, args));
		}
	}

	/// <summary>
	/// The listeners of an event, mostly remote clients: a handler is removed also by a fresh
	/// wrapper of the same target, and one that fails when it is called is dropped.
	/// </summary>
	public class Listeners<T> where T : Delegate
	{
		private readonly List<T> list = new List<T>();

		public int Count
		{
			get { lock (list) return list.Count; }
		}

		public void Add(T handler)
		{
			if (handler != null)
				lock (list) list.Add(handler);
		}

		public void Remove(T handler)
		{
			if (handler != null)
				lock (list) list.RemoveAll(h => Server.SameHandler(h, handler));
		}

		/// <summary>Calls each listener in turn; owner names the source in the line that says a listener was dropped.</summary>
		public void Raise(string owner, Action<T> call)
		{
			T[] targets;
			lock (list) targets = list.ToArray();
			foreach (T h in targets)
			{
				try
				{
					call(h);
				}
				catch (Exception ex)
				{
					// A listener that is gone is dropped.
					Console.WriteLine(owner + ": dropping a listener: " + ex.Message);
					lock (list) list.Remove(h);
				}
			}
		}
	}
}
