using System;
using System.Runtime.InteropServices;

namespace DbMonClass
{
	/// <summary>
	/// Carries one debug message: the sending process number and the text copied out of unmanaged
	/// memory.
	/// </summary>
	public class TraceMonitorEventArgs
	{
		private int _processId;
		private string _message;

		public string Message
		{
			get {return _message;}
		}
		public int ProcessId
		{
			get {return _processId;}
		}
		public unsafe TraceMonitorEventArgs(int processId, sbyte* message)
		{
			_processId=processId;
			IntPtr ptr=(IntPtr)message;
			// Copies the text into a managed string, so the args stay valid after the buffer is
			// reused.
			_message=Marshal.PtrToStringAnsi(ptr);
		}
	}

	public delegate void TraceMonitorEventHandler(object sender, TraceMonitorEventArgs e);

	public class DbMon
	{
		public bool _active;

		public event TraceMonitorEventHandler TraceMonitorMessage;

		public DbMon()
		{
			// Starts with no listeners.
			TraceMonitorMessage=null;
		}
	}
}
