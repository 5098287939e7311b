// Stand-in for SQL Server: one client session. It logs in to MariaDB with the login's user,
// password and database, hands each statement on to it (MySqlConnector), and answers with result
// sets, row counts, return status and error tokens carrying MariaDB's message.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using MySqlConnector;

namespace SqlServer
{
	public class Session
	{
		private const int DoneMore = 0x01, DoneError = 0x02, DoneCount = 0x10, DoneAttention = 0x20;
		private const byte Done = 0xFD, DoneProc = 0xFE, DoneInProc = 0xFF;

		private readonly TcpClient client;
		private readonly Stream stream;
		private readonly string mariaDbHost;
		private readonly int mariaDbPort;
		private int packetSize = 4096;
		private MySqlConnection db;
		private MySqlTransaction transaction;
		private long transactionId;

		public Session(TcpClient client, string mariaDbHost, int mariaDbPort)
		{
			this.client = client;
			stream = client.GetStream();
			this.mariaDbHost = mariaDbHost;
			this.mariaDbPort = mariaDbPort;
		}

		public void Run()
		{
			try
			{
				for (TdsMessage m = TdsPacket.Read(stream); m != null; m = TdsPacket.Read(stream))
				{
					// A reset-connection request only rolls back an open transaction here, while
					// SQL Server also resets the rest of the session's state.
					if (m.Reset && transaction != null)
						EndTransaction(false);
					TdsWriter w = new TdsWriter();
					switch (m.Type)
					{
						case TdsPacket.PreLogin: PreLogin(w); break;
						case TdsPacket.Login7: if (!Login(m.Payload, w)) { Send(w); return; } break;
						case TdsPacket.SqlBatch: Batch(m.Payload, w); break;
						case TdsPacket.Rpc: Rpc(m.Payload, w); break;
						case TdsPacket.TransactionManager: TransactionRequest(m.Payload, w); break;
						// Each request has already finished before the next packet is read, so an
						// attention is acknowledged without cancelling anything.
						case TdsPacket.Attention: w.Done(Done, DoneAttention, 0, 0); break;
						// Packet types that SQL Server accepts but this stub does not handle, such
						// as bulk load, end the session.
						default: throw new NotSupportedException("TDS packet type 0x" + m.Type.ToString("X2"));
					}
					Send(w);
				}
			}
			catch (Exception ex)
			{
				Console.WriteLine("Session ended: " + ex.Message);
			}
			finally
			{
				if (db != null)
					db.Dispose();
				client.Close();
			}
		}

		private void Send(TdsWriter w)
		{
			TdsPacket.Write(stream, TdsPacket.TabularResult, w.ToArray(), packetSize);
		}

		/// <summary>Answers with the server version, no encryption, the default instance and no MARS.</summary>
		private static void PreLogin(TdsWriter w)
		{
			byte[][] options = { new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }, new byte[] { 0x02 }, new byte[] { 0 }, new byte[4], new byte[] { 0 } };
			int offset = options.Length * 5 + 1;
			for (int i = 0; i < options.Length; i++)
			{
				w.Byte(i).Byte(offset >> 8).Byte(offset).Byte(0).Byte(options[i].Length);
				offset += options[i].Length;
			}
			w.Byte(0xFF);
			foreach (byte[] option in options)
				w.Raw(option);
		}

