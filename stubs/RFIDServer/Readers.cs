// Stand-in for the readers behind the RFID middleware: plain simulated devices that run the
// commands on the tag field and fire the reader events. EMS readers implement the interface of
// their model; the gateway lists the 485 nodes behind it.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Threading;
using System.Xml;
using RenriTia.RFID;
using RenriTia.RFID.EMS;

namespace RFIDServer
{
	public class SimReader : MarshalByRefObject, IRFIDReader
	{
		protected readonly Server server;
		private readonly string readerId, vendor, model, configFile;
		private readonly Dictionary<PacketAction, Listeners<RFIDReaderEventHandler>> handlers =
			new Dictionary<PacketAction, Listeners<RFIDReaderEventHandler>>();
		private readonly Listeners<RFIDReaderEventHandler> exceptionHandlers = new Listeners<RFIDReaderEventHandler>();
		private Timer continuousRead;
		private List<string> seen = new List<string>();
		private bool active = true;

		public SimReader(Server server, string readerId, string vendor, string model, string configFile)
		{
			this.server = server;
			this.readerId = readerId;
			this.vendor = vendor;
			this.model = model;
			this.configFile = configFile;
			foreach (PacketAction action in new PacketAction[] { PacketAction.Sent, PacketAction.Received, PacketAction.ReceivedNext })
				handlers[action] = new Listeners<RFIDReaderEventHandler>();
		}

		public override object InitializeLifetimeService() { return null; }

		public string Vendor { get { return vendor; } }
		public string Model { get { return model; } }
		public string ReaderId { get { return readerId; } }
		public string ConfigFile { get { return configFile; } }

		public RFIDReaderDriverStatus DriverStatus
		{
			get { return active ? RFIDReaderDriverStatus.Active : RFIDReaderDriverStatus.Inactive; }
		}

		/// <summary>The reader's configuration element by name, from its configuration file.</summary>
		public string ConfigValue(string element)
		{
			XmlDocument doc = new XmlDocument();
			doc.Load(configFile);
			XmlNode node = doc.SelectSingleNode("//" + element);
			return node == null ? null : node.InnerText;
		}

		#region Commands

		protected class Command
		{
			public RFIDCommandCodeInfo CodeInfo = new RFIDCommandCodeInfo();
			public RFIDCommandInfo Info = new RFIDCommandInfo();

			public Command(RFIDCommandOpCode code, string description, params RFIDParamInfo[] parameters)
			{
				CodeInfo.CmdCode = code;
				CodeInfo.Description = description;
				Info.ParameterInfo.AddRange(parameters);
			}
		}

		protected static RFIDParamInfo Param(string name, string description, Type type, bool optional,
			int min, int max, RFIDInParamOpCode opCode)
		{
			RFIDParamInfo p = new RFIDParamInfo();
			p.ParamName = name;
			p.ParamDescription = description;
			p.ParamType = type;
			p.IsOptional = optional;
			p.MinVal = min;
			p.MaxVal = max;
			p.OpCode = opCode;
			return p;
		}

		/// <summary>The reader's command list; list positions are the order callers rely on.</summary>
		protected virtual Command[] Commands
		{
			get
			{
				RFIDParamInfo timeout = Param("Timeout", "Time to wait for the tag (ms)", typeof(int), true, 30, 65534, RFIDInParamOpCode.Timeout);
				return new Command[] {
					new Command(RFIDCommandOpCode.ReadTagData, "Read Tag Data",
						Param("StartAddress", "First byte to read", typeof(int), false, 0, 735, RFIDInParamOpCode.StartAddress),
						Param("Length", "Number of bytes to read", typeof(int), false, 1, 736, RFIDInParamOpCode.Length),
						timeout),
					new Command(RFIDCommandOpCode.ReadTagID, "Read Tag ID", timeout),
					new Command(RFIDCommandOpCode.WriteTagData, "Write Tag Data",
						Param("StartAddress", "First byte to write", typeof(int), false, 0, 735, RFIDInParamOpCode.StartAddress),
						Param("NumberOfBytes", "Number of bytes to write", typeof(int), false, 1, 736, RFIDInParamOpCode.NUMBER_OF_BYTES_TO_WRITE),
						Param("WriteData", "Bytes to write", typeof(byte[]), false, 1, 736, RFIDInParamOpCode.WriteData),
						timeout),
					new Command(RFIDCommandOpCode.WriteTagID, "Write Tag ID",
						Param("TagID", "New tag ID bytes", typeof(byte[]), false, 1, 12, RFIDInParamOpCode.WriteData),
						timeout),
					new Command(RFIDCommandOpCode.ContinuousRead, "Continuous Read"),
					new Command(RFIDCommandOpCode.StopContinuousRead, "Stop Continuous Read")
				};
			}
		}

