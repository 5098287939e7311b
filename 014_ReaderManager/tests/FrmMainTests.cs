/*
 * Drives the reader manager's main window in-process and checks each outcome both in its tree view
 * and on the RFID server reached through GlobalParam.readerFactory. The constructor empties
 * GlobalParam's shared reader tables before building a fresh frmMain, so no test sees another
 * test's readers. Steps that open a dialog register a handler with Screen.OnDialog before the menu
 * item is clicked. Add finds the new reader by comparing the server's list before and after. Field
 * rewrites the tag field file named by RFID_FIELD, which the tests use to place tags before a
 * read.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using RenriTia.RFID;
using Xunit;

namespace ReaderManager.Tests
{
	/// <summary>014's jobs from its main window, against the RFID server stand-in.</summary>
	public class FrmMainTests : IDisposable
	{
		private readonly Screen screen = new Screen();
		private readonly frmMain main;

		public FrmMainTests()
		{
			// Each test starts the program afresh.
			GlobalParam.objHashReader.Clear();
			GlobalParam.objHashReaderWindow.Clear();
			GlobalParam.nodeArray.RemoveAll();
			GlobalParam.gwArray.RemoveAll();
			main = new frmMain();
			main.Show();
		}

		public void Dispose()
		{
			// The window is disposed before the Screen helper it was used with.
			main.Dispose();
			screen.Dispose();
		}

		private TreeView Tree { get { return Screen.Get<TreeView>(main, "tvwReaders"); } }

		private static string[] ServerReaders { get { return GlobalParam.readerFactory.GetReaders(); } }

		private TreeNode Node(string readerId)
		{
			// Only the top level and one level below it are searched, which is enough for gateways
			// and their nodes. A missing id gives null rather than an exception.
			return Tree.Nodes.Cast<TreeNode>().SelectMany(n => new[] { n }.Concat(n.Nodes.Cast<TreeNode>()))
				.FirstOrDefault(n => n.Tag.ToString() == readerId);
		}

		/// <summary>Runs the menu item with its dialog filled in; returns the id of the reader it added.</summary>
		private string Add<T>(string menu, Action<T> fill) where T : Form
		{
			string[] before = ServerReaders;
			// The handler must be in place before the menu item is clicked, so it runs when the
			// dialog opens.
			screen.OnDialog<T>(d => { fill(d); Screen.Click(d, "butOK"); });
			Screen.Menu(main, menu);
			// Single throws unless exactly one reader appeared on the server, so a refused dialog
			// or a double add fails here.
			return ServerReaders.Except(before).Single();
		}

		private static void Field(string tags)
		{
			File.WriteAllText(Environment.GetEnvironmentVariable("RFID_FIELD"), "<Field>" + tags + "</Field>");
		}

		[Fact]
		public void TheTreeShowsTheReadersWithTheNodesUnderTheirGatewayAndRefreshReloadsIt()
		{
			// Each node's text is the model, a dash, then the reader id.
			Assert.Equal("HF-0405-232-01 - READER00001", Node("READER00001").Text);
			Assert.Equal("MP9320 - READER00020", Node("READER00020").Text);
			Assert.Same(Node("READER00010"), Node("READER00011").Parent);
			int count = Tree.GetNodeCount(true);
			Screen.Menu(main, "mnuRefresh");
			// Refresh must rebuild the same number of nodes, with node READER00011 again under
			// gateway READER00010.
			Assert.Equal(count, Tree.GetNodeCount(true));
			Assert.Same(Node("READER00010"), Node("READER00011").Parent);
		}

		[Fact]
		public void ReadersAreAddedThroughTheirDialogsAndDeletedWithTheirNodes()
		{
			string gateway = Add<frmGatewayParam>("mnuEMSGW", d =>
			{
				d.txtParamValue1.Text = "127.0.0.5";
				Screen.Get<TextBox>(d, "txtParamValue2").Text = "2101";
			});
			// With the new gateway selected, the 485 node added next is expected to hang under it.
			Tree.SelectedNode = Node(gateway);
			string node = Add<frmNodeParam>("mnuEMS485", d =>
			{
				Screen.Get<TextBox>(d, "txtParamValue2").Text = "2";
				Screen.Get<ComboBox>(d, "cboProtocols").SelectedIndex = 0;
				Screen.Get<ComboBox>(d, "cboTagType").SelectedIndex = 0;
			});
			Assert.Same(Node(gateway), Node(node).Parent);
			string reader232 = Add<frm232Param>("mnuEMS232", d =>
			{
				Screen.Get<ComboBox>(d, "cboCOM").SelectedItem = "COM1";
				Screen.Get<ComboBox>(d, "cboBaudRate").SelectedItem = "9600";
			});
			string alien = Add<frmAlienParam>("mnuAlien", d =>
			{
				d.txtParamValue1.Text = "127.0.0.6";
				Screen.Get<TextBox>(d, "txtParamValue2").Text = "6000";
			});
			string samsys = Add<frmSAMSysParam>("mnuSAMSys", d =>
			{
				d.txtParamValue1.Text = "127.0.0.7";
				Screen.Get<TextBox>(d, "txtParamValue2").Text = "6000";
				Screen.Get<ComboBox>(d, "cboTagType").SelectedIndex = 0;
			});
			Assert.Equal("HF-0405-232-01 - " + reader232, Node(reader232).Text);
			Assert.Equal("ALR9780 - " + alien, Node(alien).Text);
			Assert.Equal("MP9320 - " + samsys, Node(samsys).Text);

			foreach (string id in new[] { reader232, alien, samsys, gateway })
			{
				Tree.SelectedNode = Node(id);
				Screen.Menu(main, "mnuDeleteReader");
				Assert.Null(Node(id));
			}
			// Deleting the gateway must also remove its node from the server and the tree,
			// although the node was never selected.
			Assert.Empty(ServerReaders.Intersect(new[] { gateway, node, reader232, alien, samsys }));
			Assert.Null(Node(node));
		}

		[Fact]
		public void TheDialogsRefuseEmptyOrInvalidFieldsWithTheirMessage()
		{
			Func<Form, string> status = d => Screen.Get<StatusBarPanel>(d, "sbpDesc").Text;
			using (frmGatewayParam d = new frmGatewayParam())
			{
				d.Show();
				Screen.Click(d, "butOK");
				// Empty fields are reported in a message box, while the later faults go to the
				// status bar.
				Assert.Equal("Please enter all the parameter values", screen.Messages.Last());
				// 300 is above 255, so the address is invalid even though it has four parts.
				d.txtParamValue1.Text = "300.1.1.1";
				Screen.Get<TextBox>(d, "txtParamValue2").Text = "2101";
				Screen.Click(d, "butOK");
				Assert.Equal("Please enter a valid IP address!", status(d));
				d.txtParamValue1.Text = "127.0.0.9";
				// 99999 is above the largest port number, 65535.
				Screen.Get<TextBox>(d, "txtParamValue2").Text = "99999";
				Screen.Click(d, "butOK");
				Assert.Equal("Please enter a valid port number!", status(d));
				Assert.Equal(DialogResult.None, d.DialogResult);
			}
			using (frmNodeParam d = new frmNodeParam())
			{
				d.Show();
				d.txtParamValue1.Text = "READER00010";
				Screen.Get<TextBox>(d, "txtParamValue2").Text = "17";
				Screen.Click(d, "butOK");
				// The test expects 17 to lie outside the node numbers and 1 to be already taken
				// under READER00010.
				Assert.Equal("Please enter a valid node number!", status(d));
				Screen.Get<TextBox>(d, "txtParamValue2").Text = "1";
				Screen.Click(d, "butOK");
				Assert.Equal("Node already used!", status(d));
			}
			using (frm232Param d = new frm232Param())
			{
				d.Show();
				Screen.Click(d, "butOK");
				Assert.Equal("Select a COM port!", status(d));
				// Reaching the baud rate message shows that COM2 passed the free-port check,
				// because frm232Param checks the port first.
				Screen.Get<ComboBox>(d, "cboCOM").SelectedItem = "COM2";
				Screen.Click(d, "butOK");
				Assert.Equal("Set Baud Rate!", status(d));
			}
		}

		/// <summary>Opens READER00001's window; the action picks a command, fills its boxes and proceeds.</summary>
		private Action<string, string[]> OpenReaderWindow(out RichTextBox output)
		{
			Tree.SelectedNode = Node("READER00001");
			Screen.Menu(main, "mnuOpenWindow");
			frmReaderWindow window = main.MdiChildren.OfType<frmReaderWindow>().Single();
			output = Screen.Get<RichTextBox>(window, "rtxOutput");
			return (command, values) =>
			{
				Screen.Get<ListBox>(window, "lstCommands").SelectedItem = command;
				// The boxes are ordered by their Top, so values[0] fills the highest box,
				// values[1] the next, and so on.
				TextBox[] boxes = Screen.Get<GroupBox>(window, "grpParam").Controls.OfType<TextBox>().OrderBy(b => b.Top).ToArray();
				for (int i = 0; i < values.Length; i++)
					boxes[i].Text = values[i];
				Screen.Click(window, "butProceed");
			};
		}

		[Fact]
		public void AReaderWindowRunsCommandsAndShowsTheSentCommandAndTheResponse()
		{
			Field("<Tag serial=\"E0070000ABCD0014\" type=\"EMSLRP\" reader=\"READER00001\" />");
			RichTextBox output;
			Action<string, string[]> proceed = OpenReaderWindow(out output);
			// Writes three bytes at address 2, with comma and space separators mixed in one list.
			proceed("Write Tag Data", new[] { "2", "3", "0x41, 0x42 0x43", "3000" });
			Assert.True(Screen.WaitFor(() => output.Text.Contains("Response received")), output.Text);
			Assert.Contains("Command sent", output.Text);
			proceed("Read Tag Data", new[] { "0", "6", "3000" });
			// Reading six bytes from address 0 gives 00 00 for addresses 0 and 1, 41 42 43 for
			// addresses 2 to 4 just written, and 00 for address 5.
			Assert.True(Screen.WaitFor(() => output.Text.Contains("00 00 41 42 43 00")), output.Text);

			// With the field emptied, the same read must report that no tag is present.
			Field("");
			proceed("Read Tag Data", new[] { "0", "6", "3000" });
			Assert.True(Screen.WaitFor(() => output.Text.Contains("No tag in the field of reader READER00001")), output.Text);
		}

		[Fact]
		public void AReaderWindowWritesTheTagsReadContinuouslyOnItsOwnThread()
		{
			Field("");
			RichTextBox output;
			Action<string, string[]> proceed = OpenReaderWindow(out output);
			HashSet<int> writers = new HashSet<int>();
			// Records every thread that changes the output box.
			output.TextChanged += (sender, e) => writers.Add(Thread.CurrentThread.ManagedThreadId);
			proceed("Continuous Read", new string[0]);
			foreach (string serial in new[] { "E0070000ABCD0021", "E0070000ABCD0022", "E0070000ABCD0023" })
			{
				Field("<Tag serial=\"" + serial + "\" type=\"EMSLRP\" reader=\"READER00001\" />");
				// Substring(14) takes the last two characters, so E0070000ABCD0021 is expected as
				// AB CD 00 21.
				Assert.True(Screen.WaitFor(() => output.Text.Contains("AB CD 00 " + serial.Substring(14))), output.Text);
			}
			proceed("Stop Continuous Read", new string[0]);
			// The reads arrive in the background, but every change to the box must have run on the
			// test's own thread.
			Assert.Equal(new[] { Thread.CurrentThread.ManagedThreadId }, writers);
		}

		[Theory]
		[InlineData("Read Tag Data", "900|6|3000", "For StartAddress\r\nEnter a value between 0 and 735\r\n")]
		[InlineData("Write Tag Data", "0|3|0x41 0x42|3000", "Enter 3 bytes.\r\n")]
		[InlineData("Write Tag Data", "0|2|0x41,,0x42|3000", "Enter list of valid bytes separated by comma ',' or space ' '\r\n")]
		public void AReaderWindowRefusesParametersThatDoNotFit(string command, string values, string message)
		{
			RichTextBox output;
			OpenReaderWindow(out output)(command, values.Split('|'));
			Assert.Equal(message, screen.Messages.Last());
			Assert.DoesNotContain("Command sent", output.Text);
		}

		[Fact]
		public void AGatewayWindowShowsTheTagsReadAtItsNodesWrittenOnItsOwnThread()
		{
			Field("");
			Tree.SelectedNode = Node("READER00010");
			Screen.Menu(main, "mnuOpenWindow");
			RichTextBox output = Screen.Get<RichTextBox>(main.MdiChildren.OfType<frmGWWindow>().Single(), "rtxOutput");
			HashSet<int> writers = new HashSet<int>();
			output.TextChanged += (sender, e) => writers.Add(Thread.CurrentThread.ManagedThreadId);
			Field("<Tag serial=\"0A0B0C14\" type=\"EMSHMS\" reader=\"READER00011\" />");
			Assert.True(Screen.WaitFor(() => output.Text.Contains("0A 0B 0C 14")), output.Text);
			// A tag seen at node READER00011 shows up in its gateway's window, and again only the
			// test's thread writes the text.
			Assert.Equal(new[] { Thread.CurrentThread.ManagedThreadId }, writers);
		}

		[Fact]
		public void WithNothingSelectedANewNodeTakesTheFirstGatewayAndAfterRefreshADeletedOneIsRefused()
		{
			string gateway = Add<frmGatewayParam>("mnuEMSGW", d =>
			{
				d.txtParamValue1.Text = "127.0.0.5";
				Screen.Get<TextBox>(d, "txtParamValue2").Text = "2101";
			});
			// The new gateway is loaded through a refresh before it is deleted, and the node
			// dialog must still refuse its id afterwards.
			Screen.Menu(main, "mnuRefresh");
			Tree.SelectedNode = Node(gateway);
			Screen.Menu(main, "mnuDeleteReader");
			string status = null, offered = null;
			screen.OnDialog<frmNodeParam>(d =>
			{
				offered = d.txtParamValue1.Text;
				d.txtParamValue1.Text = gateway;
				Screen.Get<TextBox>(d, "txtParamValue2").Text = "2";
				Screen.Click(d, "butOK");
				status = Screen.Get<StatusBarPanel>(d, "sbpDesc").Text;
				// The refused dialog stays open, so the handler closes it to let the menu call
				// return.
				d.Close();
			});
			Tree.SelectedNode = null;
			Screen.Menu(main, "mnuEMS485");
			// With no tree selection, the dialog offers the first gateway, READER00010.
			Assert.Equal("READER00010", offered);
			Assert.Equal("Please enter a valid gateway ID!", status);
		}

		[Fact]
		public void ClearRemovesEveryReaderFromTheServerAndTheTreeAlsoAfterAGatewayWasDeleted()
		{
			string[] before = ServerReaders;
			try
			{
				// A gateway is deleted first, so Clear must still empty the server after the tree
				// has lost one branch.
				Tree.SelectedNode = Node("READER00010");
				Screen.Menu(main, "mnuDeleteReader");
				Screen.Menu(main, "mnuDeleteAll");
				Assert.Empty(ServerReaders);
				Screen.Menu(main, "mnuRefresh");
				Assert.Equal(0, Tree.Nodes.Count);
			}
			finally
			{
				// The server's own readers come back, for the programs that need them.
				XmlDocument config = new XmlDocument();
				config.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/RFIDServer/RFIDServer.xml"));
				// Each Reader element is recreated from its id, vendor and model, with its inner
				// XML passed as a stream.
				foreach (XmlElement reader in config.SelectNodes("/RFIDServer/Reader"))
					using (MemoryStream xml = new MemoryStream(Encoding.UTF8.GetBytes(reader.InnerXml)))
						GlobalParam.readerFactory.GetOrCreateReader(reader.GetAttribute("id"), reader.GetAttribute("vendor"), reader.GetAttribute("model"), xml);
			}
			// The ids are compared sorted, so the order in which the server lists them does not
			// matter.
			Assert.Equal(before.OrderBy(id => id), ServerReaders.OrderBy(id => id));
		}

		[Fact]
		public void DetailsAndAboutAreShown()
		{
			string details = null;
			screen.OnDialog<frmReaderDetails>(d => { details = d.Text; d.Close(); });
			Tree.SelectedNode = Node("READER00020");
			Screen.Menu(main, "mnuShowDetail");
			// The details dialog's caption must name the vendor and model of READER00020.
			Assert.Contains("Vendor: SAMSys   Model: MP9320", details);
			string about = null;
			screen.OnDialog<frmAbout>(d => { about = d.Text; d.Close(); });
			Screen.Menu(main, "mnuAbout");
			Assert.Equal("About EMS Gateway", about);
		}
	}
}
