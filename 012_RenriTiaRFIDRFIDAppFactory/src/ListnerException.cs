/*
 * Exception for listener errors; the format constructor builds its message with string.Format
 * before passing it to GenericAppException.
 */
using System;
using RenriTia.Core.GenericException;

namespace RenriTia.RFID.RFIDAppFactory
{
	[Serializable]
	public class ListnerException:GenericAppException
	{
		public ListnerException(string msg) : base(msg)
		{

		}

		public ListnerException(string msg,Exception ex):base(msg,ex)
		{

		}

		public ListnerException(string msgFormat,params object[] lstParam):base(string.Format(msgFormat,lstParam))
		{

		}
	}
}
