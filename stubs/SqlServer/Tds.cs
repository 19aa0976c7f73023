// Stand-in for SQL Server, which can't be had here. Not SQL Server: a small server that speaks the
// part of TDS 7.4 that SqlClient uses for this project's calls (PRELOGIN without encryption,
// LOGIN7, SQL batch, RPC for sp_executesql and for stored procedures by name, and the transaction
// manager's begin, commit and rollback), and hands the statements to SQLite (Engine.cs).
// Usage: SqlServer <user> <password> [port]; it listens on 127.0.0.1 (port 1433 by default).
using System.Globalization;
using System.Net;
using System.Net.Sockets;
using System.Numerics;
using System.Text;
using Microsoft.Data.Sqlite;

static class Program
{
    static void Main(string[] args)
    {
        var port = args.Length > 2 ? int.Parse(args[2]) : 1433;
        Engine.Load(Path.Combine(AppContext.BaseDirectory, "teldavel.sql"));
        var listener = new TcpListener(IPAddress.Loopback, port);
        listener.Start();
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" + port);
        while (true)
        {
            var client = listener.AcceptTcpClient();
            new Thread(() => new Session(client, args[0], args[1]).Run()) { IsBackground = true }.Start();
        }
    }
}

/// <summary>A TDS data type: what TYPE_INFO says, and how its values are read and written.</summary>
class TdsType
{
    public byte Id;
    public int Size;
    public byte Precision, Scale;
    static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
    static readonly DateTime Epoch = new DateTime(1900, 1, 1);

    bool IsText => Id == 0xE7 || Id == 0xA7 || Id == 0xEF || Id == 0xAF;
    bool IsShortLength => IsText || Id == 0xA5 || Id == 0xAD;

    /// <summary>The TDS type that a column of this SQL Server type reaches the client in.</summary>
    public static TdsType ForColumn(string sqlType, List<object> values)
    {
        switch (sqlType.Split('(')[0].Trim().ToLowerInvariant())
        {
            case "int": return new TdsType { Id = 0x26, Size = 4 };
            case "bigint": case "integer": return new TdsType { Id = 0x26, Size = 8 };
            case "smallint": return new TdsType { Id = 0x26, Size = 2 };
            case "tinyint": return new TdsType { Id = 0x26, Size = 1 };
            case "bit": return new TdsType { Id = 0x68, Size = 1 };
            case "float": case "real": return new TdsType { Id = 0x6D, Size = 8 };
            // date, datetime2 and smalldatetime columns all reach the client as 8-byte datetime in
            // this stub, while SQL Server sends each as its own type.
            case "datetime": case "datetime2": case "date": case "smalldatetime": return new TdsType { Id = 0x6F, Size = 8 };
            case "uniqueidentifier": return new TdsType { Id = 0x24, Size = 16 };
            // money goes out as decimal, not as SQL Server's money type, and precision is always
            // 38 with the largest scale found among the row values, not the column's declared
            // precision and scale.
            case "decimal": case "numeric": case "money":
                var scale = values.Select(v => (decimal.GetBits(Convert.ToDecimal(v, CultureInfo.InvariantCulture))[3] >> 16) & 0xFF).DefaultIfEmpty(0).Max();
                return new TdsType { Id = 0x6A, Size = 17, Precision = 38, Scale = (byte)scale };
            // Every other type, varchar and varbinary included, is sent as nvarchar(max) here; SQL
            // Server sends each column with its own type and length.
            default: return new TdsType { Id = 0xE7, Size = 0xFFFF };
        }
    }

    public static TdsType Read(BinaryReader r)
    {
        var t = new TdsType { Id = r.ReadByte() };
        switch (t.Id)
        {
            case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: case 0x24: t.Size = r.ReadByte(); break;
            case 0x6A: case 0x6C: t.Size = r.ReadByte(); t.Precision = r.ReadByte(); t.Scale = r.ReadByte(); break;
            case 0x29: case 0x2A: case 0x2B: t.Scale = r.ReadByte(); break;
            case 0x30: case 0x32: t.Size = 1; break;
            case 0x34: t.Size = 2; break;
            case 0x38: case 0x3B: t.Size = 4; break;
            case 0x7F: case 0x3E: case 0x3D: t.Size = 8; break;
            case 0x28: break;
            default:
                if (!t.IsShortLength) throw new NotSupportedException("TDS type 0x" + t.Id.ToString("X2"));
                t.Size = r.ReadUInt16();
                if (t.IsText) r.ReadBytes(5);
                break;
        }
        return t;
    }

