// Stands in for SQL Server: one client connection. It answers PRELOGIN and LOGIN7, runs SQL
// batches, sp_executesql calls and transaction-manager requests on a MariaDB connection of its
// own, and replies with SQL Server's tokens.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Text;
using MySqlConnector;

namespace SqlServerStandIn
{
    sealed class Session : ISchemaSource
    {
        readonly TcpClient client;
        readonly Settings settings;
        TdsChannel ch;
        MySqlConnection my, meta;
        string user, password, loginDb, currentDb, version;
        uint tdsVersion = 0x74000004;
        int tranCount;
        long tranId;
        byte[] tranDesc = new byte[0];
        bool fmtOnly, browse, noCount;
        readonly HashSet<string> savepoints = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        readonly Dictionary<string, Dictionary<string, TypeClass>> schemaCache = new Dictionary<string, Dictionary<string, TypeClass>>();

        public Session(TcpClient client, Settings settings) { this.client = client; this.settings = settings; }

        public void Run()
        {
            try
            {
                client.NoDelay = true;
                ch = new TdsChannel(client.GetStream());
                var pre = ch.Read();
                if (pre == null || pre.Type != PacketType.PreLogin) return;
                PreLogin(pre);
                var login = ch.Read();
                if (login == null || login.Type != PacketType.Login7) return;
                if (!Login(login)) return;
                while (true)
                {
                    var m = ch.Read();
                    if (m == null) break;
                    var w = new TdsWriter(ch);
                    if ((m.Status & 0x18) != 0 && m.Type != PacketType.Attention) Reset(w, (m.Status & 0x08) != 0);
                    switch (m.Type)
                    {
                        case PacketType.SqlBatch: Batch(m, w); break;
                        case PacketType.Rpc: Rpc(m, w); break;
                        case PacketType.TransactionManager: TransactionManager(m, w); break;
                        // An attention packet is read only after the previous request has been
                        // fully answered, so it cancels nothing and just gets its DONE with the
                        // ATTN bit; SQL Server stops the request still running.
                        case PacketType.Attention: Tokens.DoneToken(w, Done.TokDone, Done.Attn, 0, 0); break;
                        default:
                            // Packet types other than those above, such as bulk-load data, are
                            // answered with error 4014 rather than served as SQL Server would.
                            Tokens.Error(w, 4014, 20, "Unsupported TDS packet type " + m.Type + ".", settings.ServerName);
                            Tokens.DoneToken(w, Done.TokDone, Done.Error, 0, 0);
                            break;
                    }
                    w.Finish();
                }
            }
            catch (IOException) { }
            catch (ObjectDisposedException) { }
            catch (Exception e) { Console.Error.WriteLine("session: " + e); }
            finally
            {
                if (my != null) my.Dispose();
                if (meta != null) meta.Dispose();
                client.Close();
            }
        }

        void Trace(string what)
        {
            if (settings.Trace) Console.WriteLine("[" + client.Client.RemoteEndPoint + "] " + what);
        }

        // ------------------------------------------------------------ PRELOGIN and LOGIN7

        void PreLogin(Message m)
        {
            // VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS (off)
            var opts = new List<Tuple<byte, byte[]>>
            {
                Tuple.Create((byte)0, new byte[] { 11, 0, 0x0B, 0xB8, 0, 0 }),
                Tuple.Create((byte)1, new byte[] { 2 }),
                Tuple.Create((byte)2, new byte[] { 0 }),
                Tuple.Create((byte)3, new byte[0]),
                Tuple.Create((byte)4, new byte[] { 0 }),
            };
            // The ENCRYPTION answer 2 means no TLS is ever set up, so a client that requires
            // encryption cannot connect, unlike SQL Server, which can encrypt the connection.
            var w = new TdsWriter(ch);
            int offset = opts.Count * 5 + 1;
            foreach (var o in opts)
            {
                w.Byte(o.Item1);
                w.Byte((byte)(offset >> 8)); w.Byte((byte)offset);
                w.Byte((byte)(o.Item2.Length >> 8)); w.Byte((byte)o.Item2.Length);
                offset += o.Item2.Length;
            }
            w.Byte(0xFF);
            foreach (var o in opts) w.Bytes(o.Item2);
            w.Finish();
        }

