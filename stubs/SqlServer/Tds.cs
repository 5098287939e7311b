// Stand-in for SQL Server: the TDS 7.4 packets and tokens that System.Data.SqlClient exchanges with
// a server (pre-login without encryption, login, SQL batches, RPC calls, transaction requests), read
// from and written to one client connection.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;
using System.Text;

namespace SqlServer
{
	/// <summary>One TDS message: its packet type, the reset flag of its first packet and its payload.</summary>
	public class TdsMessage
	{
		public byte Type;
		public bool Reset;
		public byte[] Payload;
	}

	public static class TdsPacket
	{
		public const byte SqlBatch = 0x01, Rpc = 0x03, TabularResult = 0x04, Attention = 0x06,
			TransactionManager = 0x0E, Login7 = 0x10, PreLogin = 0x12;

		/// <summary>Reads the packets of one message; null when the client has gone.</summary>
		public static TdsMessage Read(Stream stream)
		{
			MemoryStream payload = new MemoryStream();
			TdsMessage message = null;
			byte[] header = new byte[8];
			while (true)
			{
				if (!ReadFully(stream, header, 8))
					return null;
				int length = (header[2] << 8) | header[3];
				byte[] body = new byte[length - 8];
				if (!ReadFully(stream, body, body.Length))
					return null;
				if (message == null)
					message = new TdsMessage { Type = header[0], Reset = (header[1] & 0x08) != 0 };
				payload.Write(body, 0, body.Length);
				if ((header[1] & 0x01) != 0)
					break;
			}
			message.Payload = payload.ToArray();
			return message;
		}

		/// <summary>Writes a message as packets of at most packetSize bytes.</summary>
		public static void Write(Stream stream, byte type, byte[] payload, int packetSize)
		{
			int chunk = packetSize - 8, offset = 0;
			byte packetId = 1;
			do
			{
				int n = Math.Min(chunk, payload.Length - offset);
				bool last = offset + n >= payload.Length;
				byte[] packet = new byte[n + 8];
				packet[0] = type;
				// Only the end-of-message bit is set, and bytes 4 and 5 stay zero, whereas SQL
				// Server puts the session's SPID there in every packet it sends.
				packet[1] = (byte)(last ? 0x01 : 0x00);
				packet[2] = (byte)((n + 8) >> 8);
				packet[3] = (byte)(n + 8);
				packet[6] = packetId++;
				Array.Copy(payload, offset, packet, 8, n);
				stream.Write(packet, 0, packet.Length);
				offset += n;
			} while (offset < payload.Length);
			stream.Flush();
		}

		private static bool ReadFully(Stream stream, byte[] buffer, int count)
		{
			int read = 0;
			while (read < count)
			{
				int n = stream.Read(buffer, read, count - read);
				if (n <= 0)
					return false;
				read += n;
			}
			return true;
		}
	}

	/// <summary>Reads the little-endian values of a request payload.</summary>
	public class TdsReader
	{
		private readonly byte[] data;
		public int Position;

		public TdsReader(byte[] data, int position = 0)
		{
			this.data = data;
			Position = position;
		}

		public bool AtEnd { get { return Position >= data.Length; } }
		public byte Byte() { return data[Position++]; }
		public ushort UShort() { ushort v = BitConverter.ToUInt16(data, Position); Position += 2; return v; }
		public int Int() { int v = BitConverter.ToInt32(data, Position); Position += 4; return v; }
		public uint UInt() { uint v = BitConverter.ToUInt32(data, Position); Position += 4; return v; }
		public long Long() { long v = BitConverter.ToInt64(data, Position); Position += 8; return v; }
		public ulong ULong() { ulong v = BitConverter.ToUInt64(data, Position); Position += 8; return v; }

		public byte[] Bytes(int count)
		{
			byte[] v = new byte[count];
			Array.Copy(data, Position, v, 0, count);
			Position += count;
			return v;
		}

