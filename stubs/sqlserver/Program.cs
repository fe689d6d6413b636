// SQL Server stand-in for brinolin: a small TDS 7.4 server on loopback that speaks as much of the
// protocol as the site's SqlClient calls use. Each stored procedure call (an RPC request, or a
// batch that is only a procedure name) runs the PostgreSQL function of that name through Npgsql,
// which does the real work, and its rows come back as TDS tokens. A function that returns a single
// value named after itself tells how many rows it changed.
// Usage: sqlserver <port> <PostgreSQL connection string>
using System.Net;
using System.Net.Sockets;
using System.Text;
using Npgsql;

Encoding.RegisterProvider(CodePagesEncodingProvider.Instance);
var db = NpgsqlDataSource.Create(args[1]);
var listener = new TcpListener(IPAddress.Loopback, int.Parse(args[0]));
listener.Start();
while (true)
{
    var client = listener.AcceptTcpClient();
    new Thread(() => Tds.Serve(client, db)) { IsBackground = true }.Start();
}

static class Tds
{
    // Chinese_PRC_CI_AS: LCID 0x0804, sort id 0, so char data travels in code page 936.
    static readonly byte[] Collation = { 0x04, 0x08, 0xD0, 0x00, 0x00 };
    static readonly Encoding Ansi = Encoding.GetEncoding(936);
    const ushort DoneCount = 0x10, DoneError = 0x02, DoneAttention = 0x20, Select = 0xC1;

    public static void Serve(TcpClient client, NpgsqlDataSource db)
    {
        client.NoDelay = true;
        using var stream = client.GetStream();
        try
        {
            while (true)
            {
                var (type, data) = Read(stream);
                var w = new BinaryWriter(new MemoryStream());
                switch (type)
                {
                    case 18: // PRELOGIN: version 11.0, encryption not supported
                        w.Write(new byte[] { 0, 0, 11, 0, 6, 1, 0, 17, 0, 1, 0xFF, 11, 0, 0, 0, 0, 0, 2 });
                        break;
                    case 16: // LOGIN7: any user may log in
                        w.Write((byte)0xE3); w.Write((ushort)8); w.Write((byte)7);
                        w.Write((byte)5); w.Write(Collation); w.Write((byte)0);
                        var name = Encoding.Unicode.GetBytes("brinolin");
                        w.Write((byte)0xAD); w.Write((ushort)(10 + name.Length)); w.Write((byte)1);
                        w.Write(new byte[] { 0x74, 0, 0, 4 }); w.Write((byte)8); w.Write(name);
                        w.Write(new byte[] { 11, 0, 0, 0 });
                        Done(w, 0, 0, 0);
                        break;
                    case 1: // SQL batch: ALL_HEADERS, then the text, here a procedure name
                        // The whole batch text, trimmed, is taken as one procedure name and run
                        // with no arguments, whereas SQL Server would parse and execute it as
                        // T-SQL.
                        var text = Encoding.Unicode.GetString(data, BitConverter.ToInt32(data, 0), data.Length - BitConverter.ToInt32(data, 0));
                        Call(w, db, text.Trim(), new List<(string, object)>());
                        break;
                    case 3: // RPC request
                        var (proc, args) = ParseRpc(data);
                        Call(w, db, proc, args);
                        break;
                    case 6: // attention
                        Done(w, DoneAttention, 0, 0);
                        break;
                }
                Write(stream, w);
            }
        }
        catch (EndOfStreamException) { }
        catch (IOException) { }
    }

    static (byte, byte[]) Read(Stream s)
    {
        var message = new MemoryStream();
        while (true)
        {
            var header = new byte[8];
            s.ReadExactly(header);
            var body = new byte[(header[2] << 8 | header[3]) - 8];
            s.ReadExactly(body);
            message.Write(body);
            if ((header[1] & 1) != 0) return (header[0], message.ToArray());
        }
    }

    // Sends the reply in packets of at most 4096 bytes, the client's packet size.
    static void Write(Stream s, BinaryWriter w)
    {
        var data = ((MemoryStream)w.BaseStream).ToArray();
        for (int offset = 0, id = 1; offset < data.Length || id == 1; id++)
        {
            int n = Math.Min(4088, data.Length - offset);
            bool last = offset + n == data.Length;
            s.Write(new byte[] { 4, (byte)(last ? 1 : 0), (byte)((n + 8) >> 8), (byte)(n + 8), 0, 0, (byte)id, 0 });
            s.Write(data, offset, n);
            offset += n;
        }
    }

