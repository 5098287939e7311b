// Stand-in for the Crystal Reports engine: a report document reads its definition, a plain XML file
// embedded in the report class's own assembly under the report's ResourceName:
//   <Report Title="..."><Section Name="..."/>...<Query>SELECT ...</Query></Report>
// and keeps the database logon that its query runs with.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Xml;

namespace CrystalDecisions.CrystalReports.Engine
{
	public class ReportDocument : Component
	{
		private XmlDocument definition;
		private ReportDefinition reportDefinition;

		public virtual string ResourceName { get; set; }

		public string DatabaseUser { get; private set; }
		public string DatabasePassword { get; private set; }

		/// <summary>
		/// In this stub the logon is only stored for the viewer stub to read; the Crystal Reports
		/// engine applies it to the report's database connections.
		/// </summary>
		public void SetDatabaseLogon(string user, string password)
		{
			DatabaseUser = user;
			DatabasePassword = password;
		}

		/// <summary>The report's definition, loaded from the report class's own assembly.</summary>
		public XmlDocument Definition
		{
			get
			{
				if (definition == null)
				{
					string name = null;
					foreach (string resource in GetType().Assembly.GetManifestResourceNames())
						if (resource == ResourceName || resource.EndsWith("." + ResourceName))
							name = resource;
					if (name == null)
						throw new FileNotFoundException("Report definition " + ResourceName + " is not in " + GetType().Assembly.GetName().Name);
					definition = new XmlDocument();
					using (Stream stream = GetType().Assembly.GetManifestResourceStream(name))
						definition.Load(stream);
				}
				return definition;
			}
		}

		public string Title
		{
			get { return Definition.DocumentElement.GetAttribute("Title"); }
		}

		public string Query
		{
			get { return Definition.SelectSingleNode("/Report/Query").InnerText; }
		}

		public ReportDefinition ReportDefinition
		{
			get
			{
				if (reportDefinition == null)
				{
					List<Section> sections = new List<Section>();
					foreach (XmlElement e in Definition.SelectNodes("/Report/Section"))
						sections.Add(new Section(e.GetAttribute("Name")));
					reportDefinition = new ReportDefinition(sections);
				}
				return reportDefinition;
			}
		}
	}

	public class ReportClass : ReportDocument
	{
	}

	public class ReportDefinition
	{
		private readonly List<Section> sections;

		internal ReportDefinition(List<Section> sections)
		{
			this.sections = sections;
		}

		public Sections Sections { get { return new Sections(sections); } }
	}

	public class Sections
	{
		private readonly List<Section> sections;

		internal Sections(List<Section> sections)
		{
			this.sections = sections;
		}

		public Section this[int index] { get { return sections[index]; } }
	}

	public class Section
	{
		internal Section(string name)
		{
			Name = name;
		}

		public string Name { get; private set; }
	}
}

namespace CrystalDecisions.Shared
{
	/// <summary>
	/// In this stub the class has no members, unlike the Crystal Reports class, which carries the
	/// export format and destination settings.
	/// </summary>
	public class ExportOptions
	{
	}

	public class RequestContext
	{
	}
}

namespace CrystalDecisions.ReportSource
{
	using CrystalDecisions.CrystalReports.Engine;
	using CrystalDecisions.Shared;

	public interface ICachedReport
	{
		bool IsCacheable { get; set; }
		bool ShareDBLogonInfo { get; set; }
		TimeSpan CacheTimeOut { get; set; }
		ReportDocument CreateReport();
		string GetCustomizedCacheKey(RequestContext request);
	}

	public static class CachedReportConstants
	{
		public static readonly TimeSpan DEFAULT_TIMEOUT = TimeSpan.FromHours(6);
	}
}