        static string Field(byte[] d, int at)
        {
            int off = BitConverter.ToUInt16(d, at), len = BitConverter.ToUInt16(d, at + 2);
            return len == 0 ? "" : Encoding.Unicode.GetString(d, off, len * 2);
        }

        bool Login(Message m)
        {
            var d = m.Data;
            tdsVersion = BitConverter.ToUInt32(d, 4);
            if ((tdsVersion & 0xFF) == 0x74 || (tdsVersion & 0xFF) == 0x73 || (tdsVersion & 0xFF) == 0x72)
                tdsVersion = (uint)(d[4] << 24 | d[5] << 16 | d[6] << 8 | d[7]);   // sent little-endian
            if (tdsVersion > 0x74000004) tdsVersion = 0x74000004;
            int packetSize = BitConverter.ToInt32(d, 8);
            // Only a SQL login works here: the name and the password decoded below become the
            // MariaDB user and password, and integrated (SSPI) login data is not read.
            user = Field(d, 40);
            int pOff = BitConverter.ToUInt16(d, 44), pLen = BitConverter.ToUInt16(d, 46);
            var pw = new byte[pLen * 2];
            for (int i = 0; i < pw.Length; i++)
            {
                byte b = (byte)(d[pOff + i] ^ 0xA5);
                pw[i] = (byte)((b >> 4) | (b << 4));
            }
            password = Encoding.Unicode.GetString(pw);
            loginDb = Field(d, 68);
            // An empty database falls back to master, which must then exist as a MariaDB database,
            // or the login fails with 4060; SQL Server opens the login's own default database.
            if (loginDb == "") loginDb = "master";
            var w = new TdsWriter(ch);
            try
            {
                my = Open();
                Use(loginDb);
            }
            catch (MySqlException e)
            {
                if (e.Number == 1045 || e.ErrorCode == MySqlErrorCode.AccessDenied)
                    Tokens.Error(w, 18456, 14, "Login failed for user '" + user + "'.", settings.ServerName);
                else if (e.Number == 1049)
                    Tokens.Error(w, 4060, 11, "Cannot open database \"" + loginDb + "\" requested by the login. The login failed.", settings.ServerName);
                else
                    Tokens.Error(w, 18456, 14, "Login failed for user '" + user + "'. " + e.Message, settings.ServerName);
                Tokens.DoneToken(w, Done.TokDone, Done.Error, 0, 0);
                w.Finish();
                return false;
            }
            currentDb = loginDb;
            version = "SQL Server stand-in 11.0.3000 on MariaDB " + my.ServerVersion.Replace("5.5.5-", "");
            Tokens.EnvChange(w, 1, loginDb, "master");
            Tokens.EnvChangeBytes(w, 7, Tokens.Collation, new byte[0]);
            Tokens.EnvChange(w, 2, "us_english", "");
            Tokens.LoginAck(w, tdsVersion, "Microsoft SQL Server");
            if (packetSize >= 512 && packetSize <= 32767)
                Tokens.EnvChange(w, 4, packetSize.ToString(), ch.PacketSize.ToString());
            Tokens.DoneToken(w, Done.TokDone, Done.Final, 0, 0);
            w.Finish();
            if (packetSize >= 512 && packetSize <= 32767) ch.PacketSize = packetSize;
            Trace("login " + user + " to " + loginDb);
            return true;
        }

        MySqlConnection Open()
        {
            var b = new MySqlConnectionStringBuilder
            {
                Server = settings.MariaDbHost,
                Port = (uint)settings.MariaDbPort,
                UserID = user,
                Password = password,
                AllowUserVariables = true,
                ConvertZeroDateTime = true,
                TreatTinyAsBoolean = true,
                GuidFormat = MySqlGuidFormat.Char36,
                SslMode = MySqlSslMode.None,
                DefaultCommandTimeout = 0,
                CharacterSet = "utf8mb4",
                Pooling = false,
            };
            var c = new MySqlConnection(b.ConnectionString);
            c.Open();
            using (var cmd = new MySqlCommand("SET SESSION sql_mode = 'STRICT_TRANS_TABLES,NO_AUTO_VALUE_ON_ZERO,NO_ENGINE_SUBSTITUTION'; " +
                "SET SESSION TRANSACTION ISOLATION LEVEL READ COMMITTED", c))
                cmd.ExecuteNonQuery();
            return c;
        }

