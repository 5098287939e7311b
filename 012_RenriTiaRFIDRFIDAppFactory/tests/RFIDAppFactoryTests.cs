/*
 * Runs RFIDAppFactory as a host would. StartFactory takes a factory through Create, Init, Connect
 * and Start over a new base path, and the tests add file and TCP listener applications on the
 * DockDoor filter from XML built by Config and TCPSettings. Tags reach an application in one of
 * two ways: from the RFID field file written by PlaceTag, which the tests wait on with WaitFor and
 * read with ReadText, or straight through EvtDataHandler of an application built without a
 * factory. Receive acts as the TCP host that the application connects to. Dispose closes every
 * factory made.
 */
using System;
using System.Collections;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;
using System.Runtime.Serialization.Formatters;
using System.Text;
using System.Threading;
using System.Xml;
using RenriTia.RFID;
using RenriTia.RFID.RFIDAppFactory;
using Xunit;
using TAGWrapper = RenriTia.Application.ListnerApplication.TAGWrapper;

namespace RFIDAppFactory.Tests
{
	/// <summary>
	/// 012's jobs as its host runs them: the factory's life cycle, its file and TCP listener
	/// applications over the RFID stand-in's DockDoor filter, and what it keeps under its base path.
	/// </summary>
	public class RFIDAppFactoryTests : IDisposable
	{
		/// <summary>
		/// One base path per test instance; the factory keeps its applications' configurations,
		/// logs and output files under its AppConfig folder.
		/// </summary>
		private readonly string basePath = Path.Combine(Path.GetTempPath(), "appfactory-" + Guid.NewGuid().ToString("N"));
		private readonly IRFIDFilterFactory filterFactory;
		/// <summary>
		/// Every factory that StartFactory makes is closed in Dispose, including one the test
		/// closed itself.
		/// </summary>
		private readonly ArrayList factories = new ArrayList();

		static RFIDAppFactoryTests()
		{
			// The host's channel, on which the filters call the applications back.
			BinaryServerFormatterSinkProvider provider = new BinaryServerFormatterSinkProvider();
			// Full is needed for remoting callbacks, which the default Low level refuses to
			// deserialize.
			provider.TypeFilterLevel = TypeFilterLevel.Full;
			IDictionary properties = new Hashtable();
			properties["port"] = 0;
			// Registered once in the static constructor, since registering a second channel of the
			// same name in one domain throws; port 0 lets the system pick a free port.
			ChannelServices.RegisterChannel(new TcpChannel(properties, null, provider), false);
		}

		public RFIDAppFactoryTests()
		{
			filterFactory = (IRFIDFilterFactory)Activator.GetObject(typeof(IRFIDFilterFactory), "tcp://localhost:18085/RFIDFilterFactory");
		}

		public void Dispose()
		{
			foreach (RenriTia.RFID.RFIDAppFactory.RFIDAppFactory factory in factories)
				factory.Close();
		}

		private RenriTia.RFID.RFIDAppFactory.RFIDAppFactory StartFactory()
		{
			// The calls follow the host's order, and the tests add applications only after Start
			// has run.
			RenriTia.RFID.RFIDAppFactory.RFIDAppFactory factory = new RenriTia.RFID.RFIDAppFactory.RFIDAppFactory(filterFactory, basePath);
			factories.Add(factory);
			factory.Create();
			factory.Init();
			factory.Connect();
			factory.Start();
			return factory;
		}

		/// <summary>A listener application's configuration over the DockDoor filter, with the given listener settings.</summary>
		private static Stream Config(string name, string settings, int bufferSize = 100)
		{
			// Builds the application XML: its name, one DockDoor filter, a buffer size of 100
			// unless given, a log file named after the application, and the listener settings
			// appended last.
			return new MemoryStream(Encoding.UTF8.GetBytes("<ListnerAppConfig Name=\"" + name + "\" Description=\"Dock door\">"
				+ "<Server Protocol=\"tcp\" HostName=\"localhost\" RemotePort=\"18085\" URI=\"RFIDFilterFactory\" />"
				+ "<FilterSettings BufferSize=\"" + bufferSize + "\"><Filters><FilterID>DockDoor</FilterID></Filters></FilterSettings>"
				+ "<LogFileName>" + name + ".log</LogFileName>" + settings + "</ListnerAppConfig>"));
		}