		private bool Login(byte[] payload, TdsWriter w)
		{
			TdsReader r = new TdsReader(payload);
			packetSize = BitConverter.ToInt32(payload, 8);
			string user = Field(payload, 40);
			string password = Password(payload, 44);
			string database = Field(payload, 68);
			MySqlConnectionStringBuilder b = new MySqlConnectionStringBuilder();
			b.Server = mariaDbHost;
			b.Port = (uint)mariaDbPort;
			b.UserID = user;
			b.Password = password;
			b.Database = database;
			b.AllowUserVariables = true;
			b.Pooling = false;
			b.ConvertZeroDateTime = true;
			try
			{
				db = new MySqlConnection(b.ConnectionString);
				db.Open();
			}
			catch (MySqlException ex)
			{
				w.Error(18456, 1, 14, "Login failed for user '" + user + "'. " + ex.Message);
				w.Done(Done, DoneError, 0, 0);
				return false;
			}
			w.Token(0xE3, t => t.Byte(1).BVarChar(database).BVarChar("master"));
			w.Token(0xE3, t => t.Byte(7).Byte(5).Raw(Tds.Collation).Byte(0));
			w.Token(0xE3, t => t.Byte(4).BVarChar(packetSize.ToString()).BVarChar(packetSize.ToString()));
			// The TDS version and the server version are fixed whatever the client asks for, while
			// SQL Server answers with the version it agrees to use.
			w.Token(0xAD, t => t.Byte(1).Raw(new byte[] { 0x74, 0, 0, 0x04 }).BVarChar("Microsoft SQL Server").Raw(new byte[] { 15, 0, 0x07, 0xD0 }));
			w.Done(Done, 0, 0, 0);
			return true;
		}

		private static string Field(byte[] payload, int at)
		{
			int offset = BitConverter.ToUInt16(payload, at), chars = BitConverter.ToUInt16(payload, at + 2);
			return Encoding.Unicode.GetString(payload, offset, chars * 2);
		}

		/// <summary>LOGIN7 hides the password: each byte's nibbles are swapped and XORed with 0xA5.</summary>
		private static string Password(byte[] payload, int at)
		{
			int offset = BitConverter.ToUInt16(payload, at), chars = BitConverter.ToUInt16(payload, at + 2);
			byte[] bytes = new byte[chars * 2];
			for (int i = 0; i < bytes.Length; i++)
			{
				int b = payload[offset + i] ^ 0xA5;
				bytes[i] = (byte)(((b & 0x0F) << 4) | (b >> 4));
			}
			return Encoding.Unicode.GetString(bytes);
		}

		private void Batch(byte[] payload, TdsWriter w)
		{
			TdsReader r = new TdsReader(payload);
			r.SkipAllHeaders();
			string sql = Encoding.Unicode.GetString(payload, r.Position, payload.Length - r.Position);
			Execute(sql, CommandType.Text, new List<KeyValuePair<string, object>>(), w, Done);
		}