        void MyExec(string sql)
        {
            using (var cmd = new MySqlCommand(sql, my)) cmd.ExecuteNonQuery();
        }

        static string Q(string name) { return "`" + name.Replace("`", "``") + "`"; }

        void Use(string db)
        {
            MyExec("USE " + Q(db));
        }

        // sp_reset_connection: a pooled connection is handed to a new user
        void Reset(TdsWriter w, bool full)
        {
            // This resets less than SQL Server's sp_reset_connection. Only the three SET flags,
            // the isolation level and the database go back to their start values, and the
            // transaction is rolled back on a full reset. Temporary tables and MariaDB session
            // variables left by the earlier user stay.
            if (full && tranCount > 0)
            {
                try { MyExec("ROLLBACK"); } catch (MySqlException) { }
                tranCount = 0;
                savepoints.Clear();
            }
            fmtOnly = browse = noCount = false;
            try
            {
                MyExec("SET SESSION TRANSACTION ISOLATION LEVEL READ COMMITTED");
                if (!string.Equals(currentDb, loginDb, StringComparison.OrdinalIgnoreCase)) { Use(loginDb); currentDb = loginDb; }
            }
            catch (MySqlException) { }
            Tokens.EnvChangeBytes(w, 18, new byte[0], new byte[0]);
        }

        // ------------------------------------------------------------ requests

        int SkipHeaders(byte[] d)
        {
            if (tdsVersion < 0x72000000 || d.Length < 4) return 0;
            int total = BitConverter.ToInt32(d, 0);
            return total >= 4 && total <= d.Length ? total : 0;
        }

        void Batch(Message m, TdsWriter w)
        {
            int off = SkipHeaders(m.Data);
            string text = Encoding.Unicode.GetString(m.Data, off, m.Data.Length - off);
            Trace("batch: " + text);
            Run(text, null, w, Done.TokDone, false);
        }

        void Rpc(Message m, TdsWriter w)
        {
            var r = new TdsReader(m.Data, SkipHeaders(m.Data));
            while (r.More)
            {
                int nameLen = r.UShort();
                string proc;
                int procId = 0;
                // Of the procedures SQL Server knows by number, only 10 (sp_executesql) runs.
                // sp_prepare, sp_execute and the other numbered ones become "#n", and they, like
                // every stored procedure called by name, end in error 2812.
                if (nameLen == 0xFFFF) { procId = r.UShort(); proc = procId == 10 ? "sp_executesql" : "#" + procId; }
                else proc = r.Unicode(nameLen);
                r.UShort();                                        // option flags
                var ps = new List<Tokens.Param>();
                try
                {
                    while (r.More && r.Buf[r.Pos] != 0xFF && r.Buf[r.Pos] != 0xFE && r.Buf[r.Pos] != 0x80)
                        ps.Add(Tokens.ReadParam(r));
                }
                catch (SqlError e)
                {
                    Tokens.Error(w, e.Number, e.Class, e.Message, settings.ServerName);
                    Tokens.DoneToken(w, Done.TokDoneProc, Done.Error, 0, 0);
                    return;
                }
                bool more = r.More;
                if (more) r.Byte();
                bool error = false;
                if (string.Equals(proc.Trim('[', ']'), "sp_executesql", StringComparison.OrdinalIgnoreCase) && ps.Count >= 1)
                {
                    string stmt = ps[0].Value as string ?? "";
                    var args = ps.Skip(ps.Count >= 2 && (ps[1].Name == "" || ps[1].Name.Equals("@params", StringComparison.OrdinalIgnoreCase) || ps[1].Value is string s1 && s1.TrimStart().StartsWith("@")) ? 2 : 1).ToList();
                    Trace("rpc: " + stmt + " | " + string.Join(", ", args.Select(a => a.Name + "=" + a.Value)));
                    // SET options made inside sp_executesql last until it returns, as in a procedure
                    bool f = fmtOnly, b = browse, n = noCount;
                    try { error = Run(stmt, args, w, Done.TokDoneInProc, true); }
                    finally { fmtOnly = f; browse = b; noCount = n; }
                }
                else
                {
                    Tokens.Error(w, 2812, 16, "Could not find stored procedure '" + proc + "'.", settings.ServerName);
                    error = true;
                }
                Tokens.ReturnStatus(w, 0);
                Tokens.DoneToken(w, Done.TokDoneProc, (ushort)((more ? Done.More : 0) | (error ? Done.Error : 0)), 0, 0);
            }
        }