		private static string TCPSettings(int port, int packetSize)
		{
			return "<TCPListnerSettings Protocol=\"TCP\" Host=\"localhost\" Port=\"" + port + "\" PacketSize=\"" + packetSize + "\" />";
		}

		/// <summary>Puts a new EMS tag in front of READER00001 (of the DockDoor filter) and gives its serial.</summary>
		private static string PlaceTag()
		{
			// 16 hex characters from the highest Ticks digits, so calls a few tenths of a
			// millisecond apart give new serials.
			string serial = "E007" + DateTime.Now.Ticks.ToString("X12").Substring(0, 12);
			File.WriteAllText(Environment.GetEnvironmentVariable("RFID_FIELD"),
				"<Field><Tag serial=\"" + serial + "\" type=\"EMSLRP\" reader=\"READER00001\" /></Field>");
			return serial;
		}

		private static bool WaitFor(Func<bool> condition)
		{
			// Polls every 200 ms for up to 20 seconds, then evaluates the condition once more, so
			// the result reflects the last state.
			DateTime until = DateTime.Now.AddSeconds(20);
			while (!condition() && DateTime.Now < until)
				Thread.Sleep(200);
			return condition();
		}

		private static string ReadText(string file)
		{
			// ReadWrite and Delete sharing let the test read while the application holds the file
			// open for writing.
			using (FileStream stream = new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.ReadWrite | FileShare.Delete))
				return new StreamReader(stream).ReadToEnd();
		}

		/// <summary>Reads what the client sends until the text holds all the strings and ends with a whole element.</summary>
		private static string Receive(TcpListener listener, params string[] expected)
		{
			// Accepts a single connection; the 20-second receive timeout makes a silent sender
			// fail the read instead of hanging.
			using (TcpClient client = listener.AcceptTcpClient())
			{
				client.ReceiveTimeout = 20000;
				StringBuilder received = new StringBuilder();
				byte[] buffer = new byte[4096];
				// Keeps reading while any expected string is missing or the text does not end with
				// a closed RFIDEvent; a zero-byte read means the sender closed, and the loop ends
				// with what arrived.
				while (Array.Exists(expected, s => !received.ToString().Contains(s)) || !received.ToString().EndsWith("</RFIDEvent>"))
				{
					int count = client.GetStream().Read(buffer, 0, buffer.Length);
					if (count == 0)
						break;
					received.Append(Encoding.UTF8.GetString(buffer, 0, count));
				}
				return received.ToString();
			}
		}

		[Fact]
		public void TheFileAppWritesItsFiltersTagsToItsFileAlsoAfterItsFactoryConnectsAgain()
		{
			string serial = PlaceTag();
			RenriTia.RFID.RFIDAppFactory.RFIDAppFactory factory = StartFactory();
			factory.GetOrCreateApp("Gate1", "RFIDAppFileListener", Config("Gate1", "<FileListnerSettings Location=\"Gate1.txt\" Size=\"1000000\" />"));

			string file = Path.Combine(basePath, "AppConfig", "Gate1.txt");
			// Gate1.txt is resolved under the factory's AppConfig folder, not under the current
			// directory.
			Assert.True(WaitFor(() => ReadText(file).Contains("Tag Serial No.\t: " + serial)), ReadText(file));
			Assert.Contains("Tag Name\t\t: EMSLRPTag", ReadText(file));
			Assert.Equal(new[] { "Gate1" }, factory.GetRFIDApps());
			string appInfo;
			Assert.True(factory.GetAppInfoString("Gate1", out appInfo));
			// Name, description and category, then three states, comma-separated.
			Assert.Equal("Gate1,Dock door,RFIDAppFileListener,ASData,Log,NotError", appInfo);

			// The host's life cycle takes the application with it, back to its filters.
			factory.Stop();
			// Disconnect and Connect come between Stop and Start; a tag placed afterwards must
			// still reach the file.
			factory.Disconnect();
			factory.Connect();
			factory.Start();
			string later = PlaceTag();
			Assert.True(WaitFor(() => ReadText(file).Contains("Tag Serial No.\t: " + later)), ReadText(file));
		}

