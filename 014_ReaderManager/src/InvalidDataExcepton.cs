/*
 * Exception type derived from ApplicationException that carries a message and an optional inner
 * exception; the protected constructor supports deserialization.
 */
using System;
using System.Runtime.Serialization;

namespace ReaderManager
{
	/// <summary>
	/// Summary description for InvalidDataExcepton.
	/// </summary>
	public class InvalidDataExcepton : ApplicationException
	{
		public InvalidDataExcepton(string exceptionMessage)
			: base(exceptionMessage)
		{		}

		public InvalidDataExcepton(string exceptionMessage, Exception inner)
			: base(exceptionMessage, inner)
		{		}
		protected InvalidDataExcepton(
			SerializationInfo info, StreamingContext context)
			: base(info, context)
		{}	
	}
}
