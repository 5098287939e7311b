/*
 * Drives the client's main window inside the test process against the reader service, with a
 * Screen answering message boxes. Each test opens reader windows by calling the tree's private
 * double-click handler through reflection, then presses buttons and reads the output pane.
 * Controls are reached by field name, and the tag field is written before the main window opens.
 */
using System;
using System.Data;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Infragistics.Win.UltraWinTree;
using RenriTia.Tools.WebServiceClient;
using Xunit;
using Screen = ReaderManager.Tests.Screen;

namespace WebServiceClient.Tests
{
	/// <summary>015 against the reader web service of the RFID stand-in, from its main window's tree.</summary>
	public class WebServiceClientTests : IDisposable
	{
		/// <summary>
		/// Created first, so its timer is already answering message boxes when the main window
		/// starts up.
		/// </summary>
		private readonly Screen screen = new Screen();
		private readonly frmMain main = new frmMain();
		private readonly UltraTree tree;

		public WebServiceClientTests()
		{
			// What the program's App.config sets, which the test host does not read.
			System.Net.ServicePointManager.DefaultConnectionLimit = 100;
			// Two tags: one seen by READER00001 and one by READER00020, which the read and
			// continuous-read tests expect.
			Screen.Place("<Tag serial=\"E0070000A1B2C301\" type=\"EMSLRP\" reader=\"READER00001\" />",
				"<Tag serial=\"0100000000000042\" type=\"V-600-D23Pxx\" reader=\"READER00020\" />");
			// DoEvents lets the Load handlers run, so that the tree is filled before it is read.
			main.Show();
			Application.DoEvents();
			tree = Screen.Get<UltraTree>(main, "ultraTree1");
		}

		public void Dispose()
		{
			main.Close();
			Application.DoEvents();
			// The table is static and outlives each test instance, so stale entries would leak
			// into the next test.
			TestCommandWindow.readerFormHash.Clear();
			screen.Dispose();
		}

