// Stand-in for SQL Server, not the real product: a small TDS 7.4 server that answers what the
// program's SqlClient (Mono's) sends, and keeps each database (the connection's Initial Catalog) in
// an SQLite file <data>/<name>.db, created from the program's schema on first use.
// It also answers the SQL Browser (UDP 1434) for named instances such as (local)\quavetix, and
// takes Windows authentication (NTLM inside SPNEGO) as a plain sign-in stand-in that accepts
// every user.
// Usage: dotnet SqlServerStub.dll <data folder> <schema folder> <seed folder>
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

/// <summary>
/// Listens for TDS connections on port 1433 of both loopback addresses and serves each client with
/// its own Session on its own thread, while one more thread per address answers SQL Browser
/// requests on UDP 1434. A Session reads whole messages and handles prelogin and login. It then
/// runs batches and RPCs against an SQLite connection to the database named at login, writing
/// replies as tokens built by Tokens and reading RPC parameters with Reader.
/// </summary>
static class Program
{
    internal const int Port = 1433;
    internal static string DataDir, SchemaDir, SeedDir;

    static void Main(string[] args)
    {
        DataDir = Path.GetFullPath(args[0]);
        SchemaDir = Path.GetFullPath(args[1]);
        SeedDir = Path.GetFullPath(args[2]);
        Directory.CreateDirectory(DataDir);
        foreach (var addr in new[] { IPAddress.Loopback, IPAddress.IPv6Loopback })
        {
            var tcp = new TcpListener(addr, Port);
            tcp.Start();
            new Thread(() => { while (true) { var c = tcp.AcceptTcpClient(); new Thread(() => new Session(c).Run()) { IsBackground = true }.Start(); } }) { IsBackground = true }.Start();
            new Thread(() => Browser(addr)) { IsBackground = true }.Start();
        }
        Console.WriteLine($"SQL Server stand-in listening on port {Port}");
        Thread.Sleep(Timeout.Infinite);
    }

    // SQL Browser: a request 0x04 <instance> 0 is answered with the TCP port of that instance.
    static void Browser(IPAddress addr)
    {
        using var udp = new UdpClient(new IPEndPoint(addr, 1434));
        while (true)
        {
            IPEndPoint remote = null;
            var req = udp.Receive(ref remote);
            if (req.Length == 0 || (req[0] != 3 && req[0] != 4)) continue;
            // Any instance name gets a reply naming it with port 1433, and 0x03 is answered for
            // MSSQLSERVER alone, whereas the SQL Browser service answers only for installed
            // instances and lists all of them for 0x03.
            var inst = req[0] == 4 ? Encoding.ASCII.GetString(req, 1, req.Length - 1).TrimEnd('\0') : "MSSQLSERVER";
            var text = Encoding.ASCII.GetBytes($"ServerName;{Dns.GetHostName()};InstanceName;{inst.ToUpperInvariant()};IsClustered;No;Version;15.0.2000.5;tcp;{Port};;");
            var resp = new byte[3 + text.Length];
            resp[0] = 5; resp[1] = (byte)text.Length; resp[2] = (byte)(text.Length >> 8);
            text.CopyTo(resp, 3);
            udp.Send(resp, resp.Length, remote);
        }
    }
}

enum Col { Int, BigInt, Bit, Float, Text }