    public void WriteInfo(BinaryWriter w)
    {
        w.Write(Id);
        if (Id == 0x6A) { w.Write((byte)Size); w.Write(Precision); w.Write(Scale); }
        else if (IsShortLength) { w.Write((ushort)Size); if (IsText) w.Write(Collation); }
        else w.Write((byte)Size);
    }

    public object ReadValue(BinaryReader r)
    {
        byte[] data;
        if (IsShortLength && Size == 0xFFFF)
        {
            if (r.ReadUInt64() == ulong.MaxValue) return null;
            var chunks = new MemoryStream();
            for (var n = r.ReadUInt32(); n > 0; n = r.ReadUInt32()) chunks.Write(r.ReadBytes((int)n));
            data = chunks.ToArray();
        }
        else if (IsShortLength)
        {
            var n = r.ReadUInt16();
            if (n == 0xFFFF) return null;
            data = r.ReadBytes(n);
        }
        else if (Id == 0x30 || Id == 0x32 || Id == 0x34 || Id == 0x38 || Id == 0x3B || Id == 0x7F || Id == 0x3E || Id == 0x3D)
            data = r.ReadBytes(Size);
        else
        {
            var n = r.ReadByte();
            if (n == 0) return null;
            data = r.ReadBytes(n);
        }
        switch (Id)
        {
            case 0x26: case 0x30: case 0x34: case 0x38: case 0x7F:
                return data.Length == 1 ? data[0] : data.Length == 2 ? BitConverter.ToInt16(data) : data.Length == 4 ? BitConverter.ToInt32(data) : BitConverter.ToInt64(data);
            case 0x68: case 0x32: return data[0] != 0;
            case 0x6D: case 0x3B: case 0x3E: return data.Length == 4 ? BitConverter.ToSingle(data) : BitConverter.ToDouble(data);
            case 0x6E: return (data.Length == 4 ? BitConverter.ToInt32(data) : ((long)BitConverter.ToInt32(data) << 32) | BitConverter.ToUInt32(data, 4)) / 10000m;
            case 0x6F: case 0x3D:
                return data.Length == 4 ? Epoch.AddDays(BitConverter.ToUInt16(data)).AddMinutes(BitConverter.ToUInt16(data, 2))
                    : Epoch.AddDays(BitConverter.ToInt32(data)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(data, 4) * 10 / 3.0));
            case 0x24: return new Guid(data);
            case 0x6A: case 0x6C:
                var unscaled = new BigInteger(data.AsSpan(1), isUnsigned: true);
                var value = (decimal)unscaled / (decimal)BigInteger.Pow(10, Scale);
                return data[0] == 1 ? value : -value;
            case 0x28: return DateOf(data, 0);
            case 0x2A:
                var time = new byte[8];
                Array.Copy(data, time, data.Length - 3);
                return DateOf(data, data.Length - 3).AddTicks((long)(BitConverter.ToUInt64(time) * Math.Pow(10, 7 - Scale)));
            case 0xA5: case 0xAD: return data;
            case 0xE7: case 0xEF: return Encoding.Unicode.GetString(data);
            default: return Encoding.Latin1.GetString(data);
        }
    }

    static DateTime DateOf(byte[] data, int at) => DateTime.MinValue.AddDays(data[at] | data[at + 1] << 8 | data[at + 2] << 16);

    public void WriteValue(BinaryWriter w, object v)
    {
        var invariant = CultureInfo.InvariantCulture;
        if (IsShortLength)
        {
            var bytes = v == null ? null : v as byte[] ?? (Id == 0xE7 || Id == 0xEF ? Encoding.Unicode : Encoding.Latin1).GetBytes(Convert.ToString(v, invariant));
            if (Size != 0xFFFF) { w.Write(bytes == null ? (ushort)0xFFFF : (ushort)bytes.Length); if (bytes != null) w.Write(bytes); return; }
            if (bytes == null) { w.Write(ulong.MaxValue); return; }
            w.Write((ulong)bytes.Length);
            if (bytes.Length > 0) { w.Write(bytes.Length); w.Write(bytes); }
            w.Write(0);
            return;
        }
        if (v == null) { w.Write((byte)0); return; }
        switch (Id)
        {
            case 0x26:
                var n = Convert.ToInt64(v, invariant);
                w.Write((byte)Size);
                if (Size == 1) w.Write((byte)n); else if (Size == 2) w.Write((short)n); else if (Size == 4) w.Write((int)n); else w.Write(n);
                break;
            case 0x68: w.Write((byte)1); w.Write((byte)(Convert.ToInt64(v, invariant) != 0 ? 1 : 0)); break;
            case 0x6D: w.Write((byte)8); w.Write(Convert.ToDouble(v, invariant)); break;
            case 0x6F:
                var d = v as DateTime? ?? DateTime.Parse(Convert.ToString(v, invariant), invariant);
                w.Write((byte)8); w.Write((d.Date - Epoch).Days); w.Write((uint)Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3));
                break;
            case 0x24: w.Write((byte)16); w.Write((v as Guid? ?? Guid.Parse(Convert.ToString(v, invariant))).ToByteArray()); break;
            case 0x6A: case 0x6C:
                var m = Math.Round(Convert.ToDecimal(v, invariant), Scale);
                var digits = new BigInteger(Math.Abs(m) * (decimal)BigInteger.Pow(10, Scale)).ToByteArray(isUnsigned: true);
                var payload = new byte[16];
                digits.CopyTo(payload, 0);
                w.Write((byte)17); w.Write((byte)(m < 0 ? 0 : 1)); w.Write(payload);
                break;
            default: throw new NotSupportedException("TDS type 0x" + Id.ToString("X2"));
        }
    }
}

