/*
 * Collects the COM port and baud rate for a new EMS 232 reader. It reuses the template's OK,
 * Cancel and status bar, and hides the Ethernet group behind a serial group of the same size and
 * position. Nothing is stored until all three checks pass.
 */
namespace ReaderManager
{
	using System;
	using System.Windows.Forms;

	/// <summary>
	/// Dialog for a new EMS 232 reader's serial settings; on OK it writes the COM port and baud
	/// rate into GlobalParam.xmlFile232Nodes and the COM port into GlobalParam.TempCOM.
	/// </summary>
	public class frm232Param : frmParamTemplate
	{
		private GroupBox grpSerial;
		private Label label2;
		private ComboBox cboCOM;
		private Label label3;
		private ComboBox cboBaudRate;

		public frm232Param()
		{
			InitializeComponent();
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.grpSerial = new System.Windows.Forms.GroupBox();
			this.cboBaudRate = new System.Windows.Forms.ComboBox();
			this.label3 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.cboCOM = new System.Windows.Forms.ComboBox();
			((System.ComponentModel.ISupportInitialize)(this.sbpDesc)).BeginInit();
			this.grpSerial.SuspendLayout();
			this.SuspendLayout();
			// 
			// butOK
			// 
			this.butOK.Click += new System.EventHandler(this.butOK_Click);
			// 
			// grpEthernet
			// 
			this.grpEthernet.Visible = false;
			// 
			// grpSerial
			// 
			this.grpSerial.Controls.Add(this.cboBaudRate);
			this.grpSerial.Controls.Add(this.label3);
			this.grpSerial.Controls.Add(this.label2);
			this.grpSerial.Controls.Add(this.cboCOM);
			this.grpSerial.Location = new System.Drawing.Point(8, 8);
			this.grpSerial.Name = "grpSerial";
			this.grpSerial.Size = new System.Drawing.Size(328, 96);
			this.grpSerial.TabIndex = 0;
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
			this.cboBaudRate.TabIndex = 2;
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(44, 46);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(80, 16);
			this.label3.Text = "Baud Rate";
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(44, 14);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(92, 16);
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
			this.cboCOM.TabIndex = 1;
			// 
			// frm232Param
			// 
			this.Controls.Add(this.grpSerial);
			this.Name = "frm232Param";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "EMS 232 Reader Parameters";
			((System.ComponentModel.ISupportInitialize)(this.sbpDesc)).EndInit();
			this.grpSerial.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion

		private void butOK_Click(object sender, System.EventArgs e)
		{
			// The checks run in order: a port is chosen, the port is free, a baud rate is chosen.
			// Each failure puts its message in the status bar and returns. DialogResult is then
			// left unset, so the dialog stays open.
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
			// TempCOM gets the trimmed port name, but the XML node gets the combo's untrimmed
			// Text.
			GlobalParam.TempCOM = this.cboCOM.Text.Trim();
			GlobalParam.ChangeXMLTagVaue(ref GlobalParam.xmlFile232Nodes, "ComPort", this.cboCOM.Text);
			GlobalParam.ChangeXMLTagVaue(ref GlobalParam.xmlFile232Nodes, "BaudRate", this.cboBaudRate.Text);
			GlobalParam.ParamSet = true;
			this.DialogResult = DialogResult.OK;
		}
	}
}
