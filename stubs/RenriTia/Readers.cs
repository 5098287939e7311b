// Stand-in for the RFID middleware client library: the remote reader and filter contracts and the
// command metadata that crosses remoting by value.
using System;
using System.Collections;
using System.IO;
using System.Threading;

namespace RenriTia.RFID
{
	public enum RFIDCommandOpCode
	{
		ReadTagData = 0,
		ReadTagID = 1,
		WriteTagData = 2,
		WriteTagID = 3,
		ContinuousRead = 4,
		StopContinuousRead = 5,
		ReadControllerStatusList = 6
	}

	/// <summary>In-parameter keys; every spelling of "number of bytes to write" is 8.</summary>
	public enum RFIDInParamOpCode
	{
		StartAddress = 1,
		Length = 2,
		Timeout = 3,
		WriteData = 4,
		NUMBER_OF_BYTES_TO_WRITE = 8,
		ORGEN_IN_PARAM_NBYTESTOWRITE = 8,
		wordcount = 8,
		WD = 8,
		E_RFIDParam_WriteText = 8
	}

	public enum RFIDReaderDriverStatus { Inactive = 0, Active = 1 }

	[Serializable]
	public class RFIDCommandCodeInfo
	{
		public RFIDCommandOpCode CmdCode;
		public string Description;
	}

	[Serializable]
	public class RFIDCommandInfo
	{
		public ArrayList ParameterInfo = new ArrayList();
	}

	[Serializable]
	public class RFIDParamInfo
	{
		public string ParamName;
		public string ParamDescription;
		public Type ParamType;
		public bool IsOptional;
		public int MinVal;
		public int MaxVal;
		public RFIDInParamOpCode OpCode;
	}

	[Serializable]
	public class ReaderInfo
	{
		public string VendorName;
		public string ModelName;
	}

	public class DBReaderInfo
	{
	}

	public interface IRFIDReader
	{
		string Vendor { get; }
		string Model { get; }
		string ReaderId { get; }
		string ConfigFile { get; }
		RFIDReaderDriverStatus DriverStatus { get; }
		RFIDCommandCodeInfo[] GetRFIDCommandCodeInfo();
		RFIDCommandInfo GetRFIDCommandInfo(RFIDCommandOpCode cmdCode);
		void Execute(RFIDCommandOpCode cmdCode, Hashtable inParams, out Hashtable outParams);
		string DisplayCmdParameters(string caption, Hashtable paramHash);
		void AddReaderEventSentHandler(RFIDReaderEventHandler handler);
		void AddReaderEventReceivedHandler(RFIDReaderEventHandler handler);
		void AddReaderEventReceivedNextHandler(RFIDReaderEventHandler handler);
		void AddReaderEventExceptionHandler(RFIDReaderEventHandler handler);
		void RemoveReaderEventSentHandler(RFIDReaderEventHandler handler);
		void RemoveReaderEventReceivedHandler(RFIDReaderEventHandler handler);
		void RemoveReaderEventReceivedNextHandler(RFIDReaderEventHandler handler);
		void RemoveReaderEventExceptionHandler(RFIDReaderEventHandler handler);
	}

	public interface IRFIDReaderFactory
	{
		string[] GetReaders();
		string[] GetReaders(string readerType);
		void GetReaderStatus(string readerId, out bool active);
		void GetReaderInfo(string readerId, out ReaderInfo info);
		void GetReaderInfo(string readerId, out string details);
		IRFIDReader GetRFIDReader(string readerId);
		IRFIDReader GetOrCreateReader(string readerId);
		IRFIDReader GetOrCreateReader(string readerId, string vendor, string model, Stream config);
		void ShutdownReader(string readerId);
		void DeleteReader(string readerId);
	}

	public interface IRFIDFilterFactory
	{
		string[] GetFilters();
		IRFIDFilter GetFilter(string filterId);
		bool GetFilterStatus(string filterId);
		void DisableFilter(string filterId);
	}

	public interface IRFIDFilter
	{
		event RFIDEventHandler OnAggregateEventReceived;
		event RFIDEventHandler OnPassThroughEventReceived;
		event RFIDEventHandler OnFilterEventException;
		void AddAggregateEventReceivedHandler(RFIDEventHandler handler);
		void AddPassThroughEventReceivedHandler(RFIDEventHandler handler);
		void AddFilterEventExceptionHandler(RFIDEventHandler handler);
		void RemoveAggregateEventReceivedHandler(RFIDEventHandler handler);
		void RemovePassThroughEventReceivedHandler(RFIDEventHandler handler);
		void RemoveFilterEventExceptionHandler(RFIDEventHandler handler);
		string DisplayCmdParameters(string readerId, string caption, Hashtable paramHash);
	}

	/// <summary>
	/// The reader library's bounded queue, safe between the thread that fills it and the one that
	/// empties it: Dequeue waits for an item.
	/// </summary>
	public static class RFIDReader
	{
		public class Queue
		{
			private readonly System.Collections.Queue items = new System.Collections.Queue();
			private readonly int capacity;

			public Queue(int capacity)
			{
				this.capacity = capacity;
			}

			public int Capacity { get { return capacity; } }

			public int Size { get { lock (items) return items.Count; } }

			public void Enqueue(object item)
			{
				lock (items)
				{
					if (items.Count >= capacity)
						throw new InvalidOperationException("Queue is full.");
					items.Enqueue(item);
					Monitor.Pulse(items);
				}
			}

			public void Dequeue(out object item)
			{
				lock (items)
				{
					while (items.Count == 0)
						Monitor.Wait(items);
					item = items.Dequeue();
				}
			}
		}
	}
}
