/*
 * Dialog for the gateway's IP address and port, using the caption and text-box layout inherited
 * from frmParamTemplate. butOK_Click checks that both fields are filled, the address passes
 * GlobalParam.IsIPAddress, the port parses as an unsigned 16-bit number and the pair passes
 * GlobalParam.NotUsedIP. It then stores trimmed copies in GlobalParam.TempIP and TempPort, writes
 * the untrimmed text to the RFIDHostIp and RFIDHostPort tags of xmlFileGateWay, sets ParamSet and
 * closes with OK. Enter and Escape in either text box act as OK and cancel.
 */
namespace ReaderManager
{
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using System.Windows.Forms;
	
	using System.Xml.Serialization;
	using RenriTia.RFID;

	public class frmGatewayParam : frmParamTemplate
	{
		#region Constructors
		private System.ComponentModel.IContainer components = null;

		public frmGatewayParam()
		{
			InitializeComponent();
		}
		#endregion

		#region Dispose
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if( components != null )
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		#endregion

		/// <summary>
		/// The controls are inherited and not created here; only names, captions, sizes and event
		/// wiring are set.
		/// </summary>
		private void InitializeComponent()
		{
			((System.ComponentModel.ISupportInitialize)(this.sbpDesc)).BeginInit();
			this.stbStatus.Location = new System.Drawing.Point(0, 151);
			this.stbStatus.Name = "stbStatus";
			this.butCancel.Name = "butCancel";
			this.butOK.Name = "butOK";
			this.butOK.Click += new System.EventHandler(this.butOK_Click);
			this.grpEthernet.Name = "grpEthernet";
			this.txtParamValue2.Name = "txtParamValue2";
			this.txtParamValue2.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.HandleKeyPress);
			this.txtParamValue1.Name = "txtParamValue1";
			this.txtParamValue1.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.HandleKeyPress);
			this.lblParamCaption2.Name = "lblParamCaption2";
			this.lblParamCaption2.Text = "Port Number";
			this.lblParamCaption1.Name = "lblParamCaption1";
			this.lblParamCaption1.Text = "Gateway IP";
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(344, 175);
			this.Name = "frmGatewayParam";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Gateway Parameters";
			((System.ComponentModel.ISupportInitialize)(this.sbpDesc)).EndInit();

		}

		private void butOK_Click(object sender, System.EventArgs e)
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
					// Parse result is discarded; a port above 65535, negative or non-numeric text
					// throws and is reported as invalid.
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
			GlobalParam.TempIP = this.txtParamValue1.Text.Trim();
			GlobalParam.TempPort = this.txtParamValue2.Text.Trim();
			GlobalParam.ChangeXMLTagVaue(ref GlobalParam.xmlFileGateWay, "RFIDHostIp", this.txtParamValue1.Text);
			GlobalParam.ChangeXMLTagVaue(ref GlobalParam.xmlFileGateWay, "RFIDHostPort", this.txtParamValue2.Text);
			GlobalParam.ParamSet = true;
			this.DialogResult = DialogResult.OK;
		}

		private void HandleKeyPress(object sender, KeyPressEventArgs e)
		{
			if (e.KeyChar.Equals((char)Keys.Enter))
				this.butOK_Click(sender, null);
			else if (e.KeyChar.Equals((char)Keys.Escape))
				this.butCancel_Click(sender, null);
		}
	}
}
