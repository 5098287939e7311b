/*
 * Dialog that collects connection settings for one reader node: either an IP address and port, or
 * a COM port and baud rate, plus a tag type. Two radio buttons switch between two group boxes
 * placed at the same spot. On OK the inputs are checked against GlobalParam's records of addresses
 * and ports in use, then written as tags into the reader XML held by GlobalParam, ParamSet is
 * raised and the dialog returns OK. Enter and Escape in any input act as the OK and Cancel
 * buttons.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace ReaderManager
{
	/// <summary>
	/// Summary description for frmSAMSysParam.
	/// </summary>
	public class frmSAMSysParam : ReaderManager.frmParamTemplate
	{
		private System.Windows.Forms.Label label1;
		private System.ComponentModel.IContainer components = null;
        private ComboBox cboTagType;
        private Label label2;
        private RadioButton radSerial;
        private RadioButton radEthernet;
        private GroupBox grpSerial;
        private ComboBox cboBaudRate;
        private Label label3;
        private Label label4;
        private ComboBox cboCOM;

		public frmSAMSysParam()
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
            this.label1 = new System.Windows.Forms.Label();
            this.cboTagType = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.radSerial = new System.Windows.Forms.RadioButton();
            this.radEthernet = new System.Windows.Forms.RadioButton();
            this.grpSerial = new System.Windows.Forms.GroupBox();
            this.cboBaudRate = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.cboCOM = new System.Windows.Forms.ComboBox();
            ((System.ComponentModel.ISupportInitialize)(this.sbpDesc)).BeginInit();
            this.grpSerial.SuspendLayout();
            this.SuspendLayout();
            // 
            // stbStatus
            // 
            this.stbStatus.Location = new System.Drawing.Point(0, 175);
            this.stbStatus.Name = "stbStatus";
            // 
            // butCancel
            // 
            this.butCancel.Location = new System.Drawing.Point(184, 144);
            this.butCancel.Name = "butCancel";
            this.butCancel.TabIndex = 6;
            // 
            // butOK
            // 
            this.butOK.Location = new System.Drawing.Point(72, 144);
            this.butOK.Name = "butOK";
            this.butOK.TabIndex = 5;
            this.butOK.Click += new System.EventHandler(this.butOK_Click);
            // 
            // grpEthernet
            // 
            this.grpEthernet.Location = new System.Drawing.Point(8, 32);
            this.grpEthernet.Name = "grpEthernet";
            this.grpEthernet.Size = new System.Drawing.Size(328, 104);
            this.grpEthernet.TabIndex = 2;
            // 
            // txtParamValue2
            // 
            this.txtParamValue2.Location = new System.Drawing.Point(148, 44);
            this.txtParamValue2.Name = "txtParamValue2";
            this.txtParamValue2.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.HandleKeyPress);
            // 
            // txtParamValue1
            // 
            this.txtParamValue1.Name = "txtParamValue1";
            this.txtParamValue1.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.HandleKeyPress);
            // 
            // lblParamCaption2
            // 
            this.lblParamCaption2.Location = new System.Drawing.Point(44, 44);
            this.lblParamCaption2.Name = "lblParamCaption2";
            this.lblParamCaption2.Text = "Port Number";
            // 
            // lblParamCaption1
            // 
            this.lblParamCaption1.Name = "lblParamCaption1";
            this.lblParamCaption1.Text = "IP Address";
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(52, 107);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(96, 16);
            this.label1.TabIndex = 23;
            this.label1.Text = "Tag Type";
            // 
            // cboTagType
            // 
            this.cboTagType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboTagType.Items.AddRange(new object[] {
            "Any",
            "EMM 4102 - (T_EM)"});
            this.cboTagType.Location = new System.Drawing.Point(156, 107);
            this.cboTagType.Name = "cboTagType";
            this.cboTagType.Size = new System.Drawing.Size(136, 21);
            this.cboTagType.TabIndex = 4;
            this.cboTagType.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.HandleKeyPress);
            this.cboTagType.Leave += new System.EventHandler(this.cboTagType_Leave);
            this.cboTagType.Enter += new System.EventHandler(this.cboTagType_Enter);
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(8, 8);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(112, 16);
            this.label2.TabIndex = 20;
            this.label2.Text = "Communication Type";
            // 
            // radSerial
            // 
            this.radSerial.Location = new System.Drawing.Point(208, 8);
            this.radSerial.Name = "radSerial";
            this.radSerial.Size = new System.Drawing.Size(56, 16);
            this.radSerial.TabIndex = 1;
            this.radSerial.Text = "Serial";
            this.radSerial.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.HandleKeyPress);
            this.radSerial.Click += new System.EventHandler(this.CommunicationChanged);
            // 
            // radEthernet
            // 
            this.radEthernet.Checked = true;
            this.radEthernet.Location = new System.Drawing.Point(128, 8);
            this.radEthernet.Name = "radEthernet";
            this.radEthernet.Size = new System.Drawing.Size(72, 16);
            this.radEthernet.TabIndex = 0;
            this.radEthernet.TabStop = true;
            this.radEthernet.Text = "Ethernet";
            this.radEthernet.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.HandleKeyPress);
            this.radEthernet.Click += new System.EventHandler(this.CommunicationChanged);
            // 
            // grpSerial
            // 
            this.grpSerial.Controls.Add(this.cboBaudRate);
            this.grpSerial.Controls.Add(this.label3);
            this.grpSerial.Controls.Add(this.label4);
            this.grpSerial.Controls.Add(this.cboCOM);
            this.grpSerial.Location = new System.Drawing.Point(8, 32);
            this.grpSerial.Name = "grpSerial";
            this.grpSerial.Size = new System.Drawing.Size(328, 104);
            this.grpSerial.TabIndex = 3;
            this.grpSerial.TabStop = false;
            // 
            // cboBaudRate
            // 
            this.cboBaudRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboBaudRate.ItemHeight = 13;
            this.cboBaudRate.Items.AddRange(new object[] {
            "9600",
            "4800"});
            this.cboBaudRate.Location = new System.Drawing.Point(148, 46);
            this.cboBaudRate.Name = "cboBaudRate";
            this.cboBaudRate.Size = new System.Drawing.Size(136, 21);
            this.cboBaudRate.TabIndex = 1;
            this.cboBaudRate.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.HandleKeyPress);
            this.cboBaudRate.Leave += new System.EventHandler(this.cboBaudRate_Leave);
            this.cboBaudRate.Enter += new System.EventHandler(this.cboBaudRate_Enter);
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(44, 46);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(80, 16);
            this.label3.TabIndex = 14;
            this.label3.Text = "Baud Rate";
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(44, 14);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(92, 16);
            this.label4.TabIndex = 15;
            this.label4.Text = "COM Port";
            // 
            // cboCOM
            // 
            this.cboCOM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboCOM.ItemHeight = 13;
            this.cboCOM.Items.AddRange(new object[] {
            "COM1",
            "COM2",
            "COM3",
            "COM4"});
            this.cboCOM.Location = new System.Drawing.Point(148, 14);
            this.cboCOM.Name = "cboCOM";
            this.cboCOM.Size = new System.Drawing.Size(136, 21);
            this.cboCOM.TabIndex = 0;
            this.cboCOM.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.HandleKeyPress);
            this.cboCOM.Leave += new System.EventHandler(this.cboCOM_Leave);
            this.cboCOM.Enter += new System.EventHandler(this.cboCOM_Enter);
            // 
            // frmSAMSysParam
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(344, 199);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.radSerial);
            this.Controls.Add(this.radEthernet);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.cboTagType);
            this.Controls.Add(this.grpSerial);
            this.MinimizeBox = false;
            this.Name = "frmSAMSysParam";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "SAMSys Node Parameters";
            this.Controls.SetChildIndex(this.grpSerial, 0);
            this.Controls.SetChildIndex(this.grpEthernet, 0);
            this.Controls.SetChildIndex(this.cboTagType, 0);
            this.Controls.SetChildIndex(this.label1, 0);
            this.Controls.SetChildIndex(this.butOK, 0);
            this.Controls.SetChildIndex(this.butCancel, 0);
            this.Controls.SetChildIndex(this.stbStatus, 0);
            this.Controls.SetChildIndex(this.radEthernet, 0);
            this.Controls.SetChildIndex(this.radSerial, 0);
            this.Controls.SetChildIndex(this.label2, 0);
            ((System.ComponentModel.ISupportInitialize)(this.sbpDesc)).EndInit();
            this.grpSerial.ResumeLayout(false);
            this.ResumeLayout(false);

		}
		#endregion

        /// <summary>
        /// Status bar hints appear while a combo box has focus and are cleared when it loses focus.
        /// </summary>
        private void cboTagType_Enter(object sender, EventArgs e)
        {
            this.stbStatus.Panels[0].Text = "Please select a tag type"; 
        }

        private void cboTagType_Leave(object sender, EventArgs e)
        {
            this.stbStatus.Panels[0].Text = ""; 
        }

		private void butOK_Click(object sender, System.EventArgs e)
		{   
            // Ethernet mode needs both fields filled, a valid IP address, a port in the UInt16
            // range and an IP and port pair not already in use; each failure returns early and
            // leaves the dialog open.
            if (radEthernet.Checked)
            {
                // check for empty fields
                if (txtParamValue1.Text.Trim() != "" && txtParamValue2.Text.Trim() != "")
                {
                    // IP Address check
                    if (!GlobalParam.IsIPAddress(txtParamValue1.Text.Trim()))
                    {
                        SetFocus(txtParamValue1, "Please enter a valid IP address!");
                        return;
                    }
                    // port number check
                    try
                    {
                        // Convert.ToUInt16 accepts only 0 to 65535, so other numbers fail here and
                        // are reported as invalid. The result is not kept.
                        int iPort = System.Convert.ToUInt16(txtParamValue2.Text.ToString());
                        // check for used ip and port pair
                        if (!GlobalParam.NotUsedIP(txtParamValue1.Text.Trim(), txtParamValue2.Text.Trim()))
                        {
                            SetFocus(txtParamValue2, "Port already used for this IP address!");
                            return;
                        }
                    }
                    catch
                    {
                        // Any exception in the try lands here, including one from the in-use
                        // check, and is shown as an invalid port number.
                        SetFocus(txtParamValue2, "Please enter a valid port number!");
                        return;
                    }
                }
                else if (txtParamValue1.Text.Trim() == "" || txtParamValue2.Text.Trim() == "")
                {
                    // Reached only when a field is empty, so it acts as a plain else; focus goes
                    // to the IP box when that one is empty, otherwise to the port box.
                    MessageBox.Show("Please enter all the parameter values");
                    if (txtParamValue1.Text.Trim() == "")
                        txtParamValue1.Focus();
                    else
                        txtParamValue2.Focus();
                    return;
                }
            }
            else
            {
                // check for valid fields
                if (cboCOM.SelectedIndex == -1)
                {
                    SetFocus(cboCOM, "Select a COM port!");
                    return;
                }
                // Serial mode checks, in order, that a COM port is selected, that GlobalParam does
                // not list it as used, and that a baud rate is selected.
                if (!GlobalParam.NotUsedCOM(cboCOM.Text.Trim()))
                {
                    SetFocus(cboCOM, "COM port already used!");
                    return;
                }
                if (cboBaudRate.SelectedIndex == -1)
                {
                    SetFocus(cboBaudRate, "Set Baud Rate!");
                    return;
                }               
            }
            // common items
            if (cboTagType.SelectedIndex == -1)
                SetFocus(cboTagType, "Select a tag type!");
            else
            {
                // Reached only when a tag type is selected; without one the dialog stays open and
                // nothing is saved. All three temporary values are stored in either mode, so the
                // unused mode's fields carry over as they stand.
                GlobalParam.TempIP = txtParamValue1.Text.Trim();
                GlobalParam.TempPort = txtParamValue2.Text.Trim();
                GlobalParam.TempCOM = cboCOM.Text.Trim();
                // now save to xml so that any parameter can be changed later
                GlobalParam.ChangeXMLTagVaue(ref GlobalParam.xmlSAMSysReader, "Communication", radEthernet.Checked ? "Ethernet" : "Serial");
                // Only the tags for the chosen mode are written here; the other mode's tags are
                // not touched by this method.
                if (radEthernet.Checked)
                {
                    GlobalParam.ChangeXMLTagVaue(ref GlobalParam.xmlSAMSysReader, "RFIDHostIp", txtParamValue1.Text);
                    GlobalParam.ChangeXMLTagVaue(ref GlobalParam.xmlSAMSysReader, "RFIDHostPort", txtParamValue2.Text);
                }
                else
                {
                    GlobalParam.ChangeXMLTagVaue(ref GlobalParam.xmlSAMSysReader, "ComPort", cboCOM.Text.Trim());
                    GlobalParam.ChangeXMLTagVaue(ref GlobalParam.xmlSAMSysReader, "BaudRate", cboBaudRate.Text.Trim());
                }
                GlobalParam.ChangeXMLTagVaue(ref GlobalParam.xmlSAMSysReader, "TagTypeSelected", cboTagType.Text.Trim());
                GlobalParam.ParamSet = true;
                
                // Setting DialogResult closes a modally shown form and tells the caller the
                // settings were saved.
                this.DialogResult = DialogResult.OK;
            }
        }
        /// <summary>
        /// Both group boxes share one location and size, so only the box for the checked mode is
        /// made visible.
        /// </summary>
        private void CommunicationChanged(object sender, EventArgs e)
        {
            if (radEthernet.Checked)
            {
                grpEthernet.Visible = true;
                grpSerial.Visible = false;
            }
            else
            {
                grpSerial.Visible = true;
                grpEthernet.Visible = false;
            }
        }

        /// <summary>
        /// Passes null event arguments, so the OK and Cancel handlers must not rely on them.
        /// </summary>
        private void HandleKeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar.Equals((char)Keys.Enter))
                this.butOK_Click(sender, null);
            else if (e.KeyChar.Equals((char)Keys.Escape))
                this.butCancel_Click(sender, null);
        }

        private void cboCOM_Enter(object sender, EventArgs e)
        {
            this.stbStatus.Panels[0].Text = "Please select a COM port!";
        }

        private void cboBaudRate_Enter(object sender, EventArgs e)
        {
            this.stbStatus.Panels[0].Text = "Please select baud rate!";
        }

        private void cboBaudRate_Leave(object sender, EventArgs e)
        {
            this.stbStatus.Panels[0].Text = "";
        }

        private void cboCOM_Leave(object sender, EventArgs e)
        {
            this.stbStatus.Panels[0].Text = "";
        }
	}
}
