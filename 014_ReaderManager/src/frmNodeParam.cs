/*
 * Collects a gateway reader ID, a node number, a command format and a tag type for a 485 node.
 * Once all four pass validation, it writes them into GlobalParam's node XML and temp fields.
 * Pressing Enter in any input runs the same checks as the OK button, and Escape runs cancel.
 * Status-bar hints follow focus on the two combo boxes, and the command format starts preselected.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;


namespace ReaderManager
{
	/// <summary>
	/// Dialog for entering the parameters of a 485 node.
	/// </summary>
	public class frmNodeParam : ReaderManager.frmParamTemplate
	{
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.ComboBox cboTagType;
		private System.Windows.Forms.ComboBox cboProtocols;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		public frmNodeParam()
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
				if(components != null)
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		private void InitializeComponent() 
		{
			this.label3 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.cboTagType = new System.Windows.Forms.ComboBox();
			this.cboProtocols = new System.Windows.Forms.ComboBox();
			this.sbpDesc.BeginInit();
			this.SuspendLayout();
			// 
			// stbStatus
			// 
			this.stbStatus.Location = new System.Drawing.Point(0, 183);
			this.stbStatus.Name = "stbStatus";
			// 
			// butCancel
			// 
			this.butCancel.Location = new System.Drawing.Point(186, 152);
			this.butCancel.Name = "butCancel";
			this.butCancel.TabIndex = 4;
			this.butCancel.Click += new System.EventHandler(this.butCancel_Click);
			// 
			// butOK
			// 
			this.butOK.Location = new System.Drawing.Point(74, 152);
			this.butOK.Name = "butOK";
			this.butOK.TabIndex = 3;
			this.butOK.Click += new System.EventHandler(this.butOK_Click);
			// 
			// grpEthernet
			// 
			this.grpEthernet.Name = "grpEthernet";
			this.grpEthernet.Size = new System.Drawing.Size(328, 136);
			// 
			// txtParamValue2
			// 
			this.txtParamValue2.Location = new System.Drawing.Point(155, 44);
			this.txtParamValue2.Name = "txtParamValue2";
			this.txtParamValue2.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.HandleKeyPress);
			// 
			// txtParamValue1
			// 
			this.txtParamValue1.Location = new System.Drawing.Point(155, 12);
			this.txtParamValue1.Name = "txtParamValue1";
			this.txtParamValue1.Size = new System.Drawing.Size(152, 20);
			this.txtParamValue1.KeyPress += new KeyPressEventHandler(HandleKeyPress);
			// 
			// lblParamCaption2
			// 
			this.lblParamCaption2.Location = new System.Drawing.Point(37, 44);
			this.lblParamCaption2.Name = "lblParamCaption2";
			this.lblParamCaption2.Text = "Node";
			// 
			// lblParamCaption1
			// 
			this.lblParamCaption1.Location = new System.Drawing.Point(37, 12);
			this.lblParamCaption1.Name = "lblParamCaption1";
			this.lblParamCaption1.Text = "Gateway Reader";
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(44, 111);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(110, 16);
			this.label3.TabIndex = 22;
			this.label3.Text = "Tag Type";
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(44, 79);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(110, 16);
			this.label2.TabIndex = 21;
			this.label2.Text = "Command Format";
			// 
			// cboTagType
			// 
			this.cboTagType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboTagType.Items.AddRange(new object[] {
															"Any",
															"Philips I-Code SLi",
															"TI Tag-it HF-I",
															"Infineon my-d",
															"Philips I-Code 1",
															"Mifare"});
			this.cboTagType.Location = new System.Drawing.Point(162, 111);
			this.cboTagType.Name = "cboTagType";
			this.cboTagType.Size = new System.Drawing.Size(152, 21);
			this.cboTagType.TabIndex = 2;
			this.cboTagType.KeyPress += new KeyPressEventHandler(HandleKeyPress);
			this.cboTagType.Leave += new System.EventHandler(this.cboTagType_Leave);
			this.cboTagType.Enter += new System.EventHandler(this.cboTagType_Enter);
			// 
			// cboProtocols
			// 
			this.cboProtocols.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboProtocols.Items.AddRange(new object[] {
															  "ABX Standard",
															  "ABX Fast, with CheckSum",
															  "ABX Fast, without CheckSum",
															  "ABX ASCII, with CheckSum",
															  "ABX ASCII, without CheckSum"});
			this.cboProtocols.Location = new System.Drawing.Point(162, 79);
			this.cboProtocols.Name = "cboProtocols";
			this.cboProtocols.Size = new System.Drawing.Size(152, 21);
			this.cboProtocols.TabIndex = 1;
			this.cboProtocols.KeyPress += new KeyPressEventHandler(HandleKeyPress);
			this.cboProtocols.Leave += new System.EventHandler(this.cboProtocols_Leave);
			this.cboProtocols.Enter += new System.EventHandler(this.cboProtocols_Enter);
			// 
			// frmNodeParam
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(344, 207);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.cboTagType);
			this.Controls.Add(this.cboProtocols);
			this.MinimizeBox = false;
			this.Name = "frmNodeParam";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "485 Node Parameters";
			this.Load += new System.EventHandler(this.frmNodeParam_Load);
			this.Controls.SetChildIndex(this.grpEthernet, 0);
			this.Controls.SetChildIndex(this.butOK, 0);
			this.Controls.SetChildIndex(this.butCancel, 0);
			this.Controls.SetChildIndex(this.stbStatus, 0);
			this.Controls.SetChildIndex(this.cboProtocols, 0);
			this.Controls.SetChildIndex(this.cboTagType, 0);
			this.Controls.SetChildIndex(this.label2, 0);
			this.Controls.SetChildIndex(this.label3, 0);
			this.sbpDesc.EndInit();
			this.ResumeLayout(false);

		}
		/// <summary>
		/// Checks run in order and stop at the first failure: both text fields filled, gateway
		/// known, node a number from 0 to 16 inclusive that NotUsedNode accepts for that gateway,
		/// then both combos chosen. Values are stored only when all of these pass.
		/// </summary>
		private void butOK_Click(object sender, System.EventArgs e)
		{
			int Node=0;
			//validate node value
			if (txtParamValue1.Text.Trim() != "" && txtParamValue2.Text.Trim() != "") 
			{
				// The untrimmed text is passed, so a known ID typed with a trailing space fails
				// the match.
				if (!IsValidGateway(txtParamValue1.Text.ToString()))
				{
					SetFocus(txtParamValue1,"Please enter a valid gateway ID!");
					return;
				}
  			
				try
				{
					// Convert.ToInt16 throws on text like "abc" and on "40000", which exceeds a
					// short; the catch below shows the same node message for both.
					Node = Convert.ToInt16(txtParamValue2.Text.ToString());
					if (Node>16 || Node<0) 
					{
						SetFocus(txtParamValue2,"Please enter a valid node number!");
						return;
					}
					if (!GlobalParam.NotUsedNode(txtParamValue1.Text.Trim(),Node))
					{
						SetFocus(txtParamValue2,"Node already used!");
						return;
					}
				}
				catch
				{
					SetFocus(txtParamValue2,"Please enter a valid node number!");
					return;
				}
			} 
			else if (txtParamValue1.Text.Trim() == "" || txtParamValue2.Text.Trim() == "")
			{
				MessageBox.Show("Please enter all the parameter values");
				if (txtParamValue1.Text.Trim() == "")
					txtParamValue1.Focus();
				else
					txtParamValue2.Focus();
				return;
			}

			if (cboProtocols.SelectedIndex == -1)
				SetFocus(cboProtocols,"Select a command format!");
			else if (cboTagType.SelectedIndex == -1)
				SetFocus(cboTagType,"Select a tag type!");
			else
			{
				GlobalParam.TempGateway = txtParamValue1.Text.Trim();
				GlobalParam.TempNode = Node;

				GlobalParam.ChangeXMLTagVaue(ref GlobalParam.xmlFileNodes,"MuxReaderId", txtParamValue1.Text.Trim());
				// NodeNo gets the trimmed text, not the parsed value, so typing "05" stores "05"
				// here while TempNode holds 5.
				GlobalParam.ChangeXMLTagVaue(ref GlobalParam.xmlFileNodes,"NodeNo", txtParamValue2.Text.Trim());
				GlobalParam.ChangeXMLTagVaue(ref GlobalParam.xmlFileNodes,"ABXProtocol", cboProtocols.Text.Trim());
				GlobalParam.ChangeXMLTagVaue(ref GlobalParam.xmlFileNodes,"TagType", cboTagType.Text.Trim());

				// ParamSet and DialogResult are set only after every field has been written.
				GlobalParam.ParamSet=true;
				this.DialogResult = DialogResult.OK;
			}
		}
		/// <summary>
		/// Linear search over gwArray for an exact, case-sensitive ReaderID match; an empty gwArray
		/// rejects every ID.
		/// </summary>
		private bool IsValidGateway(string GatewayReader)
		{
			for (int i = 0; i < GlobalParam.gwArray.Count; i++)
			{
				GateWay buRdrType= (GateWay) GlobalParam.gwArray[i];
				if(buRdrType.ReaderID == GatewayReader)
					return true;
			}
			return false;
		}
		private void cboProtocols_Enter(object sender, System.EventArgs e)
		{
			// Each combo shows its hint on Enter and clears it on Leave.
			stbStatus.Panels[0].Text ="Please select a cammand format";
		}

		private void cboProtocols_Leave(object sender, System.EventArgs e)
		{
			stbStatus.Panels[0].Text ="";
		}

		private void cboTagType_Enter(object sender, System.EventArgs e)
		{
			stbStatus.Panels[0].Text ="Please select a tag type";
		}

		private void cboTagType_Leave(object sender, System.EventArgs e)
		{
			stbStatus.Panels[0].Text ="";
		}

		private void frmNodeParam_Load(object sender, System.EventArgs e)
		{
			// Index 2 preselects "ABX Fast, without CheckSum"; the tag type starts unselected and
			// must be picked before OK succeeds.
			cboProtocols.SelectedIndex = 2;
		}

		private void HandleKeyPress(object sender, KeyPressEventArgs e)
		{
			// Passes null event args to the button handlers; butOK_Click does not read them.
			if (e.KeyChar.Equals((char)Keys.Enter))
				butOK_Click(sender, null);
			else if (e.KeyChar.Equals((char)Keys.Escape))
				butCancel_Click(sender,null);
		}

	}
}
