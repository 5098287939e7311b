/*
 * The application entry point and its MDI main window, which lists the readers from a web service
 * proxy in a tree. On load it creates the proxy, stores it in the static rdrService field, and
 * builds a "Readers" root node with one child per reader ID. Double-clicking the root closes every
 * TestCommandWindow tracked in TestCommandWindow.readerFormHash, after the user confirms, and then
 * reloads the tree. Double-clicking a reader opens or reuses that reader's window. Any exception
 * is shown in a message box.
 */
using System;
using Infragistics.Win.UltraWinTabbedMdi;
using RenriTia.Tools.WebServiceClient.localhost;
using System.Windows.Forms;

namespace RenriTia.Tools.WebServiceClient
{
	public class frmMain : System.Windows.Forms.Form
	{
		private System.Windows.Forms.MainMenu mainMenu1;
		private Infragistics.Win.UltraWinTree.UltraTree ultraTree1;
        private UltraTabbedMdiManager ultraTabbedMdiManager1; 
		
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		public frmMain()
		{
			
			InitializeComponent();

		}
		#region component Designer generated code
		[STAThread()]
		static void Main() 
		{
			System.Windows.Forms.Application.Run(new frmMain());
		}

		/// <summary>
		/// Public and static, so one proxy instance is shared across the process. It is set in
		/// frmMain_Load.
		/// </summary>
		public static RFIDReaderServiceService rdrService = null;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if( components != null ) 
					components.Dispose();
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
            this.mainMenu1 = new System.Windows.Forms.MainMenu();
            this.ultraTree1 = new Infragistics.Win.UltraWinTree.UltraTree();
            this.ultraTabbedMdiManager1 = new Infragistics.Win.UltraWinTabbedMdi.UltraTabbedMdiManager(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.ultraTree1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraTabbedMdiManager1)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraTree1
            // 
            this.ultraTree1.Dock = System.Windows.Forms.DockStyle.Left;
            this.ultraTree1.Location = new System.Drawing.Point(0, 0);
            this.ultraTree1.Name = "ultraTree1";
            this.ultraTree1.Size = new System.Drawing.Size(136, 549);
            this.ultraTree1.TabIndex = 0;
            this.ultraTree1.DoubleClick += new System.EventHandler(this.ultraTree1_DoubleClick);
            // 
            // ultraTabbedMdiManager1
            // 
            this.ultraTabbedMdiManager1.MdiParent = this;
            // 
            // frmMain
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(760, 549);
            this.Controls.Add(this.ultraTree1);
            this.IsMdiContainer = true;
            this.Menu = this.mainMenu1;
            this.Name = "frmMain";
            this.Text = "Reader Web Service Demo";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.Load += new System.EventHandler(this.frmMain_Load);
            ((System.ComponentModel.ISupportInitialize)(this.ultraTree1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraTabbedMdiManager1)).EndInit();
            this.ResumeLayout(false);

        }
		#endregion
		#endregion

		private void frmMain_Load(object sender, System.EventArgs e)
		{
			try
			{
				rdrService = new RFIDReaderServiceService();

				fillTree();
				// Looks up the root by the key "Readers", which fillTree gives it.
				ultraTree1.ActiveNode = ultraTree1.Nodes["Readers"];
				ultraTree1.ActiveNode.Expanded = true;
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message);
			}

		}

		private void fillTree()
		{
			// Clearing first keeps repeated refreshes from duplicating nodes.
			ultraTree1.Nodes.Clear();
			Infragistics.Win.UltraWinTree.UltraTreeNode node;

			node = ultraTree1.Nodes.Add("Readers", "Readers");
			string[] readers = rdrService.GetReaders();

			// The reader ID is used as both the node key and the node text.
			foreach (string r in readers)
				node.Nodes.Add(r,r);

		}

		private void ultraTree1_DoubleClick(object sender, System.EventArgs e)
		{
			try
			{
				if (ultraTree1.ActiveNode.Level == 0)
				{
					if (TestCommandWindow.readerFormHash.Count > 0)
					{
						// Answering No leaves the open windows and the tree unchanged.
						if (MessageBox.Show(this,"This action will close all the open windows. Do you still want to continue?","",MessageBoxButtons.YesNo)
							== DialogResult.No) return;

						TestCommandWindow f = null;

						foreach (System.Collections.DictionaryEntry de in TestCommandWindow.readerFormHash)
						{
							f = (TestCommandWindow)de.Value;
							if (f != null)
								f.Close();
						}
						// Empties the shared table once its windows have been closed.
						TestCommandWindow.readerFormHash.Clear();
					}

					fillTree();
				}
				else if (ultraTree1.ActiveNode.Level == 1)
				{
					TestCommandWindow f = null;
					// Uppercased so the same form of the ID is used for both the lookup and the
					// new window's readerID.
					string rdrID = ultraTree1.ActiveNode.Key.ToUpper();
					if (TestCommandWindow.readerFormHash == null || !TestCommandWindow.readerFormHash.ContainsKey(rdrID))
					{
						f = TestCommandWindow.getContinuousRead(rdrID);
						f.readerID = rdrID.ToUpper();
						f.MdiParent = this;
						f.Show();


					}
					else
						f = (TestCommandWindow)TestCommandWindow.readerFormHash[rdrID];

					// Runs in both branches, so a new or reused window comes to the front.
					f.BringToFront();
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message);
			}
		}
	}
}