    static (string, List<(string, object)>) ParseRpc(byte[] d)
    {
        int p = BitConverter.ToInt32(d, 0);
        int len = BitConverter.ToUInt16(d, p);
        var proc = Encoding.Unicode.GetString(d, p + 2, len * 2);
        p += 2 + len * 2 + 2;
        var args = new List<(string, object)>();
        while (p < d.Length)
        {
            len = d[p];
            var name = Encoding.Unicode.GetString(d, p + 1, len * 2);
            p += 1 + len * 2 + 1;
            byte type = d[p++];
            object value;
            switch (type)
            {
                case 0x26: // INTN
                    len = d[p + 1];
                    p += 2;
                    value = len == 0 ? null : len == 4 ? (object)BitConverter.ToInt32(d, p) : BitConverter.ToInt64(d, p);
                    break;
                case 0xAF: case 0xA7: case 0xEF: case 0xE7: // CHAR, VARCHAR, NCHAR, NVARCHAR
                    len = BitConverter.ToUInt16(d, p + 7);
                    p += 9;
                    value = len == 0xFFFF ? null : (type < 0xE0 ? Ansi : Encoding.Unicode).GetString(d, p, len);
                    if (len == 0xFFFF) len = 0;
                    break;
                case 0x63: // NTEXT
                    len = BitConverter.ToInt32(d, p + 9);
                    p += 13;
                    value = len == -1 ? null : Encoding.Unicode.GetString(d, p, len);
                    if (len == -1) len = 0;
                    break;
                default:
                    throw new NotSupportedException("TDS type " + type);
            }
            p += len;
            args.Add((name.TrimStart('@'), value));
        }
        return (proc, args);
    }

    static string Quote(string name) => "\"" + name.ToLowerInvariant().Replace("\"", "\"\"") + "\"";

    /// <summary>
    /// Procedure and argument names are lowercased and passed as named arguments to a PostgreSQL
    /// function, so names that differ only in case reach the same function.
    /// </summary>
    static void Call(BinaryWriter w, NpgsqlDataSource db, string proc, List<(string Name, object Value)> args)
    {
        var sql = "SELECT * FROM " + Quote(proc) + "(" +
            string.Join(", ", args.Select((a, i) => Quote(a.Name) + " => $" + (i + 1))) + ")";
        try
        {
            using var conn = db.OpenConnection();
            using var cmd = new NpgsqlCommand(sql, conn);
            foreach (var a in args) cmd.Parameters.Add(new NpgsqlParameter { Value = a.Value ?? DBNull.Value });
            using var r = cmd.ExecuteReader();
            if (r.FieldCount == 1 && r.GetName(0) == proc.ToLowerInvariant())
            {
                r.Read();
                Done(w, DoneCount, 0, Convert.ToInt64(r.GetValue(0)));
                return;
            }
            // Column types other than int, bigint and timestamp all go out as NVARCHAR(MAX),
            // unlike SQL Server, which describes each column with its own type.
            var types = Enumerable.Range(0, r.FieldCount).Select(r.GetFieldType).ToArray();
            w.Write((byte)0x81); w.Write((ushort)types.Length);
            for (int i = 0; i < types.Length; i++)
            {
                w.Write(0); w.Write((ushort)1); // user type, nullable
                if (types[i] == typeof(int)) w.Write(new byte[] { 0x26, 4 });
                else if (types[i] == typeof(long)) w.Write(new byte[] { 0x26, 8 });
                else if (types[i] == typeof(DateTime)) w.Write(new byte[] { 0x6F, 8 });
                else { w.Write(new byte[] { 0xE7, 0xFF, 0xFF }); w.Write(Collation); } // NVARCHAR(MAX)
                var name = Encoding.Unicode.GetBytes(r.GetName(i));
                w.Write((byte)(name.Length / 2)); w.Write(name);
            }
            long rows = 0;
            for (; r.Read(); rows++)
            {
                w.Write((byte)0xD1);
                for (int i = 0; i < types.Length; i++)
                {
                    var v = r.GetValue(i);
                    if (types[i] == typeof(int)) { if (v is int n) { w.Write((byte)4); w.Write(n); } else w.Write((byte)0); }
                    else if (types[i] == typeof(long)) { if (v is long n) { w.Write((byte)8); w.Write(n); } else w.Write((byte)0); }
                    else if (types[i] == typeof(DateTime))
                    {
                        if (v is DateTime t)
                        {
                            w.Write((byte)8); w.Write((t.Date - new DateTime(1900, 1, 1)).Days);
                            w.Write((uint)(t.TimeOfDay.Ticks * 3 / TimeSpan.TicksPerMillisecond / 10));
                        }
                        else w.Write((byte)0);
                    }
                    else if (v is DBNull) w.Write(ulong.MaxValue);
                    else
                    {
                        var bytes = Encoding.Unicode.GetBytes(Convert.ToString(v));
                        w.Write((ulong)bytes.Length);
                        if (bytes.Length > 0) { w.Write(bytes.Length); w.Write(bytes); }
                        w.Write(0);
                    }
                }
            }
            Done(w, DoneCount, Select, rows);
        }
        catch (NpgsqlException e)
        {
            var msg = Encoding.Unicode.GetBytes(e.Message);
            var server = Encoding.Unicode.GetBytes("brinolin");
            // Every PostgreSQL error is sent as one ERROR token with a fixed number, state and
            // class, where SQL Server would send the error's own number, state and severity.
            w.Write((byte)0xAA); w.Write((ushort)(4 + 1 + 1 + 2 + msg.Length + 1 + server.Length + 1 + 4));
            w.Write(50000); w.Write((byte)1); w.Write((byte)16);
            w.Write((ushort)(msg.Length / 2)); w.Write(msg);
            w.Write((byte)(server.Length / 2)); w.Write(server);
            w.Write((byte)0); w.Write(1);
            Done(w, DoneError, 0, 0);
        }
    }

    static void Done(BinaryWriter w, ushort status, ushort command, long rows)
    {
        w.Write((byte)0xFD); w.Write(status); w.Write(command); w.Write(rows);
    }
}
