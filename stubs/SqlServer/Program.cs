// Stand-in for SQL Server, which cannot run here: a small TDS 7.4 listener that opens a MariaDB
// session for each login (through MySqlConnector) and hands each stored-procedure call (RPC) to
// the MariaDB procedure of the same name. It knows only what the data classes send: PRELOGIN
// without encryption, LOGIN7 (SQL login, or Integrated Security whose token is not checked), RPC
// calls by name, and the transaction manager requests of BeginTransaction, Commit and Rollback,
// served by a transaction on the login's MariaDB session that its calls then run in. Settings
// (environment): TDS_HOST (127.0.0.1), TDS_PORT (1433), MARIADB_SERVER (MariaDB's socket file),
// SSPI_ACCOUNT and SSPI_PASSWORD (the MariaDB account of integrated logins).
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using MySqlConnector;

static class Program
{
	internal static string Setting(string Name, string Default) => Environment.GetEnvironmentVariable(Name) ?? Default;

	static void Main()
	{
		var Listener = new TcpListener(IPAddress.Parse(Setting("TDS_HOST", "127.0.0.1")), int.Parse(Setting("TDS_PORT", "1433")));
		Listener.Start();
		Console.WriteLine("SQL Server stand-in listening on " + Listener.LocalEndpoint);
		while (true)
		{
			var Client = Listener.AcceptTcpClient();
			Task.Run(() => new Session(Client.GetStream()).Run());
		}
	}
}

class Session
{
	const int PacketSize = 4096;
	static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
	readonly Stream Stream;
	MySqlConnection Connection;
	MySqlTransaction Transaction;

	public Session(Stream Stream) { this.Stream = Stream; }

	public void Run()
	{
		try
		{
			while (true)
			{
				var (Type, Message) = ReadMessage();
				if (Message == null) break;
				// Only the message types below get an answer of their own; a SQL batch or any
				// other type is refused with an error here, where SQL Server would run it.
				if (Type == 0x12) Send(PreLoginAnswer());
				else if (Type == 0x10) { if (!Login(Message)) break; }
				else if (Type == 0x03) Send(Rpc(Message));
				else if (Type == 0x06) Send(Done(0xFD, 0x20, 0));
				else if (Type == 0x0E) Send(TransactionRequest(Message));
				else Send(Error(0, "Only stored procedure calls are served.", "", Done(0xFD, 0x02, 0)));
			}
		}
		catch (IOException) { }
		finally { Connection?.Dispose(); Stream.Dispose(); }
	}

	(byte, byte[]) ReadMessage()
	{
		var Message = new MemoryStream();
		byte Type = 0;
		while (true)
		{
			var Header = ReadExactly(8);
			if (Header == null) return (0, null);
			Type = Header[0];
			var Body = ReadExactly(((Header[2] << 8) | Header[3]) - 8);
			if (Body == null) return (0, null);
			Message.Write(Body);
			if ((Header[1] & 0x01) != 0) return (Type, Message.ToArray());
		}
	}

	byte[] ReadExactly(int Count)
	{
		var Buffer = new byte[Count];
		for (int Read = 0; Read < Count;)
		{
			int n = Stream.Read(Buffer, Read, Count - Read);
			if (n == 0) return null;
			Read += n;
		}
		return Buffer;
	}

	void Send(byte[] Message)
	{
		byte Id = 1;
		for (int Offset = 0; Offset < Message.Length || Offset == 0; Offset += PacketSize - 8)
		{
			int Length = Math.Min(PacketSize - 8, Message.Length - Offset);
			bool Last = Offset + Length >= Message.Length;
			var Packet = new byte[Length + 8];
			Packet[0] = 0x04;
			Packet[1] = (byte)(Last ? 1 : 0);
			Packet[2] = (byte)((Length + 8) >> 8);
			Packet[3] = (byte)(Length + 8);
			Packet[6] = Id++;
			Array.Copy(Message, Offset, Packet, 8, Length);
			Stream.Write(Packet);
			if (Last) break;
		}
	}

