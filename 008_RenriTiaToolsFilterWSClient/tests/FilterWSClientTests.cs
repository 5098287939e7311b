/*
 * Drives the main window of FilterWSClient in process. The filter tree's context menu registers
 * and unregisters filter sessions, and the tests check the client nodes, the private session table
 * and each session window's text. Private fields and handlers are reached through Screen.Get and
 * reflection, so the tests call what a click or popup would call. Stopped checks whether a session
 * really ended on the service by polling the filter web service with the client ID. The
 * constructor places two tags and shows the window; Dispose closes it unless a test already has.
 */
using System;
using System.Collections;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Infragistics.Win.UltraWinTree;
using Screen = ReaderManager.Tests.Screen;
using RenriTia.Tools.FilterWSClient;
using RenriTia.Tools.FilterWSClient.WSFilter;
using Xunit;

namespace FilterWSClient.Tests
{
	/// <summary>008 against the filter web service of the RFID stand-in, through its main window's tree and menus.</summary>
	public class FilterWSClientTests : IDisposable
	{
		private readonly Screen screen = new Screen();
		private readonly frmMain main = new frmMain();
		private readonly UltraTree tree;

		public FilterWSClientTests()
		{
			// What the program's App.config sets, which the test host does not read.
			System.Net.ServicePointManager.DefaultConnectionLimit = 100;
			// One tag on READER00001 and one on READER00020, the two readers the DockDoor window
			// lists later.
			Screen.Place("<Tag serial=\"E0070000A1B2C301\" type=\"EMSLRP\" reader=\"READER00001\" />",
				"<Tag serial=\"0100000000000042\" type=\"V-600-D23Pxx\" reader=\"READER00020\" />");
			main.Show();
			tree = Screen.Get<UltraTree>(main, "utFiterTree");
		}

		public void Dispose()
		{
			// A test may already have closed the window itself.
			if (!main.IsDisposed)
				main.Close();
			screen.Dispose();
		}

		/// <summary>
		/// Read again on each use from the private table, which maps a client ID to its session
		/// window, as the casts to frmFilter below rely on.
		/// </summary>
		private Hashtable Sessions { get { return Screen.Get<Hashtable>(main, "_htCltIDFrmRef"); } }

