/*
 * Describes an EMS HMS read/write tag by setting the fields inherited from the tag base classes to
 * fixed capacity, paging, capability and identity values when it is constructed.
 */
namespace RenriTia.RFID.EMS {
	using System;

	[Serializable]
	public class EMSHMSTag : EMSTag {
		public EMSHMSTag() {
			// Set before Init, which leaves the serial number length unchanged.
			snLengthInBytes = 4;
			Init();
		}

		private void Init() {
			maxDataLength = 736;
			minDataLength = 1;
			readPageSize = 100;
			writePageSize = 100;

			lockable = true;
			canRead = true;
			canWrite = true;

			isProprietary = true;
			isISO15693_2Compliant = true;
			isISO15693_3Compliant = false;
			isISO14443_TypeACompliant = false;
			supportsAnticollision = true;

			vendorName = "EMS";
			description = "EMS HMS Read/Write Tag";
			tagType = "EMSHMS";
		}
	}
}