		[Fact]
		public void TheTCPAppSendsEachEventOfItsFilterAsXML()
		{
			TcpListener host = new TcpListener(IPAddress.Loopback, 0);
			host.Start();
			try
			{
				string serial = PlaceTag();
				StartFactory().GetOrCreateApp("Gate2", "RFIDAppTCPSocketListener",
					Config("Gate2", TCPSettings(((IPEndPoint)host.LocalEndpoint).Port, 512)));

				// The tag's first event may be the aggregate one (the tags at the reader changed).
				XmlDocument xDoc = new XmlDocument();
				// Several RFIDEvent elements may arrive back to back, so the text is wrapped in
				// one root before parsing.
				xDoc.LoadXml("<Received>" + Receive(host, "SerialNo=\"" + serial + "\"", "PassThroughReceived") + "</Received>");
				XmlElement tag = (XmlElement)xDoc.SelectSingleNode("//RFIDEvent[@EventType='PassThroughReceived']/Tag[@SerialNo='" + serial + "']");
				Assert.NotNull(tag);
				Assert.Equal("DockDoor", ((XmlElement)tag.ParentNode).GetAttribute("FilterId"));
				Assert.Equal("READER00001", tag.GetAttribute("ReaderId"));
				// Data is hex with two characters per byte, so 96 characters mean 48 bytes of tag
				// data.
				Assert.Equal(96, tag.GetAttribute("Data").Length);
			}
			finally
			{
				host.Stop();
			}
		}

		[Fact]
		public void WithoutAHostTheTCPAppReportsTheConnectionError()
		{
			// A port is taken and released at once, so no host listens on it when the application
			// connects.
			TcpListener closed = new TcpListener(IPAddress.Loopback, 0);
			closed.Start();
			int port = ((IPEndPoint)closed.LocalEndpoint).Port;
			closed.Stop();
			PlaceTag();
			RenriTia.RFID.RFIDAppFactory.RFIDAppFactory factory = StartFactory();
			factory.GetOrCreateApp("Gate3", "RFIDAppTCPSocketListener", Config("Gate3", TCPSettings(port, 0)));

			string appInfo = null;
			// The lambda sets appInfo on each poll, so the failure message shows its last value.
			Assert.True(WaitFor(() => factory.GetAppInfoString("Gate3", out appInfo) && appInfo.EndsWith(",Error")), appInfo);
			Assert.Contains("Could not connect to localhost:" + port, factory.GetRFIDApp("Gate3").TellErrorRecords(1)[0]);
			// The same error is expected both in the application's error records and in its log
			// file.
			Assert.Contains("Could not connect to localhost:" + port, ReadText(Path.Combine(basePath, "AppConfig", "Gate3.log")));
		}

		[Fact]
		public void AnAppsConfigurationIsReadBackReplacedAndKeptForTheNextStart()
		{
			RenriTia.RFID.RFIDAppFactory.RFIDAppFactory factory = StartFactory();
			factory.GetOrCreateApp("Gate4", "RFIDAppFileListener", Config("Gate4", "<FileListnerSettings Location=\"Gate4.txt\" Size=\"0\" />"));
			string config = new StreamReader(factory.GetAppConfiguration("Gate4")).ReadToEnd();
			Assert.Contains("Location=\"Gate4.txt\"", config);

			// A refused configuration leaves the application running as it was: its tags, its info and its saved configuration.
			string info;
			factory.GetAppInfoString("Gate4", out info);
			string later = null;
			string renamed = config.Replace("Name=\"Gate4\"", "Name=\"Other\"");
			// Three refused configurations: one without FilterID, one renamed onto a filter that
			// does not exist, and one renamed without FileListnerSettings.
			foreach (string refused in new[] { config.Replace("<FilterID>DockDoor</FilterID>", ""), renamed.Replace("DockDoor", "NoSuchFilter"),
				renamed.Remove(renamed.IndexOf("<FileListnerSettings")) + "</ListnerAppConfig>" })
			{
				Assert.ThrowsAny<Exception>(() => factory.SetAppConfiguration("Gate4", new MemoryStream(Encoding.UTF8.GetBytes(refused))));
				later = PlaceTag();
				// After each refusal the application still writes new tags to its old file.
				Assert.True(WaitFor(() => ReadText(Path.Combine(basePath, "AppConfig", "Gate4.txt")).Contains(later)), refused);
				string infoNow;
				factory.GetAppInfoString("Gate4", out infoNow);
				Assert.Equal(info, infoNow);
				// The saved configuration is exactly what was read before the refusals.
				Assert.Equal(config, new StreamReader(factory.GetAppConfiguration("Gate4")).ReadToEnd());
			}

			// An accepted configuration moves the output to Gate4b.txt. The last tag placed in the
			// loop is still in the field and must appear there.
			factory.SetAppConfiguration("Gate4", new MemoryStream(Encoding.UTF8.GetBytes(config.Replace("Gate4.txt", "Gate4b.txt"))));
			string file = Path.Combine(basePath, "AppConfig", "Gate4b.txt");
			Assert.True(WaitFor(() => File.Exists(file) && ReadText(file).Contains(later)));
			factory.Close();

			// A new factory over the same base path brings the application back, as configured last.
			RenriTia.RFID.RFIDAppFactory.RFIDAppFactory again = StartFactory();
			// The application comes back enabled, with its category and the Gate4b.txt location.
			Assert.Equal(new[] { "Gate4" }, again.GetRFIDApps());
			Assert.Equal("RFIDAppFileListener", again.GetRFIDApp("Gate4").AppCategory);
			Assert.Contains("Location=\"Gate4b.txt\"", new StreamReader(again.GetAppConfiguration("Gate4")).ReadToEnd());
			Assert.True(again.GetAppStatus("Gate4"));
		}