		public RFIDCommandCodeInfo[] GetRFIDCommandCodeInfo()
		{
			Command[] commands = Commands;
			RFIDCommandCodeInfo[] infos = new RFIDCommandCodeInfo[commands.Length];
			for (int i = 0; i < commands.Length; i++)
				infos[i] = commands[i].CodeInfo;
			return infos;
		}

		public RFIDCommandInfo GetRFIDCommandInfo(RFIDCommandOpCode cmdCode)
		{
			return Find(cmdCode).Info;
		}

		private Command Find(RFIDCommandOpCode cmdCode)
		{
			foreach (Command c in Commands)
				if (c.CodeInfo.CmdCode == cmdCode)
					return c;
			throw new ArgumentException("Command " + cmdCode + " is not supported by reader " + readerId);
		}

		public void Execute(RFIDCommandOpCode cmdCode, Hashtable inParams, out Hashtable outParams)
		{
			Command command = Find(cmdCode);
			Hashtable sent = inParams == null ? new Hashtable() : (Hashtable)inParams.Clone();
			sent["Command"] = command.CodeInfo.Description;
			Fire(PacketAction.Sent, sent);
			try
			{
				outParams = Run(cmdCode, inParams ?? new Hashtable());
				outParams["CommandEcho"] = command.CodeInfo.Description;
			}
			catch (Exception ex)
			{
				FireException(ex);
				throw;
			}
			Fire(PacketAction.Received, (Hashtable)outParams.Clone());
		}