		private void Rpc(byte[] payload, TdsWriter w)
		{
			TdsReader r = new TdsReader(payload);
			r.SkipAllHeaders();
			ushort nameLength = r.UShort();
			string name = nameLength == 0xFFFF ? "#" + r.UShort() : r.Unicode(nameLength);
			r.UShort();
			List<KeyValuePair<string, object>> parameters = new List<KeyValuePair<string, object>>();
			while (!r.AtEnd)
			{
				string paramName = r.BVarChar();
				// The parameter status byte is skipped, so output parameters send no values back,
				// unlike SQL Server.
				r.Byte();
				parameters.Add(new KeyValuePair<string, object>(paramName, r.TypedValue()));
			}
			// Of the special procedure ids, only sp_executesql is run, and any other id is passed
			// to MariaDB as a procedure named "#" followed by the id.
			if (name == "#10" || name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
			{
				// sp_executesql: the statement, the parameter declarations, then the values.
				string sql = (string)parameters[0].Value;
				parameters.RemoveRange(0, Math.Min(2, parameters.Count));
				Execute(sql, CommandType.Text, parameters, w, DoneInProc);
			}
			else
				Execute(name, CommandType.StoredProcedure, parameters, w, DoneInProc);
			// The return status here is always 0, not the procedure's own return value.
			w.Byte(0x79).Int(0);
			w.Done(DoneProc, 0, 0, 0);
		}

		private void Execute(string sql, CommandType type, List<KeyValuePair<string, object>> parameters, TdsWriter w, byte doneToken)
		{
			try
			{
				using (MySqlCommand cmd = new MySqlCommand(type == CommandType.Text ? Translate(sql) : Regex.Replace(sql, @"^(\[?dbo\]?\.)", ""), db, transaction))
				{
					cmd.CommandType = type;
					foreach (KeyValuePair<string, object> p in parameters)
						cmd.Parameters.AddWithValue(type == CommandType.StoredProcedure ? p.Key.TrimStart('@') : p.Key, p.Value ?? DBNull.Value);
					using (MySqlDataReader reader = cmd.ExecuteReader())
					{
						do
						{
							if (reader.FieldCount == 0)
								continue;
							Columns(reader, w);
							long rows = 0;
							while (reader.Read())
							{
								Row(reader, w);
								rows++;
							}
							w.Done(doneToken, DoneMore | DoneCount, 0xC1, rows);
						} while (reader.NextResult());
						int affected = reader.RecordsAffected;
						if (doneToken == Done)
							w.Done(Done, affected >= 0 ? DoneCount : 0, 0, Math.Max(affected, 0));
						else if (affected >= 0)
							w.Done(DoneInProc, DoneCount, 0, affected);
					}
				}
			}
			catch (MySqlException ex)
			{
				Match table = Regex.Match(ex.Message, @"Table '(?:[^'.]*\.)?([^']*)' doesn't exist");
				if (table.Success)
					w.Error(208, 1, 16, "Invalid object name '" + table.Groups[1].Value + "'. (" + ex.Message + ")");
				else
					w.Error(50000 + ex.Number, 1, 16, ex.Message);
				w.Done(doneToken, DoneError, 0, 0);
			}
		}

		/// <summary>The T-SQL forms the parts use that MariaDB lacks: [Name] and ISNULL(a, b).</summary>
		public static string Translate(string sql)
		{
			StringBuilder sb = new StringBuilder();
			foreach (string piece in Regex.Split(sql, "('(?:[^']|'')*')"))
			{
				if (piece.StartsWith("'"))
					sb.Append(piece);
				else
					sb.Append(Regex.Replace(Regex.Replace(piece, @"\[([^\]]+)\]", "`$1`"), @"\bISNULL\s*\(", "IFNULL(", RegexOptions.IgnoreCase));
			}
			return sb.ToString();
		}

		/// <summary>COLMETADATA: each column's name and the SQL Server type of its .NET type.</summary>
		private static void Columns(MySqlDataReader reader, TdsWriter w)
		{
			w.Byte(0x81).UShort(reader.FieldCount);
			var schema = reader.GetColumnSchema();
			for (int i = 0; i < reader.FieldCount; i++)
			{
				// Every column is reported as nullable, and text and binary columns as max-length
				// types, not with the declared nullability and length that SQL Server reports.
				w.Int(0).UShort(0x0001);
				Type t = reader.GetFieldType(i);
				if (t == typeof(bool)) w.Byte(0x68).Byte(1);
				else if (t == typeof(byte)) w.Byte(0x26).Byte(1);
				else if (t == typeof(sbyte) || t == typeof(short)) w.Byte(0x26).Byte(2);
				else if (t == typeof(ushort) || t == typeof(int)) w.Byte(0x26).Byte(4);
				else if (t == typeof(uint) || t == typeof(long)) w.Byte(0x26).Byte(8);
				else if (t == typeof(float)) w.Byte(0x6D).Byte(4);
				else if (t == typeof(double)) w.Byte(0x6D).Byte(8);
				else if (t == typeof(decimal) || t == typeof(ulong)) w.Byte(0x6A).Byte(17).Byte(38).Byte(Scale(schema[i], t));
				else if (t == typeof(DateTime)) w.Byte(0x6F).Byte(8);
				else if (t == typeof(byte[])) w.Byte(0xA5).UShort(0xFFFF);
				else w.Byte(0xE7).UShort(0xFFFF).Raw(Tds.Collation);
				w.BVarChar(reader.GetName(i));
			}
		}

		private static int Scale(DbColumn column, Type t)
		{
			return t == typeof(ulong) || column.NumericScale == null ? 0 : Math.Min(column.NumericScale.Value, 38);
		}

		private static void Row(MySqlDataReader reader, TdsWriter w)
		{
			w.Byte(0xD1);
			var schema = reader.GetColumnSchema();
			for (int i = 0; i < reader.FieldCount; i++)
			{
				Type t = reader.GetFieldType(i);
				object v = reader.IsDBNull(i) ? null : reader.GetValue(i);
				if (t == typeof(byte[])) { w.Plp((byte[])v); continue; }
				if (t == typeof(bool) || t == typeof(byte) || t == typeof(sbyte) || t == typeof(short) || t == typeof(ushort)
					|| t == typeof(int) || t == typeof(uint) || t == typeof(long) || t == typeof(float) || t == typeof(double)
					|| t == typeof(decimal) || t == typeof(ulong) || t == typeof(DateTime))
				{
					if (v == null) { w.Byte(0); continue; }
					if (t == typeof(bool)) w.Byte(1).Byte((bool)v ? 1 : 0);
					else if (t == typeof(byte)) w.Byte(1).Byte((byte)v);
					else if (t == typeof(sbyte) || t == typeof(short)) w.Byte(2).UShort(Convert.ToInt16(v));
					else if (t == typeof(ushort) || t == typeof(int)) w.Byte(4).Int(Convert.ToInt32(v));
					else if (t == typeof(uint) || t == typeof(long)) w.Byte(8).Long(Convert.ToInt64(v));
					else if (t == typeof(float)) w.Byte(4).Raw(BitConverter.GetBytes((float)v));
					else if (t == typeof(double)) w.Byte(8).Raw(BitConverter.GetBytes((double)v));
					else if (t == typeof(DateTime)) DateTimeValue(w, (DateTime)v);
					else DecimalValue(w, Convert.ToDecimal(v), Scale(schema[i], t));
					continue;
				}
				w.Plp(v == null ? null : Encoding.Unicode.GetBytes(Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture)));
			}
		}

