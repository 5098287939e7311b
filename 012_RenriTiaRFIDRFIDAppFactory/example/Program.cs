// Example of 012: does the part of the host program that loads the application factory. It gets
// the filter factory from the RFID server, takes an RFIDAppFactory through Create, Init, Connect
// and Start, makes a file listener and a TCP listener application with the configurations beside
// it, lists them and stops on Enter. The factory keeps its files in the program's folder.
using System;
using System.Collections;
using System.IO;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;
using System.Runtime.Serialization.Formatters;
using RenriTia.RFID;
using RenriTia.RFID.RFIDAppFactory;

namespace AppFactoryExample
{
	public static class Program
	{
		public static void Main()
		{
			// The filters call the applications back over remoting.
			BinaryServerFormatterSinkProvider provider = new BinaryServerFormatterSinkProvider();
			provider.TypeFilterLevel = TypeFilterLevel.Full;
			IDictionary properties = new Hashtable();
			properties["port"] = 0;
			ChannelServices.RegisterChannel(new TcpChannel(properties, null, provider), false);
			IRFIDFilterFactory filterFactory = (IRFIDFilterFactory)Activator.GetObject(typeof(IRFIDFilterFactory),
				"tcp://localhost:18085/RFIDFilterFactory");

			RFIDAppFactory factory = new RFIDAppFactory(filterFactory);
			factory.Create();
			factory.Init();
			factory.Connect();
			factory.Start();
			string folder = AppDomain.CurrentDomain.BaseDirectory;
			using (Stream config = File.OpenRead(Path.Combine(folder, "DockDoorFile.xml")))
				factory.GetOrCreateApp("DockDoorFile", "RFIDAppFileListener", config);
			using (Stream config = File.OpenRead(Path.Combine(folder, "DockDoorTCP.xml")))
				factory.GetOrCreateApp("DockDoorTCP", "RFIDAppTCPSocketListener", config);

			foreach (string appId in factory.GetRFIDApps())
			{
				string appInfo;
				factory.GetAppInfoString(appId, out appInfo);
				Console.WriteLine(appId + ": " + appInfo);
			}
			Console.WriteLine("The applications run; press Enter to stop.");
			Console.ReadLine();
			factory.Close();
		}
	}
}
