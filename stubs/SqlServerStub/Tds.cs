// Stand-in for Microsoft SQL Server for this project's code: the TDS 7.4 side (packets, PRELOGIN, LOGIN7, SQL batches,
// RPC calls, result tokens) that System.Data.SqlClient talks to. The SQL work is handed to Engine (SQLite).
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;
using System.Text;

namespace SqlServerStub
{
    /// <summary>Column type of a result set or output parameter as sent in TDS.</summary>
    enum TdsType { Int1, Int2, Int4, Int8, Bit, Float, DateTime, NVarChar, VarBinary }

    sealed class Column
    {
        public string Name;
        public TdsType Type;
        public Column(string name, TdsType type) { Name = name; Type = type; }
    }

    /// <summary>One parameter of an RPC call.</summary>
    sealed class RpcParam
    {
        public string Name;
        public object Value;
        public bool Output;
        public TdsType Type;
    }

    /// <summary>Where the engine sends what a statement gives back.</summary>
    interface IResults
    {
        void Rows(List<Column> cols, List<object[]> rows);
        void Done(long count, bool hasCount, int curCmd, bool inProc);
    }

    sealed class SqlError : Exception
    {
        public int Number;
        public SqlError(int number, string message) : base(message) { Number = number; }
    }

    sealed class TdsSession : IResults
    {
        readonly Stream net;
        readonly string dataDir;
        int packetSize = 4096;
        Engine engine;
        readonly MemoryStream outBuf = new MemoryStream();
        bool inRpc;
        static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
        static readonly Encoding Ansi = CodePagesEncodingProvider.Instance.GetEncoding(1252);

        public TdsSession(Stream s, string dataDir) { net = s; this.dataDir = dataDir; }

        public void Run()
        {
            try
            {
                while (true)
                {
                    byte type; byte[] msg = ReadMessage(out type);
                    if (msg == null) break;
                    switch (type)
                    {
                        case 0x12: PreLogin(); break;
                        case 0x10: Login(msg); break;
                        case 0x01: Batch(msg); break;
                        case 0x03: Rpc(msg); break;
                        case 0x0E: Transaction(msg); break;
                        case 0x06: WriteDone(0xFD, 0x20, 0, 0); Flush(); break;
                        // Any packet type not handled here ends the whole session.
                        default: Console.Error.WriteLine("TDS: unknown packet type " + type); return;
                    }
                }
            }
            catch (IOException) { }
            catch (Exception e) { Console.Error.WriteLine("TDS session ended: " + e); }
            finally { engine?.Dispose(); net.Dispose(); }
        }

        // ---- packets ----
        byte[] ReadMessage(out byte type)
        {
            var ms = new MemoryStream(); type = 0;
            var hdr = new byte[8];
            while (true)
            {
                if (!ReadFull(hdr, 8)) return null;
                type = hdr[0];
                int len = (hdr[2] << 8) | hdr[3];
                var body = new byte[len - 8];
                if (!ReadFull(body, body.Length)) return null;
                ms.Write(body, 0, body.Length);
                if ((hdr[1] & 1) != 0) return ms.ToArray();
            }
        }

        bool ReadFull(byte[] b, int n)
        {
            int got = 0;
            while (got < n) { int r = net.Read(b, got, n - got); if (r <= 0) return false; got += r; }
            return true;
        }

        void Flush(byte type = 0x04)
        {
            var data = outBuf.ToArray(); outBuf.SetLength(0);
            int max = packetSize - 8, pos = 0; byte id = 1;
            do
            {
                int n = Math.Min(max, data.Length - pos);
                var pk = new byte[n + 8];
                pk[0] = type; pk[1] = (byte)(pos + n >= data.Length ? 1 : 0);
                pk[2] = (byte)((n + 8) >> 8); pk[3] = (byte)(n + 8); pk[6] = id++;
                Buffer.BlockCopy(data, pos, pk, 8, n);
                net.Write(pk, 0, pk.Length);
                pos += n;
            } while (pos < data.Length);
            net.Flush();
        }

