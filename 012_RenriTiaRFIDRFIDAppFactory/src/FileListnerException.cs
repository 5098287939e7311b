using System;
using RenriTia.Core.GenericException;

namespace RenriTia.RFID.RFIDAppFactory
{
	/// <summary>
	/// Subclass of ListnerException so that handlers catching ListnerException also catch file
	/// errors; every constructor passes null, so the message is lost.
	/// </summary>
	public class FileListnerException:ListnerException
	{
		#region Constructors
		public FileListnerException(string msg) : base(null)
		{
			
		}
        
		public FileListnerException(string msg,Exception ex):base(null)
		{
			
		}
        
		public FileListnerException(string msgFormat,params object[] lstParam):base(null)
		{
			
		}
		#endregion Constructors
	}
}