	static byte[] PreLoginAnswer()
	{
		// VERSION (6 bytes), ENCRYPTION = NOT_SUP, INSTOPT, THREADID, MARS off.
		byte[] Version = { 16, 0, 0, 0, 0, 0 }, Encryption = { 2 }, Instance = { 0 }, Thread = { 0, 0, 0, 0 }, Mars = { 0 };
		var Options = new[] { Version, Encryption, Instance, Thread, Mars };
		var Answer = new MemoryStream();
		int Offset = Options.Length * 5 + 1;
		for (int i = 0; i < Options.Length; i++)
		{
			Answer.Write(new byte[] { (byte)i, (byte)(Offset >> 8), (byte)Offset, 0, (byte)Options[i].Length });
			Offset += Options[i].Length;
		}
		Answer.WriteByte(0xFF);
		foreach (var Option in Options) Answer.Write(Option);
		return Answer.ToArray();
	}

	bool Login(byte[] Message)
	{
		string Field(int At) => Encoding.Unicode.GetString(Message, BitConverter.ToUInt16(Message, At), BitConverter.ToUInt16(Message, At + 2) * 2);
		bool Integrated = (Message[25] & 0x80) != 0;
		string User = Field(40), Database = Field(68);
		// LOGIN7 hides the password by swapping each byte's halves and XOR-ing it with 0xA5.
		var Password = new byte[BitConverter.ToUInt16(Message, 46) * 2];
		for (int i = 0; i < Password.Length; i++)
		{
			int b = Message[BitConverter.ToUInt16(Message, 44) + i] ^ 0xA5;
			Password[i] = (byte)((b << 4) | (b >> 4));
		}
		var Builder = new MySqlConnectionStringBuilder
		{
			Server = Program.Setting("MARIADB_SERVER", "/run/mysqld/mysqld.sock"),
			UserID = Integrated ? Program.Setting("SSPI_ACCOUNT", "integrated") : User,
			Password = Integrated ? Program.Setting("SSPI_PASSWORD", "integrated") : Encoding.Unicode.GetString(Password),
			Database = Database,
			GuidFormat = MySqlGuidFormat.LittleEndianBinary16,
			AllowUserVariables = true,
		};
		try
		{
			Connection = new MySqlConnection(Builder.ConnectionString);
			Connection.Open();
		}
		catch (MySqlException e)
		{
			Send(Error(18456, "Login failed for user '" + Builder.UserID + "'. " + e.Message, "", Done(0xFD, 0x02, 0)));
			return false;
		}
		var Answer = new MemoryStream();
		Answer.Write(EnvChange(1, Text(Database), Text("master")));
		Answer.Write(EnvChange(7, Prefixed(Collation), new byte[] { 0 }));
		var Ack = new MemoryStream();
		Ack.WriteByte(1);
		Ack.Write(new byte[] { 0x74, 0x00, 0x00, 0x04 });
		Ack.Write(Text("SQL Server stand-in"));
		Ack.Write(new byte[] { 16, 0, 0, 0 });
		Answer.WriteByte(0xAD);
		Answer.Write(BitConverter.GetBytes((ushort)Ack.Length));
		Answer.Write(Ack.ToArray());
		Answer.Write(EnvChange(4, Text(PacketSize.ToString()), Text(PacketSize.ToString())));
		Answer.Write(Done(0xFD, 0, 0));
		Send(Answer.ToArray());
		return true;
	}

	class Parameter
	{
		public string Name;
		public bool Output;
		public byte[] TypeInfo;
		public object Value;
		public MySqlParameter Sent;
	}