		[Fact]
		public void ADisabledAppStopsAndADeletedOneIsGoneWithItsFiles()
		{
			PlaceTag();
			RenriTia.RFID.RFIDAppFactory.RFIDAppFactory factory = StartFactory();
			factory.GetOrCreateApp("Gate5", "RFIDAppFileListener", Config("Gate5", "<FileListnerSettings Location=\"Gate5.txt\" Size=\"0\" />", 2));
			int stateChanges = 0;
			// Incremented with Interlocked because the test reads the count while the factory
			// raises the event.
			factory.OnStateChanged += delegate { Interlocked.Increment(ref stateChanges); };
			Assert.True(factory.GetAppStatus("Gate5"));

			factory.DisableApp("Gate5");
			Assert.False(factory.GetAppStatus("Gate5"));
			Assert.True(WaitFor(() => stateChanges > 0));
			string appInfo;
			factory.GetAppInfoString("Gate5", out appInfo);
			// A disabled application's info shows NotASData in place of ASData.
			Assert.Contains(",NotASData,", appInfo);
			// A disabled application queues no more tags, so its small buffer loses none.
			Thread.Sleep(4000);
			Assert.Empty(factory.GetRFIDApp("Gate5").TellErrorRecords(-1));

			// DeleteApp returns true only the first time. Afterwards the application, its
			// configuration and its log are gone, and each lookup gives null, false or an empty
			// info string.
			Assert.True(factory.DeleteApp("Gate5"));
			Assert.Empty(factory.GetRFIDApps());
			Assert.Null(factory.GetRFIDApp("Gate5"));
			Assert.Null(factory.GetAppConfiguration("Gate5"));
			Assert.False(File.Exists(Path.Combine(basePath, "AppConfig", "Gate5.log")));
			Assert.False(factory.DeleteApp("Gate5"));
			Assert.False(factory.GetAppInfoString("Gate5", out appInfo));
			Assert.Equal("", appInfo);
		}

		[Fact]
		public void AnUnknownCategoryAMissingOrIncompleteConfigurationIsRefused()
		{
			RenriTia.RFID.RFIDAppFactory.RFIDAppFactory factory = StartFactory();
			ListnerException ex = Assert.Throws<ListnerException>(() => factory.GetOrCreateApp("Gate6", "RFIDAppDatabaseListener",
				Config("Gate6", "")));
			// The message lists the categories the factory makes.
			Assert.Equal("Unknown application category RFIDAppDatabaseListener; the factory makes RFIDAppFileListener, RFIDAppTCPSocketListener.", ex.Message);
			// No configuration stream at all.
			ex = Assert.Throws<ListnerException>(() => factory.GetOrCreateApp("Gate6", "RFIDAppFileListener"));
			Assert.Equal("Application Gate6 has no configuration.", ex.Message);
			ex = Assert.Throws<ListnerException>(() => factory.GetOrCreateApp("Gate6", "RFIDAppTCPSocketListener", Config("Gate6", "")));
			Assert.Contains("The configuration of Gate6 has no TCPListnerSettings.", ex.Message);
			// A missing filter setting in an otherwise present configuration is named by its
			// XPath.
			ex = Assert.Throws<ListnerException>(() => factory.GetOrCreateApp("Gate6", "RFIDAppFileListener",
				new MemoryStream(Encoding.UTF8.GetBytes("<ListnerAppConfig><Server /><LogFileName>Gate6.log</LogFileName></ListnerAppConfig>"))));
			Assert.Contains("The configuration of Gate6 has no /ListnerAppConfig/FilterSettings/Filters/FilterID.", ex.Message);
			// None of the refused calls leaves an application behind.
			Assert.Empty(factory.GetRFIDApps());
		}

