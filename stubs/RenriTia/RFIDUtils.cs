// Stand-in for the RFID middleware client library: helpers that find the server from the calling
// program's appSettings (Protocol, HostName, RemotePort, URI, HostPort) and open a client channel
// for the server's callbacks when the program has none.
using System;
using System.Collections;
using System.Configuration;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;
using System.Runtime.Serialization.Formatters;

namespace RenriTia.RFID
{
	public static class RFIDUtils
	{
		public static IRFIDReaderFactory GetReaderFactoryUsingAppConfig()
		{
			return GetReaderFactory(Setting("HostName"));
		}

		internal static string Setting(string key)
		{
			string value = ConfigurationManager.AppSettings[key];
			if (value == null)
				throw new ConfigurationErrorsException("Either App.config missing or " + key + " key not found");
			return value;
		}

		internal static IRFIDReaderFactory GetReaderFactory(string hostName)
		{
			RegisterCallbackChannel();
			string url = Setting("Protocol") + "://" + hostName + ":" + Setting("RemotePort") + "/" + Setting("URI");
			return (IRFIDReaderFactory)Activator.GetObject(typeof(IRFIDReaderFactory), url);
		}

		private static void RegisterCallbackChannel()
		{
			lock (typeof(RFIDUtils))
			{
				if (ChannelServices.RegisteredChannels.Length > 0)
					return;
				BinaryServerFormatterSinkProvider serverProvider = new BinaryServerFormatterSinkProvider();
				serverProvider.TypeFilterLevel = TypeFilterLevel.Full;
				IDictionary props = new Hashtable();
				string hostPort = ConfigurationManager.AppSettings["HostPort"];
				props["port"] = hostPort == null ? 0 : Convert.ToInt32(hostPort);
				ChannelServices.RegisterChannel(new TcpChannel(props, null, serverProvider), false);
			}
		}
	}

	/// <summary>Servers and their readers, as the program's configuration names them.</summary>
	public static class RFIDUtilsDBM
	{
		public static string[] GetServerIds()
		{
			return new string[] { RFIDUtils.Setting("HostName") };
		}

		public static string[] GetReaderIdsByServerId(string serverId)
		{
			return RFIDUtils.GetReaderFactory(serverId).GetReaders();
		}
	}

	public static class RFIDUtilsReader
	{
		public static IRFIDReader GetReaderObjectByReaderId(string readerId)
		{
			return RFIDUtils.GetReaderFactoryUsingAppConfig().GetRFIDReader(readerId);
		}
	}
}
