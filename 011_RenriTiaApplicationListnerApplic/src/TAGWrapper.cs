using System;
using RenriTia.RFID;

namespace RenriTia.Application.ListnerApplication
{
	/// <summary>
	/// Summary description for TAGWrapper.
	/// </summary>
	[Serializable]
	public struct TAGWrapper
	{
		public string   tagSerialNo;
		public byte[]   tagData;
		public string   vendorName;
		public string   description;
		public string   tagName;
		public string   readerId;
		public string   readerName;
		public string   filterId;
		public string   filterName;
		public int      tagSNSizeInBytes;
		public int      tagDataSizeInBytes;
		public string   tagDataXml;
		public string 	PrintedTagSN;
		public string	PrintedTagData;
		public string 	EPCTagURN;
		public string	antennaId;
		public string	antennaName;
		public int		readCount;
		public string	timeStamp;
		public string	filterEventID;
		public FilterEvent filterEventType;
		public string   reportSet;
	}
}
