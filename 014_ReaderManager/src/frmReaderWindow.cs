/*
 * Hosts a window for one RFID reader that lists its commands, builds a labelled text box for each
 * parameter of the chosen command, checks the typed values against the parameter metadata and, if
 * they pass, runs the command through readerNode. Reader must be assigned before the window loads,
 * because Load hands it to readerNode, registers for its events and fills the command list.
 * Replies and events come back through HandlerOne, which formats them and appends them in colour
 * to the output box. A command's position in the list is the id used everywhere else, and each
 * text box's index is its parameter's index. Closing unhooks the events and removes the window
 * from GlobalParam.objHashReaderWindow under ReaderID.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Text.RegularExpressions;
using RenriTia.RFID;
namespace ReaderManager
{
    /// <summary>
    /// Reader Window for giving commands for reader Execution
    /// </summary>
    public class frmReaderWindow : System.Windows.Forms.Form
    {
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.GroupBox groupBox5;
        private System.Windows.Forms.RichTextBox rtxOutput;
        /// <summary>
        /// Command Listbox, where user can select a Command
        /// </summary>
        private System.Windows.Forms.ListBox lstCommands;
        /// <summary>
        /// User press proceed button to execute the selected command
        /// </summary>
        private System.Windows.Forms.Button butProceed;
        private System.Windows.Forms.Button ButReset;
        /// <summary>
        /// This label display the gateway name under groupbox
        /// </summary>
        public System.Windows.Forms.Label lblGateway;
        private System.Windows.Forms.MenuItem menuItem1;
        private System.Windows.Forms.MenuItem menuItem2;
        private System.Windows.Forms.ContextMenu mnuOutput;
        private System.Windows.Forms.MenuItem mnuClearScr;
        private System.Windows.Forms.GroupBox grpParam;
        private System.Windows.Forms.ToolTip ttpDesc;
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Key of this window in GlobalParam.objHashReaderWindow; closing only unhooks events if an
        /// entry under this key exists.
        /// </summary>
        public string ReaderID = "";
        /// <summary>
        /// Wraps Reader once the window loads; it supplies the command and parameter lists,
        /// executes commands and raises lEventHandler, which drives HandlerOne.
        /// </summary>
        public ReaderNode readerNode = new ReaderNode();
        private System.Windows.Forms.StatusBar stbStatus;
        private System.Windows.Forms.StatusBarPanel sbpDesc;
        /// <summary>
        /// Holds RFIDReader object
        /// </summary>
        public RenriTia.RFID.IRFIDReader Reader;
        /// <summary>
        /// Labels created inside grpParam, one per parameter of the selected command, at the same
        /// index as that parameter.
        /// </summary>
        private LabelArray lblParamLabelArray;
        public System.Windows.Forms.Label lblGWCaption;
        /// <summary>
        /// Text boxes matching the labels one to one; butProceed_Click and ValidateParamInput read
        /// box k as parameter k.
        /// </summary>
        private TextBoxArray txtParamTextBoxArray;
        /// <summary>
        /// Initializes a new instance of the <see cref="frmReaderWindow" /> class.
        /// </summary>
        public frmReaderWindow()
        {
            InitializeComponent();
            // Both arrays place controls in grpParam, so they can only be built after
            // InitializeComponent has created it.
            lblParamLabelArray = new LabelArray(this, this.grpParam);
            txtParamTextBoxArray = new TextBoxArray(this, this.grpParam);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Lays out the controls and wires the handlers for list selection, Proceed, Reset,
        /// right-click on the output box, the Clear Screen menu, Load and Closing.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.groupBox5 = new System.Windows.Forms.GroupBox();
            this.ButReset = new System.Windows.Forms.Button();
            this.butProceed = new System.Windows.Forms.Button();
            this.grpParam = new System.Windows.Forms.GroupBox();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.lstCommands = new System.Windows.Forms.ListBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.rtxOutput = new System.Windows.Forms.RichTextBox();
            this.lblGateway = new System.Windows.Forms.Label();
            this.lblGWCaption = new System.Windows.Forms.Label();
            this.menuItem1 = new System.Windows.Forms.MenuItem();
            this.menuItem2 = new System.Windows.Forms.MenuItem();
            this.mnuOutput = new System.Windows.Forms.ContextMenu();
            this.mnuClearScr = new System.Windows.Forms.MenuItem();
            this.stbStatus = new System.Windows.Forms.StatusBar();
            this.sbpDesc = new System.Windows.Forms.StatusBarPanel();
            this.ttpDesc = new System.Windows.Forms.ToolTip(this.components);
            this.groupBox1.SuspendLayout();
            this.groupBox5.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.groupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.sbpDesc)).BeginInit();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.groupBox5);
            this.groupBox1.Controls.Add(this.grpParam);
            this.groupBox1.Controls.Add(this.groupBox3);
            this.groupBox1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBox1.Location = new System.Drawing.Point(0, 30);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(712, 162);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Command Area";
            // 
            // groupBox5
            // 
            this.groupBox5.Controls.Add(this.ButReset);
            this.groupBox5.Controls.Add(this.butProceed);
            this.groupBox5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBox5.Location = new System.Drawing.Point(608, 19);
            this.groupBox5.Name = "groupBox5";
            this.groupBox5.Size = new System.Drawing.Size(96, 133);
            this.groupBox5.TabIndex = 2;
            this.groupBox5.TabStop = false;
            this.groupBox5.Text = "Action";
            // 
            // ButReset
            // 
            this.ButReset.Location = new System.Drawing.Point(8, 76);
            this.ButReset.Name = "ButReset";
            this.ButReset.Size = new System.Drawing.Size(80, 32);
            this.ButReset.TabIndex = 2;
            this.ButReset.Text = "&Reset";
            this.ButReset.Click += new System.EventHandler(this.ButReset_Click);
            // 
            // butProceed
            // 
            this.butProceed.Location = new System.Drawing.Point(8, 24);
            this.butProceed.Name = "butProceed";
            this.butProceed.Size = new System.Drawing.Size(80, 32);
            this.butProceed.TabIndex = 1;
            this.butProceed.Text = "&Proceed";
            this.butProceed.Click += new System.EventHandler(this.butProceed_Click);
            // 
            // grpParam
            // 
            this.grpParam.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.grpParam.Location = new System.Drawing.Point(240, 19);
            this.grpParam.Name = "grpParam";
            this.grpParam.Size = new System.Drawing.Size(352, 133);
            this.grpParam.TabIndex = 1;
            this.grpParam.TabStop = false;
            this.grpParam.Text = "Parameters";
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.lstCommands);
            this.groupBox3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBox3.Location = new System.Drawing.Point(8, 19);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(224, 133);
            this.groupBox3.TabIndex = 0;
            this.groupBox3.TabStop = false;
            this.groupBox3.Text = "Command";
            // 
            // lstCommands
            // 
            this.lstCommands.Location = new System.Drawing.Point(8, 16);
            this.lstCommands.Name = "lstCommands";
            this.lstCommands.Size = new System.Drawing.Size(200, 108);
            this.lstCommands.TabIndex = 0;
            this.lstCommands.SelectedIndexChanged += new System.EventHandler(this.lstCommands_SelectedIndexChanged);
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.rtxOutput);
            this.groupBox2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBox2.Location = new System.Drawing.Point(0, 195);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(712, 285);
            this.groupBox2.TabIndex = 1;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Output Area";
            // 
            // rtxOutput
            // 
            this.rtxOutput.Font = new System.Drawing.Font("Courier New", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rtxOutput.HideSelection = false;
            this.rtxOutput.Location = new System.Drawing.Point(8, 16);
            this.rtxOutput.Name = "rtxOutput";
            this.rtxOutput.ReadOnly = true;
            this.rtxOutput.Size = new System.Drawing.Size(696, 256);
            this.rtxOutput.TabIndex = 3;
            this.rtxOutput.Text = "";
            this.rtxOutput.WordWrap = false;
            this.rtxOutput.MouseUp += new System.Windows.Forms.MouseEventHandler(this.rtxOutput_MouseUp);
            // 
            // lblGateway
            // 
            this.lblGateway.Location = new System.Drawing.Point(80, 8);
            this.lblGateway.Name = "lblGateway";
            this.lblGateway.Size = new System.Drawing.Size(512, 16);
            this.lblGateway.TabIndex = 2;
            //
            // lblGWCaption
            //
            this.lblGWCaption.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblGWCaption.Location = new System.Drawing.Point(0, 8);
            this.lblGWCaption.Name = "lblGWCaption";
            this.lblGWCaption.Size = new System.Drawing.Size(72, 16);
            this.lblGWCaption.TabIndex = 3;
            this.lblGWCaption.Text = "Gateway";
            // 
            // menuItem1
            // 
            this.menuItem1.Index = -1;
            this.menuItem1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] { this.menuItem2 });
            this.menuItem1.Text = "";
            // 
            // menuItem2
            // 
            this.menuItem2.Index = 0;
            this.menuItem2.Text = "Clear Screen";
            // 
            // mnuOutput
            // 
            this.mnuOutput.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] { this.mnuClearScr });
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
            this.stbStatus.Panels.AddRange(new System.Windows.Forms.StatusBarPanel[] { this.sbpDesc });
            this.stbStatus.ShowPanels = true;
            this.stbStatus.Size = new System.Drawing.Size(714, 24);
            this.stbStatus.TabIndex = 4;
            // 
            // sbpDesc
            // 
            this.sbpDesc.Width = 714;
            // 
            // frmReaderWindow
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(714, 511);
            this.Controls.Add(this.stbStatus);
            this.Controls.Add(this.lblGWCaption);
            this.Controls.Add(this.lblGateway);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.groupBox1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.Name = "frmReaderWindow";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Reader";
            this.Load += new System.EventHandler(this.frmReaderWindow_Load);
            this.Closing += new System.ComponentModel.CancelEventHandler(this.frmReaderWindow_Closing);
            this.groupBox1.ResumeLayout(false);
            this.groupBox5.ResumeLayout(false);
            this.groupBox3.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.sbpDesc)).EndInit();
            this.ResumeLayout(false);
        }

        private void rtxOutput_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            System.Drawing.Point p = new Point();
            // Compares the button by its enum name; only a right click opens the menu, at the
            // click point relative to rtxOutput.
            if (e.Button.ToString() == "Right")
            {
                p.X = e.X;
                p.Y = e.Y;
                mnuOutput.Show(rtxOutput, p);
            }
        }
        /// <summary>
        /// Empties all output written so far; the next write starts at the top.
        /// </summary>
        private void mnuClearScr_Click(object sender, System.EventArgs e)
        {
            rtxOutput.Clear();
        }

        private void frmReaderWindow_Load(object sender, System.EventArgs e)
        {
            lstCommands.Items.Clear();
            // With no Reader set, the command list stays empty and no events are registered.
            if (Reader != null)
            {
                // readerNode needs the reader before RegisterEvents and getCommands can work.
                readerNode.Reader = Reader;
                readerNode.lEventHandler += new ReaderNode.LocalEventHandler(HandlerOne);
                readerNode.RegisterEvents();
                // Commands are added in the order returned, so a list index is the command id
                // later passed to GetCommandParameters, ExecuteReaderCommand and the
                // GetRFIDCommandCodeInfo array in ValidateParamInput.
                String[] arrCmds = readerNode.getCommands();
                for (int cnt = 0; cnt < arrCmds.Length; cnt++)
                    lstCommands.Items.Add(arrCmds[cnt]);
            }
        }

        /// <summary>
        /// Rebuilds the parameter area on every selection change, so old boxes and any text typed
        /// in them are discarded.
        /// </summary>
        private void lstCommands_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            //Remove and then add labelin paramlayout and textbox in textboxlayout
            lblParamLabelArray.RemoveAll();
            // Emptying both arrays first restarts their indices at zero, so label i and box i
            // below are the ones just added for parameter i.
            txtParamTextBoxArray.RemoveAll();

            // SelectedIndex is -1 when nothing is selected; Proceed is then disabled and the now
            // empty parameter area is left as it is.
            if (lstCommands.SelectedIndex >= 0)
            {
                butProceed.Enabled = true;

                //Arraylist that holds the RFIDParamInfo
                ArrayList arrParams = new ArrayList();
                String strDescrtn;

                //get the parameter of selected command and add those to arraylist
                arrParams = readerNode.GetCommandParameters(lstCommands.SelectedIndex);

                // With no parameters the group is hidden and Proceed sends an empty parameter
                // array.
                if (arrParams.Count > 0)
                {
                    //Create Label and Textbox array as per number of parameters
                    for (int i = 0; i <= arrParams.Count - 1; i++)
                    {
                        RFIDParamInfo rpParam = (RFIDParamInfo)arrParams[i];

                        // For example a required Int32 parameter gives "Description: ...\r\n[Type:
                        // System.Int32]", and an optional one ends with ", Optional]".
                        strDescrtn = "Description: " + rpParam.ParamDescription + "\r\n[Type: " + rpParam.ParamType;
                        if (rpParam.IsOptional)
                            strDescrtn = strDescrtn + ", Optional";
                        strDescrtn = strDescrtn + "]";

                        //Add Label caption
                        lblParamLabelArray.AddNewLabel();
                        // AddNewLabel appends, so index i is the label just created.
                        lblParamLabelArray[i].Text = CreateCaption(rpParam.ParamName);
                        ttpDesc.SetToolTip(lblParamLabelArray[i], strDescrtn);

                        //Set the Control array
                        txtParamTextBoxArray.AddNewTextBox();
                        ttpDesc.SetToolTip(txtParamTextBoxArray[i], strDescrtn);
                    }
                    // Shown only when at least one parameter exists.
                    grpParam.Visible = true;
                }
                else
                    grpParam.Visible = false;
            }
            else
                butProceed.Enabled = false;
        }

        /// <summary>
        /// Turns a name made of capitalised words into spaced words: "WordCount" gives "Word
        /// Count", and "ReaderID" gives "Reader ID" because single capitals stay joined.
        /// </summary>
        private string CreateCaption(string paramCaption)
        {
            char c = ' ';
            string pattern = "[A-Z]";
            // Each capital becomes a space, one char for one, so the string keeps its length and
            // every space marks where a word began; the letter is read back from paramCaption at
            // that position.
            string Caption = System.Text.RegularExpressions.Regex.Replace(paramCaption, pattern, c.ToString());
            // curPos is the unprocessed prefix; it shrinks from the right as words are rebuilt,
            // last word first.
            string curPos = Caption;
            string[] words = Caption.Split(' ');
            int i = words.Length - 1;
            Caption = string.Empty;
            int pos;

            do
            {
                // For "WordCount" the changed text is " ord ount": the first pass finds 4, the
                // second 0, which empties curPos and ends the loop.
                pos = curPos.LastIndexOf(c);

                if (pos > 0)
                    curPos = curPos.Substring(0, pos);
                else
                    curPos = string.Empty;

                // Puts the original capital back, e.g. 'C' + "ount" gives "Count".
                words[i] = paramCaption[pos] + words[i];
                // Words longer than one letter are padded with spaces and single letters are not,
                // so "I" and "D" join into "ID"; the extra spaces are collapsed below.
                Caption = ((words[i].Length > 1) ? " " + words[i] + " " : words[i]) + Caption;

                i--;
            } while (curPos != string.Empty);

            //Replace all runs of whitespace with single space
            Caption = System.Text.RegularExpressions.Regex.Replace(Caption, "\\s+", c.ToString());

            // Drops the leading and trailing space left by the padding.
            return Caption.Trim();
        }

        private void butProceed_Click(object sender, System.EventArgs e)
        {
            bool validForm = true;
            // Guards against Proceed being pressed with nothing selected.
            if (lstCommands.SelectedIndex < 0)
            {
                MessageBox.Show(this, "Select a Command");
                return;
            }
            Cursor.Current = Cursors.WaitCursor;

            if (validForm == true)
            {
                // Values are taken in box order, which is parameter order.
                String[] param = new String[txtParamTextBoxArray.Count];
                for (int k = 0; k <= param.Length - 1; k++)
                    param[k] = txtParamTextBoxArray[k].Text;

                // Validation only decides whether to run and shows its own message on failure;
                // ExecuteReaderCommand receives the raw text strings.
                if (ValidateParamInput(lstCommands.SelectedIndex, param))
                    readerNode.ExecuteReaderCommand(lstCommands.SelectedIndex, param);
            }
            else
                MessageBox.Show(this, "Command can't be executed in this program");

            // Restores the cursor set before validation and execution.
            Cursor.Current = Cursors.Default;
        }

        #region Display

        /// <summary>
        /// Writing SelectedText at the caret appends, because every writer leaves the caret at the
        /// end.
        /// </summary>
        private void ErrorOutput(string paramErrorMsg)
        {
            rtxOutput.Focus();
            rtxOutput.SelectionColor = System.Drawing.Color.Red;
            rtxOutput.SelectedText = paramErrorMsg;
            // Moving the caret to the end makes the next write append and lets ScrollToCaret show
            // the newest text.
            rtxOutput.SelectionStart = rtxOutput.Text.Length;
            rtxOutput.ScrollToCaret();
        }

        /// <summary>
        /// Picks the colour from case-sensitive substrings, checked in order.
        /// </summary>
        private void ResultOutput(string paramResultMsg)
        {
            // "sent" is tested first, so text from a Send event ("Command sent : ...") is blue
            // even if it also holds "Failed"; "TIMEOUT" or "Failed" gives red; anything else,
            // including an empty string, is green.
            if (paramResultMsg.IndexOf("sent") != -1)
            {
                rtxOutput.Focus();
                rtxOutput.SelectionColor = System.Drawing.Color.Blue;
                rtxOutput.SelectedText = paramResultMsg;
                rtxOutput.SelectionStart = rtxOutput.Text.Length;
                rtxOutput.ScrollToCaret();
            }
            else
                if (paramResultMsg.IndexOf("TIMEOUT") != -1 | paramResultMsg.IndexOf("Failed") != -1)
                {
                    rtxOutput.Focus();
                    rtxOutput.SelectionColor = System.Drawing.Color.Red;
                    rtxOutput.SelectedText = paramResultMsg;
                    rtxOutput.SelectionStart = rtxOutput.Text.Length;
                    rtxOutput.ScrollToCaret();
                }
                else
                {
                    rtxOutput.Focus();
                    rtxOutput.SelectionColor = System.Drawing.Color.Green;
                    rtxOutput.SelectedText = paramResultMsg;
                    rtxOutput.SelectionStart = rtxOutput.Text.Length;
                    rtxOutput.ScrollToCaret();
                }
        }

        /// <summary>
        /// Any exception while writing is reported in red instead of escaping into the event path.
        /// </summary>
        private void DisplayEventData(string str)
        {
            try
            {
                ResultOutput(str);
            }
            catch (Exception ex)
            {
                ErrorOutput("Error while displaying the event data " + "\r\n" + ex.Message + "\r\n");
            }
        }
        #endregion
        /// <summary>
        /// Turns one reader event into display text and shows it.
        /// </summary>
        private void HandlerOne(RFIDReaderEventArgs args)
        {
            // Events come on the server's callback thread; they go on on the window's own.
            if (InvokeRequired)
            {
                // Reposts the same args asynchronously to the window's thread and returns, so the
                // body runs only once and only on that thread.
                BeginInvoke(new ReaderNode.LocalEventHandler(HandlerOne), args);
                return;
            }
            try
            {
                string s = string.Empty;
                string sevt = string.Empty;
                if (args != null)
                {
                    sevt = args.EventId + "\r\n";
                    sevt = sevt + args.TimeStamp.ToString() + "\r\n";
                    Hashtable ht = args.ParamHash;
                    if (ht != null)
                    {
                        #region "ht Processing"
                        // These hold the matching keys, not values, so the values can be fetched
                        // from ht later.
                        object command = null;
                        object execstatus = null;
                        object errorcode = null;
                        object errordesc = null;

                        // The Action check sits inside the loop, so s is rebuilt after every
                        // entry; the text kept is from the last pass, with whatever keys were
                        // found by then, and Hashtable enumeration order is not fixed.
                        foreach (DictionaryEntry d in ht)
                        {
                            switch (d.Key.ToString())
                            {
                                case "Command":
                                case "CommandEcho":
                                    // Command and CommandEcho both count as an echoed command.
                                    command = d.Key;
                                    break;
                                case "ExecuteStatus":
                                    execstatus = d.Key;
                                    break;
                                case "ErrorCode":
                                    errorcode = d.Key;
                                    break;
                                case "ErrorDescription":
                                    errordesc = d.Key;
                                    break;
                            }
                            // A sent packet shows all its parameters, and the "sent" in the prefix
                            // makes ResultOutput colour it blue.
                            if (args.Action == PacketAction.Send)
                                s = Reader.DisplayCmdParameters("Command sent : ", ht);
                            else
                                if (args.Action == PacketAction.Receive | args.Action == PacketAction.HOST_onlyCMDecho)
                            {
                                // An echoed command takes precedence over an execute status.
                                if (command != null)
                                {
                                    s = Reader.DisplayCmdParameters("Response received : ", ht);
                                }
                                else if (execstatus != null)
                                {
                                    // The value is cast to ExecuteStatus, then error code and
                                    // description are added when present.
                                    ExecuteStatus es = ((RenriTia.RFID.ExecuteStatus)ht[execstatus]);
                                    s = es.ToString() + "\r\n";
                                    if (errorcode != null)
                                    {
                                        object oecode = ht[errorcode];
                                        s += "Error Code : " + oecode.ToString() + "\r\n";
                                    }
                                    if (errordesc != null)
                                    {
                                        string errdesc = (string)ht[errordesc];
                                        s += "Error Description : " + errdesc + "\r\n";
                                    }
                                }
                            }
                        }//For loop
                        #endregion
                    }
                    else
                    {
                        // Without a parameter hash, only an attached exception message is shown;
                        // otherwise s stays empty.
                        Exception exp = args.Exception;
                        if (exp != null)
                            s = exp.Message;

                    }
                }
                // Called even when s is empty.
                DisplayEventData(s);

            }
            catch (Exception ex)
            {
               // A failure while formatting is shown through the same colouring path.
               DisplayEventData(ex.Message);
            }
        }

        private void ButReset_Click(object sender, System.EventArgs e)
        {
            // Clears the typed values but keeps the boxes; with the group hidden there is nothing
            // to clear.
            if (grpParam.Visible == true)
            {
                for (int i = 0; i < txtParamTextBoxArray.Count; i++)
                    txtParamTextBoxArray[i].Text = "";
            }
        }

        /// <summary>
        /// Validate Or Create Input Parameter Hash Table for Setting
        /// the velues to execute the command
        /// </summary>
        private bool ValidateParamInput(int paramSelectedCommandId, string[] paramInputParameters)
        {
            // Filled in parameter order and keyed by OpCode; the WRITEDATA check reads the word
            // count stored here earlier.
            Hashtable htParam = new Hashtable();
            // The selected list index is used directly as an index into this array, so it relies
            // on the command list matching its order.
            RFIDCommandCodeInfo[] arrRFIDCommandCodeInfo = Reader.GetRFIDCommandCodeInfo();
            RFIDCommandCodeInfo CommandCodeInfo = arrRFIDCommandCodeInfo[paramSelectedCommandId];

            RFIDCommandInfo rfCmdInfo = Reader.GetRFIDCommandInfo(CommandCodeInfo.CmdCode);
            ArrayList arrParams = rfCmdInfo.ParameterInfo;

            try
            {
                // The number of text boxes must equal the parameter count from the reader's
                // metadata.
                if (arrParams.Count != paramInputParameters.Length)
                {
                    MessageBox.Show("Number of Parameters do not match" + "\r\n");
                    return false;
                }
                else
                {
                    RFIDParamInfo rpInfo;
                    for (int cnt = 0; cnt <= arrParams.Count - 1; cnt++)
                    {
                        rpInfo = (RFIDParamInfo)arrParams[cnt];
                        string param = paramInputParameters[cnt];

                        // A conversion failure on an optional parameter is caught below and the
                        // parameter is skipped; a blank optional Int32 fails Convert.ToInt32 and
                        // is skipped this way.
                        try
                        {
                            //a.	For int value,convert to individual opcode and individual value 
                            //and insert in the htParam; 
                            if ((rpInfo.ParamType.ToString() == "System.Int32") ||
                                (rpInfo.ParamType.ToString() == "System.Byte"))
                            {
                                // Bounds are inclusive; with MinVal 0 and MaxVal 255, "255" is
                                // stored and "256" gives the range message.
                                int i = Convert.ToInt32(param);
                                if (i >= rpInfo.MinVal & i <= rpInfo.MaxVal)
                                    htParam[rpInfo.OpCode] = i;
                                else
                                {
                                    MessageBox.Show("For " + rpInfo.ParamName + "\r\n"
                                       + "Enter a value between " + rpInfo.MinVal.ToString() + " and "
                                        + rpInfo.MaxVal.ToString() + "\r\n");
                                    txtParamTextBoxArray[cnt].Focus();
                                    return false;
                                }
                            }
                            else if (rpInfo.ParamType.ToString() == "System.Byte[]")
                            {
                                int pos = 0;
                                //hold the bytes visited
                                ArrayList arrByteList = new ArrayList();
                                string s;
                                // An optional byte list left blank is left out.
                                if (rpInfo.IsOptional && param.Trim().Length == 0)
                                    continue;
                                // Splits the text on commas or spaces, one token per pass; the
                                // spaces after a separator go with it, so "1, 2" gives 1 and 2. An
                                // empty token, as in "1,,2" or a trailing comma, fails the length
                                // check below and rejects the whole field.
                                do
                                {
                                    // A lone separator still splits, so a value ending in a comma
                                    // leaves an empty last token.
                                    pos = param.IndexOfAny(new char[] { ' ', ',' });
                                    s = param;
                                    if (pos != -1)
                                    {
                                        s = param.Substring(0, pos);
                                        param = param.Substring(pos + 1).TrimStart(' ');
                                    }
                                    s = s.Trim();
                                    int b = 10;
                                    // A marker counts only after the first char: "0x1F" is read as
                                    // base 16, which Convert.ToByte accepts with the prefix, and
                                    // "1Fh" loses its h and also becomes 31; "0x0A, 1Fh 7" gives
                                    // 10, 31, 7.
                                    if (s.IndexOfAny(new char[] { 'x', 'X' }) > 0)
                                        b = 16; //Hex Value
                                    else if (s.IndexOfAny(new char[] { 'h', 'H' }) > 0)
                                    {
                                        s = s.Remove(s.IndexOfAny(new char[] { 'h', 'H' }), 1);
                                        b = 16; //Hex Value
                                    }
                                    // A value too large for a byte or digits invalid for the base
                                    // throw instead, and that is handled by the catch below.
                                    if (s.Length != 0)
                                    {
                                        byte c = Convert.ToByte(s, b);
                                        arrByteList.Add(c);
                                    }
                                    else
                                    {
                                        MessageBox.Show("Enter list of valid bytes separated by comma ','" +
                                            " or space ' '" + "\r\n");
                                        txtParamTextBoxArray[cnt].Focus();
                                        return false;
                                    }
                                }
                                while (pos != -1);
                                // The byte count must equal the word count value already stored,
                                // so that parameter has to come earlier in the list.
                                if (rpInfo.ParamName.ToUpper() == "WRITEDATA")
                                {
                                    int nwrdtLen = (int)(htParam[RFIDInParamOpCode.wordcount]);

                                    if (arrByteList.Count != nwrdtLen)
                                    {
                                        MessageBox.Show("Enter " + nwrdtLen + " bytes." + "\r\n");
                                        txtParamTextBoxArray[cnt].Focus();
                                        return false;
                                    }
                                }
                                // Both bounds are inclusive counts of bytes.
                                if ((arrByteList.Count < rpInfo.MinVal) | (arrByteList.Count > rpInfo.MaxVal))
                                {
                                    MessageBox.Show("For " + rpInfo.ParamName + "\r\n" + "Maximum " + rpInfo.MaxVal.ToString() +
                                        " bytes can be entered" + "\r\n");
                                    txtParamTextBoxArray[cnt].Focus();
                                    return false;
                                }
                                if (arrByteList.Count > 0)
                                {
                                    byte[] byteArray = new byte[arrByteList.Count];
                                    arrByteList.CopyTo(byteArray);
                                    htParam[rpInfo.OpCode] = byteArray;
                                }
                            }
                            else if (rpInfo.ParamType.ToString() == "System.Boolean")
                            {
                                // Accepts "true" or "false" in any case; anything else is read as
                                // an integer, zero giving false and any other value true, so "1"
                                // is true.
                                try
                                {
                                    htParam[rpInfo.OpCode] = Convert.ToBoolean(param);
                                }
                                catch
                                {
                                    int i = Convert.ToInt32(param);
                                    if (i == 0)
                                        htParam[rpInfo.OpCode] = false;
                                    else
                                        htParam[rpInfo.OpCode] = true;
                                }
                            }
                            else if (rpInfo.ParamType.ToString() == "System.String")
                            {
                                // Stored exactly as typed, even when blank; parameter types not
                                // matched above store nothing and raise no error.
                                htParam[rpInfo.OpCode] = param;
                            }
                        }
                        catch (Exception cbx)
                        {
                            // Only required parameters stop validation here; an optional one that
                            // failed to convert is silently left out.
                            if (!rpInfo.IsOptional)
                            {
                                MessageBox.Show(cbx.Message);
                                txtParamTextBoxArray[cnt].Focus();
                                return false;
                            }
                        }

                    }
                }

            }
            catch (Exception ex)
            {
                // Reports failures not caught per parameter and rejects the input.
                MessageBox.Show(ex.Message);
                return false;
            }
            // Reached only when every parameter passed or was an optional one left out.
            return true;
        }

        private void frmReaderWindow_Closing(object sender, CancelEventArgs e)
        {
            // Only a window registered under ReaderID unhooks; otherwise closing leaves
            // readerNode's events as they were.
            if (GlobalParam.objHashReaderWindow.ContainsKey(ReaderID))
            {
                // A new delegate for the same method and target compares equal, so this removes
                // the one added at load.
                readerNode.lEventHandler -= new ReaderNode.LocalEventHandler(HandlerOne);
                readerNode.UnregisterEvents();
                // Dropping the entry stops the table from referring to this closed window.
                GlobalParam.objHashReaderWindow.Remove(ReaderID);
            }
        }
    }
}
