/*
 * Collects connection settings for an Alien node, either Ethernet (IP address and port in the
 * inherited text boxes) or serial (COM port and baud rate from fixed drop-down lists). The radio
 * buttons call CommunicationChanged, which shows one of the two overlapping group boxes and hides
 * the other. butOK_Click validates the chosen mode, copies the values into GlobalParam's Temp
 * fields, writes the matching tags into GlobalParam.xmlAlienReader, sets ParamSet and closes with
 * DialogResult.OK.
 */
namespace ReaderManager
{
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using System.Windows.Forms;
	
	using System.Xml.Serialization;
	using RenriTia.RFID;
	
	public class frmAlienParam : frmParamTemplate
	{
		private Label label1;
		private RadioButton radEthernet;
		private RadioButton radSerial;
		private GroupBox grpSerial;
		private Label label2;
		private ComboBox cboCOM;
		private Label label3;
		private ComboBox cboBaudRate;
		private System.ComponentModel.IContainer components = null;

		public frmAlienParam()
		{
			InitializeComponent();
		}

		#region Windows Form Designer generated code

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if(components != null)
					components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.radEthernet = new System.Windows.Forms.RadioButton();
			this.radSerial = new System.Windows.Forms.RadioButton();
			this.label1 = new System.Windows.Forms.Label();
			this.grpSerial = new System.Windows.Forms.GroupBox();
			this.cboBaudRate = new System.Windows.Forms.ComboBox();
			this.label3 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.cboCOM = new System.Windows.Forms.ComboBox();
			((System.ComponentModel.ISupportInitialize)(this.sbpDesc)).BeginInit();
			this.grpSerial.SuspendLayout();
			this.SuspendLayout();
			// 
			// stbStatus
			// 
			this.stbStatus.Location = new System.Drawing.Point(0, 167);
			this.stbStatus.Name = "stbStatus";
			// 
			// butCancel
			// 
			this.butCancel.Location = new System.Drawing.Point(184, 136);
			this.butCancel.Name = "butCancel";
			this.butCancel.TabIndex = 4;
			// 
			// butOK
			// 
			this.butOK.Location = new System.Drawing.Point(72, 136);
			this.butOK.Name = "butOK";
			this.butOK.TabIndex = 3;
			this.butOK.Click += new System.EventHandler(this.butOK_Click);
			// 
			// grpEthernet
			// 
			this.grpEthernet.Location = new System.Drawing.Point(8, 32);
			this.grpEthernet.Name = "grpEthernet";
			this.grpEthernet.TabIndex = 2;
			// 
			// txtParamValue2
			// 
			this.txtParamValue2.Name = "txtParamValue2";
			this.txtParamValue2.KeyPress += new KeyPressEventHandler(this.HandleKeyPress);
			// 
			// txtParamValue1
			// 
			this.txtParamValue1.Name = "txtParamValue1";
			this.txtParamValue1.KeyPress += new KeyPressEventHandler(this.HandleKeyPress);
			// 
			// lblParamCaption2
			// 
			this.lblParamCaption2.Name = "lblParamCaption2";
			this.lblParamCaption2.Text = "Port Number";
			// 
			// lblParamCaption1
			// 
			this.lblParamCaption1.Name = "lblParamCaption1";
			this.lblParamCaption1.Text = "IP Address";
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
			this.radEthernet.KeyPress += new KeyPressEventHandler(this.HandleKeyPress);
			this.radEthernet.Click += new System.EventHandler(this.CommunicationChanged);
			// 
			// radSerial
			// 
			this.radSerial.Location = new System.Drawing.Point(208, 8);
			this.radSerial.Name = "radSerial";
			this.radSerial.Size = new System.Drawing.Size(56, 16);
			this.radSerial.TabIndex = 1;
			this.radSerial.Text = "Serial";
			this.radSerial.KeyPress += new KeyPressEventHandler(this.HandleKeyPress);
			this.radSerial.Click += new System.EventHandler(this.CommunicationChanged);
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(8, 8);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(112, 16);
			this.label1.TabIndex = 22;
			this.label1.Text = "Communication Type";
			// 
			// grpSerial
			// 
			this.grpSerial.Controls.Add(this.cboBaudRate);
			this.grpSerial.Controls.Add(this.label3);
			this.grpSerial.Controls.Add(this.label2);
			this.grpSerial.Controls.Add(this.cboCOM);
			this.grpSerial.Location = new System.Drawing.Point(8, 32);
			this.grpSerial.Name = "grpSerial";
			this.grpSerial.Size = new System.Drawing.Size(328, 96);
			this.grpSerial.TabIndex = 23;
			this.grpSerial.TabStop = false;
			// 
			// cboBaudRate
			// 
			this.cboBaudRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboBaudRate.Items.AddRange(new object[] {
															 "9600",
															 "4800"});
			this.cboBaudRate.Location = new System.Drawing.Point(148, 46);
			this.cboBaudRate.Name = "cboBaudRate";
			this.cboBaudRate.Size = new System.Drawing.Size(136, 21);
			this.cboBaudRate.TabIndex = 7;
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(44, 46);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(80, 16);
			this.label3.TabIndex = 6;
			this.label3.Text = "Baud Rate";
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(44, 14);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(92, 16);
			this.label2.TabIndex = 5;
			this.label2.Text = "COM Port";
			// 
			// cboCOM
			// 
			this.cboCOM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboCOM.Items.AddRange(new object[] {
														"COM1",
														"COM2",
														"COM3",
														"COM4"});
			this.cboCOM.Location = new System.Drawing.Point(148, 14);
			this.cboCOM.Name = "cboCOM";
			this.cboCOM.Size = new System.Drawing.Size(136, 21);
			this.cboCOM.TabIndex = 4;
			// 
			// frmAlienParam
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(344, 191);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.radSerial);
			this.Controls.Add(this.radEthernet);
			this.Controls.Add(this.grpSerial);
			this.MinimizeBox = false;
			this.Name = "frmAlienParam";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Alien Node Parameters";
			this.Controls.SetChildIndex(this.grpSerial, 0);
			this.Controls.SetChildIndex(this.radEthernet, 0);
			this.Controls.SetChildIndex(this.grpEthernet, 0);
			this.Controls.SetChildIndex(this.butOK, 0);
			this.Controls.SetChildIndex(this.butCancel, 0);
			this.Controls.SetChildIndex(this.stbStatus, 0);
			this.Controls.SetChildIndex(this.radSerial, 0);
			this.Controls.SetChildIndex(this.label1, 0);
			((System.ComponentModel.ISupportInitialize)(this.sbpDesc)).EndInit();
			this.grpSerial.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion


		/// <summary>
		/// Checks stop at the first failure, so GlobalParam and the XML are changed only when every
		/// check for the selected mode passes; empty Ethernet fields get a message box, other
		/// failures go through SetFocus with their message.
		/// </summary>
		private void butOK_Click(object sender, System.EventArgs e)
		{
			if (this.radEthernet.Checked)
			{
				if(this.txtParamValue1.Text.Trim() != "" && this.txtParamValue2.Text.Trim() != "")
				{
					if(!GlobalParam.IsIPAddress(this.txtParamValue1.Text.Trim()))
					{
						this.SetFocus(this.txtParamValue1, "Please enter a valid IP address!");
						return;
					}
					try
					{
						// The result is discarded; this only checks the port parses as a 16-bit
						// unsigned value, so text above 65535, negative or non-numeric lands in the
						// catch as an invalid port.
						Convert.ToUInt16(this.txtParamValue2.Text.ToString());
						if(!GlobalParam.NotUsedIP(this.txtParamValue1.Text.Trim(), this.txtParamValue2.Text.Trim()))
						{
							this.SetFocus(this.txtParamValue2, "Port already used for this IP address!");
							return;
						}
					}
					catch
					{
						this.SetFocus(this.txtParamValue2, "Please enter a valid port number!");
						return;
					}

				}
				else if (this.txtParamValue1.Text.Trim() == "" || this.txtParamValue2.Text.Trim() == "")
				{
					MessageBox.Show("Please enter all the parameter values");
					if (this.txtParamValue1.Text.Trim() == "")
						this.txtParamValue1.Focus();
					else
						this.txtParamValue2.Focus();
					return;
				}
			}
			else
			{
				// Both lists are DropDownList style with nothing preselected, so -1 means the user
				// never picked an entry.
				if(cboCOM.SelectedIndex == -1)
				{
					SetFocus(cboCOM, "Select a COM port!");
					return;
				}
				if(!GlobalParam.NotUsedCOM(this.cboCOM.Text.Trim()))
				{
					SetFocus(cboCOM, "COM port already used!");
					return;
				}
				if(cboBaudRate.SelectedIndex == -1)
				{
					SetFocus(cboBaudRate, "Set Baud Rate!");
					return;
				}
			}

			// All three Temp values are stored whatever the mode, so in serial mode TempIP and
			// TempPort take whatever the hidden Ethernet boxes hold.
			GlobalParam.TempIP = this.txtParamValue1.Text.Trim();
			GlobalParam.TempPort = this.txtParamValue2.Text.Trim();
			GlobalParam.TempCOM = this.cboCOM.Text.Trim();

			// Only the chosen mode's tags are rewritten, so the other mode's tags keep their
			// earlier values; IP and port go to the XML untrimmed, unlike the Temp copies above.
			GlobalParam.ChangeXMLTagVaue(ref GlobalParam.xmlAlienReader, "Communication", radEthernet.Checked?"Ethernet":"Serial");
			if(this.radEthernet.Checked)
			{
				GlobalParam.ChangeXMLTagVaue(ref GlobalParam.xmlAlienReader, "RFIDHostIp", this.txtParamValue1.Text);
				GlobalParam.ChangeXMLTagVaue(ref GlobalParam.xmlAlienReader, "RFIDHostPort", this.txtParamValue2.Text);
			}
			else
			{
				GlobalParam.ChangeXMLTagVaue(ref GlobalParam.xmlAlienReader, "ComPort", this.cboCOM.Text.Trim());
				GlobalParam.ChangeXMLTagVaue(ref GlobalParam.xmlAlienReader, "BaudRate", this.cboBaudRate.Text.Trim());
			}

			GlobalParam.ParamSet = true;
			this.DialogResult = DialogResult.OK;
		}

		private void CommunicationChanged(object sender, System.EventArgs e)
		{
			if(this.radEthernet.Checked)
			{
				this.grpEthernet.Visible = true;
				this.grpSerial.Visible = false;
			}
			else
			{
				this.grpSerial.Visible = true;
				this.grpEthernet.Visible = false;
			}
		}
		
		/// <summary>
		/// Shared by both text boxes and both radio buttons; the OK and inherited cancel handlers
		/// get the sender but null event args.
		/// </summary>
		private void HandleKeyPress(object sender, KeyPressEventArgs e)
		{
			if (e.KeyChar.Equals((char)Keys.Enter))
				this.butOK_Click(sender, null);
			else if (e.KeyChar.Equals((char)Keys.Escape))
				this.butCancel_Click(sender, null);
		}
	}
}
