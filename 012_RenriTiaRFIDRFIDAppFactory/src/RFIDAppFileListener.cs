using System;
using System.IO;
using System.Xml;
using RenriTia.Core.Logger;
using RenriTia.RFID.KTRFIDApp;
using Listner = RenriTia.Application.ListnerApplication;

namespace RenriTia.RFID.RFIDAppFactory
{
	/// <summary>
	/// File-writing listener: the tags go as text to the file that its configuration names
	/// (FileListnerSettings Location), which starts over once it has reached Size bytes.
	/// </summary>
	public class RFIDAppFileListener : RenriTia.RFID.RFIDAppFactory.RFIDAppBaseListener
	{
		#region Constructors
		public RFIDAppFileListener(IRFIDFilterFactory filterFactory,string appId,string configBasePath) : base(filterFactory,appId,configBasePath)
		{
		}

		public RFIDAppFileListener(IRFIDFilterFactory filterFactory,string appId,Stream configStream, string configBasePath) : base(filterFactory,appId,configStream,configBasePath)
		{
			
		}
		#endregion Constructors

		#region Methods
		/// <summary>
		/// Starts the file over once it has reached mFileSize bytes (0: no limit).
		/// </summary>
		private void CheckToTruncateFile()
		{
			if(mFileSize > 0 && m_StrWriter.BaseStream.Length >= mFileSize)
			{
				m_StrWriter.Close();
				m_StrWriter = new StreamWriter(m_FileLocation,false);
			}
		}

		/// <summary>
		/// No tags are written while the configuration is replaced; LoadConfigFile closes the
		/// old file and opens the new one.
		/// </summary>
		public override void SetFilterConfiguration(Stream configStream)
		{
			lock(this)
			{
				base.SetFilterConfiguration(configStream);
			}
		}

		public override void LoadConfigFile(XmlDocument xDoc)
		{
			base.LoadConfigFile(xDoc);
			XmlElement settings = (XmlElement)xDoc.SelectSingleNode("/ListnerAppConfig/FileListnerSettings");
			if(settings == null)
				throw new FileListnerException("The configuration of {0} has no FileListnerSettings.",AppId);
			m_FileLocation = Path.Combine(BasePath,settings.GetAttribute("Location"));
			mFileSize = settings.GetAttribute("Size").Length > 0 ? Convert.ToUInt32(settings.GetAttribute("Size")) : 0;
			CloseInfo();
			m_StrWriter = new StreamWriter(m_FileLocation,true);
		}

		/// <summary>
		/// Writes the tags to the file.
		/// </summary>
		public override void EvtDataHandler(Listner.TAGWrapper[] wsTags)
		{
			lock(this)
			{
				try
				{
					m_strData = ParseWsTag(wsTags);
					CheckToTruncateFile();
					m_StrWriter.WriteLine(CurrentDateTime());
					m_StrWriter.Write(m_strData);
					m_StrWriter.Flush();
				}
				catch(Exception ex)
				{
					throw new FileListnerException("Could not write to " + m_FileLocation + ". " + ex.Message,ex);
				}
			}
			base.EvtDataHandler(wsTags);
		}
		
		public override void CloseInfo()
		{
			lock(this)
			{
				if(m_StrWriter != null)
					m_StrWriter.Close();
				m_StrWriter = null;
			}
			base.CloseInfo();
		}
		#endregion Methods

		#region FileSpecificProperties
		private string m_FileLocation;
		private StreamWriter m_StrWriter;
		private      uint         mFileSize;
		private static readonly ITraceLog m_Log = TraceLogManager.GetLogger(typeof(RFIDAppFileListener));
		#endregion FileSpecificProperties
	}
}
