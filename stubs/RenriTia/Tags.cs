// Stand-in for the RFID middleware client library: the tag base class that the vendors' tag
// classes derive from, and the EPC tag.
using System;
using System.Text;

namespace RenriTia.RFID
{
	[Serializable]
	public abstract class RFIDTag
	{
		protected int snLengthInBytes, maxDataLength, minDataLength, readPageSize, writePageSize;
		protected bool lockable, canRead, canWrite, isProprietary, isISO15693_2Compliant,
			isISO15693_3Compliant, isISO14443_TypeACompliant, supportsAnticollision;
		protected string vendorName, description, tagType;

		private byte[] tagSN;
		private byte[] tagData;
		private string tagDataXml;
		private string antennaId, antennaName, readerId, readerName;
		private int tagReadCount;

		protected RFIDTag()
		{
		}

		public int SNLengthInBytes { get { return snLengthInBytes; } }
		public int MaxDataLength { get { return maxDataLength; } }
		public string TagType { get { return tagType; } }
		public string Description { get { return description; } }
		public string VendorName { get { return vendorName; } }

		public byte[] TagSN { get { return tagSN; } set { tagSN = value; } }
		public byte[] TagData { get { return tagData; } set { tagData = value; } }
		public string TagDataXml { get { return tagDataXml; } set { tagDataXml = value; } }
		public string AntennaId { get { return antennaId; } set { antennaId = value; } }
		public string AntennaName { get { return antennaName; } set { antennaName = value; } }
		public int TagReadCount { get { return tagReadCount; } set { tagReadCount = value; } }
		public string ReaderId { get { return readerId; } set { readerId = value; } }
		public string ReaderName { get { return readerName; } set { readerName = value; } }

		public bool IsEPCTag { get { return this is EPCTag; } }

		/// <summary>The serial number as hex text.</summary>
		public string TagSNBytes { get { return Hex(tagSN, ""); } }

		/// <summary>Bytes start..start+length of the data read; what was not read is zero.</summary>
		public byte[] GetTagData(int start, int length)
		{
			byte[] result = new byte[length];
			if (tagData != null && start < tagData.Length)
				Array.Copy(tagData, start, result, 0, Math.Min(length, tagData.Length - start));
			return result;
		}

		public string PrintTagSN()
		{
			return "Tag SN : " + Hex(tagSN, " ") + Environment.NewLine;
		}

		public string PrintTagData()
		{
			return "Tag Data : " + Hex(tagData, " ") + Environment.NewLine;
		}

		public override string ToString()
		{
			return description + Environment.NewLine + PrintTagSN();
		}

		private static string Hex(byte[] bytes, string separator)
		{
			if (bytes == null)
				return string.Empty;
			StringBuilder sb = new StringBuilder();
			foreach (byte b in bytes)
				sb.Append(sb.Length > 0 ? separator : "").Append(b.ToString("X2"));
			return sb.ToString();
		}
	}

	[Serializable]
	public class EPCTag : RFIDTag
	{
		public string EPCTagSN_URN;
	}
}
