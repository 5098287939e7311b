using System;
using RenriTia.Core.GenericException;

namespace RenriTia.RFID.RFIDAppFactory
{
	/// <summary>
	/// Subclass of ListnerException so that handlers catching ListnerException also catch file
	/// errors.
	/// </summary>
	public class FileListnerException:ListnerException
	{
		#region Constructors
		public FileListnerException(string msg) : base(msg)
		{
			
		}
        
		public FileListnerException(string msg,Exception ex):base(msg,ex)
		{
			
		}
        
		public FileListnerException(string msgFormat,params object[] lstParam):base(msgFormat,lstParam)
		{
			
		}
		#endregion Constructors
	}
}
