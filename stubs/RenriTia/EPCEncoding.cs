// Stand-in for the core library's EPC tag encoder: encodes an SSCC as an SSCC-96 EPC per the EPC
// tag data standard (no served package does this).
using System;

namespace RenriTia.Core.EPCTagEncoding
{
	public static class EPCEncoding
	{
		private const int Header = 0x31;

		/// <summary>
		/// SSCC-96: header (8 bits), filter (3), partition (3), company prefix and serial reference
		/// (58 bits split by the partition), 24 reserved zero bits; 12 bytes, most significant first.
		/// The serial reference field holds the extension digit followed by the serial reference.
		/// </summary>
		public static byte[] EncodeSCCtoSSCC96(byte filterValue, int extensionDigit, string companyPrefix, string serialReference)
		{
			if (filterValue > 7)
				throw new ArgumentException("The filter value must be 0 to 7.");
			if (extensionDigit < 0 || extensionDigit > 9)
				throw new ArgumentException("The extension digit must be 0 to 9.");
			if (companyPrefix == null || companyPrefix.Length < 6 || companyPrefix.Length > 12 || !Digits(companyPrefix))
				throw new ArgumentException("The company prefix must be 6 to 12 digits.");
			int partition = 12 - companyPrefix.Length;
			int prefixBits = new[] { 40, 37, 34, 30, 27, 24, 20 }[partition];
			int serialDigits = 17 - companyPrefix.Length;
			if (serialReference == null || serialReference.Length == 0 || !Digits(serialReference)
				|| serialReference.TrimStart('0').Length > serialDigits - 1)
				throw new ArgumentException("The serial reference must be at most " + (serialDigits - 1)
					+ " digits for a company prefix of " + companyPrefix.Length + " digits.");
			ulong serial = ulong.Parse(extensionDigit + serialReference.PadLeft(serialDigits - 1, '0'));

			byte[] epc = new byte[12];
			int bit = 0;
			Put(epc, ref bit, Header, 8);
			Put(epc, ref bit, filterValue, 3);
			Put(epc, ref bit, (ulong)partition, 3);
			Put(epc, ref bit, ulong.Parse(companyPrefix), prefixBits);
			Put(epc, ref bit, serial, 58 - prefixBits);
			return epc;
		}

		private static bool Digits(string s)
		{
			foreach (char c in s)
				if (c < '0' || c > '9')
					return false;
			return true;
		}

		private static void Put(byte[] epc, ref int bit, ulong value, int bits)
		{
			for (int i = bits - 1; i >= 0; i--, bit++)
				if (((value >> i) & 1) != 0)
					epc[bit / 8] |= (byte)(0x80 >> (bit % 8));
		}
	}
}
