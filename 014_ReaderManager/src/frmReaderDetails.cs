/*
 * Shows DisplayString in a read-only rich text box, styling lines in blocks. Each line containing
 * "Event Listeners" ends a bold navy block, and the text between such lines is regular blue.
 * Callers set DisplayString before the form loads, and OK closes with DialogResult.OK.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace ReaderManager
{
	/// <summary>
	/// Summary description for frmReaderDetails.
	/// </summary>
	public class frmReaderDetails : System.Windows.Forms.Form
	{
		public System.Windows.Forms.Button cmdOK;
		private System.Windows.Forms.RichTextBox rtxDetails;

		public string DisplayString="";
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public frmReaderDetails()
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
				{
					components.Dispose();
				}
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
			this.cmdOK = new System.Windows.Forms.Button();
			this.rtxDetails = new System.Windows.Forms.RichTextBox();
			this.SuspendLayout();
			// 
			// cmdOK
			// 
			this.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.cmdOK.Location = new System.Drawing.Point(273, 336);
			this.cmdOK.Name = "cmdOK";
			this.cmdOK.Size = new System.Drawing.Size(80, 24);
			this.cmdOK.TabIndex = 10;
			this.cmdOK.Text = "&OK";
			// 
			// rtxDetails
			// 
			this.rtxDetails.Font = new System.Drawing.Font("Courier New", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.rtxDetails.Location = new System.Drawing.Point(8, 8);
			this.rtxDetails.Name = "rtxDetails";
			this.rtxDetails.ReadOnly = true;
			this.rtxDetails.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical;
			this.rtxDetails.Size = new System.Drawing.Size(608, 320);
			this.rtxDetails.TabIndex = 11;
			this.rtxDetails.Text = "";
			// 
			// frmReaderDetails
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(626, 367);
			this.Controls.Add(this.rtxDetails);
			this.Controls.Add(this.cmdOK);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmReaderDetails";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Load += new System.EventHandler(this.frmReaderDetailsLoad);
			this.ResumeLayout(false);

		}
		#endregion

		private void frmReaderDetailsLoad(object sender, System.EventArgs e)
		{
			string strArray = this.DisplayString;
			string[] cmds;
			System.Text.StringBuilder NewBuilder;
			bool boldFont;

			cmds = strArray.Split(new Char[]{'\n'});
			NewBuilder = new System.Text.StringBuilder();
			boldFont = true;

			// Stops before the last split piece, which is empty when the text ends in '\n'. For
			// example, "A\nEvent Listeners x\nB\n" gives "A" and the marker line in bold, then "B"
			// in blue.
			for(int i=0;i<cmds.Length-1;i++)
			{
				if (cmds[i].IndexOf("Event Listeners")!=-1)
					if (boldFont==false)
					{
						rtxDetails.Focus();
						rtxDetails.SelectionColor = Color.Blue;
						rtxDetails.SelectionFont = new Font("Courier New",(float)8.0,FontStyle.Regular);
						rtxDetails.SelectedText = NewBuilder.ToString();

						// Moves the caret to the end so the next SelectedText appends rather than
						// overwriting.
						rtxDetails.SelectionStart=rtxDetails.Text.Length ;
						NewBuilder.Remove(0, NewBuilder.ToString().Length);

						boldFont=true;

					}


				// Lines equal to "--\r" are dropped; Trim removes the '\r' from the others before
				// '\n' is re-added.
				if (cmds[i].ToString() !="--"+"\r")
				{
					NewBuilder.Append(cmds[i].Trim());
					NewBuilder.Append("\n");
				}

				// The marker line has just been appended, so it closes the bold block.
				if (cmds[i].IndexOf("Event Listeners")!=-1)
					if (boldFont==true)
					{
						rtxDetails.Focus();
						rtxDetails.SelectionColor = Color.Navy;
						rtxDetails.SelectionFont = new Font("Courier New",(float)8.0,FontStyle.Bold);
						rtxDetails.SelectedText = NewBuilder.ToString();

						rtxDetails.SelectionStart=rtxDetails.Text.Length ;
						NewBuilder.Remove(0, NewBuilder.ToString().Length);

						boldFont=false;

					}
			}
			// Flushes the remainder in the current style, which is bold navy when no marker line
			// was found.
			rtxDetails.Focus();
			rtxDetails.SelectionColor = ((boldFont == true) ? Color.Navy : Color.Blue);
			rtxDetails.SelectionFont = new Font("Courier New",(float)8.0,((boldFont == true) ? FontStyle.Bold : FontStyle.Regular));
			rtxDetails.SelectedText = NewBuilder.ToString();

			rtxDetails.SelectionStart=rtxDetails.Text.Length ;
			NewBuilder.Remove(0, NewBuilder.ToString().Length);

		}
	}
}