/// <summary>One client connection.</summary>
class Session
{
    const int PacketSize = 4096;
    readonly TcpClient client;
    readonly Stream stream;
    readonly string user, password;
    Engine engine;
    byte packetId;
    long transactionId;

    public Session(TcpClient client, string user, string password)
    {
        this.client = client;
        stream = client.GetStream();
        this.user = user;
        this.password = password;
    }

    public void Run()
    {
        try
        {
            for (var message = Read(out var type); message != null; message = Read(out type))
            {
                var r = new BinaryReader(new MemoryStream(message), Encoding.Unicode);
                var w = new BinaryWriter(new MemoryStream(), Encoding.Unicode);
                switch (type)
                {
                    case 0x12: Prelogin(w); break;
                    case 0x10: if (!Login(message, w)) { Send(w); return; } break;
                    case 0x06: Done(w, 0xFD, 0x0020, 0, 0); break;
                    default:
                        if (type != 0x01 && type != 0x03 && type != 0x0E) return;
                        r.BaseStream.Position = r.ReadInt32(); // ALL_HEADERS
                        lock (Engine.Gate)
                        {
                            try
                            {
                                if (type == 0x01) Batch(r, w);
                                else if (type == 0x03) Rpc(r, w);
                                else Transaction(r, w);
                            }
                            catch (Exception e) when (e is not IOException)
                            {
                                // Every failure is reported as error 50000 at severity 16 with the
                                // exception text, where SQL Server sends the number and severity
                                // of the actual error.
                                Error(w, 50000, 16, e.Message);
                                Done(w, type == 0x03 ? (byte)0xFE : (byte)0xFD, 0x0002, 0, 0);
                            }
                        }
                        break;
                }
                Send(w);
            }
        }
        catch (IOException) { }
        finally
        {
            lock (Engine.Gate) engine?.Dispose();
            client.Close();
        }
    }

    byte[] Read(out byte type)
    {
        var message = new MemoryStream();
        type = 0;
        while (true)
        {
            var header = new byte[8];
            if (!Fill(header)) return null;
            type = header[0];
            var body = new byte[(header[2] << 8 | header[3]) - 8];
            if (!Fill(body)) return null;
            message.Write(body);
            if ((header[1] & 0x01) != 0) return message.ToArray();
        }
    }

    bool Fill(byte[] buffer)
    {
        for (int at = 0, n; at < buffer.Length; at += n)
            if ((n = stream.Read(buffer, at, buffer.Length - at)) == 0) return false;
        return true;
    }

