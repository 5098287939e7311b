/*
 * Listens for debug text that other processes publish through the named DBWIN buffer, and raises
 * an event for each message. Start creates two named auto-reset events and a 4096-byte named
 * mapping, then runs Monitor on a background thread. Monitor signals DBWIN_BUFFER_READY, waits for
 * DBWIN_DATA_READY, reads a process id and ANSI text from the view, raises TraceMonitorMessage,
 * and signals ready again. Start, Monitor and Close share the four handle fields. Close runs when
 * Start fails or when the monitor thread ends after _active is cleared.
 */
using System;
using System.Runtime.InteropServices;

namespace DbMonClass
{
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
			// The text is copied into a managed string up to its first zero byte, before Monitor
			// signals that the shared buffer is free again.
			_message=Marshal.PtrToStringAnsi((IntPtr)message);
		}
	}

	public delegate void TraceMonitorEventHandler(object sender, TraceMonitorEventArgs e);

	public class DbMon
	{
		/// <summary>
		/// Monitor checks this flag on each loop pass, so clearing it ends the thread within about
		/// one 100 ms wait.
		/// </summary>
		public bool _active;

		public event TraceMonitorEventHandler TraceMonitorMessage;

		public DbMon()
		{
			TraceMonitorMessage=null;
		}

		private const uint PAGE_READWRITE=4;
		private const uint FILE_MAP_READ=4;
		private const uint BUFFER_SIZE=4096;
		private const uint WAIT_OBJECT_0=0;
		private const int THREAD_PRIORITY_TIME_CRITICAL=15;

		[StructLayout(LayoutKind.Sequential)]
		private struct SecurityAttributes
		{
			public int nLength;
			public IntPtr lpSecurityDescriptor;
			public int bInheritHandle;
		}

		/// <summary>
		/// Zero means not open, which Close relies on.
		/// </summary>
		private IntPtr _bufferReady, _dataReady, _mapping, _view;

		/// <summary>
		/// Opens the shared DBWIN buffer and its events, open to every process, and monitors it on a
		/// background thread until _active is set false. Throws what the system calls throw when the
		/// monitor cannot start (there is no Windows kernel, or a handle cannot be opened).
		/// </summary>
		public void Start()
		{
			// Every buffer must stay allocated until the objects are created, so all are freed
			// only in finally.
			IntPtr sd=Marshal.AllocHGlobal(64);
			IntPtr sa=Marshal.AllocHGlobal(Marshal.SizeOf(typeof(SecurityAttributes)));
			IntPtr readyName=Marshal.StringToHGlobalAnsi("DBWIN_BUFFER_READY");
			IntPtr dataName=Marshal.StringToHGlobalAnsi("DBWIN_DATA_READY");
			IntPtr bufferName=Marshal.StringToHGlobalAnsi("DBWIN_BUFFER");
			try
			{
				// A DACL marked present with a null pointer grants access to every caller; each
				// call returns zero on failure.
				if (NativeMethods.InitializeSecurityDescriptor(sd, 1)==0 || NativeMethods.SetSecurityDescriptorDacl(sd, 1, IntPtr.Zero, 0)==0)
					throw new ApplicationException("The debug monitor's security descriptor failed: error "+NativeMethods.GetLastError());
				SecurityAttributes attributes=new SecurityAttributes();
				attributes.nLength=Marshal.SizeOf(typeof(SecurityAttributes));
				attributes.lpSecurityDescriptor=sd;
				// false, because sa is freshly allocated and holds no old structure to free.
				Marshal.StructureToPtr(attributes, sa, false);

				// Auto-reset and initially unsignaled, so each SetEvent releases a single waiter.
				_bufferReady=Open(NativeMethods.CreateEventA(sa, 0, 0, readyName), "DBWIN_BUFFER_READY");
				_dataReady=Open(NativeMethods.CreateEventA(sa, 0, 0, dataName), "DBWIN_DATA_READY");
				_mapping=Open(NativeMethods.CreateFileMappingA(new IntPtr(-1), sa, PAGE_READWRITE, 0, BUFFER_SIZE, bufferName), "DBWIN_BUFFER");
				// A size of 0 maps the whole mapping, with read access.
				_view=Open(NativeMethods.MapViewOfFile(_mapping, FILE_MAP_READ, 0, 0, 0), "the view of DBWIN_BUFFER");
			}
			catch
			{
				// Releases whichever handles were opened before the failure; zero ones are
				// skipped.
				Close();
				throw;
			}
			finally
			{
				Marshal.FreeHGlobal(bufferName);
				Marshal.FreeHGlobal(dataName);
				Marshal.FreeHGlobal(readyName);
				Marshal.FreeHGlobal(sa);
				Marshal.FreeHGlobal(sd);
			}
			// Set before the thread starts, so its loop doesn't exit at once.
			_active=true;
			System.Threading.Thread monitor=new System.Threading.Thread(new System.Threading.ThreadStart(Monitor));
			// A background thread doesn't keep the process alive.
			monitor.IsBackground=true;
			monitor.Start();
		}

		/// <summary>
		/// Turns a zero handle into an exception. This also covers MapViewOfFile, whose null
		/// address comes back as IntPtr.Zero.
		/// </summary>
		private static IntPtr Open(IntPtr handle, string name)
		{
			if (handle==IntPtr.Zero)
				throw new ApplicationException("Cannot open "+name+": error "+NativeMethods.GetLastError());
			return handle;
		}

		/// <summary>Raises TraceMonitorMessage for each message written to the buffer, while _active.</summary>
		private unsafe void Monitor()
		{
			try
			{
				// A high priority keeps writers that wait on the ready event blocked only briefly.
				NativeMethods.SetThreadPriority(NativeMethods.GetCurrentThread(), THREAD_PRIORITY_TIME_CRITICAL);
				NativeMethods.SetEvent(_bufferReady);
				while (_active)
				{
					// Waits in short steps, so that setting _active false ends the thread.
					if (NativeMethods.WaitForSingleObject(_dataReady, 100)!=WAIT_OBJECT_0)
						continue;
					// The buffer starts with a 4-byte process id; processId+1 advances by
					// sizeof(int), to byte 4, where the text begins.
					int* processId=(int*)_view.ToPointer();
					// Copying to a local keeps the last unsubscribe from nulling the event between
					// the check and the call.
					TraceMonitorEventHandler handler=TraceMonitorMessage;
					if (handler!=null)
						handler(this, new TraceMonitorEventArgs(*processId, (sbyte*)(processId+1)));
					// Signalled only after the handler returns, so a slow handler delays every
					// writer.
					NativeMethods.SetEvent(_bufferReady);
				}
			}
			finally
			{
				// Also runs when a handler throws, which ends the thread with the handles closed.
				Close();
			}
		}

		private void Close()
		{
			if (_view!=IntPtr.Zero)
				NativeMethods.UnmapViewOfFile(_view);
			foreach (IntPtr handle in new IntPtr[] {_mapping, _dataReady, _bufferReady})
				if (handle!=IntPtr.Zero)
					NativeMethods.CloseHandle(handle);
			// Zeroing lets a second Close run without releasing anything twice.
			_view=_mapping=_dataReady=_bufferReady=IntPtr.Zero;
		}
	}
}