		private static void DateTimeValue(TdsWriter w, DateTime v)
		{
			int days = (int)(v.Date - Tds.Epoch).TotalDays;
			long ticks = (long)Math.Round(v.TimeOfDay.TotalMilliseconds * 0.3);
			if (ticks >= 300L * 86400)
			{
				days++;
				ticks = 0;
			}
			w.Byte(8).Int(days).Int((int)ticks);
		}

		private static void DecimalValue(TdsWriter w, decimal v, int scale)
		{
			decimal magnitude = Math.Round(Math.Abs(v) * Pow10(scale));
			byte[] bytes = new byte[16];
			for (int i = 0; i < 16 && magnitude > 0; i++)
			{
				bytes[i] = (byte)(magnitude % 256);
				magnitude = Math.Floor(magnitude / 256);
			}
			w.Byte(17).Byte(v >= 0 ? 1 : 0).Raw(bytes);
		}

		private static decimal Pow10(int n)
		{
			decimal p = 1;
			for (int i = 0; i < n; i++)
				p *= 10;
			return p;
		}

		/// <summary>Begin, commit and rollback requests, answered with the transaction's ENVCHANGE.</summary>
		private void TransactionRequest(byte[] payload, TdsWriter w)
		{
			TdsReader r = new TdsReader(payload);
			r.SkipAllHeaders();
			ushort request = r.UShort();
			try
			{
				byte[] id = BitConverter.GetBytes(transactionId);
				// Requests other than begin, commit and rollback, such as a save point, get an
				// error. Begin ignores any isolation level, and commit ignores any request to
				// begin a new transaction, both of which SQL Server honours.
				if (request == 5)
				{
					transaction = db.BeginTransaction();
					id = BitConverter.GetBytes(++transactionId);
					w.Token(0xE3, t => t.Byte(8).Byte(8).Raw(id).Byte(0));
				}
				else if (request == 7 || request == 8)
				{
					EndTransaction(request == 7);
					w.Token(0xE3, t => t.Byte(request == 7 ? 9 : 10).Byte(0).Byte(8).Raw(id));
				}
				else
					throw new NotSupportedException("Transaction request " + request + " is not supported by this stand-in.");
				w.Done(Done, 0, 0, 0);
			}
			catch (Exception ex)
			{
				w.Error(50000, 1, 16, ex.Message);
				w.Done(Done, DoneError, 0, 0);
			}
		}

		private void EndTransaction(bool commit)
		{
			MySqlTransaction t = transaction;
			transaction = null;
			if (t == null)
				return;
			if (commit)
				t.Commit();
			else
				t.Rollback();
			t.Dispose();
		}
	}
}
