// Stands in for SQL Server: the TDS packet layer (8-byte packet headers, messages split into
// packets of the size the client asked for) and the token writer of the server's replies.
using System;
using System.IO;
using System.Text;

namespace SqlServerStandIn
{
    static class PacketType
    {
        public const byte SqlBatch = 0x01, Rpc = 0x03, Reply = 0x04, Attention = 0x06, TransactionManager = 0x0E,
            Login7 = 0x10, PreLogin = 0x12;
    }

    sealed class Message
    {
        public byte Type;
        public byte Status;      // status of the first packet (reset-connection bits)
        public byte[] Data;
    }

    sealed class TdsReader
    {
        public readonly byte[] Buf;
        public int Pos;

        public TdsReader(byte[] buf, int pos = 0) { Buf = buf; Pos = pos; }

        public bool More { get { return Pos < Buf.Length; } }
        public byte Byte() { return Buf[Pos++]; }
        public ushort UShort() { var v = BitConverter.ToUInt16(Buf, Pos); Pos += 2; return v; }
        public int Int() { var v = BitConverter.ToInt32(Buf, Pos); Pos += 4; return v; }
        public uint UInt() { var v = BitConverter.ToUInt32(Buf, Pos); Pos += 4; return v; }
        public long Long() { var v = BitConverter.ToInt64(Buf, Pos); Pos += 8; return v; }
        public ulong ULong() { var v = BitConverter.ToUInt64(Buf, Pos); Pos += 8; return v; }
        public byte[] Bytes(int n) { var b = new byte[n]; Array.Copy(Buf, Pos, b, 0, n); Pos += n; return b; }
        public string Unicode(int chars) { var s = Encoding.Unicode.GetString(Buf, Pos, chars * 2); Pos += chars * 2; return s; }
        public string BVarchar() { return Unicode(Byte()); }
        public string UsVarchar() { return Unicode(UShort()); }
    }

    // Reads client messages and writes reply packets on one connection.
    sealed class TdsChannel
    {
        readonly Stream stream;
        public int PacketSize = 4096;
        byte packetId;

        public TdsChannel(Stream stream) { this.stream = stream; }

        bool ReadFull(byte[] buf, int off, int n)
        {
            while (n > 0)
            {
                int r = stream.Read(buf, off, n);
                if (r <= 0) return false;
                off += r; n -= r;
            }
            return true;
        }

        // A whole message (all its packets), or null when the client has gone.
        public Message Read()
        {
            var header = new byte[8];
            var data = new MemoryStream();
            Message m = null;
            while (true)
            {
                if (!ReadFull(header, 0, 8)) return null;
                int len = (header[2] << 8) | header[3];
                if (len < 8) throw new IOException("bad TDS packet length");
                var body = new byte[len - 8];
                if (!ReadFull(body, 0, body.Length)) return null;
                if (m == null) m = new Message { Type = header[0], Status = header[1] };
                data.Write(body, 0, body.Length);
                if ((header[1] & 0x01) != 0) break;
            }
            m.Data = data.ToArray();
            return m;
        }

        public void WritePacket(byte type, byte[] buf, int off, int count, bool last)
        {
            var header = new byte[8];
            int len = count + 8;
            header[0] = type;
            header[1] = (byte)(last ? 0x01 : 0x00);
            header[2] = (byte)(len >> 8);
            header[3] = (byte)len;
            // Every packet carries the fixed session id 0x33 in these two bytes, whereas SQL
            // Server puts the connection's own SPID there.
            header[4] = 0; header[5] = 0x33;          // SPID
            header[6] = ++packetId;
            header[7] = 0;
            stream.Write(header, 0, 8);
            stream.Write(buf, off, count);
            if (last) stream.Flush();
        }
    }

    // Builds a reply; full packets go out as the buffer fills, the rest on Finish. Without a
    // channel it only collects bytes (for tokens that start with their own length).
    sealed class TdsWriter
    {
        readonly TdsChannel channel;
        byte[] buf = new byte[8192];
        int len;

        public TdsWriter(TdsChannel channel) { this.channel = channel; }

        void Ensure(int n)
        {
            if (len + n > buf.Length) Array.Resize(ref buf, Math.Max(buf.Length * 2, len + n));
        }

        void Spill()
        {
            if (channel == null) return;
            int p = channel.PacketSize - 8;
            int sent = 0;
            while (len - sent > p)
            {
                channel.WritePacket(PacketType.Reply, buf, sent, p, false);
                sent += p;
            }
            if (sent > 0)
            {
                Array.Copy(buf, sent, buf, 0, len - sent);
                len -= sent;
            }
        }

        public void Finish()
        {
            channel.WritePacket(PacketType.Reply, buf, 0, len, true);
            len = 0;
        }

        public int Length { get { return len; } }

        public byte[] ToArray()
        {
            var b = new byte[len];
            Array.Copy(buf, b, len);
            return b;
        }

        public void Byte(byte b) { Ensure(1); buf[len++] = b; Spill(); }
        public void Bytes(byte[] b) { Bytes(b, 0, b.Length); }
        public void Bytes(byte[] b, int off, int n) { Ensure(n); Array.Copy(b, off, buf, len, n); len += n; Spill(); }
        public void UShort(int v) { Ensure(2); buf[len++] = (byte)v; buf[len++] = (byte)(v >> 8); Spill(); }
        public void Int(int v) { Bytes(BitConverter.GetBytes(v)); }
        public void UInt(uint v) { Bytes(BitConverter.GetBytes(v)); }
        public void Long(long v) { Bytes(BitConverter.GetBytes(v)); }
        public void ULong(ulong v) { Bytes(BitConverter.GetBytes(v)); }
        public void Unicode(string s) { Bytes(Encoding.Unicode.GetBytes(s)); }
        public void BVarchar(string s) { s = s ?? ""; Byte((byte)s.Length); Unicode(s); }
        public void UsVarchar(string s) { s = s ?? ""; UShort(s.Length); Unicode(s); }

        // token, 2-byte length, body
        public void Sized(byte token, Action<TdsWriter> body)
        {
            var inner = new TdsWriter(null);
            body(inner);
            Byte(token);
            UShort(inner.len);
            Bytes(inner.buf, 0, inner.len);
        }
    }
}
