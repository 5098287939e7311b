using System.IO;
using System.Xml;
using RenriTia.Core.Logger;
using RenriTia.RFID.KTRFIDApp;

namespace RenriTia.RFID.RFIDAppFactory
{
	/// <summary>
	/// File-writing listener; its constructors pass nulls to the base, so filterFactory, appId,
	/// configStream and configBasePath are all discarded.
	/// </summary>
	public class RFIDAppFileListener : RenriTia.RFID.RFIDAppFactory.RFIDAppBaseListener
	{
		#region Constructors
		public RFIDAppFileListener(IRFIDFilterFactory filterFactory,string appId,string configBasePath) : base(null,null,null)
		{
		}

		public RFIDAppFileListener(IRFIDFilterFactory filterFactory,string appId,Stream configStream, string configBasePath) : base(null,null,null)
		{
			
		}
		#endregion Constructors

		#region Methods
		/// <summary>
		/// Empty body, so the output file is never truncated whatever mFileSize holds.
		/// </summary>
		private void CheckToTruncateFile()
		{
		}

		public override void SetFilterConfiguration(Stream configStream)
		{
		}

		public override void LoadConfigFile(XmlDocument xDoc)
		{

		}

		/// <summary>
		/// Overrides the base tag handler but also does nothing, so tags are never written to
		/// m_StrWriter.
		/// </summary>
		public override void EvtDataHandler(TAGWrapper[] wsTags)
		{
		}
		
		public override void CloseInfo()
		{

		}
		#endregion Methods

		#region FileSpecificProperties
		private string m_FileLocation;
		private StreamWriter m_StrWriter;
		private      uint         mFileSize;
		private static readonly ITraceLog m_Log;
		#endregion FileSpecificProperties
	}
}
