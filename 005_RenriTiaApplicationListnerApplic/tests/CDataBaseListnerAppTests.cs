/*
 * Checks that CDataBaseListnerApp writes filter event tags into the FilterEventData table in two
 * ways: end to end from a tag placed in the RFID field file, and from a batch handed straight to
 * EvtDataHandler. It also checks that a busy filter port and a wrong database password surface as
 * GenericAppException. The constructor copies DataBaseListnerApp.Config into a new temporary
 * folder and makes that folder the current directory, and Dispose leaves it again. This lets the
 * relative config and log names resolve there, and lets a test rewrite its own copy. Scalar and
 * Rows read the results back by tag serial.
 */
using System;
using System.Data.SqlClient;
using System.IO;
using System.Threading;
using RenriTia.Application.ListnerApplication;
using RenriTia.Core.GenericException;
using RenriTia.RFID;
using Xunit;

namespace DataBaseListnerApp.Tests
{
	/// <summary>
	/// The tags of a filter's events stored in the database, through CDataBaseListnerApp
	/// over CListnerAppBase, against the RFID and SQL Server stand-ins.
	/// </summary>
	public class CDataBaseListnerAppTests : IDisposable
	{
		/// <summary>
		/// Used only by the tests' own queries; the program takes its connection from its
		/// configuration file, as the password test below shows.
		/// </summary>
		private const string Connection = "Server=localhost,11433;Database=RFIDListener;User ID=rfid;Password=rfid";
		/// <summary>
		/// A new folder name for each test class instance, so a test never sees another test's
		/// rewritten configuration.
		/// </summary>
		private readonly string folder = Path.Combine(Path.GetTempPath(), "dblistener-" + Guid.NewGuid().ToString("N"));
		private readonly string previousFolder = Environment.CurrentDirectory;

		public CDataBaseListnerAppTests()
		{
			// The program reads its configuration from the current folder.
			Directory.CreateDirectory(folder);
			// The config is copied from the test output folder before the current directory
			// changes.
			File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DataBaseListnerApp.Config"),
				Path.Combine(folder, "DataBaseListnerApp.Config"));
			Environment.CurrentDirectory = folder;
		}

		public void Dispose()
		{
			// Restores the process-wide current directory for whatever runs next in the same
			// process.
			Environment.CurrentDirectory = previousFolder;
		}

		private static object Scalar(string sql, string serial)
		{
			using (SqlConnection c = new SqlConnection(Connection))
			{
				c.Open();
				SqlCommand cmd = new SqlCommand(sql, c);
				cmd.Parameters.AddWithValue("@sn", serial);
				return cmd.ExecuteScalar();
			}
		}

		private static int Rows(string serial)
		{
			// Counts only rows whose filter, reader, tag name and 48-byte data all match, so a row
			// stored with other fields keeps the count at zero.
			return Convert.ToInt32(Scalar("SELECT COUNT(*) FROM FilterEventData WHERE TagSN = @sn AND FilterID = 'DockDoor'"
				+ " AND ReaderID = 'READER00001' AND TagName = 'EMSLRPTag' AND LENGTH(TagDataBytes) = 48", serial));
		}

		[Fact]
		public void TheTagsOfTheFiltersEventsAreStored()
		{
			// Ticks in hex has more than 12 digits for any current date, so Substring keeps the 12
			// highest. With the E007 prefix the serial has 16 hex characters and changes about
			// every 4096 ticks (0.4 ms).
			string serial = "E007" + DateTime.Now.Ticks.ToString("X12").Substring(0, 12);
			// The file named by RFID_FIELD is replaced, so the field holds this one tag.
			File.WriteAllText(Environment.GetEnvironmentVariable("RFID_FIELD"),
				"<Field><Tag serial=\"" + serial + "\" type=\"EMSLRP\" reader=\"READER00001\" /></Field>");
			// The listener waits while its filter is disabled (another program may have disabled it).
			((IRFIDFilterFactory)Activator.GetObject(typeof(IRFIDFilterFactory), "tcp://localhost:18085/RFIDFilterFactory")).GetFilter("DockDoor");
			CListnerAppBase listener = new CDataBaseListnerApp();
			try
			{
				listener.Start();
				DateTime until = DateTime.Now.AddSeconds(20);
				// Polls every 200 ms for at most 20 seconds and leaves as soon as a row appears.
				while (Rows(serial) == 0 && DateTime.Now < until)
					Thread.Sleep(200);
				// The log's text becomes the failure message, showing what the listener did when
				// no row arrived.
				Assert.True(Rows(serial) > 0, File.ReadAllText("DataBaseListnerApp.log"));
			}
			finally
			{
				// Stop runs even when the assertion fails, so the listener does not outlive the
				// test.
				listener.Stop();
			}
		}

