/*
 * Data types for per-client tracking in the tag queue and for the data-loss notification the
 * listener logs.
 */
using System;
using RenriTia.Core.GenericException;

namespace RenriTia.Application.ListnerApplication
{
	/// <summary>
	/// The constructor also sets dataLossHandlerDel to null because a struct constructor must
	/// assign every field.
	/// </summary>
	public struct ConnectionInfo
	{
		public	string	connectionID;
		public	bool	isOverWritten;
		public	int		readIndex;
		public	DataLossEventHandler dataLossHandlerDel;

		public	ConnectionInfo(string connectionID ,bool isOverWritten, int readIndex)
		{
			this.connectionID	=	connectionID;
			this.isOverWritten	=	isOverWritten;
			this.readIndex		=	readIndex;
			dataLossHandlerDel	=	null;
		}
	}

	/// <summary>
	/// Carries the overwritten tag; the listener formats and logs tagOverWritten.
	/// </summary>
	public class DataLossEventArgs : EventArgs
	{
		public	string			dataLossEventId;
		public	string			connectionID;
		public	TAGWrapper	tagOverWritten;

		public	DataLossEventArgs(string connectionID,TAGWrapper tagOverWritten,string dataLossEventId)
		{
			this.connectionID = connectionID;
			this.tagOverWritten = tagOverWritten;
			this.dataLossEventId = dataLossEventId;
		}
	}
}
