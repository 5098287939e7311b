/*
 * Shows a live log of a gateway reader's traffic. The caller sets Reader and ReaderID before the
 * form loads; on Load the reader is handed to readerNode, HandlerOne is subscribed to its
 * lEventHandler and RegisterEvents is called, and with no Reader nothing is subscribed. Each event
 * is turned into text and appended in green to the read-only output box, or in red if that write
 * fails; a right-click menu clears the box. On closing, the handler is removed and the window's
 * entry leaves GlobalParam.objHashReaderWindow, but only when ReaderID is found there.
 */
namespace ReaderManager
{
	using System;
	using System.Drawing;
	using System.Collections;
	using System.ComponentModel;
	using System.Windows.Forms;
	using System.Data.SqlClient;
	
	using RenriTia.RFID;

	public class frmGWWindow : System.Windows.Forms.Form
	{
		#region Object Declaration
		/// <summary>
		/// Must be set before the form loads; Load hands it to readerNode and HandlerOne uses it to
		/// format parameter tables.
		/// </summary>
		public RenriTia.RFID.IRFIDReader Reader = null;
		/// <summary>
		/// Key of this window in GlobalParam.objHashReaderWindow; Closing unsubscribes only when
		/// this key is found.
		/// </summary>
		public string ReaderID = "";
		public GateWay readerNode = new GateWay();
		#endregion 

		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.RichTextBox rtxOutput;
		public System.Windows.Forms.Label lblGateway;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.MenuItem menuItem1;
		private System.Windows.Forms.MenuItem menuItem2;
		private System.Windows.Forms.ContextMenu mnuOutput;
		private System.Windows.Forms.MenuItem mnuClearScr;
		private System.Windows.Forms.ToolTip ttpDesc;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.StatusBar stbStatus;
		private System.Windows.Forms.StatusBarPanel sbpDesc;