		private static TAGWrapper Tag(string serial, string eventId, FilterEvent eventType)
		{
			TAGWrapper tag = new TAGWrapper();
			tag.tagSerialNo = serial;
			// Bytes 1, 2 and 0xAB, which the TCP application sends as the hex text 0102AB.
			tag.tagData = new byte[] { 1, 2, 0xAB };
			tag.filterEventID = eventId;
			tag.filterEventType = eventType;
			tag.reportSet = "report";
			return tag;
		}

		[Fact]
		public void TheFileStartsOverOnceItHasReachedItsSize()
		{
			Directory.CreateDirectory(basePath);
			// Built without a filter factory and given basePath directly, so its file lies in
			// basePath itself rather than in AppConfig.
			RFIDAppFileListener app = new RFIDAppFileListener(null, "Gate7", Config("Gate7", "<FileListnerSettings Location=\"Gate7.txt\" Size=\"300\" />"), basePath);
			app.Create();
			try
			{
				string file = Path.Combine(basePath, "Gate7.txt");
				app.EvtDataHandler(new[] { Tag("E00700000000000A", "e1", FilterEvent.PassThroughReceived) });
				app.EvtDataHandler(new[] { Tag("E00700000000000B", "e2", FilterEvent.PassThroughReceived) });
				Assert.Contains("E00700000000000B", ReadText(file));
				Assert.Contains("E00700000000000A", ReadText(file));
				// With Size 300 the third entry makes the file start over, so the first serial is
				// gone and the third is there.
				app.EvtDataHandler(new[] { Tag("E00700000000000C", "e3", FilterEvent.PassThroughReceived) });
				Assert.DoesNotContain("E00700000000000A", ReadText(file));
				Assert.Contains("E00700000000000C", ReadText(file));
			}
			finally
			{
				app.Close();
			}
		}

		[Fact]
		public void TheTCPAppSendsOneElementPerEventInPackets()
		{
			TcpListener host = new TcpListener(IPAddress.Loopback, 0);
			host.Start();
			Directory.CreateDirectory(basePath);
			RFIDAppTCPSocketListener app = new RFIDAppTCPSocketListener(null, "Gate8",
				Config("Gate8", TCPSettings(((IPEndPoint)host.LocalEndpoint).Port, 16)), basePath);
			app.Create();
			try
			{
				// Three tags in two events: e1 holds tags 01 and 03, and e2 holds tag 02.
				app.EvtDataHandler(new[] { Tag("01", "e1", FilterEvent.PassThroughReceived), Tag("02", "e2", FilterEvent.AggregateReceived),
					Tag("03", "e1", FilterEvent.PassThroughReceived) });
				XmlDocument xDoc = new XmlDocument();
				// The adjacent end and start tags make Receive wait until a second event element
				// has begun.
				xDoc.LoadXml("<Received>" + Receive(host, "SerialNo=\"01\"", "SerialNo=\"02\"", "SerialNo=\"03\"", "</RFIDEvent><RFIDEvent") + "</Received>");
				XmlNodeList events = xDoc.SelectNodes("/Received/RFIDEvent");
				Assert.Equal(2, events.Count);
				// Each event element carries its own sequence number.
				Assert.NotEqual(((XmlElement)events[0]).GetAttribute("SequenceNo"), ((XmlElement)events[1]).GetAttribute("SequenceNo"));
				XmlElement passThrough = (XmlElement)xDoc.SelectSingleNode("//RFIDEvent[@EventId='e1']");
				Assert.Equal("PassThroughReceived", passThrough.GetAttribute("EventType"));
				Assert.Equal("report", passThrough.GetAttribute("ReportSet"));
				// Both e1 tags are grouped under one element, with their data in hex.
				Assert.Equal(2, passThrough.SelectNodes("Tag[@Data='0102AB']").Count);
				XmlElement aggregate = (XmlElement)xDoc.SelectSingleNode("//RFIDEvent[@EventId='e2']");
				Assert.Equal("AggregateReceived", aggregate.GetAttribute("EventType"));
				Assert.Equal("02", ((XmlElement)aggregate.SelectSingleNode("Tag")).GetAttribute("SerialNo"));
			}
			finally
			{
				app.Close();
				host.Stop();
			}
		}
	}
}
