// Stand-in for the middleware's core library: logging, the application exception, the element
// life cycle and the RFID application contracts that the application factory implements.
using System;
using System.IO;

namespace RenriTia.Core.Logger
{
	public interface ITraceLog
	{
		bool IsDebugEnabled { get; }
		bool IsWarnEnabled { get; }
		bool IsErrorEnabled { get; }
		void Debug(object message);
		void Warn(object message);
		void Warn(object message, Exception exception);
		void Error(object message, Exception exception);
	}

	/// <summary>Hands out loggers that write through to System.Diagnostics.Trace.</summary>
	public static class TraceLogManager
	{
		public static ITraceLog GetLogger(Type type)
		{
			return new TraceLog(type.FullName);
		}

		private class TraceLog : ITraceLog
		{
			private readonly string name;

			public TraceLog(string name)
			{
				this.name = name;
			}

			public bool IsDebugEnabled { get { return true; } }
			public bool IsWarnEnabled { get { return true; } }
			public bool IsErrorEnabled { get { return true; } }

			public void Debug(object message) { Write("DEBUG", message, null); }
			public void Warn(object message) { Write("WARN", message, null); }
			public void Warn(object message, Exception exception) { Write("WARN", message, exception); }
			public void Error(object message, Exception exception) { Write("ERROR", message, exception); }

			private void Write(string level, object message, Exception exception)
			{
				System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("s") + " " + level + " " + name + " - " + message
					+ (exception == null ? "" : " : " + exception.Message));
			}
		}
	}
}

namespace RenriTia.Core.GenericException
{
	[Serializable]
	public class GenericAppException : ApplicationException
	{
		public GenericAppException(string message) : base(message) { }
		public GenericAppException(string message, Exception inner) : base(message, inner) { }
		protected GenericAppException(System.Runtime.Serialization.SerializationInfo info,
			System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
	}
}

namespace RenriTia.Core.Utils
{
	[Serializable]
	public class NoTagDataException : Exception
	{
		public NoTagDataException(string message) : base(message) { }
	}
}

namespace RenriTia.Core.RemoteComponent
{
	public delegate void StateChangeEventHandler(object sender, StateChangeEventArgs args);

	[Serializable]
	public class StateChangeEventArgs : EventArgs
	{
	}
}

namespace RenriTia.Core.KTElement
{
	using RenriTia.Core.RemoteComponent;

	/// <summary>The element's life cycle; AppInfo.State carries the number, where 2 is a started element.</summary>
	public enum KTElementStates { Created = 0, Initialized = 1, Started = 2, Stopped = 3, Connected = 4, Disconnected = 5, Closed = 6 }

	public interface IKTElement
	{
		void Create();
		void Init();
		void Connect();
		void Start();
		void Stop();
		void Disconnect();
		void Save();
		void Close();
		KTElementStates State { get; }
		string[] ClassNames { get; }
		event StateChangeEventHandler OnStateChanged;
	}
}

namespace RenriTia.RFID.KTRFIDApp
{
	using RenriTia.Core.RemoteComponent;

	public interface IRFIDApp
	{
		string[] FilterIds { get; }
		string AppDescription { get; set; }
		string AppName { get; }
		string AppId { get; }
		string AppCategory { get; }
		string[] TellLogRecords(int recCount);
		string[] TellErrorRecords(int recCount);
		event StateChangeEventHandler OnStateChanged;
	}

	public interface IRFIDAppFactory
	{
		IRFIDApp GetRFIDApp(string appId);
		IRFIDApp GetOrCreateApp(string appId, string appCategory);
		IRFIDApp GetOrCreateApp(string appId, string appCategory, Stream configStream);
		IRFIDApp GetOrCreateApp(string appId, string appCategory, Stream configStream, bool startKTElement);
		AppInfo GetAppInfo(string appId);
		bool GetAppInfoString(string appId, out string strAppInfo);
		string[] GetRFIDApps();
		void Clear();
		bool GetAppStatus(string appId);
		bool DeleteApp(string appId);
		void DisableApp(string appId);
		Stream GetAppConfiguration(string appId);
		void SetAppConfiguration(string appId, Stream configStream);
	}

	[Serializable]
	public class AppInfo
	{
		public string Name, Description, Category;
		public int State;
		public int LogRecCount, ErrRecCount;
	}

	public class RFIDElementStateHash
	{
	}
}
