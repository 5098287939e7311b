/*
 * Drives one filter of an RFID filter web service through a proxy passed in by its creator. It
 * shows whether the filter is active, lists the filter's attached readers, shows the filter's
 * details, and polls tag data on a background thread. Loading the window ticks Poll Data, which
 * starts that thread, and then fills the details and status panes. On every pass the thread reads
 * the tag count and timeout from the two spin boxes on the UI thread. It then calls PollTagData
 * with the client ID and appends a formatted report of each returned tag to the right-hand pane,
 * reading any XML tag data with XPath. Unticking Poll Data aborts the thread, and WSPollData
 * unticks it itself when a pass fails.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using System.Threading;

using System.IO;

using System.Text;
using System.Xml;

using System.Xml.XPath;
using Infragistics.Win.UltraWinTree;

namespace RenriTia.Tools.FilterWSClient{
    public class frmFilter : System.Windows.Forms.Form{
        #region [Private Members]
        /// <summary>
        /// Starts at 4 and is overwritten from the Tags spin box on every poll pass before the
        /// request is built; it is also printed as the "of N" in each tag header.
        /// </summary>
        private int NO_OF_TAG	= 4;
        /// <summary>
        /// Overwritten on every pass from the Time(ms) spin box, which the designer limits to
        /// 1000–5000, and sent as the request's timeOut; the pause between passes is the fixed
        /// sleep in WSPollData, not this value.
        /// </summary>
        private int TIMEOUT		= 1000;
        /// <summary>
        /// Used by every web call in the window; RefreshFilterStatus skips its call when this is
        /// null, while the other calls rely on their catch blocks.
        /// </summary>
        private RenriTia.Tools.FilterWSClient.WSFilter.RFIDFilterServiceService _objFiltrService;

        /// <summary>
        /// Selects the filter for the status, info and reader calls; the client ID is what
        /// PollTagData receives, and both appear in the window title.
        /// </summary>
        private string _filterID;
        private string _clientID;

        /// <summary>
        /// A new thread is created each time Poll Data is ticked and is aborted when it is
        /// unticked; it is a foreground thread because IsBackground is left unset.
        /// </summary>
        private Thread _tPollData;

        /// <summary>
        /// Reset to 0 on each pass and incremented for every slot in the tags array, null slots
        /// included, so a tag's number is its array position.
        /// </summary>
        private int _tagCounter = 0; 
        #endregion

        // Public Properties.
        public string FilterID {get{return _filterID;}}
        public string ClientID {get{return _clientID;}}
        
        /// <summary>
        /// Lets the owner tick or untick polling from outside; the setter only replaces this field
        /// and does not add a control to the layout.
        /// </summary>
        public CheckBox CheckPollData
        {
            get{return chkbPollData;}
            set{chkbPollData = value;}
        }
        
        /// <summary>
        /// Counts passes for the lifetime of the window and is not reset when polling is restarted
        /// or the pane is cleared, so numbering carries on.
        /// </summary>
        private long _pollCount = 0;
        
        /// <summary>
        /// Builds the controls and stores the IDs and the proxy; no service call is made until
        /// Load.
        /// </summary>
        public frmFilter(string FilterID,string clientID, ref RenriTia.Tools.FilterWSClient.WSFilter.RFIDFilterServiceService Obj)
        {
            InitializeComponent();

            _filterID       = FilterID;
            _clientID       = clientID;
            _objFiltrService = Obj;
        }

        //----------------------------------------------------
        // Protected Methods
        //----------------------------------------------------
        #region [Protected Methods]
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if(components != null)
                    components.Dispose();
            }
            base.Dispose( disposing );
        }
        #endregion

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private System.ComponentModel.IContainer components;

        private System.Windows.Forms.Panel pnlCmnCmdsFilter;
        private System.Windows.Forms.Button btnGetAttachedReader;
        private System.Windows.Forms.Button btnGetFilterInfo;
        private System.Windows.Forms.CheckBox chkbPollData;
        private System.Windows.Forms.RichTextBox richTbResponse;
        private System.Windows.Forms.GroupBox gbComands;
        private System.Windows.Forms.GroupBox gbStatus;
        private System.Windows.Forms.TextBox txtFilterStatus;
        private System.Windows.Forms.GroupBox gbResponse;
        private System.Windows.Forms.GroupBox gbPollData;
        private System.Windows.Forms.Label lblTags;
        private System.Windows.Forms.Label lblTimes;
        private System.Windows.Forms.NumericUpDown nmTag;
        private System.Windows.Forms.NumericUpDown nmTime;
        private System.Windows.Forms.GroupBox gbDataResponse;
        private System.Windows.Forms.Button btnClearDataResponse;
        private System.Windows.Forms.ImageList imgEnblDsbl;
        private System.Windows.Forms.Button btnRefresh;
        private RichTextBox rchtbResponse;

        /// <summary>
        /// Lays out a left panel, with commands docked at the top and the command response filling
        /// the rest, and a right-hand Poll Data Response group. It also wires the Load,
        /// CheckedChanged and click handlers, so ticking the box in code starts polling.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.pnlCmnCmdsFilter = new System.Windows.Forms.Panel();
            this.gbResponse = new System.Windows.Forms.GroupBox();
            this.rchtbResponse = new System.Windows.Forms.RichTextBox();
            this.gbComands = new System.Windows.Forms.GroupBox();
            this.gbPollData = new System.Windows.Forms.GroupBox();
            this.lblTimes = new System.Windows.Forms.Label();
            this.nmTime = new System.Windows.Forms.NumericUpDown();
            this.lblTags = new System.Windows.Forms.Label();
            this.nmTag = new System.Windows.Forms.NumericUpDown();
            this.chkbPollData = new System.Windows.Forms.CheckBox();
            this.gbStatus = new System.Windows.Forms.GroupBox();
            this.btnRefresh = new System.Windows.Forms.Button();
            this.txtFilterStatus = new System.Windows.Forms.TextBox();
            this.btnGetAttachedReader = new System.Windows.Forms.Button();
            this.btnGetFilterInfo = new System.Windows.Forms.Button();
            this.richTbResponse = new System.Windows.Forms.RichTextBox();
            this.gbDataResponse = new System.Windows.Forms.GroupBox();
            this.btnClearDataResponse = new System.Windows.Forms.Button();
            this.imgEnblDsbl = new System.Windows.Forms.ImageList(this.components);
            this.pnlCmnCmdsFilter.SuspendLayout();
            this.gbResponse.SuspendLayout();
            this.gbComands.SuspendLayout();
            this.gbPollData.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nmTime)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.nmTag)).BeginInit();
            this.gbStatus.SuspendLayout();
            this.gbDataResponse.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlCmnCmdsFilter
            // 
            this.pnlCmnCmdsFilter.Controls.Add(this.gbResponse);
            this.pnlCmnCmdsFilter.Controls.Add(this.gbComands);
            this.pnlCmnCmdsFilter.Dock = System.Windows.Forms.DockStyle.Left;
            this.pnlCmnCmdsFilter.Location = new System.Drawing.Point(0, 0);
            this.pnlCmnCmdsFilter.Name = "pnlCmnCmdsFilter";
            this.pnlCmnCmdsFilter.Size = new System.Drawing.Size(272, 461);
            this.pnlCmnCmdsFilter.TabIndex = 4;
            // 
            // gbResponse
            // 
            this.gbResponse.Controls.Add(this.rchtbResponse);
            this.gbResponse.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gbResponse.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.gbResponse.Location = new System.Drawing.Point(0, 336);
            this.gbResponse.Name = "gbResponse";
            this.gbResponse.Size = new System.Drawing.Size(272, 125);
            this.gbResponse.TabIndex = 18;
            this.gbResponse.TabStop = false;
            this.gbResponse.Text = "Command Response";
            // 
            // rchtbResponse
            // 
            this.rchtbResponse.BackColor = System.Drawing.SystemColors.Info;
            this.rchtbResponse.Dock = System.Windows.Forms.DockStyle.Fill;
            this.rchtbResponse.Location = new System.Drawing.Point(3, 18);
            this.rchtbResponse.Name = "rchtbResponse";
            this.rchtbResponse.ReadOnly = true;
            this.rchtbResponse.Size = new System.Drawing.Size(266, 104);
            this.rchtbResponse.TabIndex = 0;
            this.rchtbResponse.Text = "";
            // 
            // gbComands
            // 
            this.gbComands.Controls.Add(this.gbPollData);
            this.gbComands.Controls.Add(this.gbStatus);
            this.gbComands.Controls.Add(this.btnGetAttachedReader);
            this.gbComands.Controls.Add(this.btnGetFilterInfo);
            this.gbComands.Dock = System.Windows.Forms.DockStyle.Top;
            this.gbComands.Location = new System.Drawing.Point(0, 0);
            this.gbComands.Name = "gbComands";
            this.gbComands.Size = new System.Drawing.Size(272, 336);
            this.gbComands.TabIndex = 17;
            this.gbComands.TabStop = false;
            // 
            // gbPollData
            // 
            this.gbPollData.Controls.Add(this.lblTimes);
            this.gbPollData.Controls.Add(this.nmTime);
            this.gbPollData.Controls.Add(this.lblTags);
            this.gbPollData.Controls.Add(this.nmTag);
            this.gbPollData.Controls.Add(this.chkbPollData);
            this.gbPollData.Location = new System.Drawing.Point(8, 112);
            this.gbPollData.Name = "gbPollData";
            this.gbPollData.Size = new System.Drawing.Size(248, 104);
            this.gbPollData.TabIndex = 18;
            this.gbPollData.TabStop = false;
            this.gbPollData.Text = "PollData";
            // 
            // lblTimes
            // 
            this.lblTimes.Location = new System.Drawing.Point(120, 31);
            this.lblTimes.Name = "lblTimes";
            this.lblTimes.Size = new System.Drawing.Size(62, 23);
            this.lblTimes.TabIndex = 20;
            this.lblTimes.Text = "Time(ms)";
            // 
            // nmTime
            // 
            this.nmTime.Location = new System.Drawing.Point(185, 31);
            this.nmTime.Maximum = new decimal(new int[] {
            5000,
            0,
            0,
            0});
            this.nmTime.Minimum = new decimal(new int[] {
            1000,
            0,
            0,
            0});
            this.nmTime.Name = "nmTime";
            this.nmTime.Size = new System.Drawing.Size(48, 20);
            this.nmTime.TabIndex = 19;
            this.nmTime.Value = new decimal(new int[] {
            1000,
            0,
            0,
            0});
            // 
            // lblTags
            // 
            this.lblTags.Location = new System.Drawing.Point(8, 31);
            this.lblTags.Name = "lblTags";
            this.lblTags.Size = new System.Drawing.Size(40, 23);
            this.lblTags.TabIndex = 18;
            this.lblTags.Text = "Tags";
            // 
            // nmTag
            // 
            this.nmTag.Location = new System.Drawing.Point(48, 31);
            this.nmTag.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nmTag.Name = "nmTag";
            this.nmTag.Size = new System.Drawing.Size(44, 20);
            this.nmTag.TabIndex = 17;
            this.nmTag.Value = new decimal(new int[] {
            4,
            0,
            0,
            0});
            // 
            // chkbPollData
            // 
            this.chkbPollData.BackColor = System.Drawing.SystemColors.Control;
            this.chkbPollData.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.chkbPollData.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.chkbPollData.Location = new System.Drawing.Point(56, 68);
            this.chkbPollData.Name = "chkbPollData";
            this.chkbPollData.Size = new System.Drawing.Size(176, 24);
            this.chkbPollData.TabIndex = 16;
            this.chkbPollData.Text = "  PollData";
            this.chkbPollData.CheckedChanged += new System.EventHandler(this.chkbPollData_CheckedChanged);
            // 
            // gbStatus
            // 
            this.gbStatus.Controls.Add(this.btnRefresh);
            this.gbStatus.Controls.Add(this.txtFilterStatus);
            this.gbStatus.Location = new System.Drawing.Point(8, 16);
            this.gbStatus.Name = "gbStatus";
            this.gbStatus.Size = new System.Drawing.Size(248, 80);
            this.gbStatus.TabIndex = 17;
            this.gbStatus.TabStop = false;
            this.gbStatus.Text = "Status";
            // 
            // btnRefresh
            // 
            this.btnRefresh.Location = new System.Drawing.Point(152, 29);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(80, 32);
            this.btnRefresh.TabIndex = 19;
            this.btnRefresh.Text = "Refresh";
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // txtFilterStatus
            // 
            this.txtFilterStatus.BackColor = System.Drawing.Color.White;
            this.txtFilterStatus.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(64)))), ((int)(((byte)(0)))));
            this.txtFilterStatus.Location = new System.Drawing.Point(16, 32);
            this.txtFilterStatus.Multiline = true;
            this.txtFilterStatus.Name = "txtFilterStatus";
            this.txtFilterStatus.ReadOnly = true;
            this.txtFilterStatus.Size = new System.Drawing.Size(128, 24);
            this.txtFilterStatus.TabIndex = 18;
            this.txtFilterStatus.Text = "";
            this.txtFilterStatus.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // btnGetAttachedReader
            // 
            this.btnGetAttachedReader.Font = new System.Drawing.Font("Microsoft Sans Serif", 11.25F);
            this.btnGetAttachedReader.Location = new System.Drawing.Point(8, 232);
            this.btnGetAttachedReader.Name = "btnGetAttachedReader";
            this.btnGetAttachedReader.Size = new System.Drawing.Size(248, 40);
            this.btnGetAttachedReader.TabIndex = 14;
            this.btnGetAttachedReader.Text = "Get Attached Reader";
            this.btnGetAttachedReader.Click += new System.EventHandler(this.btnGetAttachedReader_Click);
            // 
            // btnGetFilterInfo
            // 
            this.btnGetFilterInfo.Font = new System.Drawing.Font("Microsoft Sans Serif", 11.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnGetFilterInfo.Location = new System.Drawing.Point(8, 280);
            this.btnGetFilterInfo.Name = "btnGetFilterInfo";
            this.btnGetFilterInfo.Size = new System.Drawing.Size(248, 40);
            this.btnGetFilterInfo.TabIndex = 13;
            this.btnGetFilterInfo.Text = "Get Filter Info";
            this.btnGetFilterInfo.Click += new System.EventHandler(this.btnGetFilterInfo_Click);
            // 
            // richTbResponse
            // 
            this.richTbResponse.BackColor = System.Drawing.Color.White;
            this.richTbResponse.Dock = System.Windows.Forms.DockStyle.Fill;
            this.richTbResponse.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.richTbResponse.ForeColor = System.Drawing.Color.Green;
            this.richTbResponse.Location = new System.Drawing.Point(3, 41);
            this.richTbResponse.Name = "richTbResponse";
            this.richTbResponse.ReadOnly = true;
            this.richTbResponse.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical;
            this.richTbResponse.Size = new System.Drawing.Size(346, 417);
            this.richTbResponse.TabIndex = 5;
            this.richTbResponse.Text = "";
            // 
            // gbDataResponse
            // 
            this.gbDataResponse.Controls.Add(this.richTbResponse);
            this.gbDataResponse.Controls.Add(this.btnClearDataResponse);
            this.gbDataResponse.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gbDataResponse.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.gbDataResponse.Location = new System.Drawing.Point(272, 0);
            this.gbDataResponse.Name = "gbDataResponse";
            this.gbDataResponse.Size = new System.Drawing.Size(352, 461);
            this.gbDataResponse.TabIndex = 6;
            this.gbDataResponse.TabStop = false;
            this.gbDataResponse.Text = "Poll Data Response";
            // 
            // btnClearDataResponse
            // 
            this.btnClearDataResponse.Dock = System.Windows.Forms.DockStyle.Top;
            this.btnClearDataResponse.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
            this.btnClearDataResponse.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnClearDataResponse.Location = new System.Drawing.Point(3, 17);
            this.btnClearDataResponse.Name = "btnClearDataResponse";
            this.btnClearDataResponse.Size = new System.Drawing.Size(346, 24);
            this.btnClearDataResponse.TabIndex = 6;
            this.btnClearDataResponse.Text = "Clear Response";
            this.btnClearDataResponse.Click += new System.EventHandler(this.btnClearDataResponse_Click);
            // 
            // imgEnblDsbl
            // 
            this.imgEnblDsbl.ImageSize = new System.Drawing.Size(16, 16);
            this.imgEnblDsbl.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // frmFilter
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(624, 461);
            this.ControlBox = false;
            this.Controls.Add(this.gbDataResponse);
            this.Controls.Add(this.pnlCmnCmdsFilter);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Name = "frmFilter";
            this.ShowInTaskbar = false;
            this.Text = "frmFilter";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.Load += new System.EventHandler(this.frmFilter_Load);
            this.pnlCmnCmdsFilter.ResumeLayout(false);
            this.gbResponse.ResumeLayout(false);
            this.gbComands.ResumeLayout(false);
            this.gbPollData.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.nmTime)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.nmTag)).EndInit();
            this.gbStatus.ResumeLayout(false);
            this.gbDataResponse.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        //-------------------------------------------------------
        // Private Methods
        //-------------------------------------------------------
        #region [Private Methods]
        private void RefreshFilterStatus()
        {
            try
            {
                // A missing proxy leaves the status box as it was; failures are shown in a modal
                // box, and when called from the poll thread's Invoke the poll waits until it is
                // dismissed.
                if (_objFiltrService != null)
                {   // Change the color of status edit box depending on the filter state.
                    if (_objFiltrService.GetFilterStatus(_filterID))
                    {
                        txtFilterStatus.ForeColor   = Color.Green;
                        txtFilterStatus.Text        = "Active";
                    }
                    else
                    {
                        txtFilterStatus.ForeColor   = Color.Red;
                        txtFilterStatus.Text        = "Inactive";
                    }
                }
            }
            catch( Exception ex )
            {
                MessageBox.Show(ex.Message );
            }
        }
        #endregion
        
        //-------------------------------------------------------
        // WS Methods
        //-------------------------------------------------------
        #region [Private WebService Methods]
        private String[] WSGetAttachedReader()
        {
            try
            {
                // Returns the reader names, or null after showing the error; the caller treats
                // null the same as an empty list.
                return _objFiltrService.GetAttachedReaders(_filterID);
            }
            catch( Exception ex )
            {
                MessageBox.Show(ex.Message);
                return null;
            }
        }

        private RenriTia.Tools.FilterWSClient.WSFilter.GetFilterInfoOutputParameter WSGetFilterInfo()
        {
            try
            {
                // Same pattern as WSGetAttachedReader: returns the filter details, or null after
                // showing the error.
                return _objFiltrService.GetFilterInfo( _filterID );
            }
            catch( Exception ex )
            {
                MessageBox.Show(ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Runs on the poll thread until it is aborted. Each pass refreshes the status, then prints
        /// a header with the poll count and local time, then prints every returned tag. Any other
        /// exception than the abort ends polling too; the window then says why and clears Poll Data.
        /// </summary>
        private void WSPollData()
        {
            try
            {
                // Keep polling until the thread forcefully aborts.
                while(true)
                {
                    // Leaves the loop if an abort has been requested but has not yet been raised
                    // on this thread.
                    if (_tPollData.ThreadState == System.Threading.ThreadState.AbortRequested)
                        break;

                    // The window's controls are written on its own thread; only the poll waits here.
                    Invoke((MethodInvoker)delegate {
                    RefreshFilterStatus();

                    // Remove the data response text if the response length is more than 10000
                    if(richTbResponse.Text.Length > 10000)
                        richTbResponse.Text	= "";

                    // The spin boxes are read on the UI thread, and the copied values are used for
                    // the request after Invoke returns.
                    NO_OF_TAG	        = (int)nmTag.Value;
                    TIMEOUT		        = (int)nmTime.Value;

                    ++_pollCount;

                    richTbResponse.Text += "______________________________________________________________";
                    richTbResponse.Text += "\r\n";
                    richTbResponse.ForeColor = Color.Red;
                    richTbResponse.Text += "POLL COUNT #[" + _pollCount.ToString() + "]";
                    richTbResponse.ForeColor = Color.Green;
                    richTbResponse.Text	+= "\r\n";
                    richTbResponse.Text	+= "- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -";
                    richTbResponse.Text	+= "\r\n";

                    richTbResponse.Text += "DATE [mm/dd/yy] : "+DateTime.Now.Month.ToString()+"/"+DateTime.Now.Day.ToString()+"/"+DateTime.Now.Year.ToString();
                    // Fields are not zero-padded, so 9 h 5 min 3 s 42 ms prints as 9:5:3:42.
                    richTbResponse.Text += "   Time : "+DateTime.Now.Hour.ToString()+":"+DateTime.Now.Minute.ToString()+":"+DateTime.Now.Second.ToString()+":"+DateTime.Now.Millisecond.ToString();
                    });

                    RenriTia.Tools.FilterWSClient.WSFilter.PollTagDataInputParameters inPollTag = new RenriTia.Tools.FilterWSClient.WSFilter.PollTagDataInputParameters();
                    inPollTag.noOfTag   = NO_OF_TAG;
                    inPollTag.timeOut   = TIMEOUT;

                    // This blocking call runs on the poll thread, so the window stays responsive
                    // while the service waits up to the sent timeout.
                    RenriTia.Tools.FilterWSClient.WSFilter.TagOutParameters outTags = _objFiltrService.PollTagData(_clientID,inPollTag);
                    // A null tags array makes the foreach throw, and the catch below then ends
                    // polling with its message.
                    RenriTia.Tools.FilterWSClient.WSFilter.RFIDWSTag[] tags         = outTags.tags;
                    Invoke((MethodInvoker)delegate {
 
                    _tagCounter     = 0;

                    foreach (RenriTia.Tools.FilterWSClient.WSFilter.RFIDWSTag tag in tags)
                    {
                        ++_tagCounter;

                        if (tag != null)
                        {
                            richTbResponse.Text += "\r\n";

                            richTbResponse.Text	+= "\r\n";
                            // Shows position against the requested count, for example "[Tag 2 of
                            // 4]", even when the server returns fewer slots.
                            richTbResponse.Text	+= "[Tag " + _tagCounter.ToString() + " of "+NO_OF_TAG+"]";			
                            richTbResponse.Text	+= "- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -";
                            richTbResponse.Text	+= "\r\n";

                            // Each text field is printed only when it is neither null nor empty,
                            // so absent fields leave no line.
                            if (tag.filterId != null && tag.filterId.Length > 0)
                            {
                                richTbResponse.Text	+= "\tFilter ID : " + tag.filterId + "\r\n";
                            }

                            if (tag.eventType != null && tag.eventType.Length > 0)
                            {
                                richTbResponse.Text	+= "\tEvent : " + tag.eventType + "\r\n\r\n";
                            }

                            richTbResponse.Text	+= "\tTag Serial No. : \r\n";

                            if (tag.EPCTagSN_URN != null && tag.EPCTagSN_URN.Length > 0)
                            {
                                richTbResponse.Text	+= "\t\t" + tag.EPCTagSN_URN + "\r\n";
                            }

                            if (tag.tagSerialNo != null && tag.tagSerialNo.Length > 0)
                            {
                                richTbResponse.Text	+= "\t\t" + tag.tagSerialNo + "\r\n\r\n";
                            }

                            if (tag.vendorName != null && tag.vendorName.Length > 0)
                            {
                                richTbResponse.Text	+= "\tVendor Name : " + tag.vendorName+ "\r\n";
                            }

                            if (tag.tagName != null && tag.tagName.Length > 0)
                            {
                                richTbResponse.Text	+= "\tTag Name : " + tag.tagName + "\r\n";
                            }

                            if (tag.description != null && tag.description.Length > 0)
                            {
                                richTbResponse.Text	+= "\tTag Description : " + tag.description + "\r\n";
                            }
					
                        }

                        // Tag contains selected specified non-default number of data bytes.
                        if (tag != null && tag.tagData != null && tag.tagData.Length > 0)
                        {
                            // Bytes are printed as decimal numbers, each after a tab, all on one
                            // line; the size shown is the server's tagDataSizeInBytes field, not
                            // the array length.
                            richTbResponse.Text	+= "\t";
                            richTbResponse.Text	+= "- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -";
                            richTbResponse.Text	+= "\r\n";
                            richTbResponse.Text	+= "\tTAG DATA BYTES [SIZE =" + tag.tagDataSizeInBytes.ToString( ) + "] : -";
                            richTbResponse.Text	+= "\r\n";

                            foreach ( byte value in tag.tagData )
                            {
                                richTbResponse.Text	+= "\t" + value.ToString();
                            }
                        }

                        // Tag contains selected specified Xml data format
                        if (tag != null && tag.tagDataXml != null && !tag.tagDataXml.Equals(string.Empty))
                        {
                            richTbResponse.Text	+= "\r\n";

                            richTbResponse.Text	+= "\t";
                            richTbResponse.Text	+= "- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -";
                            richTbResponse.Text	+= "\r\n";

                            richTbResponse.Text	+= "\tTAG DATA: -";
                            richTbResponse.Text	+= "\r\n";

                            // The XML text is turned into bytes with ASCII, so any non-ASCII
                            // character becomes '?' before parsing.
                            MemoryStream memStream  = new MemoryStream( Encoding.ASCII.GetBytes( tag.tagDataXml ) );
                            StreamReader sReader    = new StreamReader( memStream ); 

                            // check if can seek...
                            if (sReader.BaseStream.CanSeek)
                                sReader.BaseStream.Seek(0, SeekOrigin.Begin);

                            XmlTextReader docReader = new XmlTextReader( sReader );
                            // With no resolver, external DTDs and entities referenced by the XML
                            // are not fetched.
                            docReader.XmlResolver   = null;
                            
                            XPathDocument XPDoc     = new XPathDocument( docReader, XmlSpace.Preserve );
                            XPathNavigator XPNav    = XPDoc.CreateNavigator( );

                            // Only DataElement nodes at exactly this path are listed; XML of any
                            // other shape prints the TAG DATA header with no fields under it.
                            string xPath            = "/RFIDXFormData/TagDataTemplate/DataElements/DataElement";                               
                            XPathNodeIterator XPNodeIter= XPNav.Select ( xPath );

                            while( XPNodeIter.MoveNext( ) )
                            {
                                string dataField    = XPNodeIter.Current.GetAttribute( "FieldName"		, "" );
                                string value        = XPNodeIter.Current.GetAttribute( "FieldValue"		, "" );
                                string dataType     = XPNodeIter.Current.GetAttribute( "FieldDataType"	, "" );

                                // Each match prints one line, for example "Weight [ int ] : 12"; a
                                // missing attribute comes back as an empty string.
                                richTbResponse.Text	+= "\t\t" + dataField + " [ " + dataType + " ] : " + value + "\r\n";
                            }
                        }

                        // Written for every slot, so a null tag shows up as a separator alone.
                        richTbResponse.Text	+= "- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -";
                        richTbResponse.Text	+= "\r\n";
                    }

                    richTbResponse.Text	+= "\r\n";
                    richTbResponse.Text	+= "\r\n";
                    });

                    // A fixed seven-second pause between passes; an abort during the sleep ends
                    // the thread through the catch below.
                    Thread.Sleep(7000);    //delay for some milisecond
                }
            }
            catch ( Exception ex )
            {
                // The abort raised by unticking is ignored because the box is already clear. Other
                // errors are posted with BeginInvoke so the ending thread does not wait on the UI.
                // Clearing the box fires CheckedChanged, which runs its stop branch.
                if (!(ex is ThreadAbortException) && IsHandleCreated && !IsDisposed)
                    BeginInvoke((MethodInvoker)delegate {
                        richTbResponse.Text += "\r\nPolling stopped: " + ex.Message + "\r\n";
                        chkbPollData.Checked = false;
                    });
            }
        }

        #endregion

        //-------------------------------------------------------
        // Evnets
        //-------------------------------------------------------
        #region [Events]
        private void frmFilter_Load(object sender, System.EventArgs e)
        {
            // For example, filter F1 and client C7 give the title "F1 @ C7".
            this.Text		= _filterID + " @ " + _clientID;
            // This starts the poll thread through CheckedChanged before the details and status
            // requests run; the thread's first Invoke waits until Load has returned, because the
            // UI thread is busy until then.
            chkbPollData.Checked	= true;
            // Reuses the click handler so the command response pane opens with the filter details.
            btnGetFilterInfo_Click( this, new EventArgs() );
            RefreshFilterStatus();
        }

        private void btnGetAttachedReader_Click(object sender, System.EventArgs e)
        {
            try
            {
                String[] readerLst  = WSGetAttachedReader();
                
                // A null result, meaning an error was already shown, or an empty list leaves the
                // pane unchanged.
                if(readerLst != null && readerLst.Length > 0)
                {
                    rchtbResponse.Text  += "\r\n";
                    // The assignment replaces the earlier pane contents with the header, for
                    // example "Attached Readers [Total = 2]: -", followed by one name per line.
                    rchtbResponse.Text  = string.Format("Attached Readers [Total = {0}]: -",readerLst.Length);
                    foreach(string reader in readerLst)
                    {
                        rchtbResponse.Text  += "\r\n";
                        rchtbResponse.Text  += reader + "\r\n";
                    }
                }
            }
            catch( Exception ex )
            {
                MessageBox.Show(ex.Message);
            }
        }

        private void btnGetFilterInfo_Click(object sender, System.EventArgs e)
        {
            try
            {
                RenriTia.Tools.FilterWSClient.WSFilter.GetFilterInfoOutputParameter		psFTInfo =  WSGetFilterInfo();
            
                if( psFTInfo != null )
                {
                    rchtbResponse.Text	+= "\r\n";
                    // Clears the pane so it holds only this filter's details.
                    rchtbResponse.Text	 = "";
                    rchtbResponse.Text	+= "FilterID: " + psFTInfo.filterId + "\r\n";
                    
                    rchtbResponse.Text	+= "\r\n";
                    rchtbResponse.Text	+= "Filter Name: " + psFTInfo.filterName + "\r\n";
                    
                    rchtbResponse.Text	+= "\r\n";
                    rchtbResponse.Text	+= "Category: " + psFTInfo.filterCategory + "\r\n";
                
                    rchtbResponse.Text	+= "\r\n";
                    rchtbResponse.Text	+= "Description: " + psFTInfo.filterDescription + "\r\n";
                }
            }
            catch( Exception ex )
            {
                MessageBox.Show(ex.Message);
            }
        }
        
        private void chkbPollData_CheckedChanged(object sender, System.EventArgs e)
        {
            try
            {
                // Ticking starts a fresh thread; unticking aborts the current one and waits at
                // most 500 ms for it to finish, then returns whether or not it has.
                if( chkbPollData.Checked )
                {
                    _tPollData          = new Thread( new ThreadStart(this.WSPollData) );
                    _tPollData.Start();
                }
                else
                {
                    _tPollData.Abort();
                    _tPollData.Join(500);
                }
            }
            catch( Exception ex )
            {
                MessageBox.Show(ex.Message);
            }
        }
        #endregion

        private void btnClearDataResponse_Click(object sender, EventArgs e)
        {
            // Clears only the poll pane; the poll count keeps going.
            richTbResponse.Text = "";
        }

        private void btnRefresh_Click(object sender, EventArgs e)
        {
            // Runs on demand the same status query the poll thread makes on every pass.
            RefreshFilterStatus();
        }
    }
}