		private void DoubleClick(UltraTreeNode node)
		{
			tree.ActiveNode = node;
			// ActiveNode is set first because the handler acts on the tree's active node.
			main.GetType().GetMethod("ultraTree1_DoubleClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(main, new object[] { tree, EventArgs.Empty });
			Application.DoEvents();
		}

		private UltraTreeNode Root { get { return tree.Nodes["Readers"]; } }

		private static string Button(TestCommandWindow window, string text)
		{
			TextBox output = Screen.Get<TextBox>(window, "txtOutput");
			output.Clear();
			// PerformClick runs the handler synchronously, and the pane was cleared first, so the
			// returned text holds only this operation's output.
			Screen.Get<FlowLayoutPanel>(window, "pnlCommands").Controls.OfType<Button>().Single(b => b.Text == text).PerformClick();
			return output.Text;
		}

		private static DataTable WriteData(TestCommandWindow window, params byte[] bytes)
		{
			CtlArrayInput input = Screen.Get<CtlArrayInput>(window, "ctlWriteData");
			// Rows go straight into the grid's table, standing for what a user would type into the
			// array input.
			DataTable table = (DataTable)Screen.Get<DataGrid>(input, "dataGridInput").DataSource;
			table.Rows.Clear();
			foreach (byte b in bytes)
				table.Rows.Add(b);
			return table;
		}

		[Fact]
		public void TheTreeListsTheReadersAndADoubleClickOnTheRootReloadsIt()
		{
			Assert.Equal(new[] { "READER00001", "READER00002", "READER00003", "READER00004", "READER00010", "READER00011", "READER00020" },
				Enumerable.Range(0, Root.Nodes.Count).Select(i => Root.Nodes[i].Text));
			DoubleClick(Root.Nodes["READER00002"]);
			Form window = (Form)TestCommandWindow.readerFormHash["READER00002"];

			// Reloading the root asks a question first; answering No keeps the open window, and
			// answering Yes closes it and reloads.
			screen.Answer = DialogResult.No;
			DoubleClick(Root);
			Assert.False(window.IsDisposed);
			screen.Answer = DialogResult.Yes;
			DoubleClick(Root);
			Assert.True(window.IsDisposed);
			// The Closed handler posts its removal to the main window; the DoEvents in DoubleClick
			// runs it before this check.
			Assert.Empty(TestCommandWindow.readerFormHash);
			Assert.Equal(7, Root.Nodes.Count);
		}

		[Fact]
		public void AReaderWindowRunsTheOperationsOnItsReader()
		{
			DoubleClick(Root.Nodes["READER00001"]);
			TestCommandWindow window = (TestCommandWindow)TestCommandWindow.readerFormHash["READER00001"];
			Assert.Equal("Reader READER00001", window.Text);
			// A second double-click on the same reader reuses the window rather than opening
			// another child.
			DoubleClick(Root.Nodes["READER00001"]);
			Assert.Single(main.MdiChildren);

			Assert.Contains("EMS\r\n", Button(window, "Vendor"));
			Assert.Contains("HF-0405-232-01\r\n", Button(window, "Model"));
			Assert.Contains("Reader Id : READER00001", Button(window, "Info"));
			Assert.Contains("Active\r\n", Button(window, "State"));
			Button(window, "Disable");
			Assert.Contains("Disabled\r\n", Button(window, "State"));
			Assert.Contains("Error : Reader READER00001 is disabled.", Button(window, "Read Tag ID"));
			Button(window, "Enable");
			Assert.Contains("Done", Button(window, "Reconnect"));
			Assert.Contains("Status : Success\r\nTag SN : E0070000A1B2C301 [EMSLRP, EMS] at READER00001", Button(window, "Read Tag ID"));

			// Writes back the tag's own serial, E0070000A1B2C301, so the ID is unchanged for the
			// later checks.
			WriteData(window, 0xE0, 0x07, 0x00, 0x00, 0xA1, 0xB2, 0xC3, 0x01);
			Assert.Contains("Status : Success", Button(window, "Write Tag ID"));
			Screen.Get<NumericUpDown>(window, "nmStartAddress").Value = 44;
			WriteData(window, 1, 2, 0x3C, 255);
			Assert.Contains("Status : Success", Button(window, "Write Tag Data"));
			Assert.Contains("Tag Data [4] : 01 02 3C FF", Button(window, "Read Tag Data"));
			// Zeros restore the four bytes at address 44 after the read-back has been checked.
			WriteData(window, 0, 0, 0, 0);
			Button(window, "Write Tag Data");

			Assert.Contains("ALE ID : ALE", Button(window, "Add ALE"));
			string ale = Screen.Get<TextBox>(window, "txtALEID").Text;
			Assert.Contains("ALE : " + ale + " (1000 ms)", Button(window, "Get ALE"));
			Assert.Contains("Status : Success", Button(window, "Remove ALE"));
			Assert.Contains("Error : Reader READER00001 has no ALE listener " + ale, Button(window, "Remove ALE"));
			Button(window, "Add ALE");
			Assert.Contains("Status : Success", Button(window, "Remove All ALE"));
			Assert.DoesNotContain("ALE : ", Button(window, "Get ALE"));
			Assert.Empty(screen.Messages);
		}

		[Fact]
		public void AWriteOfAnEmptyOrOverLongArrayIsRefused()
		{
			DoubleClick(Root.Nodes["READER00001"]);
			TestCommandWindow window = (TestCommandWindow)TestCommandWindow.readerFormHash["READER00001"];
			// An empty array is below the minimum of 1, and nine values exceed the tag ID limit of
			// 8.
			WriteData(window);
			Assert.Equal("", Button(window, "Write Tag Data"));
			WriteData(window, 1, 2, 3, 4, 5, 6, 7, 8, 9);
			Assert.Equal("", Button(window, "Write Tag ID"));
			// The refusals appear in message boxes, which the Screen timer answers and records;
			// the wait allows it to catch both.
			Assert.True(Screen.WaitFor(() => screen.Messages.Count == 2));
			Assert.Equal(new[] { "Enter minimum 1 value(s)", "Enter maximum 8 value(s)" }, screen.Messages);
		}

		[Fact]
		public void TheContinuousReadPrintsTheTagsUntilStopped()
		{
			DoubleClick(Root.Nodes["READER00020"]);
			TestCommandWindow window = (TestCommandWindow)TestCommandWindow.readerFormHash["READER00020"];
			TextBox output = Screen.Get<TextBox>(window, "txtOutput");
			Assert.Contains("Status : Success", Button(window, "Start Read"));
			Assert.True(Screen.WaitFor(() => output.Text.Contains("Tag SN : 0100000000000042 [V-600-D23Pxx, OMRON] at READER00020")), output.Text);
			Assert.Contains("Command : Stop Continuous Read", Button(window, "Stop Read"));
			string after = output.Text;
			// 2.5 seconds is more than two poll timeouts of 1000 ms, so a poll that continued
			// after Stop would have printed by then.
			DateTime until = DateTime.Now.AddSeconds(2.5);
			Screen.WaitFor(() => DateTime.Now > until);
			Assert.Equal(after, output.Text);
		}

		[Fact]
		public void TheArrayInputChecksItsSizeAndHandsOnItsBytes()
		{
			CtlArrayInput input = new CtlArrayInput();
			input.MinArraySize = 2;
			input.MaxArraySize = 4;
			string message;
			input.RowsCount = 1;
			Assert.False(input.ValidateData(out message));
			Assert.Equal("Enter minimum 2 value(s)", message);
			input.RowsCount = 3;
			Assert.True(input.ValidateData(out message));
			Assert.Equal(new object[] { (byte)0, (byte)0, (byte)0 }, input.GetDataArray());
			input.RowsCount = 2;
			Assert.Equal(2, input.GetDataArray().Length);
			// Setting a row count above MaxArraySize throws at once instead of waiting for
			// ValidateData.
			Assert.Equal("Write Length exceeds the specified limit.", Assert.Throws<ApplicationException>(() => input.RowsCount = 5).Message);
			input.MaxArraySize = 1;
			Assert.False(input.ValidateData(out message));
			Assert.Equal("MaxArraySize (1) should be greater than MinArraySize (2)", message);
		}
	}
}