class Session
{
    static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 }; // Latin1_General_CI_AS
    readonly TcpClient client;
    readonly NetworkStream stream;
    SqliteConnection db;
    string database = "master";
    byte packetId;

    public Session(TcpClient c) { client = c; stream = c.GetStream(); }

    public void Run()
    {
        try
        {
            while (true)
            {
                var (type, msg) = ReadMessage();
                if (type < 0) break;
                // Message types not matched here, such as transaction manager requests (0x0E), get
                // no reply, while SQL Server answers each request.
                switch (type)
                {
                    case 0x12: Prelogin(); break;
                    case 0x10: Login7(msg); break;
                    case 0x11: FinishLogin(); break;
                    case 0x01: Batch(msg); break;
                    case 0x03: Rpc(msg); break;
                    case 0x06: var t = new Tokens(); t.Done(0xFD, 0x20, 0); Send(t.ToArray()); break;
                }
            }
        }
        catch (IOException) { }
        catch (Exception e) { Console.Error.WriteLine(e); }
        finally { db?.Dispose(); client.Close(); }
    }

    (int, byte[]) ReadMessage()
    {
        var body = new MemoryStream();
        int type = -1;
        while (true)
        {
            var head = new byte[8];
            if (!ReadFull(head)) return (-1, null);
            type = head[0];
            var data = new byte[((head[2] << 8) | head[3]) - 8];
            if (!ReadFull(data)) return (-1, null);
            body.Write(data);
            if ((head[1] & 1) != 0) return (type, body.ToArray());
        }
    }

    bool ReadFull(byte[] buf)
    {
        int n = 0;
        while (n < buf.Length)
        {
            int r = stream.Read(buf, n, buf.Length - n);
            if (r <= 0) return false;
            n += r;
        }
        return true;
    }

    void Send(byte[] data)
    {
        const int max = 4096 - 8;
        int off = 0;
        do
        {
            int len = Math.Min(max, data.Length - off);
            var head = new byte[] { 0x04, (byte)(off + len >= data.Length ? 1 : 0), (byte)((len + 8) >> 8), (byte)(len + 8), 0, 0x34, ++packetId, 0 };
            stream.Write(head);
            stream.Write(data, off, len);
            off += len;
        } while (off < data.Length);
        stream.Flush();
    }

    // PRELOGIN: version 15.0, encryption not supported, no instance check, no MARS.
    void Prelogin()
    {
        var opts = new (byte, byte[])[] { (0, new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }), (1, new byte[] { 2 }), (2, new byte[] { 0 }), (3, new byte[4]), (4, new byte[] { 0 }) };
        var ms = new MemoryStream();
        int off = opts.Length * 5 + 1;
        foreach (var (id, v) in opts) { ms.WriteByte(id); ms.WriteByte((byte)(off >> 8)); ms.WriteByte((byte)off); ms.WriteByte(0); ms.WriteByte((byte)v.Length); off += v.Length; }
        ms.WriteByte(0xFF);
        foreach (var (_, v) in opts) ms.Write(v);
        Send(ms.ToArray());
    }

    void Login7(byte[] b)
    {
        int U16(int p) => b[p] | (b[p + 1] << 8);
        int dbOff = U16(68), dbLen = U16(70);
        if (dbLen > 0) database = Encoding.Unicode.GetString(b, dbOff, dbLen * 2);
        bool integrated = (b[25] & 0x80) != 0;
        if (integrated && U16(80) > 0)
        {
            // Windows authentication: the client's NTLM NEGOTIATE is answered with a CHALLENGE;
            // the AUTHENTICATE that follows (packet 0x11) is accepted as it is.
            var t = new Tokens();
            var resp = Ntlm.SpnegoChallenge();
            t.Byte(0xED); t.UShort(resp.Length); t.Bytes(resp);
            Send(t.ToArray());
            return;
        }
        // No user name or password is checked, so every SQL sign-in succeeds; SQL Server rejects a
        // bad one with error 18456.
        FinishLogin();
    }

    void FinishLogin()
    {
        db = OpenDatabase(database);
        var t = new Tokens();
        t.EnvChange(1, t.BVarChar(database), t.BVarChar("master"));
        t.EnvChange(7, new byte[] { 5 }.Concat(Collation).ToArray(), new byte[] { 0 });
        t.EnvChange(4, t.BVarChar("4096"), t.BVarChar("4096"));
        var ack = new Tokens();
        ack.Byte(1); ack.Bytes(new byte[] { 0x74, 0, 0, 0x04 }); ack.Bytes(ack.BVarChar("Microsoft SQL Server")); ack.Bytes(new byte[] { 15, 0, 0x07, 0xD0 });
        var a = ack.ToArray();
        t.Byte(0xAD); t.UShort(a.Length); t.Bytes(a);
        t.Done(0xFD, 0, 0);
        Send(t.ToArray());
    }

    static readonly object CreateLock = new();

    static SqliteConnection OpenDatabase(string name)
    {
        var file = Path.Combine(Program.DataDir, Path.GetFileName(name) + ".db");
        lock (CreateLock)
        {
            // A catalog with no file yet is created from the schema and seed, where SQL Server
            // refuses a missing database with error 4060.
            bool isNew = !File.Exists(file);
            var con = new SqliteConnection("Data Source=" + file + ";Default Timeout=30");
            con.Open();
            con.CreateFunction("GetDate", () => DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff"));
            if (isNew)
            {
                Run(con, "PRAGMA journal_mode=WAL;" + File.ReadAllText(Path.Combine(Program.SchemaDir, "schema.sql")));
                var seed = Path.Combine(Program.SeedDir, Path.GetFileName(name) + ".sql");
                if (File.Exists(seed)) Run(con, File.ReadAllText(seed));
            }
            return con;
        }
    }

    static void Run(SqliteConnection con, string sql)
    {
        using var cmd = con.CreateCommand();
        cmd.CommandText = sql;
        cmd.ExecuteNonQuery();
    }

    void Batch(byte[] b)
    {
        int headers = BitConverter.ToInt32(b, 0);
        var sql = Encoding.Unicode.GetString(b, headers, b.Length - headers);
        var t = new Tokens();
        Execute(t, sql, new Dictionary<string, object>(), false);
        Send(t.ToArray());
    }

    // RPC: sp_executesql (ProcID 10) with its statement, declarations and values, or the call of
    // a procedure by name, which runs <schema>/<name>.sql with the given parameters.
    void Rpc(byte[] b)
    {
        var r = new Reader(b, BitConverter.ToInt32(b, 0));
        int nameLen = r.UShort();
        string proc = nameLen == 0xFFFF ? (r.UShort() == 10 ? "sp_executesql" : "?") : r.Unicode(nameLen);
        r.UShort();
        var values = new List<(string, object)>();
        while (r.Pos < b.Length) values.Add(r.Param());
        var t = new Tokens();
        if (proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
            Execute(t, (string)values[0].Item2, values.Skip(2).ToDictionary(v => v.Item1, v => v.Item2), true);
        else
        {
            var file = Path.Combine(Program.SchemaDir, Path.GetFileName(proc.Trim('[', ']')) + ".sql");
            if (File.Exists(file)) Execute(t, File.ReadAllText(file), values.ToDictionary(v => v.Item1, v => v.Item2), true);
            else { t.Error(2812, $"Could not find stored procedure '{proc}'."); t.Done(0xFF, 0x02, 0); }
        }
        // The return status is always 0, unlike SQL Server, which sends the value the procedure
        // returns.
        t.Byte(0x79); t.Int(0);
        t.Done(0xFE, 0, 0);
        Send(t.ToArray());
    }

    void Execute(Tokens t, string sql, Dictionary<string, object> pars, bool rpc)
    {
        byte done = rpc ? (byte)0xFF : (byte)0xFD;
        try
        {
            using var cmd = db.CreateCommand();
            cmd.CommandText = Rewrite(sql);
            foreach (var p in pars) cmd.Parameters.AddWithValue(p.Key.StartsWith("@") ? p.Key : "@" + p.Key, p.Value ?? DBNull.Value);
            using var r = cmd.ExecuteReader();
            do
            {
                if (r.FieldCount > 0) t.Done(done, 0x11, WriteResult(t, r), 0xC1);
            } while (r.NextResult());
            t.Done(done, (ushort)(rpc ? 0x11 : 0x10), Math.Max(0, r.RecordsAffected));
        }
        catch (SqliteException e)
        {
            // Every SQLite constraint failure becomes 2627 and any other error 50000, with
            // severity 16; SQL Server gives distinct numbers, such as 547 for a foreign key
            // conflict.
            t.Error(e.SqliteErrorCode == 19 ? 2627 : 50000, e.Message);
            t.Done(done, (ushort)(rpc ? 0x03 : 0x02), 0);
        }
    }

    // The T-SQL that the program sends and SQLite does not read.
    static readonly Regex UpdateFromJoin = new(@"^\s*UPDATE\s+(\S+)\s+SET\s+(.+?)\s+FROM\s+(\S+)\s+INNER\s+JOIN\s+(\S+)\s+ON\s+(.+?)\s+WHERE\s+(.+)$", RegexOptions.IgnoreCase | RegexOptions.Singleline);

    internal static string Rewrite(string sql)
    {
        // Only ISNULL and one UPDATE FROM INNER JOIN shape are translated; other T-SQL goes to
        // SQLite as written and can fail where SQL Server would run it.
        sql = Regex.Replace(sql, @"\bISNULL\s*\(", "IFNULL(", RegexOptions.IgnoreCase);
        var m = UpdateFromJoin.Match(sql);
        if (m.Success && m.Groups[1].Value.Equals(m.Groups[3].Value, StringComparison.OrdinalIgnoreCase))
        {
            var set = Regex.Replace(m.Groups[2].Value, @"(^|,)\s*" + Regex.Escape(m.Groups[1].Value) + @"\.", "$1", RegexOptions.IgnoreCase);
            sql = $"UPDATE {m.Groups[1].Value} SET {set} FROM {m.Groups[4].Value} WHERE ({m.Groups[5].Value}) AND ({m.Groups[6].Value})";
        }
        return sql;
    }

    static Col Kind(string decl, object sample)
    {
        // Types come from the SQLite declared type or first non-null value, so dates go out as
        // nvarchar and decimals as float, where SQL Server sends each column's own type.
        decl = (decl ?? "").ToLowerInvariant();
        if (decl.Contains("bigint")) return Col.BigInt;
        if (decl.Contains("int")) return Col.Int;
        if (decl == "bit") return Col.Bit;
        if (new[] { "float", "real", "money", "decimal", "numeric", "double" }.Any(decl.Contains)) return Col.Float;
        if (decl != "" && decl != "blob") return Col.Text;
        return sample switch
        {
            long l => l is >= int.MinValue and <= int.MaxValue ? Col.Int : Col.BigInt,
            double => Col.Float,
            _ => Col.Text,
        };
    }

    static int WriteResult(Tokens t, SqliteDataReader r)
    {
        int n = r.FieldCount;
        var rows = new List<object[]>();
        var decl = new string[n];
        for (int i = 0; i < n; i++) { try { decl[i] = r.GetDataTypeName(i); } catch (Exception) { decl[i] = ""; } }
        while (r.Read())
        {
            var row = new object[n];
            r.GetValues(row);
            rows.Add(row);
        }
        var kinds = new Col[n];
        for (int i = 0; i < n; i++)
            kinds[i] = Kind(decl[i], rows.Select(x => x[i]).FirstOrDefault(v => v is not DBNull));
        t.Byte(0x81); t.UShort(n);
        for (int i = 0; i < n; i++)
        {
            t.Int(0); t.UShort(0x0001);
            switch (kinds[i])
            {
                case Col.Int: t.Byte(0x26); t.Byte(4); break;
                case Col.BigInt: t.Byte(0x26); t.Byte(8); break;
                case Col.Bit: t.Byte(0x68); t.Byte(1); break;
                case Col.Float: t.Byte(0x6D); t.Byte(8); break;
                default: t.Byte(0xE7); t.UShort(0xFFFF); t.Bytes(Collation); break;
            }
            t.Bytes(t.BVarChar(r.GetName(i)));
        }
        foreach (var row in rows)
        {
            t.Byte(0xD1);
            for (int i = 0; i < n; i++) t.Value(kinds[i], row[i]);
        }
        return rows.Count;
    }
}

class Tokens
{
    readonly MemoryStream ms = new();
    public byte[] ToArray() => ms.ToArray();
    public void Byte(byte b) => ms.WriteByte(b);
    public void Bytes(byte[] b) => ms.Write(b);
    public void UShort(int v) => Bytes(BitConverter.GetBytes((ushort)v));
    public void Int(int v) => Bytes(BitConverter.GetBytes(v));
    public byte[] BVarChar(string s) => new[] { (byte)s.Length }.Concat(Encoding.Unicode.GetBytes(s)).ToArray();

    public void EnvChange(byte type, byte[] newValue, byte[] oldValue)
    {
        Byte(0xE3); UShort(1 + newValue.Length + oldValue.Length); Byte(type); Bytes(newValue); Bytes(oldValue);
    }

    public void Done(byte token, ushort status, long count, ushort curCmd = 0xC3)
    {
        Byte(token); UShort(status); UShort(curCmd); Bytes(BitConverter.GetBytes(count));
    }

    public void Error(int number, string message)
    {
        var body = new Tokens();
        body.Int(number); body.Byte(1); body.Byte(16);
        body.UShort(message.Length); body.Bytes(Encoding.Unicode.GetBytes(message));
        body.Bytes(BVarChar("QUAVETIX")); body.Byte(0); body.Int(1);
        var b = body.ToArray();
        Byte(0xAA); UShort(b.Length); Bytes(b);
    }

    public void Value(Col kind, object v)
    {
        if (v is DBNull || v == null)
        {
            if (kind == Col.Text) Bytes(BitConverter.GetBytes(ulong.MaxValue)); else Byte(0);
            return;
        }
        var inv = System.Globalization.CultureInfo.InvariantCulture;
        switch (kind)
        {
            case Col.Int: Byte(4); Int(v is string s ? (int.TryParse(s, out var i) ? i : 0) : Convert.ToInt32(v)); break;
            case Col.BigInt: Byte(8); Bytes(BitConverter.GetBytes(Convert.ToInt64(v))); break;
            case Col.Bit: Byte(1); Byte((byte)(v is string sb ? (sb == "1" || sb.Equals("true", StringComparison.OrdinalIgnoreCase) ? 1 : 0) : Convert.ToInt64(v) != 0 ? 1 : 0)); break;
            case Col.Float: Byte(8); Bytes(BitConverter.GetBytes(v is string sf ? (double.TryParse(sf, System.Globalization.NumberStyles.Float, inv, out var d) ? d : 0) : Convert.ToDouble(v))); break;
            default:
                var text = Encoding.Unicode.GetBytes(Convert.ToString(v, inv));
                Bytes(BitConverter.GetBytes((ulong)text.Length));
                if (text.Length > 0) { Int(text.Length); Bytes(text); }
                Int(0);
                break;
        }
    }
}

// Reads the parameters of an RPC request: name, status, TYPE_INFO and value.
class Reader
{
    readonly byte[] b;
    public int Pos;
    public Reader(byte[] data, int pos) { b = data; Pos = pos; }
    public byte Byte() => b[Pos++];
    public int UShort() { int v = b[Pos] | (b[Pos + 1] << 8); Pos += 2; return v; }
    public uint UInt() { uint v = BitConverter.ToUInt32(b, Pos); Pos += 4; return v; }
    public string Unicode(int chars) { var s = Encoding.Unicode.GetString(b, Pos, chars * 2); Pos += chars * 2; return s; }

    public (string, object) Param()
    {
        string name = Unicode(Byte());
        Byte(); // status
        byte type = Byte();
        switch (type)
        {
            case 0x26: case 0x6D: case 0x68: case 0x6E: case 0x6F: // INTN, FLTN, BITN, MONEYN, DATETIMN
            {
                Byte();
                int len = Byte();
                if (len == 0) return (name, null);
                var v = b.AsSpan(Pos, len).ToArray(); Pos += len;
                object val = type switch
                {
                    0x26 => len switch { 1 => (long)v[0], 2 => BitConverter.ToInt16(v), 4 => BitConverter.ToInt32(v), _ => BitConverter.ToInt64(v) },
                    0x6D => len == 4 ? BitConverter.ToSingle(v) : BitConverter.ToDouble(v),
                    0x68 => v[0] != 0 ? 1L : 0L,
                    0x6E => (len == 4 ? BitConverter.ToInt32(v) : ((long)BitConverter.ToInt32(v, 0) << 32) | BitConverter.ToUInt32(v, 4)) / 10000.0,
                    _ => new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(v, 0)).AddMilliseconds(BitConverter.ToUInt32(v, 4) * 10 / 3.0).ToString("yyyy-MM-dd HH:mm:ss.fff"),
                };
                return (name, val);
            }
            case 0x6A: case 0x6C: // DECIMALN, NUMERICN
            {
                Byte(); Byte(); int scale = Byte();
                int len = Byte();
                if (len == 0) return (name, null);
                int sign = Byte();
                var mag = new System.Numerics.BigInteger(b.AsSpan(Pos, len - 1), isUnsigned: true);
                Pos += len - 1;
                return (name, (double)mag / Math.Pow(10, scale) * (sign == 1 ? 1 : -1));
            }
            case 0xE7: case 0xA7: case 0xEF: case 0xAF: case 0xA5: case 0xAD: // (N)VARCHAR, (N)CHAR, VARBINARY
            {
                int max = UShort();
                bool chars = type != 0xA5 && type != 0xAD;
                if (chars) Pos += 5;
                byte[] data;
                if (max == 0xFFFF)
                {
                    ulong total = BitConverter.ToUInt64(b, Pos); Pos += 8;
                    if (total == ulong.MaxValue) return (name, null);
                    var ms = new MemoryStream();
                    for (uint n; (n = UInt()) != 0; Pos += (int)n) ms.Write(b, Pos, (int)n);
                    data = ms.ToArray();
                }
                else
                {
                    int len = UShort();
                    if (len == 0xFFFF) return (name, null);
                    data = b.AsSpan(Pos, len).ToArray(); Pos += len;
                }
                if (!chars) return (name, data);
                return (name, type == 0xE7 || type == 0xEF ? Encoding.Unicode.GetString(data) : Encoding.Latin1.GetString(data));
            }
            default:
                // Other types, such as a GUID or datetime2, which SQL Server accepts, end the
                // session here, as Run catches the exception and closes the connection.
                throw new NotSupportedException($"parameter type 0x{type:X2}");
        }
    }
}