        void TransactionManager(Message m, TdsWriter w)
        {
            var r = new TdsReader(m.Data, SkipHeaders(m.Data));
            int type = r.UShort();
            try
            {
                switch (type)
                {
                    case 5:                                                // begin
                        {
                            int iso = r.Byte();
                            if (r.More) r.BVarchar();
                            BeginTransaction(w, iso);
                            break;
                        }
                    case 7:                                                // commit
                    case 8:                                                // rollback
                        {
                            string name = r.More ? r.BVarchar() : "";
                            int flags = r.More ? r.Byte() : 0;
                            if (type == 8 && name != "" && savepoints.Contains(name)) { MyExec("ROLLBACK TO SAVEPOINT " + Q(name)); break; }
                            if (tranCount == 0)
                                throw new SqlError(type == 7 ? 3902 : 3903, type == 7
                                    ? "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION."
                                    : "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.");
                            EndTransaction(w, type == 7);
                            if ((flags & 1) != 0)
                            {
                                int iso = r.More ? r.Byte() : 0;
                                BeginTransaction(w, iso);
                            }
                            break;
                        }
                    case 9:                                                // save
                        {
                            string name = r.BVarchar();
                            MyExec("SAVEPOINT " + Q(name));
                            savepoints.Add(name);
                            break;
                        }
                    default:
                        // Only begin (5), commit (7), rollback (8) and save (9) are served; the
                        // other transaction-manager requests, such as enlisting in a distributed
                        // transaction, are refused, where SQL Server would carry them out.
                        throw new SqlError(8525, "Distributed transactions are not supported by this server.");
                }
                Tokens.DoneToken(w, Done.TokDone, Done.Final, 0, 0);
            }
            catch (SqlError e)
            {
                Tokens.Error(w, e.Number, e.Class, e.Message, settings.ServerName);
                Tokens.DoneToken(w, Done.TokDone, Done.Error, 0, 0);
            }
            catch (MySqlException e)
            {
                var se = Map(e);
                Tokens.Error(w, se.Number, se.Class, se.Message, settings.ServerName);
                Tokens.DoneToken(w, Done.TokDone, Done.Error, 0, 0);
            }
        }

        /// <summary>
        /// Index 5 is SNAPSHOT in TDS, and it runs as MariaDB's REPEATABLE READ, not as SQL
        /// Server's row-versioned snapshot isolation.
        /// </summary>
        static readonly string[] IsolationLevels = { null, "READ UNCOMMITTED", "READ COMMITTED", "REPEATABLE READ", "SERIALIZABLE", "REPEATABLE READ" };

        void BeginTransaction(TdsWriter w, int isolation)
        {
            if (isolation > 0 && isolation < IsolationLevels.Length)
                MyExec("SET SESSION TRANSACTION ISOLATION LEVEL " + IsolationLevels[isolation]);
            if (tranCount == 0)
            {
                MyExec("START TRANSACTION");
                tranDesc = BitConverter.GetBytes(++tranId);
                Tokens.EnvChangeBytes(w, 8, tranDesc, new byte[0]);
            }
            tranCount++;
        }

        void EndTransaction(TdsWriter w, bool commit)
        {
            if (commit && tranCount > 1) { tranCount--; return; }
            MyExec(commit ? "COMMIT" : "ROLLBACK");
            tranCount = 0;
            savepoints.Clear();
            Tokens.EnvChangeBytes(w, (byte)(commit ? 9 : 10), new byte[0], tranDesc);
        }

        // ------------------------------------------------------------ statements

        struct Outcome
        {
            public ushort Status, Cmd;
            public long Count;
            public Outcome(ushort status, ushort cmd = 0, long count = 0) { Status = status; Cmd = cmd; Count = count; }
        }

