using System;
using RenriTia.Core.GenericException;

namespace RenriTia.RFID.RFIDAppFactory
{
	[Serializable]
	public class ListnerException:GenericAppException
	{
		/// <summary>
		/// The message and any inner exception are discarded; the base always receives null.
		/// </summary>
		public ListnerException(string msg) : base(null)
		{

		}

		public ListnerException(string msg,Exception ex):base(null)
		{

		}

		public ListnerException(string msgFormat,params object[] lstParam):base(null)
		{

		}
	}
}