		protected virtual Hashtable Run(RFIDCommandOpCode cmdCode, Hashtable inParams)
		{
			List<RFIDTag> tags = server.Field.TagsAt(readerId);
			switch (cmdCode)
			{
				case RFIDCommandOpCode.ReadTagData:
				{
					int start = Int(inParams, RFIDInParamOpCode.StartAddress, 0);
					int length = Int(inParams, RFIDInParamOpCode.Length, 1);
					if (tags.Count == 0)
						return NoTag();
					foreach (RFIDTag tag in tags)
					{
						if (start + length > tag.MaxDataLength)
							return Error(EMSCommandErrors.AddressOutOfRange, "Bytes " + start + " to " + (start + length - 1)
								+ " are past the " + tag.MaxDataLength + " bytes of a " + tag.TagType + " tag.");
						byte[] data = new byte[length];
						Array.Copy(tag.TagData, start, data, 0, length);
						tag.TagData = data;
					}
					return Success(tags);
				}
				case RFIDCommandOpCode.ReadTagID:
					if (tags.Count == 0)
						return NoTag();
					foreach (RFIDTag tag in tags)
						tag.TagData = null;
					return Success(tags);
				case RFIDCommandOpCode.WriteTagData:
				{
					int start = Int(inParams, RFIDInParamOpCode.StartAddress, 0);
					byte[] data = (byte[])inParams[RFIDInParamOpCode.WriteData];
					if (data == null)
						return Error(EMSCommandErrors.ReaderFault, "No data to write.");
					if (tags.Count == 0)
						return NoTag();
					RFIDTag tag = tags[0];
					if (start + data.Length > tag.MaxDataLength)
						return Error(EMSCommandErrors.AddressOutOfRange, "Bytes " + start + " to " + (start + data.Length - 1)
							+ " are past the " + tag.MaxDataLength + " bytes of a " + tag.TagType + " tag.");
					server.Field.Write(tag, start, data);
					return Success(new List<RFIDTag> { tag });
				}
				case RFIDCommandOpCode.WriteTagID:
				{
					byte[] serial = (byte[])inParams[RFIDInParamOpCode.WriteData];
					if (serial == null)
						return Error(EMSCommandErrors.ReaderFault, "No tag ID to write.");
					if (tags.Count == 0)
						return NoTag();
					RFIDTag tag = tags[0];
					if (serial.Length != tag.SNLengthInBytes)
						return Error(EMSCommandErrors.AddressOutOfRange, "A " + tag.TagType + " tag ID is "
							+ tag.SNLengthInBytes + " bytes, not " + serial.Length + ".");
					server.Field.ChangeSerial(tag, serial);
					return Success(new List<RFIDTag> { tag });
				}
				case RFIDCommandOpCode.ContinuousRead:
					lock (this)
					{
						seen = new List<string>();
						if (continuousRead == null)
							continuousRead = new Timer(ReportNewTags, null, 0, server.PollMilliseconds);
					}
					return Success(null);
				case RFIDCommandOpCode.StopContinuousRead:
					StopContinuousRead();
					return Success(null);
			}
			throw new ArgumentException("Command " + cmdCode + " is not supported by reader " + readerId);
		}

		protected static int Int(Hashtable inParams, RFIDInParamOpCode key, int defaultValue)
		{
			return inParams[key] == null ? defaultValue : Convert.ToInt32(inParams[key]);
		}

		protected static Hashtable Success(List<RFIDTag> tags)
		{
			Hashtable outParams = new Hashtable();
			outParams["ExecuteStatus"] = ExecuteStatus.Success;
			if (tags != null)
				outParams["Tags"] = tags.ToArray();
			return outParams;
		}

		protected static Hashtable Error(EMSCommandErrors code, string description)
		{
			Hashtable outParams = new Hashtable();
			outParams["ExecuteStatus"] = ExecuteStatus.Failure;
			outParams["ErrorCode"] = code;
			outParams["ErrorDescription"] = description;
			return outParams;
		}

		protected Hashtable NoTag()
		{
			return Error(EMSCommandErrors.NoTag, "No tag in the field of reader " + readerId + ".");
		}

		/// <summary>Continuous read: each tag that comes into the field is reported once as ReceivedNext.</summary>
		private void ReportNewTags(object state)
		{
			try
			{
				List<string> now = new List<string>();
				foreach (RFIDTag tag in server.Field.TagsAt(readerId))
				{
					string key = Field.Hex(tag.TagSN);
					now.Add(key);
					if (seen.Contains(key))
						continue;
					Hashtable hash = Success(new List<RFIDTag> { tag });
					hash["CommandEcho"] = "Continuous Read";
					Fire(PacketAction.ReceivedNext, hash);
				}
				seen = now;
			}
			catch (Exception ex)
			{
				FireException(ex);
			}
		}

		public void StopContinuousRead()
		{
			lock (this)
			{
				if (continuousRead != null)
					continuousRead.Dispose();
				continuousRead = null;
			}
		}

		public virtual void Shutdown()
		{
			StopContinuousRead();
			active = false;
		}

		#endregion

		#region Events