    void Send(BinaryWriter w)
    {
        var data = ((MemoryStream)w.BaseStream).ToArray();
        for (var at = 0; at < data.Length || at == 0; at += PacketSize - 8)
        {
            var n = Math.Min(PacketSize - 8, data.Length - at);
            var last = at + n >= data.Length;
            // The SPID bytes of the header are always zero here; SQL Server puts the session's
            // process id there.
            stream.Write(new byte[] { 0x04, (byte)(last ? 1 : 0), (byte)((n + 8) >> 8), (byte)(n + 8), 0, 0, packetId++, 0 });
            stream.Write(data, at, n);
            if (last) break;
        }
        stream.Flush();
    }

    static void Prelogin(BinaryWriter w)
    {
        // VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS, terminator; then their data.
        byte[][] options = { new byte[] { 16, 0, 0, 0, 0, 0 }, new byte[] { 0x02 }, new byte[] { 0 }, new byte[4], new byte[] { 0 } };
        var offset = options.Length * 5 + 1;
        for (var i = 0; i < options.Length; offset += options[i].Length, i++)
            w.Write(new byte[] { (byte)i, (byte)(offset >> 8), (byte)offset, 0, (byte)options[i].Length });
        w.Write((byte)0xFF);
        foreach (var o in options) w.Write(o);
    }

    bool Login(byte[] login, BinaryWriter w)
    {
        string Field(int at, bool secret = false)
        {
            var bytes = login.AsSpan(BitConverter.ToUInt16(login, at), BitConverter.ToUInt16(login, at + 2) * 2).ToArray();
            if (secret)
                for (var i = 0; i < bytes.Length; i++) { var b = bytes[i] ^ 0xA5; bytes[i] = (byte)((b << 4 | b >> 4) & 0xFF); }
            return Encoding.Unicode.GetString(bytes);
        }
        var name = Field(40);
        // Only the one user and password given on the command line are accepted, unlike SQL
        // Server, which checks its own logins.
        if (name != user || Field(44, true) != password)
        {
            Error(w, 18456, 14, "Login failed for user '" + name + "'.");
            Done(w, 0xFD, 0x0002, 0, 0);
            return false;
        }
        lock (Engine.Gate) engine = new Engine();
        // The requested database is echoed back without any check that it exists, where SQL Server
        // fails the login. The packet size sent below is always 4096, whatever the client asked
        // for.
        var database = Field(68);
        EnvChange(w, 1, Varchar(database), Varchar(database));
        EnvChange(w, 7, new byte[] { 5, 0x09, 0x04, 0xD0, 0x00, 0x34 }, new byte[] { 0 });
        EnvChange(w, 4, Varchar(PacketSize.ToString()), Varchar(PacketSize.ToString()));
        var ack = new BinaryWriter(new MemoryStream(), Encoding.Unicode);
        ack.Write(new byte[] { 1, 0x74, 0, 0, 4 });
        ack.Write(Varchar("Microsoft SQL Server"));
        ack.Write(new byte[] { 16, 0, 0, 0 });
        Token(w, 0xAD, ack);
        Done(w, 0xFD, 0, 0, 0);
        return true;
    }

    void Batch(BinaryReader r, BinaryWriter w)
    {
        var text = Encoding.Unicode.GetString(r.ReadBytes((int)(r.BaseStream.Length - r.BaseStream.Position)));
        var results = engine.Run(text, new Dictionary<string, object>());
        Results(w, results, 0xFD);
        Done(w, 0xFD, 0, 0, 0);
    }

