/*
 * Exception type derived from ApplicationException that holds just a message and an optional inner
 * exception, with a protected constructor used when the exception is deserialized.
 */
using System;
using System.Runtime.Serialization;

namespace ReaderManager
{
	/// <summary>
	/// Summary description for DataMismatchException.
	/// </summary>
	public class DataMismatchException : ApplicationException
	{
		public DataMismatchException(string exceptionMessage)
			: base(exceptionMessage)
		{		}

		public DataMismatchException(string exceptionMessage, Exception inner)
			: base(exceptionMessage, inner)
		{		}
		protected DataMismatchException(
			SerializationInfo info, StreamingContext context)
			: base(info, context)
		{}	
	}
}