		private static TAGWrapper Tag(string serial)
		{
			TAGWrapper tag = new TAGWrapper();
			tag.tagSerialNo = serial;
			// The chained assignment gives filterId and filterName the same value; the same holds
			// for the reader pair and for the five fields set to "1" below.
			tag.filterId = tag.filterName = "DockDoor";
			tag.readerId = tag.readerName = "READER00001";
			tag.antennaId = tag.antennaName = tag.vendorName = tag.tagName = tag.EPCTagURN = "1";
			return tag;
		}

		[Fact]
		public void EachTagOfABatchIsStoredWithItsOwnFields()
		{
			// The B1 and B2 prefixes keep the two serials apart even when both Ticks reads return
			// the same value.
			string first = "B1" + DateTime.Now.Ticks, second = "B2" + DateTime.Now.Ticks;
			TAGWrapper tag = Tag(first);
			tag.description = "First";
			// Only the first tag gets a description and 48 bytes of data. The second keeps its
			// defaults, which the checks below expect stored as an empty description and one byte
			// of data.
			tag.tagData = new byte[48];
			CListnerAppBase listener = new CDataBaseListnerApp();
			try
			{
				listener.Start();
				// Hands the two-tag batch straight to the handler after Start, without going
				// through a filter.
				listener.EvtDataHandler(new[] { tag, Tag(second) });
			}
			finally
			{
				listener.Stop();
			}
			// The rows are checked after Stop, each by its own serial, so the second tag must not
			// take the first tag's fields.
			Assert.Equal("First", Scalar("SELECT Description FROM FilterEventData WHERE TagSN = @sn", first));
			Assert.Equal("", Scalar("SELECT Description FROM FilterEventData WHERE TagSN = @sn", second));
			Assert.Equal(1L, Convert.ToInt64(Scalar("SELECT LENGTH(TagDataBytes) FROM FilterEventData WHERE TagSN = @sn", second)));
		}

		[Fact]
		public void AFilterPortInUseIsReportedAndTheLogIsLetGo()
		{
			// Rewrites the copied config so the listener's filter port is 18085, the port the
			// filter factory is reached on, which is therefore already taken.
			File.WriteAllText("DataBaseListnerApp.Config",
				File.ReadAllText("DataBaseListnerApp.Config").Replace("FilterPort=\"0\"", "FilterPort=\"18085\""));
			GenericAppException ex = Assert.Throws<GenericAppException>(() => new CDataBaseListnerApp());
			Assert.Contains("[CListnerAppBase::CListnerAppBase] failed", ex.Message);
			// Opening the log with FileShare.None throws if any handle to it is still open, so
			// this line passes only when the failed constructor has closed its log.
			new FileStream("DataBaseListnerApp.log", FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close();
		}

		[Fact]
		public void AWrongDatabasePasswordIsReported()
		{
			// Only the password in the copied config changes; the user stays the same, and the
			// login message below names that user.
			File.WriteAllText("DataBaseListnerApp.Config",
				File.ReadAllText("DataBaseListnerApp.Config").Replace("<Password>rfid</Password>", "<Password>wrong</Password>"));
			CListnerAppBase listener = new CDataBaseListnerApp();
			try
			{
				// Construction succeeds with the wrong password; the failure comes from Start,
				// when the connection is made.
				GenericAppException ex = Assert.Throws<GenericAppException>(() => listener.Start());
				Assert.Contains("Unable to create connection", ex.Message);
				Assert.Contains("Login failed for user 'rfid'", ex.Message);
			}
			finally
			{
				// Stop is still called after the failed Start.
				listener.Stop();
			}
		}
	}
}
