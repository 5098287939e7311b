/*
 * Exception type derived from ApplicationException that adds no fields of its own: a message, an
 * optional inner exception, and a protected constructor for deserialization.
 */
using System;
using System.Runtime.Serialization;

namespace ReaderManager
{
	/// <summary>
	/// Summary description for FailedToConnectExcepton.
	/// </summary>
	public class FailedToConnectExcepton : ApplicationException
	{
		public FailedToConnectExcepton(string exceptionMessage)
			: base(exceptionMessage)
		{		}

		public FailedToConnectExcepton(string exceptionMessage, Exception inner)
			: base(exceptionMessage, inner)
		{		}

		protected FailedToConnectExcepton(
			SerializationInfo info, StreamingContext context)
			: base(info, context)
		{}		
	}
}