        // Runs every statement of a batch; the last DONE has no DONE_MORE unless moreAfter.
        // Returns whether a statement failed.
        bool Run(string text, List<Tokens.Param> ps, TdsWriter w, byte doneToken, bool moreAfter)
        {
            Outcome? pending = null;
            bool failed = false;
            List<List<Token>> statements;
            try { statements = SqlLexer.Split(SqlLexer.Lex(text)); }
            catch (Exception e) { statements = new List<List<Token>>(); Tokens.Error(w, 102, 15, "Incorrect syntax: " + e.Message, settings.ServerName); failed = true; pending = new Outcome(Done.Error); }
            foreach (var st in statements)
            {
                if (pending.HasValue)
                    Tokens.DoneToken(w, doneToken, (ushort)(pending.Value.Status | Done.More | (tranCount > 0 ? Done.InXact : 0)), pending.Value.Cmd, pending.Value.Count);
                try
                {
                    pending = Statement(st, ps, w, doneToken);
                }
                catch (SqlError e)
                {
                    Tokens.Error(w, e.Number, e.Class, e.Message, settings.ServerName);
                    pending = new Outcome(Done.Error);
                    failed = true;
                }
                catch (MySqlException e)
                {
                    var se = Map(e);
                    if (e.Number == 1213 && tranCount > 0)
                    {
                        // a deadlock victim loses its whole transaction
                        tranCount = 0;
                        savepoints.Clear();
                        Tokens.EnvChangeBytes(w, 10, new byte[0], tranDesc);
                    }
                    Tokens.Error(w, se.Number, se.Class, se.Message, settings.ServerName);
                    pending = new Outcome(Done.Error);
                    failed = true;
                    if (my.State != System.Data.ConnectionState.Open) throw new IOException("MariaDB connection lost");
                }
            }
            var last = pending ?? new Outcome(Done.Final);
            Tokens.DoneToken(w, doneToken, (ushort)(last.Status | (moreAfter ? Done.More : 0) | (tranCount > 0 ? Done.InXact : 0)), last.Cmd, last.Count);
            return failed;
        }

        /// <summary>
        /// Only the MariaDB numbers listed get a SQL Server number; any other error is sent as
        /// 50000 with class 16. Every message keeps MariaDB's text rather than SQL Server's.
        /// </summary>
        static SqlError Map(MySqlException e)
        {
            int n;
            byte cls = 16;
            switch (e.Number)
            {
                case 1062: n = 2627; cls = 14; break;
                case 1146: n = 208; break;
                case 1054: n = 207; break;
                case 1049: n = 911; break;
                case 1007: n = 1801; break;
                case 1008: n = 3701; cls = 11; break;
                case 1050: n = 2714; break;
                case 1051: n = 3701; cls = 11; break;
                case 1451: case 1452: case 1216: case 1217: n = 547; break;
                case 1064: case 1149: n = 102; cls = 15; break;
                case 1048: case 1364: n = 515; break;
                case 1406: n = 8152; break;
                case 1264: case 1690: n = 8115; break;
                case 1366: case 1292: n = 245; break;
                case 1213: n = 1205; cls = 13; break;
                case 1205: n = 1222; break;
                case 1136: n = 213; break;
                case 1052: n = 209; break;
                default: n = 50000; break;
            }
            return new SqlError(n, e.Message, cls);
        }

        static string Word(Token t) { return t == null ? "" : t.Kind == Tk.Word ? t.Text.ToUpperInvariant() : t.Kind == Tk.Quoted ? t.Value : t.Text; }