        // ---- writing helpers ----
        void B(int v) => outBuf.WriteByte((byte)v);
        void U16(int v) { B(v); B(v >> 8); }
        void I32(int v) { U16(v); U16(v >> 16); }
        void I64(long v) { I32((int)v); I32((int)(v >> 32)); }
        void Bytes(byte[] b) => outBuf.Write(b, 0, b.Length);
        void BVarChar(string s) { s ??= ""; B(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
        void UsVarChar(string s) { U16(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }

        // ---- login ----
        void PreLogin()
        {
            // options: VERSION, ENCRYPTION (not supported), INSTOPT, MARS; then their data
            byte[] p = { 0x00, 0, 21, 0, 6, 0x01, 0, 27, 0, 1, 0x02, 0, 28, 0, 1, 0x04, 0, 29, 0, 1, 0xFF,
                         15, 0, 0x07, 0xD0, 0, 0, 0x02, 0x00, 0x00 };
            Bytes(p); Flush();
        }

        /// <summary>
        /// Of LOGIN7 only the packet size and database name are read. User name and password are
        /// never checked, so every login succeeds if the database opens, unlike SQL Server.
        /// </summary>
        void Login(byte[] m)
        {
            packetSize = Math.Clamp(BitConverter.ToInt32(m, 8), 512, 32767);
            string Field(int at) => Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, at), BitConverter.ToUInt16(m, at + 2) * 2);
            string db = Field(68);
            if (db == "") db = "master";
            try { engine = new Engine(dataDir, db); }
            catch (Exception e) { Error(4060, "Cannot open database \"" + db + "\" requested by the login. " + e.Message); WriteDone(0xFD, 2, 0, 0); Flush(); return; }
            EnvChange(1, db, "master");
            // collation
            B(0xE3); U16(1 + 1 + 5 + 1); B(7); B(5); Bytes(Collation); B(0);
            EnvChange(2, "us_english", "");
            // LOGINACK
            var prog = "Microsoft SQL Server";
            // LOGINACK always carries the same program name and fixed version bytes, whatever
            // engine runs behind it.
            B(0xAD); U16(1 + 4 + 1 + prog.Length * 2 + 4); B(1); Bytes(new byte[] { 0x74, 0, 0, 4 }); BVarChar(prog); Bytes(new byte[] { 15, 0, 0x07, 0xD0 });
            EnvChange(4, packetSize.ToString(), "4096");
            WriteDone(0xFD, 0, 0, 0);
            Flush();
        }

        void EnvChange(int type, string nv, string ov)
        {
            B(0xE3); U16(1 + 1 + nv.Length * 2 + 1 + ov.Length * 2); B(type); BVarChar(nv); BVarChar(ov);
        }

        // ---- tokens ----
        void WriteDone(int token, int status, int curCmd, long count) { B(token); U16(status); U16(curCmd); I64(count); }

        void Error(int number, string msg)
        {
            msg ??= "error";
            if (msg.Length > 2000) msg = msg.Substring(0, 2000);
            var server = "SQLSTUB";
            B(0xAA); U16(4 + 1 + 1 + 2 + msg.Length * 2 + 1 + server.Length * 2 + 1 + 4);
            // Every error goes out with state 1, class 16 and the server name SQLSTUB. SQL Server
            // sets severity and state for each error.
            I32(number); B(1); B(16); UsVarChar(msg); BVarChar(server); BVarChar(""); I32(1);
        }

        void TypeInfo(TdsType t)
        {
            switch (t)
            {
                case TdsType.Int1: B(0x26); B(1); break;
                case TdsType.Int2: B(0x26); B(2); break;
                case TdsType.Int4: B(0x26); B(4); break;
                case TdsType.Int8: B(0x26); B(8); break;
                case TdsType.Bit: B(0x68); B(1); break;
                case TdsType.Float: B(0x6D); B(8); break;
                case TdsType.DateTime: B(0x6F); B(8); break;
                // Text and binary columns are always announced as max-length types with one fixed
                // collation, whatever width the query gave. A reader sees nvarchar(max) or
                // varbinary(max) rather than the declared size.
                case TdsType.NVarChar: B(0xE7); U16(0xFFFF); Bytes(Collation); break;
                case TdsType.VarBinary: B(0xA5); U16(0xFFFF); break;
            }
        }

        void Value(TdsType t, object v)
        {
            if (v == null || v is DBNull)
            {
                if (t == TdsType.NVarChar || t == TdsType.VarBinary) I64(-1); else B(0);
                return;
            }
            switch (t)
            {
                case TdsType.Int1: B(1); B((int)Types.ToLong(v)); break;
                case TdsType.Int2: B(2); U16((int)Types.ToLong(v)); break;
                case TdsType.Int4: B(4); I32((int)Types.ToLong(v)); break;
                case TdsType.Int8: B(8); I64(Types.ToLong(v)); break;
                case TdsType.Bit: B(1); B(Types.ToLong(v) != 0 ? 1 : 0); break;
                case TdsType.Float: B(8); I64(BitConverter.DoubleToInt64Bits(Types.ToDouble(v))); break;
                case TdsType.DateTime:
                    {
                        var d = Types.ToDate(v);
                        if (d == null) { B(0); break; }
                        var dt = d.Value;
                        B(8); I32((dt.Date - new DateTime(1900, 1, 1)).Days);
                        I32((int)Math.Round(dt.TimeOfDay.Ticks / (double)TimeSpan.TicksPerMillisecond * 0.3));
                        break;
                    }
                case TdsType.NVarChar: Plp(Encoding.Unicode.GetBytes(Types.ToText(v))); break;
                case TdsType.VarBinary: Plp(v is byte[] b ? b : Encoding.UTF8.GetBytes(Types.ToText(v))); break;
            }
        }

        void Plp(byte[] b)
        {
            I64(b.Length);
            if (b.Length > 0) { I32(b.Length); Bytes(b); }
            I32(0);
        }

        public void Rows(List<Column> cols, List<object[]> rows)
        {
            B(0x81); U16(cols.Count);
            // Every column is flagged nullable with user type 0, whether or not its source allows
            // nulls.
            foreach (var c in cols) { I32(0); U16(1); TypeInfo(c.Type); BVarChar(c.Name); }
            foreach (var r in rows)
            {
                B(0xD1);
                for (int i = 0; i < cols.Count; i++) Value(cols[i].Type, r[i]);
            }
            if (outBuf.Length > 1 << 20) Flush(0x04, partial: true);
        }

        void Flush(byte type, bool partial)
        {
            // sends whole packets of what is gathered so far, keeps the rest for the final message
            var data = outBuf.ToArray();
            int max = packetSize - 8, n = data.Length / max * max;
            if (n == 0 || n == data.Length) return;
            for (int pos = 0; pos < n; pos += max)
            {
                var pk = new byte[max + 8];
                pk[0] = type; pk[2] = (byte)((max + 8) >> 8); pk[3] = (byte)(max + 8); pk[6] = 1;
                Buffer.BlockCopy(data, pos, pk, 8, max);
                net.Write(pk, 0, pk.Length);
            }
            outBuf.SetLength(0); outBuf.Write(data, n, data.Length - n);
        }

        public void Done(long count, bool hasCount, int curCmd, bool inProc)
        {
            WriteDone(inProc || inRpc ? 0xFF : 0xFD, 0x01 | (hasCount ? 0x10 : 0), curCmd, hasCount ? count : 0);
        }

        // ---- requests ----
        static int SkipHeaders(byte[] m) => BitConverter.ToInt32(m, 0);

        void Batch(byte[] m)
        {
            int p = SkipHeaders(m);
            var sql = Encoding.Unicode.GetString(m, p, m.Length - p);
            inRpc = false;
            try
            {
                engine.RunBatch(sql, new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase), this);
                WriteDone(0xFD, 0, 0, 0);
            }
            catch (Exception e) { Fail(e, 0xFD); }
            Flush();
        }

