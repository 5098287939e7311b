/*
 * Describes an Omron V-600-D23Pxx tag by setting its inherited capability and identity fields to
 * fixed values when it is constructed, and adds the tag's data to the base class's text form.
 */
namespace RenriTia.RFID.OMRON {
	using System;
	
	/// <summary>
	/// Ͽä֤
	///     - Ϻ:   2005-03-06 21:17:08
	///     - ǰ汾:
	///     - ޸IJ㣺
	/// </summary>
	[Serializable]
	public class OmronV600D23PxxTag : RFIDTag {
		public OmronV600D23PxxTag() {
			// Serial numbers are 8 bytes long; Init leaves this field alone.
			snLengthInBytes = 8;
			Init();
		}

		private void Init() {
			// The read and write page sizes equal the maximum length, so any data length from 1 to
			// 254 bytes fits in one page.
			maxDataLength = 254;
			minDataLength = 1;
			readPageSize = 254;
			writePageSize = 254;
			lockable = true;
			canRead = true;
			canWrite = true;
			isProprietary = true;
			isISO15693_2Compliant = false;
			isISO15693_3Compliant = false;
			isISO14443_TypeACompliant = false;
			supportsAnticollision = true;
			vendorName = "OMRON";
			description = "Omron V-600-D23Pxx Read/Write Tag(DC)";
			tagType = "V-600-D23Pxx";
		}

		/// <summary>
		/// ʵıʾ
		/// </summary>
		public override string ToString() {
			// The base text is followed by the tag data.
			return base.ToString() + PrintTagData();
		}
	}
}