        Outcome Statement(List<Token> st, List<Tokens.Param> ps, TdsWriter w, byte doneToken)
        {
            var sig = st.Where(t => t.IsSignificant).ToList();
            string w0 = Word(sig[0]), w1 = sig.Count > 1 ? Word(sig[1]) : "";
            switch (w0)
            {
                case "BEGIN":
                    if (w1 == "TRAN" || w1 == "TRANSACTION") { BeginTransaction(w, 0); return new Outcome(Done.Final); }
                    if (w1 == "DISTRIBUTED") throw new SqlError(8525, "Distributed transactions are not supported by this server.");
                    break;
                case "COMMIT":
                    if (tranCount == 0) throw new SqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.");
                    EndTransaction(w, true);
                    return new Outcome(Done.Final);
                case "ROLLBACK":
                    {
                        int k = w1 == "TRAN" || w1 == "TRANSACTION" || w1 == "WORK" ? 2 : 1;
                        string name = sig.Count > k ? sig[k].Value : "";
                        if (name != "" && savepoints.Contains(name)) { MyExec("ROLLBACK TO SAVEPOINT " + Q(name)); return new Outcome(Done.Final); }
                        if (tranCount == 0) throw new SqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.");
                        EndTransaction(w, false);
                        return new Outcome(Done.Final);
                    }
                case "SAVE":
                    if (sig.Count > 2) { MyExec("SAVEPOINT " + Q(sig[2].Value)); savepoints.Add(sig[2].Value); }
                    return new Outcome(Done.Final);
                case "SET":
                    if (sig.Count > 1 && sig[1].Kind == Tk.Word) return SetOption(sig);
                    break;
                case "USE":
                    {
                        string db = sig.Count > 1 ? sig[1].Value : "";
                        try { Use(db); }
                        catch (MySqlException e) when (e.Number == 1049)
                        {
                            throw new SqlError(911, "Database '" + db + "' does not exist. Make sure that the name is entered correctly.");
                        }
                        Tokens.EnvChange(w, 1, db, currentDb);
                        currentDb = db;
                        return new Outcome(Done.Final);
                    }
                case "CREATE":
                    if (w1 == "DATABASE")
                    {
                        // Only the name is used. The database is always made with utf8mb4 and
                        // utf8mb4_general_ci, and any COLLATE clause, file list or other option
                        // after the name is ignored, where SQL Server would apply it.
                        string db = sig[2].Value;
                        try { MyExec("CREATE DATABASE " + Q(db) + " CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci"); }
                        catch (MySqlException e) when (e.Number == 1007)
                        {
                            throw new SqlError(1801, "Database '" + db + "' already exists. Choose a different database name.");
                        }
                        return new Outcome(Done.Final);
                    }
                    break;
                case "DROP":
                    if (w1 == "DATABASE")
                    {
                        for (int k = 2; k < sig.Count; k++)
                        {
                            if (sig[k].Kind == Tk.Comma || sig[k].Is("IF") || sig[k].Is("EXISTS")) continue;
                            string db = sig[k].Value;
                            if (string.Equals(db, currentDb, StringComparison.OrdinalIgnoreCase))
                                throw new SqlError(3702, "Cannot drop database \"" + db + "\" because it is currently in use.");
                            try { MyExec("DROP DATABASE " + (sig.Any(t => t.Is("EXISTS")) ? "IF EXISTS " : "") + Q(db)); }
                            catch (MySqlException e) when (e.Number == 1008)
                            {
                                throw new SqlError(3701, "Cannot drop the database '" + db + "', because it does not exist or you do not have permission.", 11);
                            }
                        }
                        schemaCache.Clear();
                        return new Outcome(Done.Final);
                    }
                    break;
                case "ALTER":
                    // ALTER DATABASE is accepted and does nothing, so no option, collation or name
                    // change takes effect, unlike SQL Server.
                    if (w1 == "DATABASE") return new Outcome(Done.Final);
                    break;
                case "BACKUP":
                    Backup(sig);
                    return new Outcome(Done.Final);
            }
            return General(st, sig, ps, w, doneToken);
        }

        Outcome SetOption(List<Token> sig)
        {
            string opt = Word(sig[1]);
            bool on = sig.Any(t => t.Is("ON"));
            switch (opt)
            {
                case "FMTONLY": fmtOnly = on; break;
                case "NO_BROWSETABLE": browse = on; break;
                case "NOCOUNT": noCount = on; break;
                case "TRANSACTION":
                    {
                        var words = string.Join(" ", sig.Skip(2).Select(Word));
                        // SNAPSHOT, like any level text not matched above, becomes REPEATABLE
                        // READ.
                        string level = words.Contains("UNCOMMITTED") ? "READ UNCOMMITTED" : words.Contains("COMMITTED") ? "READ COMMITTED"
                            : words.Contains("SERIALIZABLE") ? "SERIALIZABLE" : "REPEATABLE READ";
                        MyExec("SET SESSION TRANSACTION ISOLATION LEVEL " + level);
                        break;
                    }
            }
            return new Outcome(Done.Final);
        }

