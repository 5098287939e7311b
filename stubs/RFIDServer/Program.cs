// Stand-in for the RFID middleware server: publishes the reader factory and the filter factory on
// loopback TCP (.NET Remoting, TypeFilterLevel.Full), and the filter and reader web services over
// HTTP, until it is stopped.
//   mono RFIDServer.exe [config.xml] [field.xml]
using System;
using System.Collections;
using System.IO;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;
using System.Runtime.Serialization.Formatters;
using System.Threading;
using System.Xml;

namespace RFIDServer
{
	public static class Program
	{
		public static void Main(string[] args)
		{
			string baseDir = AppDomain.CurrentDomain.BaseDirectory;
			string configPath = args.Length > 0 ? args[0] : Path.Combine(baseDir, "RFIDServer.xml");
			string fieldPath = Path.GetFullPath(args.Length > 1 ? args[1] : Path.Combine(baseDir, "field.xml"));

			XmlDocument config = new XmlDocument();
			config.Load(configPath);
			XmlElement root = config.DocumentElement;

			BinaryServerFormatterSinkProvider serverProvider = new BinaryServerFormatterSinkProvider();
			serverProvider.TypeFilterLevel = TypeFilterLevel.Full;
			IDictionary props = new Hashtable();
			props["port"] = Convert.ToInt32(root.GetAttribute("port"));
			props["bindTo"] = "127.0.0.1";
			ChannelServices.RegisterChannel(new TcpChannel(props, new BinaryClientFormatterSinkProvider(), serverProvider), false);

			Server server = new Server(configPath, fieldPath);
			RemotingServices.Marshal(server, root.GetAttribute("readerFactoryUri"), typeof(RenriTia.RFID.IRFIDReaderFactory));
			RemotingServices.Marshal(server.Filters, root.GetAttribute("filterFactoryUri"), typeof(RenriTia.RFID.IRFIDFilterFactory));
			Console.WriteLine("RFID server stand-in on tcp://localhost:" + root.GetAttribute("port") + "/"
				+ root.GetAttribute("readerFactoryUri") + " and /" + root.GetAttribute("filterFactoryUri"));
			SoapHost web = new SoapHost(Convert.ToInt32(root.GetAttribute("webServicePort")));
			web.Add("/RFIDFilterService", typeof(RenriTia.Tools.FilterWSClient.WSFilter.RFIDFilterServiceService), new FilterService(server));
			web.Add("/RFIDReaderService", typeof(RenriTia.Tools.WebServiceClient.localhost.RFIDReaderServiceService), new ReaderService(server));
			web.Start();
			Console.WriteLine("Web services on http://localhost:" + root.GetAttribute("webServicePort") + "/RFIDFilterService and /RFIDReaderService");
			Console.WriteLine("Tag field: " + fieldPath);
			Thread.Sleep(Timeout.Infinite);
		}
	}
}
