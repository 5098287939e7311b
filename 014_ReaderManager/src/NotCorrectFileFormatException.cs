/*
 * Exception type derived from ApplicationException with message and inner-exception constructors,
 * plus a protected constructor used to restore it from serialized data.
 */
using System;
using System.Runtime.Serialization;


namespace ReaderManager
{
	/// <summary>
	/// Summary description for NotCorrectFileFormatException.
	/// </summary>
	public class NotCorrectFileFormatException : ApplicationException
	{
		public NotCorrectFileFormatException(string exceptionMessage)
			: base(exceptionMessage)
		{		}

		public NotCorrectFileFormatException(string exceptionMessage, Exception inner)
			: base(exceptionMessage, inner)
		{		}
		protected NotCorrectFileFormatException(
			SerializationInfo info, StreamingContext context)
			: base(info, context)
		{}	
	}
}