        // BACKUP DATABASE name TO DISK = 'file' [WITH ...]: a dump of the MariaDB database into that file.
        void Backup(List<Token> sig)
        {
            if (sig.Count < 3 || !sig[1].Is("DATABASE")) throw new SqlError(3013, "Only BACKUP DATABASE ... TO DISK is supported by this server.");
            string db = sig[2].Value;
            int disk = sig.FindIndex(t => t.Is("DISK"));
            var pathTok = disk >= 0 ? sig.Skip(disk + 1).FirstOrDefault(t => t.Kind == Tk.Str) : null;
            if (pathTok == null) throw new SqlError(3013, "BACKUP DATABASE needs TO DISK = 'file'.");
            string path = pathTok.Value.Replace('\\', '/');
            string dir = Path.GetDirectoryName(Path.GetFullPath(path));
            if (!Directory.Exists(dir))
                throw new SqlError(3201, "Cannot open backup device '" + pathTok.Value + "'. Operating system error 3(The system cannot find the path specified.).");
            using (var cmd = new MySqlCommand("SELECT COUNT(*) FROM information_schema.SCHEMATA WHERE SCHEMA_NAME = @d", my))
            {
                cmd.Parameters.AddWithValue("@d", db.ToLowerInvariant());
                if (Convert.ToInt64(cmd.ExecuteScalar()) == 0)
                    throw new SqlError(911, "Database '" + db + "' does not exist. Make sure that the name is entered correctly.");
            }
            // The file written is a mariadb-dump SQL script of the MariaDB database, not a SQL
            // Server backup set, and no WITH option after the path is read.
            var psi = new ProcessStartInfo(settings.DumpProgram,
                "--no-defaults -h " + settings.MariaDbHost + " -P " + settings.MariaDbPort + " -u \"" + user.Replace("\"", "\\\"") + "\"" +
                " --single-transaction --routines --triggers --result-file=\"" + path.Replace("\"", "\\\"") + "\" \"" + db.ToLowerInvariant() + "\"")
            {
                UseShellExecute = false,
                RedirectStandardError = true,
                RedirectStandardOutput = true,
            };
            psi.EnvironmentVariables["MYSQL_PWD"] = password;
            using (var p = Process.Start(psi))
            {
                string err = p.StandardError.ReadToEnd();
                p.StandardOutput.ReadToEnd();
                p.WaitForExit();
                if (p.ExitCode != 0) throw new SqlError(3013, "BACKUP DATABASE is terminating abnormally. " + err.Trim());
            }
        }

        static readonly HashSet<string> Ddl = new HashSet<string> { "CREATE", "ALTER", "DROP", "TRUNCATE", "RENAME" };

        Outcome General(List<Token> st, List<Token> sig, List<Tokens.Param> ps, TdsWriter w, byte doneToken)
        {
            Dictionary<string, Tokens.Param> byName = null;
            if (ps != null)
            {
                byName = new Dictionary<string, Tokens.Param>(StringComparer.OrdinalIgnoreCase);
                foreach (var p in ps) byName[p.Name] = p;
            }
            var tr = new Translator(this, currentDb, n => byName != null && byName.TryGetValue(n, out var p) ? p.Class : TypeClass.Unknown,
                version, tranCount);
            string sql = tr.Translate(st);
            string w0 = Word(sig[0]);
            bool query = w0 == "SELECT" || w0 == "WITH" || sig[0].Kind == Tk.LPar;
            // Under FMTONLY a statement that is not a query is skipped, and a query still runs,
            // with LIMIT 0 added. A query that already has a LIMIT runs in full, though its rows
            // are not sent. SQL Server only returns metadata and runs nothing.
            if (fmtOnly)
            {
                if (!query) return new Outcome(Done.Final);
                if (!SqlLexer.Lex(sql).Any(t => t.Is("LIMIT"))) sql += " LIMIT 0";
            }
            Trace("  -> " + sql);
            using (var cmd = new MySqlCommand(sql, my))
            {
                cmd.CommandTimeout = 0;
                if (ps != null)
                    foreach (var p in ps)
                        if (p.Name != "") cmd.Parameters.Add(new MySqlParameter(p.Name, p.Value));
                long rows = 0;
                bool resultSet = false;
                int affected;
                using (var r = cmd.ExecuteReader())
                {
                    do
                    {
                        if (r.FieldCount == 0) continue;
                        if (resultSet)
                            Tokens.DoneToken(w, doneToken, Done.More | Done.Count, Done.CmdSelect, rows);
                        resultSet = true;
                        rows = 0;
                        var cols = Tokens.Columns(r);
                        List<string> tables = browse ? BrowseTables(r, cols) : null;
                        Tokens.ColMetadata(w, cols);
                        if (browse) Tokens.BrowseInfo(w, cols, tables);
                        while (r.Read())
                        {
                            if (!fmtOnly) Tokens.Row(w, r, cols);
                            rows++;
                        }
                    } while (r.NextResult());
                    affected = r.RecordsAffected;
                }
                if (Ddl.Contains(w0)) schemaCache.Clear();
                // A query's row count is sent with DONE_COUNT even under NOCOUNT, whereas SQL
                // Server leaves the count out for every statement while NOCOUNT is on.
                if (resultSet) return new Outcome(Done.Count, Done.CmdSelect, fmtOnly ? 0 : rows);
                ushort c = w0 == "INSERT" ? Done.CmdInsert : w0 == "UPDATE" ? Done.CmdUpdate : w0 == "DELETE" ? Done.CmdDelete : (ushort)0;
                if (c == 0 || noCount || affected < 0) return new Outcome(Done.Final, c);
                return new Outcome(Done.Count, c, affected);
            }
        }

