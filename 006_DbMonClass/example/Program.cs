// Example of 006: prints each message that other processes write with OutputDebugString, until
// Enter. It needs Windows' kernel; elsewhere the monitor says why it cannot start.
using System;
using DbMonClass;

namespace DbMonExample
{
	public static class Program
	{
		public static int Main()
		{
			DbMon monitor = new DbMon();
			monitor.TraceMonitorMessage += delegate(object sender, TraceMonitorEventArgs e)
			{
				Console.WriteLine("[" + e.ProcessId + "] " + e.Message.TrimEnd('\r', '\n'));
			};
			try
			{
				monitor.Start();
			}
			catch (Exception ex)
			{
				Console.WriteLine("The debug monitor cannot start: " + ex.GetType().Name + ": " + ex.Message);
				return 1;
			}
			Console.WriteLine("Monitoring debug output; press Enter to stop.");
			Console.ReadLine();
			monitor._active = false;
			return 0;
		}
	}
}
