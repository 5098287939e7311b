// Stand-in for the RFID middleware client library: event delegates, event arguments and the
// wrapper that lets the remote server call a client's handler back.
using System;
using System.Collections;

namespace RenriTia.RFID
{
	public delegate void RFIDReaderEventHandler(object sender, RFIDReaderEventArgs args);
	public delegate void RFIDEventHandler(object sender, RFIDEventArgs args);

	/// <summary>Sent, received and received-next packets; every spelling the callers use.</summary>
	public enum PacketAction
	{
		Sent = 0, CommandSent = 0, Request = 0, WRITE = 0, Send = 0, SEND = 0,
		Received = 1, ResponseReceived = 1, Response = 1, READ = 1, Receive = 1, RECEIVE = 1,
		ReceivedNext = 2, ResponseReceivedNext = 2, TIMEOUT = 2, HOST_onlyCMDecho = 2
	}

	public enum ExecuteStatus { Success, Failure }

	public enum FilterEvent { PassThroughReceived, AggregateReceived, FilterException }

	[Serializable]
	public class RFIDEventArgs : EventArgs
	{
		private string eventId = Guid.NewGuid().ToString();
		private DateTime timeStamp = DateTime.Now;

		public string EventId { get { return eventId; } }
		public DateTime TimeStamp { get { return timeStamp; } }
	}

	[Serializable]
	public class RFIDReaderEventArgs : RFIDEventArgs
	{
		public Hashtable ParamHash;
		public PacketAction Action;
		public Exception Exception;
		public string ReaderId;
	}

	[Serializable]
	public class RFIDFilterEventArgs : RFIDReaderEventArgs
	{
		public string FilterId;
		public string FilterName;
		public FilterEvent EventType;
		public object ReportSet;

		public class HashKeys
		{
			public const string Tags = "Tags";
		}
	}

	/// <summary>
	/// Wraps a handler in a MarshalByRefObject so that the server can call it back over
	/// remoting, whatever the handler's target is.
	/// </summary>
	public static class EventWrapper
	{
		public static RFIDReaderEventHandler Create(RFIDReaderEventHandler handler)
		{
			return new RFIDReaderEventHandler(new EventShim(handler).OnReaderEvent);
		}

		public static RFIDEventHandler Create(RFIDEventHandler handler)
		{
			return new RFIDEventHandler(new EventShim(handler).OnEvent);
		}
	}

	/// <summary>The callback object behind a wrapped handler; two shims of one handler are equal.</summary>
	public class EventShim : MarshalByRefObject
	{
		private readonly Delegate handler;

		public EventShim(Delegate handler)
		{
			this.handler = handler;
		}

		public void OnReaderEvent(object sender, RFIDReaderEventArgs args)
		{
			((RFIDReaderEventHandler)handler)(sender, args);
		}

		public void OnEvent(object sender, RFIDEventArgs args)
		{
			((RFIDEventHandler)handler)(sender, args);
		}

		public override bool Equals(object obj)
		{
			EventShim other = obj as EventShim;
			return other != null && Equals(other.handler, handler);
		}

		public override int GetHashCode()
		{
			return handler.GetHashCode();
		}

		public override object InitializeLifetimeService()
		{
			return null;
		}
	}
}
