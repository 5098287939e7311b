/*
 * Exception type derived from ApplicationException that stores only a message and an optional
 * inner exception, and has a protected constructor for rebuilding it during deserialization.
 */
using System;
using System.Runtime.Serialization;

namespace ReaderManager
{
	/// <summary>
	/// Summary description for ReaderNotConnectedExcepton.
	/// </summary>
	public class ReaderNotConnectedExcepton : ApplicationException
	{
		public ReaderNotConnectedExcepton(string exceptionMessage)
			: base(exceptionMessage)
		{		}

		public ReaderNotConnectedExcepton(string exceptionMessage, Exception inner)
			: base(exceptionMessage, inner)
		{		}

		protected ReaderNotConnectedExcepton(
			SerializationInfo info, StreamingContext context)
			: base(info, context)
		{}		
	}
}
