/*
 * Main MDI window of the client. It lists the service's filters in a tree and manages one child
 * frmFilter window for each started session. Starting a filter calls StartFilter, and the returned
 * client ID becomes the key for two hashtables: one maps it to the open form, the other to its
 * filter ID. A client node is also added under the filter's tree node. Closing a child form is the
 * single path that tears a session down: the Closing handler removes the hashtable entries and the
 * tree node, then calls StopFilter on the service. For that reason the menu actions and shutdown
 * close forms rather than calling the service directly. All children share the one service proxy
 * that InitAll creates.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;


using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinTabbedMdi;


using RenriTia.Tools.FilterWSClient.WSFilter;



namespace RenriTia.Tools.FilterWSClient
{
    public class frmMain : System.Windows.Forms.Form
    {
		#region AllComponants
		private System.Windows.Forms.Panel pnlFilterList;
		private Infragistics.Win.UltraWinTree.UltraTree utFiterTree;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.ContextMenu contextMenu1;
		private Infragistics.Win.UltraWinTabbedMdi.UltraTabbedMdiManager ultraTabbedMdiManager1;
		#endregion


		#region PrivateMembers
		/// <summary>
		/// Null until InitAll runs on form load. It is passed by ref to every frmFilter, so all
		/// sessions use this one proxy.
		/// </summary>
		private RFIDFilterServiceService _objFiltrService=null;
		/// <summary>
		/// A key here means that session's form is open and its client node is in the tree. The
		/// context menu and double-click use it to recognise client nodes.
		/// </summary>
		Hashtable _htCltIDFrmRef = new Hashtable();
		/// <summary>
		/// Kept in step with _htCltIDFrmRef. RegisterAll checks its values to skip filters that
		/// already have a session.
		/// </summary>
		Hashtable _htCltIDFltrID = new Hashtable();
		#endregion

		#region Constructor

        public frmMain()
        {
            InitializeComponent();
        }
        #endregion

        #region Dispose
        /// <summary>
        /// Releases the designer component container, which includes the tabbed MDI manager, before
        /// the base form cleanup.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
                if (components != null)
                    components.Dispose();

            base.Dispose(disposing);
        }
		#endregion

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinTree.Override ovrrdfltrTree = new Infragistics.Win.UltraWinTree.Override();
            this.pnlFilterList = new System.Windows.Forms.Panel();
            this.utFiterTree = new Infragistics.Win.UltraWinTree.UltraTree();
            this.contextMenu1 = new System.Windows.Forms.ContextMenu();
            this.ultraTabbedMdiManager1 = new Infragistics.Win.UltraWinTabbedMdi.UltraTabbedMdiManager(this.components);
            this.pnlFilterList.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.utFiterTree)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraTabbedMdiManager1)).BeginInit();
            this.SuspendLayout();
            //
            // pnlFilterList
            //
            this.pnlFilterList.Controls.Add(this.utFiterTree);
            this.pnlFilterList.Dock = System.Windows.Forms.DockStyle.Left;
            this.pnlFilterList.Location = new System.Drawing.Point(0, 0);
            this.pnlFilterList.Name = "pnlFilterList";
            this.pnlFilterList.Size = new System.Drawing.Size(208, 453);
            this.pnlFilterList.TabIndex = 1;
            //
            // utFiterTree
            //
            this.utFiterTree.ContextMenu = this.contextMenu1;
            this.utFiterTree.Dock = System.Windows.Forms.DockStyle.Left;
            this.utFiterTree.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.utFiterTree.HideSelection = false;
            this.utFiterTree.Location = new System.Drawing.Point(0, 0);
            this.utFiterTree.Name = "utFiterTree";
            ovrrdfltrTree.SelectionType = Infragistics.Win.UltraWinTree.SelectType.Single;
            this.utFiterTree.Override = ovrrdfltrTree;
            this.utFiterTree.Size = new System.Drawing.Size(200, 453);
            this.utFiterTree.TabIndex = 0;
            this.utFiterTree.DoubleClick += new System.EventHandler(this.utFiterTree_DoubleClick);
            //
            // contextMenu1
            //
            this.contextMenu1.Popup += new System.EventHandler(this.contextMenu1_Popup);
            //
            // ultraTabbedMdiManager1
            //
            this.ultraTabbedMdiManager1.MdiParent = this;
            //
            // frmMain
            //
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(832, 453);
            this.Controls.Add(this.pnlFilterList);
            this.IsMdiContainer = true;
            this.Name = "frmMain";
            this.Text = "Filter Web Service Client";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.Closing += new System.ComponentModel.CancelEventHandler(this.frmMain_Closing);
            this.Load += new System.EventHandler(this.frmMain_Load);
            this.pnlFilterList.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.utFiterTree)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraTabbedMdiManager1)).EndInit();
            this.ResumeLayout(false);
        }
		#endregion

		#region  MainApplicationEntryPoint
		/// <summary>
		/// Windows Forms needs a single-threaded apartment for its message loop and controls.
		/// </summary>
		[STAThread]
		static void Main() 
		{
			Application.Run(new frmMain());
		}
        #endregion

        #region frmFilterEvents

        /// <summary>
        /// Runs for every frmFilter close, whether the user closes it, StopFilter or RefreshApp
        /// closes it, or the main form shuts down. It clears the child's CheckPollData box first,
        /// then removes the local entries, then stops the session on the service. Exceptions are
        /// swallowed and the close is never cancelled, so a failed cleanup does not keep the window
        /// open.
        /// </summary>
        private void objFrmFilter_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            try
            {
                string str_ClientID = ((frmFilter)sender).ClientID;
                ((frmFilter)sender).CheckPollData.Checked = false;
                CloseFrmFltr(str_ClientID);
                WSUnRegisterFilter(str_ClientID);
                ((frmFilter)sender).Dispose();
            }
            catch (Exception)
            {
            }
        }
		#endregion
		
		#region AllPrivateCustomMethods
        /// <summary>
        /// Rebuilds the tree from scratch and creates a new proxy. Every client node is lost, so
        /// callers must close the open sessions first, as RefreshApp does. If GetFilters throws,
        /// the tree is left with only the root, and the exception reaches the caller.
        /// </summary>
        private void InitAll()
        {
			utFiterTree.Nodes.Clear();
			utFiterTree.Nodes.Add("FiltersRoot", "Filters");
            _objFiltrService = new RFIDFilterServiceService();
            string[] strFltrs = _objFiltrService.GetFilters();
            if (strFltrs != null && strFltrs.Length > 0)
            {
                // Each filter ID is used as both node key and node text. Later code finds filter
                // nodes by key and reads IDs back from Text.
                foreach (string strFltr in strFltrs) utFiterTree.Nodes["FiltersRoot"].Nodes.Add(strFltr,strFltr);
            }
            utFiterTree.ExpandAll();
            // Selecting the root makes the first right-click offer the root menu: Refresh,
            // RegisterAll and UnRegisterAll.
            utFiterTree.Nodes["FiltersRoot"].Selected=true;
		}

        /// <summary>
        /// For a new client ID, it creates the child form, records it in both tables, adds the tree
        /// node and hooks Closing so that closing the form runs cleanup. For a known client ID, it
        /// only shows the existing form again. This branch is what double-click uses.
        /// </summary>
        private void DisplayFrmFltr(String filterID, string clientID )
		{
			frmFilter objfrmFilter; 
            if (!_htCltIDFrmRef.ContainsKey(clientID))
			{
                objfrmFilter = new frmFilter(filterID,clientID,ref _objFiltrService);
                objfrmFilter.MdiParent = this;
				objfrmFilter.Show();
				_htCltIDFrmRef.Add(clientID, objfrmFilter);
                _htCltIDFltrID.Add(clientID, filterID);
                InTreeAddClientNode(filterID, clientID);
                objfrmFilter.Closing += new System.ComponentModel.CancelEventHandler(objFrmFilter_Closing);
			}
			else
			{
                objfrmFilter = (frmFilter)_htCltIDFrmRef[clientID];
				objfrmFilter.Show();
			}

		}

        /// <summary>
        /// Uses the form's own FilterID to locate the parent tree node. An unknown client ID does
        /// nothing, and errors are shown in a message box.
        /// </summary>
        private void CloseFrmFltr(string clientID)
		{
            try
            {
                if (_htCltIDFrmRef.ContainsKey(clientID))
                {
                    frmFilter objFrmFltr = (frmFilter)_htCltIDFrmRef[clientID];
                    string strFltrID = objFrmFltr.FilterID;
                    InTreeRemoveClientNode(strFltrID, clientID);
                    _htCltIDFltrID.Remove(clientID);
                    _htCltIDFrmRef.Remove(clientID);
                }
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message);
            }
		}


		#endregion

		#region WSMethods

		/// <summary>
		/// Each successful call opens a new session on the service. A null or empty client ID means
		/// no form is opened. Service errors appear as a message box and nothing local changes.
		/// </summary>
		private void WSRegisterFilter(string filterID)
		{
            try
            {
                string strclientID = _objFiltrService.StartFilter(filterID);
                if (strclientID != null && !strclientID.Equals(""))DisplayFrmFltr(filterID,strclientID);
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message);
            }
		}

        /// <summary>
        /// Called after the local entries are already removed, so a failure here is only reported
        /// and the session is no longer tracked locally.
        /// </summary>
        private void WSUnRegisterFilter(string clientID)
        {
            try
            {
                _objFiltrService.StopFilter(clientID);
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message);
            }
        }

		#endregion

		#region UltraTreeMethods

        /// <summary>
        /// Throws when nothing is selected. Callers either check SelectedNodes.Count first or run
        /// inside a try.
        /// </summary>
        private string InTreeSelectedNodeText()
        {
			return utFiterTree.SelectedNodes[0].Text;
		}

        /// <summary>
        /// Finds the filter node by key, and the client ID becomes the new node's key and text.
        /// Returns false instead of throwing if the filter node is missing.
        /// </summary>
        private bool InTreeAddClientNode(string ParentNdsFilterID, string clientID)
        {
			try
			{
				utFiterTree.Nodes["FiltersRoot"].Nodes[ParentNdsFilterID].Nodes.Add(clientID,clientID);
                utFiterTree.Refresh();
                utFiterTree.ExpandAll();
				return true;
			}
			catch(Exception)
			{
				return false;				
			}
		}

        /// <summary>
        /// Returns false instead of throwing when the filter node is missing or has no child node
        /// to remove.
        /// </summary>
        private bool InTreeRemoveClientNode(string ParentNdsFilterID, string clientID)
        {
			try
			{
				utFiterTree.Nodes["FiltersRoot"].Nodes[ParentNdsFilterID].Nodes.RemoveAt(0);
                utFiterTree.Refresh();
                utFiterTree.ExpandAll();
				return true;
			}
			catch(Exception)
			{
				return false;
			}
		}
		#endregion

		#region Events

		/// <summary>
		/// Rebuilds the menu from the selection each time it opens. For example, right-clicking
		/// client node "c1" under filter "F1": the root is not selected and c1 has no children, so
		/// "Register" is added first. Then c1 is found in _htCltIDFrmRef, so the menu is cleared
		/// again and only "UnRegister" remains. That second Clear is what keeps client nodes from
		/// showing Register.
		/// </summary>
		private void contextMenu1_Popup(object sender, System.EventArgs e)
		{
			try
			{
                contextMenu1.MenuItems.Clear();
                if (utFiterTree.SelectedNodes.Count >0 && utFiterTree.Nodes["FiltersRoot"].Selected)
                {
                    contextMenu1.MenuItems.Add("Refresh", new System.EventHandler(this.RefreshApp));
                    contextMenu1.MenuItems.Add("RegisterAll", new System.EventHandler(this.RegisterAll));
                    contextMenu1.MenuItems.Add("UnRegisterAll", new System.EventHandler(this.UnRegisterAll));
                }
                if (utFiterTree.SelectedNodes.Count > 0 && !utFiterTree.Nodes["FiltersRoot"].Selected && utFiterTree.SelectedNodes[0].Nodes.Count <=0) contextMenu1.MenuItems.Add("Register", new System.EventHandler(this.StartFilter));
                if (utFiterTree.SelectedNodes.Count > 0 && _htCltIDFrmRef.ContainsKey(InTreeSelectedNodeText().Trim()))
                {
                    contextMenu1.MenuItems.Clear();    
                    contextMenu1.MenuItems.Add("UnRegister", new System.EventHandler(this.StopFilter));
                }
			}
			catch(Exception ex)
			{
                System.Windows.Forms.MessageBox.Show(ex.Message);
			}
		}

		/// <summary>
		/// The selected node is a filter node, so its text is the filter ID to start.
		/// </summary>
		private void StartFilter(object sender, System.EventArgs e)
		{
			string id = InTreeSelectedNodeText();
            WSRegisterFilter(id);
		}

		/// <summary>
		/// Only closes the child form. Its Closing handler removes the local state and calls
		/// StopFilter on the service.
		/// </summary>
		private void StopFilter(object sender, System.EventArgs e)
        {
            string str_ClientID = InTreeSelectedNodeText();
            if (str_ClientID != null && !str_ClientID.Equals(""))
            {
                frmFilter objfrmFilter = (frmFilter)_htCltIDFrmRef[str_ClientID];
                objfrmFilter.Close();
            }
		}

		/// <summary>
		/// Copies the keys into a list before closing anything. Each Close runs the Closing
		/// handler, which removes entries from _htCltIDFrmRef, and changing a Hashtable while
		/// enumerating it throws. After all forms are closed, InitAll reloads the filters.
		/// </summary>
		private void RefreshApp(object sender, System.EventArgs e)
		{
            try
            {
                if (DialogResult.Yes == System.Windows.Forms.MessageBox.Show(this, "Refresh will terminate all the current sessions.\r\n\r\nDo you want to proceed ?", "Filter Service [Caution]", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning))
                {
                    ArrayList arlClientKeys = new ArrayList();
                    IDictionaryEnumerator ide = _htCltIDFrmRef.GetEnumerator();
                    while (ide.MoveNext()) arlClientKeys.Add(ide.Key.ToString());
                    for (int i = 0; i < arlClientKeys.Count; i++) if (_htCltIDFrmRef.ContainsKey(arlClientKeys[i].ToString()))
                        {
                            frmFilter objfrmFilter = (frmFilter)_htCltIDFrmRef[arlClientKeys[i].ToString()];
                            objfrmFilter.Close();
                        }

                    InitAll();
                }
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message);
            }
		}

		/// <summary>
		/// Starts a session for every filter that has none in _htCltIDFltrID. A filter that already
		/// has one is skipped.
		/// </summary>
		private void RegisterAll(object sender, System.EventArgs e)
		{
            try
            {           
			    for ( int i = 0 ; i < utFiterTree.Nodes["FiltersRoot"].Nodes.Count ; i++ )
                {
                    string strNode = utFiterTree.Nodes["FiltersRoot"].Nodes[i].Text.Trim();
                    if (!_htCltIDFltrID.ContainsValue(strNode)) WSRegisterFilter(strNode);
                }
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message);
            }

		}

		/// <summary>
		/// Closes the form of each client node found under filter nodes that have a tracked
		/// session. Each close removes its own tree node and stops the session on the service.
		/// </summary>
		private void UnRegisterAll(object sender, System.EventArgs e)
		{
            try
            {
                for (int i = 0; i < utFiterTree.Nodes["FiltersRoot"].Nodes.Count; i++)
                {
                    string strNode = utFiterTree.Nodes["FiltersRoot"].Nodes[i].Text.Trim();
                    for (int j = 0; j < utFiterTree.Nodes["FiltersRoot"].Nodes[strNode].Nodes.Count; j++)
                        if (_htCltIDFltrID.ContainsValue(strNode))
                        {
                            string strCltID = utFiterTree.Nodes["FiltersRoot"].Nodes[strNode].Nodes[j].Text.Trim();
                            frmFilter objfrmFilter = (frmFilter)_htCltIDFrmRef[strCltID];
                            objfrmFilter.Close();
                        }
                }
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message);
            }
        }

		#endregion

		#region frmEvents
		/// <summary>
		/// Loads the filter list once at startup. A service failure appears as a message box and
		/// leaves only the root node.
		/// </summary>
		private void frmMain_Load(object sender, System.EventArgs e)
		{
            try
            {
                InitAll();
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message);
            }
		}

		/// <summary>
		/// Acts only on nodes whose text is a tracked client ID. Filter nodes and the root are
		/// ignored, and the matching session's form is brought back into view.
		/// </summary>
		private void utFiterTree_DoubleClick(object sender, System.EventArgs e)
		{
            try
            {
                string str_ClientID = InTreeSelectedNodeText().Trim();
                if (_htCltIDFrmRef.ContainsKey(str_ClientID) &&  str_ClientID != null && !str_ClientID.Equals(""))
                {
                    string str_FilterID = (string)_htCltIDFltrID[str_ClientID];
                    DisplayFrmFltr(str_FilterID, str_ClientID);
                }
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message);
            }
		}

		/// <summary>
		/// Closes every child form so that each session's Closing handler stops it on the service.
		/// The values are copied first because each close removes its own entry from the table.
		/// </summary>
		private void frmMain_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
            ArrayList arlFrmFltrs = new ArrayList(_htCltIDFrmRef.Values);
            foreach (frmFilter objFrmFltr in arlFrmFltrs)
            {
                objFrmFltr.Close();
            }
		}
		#endregion
    }
}