		public frmGWWindow()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.rtxOutput = new System.Windows.Forms.RichTextBox();
			this.lblGateway = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.menuItem1 = new System.Windows.Forms.MenuItem();
			this.menuItem2 = new System.Windows.Forms.MenuItem();
			this.mnuOutput = new System.Windows.Forms.ContextMenu();
			this.mnuClearScr = new System.Windows.Forms.MenuItem();
			this.stbStatus = new System.Windows.Forms.StatusBar();
			this.sbpDesc = new System.Windows.Forms.StatusBarPanel();
			this.ttpDesc = new System.Windows.Forms.ToolTip(this.components);
			this.groupBox2.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.sbpDesc)).BeginInit();
			this.SuspendLayout();
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.rtxOutput);
			this.groupBox2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.groupBox2.Location = new System.Drawing.Point(0, 32);
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.Size = new System.Drawing.Size(712, 448);
			this.groupBox2.TabIndex = 1;
			this.groupBox2.TabStop = false;
			this.groupBox2.Text = "Output Area";
			// 
			// rtxOutput
			// 
			this.rtxOutput.Font = new System.Drawing.Font("Courier New", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.rtxOutput.HideSelection = false;
			this.rtxOutput.Location = new System.Drawing.Point(8, 16);
			this.rtxOutput.Name = "rtxOutput";
			this.rtxOutput.ReadOnly = true;
			this.rtxOutput.Size = new System.Drawing.Size(696, 424);
			this.rtxOutput.TabIndex = 3;
			this.rtxOutput.Text = "";
			this.rtxOutput.WordWrap = false;
			this.rtxOutput.MouseUp += new MouseEventHandler(this.rtxOutput_MouseUp);
			// 
			// lblGateway
			// 
			this.lblGateway.Location = new System.Drawing.Point(80, 8);
			this.lblGateway.Name = "lblGateway";
			this.lblGateway.Size = new System.Drawing.Size(512, 16);
			this.lblGateway.TabIndex = 2;
			// 
			// label2
			// 
			this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.label2.Location = new System.Drawing.Point(0, 8);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(72, 16);
			this.label2.TabIndex = 3;
			this.label2.Text = "Gateway";
			// 
			// menuItem1
			// 
			this.menuItem1.Index = -1;
			this.menuItem1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					  this.menuItem2});
			this.menuItem1.Text = "";
			// 
			// menuItem2
			// 
			this.menuItem2.Index = 0;
			this.menuItem2.Text = "Clear Screen";
			// 
			// mnuOutput
			// 
			this.mnuOutput.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					 this.mnuClearScr});
			// 
			// mnuClearScr
			// 
			this.mnuClearScr.Index = 0;
			this.mnuClearScr.Text = "Clear Screen";
			this.mnuClearScr.Click += new System.EventHandler(this.mnuClearScr_Click);
			// 
			// stbStatus
			// 
			this.stbStatus.Location = new System.Drawing.Point(0, 487);
			this.stbStatus.Name = "stbStatus";
			this.stbStatus.Panels.AddRange(new System.Windows.Forms.StatusBarPanel[] {
																						 this.sbpDesc});
			this.stbStatus.ShowPanels = true;
			this.stbStatus.Size = new System.Drawing.Size(714, 24);
			this.stbStatus.TabIndex = 4;
			// 
			// sbpDesc
			// 
			this.sbpDesc.Width = 714;
			// 
			// frmGWWindow
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(714, 511);
			this.Controls.Add(this.stbStatus);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.lblGateway);
			this.Controls.Add(this.groupBox2);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
			this.MaximizeBox = false;
			this.Name = "frmGWWindow";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Reader";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.frmReaderWindow_Closing);
			this.Load += new System.EventHandler(this.frmReaderWindow_Load);
			this.groupBox2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.sbpDesc)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		private void rtxOutput_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			System.Drawing.Point p = new System.Drawing.Point();
			// The menu opens at the click point, given in the output box's own coordinates.
			if(e.Button.ToString() =="Right")
			{
				p.X = e.X;
				p.Y = e.Y;
				this.mnuOutput.Show(this.rtxOutput, p);
			}
		}

		private void mnuClearScr_Click(object sender, System.EventArgs e)
		{
			this.rtxOutput.Clear();
		}

		private void frmReaderWindow_Load(object sender, System.EventArgs e)
		{
			if(this.Reader == null)
				return;
			
			this.readerNode.Reader = this.Reader;
			this.readerNode.lEventHandler += new  GateWay.LocalEventHandler(this.HandlerOne);
			this.readerNode.RegisterEvents();
		}

		/// <summary>
		/// Display an error message in output screen
		/// </summary>
		/// <param name="paramErrorMsg">Error message</param>
		private void ErrorOutput(string paramErrorMsg)
		{
			// The colored text replaces the current selection; since each call then moves the
			// caret to the end, the next call appends after it, and ScrollToCaret keeps the newest
			// text in view.
			this.rtxOutput.Focus();
			this.rtxOutput.SelectionColor = Color.Red;
			this.rtxOutput.SelectedText = paramErrorMsg;
			this.rtxOutput.SelectionStart = rtxOutput.Text.Length;
			this.rtxOutput.ScrollToCaret();
		}

		/// <summary>
		/// Display a result message in output screen
		/// </summary>
		/// <param name="paramResultMsg">Result message</param>
		private void ResultOutput(string paramResultMsg)
		{
			// Same append steps as ErrorOutput, in green.
			this.rtxOutput.Focus();
			this.rtxOutput.SelectionColor = Color.Green;
			this.rtxOutput.SelectedText = paramResultMsg;
			this.rtxOutput.SelectionStart = rtxOutput.Text.Length;
			this.rtxOutput.ScrollToCaret();
		}

		#region 	Methods To Handle Events
		#region DisplayEventData
		/// <summary>
		/// Display event data in output screen
		/// </summary>
		/// <param name="str">Event data</param>
		private void DisplayEventData(string str)
		{
			// If the green write throws, its message is written in red instead.
			try
			{
				this.ResultOutput(str);
			}
			catch (Exception ex)
			{
				this.ErrorOutput("Error while displaying the event data \r\n" + ex.Message + "\r\n");
			}

		}

		#endregion

		#region HandlerOne
		/// <summary>
		/// Event handler for event 1
		/// </summary>
		/// <param name="args">RFID Event</param>
		private void HandlerOne(RenriTia.RFID.RFIDReaderEventArgs args)
		{
			// Events come on the server's callback thread; they go on on the window's own.
			if (this.InvokeRequired)
			{
				// BeginInvoke queues the call and returns at once, so the reader's thread does not
				// wait for the window.
				this.BeginInvoke(new GateWay.LocalEventHandler(this.HandlerOne), args);
				return;
			}
			try
			{
				string strEventData = string.Empty;
				string strTemp = string.Empty;

				if (args != null)
				{
					strTemp = args.EventId + "\r\n";
					strTemp = strTemp + args.TimeStamp.ToString() + "\r\n";

					if (args.ParamHash != null)
					{
						object oCommand = null, oExecuteStatus = null, oErrorCode = null, oErrorDesc = null;

						// The text is rebuilt on every pass using the keys seen so far; by the
						// last pass every matching key is recorded, so the result is as if all
						// keys were checked first. Keys, not values, are kept and later used to
						// index ParamHash.
						foreach (DictionaryEntry de in args.ParamHash)
						{
							switch (de.Key.ToString())
							{
								case "Command":
								case "CommandEcho":
									oCommand = de.Key;
									break;
								case "ExecuteStatus":
									oExecuteStatus = de.Key;
									break;
								case "ErrorCode":
									oErrorCode = de.Key;
									break;
								case "ErrorDescription":
									oErrorDesc = de.Key;
									break;
								default:
									break;
							}

							// SEND prints every parameter; RECEIVE and TIMEOUT print every
							// parameter when a Command or CommandEcho key exists, else the
							// ExecuteStatus plus any error code and description; other actions
							// leave the text empty.
							if (args.Action == PacketAction.SEND)
							{
								strEventData = this.Reader.DisplayCmdParameters("Command sent : ", args.ParamHash);
							}
							else if (args.Action == PacketAction.RECEIVE | args.Action == PacketAction.TIMEOUT)
							{
								if (oCommand != null)
								{
									strEventData = this.Reader.DisplayCmdParameters("Response received : ", args.ParamHash);
								}
								else if (oExecuteStatus != null)
								{
									ExecuteStatus objExecute = ((ExecuteStatus)args.ParamHash[oExecuteStatus]);
									strEventData = objExecute.ToString() + "\r\n";

									if (oErrorCode != null)
									{
										object objErrorCode = args.ParamHash[oErrorCode];
										strEventData += "Error Code : " + objErrorCode.ToString() + "\r\n";
									}

									if (oErrorDesc != null)
									{
										string strErrorDesc = (string)args.ParamHash[oErrorDesc];
										strEventData += "Error Description : " + strErrorDesc + "\r\n";
									}
								}
							}
						}
					}
					else
					{
						// With no parameter table, the exception message is shown if there is one,
						// otherwise an empty string is displayed.
						Exception objException = args.Exception;

						if (objException != null)
						{
							strEventData = objException.Message;
						}
					}
				}

				this.DisplayEventData(strEventData);
			}
			catch (Exception ex)
			{
				this.DisplayEventData(ex.Message);
			}
		}

		#endregion
		#endregion


		private void frmReaderWindow_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			if (GlobalParam.objHashReaderWindow.ContainsKey(this.ReaderID))
			{
				// A new delegate for the same method and target compares equal to the one added in
				// Load, so this removes that subscription.
				this.readerNode.lEventHandler -= new GateWay.LocalEventHandler(this.HandlerOne);
				this.readerNode.UnregisterEvents();
				GlobalParam.objHashReaderWindow.Remove(this.ReaderID);
			}
		}
	}
}
