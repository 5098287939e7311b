// Stand-in for the Crystal Reports viewer control: shows the report's title and the rows its query
// returns, run through System.Data.SqlClient with the program's ConnectionString setting and the
// report's database logon; a database error is shown instead of the rows.
using System;
using System.Configuration;
using System.Data;
using System.Data.SqlClient;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;

namespace CrystalDecisions.Windows.Forms
{
	public class CrystalReportViewer : UserControl
	{
		private readonly Label title = new Label();
		private readonly DataGridView rows = new DataGridView();
		private object reportSource;

		public CrystalReportViewer()
		{
			title.Dock = DockStyle.Top;
			title.Height = 32;
			title.Font = new System.Drawing.Font(Font.FontFamily, 12, System.Drawing.FontStyle.Bold);
			rows.Dock = DockStyle.Fill;
			rows.ReadOnly = true;
			rows.AllowUserToAddRows = false;
			Controls.Add(rows);
			Controls.Add(title);
		}

		public int ActiveViewIndex { get; set; }

		public object ReportSource
		{
			get { return reportSource; }
			set
			{
				reportSource = value;
				ReportDocument report = value as ReportDocument;
				if (report != null)
					Show(report);
			}
		}

		private void Show(ReportDocument report)
		{
			title.Text = report.Title;
			rows.DataSource = null;
			try
			{
				SqlConnectionStringBuilder connection = new SqlConnectionStringBuilder(ConfigurationManager.AppSettings["ConnectionString"]);
				if (report.DatabaseUser != null)
				{
					connection.UserID = report.DatabaseUser;
					connection.Password = report.DatabasePassword;
				}
				DataTable table = new DataTable();
				using (SqlDataAdapter adapter = new SqlDataAdapter(report.Query, connection.ConnectionString))
					adapter.Fill(table);
				rows.DataSource = table;
			}
			catch (Exception ex)
			{
				title.Text = report.Title + " - " + ex.Message;
			}
		}
	}
}