        // The base tables of a browse-mode result, and the key columns when the result comes from
        // one table and holds all of its primary key.
        List<string> BrowseTables(MySqlDataReader r, List<ColumnInfo> cols)
        {
            var schema = r.GetColumnSchema();
            var tables = new List<string>();
            var dbs = new List<string>();
            for (int i = 0; i < cols.Count; i++)
            {
                var c = cols[i];
                if (c.Expression) continue;
                string db = ((MySqlDbColumn)schema[i]).BaseSchemaName ?? currentDb;
                int k = tables.FindIndex(t => string.Equals(t, c.BaseTable, StringComparison.OrdinalIgnoreCase));
                if (k < 0) { tables.Add(c.BaseTable); dbs.Add(db); k = tables.Count - 1; }
                c.TableNumber = k + 1;
            }
            bool keyed = false;
            if (tables.Count == 1)
            {
                var pk = PrimaryKey(dbs[0], tables[0]);
                keyed = pk.Count > 0 && pk.All(p => cols.Any(c => !c.Expression && string.Equals(c.BaseColumn, p, StringComparison.OrdinalIgnoreCase)));
            }
            foreach (var c in cols) c.Key = keyed && !c.Expression && c.Key;
            return tables;
        }

        MySqlConnection Meta()
        {
            if (meta == null || meta.State != System.Data.ConnectionState.Open) meta = Open();
            return meta;
        }

        List<string> PrimaryKey(string db, string table)
        {
            var list = new List<string>();
            using (var cmd = new MySqlCommand("SELECT COLUMN_NAME FROM information_schema.KEY_COLUMN_USAGE WHERE TABLE_SCHEMA = @d AND TABLE_NAME = @t AND CONSTRAINT_NAME = 'PRIMARY'", Meta()))
            {
                cmd.Parameters.AddWithValue("@d", db.ToLowerInvariant());
                cmd.Parameters.AddWithValue("@t", table.ToLowerInvariant());
                using (var r = cmd.ExecuteReader()) while (r.Read()) list.Add(r.GetString(0));
            }
            return list;
        }

        public Dictionary<string, TypeClass> Columns(string database, string table)
        {
            string key = ((database ?? currentDb) + "." + table).ToLowerInvariant();
            if (schemaCache.TryGetValue(key, out var cached)) return cached;
            var cols = new Dictionary<string, TypeClass>();
            using (var cmd = new MySqlCommand("SELECT COLUMN_NAME, DATA_TYPE FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = @d AND TABLE_NAME = @t", Meta()))
            {
                cmd.Parameters.AddWithValue("@d", (database ?? currentDb).ToLowerInvariant());
                cmd.Parameters.AddWithValue("@t", table.ToLowerInvariant());
                using (var r = cmd.ExecuteReader())
                    while (r.Read())
                    {
                        string t = r.GetString(1).ToLowerInvariant();
                        bool str = t.Contains("char") || t.Contains("text") || t == "enum" || t == "set";
                        cols[r.GetString(0).ToLowerInvariant()] = str ? TypeClass.String : TypeClass.Numeric;
                    }
            }
            var result = cols.Count == 0 ? null : cols;
            schemaCache[key] = result;
            return result;
        }
    }
}
