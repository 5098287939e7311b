/*
 * Describes an EMS LRP read/write tag whose 48-byte data area equals its read and write page size,
 * so a single page covers all of its data.
 */
namespace RenriTia.RFID.EMS {
	using System;

	[Serializable]
	public class EMSLRPTag : EMSTag {
		public EMSLRPTag() {
			// This is twice the 4-byte serial number used by the HMS tag.
			snLengthInBytes = 8;
			Init();
		}

		private void Init() {
			maxDataLength = 48;
			minDataLength = 1;
			readPageSize = 48;
			writePageSize = 48;

			lockable = true;
			canRead = true;
			canWrite = true;

			isProprietary = true;
			isISO15693_2Compliant = true;
			isISO15693_3Compliant = false;
			isISO14443_TypeACompliant = false;
			supportsAnticollision = true;

			vendorName = "EMS";
			description = "EMS LRP Read/Write Tag";
			tagType = "EMSLRP";
		}
	}

}