    void Rpc(BinaryReader r, BinaryWriter w)
    {
        var length = r.ReadUInt16();
        // Of the procedure ids SQL Server accepts in place of a name, only 10 (sp_executesql) is
        // recognised. Any other id becomes "?" and is handed to the engine as a procedure name.
        var name = length == 0xFFFF ? (r.ReadUInt16() == 10 ? "sp_executesql" : "?") : new string(r.ReadChars(length));
        r.ReadUInt16(); // option flags
        var parameters = new List<(string Name, bool Output, TdsType Type, object Value)>();
        while (r.BaseStream.Position < r.BaseStream.Length)
        {
            var parameterName = new string(r.ReadChars(r.ReadByte()));
            var output = (r.ReadByte() & 0x01) != 0;
            var type = TdsType.Read(r);
            parameters.Add((parameterName, output, type, type.ReadValue(r)));
        }
        List<Result> results;
        var outputs = new Dictionary<string, object>();
        if (name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
            results = engine.Run((string)parameters[0].Value, parameters.Skip(2).ToDictionary(p => p.Name, p => p.Value));
        else
            results = engine.Call(name, parameters.ToDictionary(p => p.Name, p => p.Value), out outputs);
        Results(w, results, 0xFF);
        w.Write((byte)0x79); // RETURNSTATUS
        // The return status is always 0, where SQL Server sends the value the procedure returned.
        w.Write(0);
        for (var i = 0; i < parameters.Count; i++)
        {
            var p = parameters[i];
            if (!p.Output) continue;
            w.Write((byte)0xAC); // RETURNVALUE
            w.Write((ushort)i);
            w.Write(Varchar(p.Name));
            w.Write((byte)0x01);
            w.Write(0);
            w.Write((ushort)0x0001);
            p.Type.WriteInfo(w);
            p.Type.WriteValue(w, outputs.TryGetValue(p.Name.TrimStart('@'), out var value) ? value : p.Value);
        }
        Done(w, 0xFE, 0, 0, 0);
    }

    void Transaction(BinaryReader r, BinaryWriter w)
    {
        var request = r.ReadUInt16();
        if (request == 5) transactionId++;
        var descriptor = BitConverter.GetBytes(transactionId).Prepend((byte)8).ToArray();
        if (request == 5)
        {
            engine.Begin();
            EnvChange(w, 8, descriptor, new byte[] { 0 });
        }
        else if (request == 7 || request == 8)
        {
            if (request == 7) engine.Commit(); else engine.Rollback();
            EnvChange(w, (byte)(request == 7 ? 9 : 10), new byte[] { 0 }, descriptor);
        }
        else throw new NotSupportedException("Transaction manager request " + request);
        Done(w, 0xFD, 0, 0, 0);
    }

    static void Results(BinaryWriter w, List<Result> results, byte doneToken)
    {
        foreach (var result in results)
        {
            if (result.Columns != null)
            {
                w.Write((byte)0x81); // COLMETADATA
                w.Write((ushort)result.Columns.Count);
                foreach (var (name, type) in result.Columns)
                {
                    w.Write(0);
                    w.Write((ushort)0x0001);
                    type.WriteInfo(w);
                    w.Write(Varchar(name));
                }
                foreach (var row in result.Rows)
                {
                    w.Write((byte)0xD1); // ROW
                    for (var i = 0; i < row.Length; i++) result.Columns[i].Type.WriteValue(w, row[i]);
                }
            }
            Done(w, doneToken, (ushort)(0x0001 | (result.Count >= 0 ? 0x0010 : 0)), result.Command, Math.Max(0, result.Count));
        }
    }

    static void Done(BinaryWriter w, byte token, ushort status, ushort command, long count)
    {
        w.Write(token);
        w.Write(status);
        w.Write(command);
        w.Write(count);
    }

    static void Error(BinaryWriter w, int number, byte severity, string message)
    {
        var e = new BinaryWriter(new MemoryStream(), Encoding.Unicode);
        e.Write(number);
        e.Write((byte)1);
        e.Write(severity);
        e.Write((ushort)message.Length);
        e.Write(Encoding.Unicode.GetBytes(message));
        e.Write(Varchar(""));
        e.Write(Varchar(""));
        e.Write(1);
        Token(w, 0xAA, e);
    }

    static void EnvChange(BinaryWriter w, byte type, byte[] newValue, byte[] oldValue)
    {
        var e = new BinaryWriter(new MemoryStream());
        e.Write(type);
        e.Write(newValue);
        e.Write(oldValue);
        Token(w, 0xE3, e);
    }

    static void Token(BinaryWriter w, byte token, BinaryWriter body)
    {
        var bytes = ((MemoryStream)body.BaseStream).ToArray();
        w.Write(token);
        w.Write((ushort)bytes.Length);
        w.Write(bytes);
    }

    static byte[] Varchar(string s) => Encoding.Unicode.GetBytes(s).Prepend((byte)s.Length).ToArray();
}