		/// <summary>Selects the node and clicks the item of the context menu that it offers.</summary>
		private void Menu(UltraTreeNode node, string item)
		{
			// Lets pending window messages run first, so the tree is up to date before the node is
			// selected.
			Application.DoEvents();
			node.Selected = true;
			ContextMenu menu = Screen.Get<ContextMenu>(main, "contextMenu1");
			// The test calls the popup handler itself, so the menu is filled for the selected node
			// before an item is looked up by text.
			main.GetType().GetMethod("contextMenu1_Popup", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(main, new object[] { menu, EventArgs.Empty });
			// Single throws unless exactly one item carries the text.
			menu.MenuItems.Cast<MenuItem>().Single(m => m.Text == item).PerformClick();
			// The windows it opened lay themselves out and print their first poll.
			DateTime until = DateTime.Now.AddSeconds(1.5);
			// The condition only turns true once the deadline has passed, so this is a fixed wait
			// of 1.5 seconds.
			Screen.WaitFor(() => DateTime.Now > until);
		}

		/// <summary>
		/// Filter nodes sit under FiltersRoot, keyed by filter ID; a registered session adds a
		/// child node whose text is its client ID.
		/// </summary>
		private UltraTreeNode Filter(string id) { return tree.Nodes["FiltersRoot"].Nodes[id]; }

		private static bool Stopped(string clientID)
		{
			// A one-tag poll with a timeout of 1000. Only a SOAP fault that mentions a missing
			// session counts as stopped; any other exception passes on to the test.
			PollTagDataInputParameters poll = new PollTagDataInputParameters { noOfTag = 1, timeOut = 1000 };
			try
			{
				new RFIDFilterServiceService().PollTagData(clientID, poll);
				return false;
			}
			catch (System.Web.Services.Protocols.SoapException ex)
			{
				return ex.Message.Contains("has no session");
			}
		}

		[Fact]
		public void TheTreeListsTheFiltersAndRefreshReloadsItAfterClosingTheSessions()
		{
			Assert.Equal(new[] { "DockDoor", "Shelf" }, new[] { Filter("DockDoor").Text, Filter("Shelf").Text });
			Menu(Filter("Shelf"), "Register");
			string client = Filter("Shelf").Nodes[0].Text;

			// With No, Refresh keeps the open session; with Yes, it closes every session before
			// reloading the tree.
			screen.Answer = DialogResult.No;
			Menu(tree.Nodes["FiltersRoot"], "Refresh");
			Assert.Single(Sessions);
			screen.Answer = DialogResult.Yes;
			Menu(tree.Nodes["FiltersRoot"], "Refresh");
			Assert.Empty(Sessions);
			Assert.Equal(0, Filter("Shelf").Nodes.Count);
			Assert.Equal(2, tree.Nodes["FiltersRoot"].Nodes.Count);
			// The client ID taken before Refresh is checked against the service, not only against
			// the window.
			Assert.True(Stopped(client));
		}

		[Fact]
		public void RegisterOpensASessionWindowThatUnRegisterAndExitStop()
		{
			Menu(Filter("DockDoor"), "Register");
			UltraTreeNode clientNode = Filter("DockDoor").Nodes[0];
			frmFilter window = (frmFilter)Sessions[clientNode.Text];
			Assert.Equal("DockDoor @ " + clientNode.Text, window.Text);
			Assert.Same(main, window.MdiParent);
			Assert.False(Stopped(clientNode.Text));

			clientNode.Selected = true;
			// Double-clicking a client node only brings up its existing window; the table still
			// holds one session.
			main.GetType().GetMethod("utFiterTree_DoubleClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(main, new object[] { tree, EventArgs.Empty });
			Assert.Single(Sessions);
			Assert.True(window.Visible);

			Menu(clientNode, "UnRegister");
			Assert.True(window.IsDisposed);
			Assert.Equal(0, Filter("DockDoor").Nodes.Count);
			// After UnRegister, the node, the window and the service session are all gone.
			Assert.True(Stopped(clientNode.Text));

			Menu(Filter("DockDoor"), "Register");
			string second = Filter("DockDoor").Nodes[0].Text;
			// Closing the main window stops the session left open, and no message box appears
			// along the way.
			main.Close();
			Assert.True(Stopped(second));
			Assert.Empty(screen.Messages);
		}

		[Fact]
		public void RegisterAllSkipsFiltersWithASessionAndUnRegisterAllStopsThemAll()
		{
			Menu(Filter("Shelf"), "Register");
			string shelf = Filter("Shelf").Nodes[0].Text;
			// RegisterAll keeps Shelf's existing client, so that node's text is unchanged and only
			// DockDoor gets a new session.
			Menu(tree.Nodes["FiltersRoot"], "RegisterAll");
			Assert.Equal(2, Sessions.Count);
			Assert.Equal(shelf, Filter("Shelf").Nodes[0].Text);
			string dock = Filter("DockDoor").Nodes[0].Text;

			Menu(tree.Nodes["FiltersRoot"], "UnRegisterAll");
			Assert.Empty(Sessions);
			Assert.True(Stopped(shelf));
			Assert.True(Stopped(dock));
		}

		[Fact]
		public void TheSessionWindowShowsStatusReadersAndInfoAndPollsTheTagsUntilUnchecked()
		{
			Menu(Filter("DockDoor"), "Register");
			frmFilter window = (frmFilter)Sessions[Filter("DockDoor").Nodes[0].Text];
			RichTextBox response = Screen.Get<RichTextBox>(window, "rchtbResponse");
			RichTextBox tags = Screen.Get<RichTextBox>(window, "richTbResponse");

			Assert.Contains("FilterID: DockDoor", response.Text);
			Assert.Contains("Filter Name: Dock door", response.Text);
			Assert.Contains("Category: PassThrough", response.Text);
			// Cleared first, so only the Refresh click can have filled it.
			Screen.Get<TextBox>(window, "txtFilterStatus").Text = "";
			Screen.Click(window, "btnRefresh");
			Assert.Equal("Active", Screen.Get<TextBox>(window, "txtFilterStatus").Text);
			Screen.Click(window, "btnGetAttachedReader");
			Assert.Equal("Attached Readers [Total = 2]: -\r\nREADER00001\r\n\r\nREADER00020\r\n", response.Text);

			string[] expected =
			{
				"POLL COUNT #[1]",
				"\tFilter ID : DockDoor\r\n\tEvent : PassThroughReceived\r\n\r\n\tTag Serial No. : \r\n\t\tE0070000A1B2C301\r\n\r\n\tVendor Name : EMS\r\n\tTag Name : EMSLRP\r\n",
				"\tTAG DATA BYTES [SIZE =4] : -\r\n\t",
				"\t\t0100000000000042\r\n"
			};
			string polled = "";
			// polled is assigned inside the lambda so the failure message shows the last text
			// read. The first expected part checks the first poll count, and the last one checks
			// the second tag's serial.
			Assert.True(Screen.WaitFor(() => expected.All((polled = tags.Text).Contains)), polled);

			// Unchecking ends the polling thread, which is given up to 8 seconds to finish.
			window.CheckPollData.Checked = false;
			Thread(window).Join(8000);
			Assert.False(Thread(window).IsAlive);
			Screen.Click(window, "btnClearDataResponse");
			Assert.Equal("", tags.Text);
			Assert.Empty(screen.Messages);
		}

		[Fact]
		public void APollThatFailsStopsPollingAndSaysWhy()
		{
			Menu(Filter("DockDoor"), "Register");
			string clientID = Filter("DockDoor").Nodes[0].Text;
			frmFilter window = (frmFilter)Sessions[clientID];
			RichTextBox tags = Screen.Get<RichTextBox>(window, "richTbResponse");
			Assert.True(Screen.WaitFor(() => tags.Text.Contains("E0070000A1B2C301")), tags.Text);
			// Stopping the session from the service side makes the window's next poll fail, which
			// must uncheck polling and print the reason.
			new RFIDFilterServiceService().StopFilter(clientID);
			Assert.True(Screen.WaitFor(() => !window.CheckPollData.Checked), tags.Text);
			Assert.Contains("Polling stopped: ", tags.Text);
			Assert.Contains("has no session", tags.Text);
		}

		private static System.Threading.Thread Thread(frmFilter window)
		{
			// The private thread field that the window polls on.
			return Screen.Get<System.Threading.Thread>(window, "_tPollData");
		}
	}
}
