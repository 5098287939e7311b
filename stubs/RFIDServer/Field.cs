// Stand-in for the devices behind the RFID middleware: the tag field. A user edits the field file
// to put tags in front of a reader (reader attribute) or take them away (reader=""); the file is
// read afresh for every read. A tag's memory is kept by serial number, so a moved tag keeps what
// was written to it.
using System;
using System.Collections.Generic;
using System.Xml;
using RenriTia.RFID;
using RenriTia.RFID.EMS;
using RenriTia.RFID.OMRON;

namespace RFIDServer
{
	public class Field
	{
		private readonly string path;
		private readonly Dictionary<string, byte[]> memory = new Dictionary<string, byte[]>();

		public Field(string path)
		{
			this.path = path;
		}

		public string Path { get { return path; } }

		/// <summary>The tags now in front of the reader, with their serial and whole data memory.</summary>
		public List<RFIDTag> TagsAt(string readerId)
		{
			List<RFIDTag> tags = new List<RFIDTag>();
			lock (this)
			{
				foreach (XmlElement e in Load().SelectNodes("/Field/Tag"))
				{
					if (!string.Equals(e.GetAttribute("reader"), readerId, StringComparison.OrdinalIgnoreCase))
						continue;
					RFIDTag tag = NewTag(e.GetAttribute("type"));
					tag.TagSN = Bytes(e.GetAttribute("serial"));
					if (tag.TagSN.Length != tag.SNLengthInBytes)
						throw new InvalidOperationException("Field file: serial " + e.GetAttribute("serial") + " of a "
							+ tag.TagType + " tag must be " + tag.SNLengthInBytes + " bytes.");
					tag.TagData = Memory(tag);
					tag.ReaderId = readerId;
					tag.AntennaId = "1";
					tag.TagReadCount = 1;
					tags.Add(tag);
				}
			}
			return tags;
		}

		/// <summary>Writes data into the tag's memory at start.</summary>
		public void Write(RFIDTag tag, int start, byte[] data)
		{
			lock (this)
			{
				Array.Copy(data, 0, Memory(tag), start, data.Length);
				tag.TagData = Memory(tag);
			}
		}

		/// <summary>Gives the tag a new serial number in the field file; its memory goes with it.</summary>
		public void ChangeSerial(RFIDTag tag, byte[] serial)
		{
			lock (this)
			{
				XmlDocument doc = Load();
				string oldSerial = Hex(tag.TagSN);
				foreach (XmlElement e in doc.SelectNodes("/Field/Tag"))
					if (string.Equals(Hex(Bytes(e.GetAttribute("serial"))), oldSerial))
						e.SetAttribute("serial", Hex(serial));
				doc.Save(path);
				memory[Hex(serial)] = Memory(tag);
				memory.Remove(oldSerial);
				tag.TagSN = serial;
			}
		}

		private byte[] Memory(RFIDTag tag)
		{
			byte[] data;
			if (!memory.TryGetValue(Hex(tag.TagSN), out data))
				memory[Hex(tag.TagSN)] = data = new byte[tag.MaxDataLength];
			return data;
		}

		private XmlDocument Load()
		{
			XmlDocument doc = new XmlDocument();
			doc.Load(path);
			return doc;
		}

		private static RFIDTag NewTag(string type)
		{
			foreach (RFIDTag tag in new RFIDTag[] { new EMSHMSTag(), new EMSLRPTag(), new OmronV600D23PxxTag() })
				if (string.Equals(tag.TagType, type, StringComparison.OrdinalIgnoreCase))
					return tag;
			throw new InvalidOperationException("Field file: unknown tag type " + type
				+ " (EMSHMS, EMSLRP or V-600-D23Pxx).");
		}

		public static byte[] Bytes(string hex)
		{
			hex = hex.Replace(" ", "");
			byte[] bytes = new byte[hex.Length / 2];
			for (int i = 0; i < bytes.Length; i++)
				bytes[i] = Convert.ToByte(hex.Substring(2 * i, 2), 16);
			return bytes;
		}

		public static string Hex(byte[] bytes)
		{
			return BitConverter.ToString(bytes).Replace("-", "");
		}
	}
}