// The CHALLENGE of the Windows-authentication stand-in, inside a SPNEGO NegTokenResp.
static class Ntlm
{
    public static byte[] SpnegoChallenge()
    {
        var ntlmssp = new byte[] { 0x06, 0x0A, 0x2B, 0x06, 0x01, 0x04, 0x01, 0x82, 0x37, 0x02, 0x02, 0x0A };
        return Der(0xA1, Der(0x30, Der(0xA0, new byte[] { 0x0A, 0x01, 0x01 }), Der(0xA1, ntlmssp), Der(0xA2, Der(0x04, Challenge()))));
    }

    static byte[] Challenge()
    {
        var target = Encoding.Unicode.GetBytes("QUAVETIX");
        var info = new Tokens();
        info.UShort(2); info.UShort(target.Length); info.Bytes(target);
        var host = Encoding.Unicode.GetBytes("LOCALHOST");
        info.UShort(1); info.UShort(host.Length); info.Bytes(host);
        info.UShort(0); info.UShort(0);
        var ti = info.ToArray();
        var m = new Tokens();
        m.Bytes(Encoding.ASCII.GetBytes("NTLMSSP\0")); m.Int(2);
        m.UShort(target.Length); m.UShort(target.Length); m.Int(56);
        m.Int(unchecked((int)0xE2898235));
        m.Bytes(System.Security.Cryptography.RandomNumberGenerator.GetBytes(8));
        m.Bytes(new byte[8]);
        m.UShort(ti.Length); m.UShort(ti.Length); m.Int(56 + target.Length);
        m.Bytes(new byte[] { 6, 1, 0xB1, 0x1D, 0, 0, 0, 15 });
        m.Bytes(target); m.Bytes(ti);
        return m.ToArray();
    }

    static byte[] Der(byte tag, params byte[][] parts)
    {
        var content = parts.SelectMany(p => p).ToArray();
        var len = content.Length < 128 ? new[] { (byte)content.Length }
            : content.Length < 256 ? new byte[] { 0x81, (byte)content.Length }
            : new byte[] { 0x82, (byte)(content.Length >> 8), (byte)content.Length };
        return new[] { tag }.Concat(len).Concat(content).ToArray();
    }
}
