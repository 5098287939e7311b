/*
 * Exception type derived from ApplicationException that carries only a message and an optional
 * inner exception; the protected constructor lets it be rebuilt during deserialization.
 */
using System;
using System.Runtime.Serialization;

namespace ReaderManager
{
	/// <summary>
	/// Summary description for DataLengthExcepton.
	/// </summary>
	public class DataLengthExcepton: ApplicationException
	{
		public DataLengthExcepton(string exceptionMessage)
			: base(exceptionMessage)
		{		}

		public DataLengthExcepton(string exceptionMessage, Exception inner)
			: base(exceptionMessage, inner)
		{		}

		protected DataLengthExcepton(
			SerializationInfo info, StreamingContext context)
			: base(info, context)
		{}		
	}
}
