/*
 * Main window of a reader manager that lists RFID readers in a tree and keeps that tree in step
 * with a reader factory and the shared tables in GlobalParam. At startup, and on refresh, the
 * factory's readers are read back, sorted into gateways, 485 nodes under their gateway, and
 * standalone readers, and their settings are taken from each reader's config XML. The add handlers
 * show a parameter dialog, connect a new reader with a generated id, then record it in gwArray or
 * nodeArray, the tree and objHashReader. The delete paths undo those same records in reverse and
 * shut the reader down in the factory. The tree node's Tag holds the reader id, and the text "TCP"
 * in a node's text marks a gateway.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Resources;
using System.Xml;

using RenriTia.RFID;

namespace ReaderManager
{
	/// <summary>
	/// MDI container whose child windows are the per-reader and per-gateway windows opened from the
	/// tree.
	/// </summary>
	public class frmMain : System.Windows.Forms.Form
	{
		#region UI variables
		private System.Windows.Forms.MenuItem mnuFile;
		private System.Windows.Forms.MenuItem mnuExit;
		private System.Windows.Forms.MenuItem mnuOptions;
		private System.Windows.Forms.ImageList imgImages;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.ContextMenu mnuPopup;
		private System.Windows.Forms.MainMenu mnuMain;
		private System.Windows.Forms.MenuItem mnuWindow;
		private System.Windows.Forms.StatusBar stbStatus;
		private System.Windows.Forms.StatusBarPanel sbpDesc;
		private System.Windows.Forms.MenuItem mnuHelp;
		private System.Windows.Forms.MenuItem mnuAbout;
		private System.Windows.Forms.MenuItem mnuShowDetail;
		private System.Windows.Forms.MenuItem mnuOpenWindow;
		private System.Windows.Forms.MenuItem mnuSep1;
		private System.Windows.Forms.MenuItem mnuSep2;
		private System.Windows.Forms.MenuItem mnuSep3;
		private System.Windows.Forms.MenuItem mnuEMSGW;
		private System.Windows.Forms.MenuItem mnuEMS485;
		private System.Windows.Forms.MenuItem mnuEMS232;
		private System.Windows.Forms.MenuItem mnuAlien;
		private System.Windows.Forms.MenuItem mnuSAMSys;
		private System.Windows.Forms.MenuItem mnuDeleteReader;
		private System.Windows.Forms.MenuItem mnuDelete;
		private System.Windows.Forms.MenuItem mnuRefresh;
		private System.Windows.Forms.MenuItem mnuDeleteAll;
		private System.Windows.Forms.MenuItem mnuSep5;
		private System.Windows.Forms.MenuItem mnuSep4;
		private System.Windows.Forms.TreeView tvwReaders;
		#endregion
		/// <summary>
		/// Highest numeric suffix handed out so far for "READERnnnnn" ids; each add raises it by
		/// one before the dialog, and it is lowered again on cancel or failed connect so the number
		/// is reused. Reset to 0 when the tree becomes empty.
		/// </summary>
		int iReader = 0;
		
		public frmMain()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Only a true disposing call releases the designer component container; the base class
			// always runs.
			if( disposing )
			{
				if(components != null)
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
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(frmMain));
			this.imgImages = new System.Windows.Forms.ImageList(this.components);
			this.mnuMain = new System.Windows.Forms.MainMenu();
			this.mnuFile = new System.Windows.Forms.MenuItem();
			this.mnuEMSGW = new System.Windows.Forms.MenuItem();
			this.mnuEMS485 = new System.Windows.Forms.MenuItem();
			this.mnuEMS232 = new System.Windows.Forms.MenuItem();
			this.mnuSep1 = new System.Windows.Forms.MenuItem();
			this.mnuAlien = new System.Windows.Forms.MenuItem();
			this.mnuSep2 = new System.Windows.Forms.MenuItem();
			this.mnuSAMSys = new System.Windows.Forms.MenuItem();
			this.mnuSep3 = new System.Windows.Forms.MenuItem();
			this.mnuDeleteReader = new System.Windows.Forms.MenuItem();
			this.mnuSep5 = new System.Windows.Forms.MenuItem();
			this.mnuExit = new System.Windows.Forms.MenuItem();
			this.mnuOptions = new System.Windows.Forms.MenuItem();
			this.mnuRefresh = new System.Windows.Forms.MenuItem();
			this.mnuDeleteAll = new System.Windows.Forms.MenuItem();
			this.mnuWindow = new System.Windows.Forms.MenuItem();
			this.mnuHelp = new System.Windows.Forms.MenuItem();
			this.mnuAbout = new System.Windows.Forms.MenuItem();
			this.mnuPopup = new System.Windows.Forms.ContextMenu();
			this.mnuShowDetail = new System.Windows.Forms.MenuItem();
			this.mnuOpenWindow = new System.Windows.Forms.MenuItem();
			this.mnuSep4 = new System.Windows.Forms.MenuItem();
			this.mnuDelete = new System.Windows.Forms.MenuItem();
			this.stbStatus = new System.Windows.Forms.StatusBar();
			this.sbpDesc = new System.Windows.Forms.StatusBarPanel();
			this.tvwReaders = new System.Windows.Forms.TreeView();
			((System.ComponentModel.ISupportInitialize)(this.sbpDesc)).BeginInit();
			this.SuspendLayout();
			// 
			// imgImages
			// 
			this.imgImages.ImageSize = new System.Drawing.Size(16, 16);
			this.imgImages.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgImages.ImageStream")));
			this.imgImages.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// mnuMain
			// 
			this.mnuMain.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					this.mnuFile,
																					this.mnuOptions,
																					this.mnuWindow,
																					this.mnuHelp});
			// 
			// mnuFile
			// 
			this.mnuFile.Index = 0;
			this.mnuFile.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					this.mnuEMSGW,
																					this.mnuEMS485,
																					this.mnuEMS232,
																					this.mnuSep1,
																					this.mnuAlien,
																					this.mnuSep2,
																					this.mnuSAMSys,
																					this.mnuSep3,
																					this.mnuDeleteReader,
																					this.mnuSep5,
																					this.mnuExit});
			this.mnuFile.Text = "Application";
			// 
			// mnuEMSGW
			// 
			this.mnuEMSGW.Index = 0;
			this.mnuEMSGW.Text = "New EMS Gateway";
			this.mnuEMSGW.Click += new System.EventHandler(this.mnuEMSGW_Click);
			// 
			// mnuEMS485
			// 
			this.mnuEMS485.Index = 1;
			this.mnuEMS485.Text = "New EMS 485 Reader";
			this.mnuEMS485.Click += new System.EventHandler(this.mnuEMS485_Click);
			// 
			// mnuEMS232
			// 
			this.mnuEMS232.Index = 2;
			this.mnuEMS232.Text = "New EMS 232 Reader";
			this.mnuEMS232.Click += new System.EventHandler(this.mnuEMS232_Click);
			// 
			// mnuSep1
			// 
			this.mnuSep1.Index = 3;
			this.mnuSep1.Text = "-";
			// 
			// mnuAlien
			// 
			this.mnuAlien.Index = 4;
			this.mnuAlien.Text = "New Alien Reader";
			this.mnuAlien.Click += new System.EventHandler(this.mnuAlien_Click);
			// 
			// mnuSep2
			// 
			this.mnuSep2.Index = 5;
			this.mnuSep2.Text = "-";
			// 
			// mnuSAMSys
			// 
			this.mnuSAMSys.Index = 6;
			this.mnuSAMSys.Text = "New SAMSys Reader";
			this.mnuSAMSys.Click += new System.EventHandler(this.mnuSAMSys_Click);
			// 
			// mnuSep3
			// 
			this.mnuSep3.Index = 7;
			this.mnuSep3.Text = "-";
			// 
			// mnuDeleteReader
			// 
			this.mnuDeleteReader.Index = 8;
			this.mnuDeleteReader.Text = "Delete Reader";
			this.mnuDeleteReader.Click += new System.EventHandler(this.DeleteReader);
			// 
			// mnuSep5
			// 
			this.mnuSep5.Index = 9;
			this.mnuSep5.Text = "-";
			// 
			// mnuExit
			// 
			this.mnuExit.Index = 10;
			this.mnuExit.Text = "Exit";
			this.mnuExit.Click += new System.EventHandler(this.mnuExit_Click);
			// 
			// mnuOptions
			// 
			this.mnuOptions.Index = 1;
			this.mnuOptions.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					   this.mnuRefresh,
																					   this.mnuDeleteAll});
			this.mnuOptions.Text = "Options";
			// 
			// mnuRefresh
			// 
			this.mnuRefresh.Index = 0;
			this.mnuRefresh.Text = "Refresh Readerfactory";
			this.mnuRefresh.Click += new System.EventHandler(this.mnuRefresh_Click);
			// 
			// mnuDeleteAll
			// 
			this.mnuDeleteAll.Index = 1;
			this.mnuDeleteAll.Text = "Clear Readerfactory";
			this.mnuDeleteAll.Click += new System.EventHandler(this.mnuDeleteAll_Click);
			// 
			// mnuWindow
			// 
			this.mnuWindow.Index = 2;
			this.mnuWindow.MdiList = true;
			this.mnuWindow.Text = "Window";
			// 
			// mnuHelp
			// 
			this.mnuHelp.Index = 3;
			this.mnuHelp.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					this.mnuAbout});
			this.mnuHelp.Text = "Help";
			// 
			// mnuAbout
			// 
			this.mnuAbout.Index = 0;
			this.mnuAbout.Text = "About...";
			this.mnuAbout.Click += new System.EventHandler(this.mnuAbout_Click);
			// 
			// mnuPopup
			// 
			this.mnuPopup.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					 this.mnuShowDetail,
																					 this.mnuOpenWindow,
																					 this.mnuSep4,
																					 this.mnuDelete});
			// 
			// mnuShowDetail
			// 
			this.mnuShowDetail.Index = 0;
			this.mnuShowDetail.Text = "Show Details";
			this.mnuShowDetail.Click += new System.EventHandler(this.mnuShowDetail_Click);
			// 
			// mnuOpenWindow
			// 
			this.mnuOpenWindow.Index = 1;
			this.mnuOpenWindow.Text = "Open Window";
			this.mnuOpenWindow.Click += new System.EventHandler(this.tvwReaders_DoubleClick);
			// 
			// mnuSep4
			// 
			this.mnuSep4.Index = 2;
			this.mnuSep4.Text = "-";
			// 
			// mnuDelete
			// 
			this.mnuDelete.Index = 3;
			this.mnuDelete.Text = "Delete";
			this.mnuDelete.Click += new System.EventHandler(this.DeleteReader);
			// 
			// stbStatus
			// 
			this.stbStatus.Location = new System.Drawing.Point(0, 493);
			this.stbStatus.Name = "stbStatus";
			this.stbStatus.Panels.AddRange(new System.Windows.Forms.StatusBarPanel[] {
																						 this.sbpDesc});
			this.stbStatus.ShowPanels = true;
			this.stbStatus.Size = new System.Drawing.Size(904, 24);
			this.stbStatus.TabIndex = 5;
			// 
			// sbpDesc
			// 
			this.sbpDesc.Width = 904;
			// 
			// tvwReaders
			// 
			this.tvwReaders.BackColor = System.Drawing.SystemColors.Info;
			this.tvwReaders.Cursor = System.Windows.Forms.Cursors.Default;
			this.tvwReaders.Dock = System.Windows.Forms.DockStyle.Left;
			this.tvwReaders.ForeColor = System.Drawing.Color.Maroon;
			this.tvwReaders.FullRowSelect = true;
			this.tvwReaders.HideSelection = false;
			this.tvwReaders.ImageList = this.imgImages;
			this.tvwReaders.Location = new System.Drawing.Point(0, 0);
			this.tvwReaders.Name = "tvwReaders";
			this.tvwReaders.Size = new System.Drawing.Size(232, 493);
			this.tvwReaders.TabIndex = 8;
			this.tvwReaders.MouseUp += new System.Windows.Forms.MouseEventHandler(this.tvwReaders_MouseUp);
			this.tvwReaders.DoubleClick += new System.EventHandler(this.tvwReaders_DoubleClick);
			// 
			// frmMain
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(904, 517);
			this.Controls.Add(this.tvwReaders);
			this.Controls.Add(this.stbStatus);
			this.IsMdiContainer = true;
			this.Menu = this.mnuMain;
			this.Name = "frmMain";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Generic Reader Manager";
			this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
			this.Load += new System.EventHandler(this.frmMain_Load);
			this.Closed += new System.EventHandler(this.frmMain_Closed);
			((System.ComponentModel.ISupportInitialize)(this.sbpDesc)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion
		#region Main() method
		/// <summary>
		/// The main entry point for the application.
		/// </summary>
		[STAThread]
		static void Main() 
		{
			// Runs the message loop on this form; frmMain_Load builds the tree before the window
			// is first shown.
			Application.Run(new frmMain());
		}
		#endregion
		#region Menu event implementation
		#region File Menu

		// Options / Refresh ReaderFactory
		private void mnuRefresh_Click(object sender, System.EventArgs e)
		{
			// Rebuilds everything from the factory, discarding the current tree first.
			AddReadersFromFactory();
		}// mnuRefresh_Click

		/// <summary>
		/// Right-click handler that shows the Show Details / Open Window / Delete popup at the
		/// pointer.
		/// </summary>
		private void tvwReaders_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			Point pt = new Point();
			if(e.Button == MouseButtons.Right)
			{
				pt.X = e.X;
				pt.Y = e.Y;
				// The popup acts on the node under the mouse.
				TreeNode node = tvwReaders.GetNodeAt(pt);
				if(node != null)
					tvwReaders.SelectedNode = node;
				// The popup is shown even over empty space; the selection then stays whatever it
				// was, and the popup's handlers act on it.
				mnuPopup.Show(tvwReaders,pt);
			} // if
		}

		/// <summary>
		/// Same path as the New EMS 485 Reader menu item.
		/// </summary>
		private void mnuAddReader_Click(object sender, System.EventArgs e)
		{
			AddReaderFromParam();
		}

		private void mnuAddGateway_Click(object sender, System.EventArgs e)
		{			
			AddGateWayFromParam();
		}

		/// <summary>
		/// Removes a selected gateway together with every node under it: each child's window,
		/// factory reader and tree node go first, then the gateway's own records.
		/// </summary>
		private void DeleteEMSGateway()
		{
			try
			{
				// Gateway node text is Model + " - " + ReaderId, e.g. "GWY-01-TCP-01 -
				// READER00003", so "TCP" in the text identifies a gateway.
				if(tvwReaders.SelectedNode.Text.IndexOf("TCP") != -1)
				{
					tvwReaders.BeginUpdate();
					// Walks children from last to first so removing node i does not shift the
					// indexes still to be visited.
					for(int i = tvwReaders.SelectedNode.Nodes.Count - 1; i >= 0; i--)
					{
						frmReaderWindow FrReader = GlobalParam.getReaderWindowInstance(tvwReaders.SelectedNode.Nodes[i].Tag.ToString());
						FrReader.Close();
						GlobalParam.objHashReaderWindow.Remove(tvwReaders.SelectedNode.Nodes[i].Tag);
						// Shutdown comes before delete for each reader, the same order used on
						// every delete path in this form.
						GlobalParam.readerFactory.ShutdownReader(tvwReaders.SelectedNode.Nodes[i].Tag.ToString());
						GlobalParam.readerFactory.DeleteReader(tvwReaders.SelectedNode.Nodes[i].Tag.ToString());
						tvwReaders.SelectedNode.Nodes[i].Remove();
					}
					// The gateway's window entry is also kept in objHashReaderWindow, under the
					// gateway's id.
					frmGWWindow FrGateway = GlobalParam.getGWWindowInstance(tvwReaders.SelectedNode.Tag.ToString());
					FrGateway.Close();
					GlobalParam.objHashReaderWindow.Remove(tvwReaders.SelectedNode.Tag);
					GlobalParam.readerFactory.ShutdownReader(tvwReaders.SelectedNode.Tag.ToString());
					GlobalParam.readerFactory.DeleteReader(tvwReaders.SelectedNode.Tag.ToString());
					// The gateway is found in gwArray by its reader id; child nodes are cleared before
					// the gateway itself is removed.
					int gwIndex = 0;
					// Linear search by exact, case-sensitive id; DeleteNodes then acts on that
					// gateway before RemoveGateway drops its slot.
					while(GlobalParam.gwArray[gwIndex].ReaderID != tvwReaders.SelectedNode.Tag.ToString())
						gwIndex++;
					GlobalParam.gwArray[gwIndex].DeleteNodes();
					GlobalParam.gwArray.RemoveGateway(gwIndex);
					GlobalParam.objHashReader.Remove(tvwReaders.SelectedNode.Tag.ToString());
					tvwReaders.SelectedNode.Remove();
					tvwReaders.EndUpdate();
					// Once no reader is left the id counter starts again, so the next add gets
					// READER00001.
					if(tvwReaders.Nodes.Count == 0)
						iReader = 0;
				}
				else
				{
					// Reached when the selected node text lacks "TCP"; DeleteReader only calls
					// here for gateway nodes, so this guards other callers.
					MessageBox.Show("Plese select a gateway");
				}
			}
			catch(Exception ex)
			{
				MessageBox.Show(ex.Message);
			}
		}

		/// <summary>
		/// Shared by File / Delete Reader and the popup's Delete; asks for confirmation, then
		/// removes a plain reader or a 485 node directly and hands gateways to DeleteEMSGateway.
		/// </summary>
		private void DeleteReader(object sender, System.EventArgs e)
		{
			if(tvwReaders.SelectedNode != null)
			{
				// Cancel stops before anything is touched; nothing happens at all when no node is
				// selected.
				if(MessageBox.Show(this,"Sure to delete the reader '" + tvwReaders.SelectedNode.Text.Trim() + "'?","",MessageBoxButtons.OKCancel,MessageBoxIcon.Question) == DialogResult.Cancel) return;
				
				// Non-gateway branch covers 232, 485 and network readers alike; for a 485 node the
				// tree removal also detaches it from its gateway node.
				if(tvwReaders.SelectedNode.Text.IndexOf("TCP") == -1)
				{
					frmReaderWindow FrReader = GlobalParam.getReaderWindowInstance(tvwReaders.SelectedNode.Tag.ToString());
					// The window is disposed rather than closed, unlike the gateway path, and its
					// map entry is removed right after.
					FrReader.Dispose();
					GlobalParam.objHashReaderWindow.Remove(tvwReaders.SelectedNode.Tag);
					// The reader is shut down and deleted in the factory before the local
					// nodeArray and objHashReader records are dropped.
					GlobalParam.readerFactory.ShutdownReader(tvwReaders.SelectedNode.Tag.ToString());
					GlobalParam.readerFactory.DeleteReader(tvwReaders.SelectedNode.Tag.ToString());
					GlobalParam.nodeArray.RemoveNode(tvwReaders.SelectedNode.Tag.ToString());
					GlobalParam.objHashReader.Remove(tvwReaders.SelectedNode.Tag.ToString());
                    tvwReaders.BeginUpdate();
					tvwReaders.SelectedNode.Remove();
					tvwReaders.EndUpdate();
					if(tvwReaders.Nodes.Count == 0)
						iReader = 0;
				}
				else
				{
					// Gateways need their child nodes removed first, which DeleteEMSGateway
					// handles.
					DeleteEMSGateway();
				}
			}
		}

		// File / Exit
		private void mnuExit_Click(object sender, System.EventArgs e)
		{
			// Only local windows, tree and tables are dropped; no factory shutdown or delete is
			// made here, unlike Clear Readerfactory.
			CloseAll();
			GlobalParam.objHashReader.Clear();
			Application.Exit();
		}//mnuExit_Click


		// Option / Delete All
		private void mnuDeleteAll_Click(object sender, System.EventArgs e)
		{
			// CloseAll empties the tree, windows, nodeArray and gwArray but leaves objHashReader,
			// whose keys are still needed below.
			CloseAll();
			// Every id still in objHashReader is shut down and deleted in the factory; with an
			// empty table nothing is sent to the factory.
			IDictionaryEnumerator myEnumerator = GlobalParam.objHashReader.GetEnumerator();
			String s;
			while(myEnumerator.MoveNext())
			{
				s = (String)myEnumerator.Key;
				GlobalParam.readerFactory.ShutdownReader(s);
				GlobalParam.readerFactory.DeleteReader(s);
			}
			// Cleared only after the loop, since clearing first would leave nothing to enumerate.
			GlobalParam.objHashReader.Clear();
		}

		// Create ReaderFactory
		public bool CreateLocalReaderFactory()
		{
			// Creates the factory lazily from the application config, once; later calls return
			// true at once. Every add path, load and refresh call this first and stop when it
			// returns false.
			try
			{
				if(GlobalParam.readerFactory == null)
					GlobalParam.readerFactory = RFIDUtils.GetReaderFactoryUsingAppConfig();
				return true;
			}
			catch(Exception ex)
			{
				// Any creation failure is shown to the user and reported as false, so callers
				// simply return.
				MessageBox.Show(ex.Message);
				return false;
			}
		}//CreateLocalReaderFactory
		
		/// <summary>
		/// New EMS Gateway menu item.
		/// </summary>
		private void mnuEMSGW_Click(object sender, System.EventArgs e)
		{
			AddGateWayFromParam();
		}

		private void mnuEMS485_Click(object sender, System.EventArgs e)
		{
			AddReaderFromParam();
		}

		/// <summary>
		/// Same local teardown as Exit, run when the window closes by other means.
		/// </summary>
		private void frmMain_Closed(object sender, System.EventArgs e)
		{
			CloseAll();
			GlobalParam.objHashReader.Clear();
		}

		/// <summary>
		/// Opens or brings forward the window for the selected node; also wired to the popup's Open
		/// Window item.
		/// </summary>
		private void tvwReaders_DoubleClick(object sender, System.EventArgs e)
		{
			try
			{
				// With nodes present but none selected, SelectedNode is null and the next line
				// throws; the catch shows the message.
				if(tvwReaders.Nodes.Count == 0)
					return;
				// Plain readers and 485 nodes open a reader window, gateways a gateway window.
				if(tvwReaders.SelectedNode.Text.IndexOf("TCP") == -1)
				{
					frmReaderWindow Reader = GlobalParam.getReaderWindowInstance(tvwReaders.SelectedNode.Tag.ToString());
					Reader.ReaderID = tvwReaders.SelectedNode.Tag.ToString();
					Reader.MdiParent = this;
					// Only 485 nodes sit under a gateway, so only they show the gateway label,
					// filled from the parent node's text; other readers hide both labels.
					if(tvwReaders.SelectedNode.Text.IndexOf("485") == -1)
					{
						Reader.lblGateway.Visible = false;
						Reader.lblGWCaption.Visible = false;
					}
					else
						Reader.lblGateway.Text = tvwReaders.SelectedNode.Parent.Text;
					// The window is shown only when the id is tracked in objHashReader; it then
					// receives the live reader object and its record.
					if(GlobalParam.objHashReader.ContainsKey(Reader.ReaderID))
					{
						ReaderNode r = (ReaderNode)GlobalParam.objHashReader[Reader.ReaderID];
						Reader.Reader = r.Reader;
						Reader.readerNode = r;
						Reader.Text = tvwReaders.SelectedNode.Text;
						Reader.Show();
						Reader.Focus();
					    tvwReaders.SelectedNode.ExpandAll();
					}
				}
				else
				{
					// Gateway window gets its own text as the gateway label and the GateWay record
					// from objHashReader.
					frmGWWindow GWReader = GlobalParam.getGWWindowInstance(tvwReaders.SelectedNode.Tag.ToString());
					GWReader.ReaderID = tvwReaders.SelectedNode.Tag.ToString();
					GWReader.MdiParent = this;
					GWReader.lblGateway.Text = tvwReaders.SelectedNode.Text;
					if(GlobalParam.objHashReader.ContainsKey(GWReader.ReaderID))
					{
						GateWay g = (GateWay)GlobalParam.objHashReader[GWReader.ReaderID];
						GWReader.Reader = g.Reader;
						GWReader.readerNode = g;
                        GWReader.Text = tvwReaders.SelectedNode.Text;
						GWReader.Show();
						GWReader.Focus();
					    tvwReaders.SelectedNode.ExpandAll();
					}					
				}
			}
			catch(Exception excep)
			{
				MessageBox.Show(excep.Message);
			}
		}

		/// <summary>
		/// Fills a gateway record from a factory reader: id, a display name built as "Model - Id",
		/// model, vendor and config path, then host IP and port from the config XML.
		/// </summary>
		private void SetReaderParam(GateWay Reader, IRFIDReader rfidReader)
		{
			Reader.Reader = rfidReader;
			Reader.ReaderID = rfidReader.ReaderId;
			Reader.ReaderName = rfidReader.Model + " - " + rfidReader.ReaderId;
			Reader.ConfigXml = rfidReader.ConfigFile;
			Reader.Model = rfidReader.Model;
			Reader.Vendor = rfidReader.Vendor;
			XmlDocument xdoc = new XmlDocument();
			// With no resolver, loading does not fetch external DTDs or entities referenced by the
			// config file.
			xdoc.XmlResolver = null;
			String strCfgFile;
			strCfgFile = rfidReader.ConfigFile;
			xdoc.Load(strCfgFile);
			XmlNode myNode;
			// Both tags are read as InnerXml text; a missing tag gives a null node and the member
			// access throws to the caller.
			myNode = GlobalParam.GetXmlTag(xdoc,"RFIDHostIp");
			Reader.HostIP = myNode.InnerXml;
			myNode = GlobalParam.GetXmlTag(xdoc,"RFIDHostPort");
			Reader.HostPort = myNode.InnerXml;
		}

		/// <summary>
		/// Same as the gateway overload, but the settings read from the config depend on which
		/// substring the built display name contains.
		/// </summary>
		private void SetReaderParam(ReaderNode Reader, IRFIDReader rfidReader)
		{
			Reader.Reader = rfidReader;
			Reader.ReaderID = rfidReader.ReaderId;
			Reader.ReaderName = rfidReader.Model + " - " + rfidReader.ReaderId;
			Reader.ConfigXml = rfidReader.ConfigFile;
			Reader.Model = rfidReader.Model;
			Reader.Vendor = rfidReader.Vendor;
			XmlDocument xdoc = new XmlDocument();
			xdoc.XmlResolver = null;
			String strCfgFile;
			strCfgFile = rfidReader.ConfigFile;
			xdoc.Load(strCfgFile);
			// The name is "Model - Id", e.g. "HF-0405-232-01 - READER00004"; "232" is tested
			// first, so that name takes the COM-port branch.
			if(Reader.ReaderName.IndexOf("232") != -1)
			{
				XmlNode myNode = GlobalParam.GetXmlTag(xdoc,"ComPort");
				Reader.COMPort = myNode.InnerXml;
			}
			else if(Reader.ReaderName.IndexOf("485") != -1)
			{
				// For 485 nodes the config names the owning gateway's id and the node number,
				// which is converted to a 16-bit integer and throws on non-numeric text.
				XmlNode myNode = GlobalParam.GetXmlTag(xdoc,"MuxReaderId");
				Reader.GatewayID = myNode.InnerXml;
				myNode = GlobalParam.GetXmlTag(xdoc,"NodeNo");
				Reader.NodeNumber = Convert.ToInt16(myNode.InnerXml);
			}
			else if(Reader.ReaderName.IndexOf("ALR9780") != -1)
			{				
				// For these models a Communication value of exactly "Ethernet" selects host IP and
				// port; any other value selects the COM port.
				if(GlobalParam.GetXmlTag(xdoc,"Communication").InnerXml =="Ethernet")
				{
					XmlNode myNode = GlobalParam.GetXmlTag(xdoc,"RFIDHostIp");
					Reader.HostIP = myNode.InnerXml;
					myNode = GlobalParam.GetXmlTag(xdoc,"RFIDHostPort");
					Reader.HostPort = myNode.InnerXml;
				}
				else
				{
					XmlNode myNode = GlobalParam.GetXmlTag(xdoc,"ComPort");
					Reader.COMPort = myNode.InnerXml;
				}
			}
			else if(Reader.ReaderName.IndexOf("MP9320") != -1)
			{				
				if(GlobalParam.GetXmlTag(xdoc,"Communication").InnerXml =="Ethernet")
				{
					XmlNode myNode = GlobalParam.GetXmlTag(xdoc,"RFIDHostIp");
					Reader.HostIP = myNode.InnerXml;
					myNode = GlobalParam.GetXmlTag(xdoc,"RFIDHostPort");
					Reader.HostPort = myNode.InnerXml;
				}
				else
				{
					XmlNode myNode = GlobalParam.GetXmlTag(xdoc,"ComPort");
					Reader.COMPort = myNode.InnerXml;
				}
			}
		}

		/// <summary>
		/// Adds a tree node showing ReaderName and tagged with ReaderID; an empty ParentNode adds
		/// it at the top level, otherwise under the matching gateway.
		/// </summary>
		private void AddtoTree(String ReaderName, String ReaderID, String ParentNode)
		{
			tvwReaders.BeginUpdate();
			if(ParentNode == "")
			{
				TreeNode tn;
				// Image 0 marks gateways and image 1 every other reader.
				if(ReaderName.IndexOf("TCP") != -1)
					tn = new TreeNode(ReaderName,0,0);
				else
					tn = new TreeNode(ReaderName,1,1);
				tn.Tag = ReaderID;
				tvwReaders.Nodes.Add(tn);
			}
			else
			{
				TreeNode tn;
				// Only top-level nodes are searched, comparing tags without regard to case; when
				// no gateway matches, nothing is added.
				for(Int32 j=0;j<tvwReaders.Nodes.Count;j++)
				{
					if(tvwReaders.Nodes[j].Tag.ToString().ToUpper() == ParentNode.ToUpper())
					{
						tn = new TreeNode(ReaderName,1,1);
						tn.Tag = ReaderID;
						tvwReaders.Nodes[j].Nodes.Add(tn);
						break;
					} //if
				} // for
			} // if
			tvwReaders.EndUpdate();
		}

		/// <summary>
		/// Tears down all local state: disposes every MDI child, clears the tree, resets the id
		/// counter and empties the window map, nodeArray and gwArray. objHashReader is left for the
		/// caller to handle.
		/// </summary>
		private void CloseAll()
		{
			// A child that fails to dispose is reported and the loop carries on with the rest.
			foreach(Form child in this.MdiChildren)
			{
				try
				{
					if(!child.IsDisposed)
					    child.Dispose();
				}
				catch (Exception ex)
				{ 
					MessageBox.Show(ex.Message);
				}
			}
			tvwReaders.BeginUpdate();
			tvwReaders.Nodes.Clear();
			tvwReaders.EndUpdate();
			// Cleared together with the tree, since the counter is rebuilt from reader ids
			// whenever the tree is rebuilt.
			iReader = 0;

			// Windows were disposed above, so their cached entries are dropped too.
			GlobalParam.objHashReaderWindow.Clear();
			GlobalParam.nodeArray.RemoveAll();
			GlobalParam.gwArray.RemoveAll();
		}

		/// <summary>
		/// Reads every reader id from the factory and adds each one to the records and tree
		/// according to its model.
		/// </summary>
		private void BuildTreeView()
		{
			try
			{
				int iRdrID;
				String strThisReader;
				// Readers are handled in the factory's order, which matters for 485 nodes below.
				String[] strReaders = GlobalParam.readerFactory.GetReaders();
				for(Int32 i=0;i < strReaders.Length; i++)
				{
					// Each reader has its own try, so one failing reader is reported and the rest
					// are still added.
					try
					{
						IRFIDReader myReader = GlobalParam.readerFactory.GetOrCreateReader(strReaders[i]);
						strThisReader = myReader.ReaderId;
						// The last five characters are parsed as the number, e.g. "READER00042"
						// gives 42, and iReader keeps the largest so new ids never collide with
						// existing ones.
						iRdrID = Convert.ToInt16(strThisReader.Substring(strThisReader.Length - 5,5));
						if (iReader < iRdrID)
							iReader = iRdrID;
						// Model text sorts readers: "485" means a gateway node, else "TCP" a
						// gateway, otherwise a standalone reader.
						if(myReader.Model.IndexOf("485") == -1)
						{
							if(myReader.Model.IndexOf("TCP") == -1)
							{
								ReaderNode r = GlobalParam.nodeArray.AddNewNode();
								SetReaderParam(r,myReader);
								AddtoTree(r.ReaderName,r.ReaderID,"");
								if(!GlobalParam.objHashReader.ContainsKey(r.ReaderID))
									GlobalParam.objHashReader.Add(r.ReaderID,r);
							}
							else
							{
								GateWay g = GlobalParam.gwArray.AddGateway();
								SetReaderParam(g,myReader);
								AddtoTree(g.ReaderName,g.ReaderID,"");
								if(!GlobalParam.objHashReader.ContainsKey(g.ReaderID))
									GlobalParam.objHashReader.Add(g.ReaderID,g);
							}
						}
						else if(tvwReaders.Nodes.Count > 0)
						{
							// A 485 node is attached only if its gateway, named by MuxReaderId in
							// its config, is already in gwArray from an earlier entry in the list.
							XmlDocument xdoc = new XmlDocument();
							xdoc.XmlResolver = null;
							String strCfgFile;
							strCfgFile = myReader.ConfigFile;
							xdoc.Load(strCfgFile);
							XmlNode myNode = GlobalParam.GetXmlTag(xdoc,"MuxReaderId");
							for(Int32 j=0;j<GlobalParam.gwArray.Count;j++)
							{
								GateWay g;
								g = GlobalParam.gwArray[j];
								// Gateway ids are compared without regard to case; the node
								// record's Parent is set to the gateway's reader object.
								if(g.ReaderID.ToUpper() == myNode.InnerXml.ToUpper())
								{
									ReaderNode r = GlobalParam.nodeArray.AddNewNode();
									SetReaderParam(r,myReader);
									r.Parent = g.Reader;
									AddtoTree(r.ReaderName,r.ReaderID,myNode.InnerXml);
									if(!GlobalParam.objHashReader.ContainsKey(r.ReaderID))
										GlobalParam.objHashReader.Add(r.ReaderID,r);
									break;
								}
							} // for
						}
						else
						{
							// Shown when a 485 node comes up while the tree is still empty.
							MessageBox.Show("No gateway found!");
						}
					} // try
					catch(Exception ex)
					{
						MessageBox.Show(ex.Message);
					} // catch
				} // for
			} // try
			catch(Exception ex)
			{
				MessageBox.Show(ex.Message);
			}
		}

		/// <summary>
		/// Refresh path: resets the tree and local arrays, makes sure the factory exists, then
		/// rebuilds everything with BuildTreeView. objHashReader is not cleared, so the ContainsKey
		/// checks there keep re-added ids from raising duplicate-key errors.
		/// </summary>
		private void AddReadersFromFactory()
		{
			// The tree, nodeArray and gwArray are emptied before rebuilding, so a refresh holds
			// each of the server's readers once.
			tvwReaders.BeginUpdate();
			tvwReaders.Nodes.Clear();
			tvwReaders.EndUpdate();
			GlobalParam.nodeArray.RemoveAll();
			GlobalParam.gwArray.RemoveAll();
			// If the factory cannot be created, the tree stays empty.
			if(!CreateLocalReaderFactory())
				return;
			stbStatus.Panels[0].Text="Adding Readers and Building Tree...";
			Cursor.Current = Cursors.WaitCursor;
			// The wait cursor and status text are shown only while the tree is built.
			BuildTreeView();
			Cursor.Current = Cursors.Default;
			if(tvwReaders.Nodes.Count > 0)
				MessageBox.Show("Added all the readers successfully!");
			stbStatus.Panels[0].Text="";
		}

		/// <summary>
		/// Adds a 485 node under a gateway: needs at least one gateway, pre-fills the dialog with a
		/// gateway id, then connects the node with the gateway chosen in the dialog.
		/// </summary>
		private void AddReaderFromParam()
		{
			if(!CreateLocalReaderFactory())
				return;
			// An empty gwArray means no node can be attached.
			if(GlobalParam.gwArray.Count == 0)
			{
				MessageBox.Show("Please add a gateway first");
				return;
			}
			// When a reader or node or nothing is selected, the first gateway in the tree is selected
			// instead, so the dialog below is pre-filled with a gateway ID.
			if(tvwReaders.Nodes.Count > 0)
			{
				if(tvwReaders.SelectedNode == null || tvwReaders.SelectedNode.Text.IndexOf("TCP") == -1)
				{
					for(int i = 0; i < tvwReaders.Nodes.Count; i++)
					{
						if(tvwReaders.Nodes[i].Text.IndexOf("TCP") != -1)
						{
							tvwReaders.SelectedNode = tvwReaders.Nodes[i];
							break;
						}
					}
				}
			}
			// Can still fail when gwArray has entries but no top-level node text contains "TCP".
			if(tvwReaders.SelectedNode == null || tvwReaders.SelectedNode.Text.IndexOf("TCP") == -1)
			{
				MessageBox.Show("Please add a gateway first");
				return;
			}
			String strCfgFile = "";
			String strVendor = "EMS";
			String strModel = "HF-0405-485-01";
			// The id is reserved before the dialog so it can be built now; every cancel or failure
			// path below lowers iReader again.
			iReader = iReader + 1;
			// IDs are zero-padded to five digits, e.g. iReader 7 gives "READER00007", the format
			// BuildTreeView parses back.
			String strThisReader = "READER" + iReader.ToString("00000");
			frmNodeParam frmParam = new frmNodeParam();
			// The selected node is a gateway here, so its Tag is the gateway id; the Parent branch
			// covers a selected child node.
			if(tvwReaders.SelectedNode.Parent == null)
				frmParam.txtParamValue1.Text = tvwReaders.SelectedNode.Tag.ToString();
			else
				frmParam.txtParamValue1.Text = tvwReaders.SelectedNode.Parent.Tag.ToString();
			// Cancel gives the reserved number back.
			if(frmParam.ShowDialog(this) != DialogResult.OK)
			{
				iReader = iReader - 1;
				return;
			}
			else
			{
				// Gateway id and node number are read from GlobalParam after the dialog returns
				// OK, not from the dialog's controls.
				String strMuxReader = GlobalParam.TempGateway;
				stbStatus.Panels[0].Text = "Adding Node...";
				Cursor.Current = Cursors.WaitCursor;
				strCfgFile = GlobalParam.xmlFileNodes;
				// The node is created only under the gateway whose id matches exactly; with no
				// match, nothing is added.
				for(Int32 i=0;i<GlobalParam.gwArray.Count;i++)
				{
					GateWay g;
					g = GlobalParam.gwArray[i];
					if(g.ReaderID == strMuxReader)
					{	
						ReaderNode r = GlobalParam.nodeArray.AddNewNode();
						try
						{
							// Connects through the factory with fixed vendor and model, the shared
							// node config file and the gateway id as the last argument.
							r.ConnectReader(GlobalParam.readerFactory,strThisReader,strVendor,strModel,strCfgFile,strMuxReader);
							r.Parent = g.Reader;
							r.NodeNumber = GlobalParam.TempNode;
							AddtoTree(r.ReaderName,r.ReaderID,strMuxReader);
							try
							{	
								if(!GlobalParam.objHashReader.ContainsKey(strThisReader))
									GlobalParam.objHashReader.Add(strThisReader, r);
							}
							catch(Exception ex)
							{
								MessageBox.Show(ex.Message);
							}
						}
						catch(Exception ex)
						{							
							iReader = iReader - 1;
							MessageBox.Show("Falied to connect reader\n\n" + ex.Message);
							// The rollback removes the last nodeArray entry, taken to be the
							// record AddNewNode just created.
							GlobalParam.nodeArray.RemoveAt(GlobalParam.nodeArray.Count - 1);
						}
						break;
					}									
				} // for
				Cursor.Current = Cursors.Default;
				stbStatus.Panels[0].Text="";
			}//if
		}

		/// <summary>
		/// Adds a TCP gateway: reserves an id, shows the gateway dialog, then connects a new
		/// gwArray record and places it at the top level of the tree.
		/// </summary>
		private void AddGateWayFromParam()
		{
			if(!CreateLocalReaderFactory())
				return;
			String strCfgFile = "";
			String strVendor = "EMS";
			String strModel = "GWY-01-TCP-01";
			// E.g. with iReader at 2 the new gateway gets "READER00003".
			iReader = iReader + 1;
			String strThisReader = "READER" + iReader.ToString("00000");
			frmGatewayParam frmParam = new frmGatewayParam();
			if(frmParam.ShowDialog(this) != DialogResult.OK)
			{
				iReader = iReader - 1;
				return;
			}
			else
			{
				stbStatus.Panels[0].Text="Adding Gateway...";
				Cursor.Current = Cursors.WaitCursor;
				// The record is created before connecting, so a failed connect must remove it
				// again below.
				GateWay g = GlobalParam.gwArray.AddGateway();
				strCfgFile = GlobalParam.xmlFileGateWay;
				try
				{
					// A gateway passes its own id as the last argument, where a 485 node passes
					// its gateway's id.
					g.ConnectReader(GlobalParam.readerFactory, strThisReader, strVendor, strModel, strCfgFile,strThisReader);
					g.HostIP = GlobalParam.TempIP;
					g.HostPort = GlobalParam.TempPort;
					AddtoTree(g.ReaderName,g.ReaderID,"");
					stbStatus.Panels[0].Text = "Gateway connected successfully!";
					try
					{	
						if(!GlobalParam.objHashReader.ContainsKey(strThisReader))
							GlobalParam.objHashReader.Add(strThisReader, g);
					}
					catch(Exception ex)
					{
						MessageBox.Show("Falied to connect gateway!\n" + ex.Message);
					}
				}
				catch(Exception ex)
				{					
					iReader = iReader - 1;
					// Undoes the AddGateway above and gives back the reserved number.
					GlobalParam.gwArray.RemoveAt(GlobalParam.gwArray.Count - 1);
					MessageBox.Show("Falied to connect gateway\n\n" + ex.Message);
				}
				Cursor.Current = Cursors.Default;
				stbStatus.Panels[0].Text="";
			}
		}

		private void mnuAddComReader_Click(object sender, System.EventArgs e)
		{
			Add232ReaderFromParam();
		}

		private void mnuEMS232_Click(object sender, System.EventArgs e)
		{			
			Add232ReaderFromParam();
		}

		/// <summary>
		/// Adds a standalone 232 reader at the top level of the tree, connected with the shared 232
		/// config file and the COM port set in the dialog.
		/// </summary>
		private void Add232ReaderFromParam()
		{
			if(!CreateLocalReaderFactory())
				return;
			String strCfgFile = "";
			String strVendor = "EMS";
			String strModel = "HF-0405-232-01";
			iReader = iReader + 1;
			String strThisReader = "READER" + iReader.ToString("00000");
			frm232Param frmParam = new frm232Param();
			if(frmParam.ShowDialog(this) != DialogResult.OK)
			{
				iReader = iReader - 1;
				return;
			}
			else
			{
				stbStatus.Panels[0].Text="Adding Reader...";
				Cursor.Current = Cursors.WaitCursor;
				// Same create, connect, and roll-back-on-failure order as the gateway path, but on
				// nodeArray.
				ReaderNode r = GlobalParam.nodeArray.AddNewNode();
				strCfgFile = GlobalParam.xmlFile232Nodes;
				try
				{
					// An empty final argument: this reader has no gateway.
					r.ConnectReader(GlobalParam.readerFactory, strThisReader, strVendor, strModel, strCfgFile,"");
					r.COMPort = GlobalParam.TempCOM;
					AddtoTree(r.ReaderName,r.ReaderID,"");
					stbStatus.Panels[0].Text = "Reader connected successfully!";
					try
					{	
						if(!GlobalParam.objHashReader.ContainsKey(strThisReader))
							GlobalParam.objHashReader.Add(strThisReader, r);
					}
					catch(Exception ex)
					{
						MessageBox.Show("Falied to connect reader!\n" + ex.Message);
					}
				}
				catch(Exception ex)
				{					
					iReader = iReader - 1;
					GlobalParam.nodeArray.RemoveAt(GlobalParam.nodeArray.Count - 1);
					MessageBox.Show("Falied to connect reader\n\n" + ex.Message);
				}
				Cursor.Current = Cursors.Default;
				stbStatus.Panels[0].Text="";
			}
		}

		/// <summary>
		/// Startup: creates the factory and fills the tree from the readers it already holds; a
		/// failed factory leaves the window empty.
		/// </summary>
		private void frmMain_Load(object sender, System.EventArgs e)
		{
			if(!CreateLocalReaderFactory())
				return;
			Cursor.Current = Cursors.WaitCursor;
			BuildTreeView();
			Cursor.Current = Cursors.Default;
		}

		/// <summary>
		/// Shows the About dialog modally with a fixed tool-window border.
		/// </summary>
		private void mnuAbout_Click(object sender, System.EventArgs e)
		{
			frmAbout myAbout = new frmAbout();
			myAbout.FormBorderStyle = FormBorderStyle.FixedToolWindow;
			myAbout.Text = "About EMS Gateway";
			myAbout.ShowDialog();
			// Closing after ShowDialog returns releases the modal form.
			myAbout.Close();
		}

		/// <summary>
		/// Adds a standalone network-or-serial reader with fixed vendor and model ALR9780, storing
		/// the IP, port and COM port from the dialog; success is confirmed with a message box
		/// rather than the status bar.
		/// </summary>
		private void AddAlienReaderFromParam()
		{
			if(!CreateLocalReaderFactory())
				return;
			String strCfgFile = "";
			String strVendor = "ALIEN";
			String strModel = "ALR9780";
			iReader = iReader + 1;
			String strThisReader = "READER" + iReader.ToString("00000");
			frmAlienParam frmParam = new frmAlienParam();
			if(frmParam.ShowDialog(this) != DialogResult.OK)
			{
				iReader = iReader - 1;
				return;
			}
			else
			{
				stbStatus.Panels[0].Text="Adding Reader...";
				Cursor.Current = Cursors.WaitCursor;
				ReaderNode r = GlobalParam.nodeArray.AddNewNode();
				strCfgFile = GlobalParam.xmlAlienReader;
				try
				{
					r.ConnectReader(GlobalParam.readerFactory, strThisReader, strVendor, strModel, strCfgFile,"");
					r.HostIP = GlobalParam.TempIP;
					r.HostPort = GlobalParam.TempPort;
					r.COMPort = GlobalParam.TempCOM;
					AddtoTree(r.ReaderName,r.ReaderID,"");
					MessageBox.Show("Reader connected successfully!");
					try
					{	
						if(!GlobalParam.objHashReader.ContainsKey(strThisReader))
							GlobalParam.objHashReader.Add(strThisReader, r);
					}
					catch(Exception ex)
					{
						MessageBox.Show("Falied to connect reader!\n" + ex.Message);
					}
				}
				catch(Exception ex)
				{					
					iReader = iReader - 1;
					GlobalParam.nodeArray.RemoveAt(GlobalParam.nodeArray.Count - 1);
					MessageBox.Show("Falied to connect reader\n\n" + ex.Message);
				}
				Cursor.Current = Cursors.Default;
				stbStatus.Panels[0].Text="";
			}
		}


		/// <summary>
		/// Same flow as the ALR9780 path for model MP9320, with its own dialog and config file;
		/// success goes to the status bar.
		/// </summary>
		private void AddSamSysReaderFromParam()
		{
			if(!CreateLocalReaderFactory())
				return;
			String strCfgFile = "";
			String strVendor = "SAMSys";
			String strModel = "MP9320";
			iReader = iReader + 1;
			String strThisReader = "READER" + iReader.ToString("00000");
			frmSAMSysParam frmParam = new frmSAMSysParam();
			if(frmParam.ShowDialog(this) != DialogResult.OK)
			{
				iReader = iReader - 1;
				return;
			}
			else
			{
				stbStatus.Panels[0].Text="Adding Reader...";
				Cursor.Current = Cursors.WaitCursor;
				ReaderNode r = GlobalParam.nodeArray.AddNewNode();
				strCfgFile = GlobalParam.xmlSAMSysReader;
				try
				{
					r.ConnectReader(GlobalParam.readerFactory, strThisReader, strVendor, strModel, strCfgFile,"");
					r.HostIP = GlobalParam.TempIP;
					r.HostPort = GlobalParam.TempPort;
					r.COMPort = GlobalParam.TempCOM;
					AddtoTree(r.ReaderName,r.ReaderID,"");
					stbStatus.Panels[0].Text = "Reader connected successfully!";
					try
					{	
						if(!GlobalParam.objHashReader.ContainsKey(strThisReader))
							GlobalParam.objHashReader.Add(strThisReader, r);
					}
					catch(Exception ex)
					{
						MessageBox.Show("Falied to connect reader!\n" + ex.Message);
					}
				}
				catch(Exception ex)
				{					
					iReader = iReader - 1;
					GlobalParam.nodeArray.RemoveAt(GlobalParam.nodeArray.Count - 1);
					MessageBox.Show("Falied to connect reader\n\n" + ex.Message);
				}
				Cursor.Current = Cursors.Default;
				stbStatus.Panels[0].Text="";
			}
		}

		private void mnuAlien_Click(object sender, System.EventArgs e)
		{	
			AddAlienReaderFromParam();
		}
		
		private void mnuSAMSys_Click(object sender, System.EventArgs e)
		{			
			AddSamSysReaderFromParam();
		}

		/// <summary>
		/// Shows factory details for the selected reader in a modal window titled with its node
		/// text, vendor and model.
		/// </summary>
		private void mnuShowDetail_Click(object sender, System.EventArgs e)
		{
			ReaderInfo readerInfo;
			String readerStatus;
			frmReaderDetails frmDisplay = new frmReaderDetails();
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			try
			{
				// The out parameter chooses the overload: this call fills the ReaderInfo structure
				// used for the title.
				GlobalParam.readerFactory.GetReaderInfo(tvwReaders.SelectedNode.Tag.ToString(),out readerInfo);
				// This overload returns status text, shown as the window body.
				GlobalParam.readerFactory.GetReaderInfo(tvwReaders.SelectedNode.Tag.ToString(),out readerStatus);
				sb.Append(" ");
				sb.Append(tvwReaders.SelectedNode.Text.Trim());
				sb.Append("   Vendor: ");
				sb.Append(readerInfo.VendorName);
				sb.Append("   Model: ");
				sb.Append(readerInfo.ModelName);
				// E.g. " GWY-01-TCP-01 - READER00003   Vendor: V   Model: M" when the factory
				// reports vendor V and model M.
				frmDisplay.Text = sb.ToString();
				frmDisplay.DisplayString=readerStatus;
				frmDisplay.ShowDialog();
			}
			catch(Exception ex)
			{
				MessageBox.Show(this,ex.Message,"",MessageBoxButtons.OK,MessageBoxIcon.Information);
			}
		}

		#endregion

		#endregion

	}
}