		public void AddReaderEventSentHandler(RFIDReaderEventHandler handler) { handlers[PacketAction.Sent].Add(handler); }
		public void AddReaderEventReceivedHandler(RFIDReaderEventHandler handler) { handlers[PacketAction.Received].Add(handler); }
		public void AddReaderEventReceivedNextHandler(RFIDReaderEventHandler handler) { handlers[PacketAction.ReceivedNext].Add(handler); }
		public void AddReaderEventExceptionHandler(RFIDReaderEventHandler handler) { exceptionHandlers.Add(handler); }
		public void RemoveReaderEventSentHandler(RFIDReaderEventHandler handler) { handlers[PacketAction.Sent].Remove(handler); }
		public void RemoveReaderEventReceivedHandler(RFIDReaderEventHandler handler) { handlers[PacketAction.Received].Remove(handler); }
		public void RemoveReaderEventReceivedNextHandler(RFIDReaderEventHandler handler) { handlers[PacketAction.ReceivedNext].Remove(handler); }
		public void RemoveReaderEventExceptionHandler(RFIDReaderEventHandler handler) { exceptionHandlers.Remove(handler); }

		public int ListenerCount(PacketAction action)
		{
			return handlers[action].Count;
		}

		public int ExceptionListenerCount
		{
			get { return exceptionHandlers.Count; }
		}

		protected void Fire(PacketAction action, Hashtable paramHash)
		{
			Fire(handlers[action], action, paramHash, readerId);
		}

		protected void Fire(Listeners<RFIDReaderEventHandler> list, PacketAction action, Hashtable paramHash, string fromReaderId)
		{
			RFIDReaderEventArgs args = new RFIDReaderEventArgs();
			args.Action = action;
			args.ParamHash = paramHash;
			args.ReaderId = fromReaderId;
			list.Raise("Reader " + readerId, h => h(this, args));
		}

		protected void FireException(Exception ex)
		{
			RFIDReaderEventArgs args = new RFIDReaderEventArgs();
			args.Action = PacketAction.Received;
			args.Exception = new Exception(ex.Message);
			args.ReaderId = readerId;
			exceptionHandlers.Raise("Reader " + readerId, h => h(this, args));
		}

		#endregion

		public string DisplayCmdParameters(string caption, Hashtable paramHash)
		{
			return Server.Display(caption, paramHash);
		}
	}

	/// <summary>An EMS reader (232, 422 or 485): BlockRead on top of the common commands.</summary>
	public class EMSReader : SimReader, IEMSReader
	{
		protected readonly Listeners<RFIDReaderEventHandler> customHandlers = new Listeners<RFIDReaderEventHandler>();

		public EMSReader(Server server, string readerId, string vendor, string model, string configFile)
			: base(server, readerId, vendor, model, configFile) { }

		public void AddCustomReaderEventReceivedNextHandler(RFIDReaderEventHandler handler) { customHandlers.Add(handler); }
		public void RemoveCustomReaderEventReceivedNextHandler(RFIDReaderEventHandler handler) { customHandlers.Remove(handler); }

		/// <summary>Reads memory bank 1 (serial number) or 3 (user data) of the tag, up to the length asked.</summary>
		public void BlockRead(Hashtable inParams, out Hashtable outParams)
		{
			int bank = inParams[EMSInParamOpCode.ReadMemoryBank] == null ? 3 : Convert.ToInt32(inParams[EMSInParamOpCode.ReadMemoryBank]);
			int length = inParams[EMSInParamOpCode.ReadLength] == null ? int.MaxValue : Convert.ToInt32(inParams[EMSInParamOpCode.ReadLength]);
			List<RFIDTag> tags = server.Field.TagsAt(ReaderId);
			if (bank != 1 && bank != 3)
				outParams = Error(EMSCommandErrors.AddressOutOfRange, "Memory bank " + bank + " does not exist (1: serial number, 3: user data).");
			else if (tags.Count == 0)
				outParams = NoTag();
			else
			{
				RFIDTag tag = tags[0];
				byte[] memory = bank == 1 ? tag.TagSN : tag.TagData;
				byte[] data = new byte[Math.Min(length, memory.Length)];
				Array.Copy(memory, data, data.Length);
				outParams = Success(null);
				outParams["TagSN"] = tag.TagSN;
				outParams["MemoryBank"] = bank;
				outParams["Data"] = data;
			}
			outParams["CommandEcho"] = "BlockRead";
		}
	}