        // Transaction manager request of SqlConnection.BeginTransaction (5), Commit (7) and Rollback (8), run as SQLite's own transaction.
        void Transaction(byte[] m)
        {
            int req = BitConverter.ToUInt16(m, SkipHeaders(m));
            try
            {
                engine.Transaction(req == 5 ? "BEGIN" : req == 7 ? "COMMIT" : "ROLLBACK");
                B(0xE3); U16(1 + 1 + 8 + 1); B(req == 5 ? 8 : req == 7 ? 9 : 10);
                // The transaction descriptor is always 1. SQL Server hands out a distinct
                // descriptor for each transaction.
                if (req == 5) { B(8); I64(1); B(0); } else { B(0); B(8); I64(1); }
                WriteDone(0xFD, 0, 0, 0);
            }
            catch (Exception e) { Fail(e, 0xFD); }
            Flush();
        }

        void Fail(Exception e, int doneToken)
        {
            var se = e as SqlError;
            Error(se?.Number ?? 50000, e.Message);
            Console.Error.WriteLine("SQL error " + (se?.Number ?? 50000) + ": " + (se == null ? e.ToString() : e.Message));
            WriteDone(doneToken, 2, 0, 0);
        }

        void Rpc(byte[] m)
        {
            int p = SkipHeaders(m);
            string name;
            int nl = BitConverter.ToUInt16(m, p); p += 2;
            if (nl == 0xFFFF)
            {
                int id = BitConverter.ToUInt16(m, p); p += 2;
                // Of the well-known procedure ids only 10 gets a name here. Any other id is passed
                // on as proc# plus the number.
                name = id == 10 ? "sp_executesql" : "proc#" + id;
            }
            else { name = Encoding.Unicode.GetString(m, p, nl * 2); p += nl * 2; }
            p += 2; // option flags
            var ps = new List<RpcParam>();
            while (p < m.Length && m[p] != 0x80 && m[p] != 0xFF && m[p] != 0xFE)
            {
                var rp = new RpcParam();
                int n = m[p++]; rp.Name = Encoding.Unicode.GetString(m, p, n * 2); p += n * 2;
                rp.Output = (m[p++] & 1) != 0;
                rp.Value = ReadParam(m, ref p, out rp.Type);
                ps.Add(rp);
            }
            inRpc = true;
            try
            {
                int? ret = engine.RunRpc(name, ps, this);
                if (ret != null) { B(0x79); I32(ret.Value); }
                for (int i = 0; i < ps.Count; i++)
                {
                    if (!ps[i].Output) continue;
                    B(0xAC); U16(i); BVarChar(ps[i].Name); B(1); I32(0); U16(1);
                    TypeInfo(ps[i].Type); Value(ps[i].Type, ps[i].Value);
                }
                WriteDone(0xFE, 0, 0, 0);
            }
            catch (Exception e) { Fail(e, 0xFE); }
            inRpc = false;
            Flush();
        }