		public string Unicode(int chars) { string v = Encoding.Unicode.GetString(data, Position, chars * 2); Position += chars * 2; return v; }
		public string BVarChar() { return Unicode(Byte()); }
		public string UsVarChar() { return Unicode(UShort()); }

		/// <summary>Skips ALL_HEADERS, which begins SQL batch, RPC and transaction requests.</summary>
		public void SkipAllHeaders()
		{
			Position += BitConverter.ToInt32(data, Position);
		}

		/// <summary>A partially length-prefixed value: its chunks joined; null for a null value.</summary>
		public byte[] Plp()
		{
			ulong total = ULong();
			if (total == 0xFFFFFFFFFFFFFFFF)
				return null;
			MemoryStream v = new MemoryStream();
			for (uint n = UInt(); n > 0; n = UInt())
				v.Write(Bytes((int)n), 0, (int)n);
			return v.ToArray();
		}

		/// <summary>Reads a TYPE_INFO and the value that follows it (RPC parameters).</summary>
		public object TypedValue()
		{
			byte type = Byte();
			switch (type)
			{
				case 0x30: return Byte();                     // INT1
				case 0x32: return Byte() != 0;                // BIT
				case 0x34: return (short)UShort();            // INT2
				case 0x38: return Int();                      // INT4
				case 0x7F: return Long();                     // INT8
				case 0x3E: return BitConverter.Int64BitsToDouble(Long()); // FLT8
				case 0x3D: return DateTimeValue(8);           // DATETIME
				case 0x26:                                    // INTN
				case 0x68:                                    // BITN
				case 0x6D:                                    // FLTN
				case 0x6F:                                    // DATETIMN
				case 0x24:                                    // GUID
				{
					Byte();
					int length = Byte();
					if (length == 0)
						return null;
					if (type == 0x68) return Byte() != 0;
					if (type == 0x6D) return length == 4 ? (object)BitConverter.ToSingle(Bytes(4), 0) : BitConverter.Int64BitsToDouble(Long());
					if (type == 0x6F) return DateTimeValue(length);
					if (type == 0x24) return new Guid(Bytes(16));
					switch (length)
					{
						case 1: return Byte();
						case 2: return (short)UShort();
						case 4: return Int();
						default: return Long();
					}
				}
				case 0x6A:                                    // DECIMALN
				case 0x6C:                                    // NUMERICN
				{
					Byte();
					Byte();
					int scale = Byte();
					int length = Byte();
					if (length == 0)
						return null;
					bool positive = Byte() == 1;
					byte[] magnitude = Bytes(length - 1);
					decimal v = 0;
					// Precision is ignored and the magnitude is built in a System.Decimal, which
					// throws an OverflowException beyond about 29 digits, while SQL Server accepts
					// decimals of up to 38 digits.
					for (int i = magnitude.Length - 1; i >= 0; i--)
						v = v * 256 + magnitude[i];
					for (int i = 0; i < scale; i++)
						v /= 10;
					return positive ? v : -v;
				}
				case 0xA5:                                    // BIGVARBINARY
				case 0xAD:                                    // BIGBINARY
				case 0xA7:                                    // BIGVARCHAR
				case 0xAF:                                    // BIGCHAR
				case 0xE7:                                    // NVARCHAR
				case 0xEF:                                    // NCHAR
				{
					ushort maxLength = UShort();
					bool text = type != 0xA5 && type != 0xAD;
					// The five collation bytes are skipped unread, so varchar values are always
					// decoded with Tds.Ansi below, while SQL Server decodes them by the collation
					// the client sent.
					if (text)
						Bytes(5);
					byte[] bytes;
					if (maxLength == 0xFFFF)
						bytes = Plp();
					else
					{
						ushort length = UShort();
						bytes = length == 0xFFFF ? null : Bytes(length);
					}
					if (bytes == null || !text)
						return bytes;
					return type == 0xE7 || type == 0xEF ? Encoding.Unicode.GetString(bytes) : Tds.Ansi.GetString(bytes);
				}
				case 0x23:                                    // TEXT
				case 0x63:                                    // NTEXT
				case 0x22:                                    // IMAGE
				{
					Int();
					if (type != 0x22)
						Bytes(5);
					int length = Int();
					if (length == -1)
						return null;
					byte[] bytes = Bytes(length);
					if (type == 0x22) return bytes;
					return type == 0x63 ? Encoding.Unicode.GetString(bytes) : Tds.Ansi.GetString(bytes);
				}
			}
			// Types not listed here, such as DATE, DATETIME2, MONEY or table-valued parameters,
			// end the request with an exception, while SQL Server accepts them.
			throw new NotSupportedException("TDS type 0x" + type.ToString("X2") + " is not supported by this stand-in.");
		}

