// Stand-in for SQL Server: listens on a loopback port and serves each TDS client on its own thread,
// handing the statements on to MariaDB.
//   mono SqlServer.exe [port] [mariadb-host] [mariadb-port]
using System;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace SqlServer
{
	public static class Program
	{
		public static void Main(string[] args)
		{
			int port = args.Length > 0 ? int.Parse(args[0]) : 11433;
			string mariaDbHost = args.Length > 1 ? args[1] : "localhost";
			int mariaDbPort = args.Length > 2 ? int.Parse(args[2]) : 13306;
			foreach (IPAddress address in new[] { IPAddress.Loopback, IPAddress.IPv6Loopback })
			{
				TcpListener listener = new TcpListener(address, port);
				try
				{
					listener.Start();
				}
				catch (SocketException)
				{
					continue;
				}
				new Thread(() => Accept(listener, mariaDbHost, mariaDbPort)) { IsBackground = address != IPAddress.Loopback }.Start();
			}
			Console.WriteLine("SQL Server stand-in on localhost," + port + ", handing on to MariaDB at " + mariaDbHost + ":" + mariaDbPort);
		}

		private static void Accept(TcpListener listener, string mariaDbHost, int mariaDbPort)
		{
			while (true)
			{
				TcpClient client = listener.AcceptTcpClient();
				client.NoDelay = true;
				new Thread(new Session(client, mariaDbHost, mariaDbPort).Run) { IsBackground = true }.Start();
			}
		}
	}
}