	byte[] Rpc(byte[] Message)
	{
		var Reader = new BinaryReader(new MemoryStream(Message), Encoding.Unicode);
		Reader.BaseStream.Position = Reader.ReadInt32();
		string Procedure = new string(Reader.ReadChars(Reader.ReadUInt16()));
		// The RPC option flags are read and ignored here.
		Reader.ReadUInt16();
		var Parameters = new List<Parameter>();
		while (Reader.BaseStream.Position < Message.Length)
		{
			var Parameter = new Parameter { Name = new string(Reader.ReadChars(Reader.ReadByte())), Output = (Reader.ReadByte() & 1) != 0 };
			long Start = Reader.BaseStream.Position;
			byte Type = Reader.ReadByte();
			int MaxLength = Type >= 0xA0 ? Reader.ReadUInt16() : Reader.ReadByte();
			if (Type == 0xA7 || Type == 0xE7) Reader.ReadBytes(5);
			Parameter.TypeInfo = Message[(int)Start..(int)Reader.BaseStream.Position];
			Parameter.Value = ReadValue(Reader, Type, MaxLength);
			Parameters.Add(Parameter);
		}

		var Answer = new MemoryStream();
		try
		{
			using var Command = new MySqlCommand(Procedure, Connection, Transaction) { CommandType = CommandType.StoredProcedure };
			foreach (var Parameter in Parameters)
			{
				Parameter.Sent = Command.Parameters.AddWithValue(Parameter.Name, Parameter.Value ?? DBNull.Value);
				Parameter.Sent.Direction = Parameter.Output ? ParameterDirection.InputOutput : ParameterDirection.Input;
			}
			using (var Rows = Command.ExecuteReader())
			{
				do
				{
					if (Rows.FieldCount == 0) continue;
					var Types = new byte[Rows.FieldCount][];
					Answer.WriteByte(0x81);
					Answer.Write(BitConverter.GetBytes((ushort)Rows.FieldCount));
					for (int i = 0; i < Rows.FieldCount; i++)
					{
						Answer.Write(new byte[] { 0, 0, 0, 0, 0x09, 0 });
						Answer.Write(Types[i] = ColumnType(Rows.GetFieldType(i)));
						Answer.Write(Text(Rows.GetName(i)));
					}
					long Count = 0;
					while (Rows.Read())
					{
						Answer.WriteByte(0xD1);
						for (int i = 0; i < Rows.FieldCount; i++) WriteValue(Answer, Types[i], Rows.IsDBNull(i) ? null : Rows.GetValue(i));
						Count++;
					}
					Answer.Write(Done(0xFF, 0x11, Count));
				} while (Rows.NextResult());
			}
			Answer.WriteByte(0x79);
			// The return status is always 0 here, whatever the procedure does, whereas SQL Server
			// sends the procedure's RETURN value.
			Answer.Write(BitConverter.GetBytes(0));
			for (ushort i = 0; i < Parameters.Count; i++)
			{
				if (!Parameters[i].Output) continue;
				Answer.WriteByte(0xAC);
				Answer.Write(BitConverter.GetBytes(i));
				Answer.Write(Text(Parameters[i].Name));
				Answer.WriteByte(1);
				Answer.Write(new byte[6]);
				Answer.Write(Parameters[i].TypeInfo);
				var Value = Parameters[i].Sent.Value;
				WriteValue(Answer, Parameters[i].TypeInfo, Value is DBNull ? null : Value);
			}
			Answer.Write(Done(0xFE, 0, 0));
		}
		catch (MySqlException e)
		{
			// Errors here carry 50000 plus the MariaDB error number, with MariaDB's message, not
			// the number and text SQL Server would give.
			return Error(50000 + e.Number, e.Message, Procedure, Done(0xFE, 0x02, 0));
		}
		return Answer.ToArray();
	}

	// TM_BEGIN_XACT (5), with its isolation level, TM_COMMIT_XACT (7) and TM_ROLLBACK_XACT (8), after
	// ALL_HEADERS; the answer is ENVCHANGE 8 with the new transaction's descriptor, or 9 / 10 with
	// the ended one's, then DONE.
	static readonly IsolationLevel[] IsolationLevels = { IsolationLevel.Unspecified, IsolationLevel.ReadUncommitted, IsolationLevel.ReadCommitted, IsolationLevel.RepeatableRead, IsolationLevel.Serializable, IsolationLevel.Snapshot };
	long TransactionId;

	byte[] TransactionRequest(byte[] Message)
	{
		int At = BitConverter.ToInt32(Message, 0);
		ushort Request = BitConverter.ToUInt16(Message, At);
		var Descriptor = Prefixed(BitConverter.GetBytes(Request == 5 ? ++TransactionId : TransactionId));
		try
		{
			if (Request == 5) Transaction = Connection.BeginTransaction(IsolationLevels[Message[At + 2]]);
			else if (Request == 7) Transaction.Commit();
			else if (Request == 8) Transaction.Rollback();
			else return Error(0, "Only begin, commit and rollback transaction requests are served.", "", Done(0xFD, 0x02, 0));
		}
		catch (MySqlException e)
		{
			return Error(50000 + e.Number, e.Message, "", Done(0xFD, 0x02, 0));
		}
		if (Request != 5) { Transaction.Dispose(); Transaction = null; }
		var Answer = new MemoryStream();
		Answer.Write(Request == 5 ? EnvChange(8, Descriptor, new byte[] { 0 }) : EnvChange((byte)(Request + 2), new byte[] { 0 }, Descriptor));
		Answer.Write(Done(0xFD, 0, 0));
		return Answer.ToArray();
	}