		private DateTime DateTimeValue(int length)
		{
			if (length == 4)
				return Tds.Epoch.AddDays(UShort()).AddMinutes(UShort());
			int days = Int();
			uint ticks = UInt();
			return Tds.Epoch.AddDays(days).AddMilliseconds(Math.Round(ticks / 0.3));
		}
	}

	/// <summary>Builds the tokens of a tabular result.</summary>
	public class TdsWriter
	{
		private readonly MemoryStream buffer = new MemoryStream();

		public byte[] ToArray() { return buffer.ToArray(); }
		public bool IsEmpty { get { return buffer.Length == 0; } }

		public TdsWriter Byte(int v) { buffer.WriteByte((byte)v); return this; }
		public TdsWriter UShort(int v) { return Raw(BitConverter.GetBytes((ushort)v)); }
		public TdsWriter Int(int v) { return Raw(BitConverter.GetBytes(v)); }
		public TdsWriter Long(long v) { return Raw(BitConverter.GetBytes(v)); }
		public TdsWriter Raw(byte[] v) { buffer.Write(v, 0, v.Length); return this; }
		public TdsWriter BVarChar(string v) { Byte(v.Length); return Raw(Encoding.Unicode.GetBytes(v)); }
		public TdsWriter UsVarChar(string v) { UShort(v.Length); return Raw(Encoding.Unicode.GetBytes(v)); }

		/// <summary>A token whose body is preceded by its length (ENVCHANGE, LOGINACK, ERROR, INFO).</summary>
		public TdsWriter Token(byte token, Action<TdsWriter> body)
		{
			TdsWriter inner = new TdsWriter();
			body(inner);
			byte[] bytes = inner.ToArray();
			return Byte(token).UShort(bytes.Length).Raw(bytes);
		}

		public TdsWriter Done(byte token, int status, int curCmd, long rowCount)
		{
			return Byte(token).UShort(status).UShort(curCmd).Long(rowCount);
		}

		public TdsWriter Error(int number, int state, int severity, string message)
		{
			// The server name, procedure name and line number are fixed here, whereas SQL Server
			// reports its own name and the procedure and line that raised the error.
			return Token(0xAA, w => w.Int(number).Byte(state).Byte(severity).UsVarChar(message)
				.BVarChar("SqlServerStandIn").BVarChar("").Int(1));
		}

		public TdsWriter Plp(byte[] v)
		{
			if (v == null)
				return Long(-1);
			Long(v.Length);
			if (v.Length > 0)
				Int(v.Length).Raw(v);
			return Int(0);
		}
	}

	public static class Tds
	{
		public static readonly DateTime Epoch = new DateTime(1900, 1, 1);

		/// <summary>SQL_Latin1_General_CP1_CI_AS.</summary>
		public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };

		public static readonly Encoding Ansi = GetAnsi();

		private static Encoding GetAnsi()
		{
			// Where code page 1252 is unavailable, ISO-8859-1 is used instead, and it differs from
			// SQL Server's 1252 decoding for bytes 0x80 to 0x9F.
			try { return Encoding.GetEncoding(1252); }
			catch (Exception) { return Encoding.GetEncoding(28591); }
		}
	}
}
