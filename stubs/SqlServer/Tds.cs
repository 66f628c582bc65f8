// Stands in for SQL Server's network side: TDS 7.4 on TCP (PRELOGIN without TLS, LOGIN7, SQL batches,
// RPC requests, MARS/SMP framing) and SQL Server's result tokens (COLMETADATA, ROW, DONE, ERROR, ENVCHANGE).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Numerics;
using System.Text;

namespace SqlServerStandIn
{
    /// <summary>Builds the token stream of one response.</summary>
    class TokenWriter
    {
        public readonly MemoryStream M = new MemoryStream();
        public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 }; // SQL_Latin1_General_CP1_CI_AS

        public void B(int v) => M.WriteByte((byte)v);
        public void U16(int v) { B(v); B(v >> 8); }
        public void I32(int v) => Bytes(BitConverter.GetBytes(v));
        public void I64(long v) => Bytes(BitConverter.GetBytes(v));
        public void Bytes(byte[] b) => M.Write(b, 0, b.Length);
        public void BVar(string s) { s = s ?? ""; B(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
        public void USVar(string s) { s = s ?? ""; U16(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }

        public void EnvChange(int type, string nv, string ov)
        {
            B(0xE3); U16(3 + 2 * ((nv ?? "").Length + (ov ?? "").Length)); B(type); BVar(nv); BVar(ov);
        }

        public void Done(int token, int status, long count, int curCmd = 0)
        {
            B(token); U16(status); U16(curCmd); I64(count);
        }

        public void Error(int number, string msg)
        {
            msg = msg.Length > 2000 ? msg.Substring(0, 2000) : msg;
            const string server = "SqlServerStandIn";
            B(0xAA); U16(4 + 1 + 1 + 2 + 2 * msg.Length + 1 + 2 * server.Length + 1 + 4);
            I32(number); B(1); B(16); USVar(msg); BVar(server); BVar(""); I32(1);
        }

        enum Kind { I2, I4, I8, Bit, Dec, F4, F8, Dt, Guid, Bin, Str }

        /// <summary>COLMETADATA and ROW tokens for buffered rows; .NET field types pick the SQL Server types.</summary>
        public void Result(string[] names, Type[] types, List<object[]> rows)
        {
            int n = names.Length;
            var kinds = new Kind[n]; var scale = new int[n]; var plp = new bool[n];
            for (int c = 0; c < n; c++)
            {
                Type t = types[c];
                kinds[c] = t == typeof(short) || t == typeof(byte) ? Kind.I2 : t == typeof(int) ? Kind.I4 : t == typeof(long) ? Kind.I8
                    : t == typeof(bool) ? Kind.Bit : t == typeof(decimal) ? Kind.Dec : t == typeof(float) ? Kind.F4 : t == typeof(double) ? Kind.F8
                    : t == typeof(DateTime) || t == typeof(DateTimeOffset) ? Kind.Dt : t == typeof(Guid) ? Kind.Guid : t == typeof(byte[]) ? Kind.Bin : Kind.Str;
                foreach (var r in rows)
                {
                    object v = r[c];
                    if (v == null || v is DBNull) continue;
                    if (kinds[c] == Kind.Dec) scale[c] = Math.Max(scale[c], (decimal.GetBits((decimal)v)[3] >> 16) & 0xFF);
                    if (kinds[c] == Kind.Bin && ((byte[])v).Length > 8000) plp[c] = true;
                    if (kinds[c] == Kind.Str && Str(v).Length > 4000) plp[c] = true;
                }
            }
            B(0x81); U16(n);
            for (int c = 0; c < n; c++)
            {
                I32(0); U16(0x0001);
                switch (kinds[c])
                {
                    case Kind.I2: B(0x26); B(2); break;
                    case Kind.I4: B(0x26); B(4); break;
                    case Kind.I8: B(0x26); B(8); break;
                    case Kind.Bit: B(0x68); B(1); break;
                    case Kind.Dec: B(0x6A); B(17); B(38); B(scale[c]); break;
                    case Kind.F4: B(0x6D); B(4); break;
                    case Kind.F8: B(0x6D); B(8); break;
                    case Kind.Dt: B(0x6F); B(8); break;
                    case Kind.Guid: B(0x24); B(16); break;
                    case Kind.Bin: B(0xA5); U16(plp[c] ? 0xFFFF : 8000); break;
                    default: B(0xE7); U16(plp[c] ? 0xFFFF : 8000); Bytes(Collation); break;
                }
                BVar(names[c]);
            }
            foreach (var r in rows)
            {
                B(0xD1);
                for (int c = 0; c < n; c++)
                {
                    object v = r[c];
                    bool nul = v == null || v is DBNull;
                    switch (kinds[c])
                    {
                        case Kind.I2: if (nul) B(0); else { B(2); U16(Convert.ToInt16(v)); } break;
                        case Kind.I4: if (nul) B(0); else { B(4); I32((int)v); } break;
                        case Kind.I8: if (nul) B(0); else { B(8); I64((long)v); } break;
                        case Kind.Bit: if (nul) B(0); else { B(1); B((bool)v ? 1 : 0); } break;
                        case Kind.F4: if (nul) B(0); else { B(4); Bytes(BitConverter.GetBytes((float)v)); } break;
                        case Kind.F8: if (nul) B(0); else { B(8); Bytes(BitConverter.GetBytes((double)v)); } break;
                        case Kind.Guid: if (nul) B(0); else { B(16); Bytes(((Guid)v).ToByteArray()); } break;
                        case Kind.Dt:
                            if (nul) { B(0); break; }
                            DateTime d = v is DateTimeOffset o ? o.DateTime : (DateTime)v;
                            int days = (int)(d.Date - new DateTime(1900, 1, 1)).TotalDays;
                            long ticks = (long)Math.Round(d.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond);
                            if (ticks >= 300L * 86400) { days++; ticks = 0; }
                            B(8); I32(days); I32((int)ticks); break;
                        case Kind.Dec:
                            {
                                if (nul) { B(0); break; }
                                decimal m = (decimal)v; int[] bits = decimal.GetBits(m);
                                var mag = new BigInteger((uint)bits[0]) | (new BigInteger((uint)bits[1]) << 32) | (new BigInteger((uint)bits[2]) << 64);
                                mag *= BigInteger.Pow(10, scale[c] - ((bits[3] >> 16) & 0xFF));
                                var mb = mag.ToByteArray(); var buf = new byte[16]; Array.Copy(mb, buf, Math.Min(mb.Length, 16));
                                B(17); B(m < 0 ? 0 : 1); Bytes(buf); break;
                            }
                        case Kind.Bin: Var(nul ? null : (byte[])v, plp[c]); break;
                        default: Var(nul ? null : Encoding.Unicode.GetBytes(Str(v)), plp[c]); break;
                    }
                }
            }
        }

        static string Str(object v) => v is TimeSpan ts ? ts.ToString(@"hh\:mm\:ss") : Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture);

        void Var(byte[] b, bool plp)
        {
            if (!plp) { if (b == null) U16(0xFFFF); else { U16(b.Length); Bytes(b); } return; }
            if (b == null) { I64(-1); return; }
            I64(b.Length); if (b.Length > 0) { I32(b.Length); Bytes(b); }
            I32(0);
        }
    }

    /// <summary>One RPC parameter as the client sent it.</summary>
    class RpcParam { public string Name; public object Value; }

    /// <summary>One client connection: reads TDS (or SMP-wrapped TDS), answers each request.</summary>
    class TdsConnection
    {
        readonly Stream ns;
        readonly Session session = new Session();
        int packetSize = 4096; byte packetId;
        class Smp { public ushort Id; public uint Seq, ClientSeq; public MemoryStream Msg = new MemoryStream(); public bool Reset; }
        readonly Dictionary<ushort, Smp> smp = new Dictionary<ushort, Smp>();
        readonly Smp plain = new Smp();

        public TdsConnection(TcpClient c) { c.NoDelay = true; ns = c.GetStream(); }

        public void Run()
        {
            try
            {
                var h = new byte[16];
                while (true)
                {
                    Read(h, 0, 1);
                    if (h[0] == 0x53)
                    {
                        Read(h, 1, 15);
                        int flags = h[1]; ushort sid = BitConverter.ToUInt16(h, 2); int len = BitConverter.ToInt32(h, 4); uint seq = BitConverter.ToUInt32(h, 8);
                        if (!smp.TryGetValue(sid, out var s)) smp[sid] = s = new Smp { Id = sid };
                        if ((flags & 0x04) != 0) { smp.Remove(sid); continue; }
                        if ((flags & 0x08) == 0) continue;
                        s.ClientSeq = seq;
                        var pkt = new byte[len - 16]; Read(pkt, 0, pkt.Length);
                        Packet(pkt, s);
                    }
                    else
                    {
                        Read(h, 1, 7);
                        int len = h[2] << 8 | h[3];
                        var pkt = new byte[len]; Array.Copy(h, pkt, 8); Read(pkt, 8, len - 8);
                        Packet(pkt, plain);
                    }
                }
            }
            catch (EndOfStreamException) { }
            catch (IOException) { }
            catch (Exception e) { Console.Error.WriteLine("connection ended: " + e); }
            finally { session.Dispose(); ns.Dispose(); }
        }

        void Read(byte[] b, int off, int n)
        {
            while (n > 0) { int r = ns.Read(b, off, n); if (r <= 0) throw new EndOfStreamException(); off += r; n -= r; }
        }

        void Packet(byte[] pkt, Smp s)
        {
            if (s.Msg.Length == 0) s.Reset = (pkt[1] & 0x18) != 0;
            s.Msg.Write(pkt, 8, pkt.Length - 8);
            if ((pkt[1] & 0x01) == 0)
            {
                if (s != plain) ns.Write(SmpHeader(s, 0x02, 0, s.Seq), 0, 16); // ACK: widens the client's send window
                return;
            }
            byte[] msg = s.Msg.ToArray(); s.Msg.SetLength(0);
            var w = new TokenWriter();
            if (s.Reset) session.Reset();
            switch (pkt[0])
            {
                case 0x12: PreLogin(msg, w); break;
                case 0x10: Login(msg, w); break;
                case 0x01: session.Batch(Encoding.Unicode.GetString(msg, Headers(msg), msg.Length - Headers(msg)), new List<RpcParam>(), w, false); break;
                case 0x03: Rpc(msg, w); break;
                case 0x06: w.Done(0xFD, 0x20, 0); break;
                default: w.Done(0xFD, 0, 0); break;
            }
            Send(w.M.ToArray(), s == plain ? null : s);
        }

        static int Headers(byte[] m) => m.Length >= 4 ? BitConverter.ToInt32(m, 0) : 0;

        void Send(byte[] data, Smp s)
        {
            int chunk = packetSize - 8, off = 0;
            do
            {
                int n = Math.Min(chunk, data.Length - off);
                var p = new byte[8 + n];
                p[0] = 0x04; p[1] = (byte)(off + n >= data.Length ? 1 : 0); p[2] = (byte)((8 + n) >> 8); p[3] = (byte)(8 + n); p[6] = ++packetId;
                Array.Copy(data, off, p, 8, n);
                if (s != null) ns.Write(SmpHeader(s, 0x08, p.Length, ++s.Seq), 0, 16);
                ns.Write(p, 0, p.Length);
                off += n;
            } while (off < data.Length);
            ns.Flush();
        }

        static byte[] SmpHeader(Smp s, int flags, int payload, uint seq)
        {
            var h = new byte[16]; h[0] = 0x53; h[1] = (byte)flags;
            BitConverter.GetBytes(s.Id).CopyTo(h, 2); BitConverter.GetBytes(16 + payload).CopyTo(h, 4);
            BitConverter.GetBytes(seq).CopyTo(h, 8); BitConverter.GetBytes(s.ClientSeq + 4).CopyTo(h, 12);
            return h;
        }

        void PreLogin(byte[] m, TokenWriter w)
        {
            byte mars = 0;
            for (int i = 0; i + 4 < m.Length && m[i] != 0xFF; i += 5)
                if (m[i] == 4) mars = m[m[i + 1] << 8 | m[i + 2]];
            byte[][] opts = { new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[0], new byte[] { mars } };
            int off = opts.Length * 5 + 1;
            for (int i = 0; i < opts.Length; i++) { w.B(i); w.B(off >> 8); w.B(off); w.B(0); w.B(opts[i].Length); off += opts[i].Length; }
            w.B(0xFF);
            foreach (var o in opts) w.Bytes(o);
        }

        void Login(byte[] m, TokenWriter w)
        {
            // Only the packet size and database name are read from LOGIN7; the user name and
            // password are never checked, so every login succeeds, while SQL Server authenticates
            // them and answers a bad login with error 18456.
            packetSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(m, 8)));
            string db = Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, 68), 2 * BitConverter.ToUInt16(m, 70));
            try { session.Open(db == "" ? "master" : db, true); }
            catch (Exception e) { w.Error(4060, "Cannot open database \"" + db + "\" requested by the login. " + e.Message); w.Done(0xFD, 0x02, 0); return; }
            w.EnvChange(1, session.Database, "master");
            w.B(0xE3); w.U16(1 + 1 + 5 + 1); w.B(7); w.B(5); w.Bytes(TokenWriter.Collation); w.B(0);
            w.EnvChange(2, "us_english", "");
            w.EnvChange(4, packetSize.ToString(), "4096");
            const string prog = "Microsoft SQL Server";
            w.B(0xAD); w.U16(1 + 4 + 1 + 2 * prog.Length + 4); w.B(1); w.Bytes(new byte[] { 0x74, 0, 0, 4 }); w.BVar(prog); w.Bytes(new byte[] { 15, 0, 0x07, 0xD0 });
            w.Done(0xFD, 0, 0);
        }

        void Rpc(byte[] m, TokenWriter w)
        {
            int p = Headers(m);
            int nameLen = BitConverter.ToUInt16(m, p); p += 2;
            string proc;
            if (nameLen == 0xFFFF) { int id = BitConverter.ToUInt16(m, p); p += 2; proc = id == 10 ? "sp_executesql" : "#" + id; }
            else { proc = Encoding.Unicode.GetString(m, p, 2 * nameLen); p += 2 * nameLen; }
            p += 2;
            var ps = new List<RpcParam>();
            while (p < m.Length && m[p] != 0xFF && m[p] != 0x80)
            {
                int nl = m[p++]; string name = Encoding.Unicode.GetString(m, p, 2 * nl); p += 2 * nl;
                p++; // status flags
                ps.Add(new RpcParam { Name = name, Value = Value(m, ref p) });
            }
            // The second parameter, the declaration list, is skipped unread, while SQL Server
            // parses it and checks the passed parameters against it.
            if (proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
                session.Batch(Convert.ToString(ps[0].Value), ps.Skip(2).ToList(), w, true);
            else
                session.Procedure(proc, ps, w);
        }

        /// <summary>Reads TYPE_INFO and the value of one RPC parameter.</summary>
        static object Value(byte[] m, ref int p)
        {
            int type = m[p++];
            switch (type)
            {
                case 0x30: return m[p++];
                case 0x32: return m[p++] != 0;
                case 0x34: p += 2; return BitConverter.ToInt16(m, p - 2);
                case 0x38: p += 4; return BitConverter.ToInt32(m, p - 4);
                case 0x7F: p += 8; return BitConverter.ToInt64(m, p - 8);
                case 0x3E: p += 8; return BitConverter.ToDouble(m, p - 8);
                case 0x3B: p += 4; return BitConverter.ToSingle(m, p - 4);
                case 0x3D: p += 8; return DateTimeOf(m, p - 8);
                case 0x1F: return DBNull.Value;
                case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: case 0x24:
                    {
                        p++; int len = m[p++]; if (len == 0) return DBNull.Value;
                        int q = p; p += len;
                        switch (type)
                        {
                            case 0x26: return len == 1 ? m[q] : len == 2 ? BitConverter.ToInt16(m, q) : len == 4 ? (object)BitConverter.ToInt32(m, q) : BitConverter.ToInt64(m, q);
                            case 0x68: return m[q] != 0;
                            case 0x6D: return len == 4 ? (object)BitConverter.ToSingle(m, q) : BitConverter.ToDouble(m, q);
                            case 0x6E: return len == 4 ? BitConverter.ToInt32(m, q) / 10000m : ((long)BitConverter.ToInt32(m, q) << 32 | BitConverter.ToUInt32(m, q + 4)) / 10000m;
                            case 0x6F: return len == 4 ? new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(m, q)).AddMinutes(BitConverter.ToUInt16(m, q + 2)) : DateTimeOf(m, q);
                            default: var g = new byte[16]; Array.Copy(m, q, g, 0, 16); return new Guid(g);
                        }
                    }
                case 0x6A: case 0x6C:
                    {
                        p += 2; int scale = m[p++]; int len = m[p++]; if (len == 0) return DBNull.Value;
                        var mag = new byte[len]; Array.Copy(m, p + 1, mag, 0, len - 1); bool pos = m[p] == 1; p += len;
                        decimal d = (decimal)new BigInteger(mag) / (decimal)BigInteger.Pow(10, scale);
                        return pos ? d : -d;
                    }
                case 0x28: case 0x29: case 0x2A: case 0x2B:
                    {
                        int scale = type == 0x28 ? 0 : m[p++]; int len = m[p++]; if (len == 0) return DBNull.Value;
                        int q = p; p += len;
                        int tlen = type == 0x28 ? 0 : scale <= 2 ? 3 : scale <= 4 ? 4 : 5;
                        long units = 0; for (int i = tlen - 1; i >= 0; i--) units = units << 8 | m[q + i];
                        var time = TimeSpan.FromTicks(units * (long)Math.Pow(10, 7 - scale));
                        if (type == 0x29) return time;
                        int days = m[q + tlen] | m[q + tlen + 1] << 8 | m[q + tlen + 2] << 16;
                        return new DateTime(1, 1, 1).AddDays(days).Add(time);
                    }
                case 0xA7: case 0xAF: case 0xE7: case 0xEF: case 0xA5: case 0xAD:
                    {
                        int max = BitConverter.ToUInt16(m, p); p += 2;
                        bool text = type != 0xA5 && type != 0xAD;
                        if (text) p += 5;
                        byte[] b;
                        if (max == 0xFFFF)
                        {
                            long total = BitConverter.ToInt64(m, p); p += 8;
                            if (total == -1) return DBNull.Value;
                            var ms = new MemoryStream();
                            for (int c; (c = BitConverter.ToInt32(m, p)) != 0; p += c) { p += 4; ms.Write(m, p, c); }
                            p += 4; b = ms.ToArray();
                        }
                        else
                        {
                            int len = BitConverter.ToUInt16(m, p); p += 2; if (len == 0xFFFF) return DBNull.Value;
                            b = new byte[len]; Array.Copy(m, p, b, 0, len); p += len;
                        }
                        return !text ? (object)b : type == 0xE7 || type == 0xEF ? Encoding.Unicode.GetString(b) : Latin(b);
                    }
                case 0x23: case 0x63: case 0x22:
                    {
                        p += 4; if (type != 0x22) p += 5;
                        int len = BitConverter.ToInt32(m, p); p += 4; if (len == -1) return DBNull.Value;
                        var b = new byte[len]; Array.Copy(m, p, b, 0, len); p += len;
                        return type == 0x22 ? (object)b : type == 0x63 ? Encoding.Unicode.GetString(b) : Latin(b);
                    }
                // Parameter types not listed above, such as xml or table-valued parameters, throw
                // here and end the connection, while SQL Server accepts them.
                default: throw new NotSupportedException("parameter type 0x" + type.ToString("X2"));
            }
        }

        static string Latin(byte[] b) { try { return Encoding.GetEncoding(1252).GetString(b); } catch { return Encoding.GetEncoding(28591).GetString(b); } }

        static DateTime DateTimeOf(byte[] m, int q) =>
            new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(m, q)).AddTicks((long)Math.Round(BitConverter.ToUInt32(m, q + 4) * (TimeSpan.TicksPerSecond / 300.0)));
    }
}
