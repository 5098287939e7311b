/*
 * Shared layout for the reader parameter dialogs: two caption and value pairs, OK, Cancel, and a
 * one-panel status bar. Derived dialogs hide or fill these parts and use SetFocus to report a bad
 * value.
 */
namespace ReaderManager
{
	using System;
	using System.Drawing;
	using System.Windows.Forms;

	/// <summary>
	/// Base of the reader parameter dialogs: two captioned values in the Ethernet group, OK and
	/// Cancel, and a status bar that tells what is wrong with a value.
	/// </summary>
	public class frmParamTemplate : Form
	{
		protected StatusBar stbStatus;
		protected StatusBarPanel sbpDesc;
		/// <summary>
		/// No Click handler is attached here; each derived dialog wires its own, as frm232Param
		/// does.
		/// </summary>
		protected Button butOK;
		protected Button butCancel;
		protected GroupBox grpEthernet;
		protected Label lblParamCaption1;
		protected Label lblParamCaption2;
		/// <summary>
		/// This box is internal while its sibling is protected, so code outside the derived
		/// dialogs, such as the tests, sets it directly.
		/// </summary>
		internal TextBox txtParamValue1;
		protected TextBox txtParamValue2;

		public frmParamTemplate()
		{
			InitializeComponent();
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.stbStatus = new System.Windows.Forms.StatusBar();
			this.sbpDesc = new System.Windows.Forms.StatusBarPanel();
			this.butOK = new System.Windows.Forms.Button();
			this.butCancel = new System.Windows.Forms.Button();
			this.grpEthernet = new System.Windows.Forms.GroupBox();
			this.lblParamCaption1 = new System.Windows.Forms.Label();
			this.lblParamCaption2 = new System.Windows.Forms.Label();
			this.txtParamValue1 = new System.Windows.Forms.TextBox();
			this.txtParamValue2 = new System.Windows.Forms.TextBox();
			((System.ComponentModel.ISupportInitialize)(this.sbpDesc)).BeginInit();
			this.grpEthernet.SuspendLayout();
			this.SuspendLayout();
			// 
			// stbStatus
			// 
			this.stbStatus.Location = new System.Drawing.Point(0, 151);
			this.stbStatus.Name = "stbStatus";
			this.stbStatus.Panels.AddRange(new System.Windows.Forms.StatusBarPanel[] { this.sbpDesc });
			this.stbStatus.ShowPanels = true;
			this.stbStatus.Size = new System.Drawing.Size(344, 24);
			this.stbStatus.TabIndex = 5;
			// 
			// sbpDesc
			// 
			this.sbpDesc.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring;
			this.sbpDesc.Width = 328;
			// 
			// butOK
			// 
			this.butOK.Location = new System.Drawing.Point(72, 112);
			this.butOK.Name = "butOK";
			this.butOK.TabIndex = 3;
			this.butOK.Text = "&OK";
			// 
			// butCancel
			// 
			this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.butCancel.Location = new System.Drawing.Point(184, 112);
			this.butCancel.Name = "butCancel";
			this.butCancel.TabIndex = 4;
			this.butCancel.Text = "&Cancel";
			// 
			// grpEthernet
			// 
			this.grpEthernet.Controls.Add(this.lblParamCaption1);
			this.grpEthernet.Controls.Add(this.txtParamValue1);
			this.grpEthernet.Controls.Add(this.lblParamCaption2);
			this.grpEthernet.Controls.Add(this.txtParamValue2);
			this.grpEthernet.Location = new System.Drawing.Point(8, 8);
			this.grpEthernet.Name = "grpEthernet";
			this.grpEthernet.Size = new System.Drawing.Size(328, 96);
			this.grpEthernet.TabIndex = 0;
			this.grpEthernet.TabStop = false;
			// 
			// lblParamCaption1
			// 
			this.lblParamCaption1.Location = new System.Drawing.Point(44, 20);
			this.lblParamCaption1.Name = "lblParamCaption1";
			this.lblParamCaption1.Size = new System.Drawing.Size(100, 16);
			// 
			// txtParamValue1
			// 
			this.txtParamValue1.Location = new System.Drawing.Point(148, 20);
			this.txtParamValue1.Name = "txtParamValue1";
			this.txtParamValue1.Size = new System.Drawing.Size(136, 20);
			this.txtParamValue1.TabIndex = 1;
			// 
			// lblParamCaption2
			// 
			this.lblParamCaption2.Location = new System.Drawing.Point(44, 52);
			this.lblParamCaption2.Name = "lblParamCaption2";
			this.lblParamCaption2.Size = new System.Drawing.Size(100, 16);
			// 
			// txtParamValue2
			// 
			this.txtParamValue2.Location = new System.Drawing.Point(148, 52);
			this.txtParamValue2.Name = "txtParamValue2";
			this.txtParamValue2.Size = new System.Drawing.Size(136, 20);
			this.txtParamValue2.TabIndex = 2;
			// 
			// frmParamTemplate
			// 
			this.AcceptButton = this.butOK;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.butCancel;
			this.ClientSize = new System.Drawing.Size(344, 175);
			this.Controls.Add(this.grpEthernet);
			this.Controls.Add(this.butOK);
			this.Controls.Add(this.butCancel);
			this.Controls.Add(this.stbStatus);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.Name = "frmParamTemplate";
			((System.ComponentModel.ISupportInitialize)(this.sbpDesc)).EndInit();
			this.grpEthernet.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion

		protected void butCancel_Click(object sender, EventArgs e)
		{
			this.DialogResult = DialogResult.Cancel;
		}

		/// <summary>Tells the user in the status bar what is wrong and puts the focus on the control.</summary>
		protected void SetFocus(Control control, string message)
		{
			// Only reports the problem; the dialog's result is left as it was, so the form stays
			// open.
			sbpDesc.Text = message;
			control.Focus();
		}
	}
}