        /// <summary>Reads TYPE_INFO and value of one RPC parameter.</summary>
        static object ReadParam(byte[] m, ref int p, out TdsType t)
        {
            byte type = m[p++];
            t = TdsType.NVarChar;
            int len;
            switch (type)
            {
                case 0x30: t = TdsType.Int1; return (long)m[p++];
                case 0x32: t = TdsType.Bit; return (long)m[p++];
                case 0x34: t = TdsType.Int2; p += 2; return (long)BitConverter.ToInt16(m, p - 2);
                case 0x38: t = TdsType.Int4; p += 4; return (long)BitConverter.ToInt32(m, p - 4);
                case 0x7F: t = TdsType.Int8; p += 8; return BitConverter.ToInt64(m, p - 8);
                case 0x3E: t = TdsType.Float; p += 8; return BitConverter.ToDouble(m, p - 8);
                case 0x3B: t = TdsType.Float; p += 4; return (double)BitConverter.ToSingle(m, p - 4);
                case 0x3D: t = TdsType.DateTime; p += 8; return DateTime8(m, p - 8);
                case 0x1F: return null;
                case 0x26: case 0x68: case 0x6D: case 0x6F: case 0x6E: case 0x24:
                    {
                        int max = m[p++];
                        len = m[p++];
                        if (type == 0x26) t = max == 1 ? TdsType.Int1 : max == 2 ? TdsType.Int2 : max == 4 ? TdsType.Int4 : TdsType.Int8;
                        else if (type == 0x68) t = TdsType.Bit;
                        else if (type == 0x6D || type == 0x6E) t = TdsType.Float;
                        else if (type == 0x6F) t = TdsType.DateTime;
                        if (len == 0) return null;
                        int at = p; p += len;
                        switch (type)
                        {
                            case 0x26: return len == 1 ? m[at] : len == 2 ? BitConverter.ToInt16(m, at) : len == 4 ? BitConverter.ToInt32(m, at) : BitConverter.ToInt64(m, at);
                            case 0x68: return (long)m[at];
                            case 0x6D: return len == 4 ? BitConverter.ToSingle(m, at) : BitConverter.ToDouble(m, at);
                            // Money values are read as a double, so an output money parameter
                            // comes back as float.
                            case 0x6E: return len == 4 ? BitConverter.ToInt32(m, at) / 10000.0 : ((long)BitConverter.ToInt32(m, at) << 32 | BitConverter.ToUInt32(m, at + 4)) / 10000.0;
                            case 0x6F: return len == 4 ? new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(m, at)).AddMinutes(BitConverter.ToUInt16(m, at + 2)) : DateTime8(m, at);
                            // A 16-byte GUID parameter is turned into its string form and typed
                            // NVarChar, so an output uniqueidentifier comes back as text.
                            default: return new Guid(new ReadOnlySpan<byte>(m, at, 16)).ToString();
                        }
                    }
                case 0x6A: case 0x6C:
                    {
                        p++; p++; int scale = m[p++];
                        // Decimal and numeric parameters are read as a double and typed Float.
                        // Digits beyond double precision are lost, and an output parameter comes
                        // back as float, where SQL Server keeps decimal.
                        t = TdsType.Float;
                        len = m[p++]; if (len == 0) return null;
                        decimal v = 0, f = 1;
                        for (int i = 1; i < len; i++) { v += m[p + i] * f; f *= 256; }
                        if (m[p] == 0) v = -v;
                        p += len;
                        for (int i = 0; i < scale; i++) v /= 10;
                        return (double)v;
                    }
                case 0x28:
                    t = TdsType.DateTime; len = m[p++]; if (len == 0) return null;
                    p += 3; return new DateTime(1, 1, 1).AddDays(m[p - 3] | m[p - 2] << 8 | m[p - 1] << 16);
                case 0x29: case 0x2A: case 0x2B:
                    {
                        int scale = m[p++];
                        len = m[p++]; if (len == 0) return null;
                        int tl = len - (type == 0x29 ? 0 : 3) - (type == 0x2B ? 2 : 0);
                        long ticks = 0;
                        for (int i = tl - 1; i >= 0; i--) ticks = ticks * 256 + m[p + i];
                        for (int i = scale; i < 7; i++) ticks *= 10;
                        var time = new TimeSpan(ticks);
                        int dp = p + tl; p += len;
                        // A time parameter becomes hh:mm:ss text, dropping fractions of a second,
                        // and stays typed NVarChar.
                        if (type == 0x29) return time.ToString(@"hh\:mm\:ss");
                        t = TdsType.DateTime;
                        return new DateTime(1, 1, 1).AddDays(m[dp] | m[dp + 1] << 8 | m[dp + 2] << 16) + time;
                    }
                case 0xA5: case 0xAD: case 0xA7: case 0xAF: case 0xE7: case 0xEF:
                    {
                        int max = BitConverter.ToUInt16(m, p); p += 2;
                        bool bin = type == 0xA5 || type == 0xAD;
                        if (!bin) p += 5;
                        t = bin ? TdsType.VarBinary : TdsType.NVarChar;
                        byte[] data;
                        if (max == 0xFFFF) data = ReadPlp(m, ref p);
                        else
                        {
                            len = BitConverter.ToUInt16(m, p); p += 2;
                            if (len == 0xFFFF) return null;
                            data = new byte[len]; Buffer.BlockCopy(m, p, data, 0, len); p += len;
                        }
                        if (data == null) return null;
                        if (bin) return data;
                        return type == 0xE7 || type == 0xEF ? Encoding.Unicode.GetString(data) : Ansi.GetString(data);
                    }
                case 0x22: case 0x23: case 0x63:
                    {
                        p += 4;
                        if (type != 0x22) p += 5;
                        t = type == 0x22 ? TdsType.VarBinary : TdsType.NVarChar;
                        len = BitConverter.ToInt32(m, p); p += 4;
                        if (len == -1) return null;
                        var data = new byte[len]; Buffer.BlockCopy(m, p, data, 0, len); p += len;
                        return type == 0x22 ? data : type == 0x63 ? Encoding.Unicode.GetString(data) : Ansi.GetString(data);
                    }
                // Any other parameter type fails the whole call here, although SQL Server accepts
                // more types.
                default: throw new SqlError(8016, "The stand-in does not read RPC parameters of TDS type 0x" + type.ToString("X2"));
            }
        }

        static byte[] ReadPlp(byte[] m, ref int p)
        {
            ulong total = BitConverter.ToUInt64(m, p); p += 8;
            if (total == ulong.MaxValue) return null;
            var ms = new MemoryStream();
            while (true)
            {
                int n = BitConverter.ToInt32(m, p); p += 4;
                if (n == 0) break;
                ms.Write(m, p, n); p += n;
            }
            return ms.ToArray();
        }

        static DateTime DateTime8(byte[] m, int at) =>
            new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(m, at)).AddTicks((long)Math.Round(BitConverter.ToUInt32(m, at + 4) * (TimeSpan.TicksPerSecond / 300.0)));
    }
}
