/*
 * A user control that edits a list of byte values in a one-column grid and returns them as an
 * object array. The constructor builds a DataSet holding one table, "objectArray", with a single
 * byte column "Data", and binds the grid to that table. RowsCount adds zero-filled rows or deletes
 * rows from the end to reach a requested length. ValidateData checks the row count against the
 * MinArraySize and MaxArraySize bounds. GetDataArray copies the first column of each row into the
 * result.
 */
using System;
using System.Drawing;
using System.Data;
using System.Windows.Forms;

namespace RenriTia.Tools.WebServiceClient
{
	public class CtlArrayInput : System.Windows.Forms.UserControl
	{
		private System.Windows.Forms.DataGrid dataGridInput;
		private DataSet m_dsobjectArray;
		private int minArraySize;
		private int maxArraySize;
		private int NoOfRows = 0;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public CtlArrayInput()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

			// Must run after InitializeComponent, because it binds the grid that method creates.
			SetDataGrid();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing && components != null )
				components.Dispose();
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			dataGridInput = new System.Windows.Forms.DataGrid();
			((System.ComponentModel.ISupportInitialize)(dataGridInput)).BeginInit();
			this.SuspendLayout();
			// 
			// dataGridInput
			// 
			dataGridInput.DataMember = "";
			dataGridInput.Dock = System.Windows.Forms.DockStyle.Fill;
			dataGridInput.HeaderForeColor = System.Drawing.SystemColors.ControlText;
			dataGridInput.Location = new System.Drawing.Point(0, 0);
			dataGridInput.Name = "dataGridInput";
			dataGridInput.Size = new System.Drawing.Size(105, 125);
			dataGridInput.TabIndex = 0;
			// 
			// CtlArrayInput
			// 
			this.Controls.Add(this.dataGridInput);
			this.Name = "CtlArrayInput";
			this.Size = new System.Drawing.Size(105, 125);
			((System.ComponentModel.ISupportInitialize)(dataGridInput)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		private void SetDataGrid()
		{
			try
			{
				makeDataSet();
				dataGridInput.DataSource = m_dsobjectArray.Tables["objectArray"];
                
				DataGridTableStyle tableStyle = new DataGridTableStyle();
				tableStyle.AllowSorting = false;
				// The mapping name must equal the table name for the style to apply to the bound
				// table.
				tableStyle.MappingName = "objectArray";
				tableStyle.RowHeaderWidth = 10;

				dataGridInput.TableStyles.Add(tableStyle);

				GridColumnStylesCollection columns = tableStyle.GridColumnStyles;

				// Index 0 is the single "Data" column.
				columns[0].Width = 70;

			}
			catch (ApplicationException e)
			{
				throw e;
			}
		}

		private void makeDataSet()
		{
			try
			{
				// set column type
				Type columnType = typeof(byte);

				// Reuses an existing DataSet if there is one, so the table is added to it.
				if (m_dsobjectArray == null)
					m_dsobjectArray = new DataSet("dsLocal");

				//Add new Table
				
				DataTable dt = new DataTable("objectArray");
				
				// Typing the column as byte limits each cell to 0 through 255.
				DataColumn dcBytes = new DataColumn("Data", columnType);
				dcBytes.DefaultValue = 0;
				dt.Columns.Add(dcBytes);
				
				m_dsobjectArray.Tables.Add(dt);
			}
			catch (ApplicationException e)
			{
				throw e;
			}
		}


		public object[] GetDataArray()
		{
			// Returns null, not an empty array, when no DataSet exists.
			if (m_dsobjectArray == null) return null;

			DataTable table = m_dsobjectArray.Tables[0];
			object[] dataArray = null;
			
			try
			{
				// The array length equals the row count, so a table with no rows gives an empty
				// array.
				dataArray = new object[table.Rows.Count];

				int i = 0;
				foreach (DataRow row in table.Rows)
					dataArray[i++] = row[0];

			}
			catch (ApplicationException ex)
			{
				throw ex;
			}

			return dataArray;
		}

		public bool ValidateData(out string msgString)
		{
			msgString = "";

			if (m_dsobjectArray == null)
			{
				msgString = "No data";
				return false;
			}
			// The bounds are checked for consistency before the row count is compared against
			// them.
			if (maxArraySize < minArraySize)
			{
				msgString = String.Format("MaxArraySize ({0}) should be greater than MinArraySize ({1})",maxArraySize, minArraySize);
				return false;
			}

			DataTable table = m_dsobjectArray.Tables[0];
			int byteCount = table.Rows.Count;
			// Example: with MinArraySize 2, MaxArraySize 4 and one row, this returns false with
			// "Enter minimum 2 value(s)".
			if (byteCount < minArraySize)
			{
				msgString = "Enter minimum " + minArraySize + " value(s)";
				return false;
			}
			
			if (byteCount > maxArraySize)
			{
				msgString = "Enter maximum " + maxArraySize + " value(s)";
				return false;
			}

			return true;
		}

		public int MinArraySize
		{
			set
			{minArraySize = value;}
			get 
			{return minArraySize;}
		}
		
		public int MaxArraySize
		{
			set
			{maxArraySize = value;}
			get 
			{return maxArraySize;}
		}


		public int RowsCount
		{
			set
			{
				// A MaxArraySize of zero or less turns off the upper-limit check.
				if(maxArraySize > 0)
					if(value > maxArraySize)
						throw new ApplicationException("Write Length exceeds the specified limit.");

				NoOfRows = m_dsobjectArray.Tables[0].Rows.Count;

				if(NoOfRows < value)
				{
					// Example: with 3 rows and a value of 5, rows at indexes 3 and 4 are added
					// with a value of 0.
					for(int i= NoOfRows; i < value; i++)
					{
						DataRow row = m_dsobjectArray.Tables[0].NewRow();
						row[0] = 0;
						m_dsobjectArray.Tables[0].Rows.Add(row);
					}
				}
				else if(NoOfRows > value)
				{
					// Deletes from the last row backwards. Example: with 3 rows and a value of 1,
					// it deletes index 2 and then index 1.
					for(int i= NoOfRows-1; i >= value; i--)
					{
						m_dsobjectArray.Tables[0].Rows[i].Delete();
					}
				}

				NoOfRows = value;
			}
		}
	}
}
