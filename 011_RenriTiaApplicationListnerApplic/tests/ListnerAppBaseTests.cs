/*
 * Runs a CListnerAppBase subclass against the DockDoor filter and checks that disabling and
 * re-enabling the filter delivers no event twice. Listener writes its own configuration and
 * records the event ID of each tag it receives.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
using System.Xml;
using RenriTia.Application.ListnerApplication;
using RenriTia.RFID;
using Xunit;

namespace ListnerApplication.Tests
{
	/// <summary>A listener application on the base, against the RFID server stand-in: the tags of its filter's events.</summary>
	public class ListnerAppBaseTests
	{
		private class Listener : CListnerAppBase
		{
			/// <summary>
			/// Static, so every Listener instance writes its config and log into the same folder.
			/// </summary>
			private static readonly string folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "listner-" + Guid.NewGuid().ToString("N"))).FullName;
			public readonly List<string> eventIds = new List<string>();

			public override string GetConfigFileName
			{
				get
				{
					string file = Path.Combine(folder, "Listner.Config");
					// Rewritten at each read of the property, with the log placed in the same
					// folder.
					File.WriteAllText(file, "<ListnerAppConfig><Server Protocol=\"tcp\" HostName=\"localhost\" RemotePort=\"18085\" URI=\"RFIDFilterFactory\" />"
						+ "<FilterSettings FilterPort=\"0\" BufferSize=\"1000\"><Filters><FilterID>DockDoor</FilterID></Filters></FilterSettings>"
						+ "<LogFileName>" + Path.Combine(folder, "Listner.log") + "</LogFileName></ListnerAppConfig>");
					return file;
				}
			}

			public override void EvtDataHandler(TAGWrapper[] wsTags)
			{
				// Locked because events arrive on another thread while the test reads the list
				// under the same lock.
				lock (eventIds)
					foreach (TAGWrapper tag in wsTags)
						eventIds.Add(tag.filterEventID);
			}

			public override void LoadConfigFile(XmlDocument xDoc)
			{
			}
		}

		[Fact]
		public void AfterItsFilterIsDisabledAndEnabledEachEventComesOnce()
		{
			IRFIDFilterFactory factory = (IRFIDFilterFactory)Activator.GetObject(typeof(IRFIDFilterFactory), "tcp://localhost:18085/RFIDFilterFactory");
			factory.GetFilter("DockDoor");
			Listener listener = new Listener();
			listener.Start();
			try
			{
				// Waits up to 100 × 200 ms = 20 seconds for a first event before disabling the
				// filter.
				for (int i = 0; i < 100 && listener.eventIds.Count == 0; i++)
					Thread.Sleep(200);
				factory.DisableFilter("DockDoor");
				Thread.Sleep(5000);
				// GetFilter enables the filter again after DisableFilter, as the test's name says.
				factory.GetFilter("DockDoor");
				Thread.Sleep(10000);
				lock (listener.eventIds)
				{
					Assert.NotEmpty(listener.eventIds);
					// A HashSet drops duplicates, so equal counts mean no event ID arrived twice.
					Assert.Equal(listener.eventIds.Count, new HashSet<string>(listener.eventIds).Count);
				}
			}
			finally
			{
				listener.Stop();
			}
		}
	}
}