	public class EMS232Reader : EMSReader, IEMSReaderHF0405_232
	{
		public EMS232Reader(Server server, string readerId, string vendor, string model, string configFile)
			: base(server, readerId, vendor, model, configFile) { }
	}

	public class EMS422Reader : EMSReader, IEMSReaderHF0405_422
	{
		public EMS422Reader(Server server, string readerId, string vendor, string model, string configFile)
			: base(server, readerId, vendor, model, configFile) { }
	}

	public class EMS485Reader : EMSReader, IEMSReaderHF0405_485
	{
		public EMS485Reader(Server server, string readerId, string vendor, string model, string configFile)
			: base(server, readerId, vendor, model, configFile) { }
	}

	/// <summary>
	/// The EMS gateway: no tag field of its own; it reports the 485 nodes behind it, and passes on
	/// to its custom listeners each tag that comes in front of one of its nodes.
	/// </summary>
	public class EMSGatewayReader : EMSReader, IEMSReaderGWY01
	{
		private readonly Timer relay;
		private readonly Dictionary<string, List<string>> seenAtNode = new Dictionary<string, List<string>>();

		public EMSGatewayReader(Server server, string readerId, string vendor, string model, string configFile)
			: base(server, readerId, vendor, model, configFile)
		{
			relay = new Timer(RelayNodeTags, null, server.PollMilliseconds, server.PollMilliseconds);
		}

		private IEnumerable<SimReader> Nodes
		{
			get
			{
				foreach (SimReader node in server.Readers)
					if (node is EMS485Reader && string.Equals(node.ConfigValue("MuxReaderId"), ReaderId, StringComparison.OrdinalIgnoreCase))
						yield return node;
			}
		}

		private void RelayNodeTags(object state)
		{
			lock (seenAtNode)
			{
				if (customHandlers.Count == 0)
				{
					seenAtNode.Clear();
					return;
				}
				foreach (SimReader node in Nodes)
				{
					List<string> seen, now = new List<string>();
					seenAtNode.TryGetValue(node.ReaderId, out seen);
					foreach (RFIDTag tag in server.Field.TagsAt(node.ReaderId))
					{
						now.Add(Field.Hex(tag.TagSN));
						if (seen != null && seen.Contains(Field.Hex(tag.TagSN)))
							continue;
						Hashtable hash = Success(new List<RFIDTag> { tag });
						hash["CommandEcho"] = "Node " + node.ConfigValue("NodeNo") + " tag read";
						Fire(customHandlers, PacketAction.ReceivedNext, hash, node.ReaderId);
					}
					seenAtNode[node.ReaderId] = now;
				}
			}
		}

		protected override Command[] Commands
		{
			get { return new Command[] { new Command(RFIDCommandOpCode.ReadControllerStatusList, "Read Controller Status List") }; }
		}

		protected override Hashtable Run(RFIDCommandOpCode cmdCode, Hashtable inParams)
		{
			Hashtable outParams;
			ReadControllerStatusList(inParams, out outParams);
			return outParams;
		}

		public override void Shutdown()
		{
			relay.Dispose();
			base.Shutdown();
		}

		public void ReadControllerStatusList(Hashtable inParams, out Hashtable outParams)
		{
			List<string> nodes = new List<string>();
			foreach (SimReader node in Nodes)
				nodes.Add("Node " + node.ConfigValue("NodeNo") + " : " + node.ReaderId + " [" + node.DriverStatus + "]");
			outParams = Success(null);
			outParams["ControllerStatusList"] = nodes.ToArray();
			outParams["CommandEcho"] = "ReadControllerStatusList";
			Fire(PacketAction.ReceivedNext, (Hashtable)outParams.Clone());
		}
	}
}