	static object ReadValue(BinaryReader Reader, byte Type, int MaxLength)
	{
		if (Type == 0xA5 || Type == 0xA7 || Type == 0xE7)
		{
			byte[] Data;
			if (MaxLength == 0xFFFF)
			{
				if (Reader.ReadUInt64() == ulong.MaxValue) return null;
				var Chunks = new MemoryStream();
				for (int Length; (Length = Reader.ReadInt32()) != 0;) Chunks.Write(Reader.ReadBytes(Length));
				Data = Chunks.ToArray();
			}
			else
			{
				int Length = Reader.ReadUInt16();
				if (Length == 0xFFFF) return null;
				Data = Reader.ReadBytes(Length);
			}
			return Type == 0xA5 ? Data : Type == 0xA7 ? Encoding.Latin1.GetString(Data) : Encoding.Unicode.GetString(Data);
		}
		int Size = Reader.ReadByte();
		if (Size == 0) return null;
		var Bytes = Reader.ReadBytes(Size);
		switch (Type)
		{
			case 0x26: return Size == 1 ? Bytes[0] : Size == 2 ? BitConverter.ToInt16(Bytes) : Size == 4 ? BitConverter.ToInt32(Bytes) : BitConverter.ToInt64(Bytes);
			case 0x68: return Bytes[0] != 0;
			case 0x24: return new Guid(Bytes);
			case 0x6F: return new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(Bytes)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(Bytes, 4) * 10 / 3.0));
			case 0x6D: return Size == 4 ? BitConverter.ToSingle(Bytes) : BitConverter.ToDouble(Bytes);
			// A parameter of any other type throws NotSupportedException, which neither Rpc nor
			// Run catches, so the session ends and its stream closes instead of an error coming
			// back, unlike SQL Server, which accepts these types.
			default: throw new NotSupportedException("TDS type " + Type);
		}
	}

	// Result columns: integers as INTN, bit as BITN, datetime as DATETIMN, identifiers as
	// uniqueidentifier, text as nvarchar(max), binary as varbinary(max), floats as FLTN.
	static byte[] ColumnType(Type Type)
	{
		if (Type == typeof(int)) return new byte[] { 0x26, 4 };
		if (Type == typeof(long) || Type == typeof(ulong) || Type == typeof(uint)) return new byte[] { 0x26, 8 };
		if (Type == typeof(short) || Type == typeof(ushort) || Type == typeof(sbyte)) return new byte[] { 0x26, 2 };
		if (Type == typeof(byte)) return new byte[] { 0x26, 1 };
		if (Type == typeof(bool)) return new byte[] { 0x68, 1 };
		if (Type == typeof(DateTime)) return new byte[] { 0x6F, 8 };
		if (Type == typeof(Guid)) return new byte[] { 0x24, 16 };
		// A decimal column goes out here as an 8-byte float, where SQL Server would send it as a
		// decimal.
		if (Type == typeof(float) || Type == typeof(double) || Type == typeof(decimal)) return new byte[] { 0x6D, 8 };
		if (Type == typeof(byte[])) return new byte[] { 0xA5, 0xFF, 0xFF };
		return new byte[] { 0xE7, 0xFF, 0xFF, 0x09, 0x04, 0xD0, 0x00, 0x34 };
	}

	// A value of varbinary(max) or nvarchar(max): total length, then the data in one chunk.
	static void WriteLong(Stream Answer, object Value)
	{
		if (Value == null) { Answer.Write(BitConverter.GetBytes(ulong.MaxValue)); return; }
		var Data = Value as byte[] ?? Encoding.Unicode.GetBytes((string)Value);
		Answer.Write(BitConverter.GetBytes((ulong)Data.Length));
		if (Data.Length > 0) { Answer.Write(BitConverter.GetBytes(Data.Length)); Answer.Write(Data); }
		Answer.Write(BitConverter.GetBytes(0));
	}

	// A value in the type that TypeInfo declares: a column's, or a parameter's as the client declared it.
	static void WriteValue(Stream Answer, byte[] TypeInfo, object Value)
	{
		byte Type = TypeInfo[0];
		if (Type == 0xA5 || Type == 0xA7 || Type == 0xE7)
		{
			if (TypeInfo[1] == 0xFF && TypeInfo[2] == 0xFF) { WriteLong(Answer, Value is Guid g ? g.ToByteArray() : Value is byte[] || Value == null ? Value : Convert.ToString(Value)); return; }
			if (Value == null) { Answer.Write(BitConverter.GetBytes((ushort)0xFFFF)); return; }
			var Data = Value as byte[] ?? (Value is Guid Id ? Id.ToByteArray() : (Type == 0xA7 ? Encoding.Latin1 : Encoding.Unicode).GetBytes(Convert.ToString(Value)));
			Answer.Write(BitConverter.GetBytes((ushort)Data.Length));
			Answer.Write(Data);
			return;
		}
		if (Value == null) { Answer.WriteByte(0); return; }
		byte[] Bytes;
		switch (Type)
		{
			case 0x26:
				long Number = Convert.ToInt64(Value);
				Bytes = TypeInfo[1] == 1 ? new[] { (byte)Number } : TypeInfo[1] == 2 ? BitConverter.GetBytes((short)Number) : TypeInfo[1] == 4 ? BitConverter.GetBytes((int)Number) : BitConverter.GetBytes(Number);
				break;
			case 0x68: Bytes = new[] { (byte)(Convert.ToBoolean(Value) ? 1 : 0) }; break;
			case 0x24: Bytes = Value is byte[] Raw ? Raw : ((Guid)Value).ToByteArray(); break;
			case 0x6D: Bytes = BitConverter.GetBytes(Convert.ToDouble(Value)); break;
			case 0x6F:
				var Date = Convert.ToDateTime(Value);
				Bytes = new byte[8];
				BitConverter.GetBytes((int)(Date.Date - new DateTime(1900, 1, 1)).TotalDays).CopyTo(Bytes, 0);
				BitConverter.GetBytes((uint)Math.Round(Date.TimeOfDay.TotalMilliseconds * 0.3)).CopyTo(Bytes, 4);
				break;
			default: throw new NotSupportedException("TDS type " + Type);
		}
		Answer.WriteByte((byte)Bytes.Length);
		Answer.Write(Bytes);
	}

	static byte[] Text(string Value)
	{
		var Data = Encoding.Unicode.GetBytes(Value);
		return Prefixed(Data, Value.Length);
	}

	static byte[] Prefixed(byte[] Data, int Length = -1)
	{
		var Result = new byte[Data.Length + 1];
		Result[0] = (byte)(Length < 0 ? Data.Length : Length);
		Data.CopyTo(Result, 1);
		return Result;
	}

	static byte[] EnvChange(byte Type, byte[] New, byte[] Old)
	{
		var Body = new byte[1 + New.Length + Old.Length];
		Body[0] = Type;
		New.CopyTo(Body, 1);
		Old.CopyTo(Body, 1 + New.Length);
		var Token = new byte[3 + Body.Length];
		Token[0] = 0xE3;
		BitConverter.GetBytes((ushort)Body.Length).CopyTo(Token, 1);
		Body.CopyTo(Token, 3);
		return Token;
	}

	static byte[] Done(byte Token, ushort Status, long Count)
	{
		var Done = new byte[13];
		Done[0] = Token;
		BitConverter.GetBytes(Status).CopyTo(Done, 1);
		BitConverter.GetBytes(Count).CopyTo(Done, 5);
		return Done;
	}

	static byte[] Error(int Number, string Message, string Procedure, byte[] Then)
	{
		var Body = new MemoryStream();
		Body.Write(BitConverter.GetBytes(Number));
		Body.WriteByte(1);
		Body.WriteByte(16);
		Body.Write(BitConverter.GetBytes((ushort)Message.Length));
		Body.Write(Encoding.Unicode.GetBytes(Message));
		Body.Write(Text(Dns.GetHostName()));
		Body.Write(Text(Procedure));
		Body.Write(BitConverter.GetBytes(1));
		var Token = new MemoryStream();
		Token.WriteByte(0xAA);
		Token.Write(BitConverter.GetBytes((ushort)Body.Length));
		Token.Write(Body.ToArray());
		Token.Write(Then);
		return Token.ToArray();
	}
}
