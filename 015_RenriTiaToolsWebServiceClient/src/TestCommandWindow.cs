/*
 * Gives one reader its own MDI child window, whose buttons each call one reader web service
 * operation on frmMain.rdrService and print the result in the output pane. Every synchronous call
 * goes through Run, which writes a header line and turns any exception into an "Error :" line. The
 * continuous read registers a client, then chains asynchronous tag polls, each started from the
 * last one's callback, until Stop clears connID. The static readerFormHash maps reader ids to open
 * windows: getContinuousRead adds an entry and the Closed handler removes it.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using RenriTia.Tools.WebServiceClient.localhost;

namespace RenriTia.Tools.WebServiceClient
{
	/// <summary>
	/// The window of one reader: runs the reader service's operations on it through
	/// frmMain.rdrService and shows each result in the output pane.
	/// </summary>
	public class TestCommandWindow : System.Windows.Forms.Form
	{
		/// <summary>The open windows by reader id.</summary>
		public static Hashtable readerFormHash = new Hashtable();

		/// <summary>
		/// Set by getContinuousRead after construction; it is read by the Load handler and by every
		/// operation, so it must be set before the window is shown.
		/// </summary>
		public string readerID;

		// The client id of the running continuous read, null when none runs.
		private string connID = null;

		private System.Windows.Forms.FlowLayoutPanel pnlCommands;
		private System.Windows.Forms.NumericUpDown nmStartAddress;
		private System.Windows.Forms.NumericUpDown nmLength;
		private System.Windows.Forms.NumericUpDown nmTimeout;
		private System.Windows.Forms.NumericUpDown nmInterval;
		private System.Windows.Forms.TextBox txtALEID;
		private CtlArrayInput ctlWriteData;
		private System.Windows.Forms.TextBox txtOutput;

		public TestCommandWindow()
		{
			InitializeComponent();
		}

		/// <summary>Creates the window of the reader and records it among the open windows.</summary>
		public static TestCommandWindow getContinuousRead(string readerID)
		{
			TestCommandWindow f = new TestCommandWindow();
			f.readerID = readerID;
			// A second window for the same id replaces the entry; the Closed handler therefore
			// removes only an entry that still points to itself.
			readerFormHash[readerID] = f;
			return f;
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.pnlCommands = new System.Windows.Forms.FlowLayoutPanel();
			this.nmStartAddress = new System.Windows.Forms.NumericUpDown();
			this.nmLength = new System.Windows.Forms.NumericUpDown();
			this.nmTimeout = new System.Windows.Forms.NumericUpDown();
			this.nmInterval = new System.Windows.Forms.NumericUpDown();
			this.txtALEID = new System.Windows.Forms.TextBox();
			this.ctlWriteData = new CtlArrayInput();
			this.txtOutput = new System.Windows.Forms.TextBox();
			this.SuspendLayout();
			this.pnlCommands.Dock = System.Windows.Forms.DockStyle.Top;
			this.pnlCommands.Height = 190;
			this.pnlCommands.Name = "pnlCommands";
			AddButton("Vendor", new EventHandler(this.btnVendor_Click));
			AddButton("Model", new EventHandler(this.btnModel_Click));
			AddButton("Info", new EventHandler(this.btnInfo_Click));
			AddButton("State", new EventHandler(this.btnState_Click));
			AddButton("Enable", new EventHandler(this.btnEnable_Click));
			AddButton("Disable", new EventHandler(this.btnDisable_Click));
			AddButton("Reconnect", new EventHandler(this.btnReconnect_Click));
			AddButton("Read Tag ID", new EventHandler(this.btnReadTagID_Click));
			AddButton("Read Tag Data", new EventHandler(this.btnReadTagData_Click));
			AddButton("Write Tag ID", new EventHandler(this.btnWriteTagID_Click));
			AddButton("Write Tag Data", new EventHandler(this.btnWriteTagData_Click));
			AddButton("Start Read", new EventHandler(this.btnStartContinuousRead_Click));
			AddButton("Stop Read", new EventHandler(this.btnStopContinuousRead_Click));
			AddButton("Add ALE", new EventHandler(this.btnAddALE_Click));
			AddButton("Get ALE", new EventHandler(this.btnGetALE_Click));
			AddButton("Remove ALE", new EventHandler(this.btnRemoveALE_Click));
			AddButton("Remove All ALE", new EventHandler(this.btnRemoveAllALE_Click));
			AddButton("Clear", new EventHandler(this.btnClear_Click));
			AddInput("Start Address", this.nmStartAddress, 0, 65535, 0);
			AddInput("Length", this.nmLength, 1, 65535, 4);
			AddInput("Timeout (ms)", this.nmTimeout, 0, 60000, 1000);
			AddInput("ALE Interval (ms)", this.nmInterval, 0, 3600000, 1000);
			AddInput("ALE ID", this.txtALEID, 0, 0, 0);
			this.ctlWriteData.Dock = System.Windows.Forms.DockStyle.Left;
			this.ctlWriteData.MinArraySize = 1;
			this.ctlWriteData.Name = "ctlWriteData";
			this.txtOutput.Dock = System.Windows.Forms.DockStyle.Fill;
			this.txtOutput.Multiline = true;
			this.txtOutput.Name = "txtOutput";
			this.txtOutput.ReadOnly = true;
			this.txtOutput.ScrollBars = System.Windows.Forms.ScrollBars.Both;
			this.ClientSize = new System.Drawing.Size(620, 480);
			this.Controls.Add(this.txtOutput);
			this.Controls.Add(this.ctlWriteData);
			this.Controls.Add(this.pnlCommands);
			this.Name = "TestCommandWindow";
			this.Load += new System.EventHandler(this.TestCommandWindow_Load);
			this.Closed += new System.EventHandler(this.TestCommandWindow_Closed);
			this.ResumeLayout(false);
		}
		#endregion

		/// <summary>
		/// Buttons flow in the panel in the order they are added, each 110 pixels wide, under the
		/// text that the tests look up.
		/// </summary>
		private void AddButton(string text, EventHandler click)
		{
			Button button = new Button();
			button.Text = text;
			button.Width = 110;
			button.Click += click;
			pnlCommands.Controls.Add(button);
		}

		/// <summary>
		/// For a NumericUpDown, the range is set before Value, because a Value outside the current
		/// range throws (the default Maximum of 100 would reject 1000). Maximum goes first so that
		/// Minimum never exceeds it. A TextBox ignores the range arguments.
		/// </summary>
		private void AddInput(string caption, Control input, int minimum, int maximum, int value)
		{
			Label label = new Label();
			label.Text = caption;
			label.AutoSize = true;
			label.TextAlign = ContentAlignment.MiddleLeft;
			pnlCommands.Controls.Add(label);
			if (input is NumericUpDown)
			{
				((NumericUpDown)input).Maximum = maximum;
				((NumericUpDown)input).Minimum = minimum;
				((NumericUpDown)input).Value = value;
			}
			input.Width = 70;
			pnlCommands.Controls.Add(input);
		}

		private void TestCommandWindow_Load(object sender, System.EventArgs e)
		{
			// The caption is built here rather than in the constructor because readerID is only
			// assigned after construction.
			this.Text = "Reader " + readerID;
		}

		/// <summary>
		/// Stops the continuous read and leaves the open windows. The removal waits for the main
		/// window's next message, so that frmMain may close its windows while it walks the table.
		/// </summary>
		private void TestCommandWindow_Closed(object sender, System.EventArgs e)
		{
			// Stops and deregisters a running read so its client is not left registered after the
			// window is gone.
			if (connID != null)
				btnStopContinuousRead_Click(this, EventArgs.Empty);
			string id = readerID;
			MethodInvoker leave = delegate
			{
				if (readerFormHash[id] == this)
					readerFormHash.Remove(id);
			};
			// With no created MDI parent handle there is nothing to post to, so the entry is
			// removed at once.
			if (MdiParent != null && MdiParent.IsHandleCreated)
				MdiParent.BeginInvoke(leave);
			else
				leave();
		}

		private void ShowOutput(string text)
		{
			txtOutput.AppendText(text + "\r\n");
		}

		private void ShowResult(string commandEcho, string executeStatus, string errorDescription)
		{
			ShowOutput("Command : " + commandEcho);
			ShowOutput("Status : " + executeStatus);
			// A null or empty error description adds no line, so a successful result prints just
			// the Command and Status lines.
			if (errorDescription != null && errorDescription.Length > 0)
				ShowOutput("Error : " + errorDescription);
		}

		private void ShowTags(RFIDWSTag[] tags)
		{
			// A result without tags, such as a failed poll, prints no tag lines.
			if (tags == null)
				return;
			foreach (RFIDWSTag tag in tags)
			{
				ShowOutput("Tag SN : " + tag.tagSerialNo + " [" + tag.tagName + ", " + tag.vendorName + "] at " + tag.readerId);
				if (tag.tagData != null && tag.tagData.Length > 0)
					ShowOutput("Tag Data [" + tag.tagDataSizeInBytes + "] : " + BitConverter.ToString(tag.tagData).Replace("-", " "));
			}
		}

		/// <summary>The bytes of the array input as the service takes them, or null (and the input's message) when its size is wrong.</summary>
		private short[] WriteData(int maxArraySize)
		{
			// The limit differs per caller: 8 values for a tag ID and 256 for tag data. On a
			// refusal the caller returns before Run, so the output pane gets no header line.
			string msgString;
			ctlWriteData.MaxArraySize = maxArraySize;
			if (!ctlWriteData.ValidateData(out msgString))
			{
				MessageBox.Show(this, msgString, this.Text);
				return null;
			}
			object[] values = ctlWriteData.GetDataArray();
			short[] data = new short[values.Length];
			for (int i = 0; i < values.Length; i++)
				data[i] = Convert.ToInt16(values[i]);
			return data;
		}

		/// <summary>Runs one operation and shows its error, if any, in the output pane.</summary>
		private void Run(string operation, MethodInvoker call)
		{
			// The header names the operation and the reader, for example "---- Vendor
			// [READER00001]".
			ShowOutput("---- " + operation + " [" + readerID + "]");
			try
			{
				call();
			}
			catch (Exception ex)
			{
				// Service faults, such as a disabled reader, appear in the pane as "Error : "
				// followed by the exception message instead of propagating out of the click
				// handler.
				ShowOutput("Error : " + ex.Message);
			}
		}

		private void btnVendor_Click(object sender, System.EventArgs e)
		{
			Run("Vendor", delegate { ShowOutput(frmMain.rdrService.GetVendorName(readerID)); });
		}

		private void btnModel_Click(object sender, System.EventArgs e)
		{
			Run("Model", delegate { ShowOutput(frmMain.rdrService.GetModelName(readerID)); });
		}

		private void btnInfo_Click(object sender, System.EventArgs e)
		{
			Run("Info", delegate { ShowOutput(frmMain.rdrService.GetReaderInfo(readerID)); });
		}

		private void btnState_Click(object sender, System.EventArgs e)
		{
			Run("State", delegate { ShowOutput(frmMain.rdrService.GetReaderState(readerID).ToString()); });
		}

		private void btnEnable_Click(object sender, System.EventArgs e)
		{
			Run("Enable", delegate { frmMain.rdrService.Enable(readerID); ShowOutput("Done"); });
		}

		private void btnDisable_Click(object sender, System.EventArgs e)
		{
			Run("Disable", delegate { frmMain.rdrService.Disable(readerID); ShowOutput("Done"); });
		}

		private void btnReconnect_Click(object sender, System.EventArgs e)
		{
			Run("Reconnect", delegate { frmMain.rdrService.Reconnect(readerID); ShowOutput("Done"); });
		}

		private void btnReadTagID_Click(object sender, System.EventArgs e)
		{
			Run("Read Tag ID", delegate
			{
				ReadTagIDOutputParameters result = frmMain.rdrService.ReadTagID(readerID);
				ShowResult(result.commandEcho, result.executeStatus, result.errorDescription);
				ShowTags(result.tags);
			});
		}

		private void btnReadTagData_Click(object sender, System.EventArgs e)
		{
			Run("Read Tag Data", delegate
			{
				ReadTagDataInputParameters input = new ReadTagDataInputParameters();
				// NumericUpDown values are decimals; their ranges (at most 65535 or 60000) fit in
				// an int.
				input.startAddress = (int)nmStartAddress.Value;
				input.readLength = (int)nmLength.Value;
				input.timeout = (int)nmTimeout.Value;
				ReadTagDataOutputParameters result = frmMain.rdrService.ReadTagData(readerID, input);
				ShowResult(result.commandEcho, result.executeStatus, result.errorDescription);
				ShowTags(result.tags);
			});
		}

		private void btnWriteTagID_Click(object sender, System.EventArgs e)
		{
			short[] data = WriteData(8);
			if (data == null)
				return;
			Run("Write Tag ID", delegate
			{
				WriteTagIDInputParameters input = new WriteTagIDInputParameters();
				input.writeLength = data.Length;
				input.writeData = data;
				WriteTagIDOutputParameters result = frmMain.rdrService.WriteTagID(readerID, input);
				ShowResult(result.commandEcho, result.executeStatus, result.errorDescription);
			});
		}

		private void btnWriteTagData_Click(object sender, System.EventArgs e)
		{
			short[] data = WriteData(256);
			if (data == null)
				return;
			Run("Write Tag Data", delegate
			{
				WriteTagDataInputParameters input = new WriteTagDataInputParameters();
				input.startAddress = (int)nmStartAddress.Value;
				input.timeout = (int)nmTimeout.Value;
				input.writeLength = data.Length;
				input.writeData = data;
				WriteTagDataOutputParameters result = frmMain.rdrService.WriteTagData(readerID, input);
				ShowResult(result.commandEcho, result.executeStatus, result.errorDescription);
			});
		}

		private void btnStartContinuousRead_Click(object sender, System.EventArgs e)
		{
			// A second Start while a read runs does nothing, so only one poll chain exists per
			// window.
			if (connID != null)
				return;
			Run("Start Continuous Read", delegate
			{
				// The client id is stored before the read starts because Poll and the Stop button
				// both depend on it.
				connID = frmMain.rdrService.RegisterClient(readerID);
				StartContinuousReadOutputParameters result = frmMain.rdrService.StartContinuousRead(readerID);
				ShowResult(result.commandEcho, result.executeStatus, result.errorDescription);
				Poll(connID);
			});
		}

		/// <summary>Polls the tags of the continuous read without holding up the window, until it is stopped.</summary>
		private void Poll(string client)
		{
			PollTagDataInputParameters input = new PollTagDataInputParameters();
			// Each poll asks for up to 10 tags and waits at most 1000 ms, so a stopped read
			// receives at most one late result.
			input.noOfTag = 10;
			input.timeOut = 1000;
			// The client id is passed as the async state so that PollDone can tell which read the
			// result belongs to.
			frmMain.rdrService.BeginPollTagData(client, input, new AsyncCallback(PollDone), client);
		}

		private void PollDone(IAsyncResult asyncResult)
		{
			RFIDWSTag[] tags = null;
			string error = null;
			try
			{
				// EndPollTagData rethrows any failure of the call; the message is kept and shown
				// on the window's thread.
				tags = frmMain.rdrService.EndPollTagData(asyncResult);
			}
			catch (Exception ex)
			{
				error = ex.Message;
			}
			// A window that has been closed has no handle to post to, so the result is dropped and
			// the chain ends.
			if (IsDisposed || !IsHandleCreated)
				return;
			// The callback may run off the window's thread, so the pane is updated and the next
			// poll started through BeginInvoke.
			BeginInvoke((MethodInvoker)delegate
			{
				// A poll that ends after Stop shows nothing.
				if (connID != (string)asyncResult.AsyncState)
					return;
				if (error != null)
					ShowOutput("Error : " + error);
				ShowTags(tags);
				// A failed poll ends the chain; the read stays registered until Stop or the
				// window's close.
				if (error == null)
					Poll(connID);
			});
		}

		private void btnStopContinuousRead_Click(object sender, System.EventArgs e)
		{
			if (connID == null)
				return;
			// connID is cleared before the service calls, so a poll finishing meanwhile no longer
			// matches its state and is ignored, while the saved id is still deregistered.
			string client = connID;
			connID = null;
			Run("Stop Continuous Read", delegate
			{
				StopContinuousReadOutputParameters result = frmMain.rdrService.StopContinuousRead(readerID);
				ShowResult(result.commandEcho, result.executeStatus, result.errorDescription);
				frmMain.rdrService.DeRegisterClient(client);
			});
		}

		private void btnAddALE_Click(object sender, System.EventArgs e)
		{
			Run("Add ALE Listener", delegate
			{
				AddALEInputParameters input = new AddALEInputParameters();
				input.timeInterval = (int)nmInterval.Value;
				AddALEOutputParameters result = frmMain.rdrService.AddALEListener(readerID, input);
				ShowResult(result.commandEcho, result.executeStatus, result.errorDescription);
				if (result.ALEId != null)
				{
					ShowOutput("ALE ID : " + result.ALEId);
					// The new id is copied into the ALE ID box, which is where Remove ALE reads it
					// from.
					txtALEID.Text = result.ALEId;
				}
			});
		}

		private void btnGetALE_Click(object sender, System.EventArgs e)
		{
			Run("Get ALE Listeners", delegate
			{
				GetALEOutputParameters result = frmMain.rdrService.GetALEListeners(readerID);
				ShowResult(result.commandEcho, result.executeStatus, result.errorDescription);
				if (result.ALEList != null)
					foreach (string ale in result.ALEList)
						ShowOutput("ALE : " + ale);
			});
		}

		private void btnRemoveALE_Click(object sender, System.EventArgs e)
		{
			Run("Remove ALE Listener", delegate
			{
				RemoveALEInputParameters input = new RemoveALEInputParameters();
				// Trimming drops blanks typed around the id before it is sent.
				input.ALEID = txtALEID.Text.Trim();
				RemoveALEOutputParameters result = frmMain.rdrService.RemoveALEListener(readerID, input);
				ShowResult(result.commandEcho, result.executeStatus, result.errorDescription);
			});
		}

		private void btnRemoveAllALE_Click(object sender, System.EventArgs e)
		{
			Run("Remove All ALE Listeners", delegate
			{
				RemoveAllALEOutputParameters result = frmMain.rdrService.RemoveAllALEListener(readerID);
				ShowResult(result.commandEcho, result.executeStatus, result.errorDescription);
			});
		}

		private void btnClear_Click(object sender, System.EventArgs e)
		{
			txtOutput.Clear();
		}
	}
}
