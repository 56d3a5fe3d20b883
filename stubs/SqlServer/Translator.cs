// Stands in for SQL Server: turns one Transact-SQL statement into the MariaDB statement that
// does the same work (TOP, ISNULL, '+' on strings, [names], db.dbo.T, DELETE T WHERE, UPDATE/DELETE with a FROM list, the
// column types of CREATE/ALTER TABLE, @@VERSION ...).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;

namespace SqlServerStandIn
{
    /// <summary>
    /// Translates one tokenized Transact-SQL statement into MariaDB text by building a tree in
    /// which each parenthesized group is a node, rewriting that tree in place, and emitting it.
    /// Translate first strips dbo schema parts and swaps INFORMATION_SCHEMA.COLUMNS for a derived
    /// table. It then dispatches on the leading keywords to the CREATE/ALTER TABLE, index, DELETE
    /// or UPDATE rewriter. Last, an expression pass renames functions and variables, turns TOP into
    /// LIMIT, and turns '+' into CONCAT where the operand types, taken from ISchemaSource and
    /// paramClass, show strings. The root and tables fields are reset on each Translate call, and
    /// ColumnClass fills the table list lazily from root.
    /// </summary>
    enum TypeClass { Unknown, Null, String, Numeric }

    // Column types of the tables a statement names, for deciding what '+' means.
    interface ISchemaSource
    {
        // Column name (lower case) -> class, or null when the table does not exist.
        Dictionary<string, TypeClass> Columns(string database, string table);
    }

    sealed class Node
    {
        public Token Tok;            // the token, or '(' for a group
        public List<Node> Kids;      // children of a group
        public Token Close;          // ')' of a group (null when missing)

        public bool IsGroup { get { return Kids != null; } }
        public bool IsSig { get { return IsGroup || Tok.IsSignificant; } }
        public bool Is(string word) { return !IsGroup && Tok.Is(word); }
        public bool IsKind(Tk kind) { return !IsGroup && Tok.Kind == kind; }
        public bool IsOp(string op) { return !IsGroup && Tok.Kind == Tk.Op && Tok.Text == op; }
        public bool IsIdent { get { return !IsGroup && Tok.IsIdent; } }

        public static Node Raw(string text) { return new Node { Tok = Token.Raw(text) }; }

        public void Emit(StringBuilder sb)
        {
            if (!IsGroup)
            {
                if (Tok.Kind == Tk.Quoted) sb.Append('`').Append(Tok.Value.Replace("`", "``")).Append('`');
                else if (Tok.Kind == Tk.Str) sb.Append('\'').Append(Tok.Value.Replace("\\", "\\\\").Replace("'", "''")).Append('\'');   // MariaDB escapes with \
                else sb.Append(Tok.Text);
                return;
            }
            sb.Append('(');
            foreach (var k in Kids) k.Emit(sb);
            if (Close != null) sb.Append(')');
        }

        public static string Text(IEnumerable<Node> nodes)
        {
            var sb = new StringBuilder();
            foreach (var n in nodes) n.Emit(sb);
            return sb.ToString();
        }
    }

    sealed class Translator
    {
        readonly ISchemaSource schema;
        readonly string currentDb;
        readonly Func<string, TypeClass> paramClass;
        readonly string version;
        readonly int tranCount;
        List<TableRef> tables;

        sealed class TableRef { public string Db, Table, Alias; }

        public Translator(ISchemaSource schema, string currentDb, Func<string, TypeClass> paramClass, string version, int tranCount)
        {
            this.schema = schema;
            this.currentDb = currentDb;
            this.paramClass = paramClass ?? (_ => TypeClass.Unknown);
            this.version = version;
            this.tranCount = tranCount;
        }

        public static List<Node> Tree(List<Token> tokens)
        {
            int i = 0;
            return Build(tokens, ref i, false);
        }

        static List<Node> Build(List<Token> t, ref int i, bool inGroup)
        {
            var list = new List<Node>();
            while (i < t.Count)
            {
                var tok = t[i++];
                if (tok.Kind == Tk.LPar)
                {
                    var g = new Node { Tok = tok };
                    g.Kids = Build(t, ref i, true);
                    if (i <= t.Count && i > 0 && t[i - 1].Kind == Tk.RPar) g.Close = t[i - 1];
                    list.Add(g);
                }
                else if (tok.Kind == Tk.RPar && inGroup) return list;
                else list.Add(new Node { Tok = tok });
            }
            return list;
        }

        static int NextSig(List<Node> l, int i)
        {
            for (int k = i + 1; k < l.Count; k++) if (l[k].IsSig) return k;
            return -1;
        }

        static int PrevSig(List<Node> l, int i)
        {
            for (int k = i - 1; k >= 0; k--) if (l[k].IsSig) return k;
            return -1;
        }

        static int FirstSig(List<Node> l) { return NextSig(l, -1); }

        // ---------------------------------------------------------------- entry point

        public string Translate(List<Token> statement)
        {
            var nodes = Tree(statement);
            int f = FirstSig(nodes);
            if (f < 0) return "";
            MultiPartNames(nodes);
            InformationSchemaColumns(nodes);
            tables = null;
            root = nodes;
            var first = nodes[f];
            int s = NextSig(nodes, f);
            if (first.Is("CREATE") && s >= 0 && nodes[s].Is("TABLE")) CreateTable(nodes, s);
            else if (first.Is("ALTER") && s >= 0 && nodes[s].Is("TABLE")) AlterTable(nodes, s);
            else if (first.Is("CREATE")) CreateIndex(nodes, s);
            else if (first.Is("DROP") && s >= 0 && nodes[s].Is("INDEX")) DropIndex(nodes, s);
            else if (first.Is("DELETE")) DeleteFrom(nodes, f);
            else if (first.Is("UPDATE")) UpdateFrom(nodes, f);
            Expressions(nodes);
            return Node.Text(nodes).Trim();
        }

        // ---------------------------------------------------------------- names

        // [db].[dbo].[T], db.dbo.T, db..T and dbo.T lose their schema part: each SQL Server
        // database is a MariaDB database, which has no schemas below it.
        static void MultiPartNames(List<Node> l)
        {
            for (int i = 0; i < l.Count; i++)
            {
                if (l[i].IsGroup) { MultiPartNames(l[i].Kids); continue; }
                if (!l[i].IsIdent || (i > 0 && l[i - 1].IsKind(Tk.Dot))) continue;
                // collect the parts: index of each part's node (-1 for an empty part)
                var parts = new List<int> { i };
                int k = i + 1;
                while (k < l.Count && l[k].IsKind(Tk.Dot))
                {
                    if (k + 1 < l.Count && (l[k + 1].IsIdent || l[k + 1].IsOp("*"))) { parts.Add(k + 1); k += 2; }
                    else if (k + 1 < l.Count && l[k + 1].IsKind(Tk.Dot)) { parts.Add(-1); k += 1; }
                    else break;
                }
                if (parts.Count >= 3 && (parts[1] < 0 || IsDbo(l[parts[1]])))
                {
                    // remove ".dbo" (or the empty part of "db..T")
                    int from = parts[0] + 1, to = parts[1] < 0 ? parts[0] + 1 : parts[1];
                    l.RemoveRange(from, to - from + 1);
                }
                else if (parts.Count >= 2 && parts[0] >= 0 && IsDbo(l[parts[0]]))
                {
                    l.RemoveRange(i, 2);
                }
            }
        }

        // INFORMATION_SCHEMA.COLUMNS as SQL Server has it: the columns of the current database, which
        // TABLE_CATALOG names (MariaDB has "def" there and lists every database), in schema dbo.
        void InformationSchemaColumns(List<Node> l)
        {
            for (int i = 0; i < l.Count; i++)
            {
                if (l[i].IsGroup) { InformationSchemaColumns(l[i].Kids); continue; }
                if (i + 2 >= l.Count || !l[i].IsIdent || !string.Equals(l[i].Tok.Value, "information_schema", StringComparison.OrdinalIgnoreCase)
                    || !l[i + 1].IsKind(Tk.Dot) || !l[i + 2].IsIdent || !string.Equals(l[i + 2].Tok.Value, "columns", StringComparison.OrdinalIgnoreCase)) continue;
                int n = NextSig(l, i + 2);
                bool alias = n >= 0 && (l[n].Is("AS") || (l[n].IsIdent && !Keywords.Contains(l[n].Tok.Value)));
                l.RemoveRange(i, 3);
                // SQL Server's view has further columns, such as NUMERIC_SCALE and
                // DATETIME_PRECISION, which this derived table does not give. It also reports
                // every table as schema dbo, whatever schema SQL Server would list.
                l.InsertRange(i, new[] {
                    Node.Raw("(SELECT "), new Node { Tok = new Token(Tk.Str, "'" + currentDb + "'", currentDb ?? "") },
                    Node.Raw(" AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, TABLE_NAME, COLUMN_NAME, ORDINAL_POSITION, COLUMN_DEFAULT, IS_NULLABLE, DATA_TYPE, "
                           + "CHARACTER_MAXIMUM_LENGTH, CHARACTER_OCTET_LENGTH, NUMERIC_PRECISION FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE())"
                           + (alias ? "" : " AS COLUMNS")) });
                i += 2;
            }
        }

        static bool IsDbo(Node n) { return n.IsIdent && string.Equals(n.Tok.Value, "dbo", StringComparison.OrdinalIgnoreCase); }

        // Reads an identifier chain a.b.c starting at i; returns the parts and the last index.
        static List<string> Chain(List<Node> l, int i, out int last)
        {
            var parts = new List<string>();
            last = i;
            if (i < 0 || i >= l.Count || !l[i].IsIdent) return parts;
            parts.Add(l[i].Tok.Value);
            int k = i + 1;
            while (k + 1 < l.Count && l[k].IsKind(Tk.Dot) && (l[k + 1].IsIdent || l[k + 1].IsOp("*")))
            {
                parts.Add(l[k + 1].Tok.Text == "*" ? "*" : l[k + 1].Tok.Value);
                last = k + 1;
                k += 2;
            }
            return parts;
        }

        // ---------------------------------------------------------------- DELETE T WHERE, DELETE FROM T FROM ...

        static void DeleteFrom(List<Node> l, int del)
        {
            int n = NextSig(l, del);
            if (n < 0 || l[n].Is("TOP")) return;
            int fromWord = -1;
            if (l[n].Is("FROM")) { fromWord = n; n = NextSig(l, n); }
            if (n < 0 || !l[n].IsIdent) return;
            Chain(l, n, out int last);
            int after = NextSig(l, last);
            if (after >= 0 && l[after].Is("FROM"))
            {
                if (fromWord >= 0) l.RemoveAt(fromWord);   // DELETE FROM T FROM T JOIN ... -> DELETE T FROM T JOIN ...
                return;                                     // DELETE alias FROM T alias JOIN ...
            }
            if (fromWord < 0) l.Insert(del + 1, Node.Raw(" FROM"));
        }

        // ---------------------------------------------------------------- UPDATE T SET ... FROM

        // UPDATE T SET a = x FROM T JOIN ... WHERE ... -> UPDATE T JOIN ... SET T.a = x WHERE ...,
        // MariaDB's multi-table form (T names the table or its alias in the FROM list).
        static void UpdateFrom(List<Node> l, int upd)
        {
            int n = NextSig(l, upd);
            if (n < 0 || !l[n].IsIdent) return;
            Chain(l, n, out int last);
            int set = NextSig(l, last);
            if (set < 0 || !l[set].Is("SET")) return;
            int from = -1, end = l.Count;
            for (int i = set + 1; i < l.Count; i++)
            {
                if (from < 0 && l[i].Is("FROM")) from = i;
                else if (from >= 0 && (l[i].Is("WHERE") || l[i].Is("OPTION"))) { end = i; break; }
            }
            if (from < 0) { ShiftOrder(l, set, end); return; }
            // SET columns belong to T: qualified, as MariaDB would find them ambiguous among the list's tables
            var assignments = l.GetRange(set + 1, from - set - 1);
            foreach (var item in SplitItems(assignments))
            {
                int c = FirstSig(item);
                if (c >= 0 && item[c].IsIdent && !(c + 1 < item.Count && item[c + 1].IsKind(Tk.Dot)))
                    assignments.InsertRange(assignments.IndexOf(item[c]), new[] { l[last], new Node { Tok = new Token(Tk.Dot, ".") } });
            }
            var result = l.GetRange(0, n);
            result.AddRange(l.GetRange(from + 1, end - from - 1));
            result.Add(Node.Raw(" SET"));
            result.AddRange(assignments);
            result.AddRange(l.GetRange(end, l.Count - end));
            l.Clear();
            l.AddRange(result);
        }

        // SQL Server checks a key when the whole UPDATE is done, MariaDB row by row: SET k = k + n
        // (k - n) on a key column shifting rows onto the keys of rows still to be moved would
        // collide. Moving the rows from the far end (ORDER BY k DESC, ASC for -) gives the result
        // SQL Server gives. SetWord is the SET of a single-table UPDATE ending at end.
        static void ShiftOrder(List<Node> l, int setWord, int end)
        {
            for (int i = setWord + 1; i < end; i++) if (l[i].Is("ORDER")) return;
            foreach (var item in SplitItems(l.GetRange(setWord + 1, end - setWord - 1)))
            {
                var sig = item.Where(x => x.IsSig).ToList();
                if (sig.Count >= 5 && sig[0].IsIdent && sig[1].IsOp("=") && sig[2].IsIdent
                    && string.Equals(sig[0].Tok.Value, sig[2].Tok.Value, StringComparison.OrdinalIgnoreCase)
                    && (sig[3].IsOp("+") || sig[3].IsOp("-")) && sig[4].IsKind(Tk.Num))
                {
                    l.Add(Node.Raw(" ORDER BY " + sig[0].Tok.Value + (sig[3].IsOp("+") ? " DESC" : " ASC")));
                    return;
                }
            }
        }

        // ---------------------------------------------------------------- expressions

        static readonly HashSet<string> Keywords = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "SELECT", "FROM", "WHERE", "AND", "OR", "NOT", "ON", "WHEN", "THEN", "ELSE", "CASE", "IN", "BY", "SET",
            "VALUES", "AS", "RETURN", "IS", "LIKE", "BETWEEN", "HAVING", "DISTINCT", "TOP", "EXISTS", "ALL", "ANY",
            "SOME", "UNION", "JOIN", "INNER", "LEFT", "RIGHT", "OUTER", "FULL", "CROSS", "GROUP", "ORDER", "INTO",
            "UPDATE", "DELETE", "INSERT", "EXCEPT", "INTERSECT", "WITH", "ESCAPE", "PRINT", "DEFAULT", "IF", "WHILE"
        };

        void Expressions(List<Node> l)
        {
            for (int i = 0; i < l.Count; i++)
            {
                if (!l[i].IsGroup) continue;
                Expressions(l[i].Kids);
                // MariaDB takes no LIMIT in an IN/ANY/ALL subquery, but does in a derived table
                int p = PrevSig(l, i);
                var kids = l[i].Kids;
                int f = FirstSig(kids);
                if (p >= 0 && (l[p].Is("IN") || l[p].Is("ANY") || l[p].Is("ALL") || l[p].Is("SOME")) && f >= 0 && kids[f].Is("SELECT")
                    && kids.Any(k => k.IsKind(Tk.Raw) && k.Tok.Text.StartsWith(" LIMIT ")))
                {
                    kids.Insert(0, Node.Raw("SELECT * FROM ("));
                    kids.Add(Node.Raw(") AS top_rows"));
                }
            }
            Functions(l);
            Top(l);
            Concat(l);
        }

        void Functions(List<Node> l)
        {
            for (int i = 0; i < l.Count; i++)
            {
                var n = l[i];
                if (n.IsKind(Tk.Var))
                {
                    switch (n.Tok.Text.ToUpperInvariant())
                    {
                        case "@@VERSION": l[i] = new Node { Tok = new Token(Tk.Str, "'" + version + "'", version) }; break;
                        case "@@IDENTITY": l[i] = Node.Raw("LAST_INSERT_ID()"); break;
                        // The count is a constant fixed when the Translator is built. SQL Server
                        // reads @@TRANCOUNT when the statement runs, so a change in transaction
                        // nesting made later by the same statement is not seen here.
                        case "@@TRANCOUNT": l[i] = Node.Raw(tranCount.ToString(CultureInfo.InvariantCulture)); break;
                        case "@@SPID": l[i] = Node.Raw("CONNECTION_ID()"); break;
                        case "@@ROWCOUNT": l[i] = Node.Raw("ROW_COUNT()"); break;
                    }
                    continue;
                }
                if (n.Tok == null || n.IsGroup || n.Tok.Kind != Tk.Word) continue;
                int g = i + 1 < l.Count && l[i + 1].IsGroup ? i + 1 : -1;
                if (g < 0) continue;
                if (n.Is("ISNULL") && Args(l[g]).Count == 2) l[i] = Node.Raw("IFNULL");
                else if (n.Is("SCOPE_IDENTITY")) l[i] = Node.Raw("LAST_INSERT_ID");
                else if (n.Is("GETDATE")) l[i] = Node.Raw("NOW(3)");
                else if (n.Is("DB_NAME") && l[g].Kids.All(k => !k.IsSig)) l[i] = Node.Raw("DATABASE");
                if (n.Is("GETDATE") && l[g].Kids.All(k => !k.IsSig)) l.RemoveAt(g);
            }
        }

        static List<List<Node>> Args(Node group)
        {
            var args = new List<List<Node>>();
            var cur = new List<Node>();
            foreach (var k in group.Kids)
            {
                if (k.IsKind(Tk.Comma)) { args.Add(cur); cur = new List<Node>(); }
                else cur.Add(k);
            }
            if (cur.Any(k => k.IsSig) || args.Count > 0) args.Add(cur);
            return args;
        }

        // SELECT [DISTINCT] TOP n / TOP (n) -> LIMIT n at the end of that SELECT.
        static void Top(List<Node> l)
        {
            for (int i = 0; i < l.Count; i++)
            {
                if (!l[i].Is("SELECT")) continue;
                int j = NextSig(l, i);
                if (j >= 0 && (l[j].Is("DISTINCT") || l[j].Is("ALL"))) j = NextSig(l, j);
                if (j < 0 || !l[j].Is("TOP")) continue;
                int k = NextSig(l, j);
                if (k < 0) continue;
                string count = l[k].IsGroup ? Node.Text(l[k].Kids).Trim() : Node.Text(new[] { l[k] });
                int endTop = k;
                int a = NextSig(l, k);
                if (a >= 0 && l[a].Is("PERCENT")) throw new SqlError(102, "TOP ... PERCENT is not supported by this server.");
                // WITH TIES is removed together with TOP, so the result is plain LIMIT n and
                // returns exactly n rows. SQL Server also returns any further rows that tie with
                // the last one on the ORDER BY values.
                if (a >= 0 && l[a].Is("WITH") && NextSig(l, a) >= 0 && l[NextSig(l, a)].Is("TIES")) endTop = NextSig(l, a);
                l.RemoveRange(j, endTop - j + 1);
                l.Insert(j, Node.Raw(" "));
                // the end of this SELECT at this level
                int end = l.Count;
                bool union = false;
                for (int m = i + 1; m < l.Count; m++)
                {
                    if (l[m].Is("UNION") || l[m].Is("EXCEPT") || l[m].Is("INTERSECT")) { end = m; union = true; break; }
                    if (l[m].IsKind(Tk.Semi)) { end = m; break; }
                }
                for (int m = 0; m < i && !union; m++)
                    if (l[m].Is("UNION") || l[m].Is("EXCEPT") || l[m].Is("INTERSECT")) union = true;
                while (end > i + 1 && !l[end - 1].IsSig) end--;
                l.Insert(end, Node.Raw(" LIMIT " + count));
                if (union) { l.Insert(end + 1, Node.Raw(")")); l.Insert(i, Node.Raw("(")); }
            }
        }

        // '+' between strings -> CONCAT(...). The chain a + b + c becomes CONCAT(a, b, c) when one
        // operand is a string and none is a number, as SQL Server decides from the types.
        void Concat(List<Node> l)
        {
            for (int i = 0; i < l.Count; i++)
            {
                if (!l[i].IsOp("+")) continue;
                int le = PrevSig(l, i);
                if (le < 0 || !IsOperandEnd(l[le])) continue;
                int ls = OperandStart(l, le);
                var bounds = new List<int[]> { new[] { ls, le } };
                int plus = i;
                bool ok = true;
                while (true)
                {
                    int rs = NextSig(l, plus);
                    if (rs < 0 || !IsOperandStart(l[rs])) { ok = false; break; }
                    int re = OperandEnd(l, rs);
                    bounds.Add(new[] { rs, re });
                    int nx = NextSig(l, re);
                    if (nx >= 0 && l[nx].IsOp("+")) { plus = nx; continue; }
                    break;
                }
                int lastEnd = bounds[bounds.Count - 1][1];
                if (!ok) continue;
                int before = PrevSig(l, ls), after = NextSig(l, lastEnd);
                bool arithmetic = (before >= 0 && IsArith(l[before])) || (after >= 0 && (l[after].IsOp("*") || l[after].IsOp("/") || l[after].IsOp("%")));
                if (!arithmetic)
                {
                    var classes = bounds.Select(b => Classify(l.GetRange(b[0], b[1] - b[0] + 1))).ToList();
                    if (classes.Contains(TypeClass.String) && !classes.Contains(TypeClass.Numeric))
                    {
                        var repl = new List<Node> { Node.Raw("CONCAT(") };
                        for (int b = 0; b < bounds.Count; b++)
                        {
                            if (b > 0) repl.Add(Node.Raw(", "));
                            repl.AddRange(l.GetRange(bounds[b][0], bounds[b][1] - bounds[b][0] + 1));
                        }
                        repl.Add(Node.Raw(")"));
                        l.RemoveRange(ls, lastEnd - ls + 1);
                        l.InsertRange(ls, repl);
                        i = ls + repl.Count - 1;
                        continue;
                    }
                }
                i = lastEnd;
            }
        }

        static bool IsArith(Node n)
        {
            return n.IsOp("*") || n.IsOp("/") || n.IsOp("%") || n.IsOp("-") || n.IsOp("~") || n.IsOp("&") || n.IsOp("|") || n.IsOp("^");
        }

        static bool IsOperandEnd(Node n)
        {
            if (n.IsGroup) return true;
            switch (n.Tok.Kind)
            {
                case Tk.Str: case Tk.Num: case Tk.Var: case Tk.Param: case Tk.Quoted: return true;
                case Tk.Word: return !Keywords.Contains(n.Tok.Text) || n.Is("END");
                case Tk.Raw: return n.Tok.Text.EndsWith(")");
                default: return false;
            }
        }

        static bool IsOperandStart(Node n)
        {
            if (n.IsGroup) return true;
            switch (n.Tok.Kind)
            {
                case Tk.Str: case Tk.Num: case Tk.Var: case Tk.Param: case Tk.Quoted: return true;
                case Tk.Word: return !Keywords.Contains(n.Tok.Text) || n.Is("CASE") || n.Is("LEFT") || n.Is("RIGHT");
                case Tk.Raw: return n.Tok.Text.EndsWith("(") || n.Tok.Text.Length > 0 && char.IsLetter(n.Tok.Text[0]);
                default: return false;
            }
        }

        static int OperandStart(List<Node> l, int end)
        {
            var n = l[end];
            if (n.IsGroup)
            {
                int p = PrevSig(l, end);
                if (p >= 0 && (IsFunctionName(l[p]) || (p == end - 1 && l[p].IsKind(Tk.Raw)))) return ChainStart(l, p);
                return end;
            }
            if (n.Is("END"))
            {
                int depth = 0;
                for (int k = end; k >= 0; k--)
                {
                    if (l[k].Is("END")) depth++;
                    else if (l[k].Is("CASE") && --depth == 0) return k;
                }
                return end;
            }
            if (n.Tok.Kind == Tk.Raw && n.Tok.Text == ")")
            {
                // a CONCAT( ... ) written by an earlier step
                int depth = 0;
                for (int k = end; k >= 0; k--)
                {
                    if (l[k].IsKind(Tk.Raw) && l[k].Tok.Text == ")") depth++;
                    else if (l[k].IsKind(Tk.Raw) && l[k].Tok.Text.EndsWith("(") && --depth == 0) return k;
                }
                return end;
            }
            if (n.IsIdent || n.IsOp("*")) return ChainStart(l, end);
            return end;
        }

        // a name before "(" that calls a function (LEFT and RIGHT are functions there too)
        static bool IsFunctionName(Node n)
        {
            if (n.IsGroup || !n.Tok.IsIdent) return false;
            return n.Tok.Kind == Tk.Quoted || !Keywords.Contains(n.Tok.Text) || n.Is("LEFT") || n.Is("RIGHT");
        }

        static int ChainStart(List<Node> l, int k)
        {
            while (k >= 2 && l[k - 1].IsKind(Tk.Dot) && l[k - 2].IsIdent) k -= 2;
            return k;
        }

        static int OperandEnd(List<Node> l, int start)
        {
            var n = l[start];
            if (n.IsGroup) return start;
            if (n.Is("CASE"))
            {
                int depth = 0;
                for (int k = start; k < l.Count; k++)
                {
                    if (l[k].Is("CASE")) depth++;
                    else if (l[k].Is("END") && --depth == 0) return k;
                }
                return start;
            }
            if (n.IsKind(Tk.Raw) && n.Tok.Text.EndsWith("("))
            {
                int depth = 0;
                for (int k = start; k < l.Count; k++)
                {
                    if (l[k].IsKind(Tk.Raw) && l[k].Tok.Text.EndsWith("(")) depth++;
                    else if (l[k].IsKind(Tk.Raw) && l[k].Tok.Text == ")" && --depth == 0) return k;
                }
                return start;
            }
            if (n.IsIdent || n.IsKind(Tk.Raw))
            {
                int k = start;
                if (n.IsIdent) Chain(l, start, out k);
                int g = NextSig(l, k);
                if (g >= 0 && l[g].IsGroup && (n.IsKind(Tk.Raw) ? g == k + 1 : IsFunctionName(l[k]))) return g;   // function call
                return k;
            }
            return start;
        }

        static readonly HashSet<string> StringFunctions = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "RTRIM", "LTRIM", "TRIM", "RIGHT", "LEFT", "SUBSTRING", "UPPER", "LOWER", "REPLACE", "STR", "CHAR", "NCHAR",
            "SPACE", "REPLICATE", "STUFF", "CONCAT", "REVERSE", "QUOTENAME"
        };

        static readonly HashSet<string> NumericFunctions = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "SUM", "COUNT", "AVG", "ABS", "ROUND", "LEN", "CHARINDEX", "CEILING", "FLOOR", "POWER", "SQRT", "SIGN",
            "DATEDIFF", "DATEPART", "YEAR", "MONTH", "DAY", "ASCII", "UNICODE", "LAST_INSERT_ID", "ROW_COUNT", "CONNECTION_ID"
        };

        TypeClass Classify(List<Node> operand)
        {
            var sig = operand.Where(n => n.IsSig).ToList();
            if (sig.Count == 0) return TypeClass.Unknown;
            var n0 = sig[0];
            if (sig.Count == 1)
            {
                if (n0.IsGroup) return ClassifyGroup(n0);
                switch (n0.Tok.Kind)
                {
                    case Tk.Str: return TypeClass.String;
                    case Tk.Num: return TypeClass.Numeric;
                    case Tk.Var: return paramClass(n0.Tok.Text);
                    case Tk.Word: if (n0.Is("NULL")) return TypeClass.Null; break;
                }
            }
            if (n0.IsKind(Tk.Raw) && n0.Tok.Text.StartsWith("CONCAT(")) return TypeClass.String;
            if (n0.Is("CASE"))
            {
                for (int k = 1; k < sig.Count; k++)
                    if (sig[k].Is("THEN") || sig[k].Is("ELSE"))
                    {
                        var part = new List<Node>();
                        for (int m = k + 1; m < sig.Count && !sig[m].Is("WHEN") && !sig[m].Is("ELSE") && !sig[m].Is("END"); m++) part.Add(sig[m]);
                        var c = Classify(part);
                        if (c == TypeClass.String || c == TypeClass.Numeric) return c;
                    }
                return TypeClass.Unknown;
            }
            var last = sig[sig.Count - 1];
            if (last.IsGroup && sig.Count >= 2 && (sig[sig.Count - 2].IsIdent || sig[sig.Count - 2].IsKind(Tk.Raw)))
            {
                string fn = sig[sig.Count - 2].Tok.Text.Trim().TrimEnd('(');
                if (sig[sig.Count - 2].IsIdent) fn = sig[sig.Count - 2].Tok.Value;
                if (StringFunctions.Contains(fn)) return TypeClass.String;
                if (NumericFunctions.Contains(fn)) return TypeClass.Numeric;
                var args = Args(last);
                if (fn.Equals("CAST", StringComparison.OrdinalIgnoreCase) && args.Count == 1)
                {
                    var a = args[0].Where(x => x.IsSig).ToList();
                    int asIdx = a.FindLastIndex(x => x.Is("AS"));
                    if (asIdx >= 0 && asIdx + 1 < a.Count) return ClassOfTypeName(a[asIdx + 1].Tok.Value);
                }
                if (fn.Equals("CONVERT", StringComparison.OrdinalIgnoreCase) && args.Count >= 2)
                {
                    var a = args[0].Where(x => x.IsSig).ToList();
                    if (a.Count > 0 && a[0].IsIdent) return ClassOfTypeName(a[0].Tok.Value);
                }
                if (fn.Equals("ISNULL", StringComparison.OrdinalIgnoreCase) || fn.Equals("IFNULL", StringComparison.OrdinalIgnoreCase)
                    || fn.Equals("COALESCE", StringComparison.OrdinalIgnoreCase) || fn.Equals("NULLIF", StringComparison.OrdinalIgnoreCase)
                    || fn.Equals("MAX", StringComparison.OrdinalIgnoreCase) || fn.Equals("MIN", StringComparison.OrdinalIgnoreCase))
                {
                    foreach (var a in args)
                    {
                        var c = Classify(a);
                        if (c == TypeClass.String || c == TypeClass.Numeric) return c;
                    }
                }
                return TypeClass.Unknown;
            }
            if (n0.IsOp("-") && sig.Count == 2 && sig[1].IsKind(Tk.Num)) return TypeClass.Numeric;
            if (n0.IsIdent)
            {
                var parts = Chain(sig, 0, out int end);
                if (end == sig.Count - 1) return ColumnClass(parts);
            }
            return TypeClass.Unknown;
        }

        TypeClass ClassifyGroup(Node g)
        {
            var sig = g.Kids.Where(n => n.IsSig).ToList();
            if (sig.Count == 0) return TypeClass.Unknown;
            if (sig[0].Is("SELECT"))
            {
                // the first item of the select list
                int k = 1;
                if (k < sig.Count && (sig[k].Is("DISTINCT") || sig[k].Is("ALL"))) k++;
                var item = new List<Node>();
                for (; k < sig.Count && !sig[k].IsKind(Tk.Comma) && !sig[k].Is("FROM") && !sig[k].Is("AS") && !sig[k].IsKind(Tk.Raw); k++) item.Add(sig[k]);
                var saved = tables;
                tables = CollectTables(g.Kids);
                var c = Classify(item);
                tables = saved;
                return c;
            }
            if (sig.Any(n => IsArith(n) || n.IsOp("+"))) return TypeClass.Numeric;
            return Classify(g.Kids);
        }

        static TypeClass ClassOfTypeName(string type)
        {
            switch (type.ToLowerInvariant())
            {
                case "char": case "nchar": case "varchar": case "nvarchar": case "text": case "ntext": case "sysname":
                case "uniqueidentifier":
                    return TypeClass.String;
                case "int": case "integer": case "bigint": case "smallint": case "tinyint": case "bit": case "decimal":
                case "numeric": case "money": case "smallmoney": case "float": case "real": case "datetime":
                case "smalldatetime": case "date": case "datetime2":
                    return TypeClass.Numeric;
                default:
                    return TypeClass.Unknown;
            }
        }

        // the statement's tables, set while classifying the whole statement
        List<Node> root;

        TypeClass ColumnClass(List<string> parts)
        {
            if (schema == null) return TypeClass.Unknown;
            if (tables == null) tables = CollectTables(root);
            string col = parts[parts.Count - 1].ToLowerInvariant();
            string qual = parts.Count >= 2 ? parts[parts.Count - 2] : null;
            IEnumerable<TableRef> candidates = tables;
            if (qual != null)
            {
                var q = tables.Where(t => string.Equals(t.Alias, qual, StringComparison.OrdinalIgnoreCase)
                                       || (t.Alias == null && string.Equals(t.Table, qual, StringComparison.OrdinalIgnoreCase))
                                       || string.Equals(t.Table, qual, StringComparison.OrdinalIgnoreCase)).ToList();
                if (q.Count > 0) candidates = q;
            }
            var found = new HashSet<TypeClass>();
            foreach (var t in candidates)
            {
                var cols = schema.Columns(t.Db ?? currentDb, t.Table);
                if (cols != null && cols.TryGetValue(col, out var c)) found.Add(c);
            }
            if (found.Count == 1) return found.First();
            if (found.Contains(TypeClass.String) && !found.Contains(TypeClass.Numeric)) return TypeClass.String;
            return TypeClass.Unknown;
        }

        // Tables named after FROM / JOIN / UPDATE / INTO / "," in a FROM list, with their aliases.
        static List<TableRef> CollectTables(List<Node> l)
        {
            var list = new List<TableRef>();
            Collect(l, list);
            return list;
        }

        static readonly HashSet<string> ClauseEnds = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "WHERE", "GROUP", "ORDER", "HAVING", "UNION", "EXCEPT", "INTERSECT", "ON", "SET", "LIMIT", "VALUES",
            "SELECT", "INNER", "LEFT", "RIGHT", "FULL", "CROSS", "OUTER", "JOIN", "WITH", "OPTION", "FOR"
        };

        static void Collect(List<Node> l, List<TableRef> list)
        {
            bool inFrom = false;
            for (int i = 0; i < l.Count; i++)
            {
                var n = l[i];
                if (n.IsGroup) { Collect(n.Kids, list); continue; }
                if (!n.IsSig) continue;
                bool takesTable = n.Is("FROM") || n.Is("JOIN") || n.Is("UPDATE") || n.Is("INTO") || (inFrom && n.IsKind(Tk.Comma));
                if (n.Is("FROM")) inFrom = true;
                else if (n.Tok.Kind == Tk.Word && ClauseEnds.Contains(n.Tok.Text) && !n.Is("JOIN")) inFrom = n.Is("INNER") || n.Is("LEFT") || n.Is("RIGHT") || n.Is("FULL") || n.Is("CROSS") || n.Is("OUTER") ? inFrom : false;
                if (!takesTable) continue;
                int t = NextSig(l, i);
                if (t < 0 || !l[t].IsIdent) continue;
                var parts = Chain(l, t, out int last);
                if (parts.Count == 0) continue;
                var r = new TableRef { Table = parts[parts.Count - 1], Db = parts.Count >= 2 ? parts[parts.Count - 2] : null };
                int a = NextSig(l, last);
                if (a >= 0 && l[a].Is("AS")) a = NextSig(l, a);
                if (a >= 0 && l[a].IsIdent && !(l[a].Tok.Kind == Tk.Word && (ClauseEnds.Contains(l[a].Tok.Text) || Keywords.Contains(l[a].Tok.Text))))
                    r.Alias = l[a].Tok.Value;
                list.Add(r);
            }
        }

        // ---------------------------------------------------------------- DDL

        static readonly Dictionary<string, string> FixedTypes = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
        {
            { "bit", "TINYINT(1)" }, { "tinyint", "TINYINT UNSIGNED" }, { "smallint", "SMALLINT" }, { "int", "INT" },
            { "integer", "INT" }, { "bigint", "BIGINT" }, { "money", "DECIMAL(19,4)" }, { "smallmoney", "DECIMAL(10,4)" },
            { "real", "FLOAT" }, { "datetime", "DATETIME(3)" }, { "smalldatetime", "DATETIME" }, { "date", "DATE" },
            { "text", "LONGTEXT" }, { "ntext", "LONGTEXT" }, { "image", "LONGBLOB" }, { "uniqueidentifier", "CHAR(36)" },
            { "timestamp", "BINARY(8)" }, { "rowversion", "BINARY(8)" }, { "sql_variant", "LONGTEXT" }, { "xml", "LONGTEXT" },
            { "sysname", "VARCHAR(128)" }
        };

        // SQL Server column type -> MariaDB column type.
        public static string MapType(string name, List<string> args)
        {
            string a0 = args.Count > 0 ? args[0].Trim() : null;
            bool max = a0 != null && a0.Equals("max", StringComparison.OrdinalIgnoreCase);
            int.TryParse(a0, out int len);
            switch (name.ToLowerInvariant())
            {
                case "decimal": case "numeric": case "dec":
                    return "DECIMAL(" + (a0 ?? "18") + "," + (args.Count > 1 ? args[1].Trim() : "0") + ")";
                case "float":
                    return a0 != null && len > 0 && len <= 24 ? "FLOAT" : "DOUBLE";
                // The precision is capped at 6, so datetime2(7), and datetime2 with no argument,
                // keep only microseconds, where SQL Server stores 100-nanosecond units.
                // Datetimeoffset also loses its time-zone offset here, because it maps to a plain
                // DATETIME while SQL Server stores the offset with the value.
                case "datetime2": case "datetimeoffset":
                    return "DATETIME(" + Math.Min(a0 == null ? 7 : len, 6) + ")";
                case "time":
                    return "TIME(" + Math.Min(a0 == null ? 7 : len, 6) + ")";
                case "char": case "nchar": case "character":
                    if (a0 == null) len = 1;
                    return len > 255 ? "VARCHAR(" + len + ")" : "CHAR(" + len + ")";
                case "varchar": case "nvarchar": case "national":
                    if (max) return "LONGTEXT";
                    if (a0 == null) len = 1;
                    return len > 2000 ? "TEXT" : "VARCHAR(" + len + ")";
                case "binary":
                    return "BINARY(" + (a0 ?? "1") + ")";
                case "varbinary":
                    if (max) return "LONGBLOB";
                    if (a0 == null) len = 1;
                    return len > 8000 ? "LONGBLOB" : "VARBINARY(" + len + ")";
            }
            // Timestamp and rowversion become a plain BINARY(8) with no value generated by the
            // server. SQL Server fills such a column automatically and changes it on every insert
            // and update of the row.
            if (FixedTypes.TryGetValue(name, out var t)) return t;
            return args.Count > 0 ? name + "(" + string.Join(",", args) + ")" : name;
        }

        static List<string> ArgTexts(Node g) { return Args(g).Select(a => Node.Text(a).Trim()).ToList(); }

        // CREATE TABLE name ( column definitions and constraints ) [ON [PRIMARY]] ...
        void CreateTable(List<Node> l, int tableWord)
        {
            int name = NextSig(l, tableWord);
            Chain(l, name, out int last);
            int g = NextSig(l, last);
            if (g < 0 || !l[g].IsGroup) return;
            var body = l[g];
            var items = SplitItems(body.Kids);
            var extra = new List<string>();
            string identity = null;
            long seed = 1;
            bool identityIsKey = false;
            var newKids = new List<Node>();
            foreach (var item in items)
            {
                int f = FirstSig(item);
                if (f < 0) continue;
                if (newKids.Count > 0) newKids.Add(Node.Raw(", "));
                if (IsConstraintStart(item[f]))
                {
                    var c = Constraint(item);
                    newKids.AddRange(c);
                    var sig = c.Where(x => x.IsSig).ToList();
                    int pk = sig.FindIndex(x => x.Is("PRIMARY") || x.Is("UNIQUE"));
                    if (identity != null && pk >= 0)
                    {
                        var cols = sig.Skip(pk).FirstOrDefault(x => x.IsGroup);
                        if (cols != null)
                        {
                            var firstCol = cols.Kids.FirstOrDefault(x => x.IsSig);
                            if (firstCol != null && firstCol.IsIdent && string.Equals(firstCol.Tok.Value, identity, StringComparison.OrdinalIgnoreCase)) identityIsKey = true;
                        }
                    }
                }
                else
                {
                    var col = ColumnDef(item, out bool isIdentity, out long s, out bool inlineKey, out string reference);
                    newKids.AddRange(col);
                    if (isIdentity) { identity = item[f].Tok.Value; seed = s; identityIsKey = inlineKey; }
                    if (reference != null) extra.Add("FOREIGN KEY (`" + item[f].Tok.Value + "`) " + reference);
                }
            }
            // table constraints may come before the identity column is known
            if (identity != null && !identityIsKey)
            {
                foreach (var item in items)
                {
                    var sig = item.Where(x => x.IsSig).ToList();
                    int pk = sig.FindIndex(x => x.Is("PRIMARY") || x.Is("UNIQUE"));
                    if (pk < 0 || !IsConstraintStart(sig[0])) continue;
                    var cols = sig.Skip(pk).FirstOrDefault(x => x.IsGroup);
                    var firstCol = cols == null ? null : cols.Kids.FirstOrDefault(x => x.IsSig);
                    if (firstCol != null && firstCol.IsIdent && string.Equals(firstCol.Tok.Value, identity, StringComparison.OrdinalIgnoreCase)) identityIsKey = true;
                }
                if (!identityIsKey) extra.Add("KEY (`" + identity + "`)");
            }
            foreach (var e in extra) { newKids.Add(Node.Raw(", ")); newKids.Add(Node.Raw(e)); }
            body.Kids = newKids;
            if (body.Close == null) body.Close = new Token(Tk.RPar, ")");
            // drop what follows the body: ON [PRIMARY], TEXTIMAGE_ON [PRIMARY], WITH (...)
            l.RemoveRange(g + 1, l.Count - g - 1);
            if (identity != null && seed != 1) l.Add(Node.Raw(" AUTO_INCREMENT=" + seed.ToString(CultureInfo.InvariantCulture)));
        }

        static bool IsConstraintStart(Node n)
        {
            return n.Is("CONSTRAINT") || n.Is("PRIMARY") || n.Is("UNIQUE") || n.Is("FOREIGN") || n.Is("CHECK") || n.Is("INDEX") || n.Is("KEY");
        }

        static List<List<Node>> SplitItems(List<Node> kids)
        {
            var items = new List<List<Node>>();
            var cur = new List<Node>();
            foreach (var k in kids)
            {
                if (k.IsKind(Tk.Comma)) { items.Add(cur); cur = new List<Node>(); }
                else cur.Add(k);
            }
            items.Add(cur);
            return items;
        }

        // A table constraint: drops CLUSTERED/NONCLUSTERED, WITH (...), WITH FILLFACTOR = n, ON [filegroup].
        static List<Node> Constraint(List<Node> item)
        {
            var outp = new List<Node>();
            for (int i = 0; i < item.Count; i++)
            {
                var n = item[i];
                if (n.Is("CLUSTERED") || n.Is("NONCLUSTERED")) continue;
                if (n.Is("WITH"))
                {
                    int k = NextSig(item, i);
                    if (k >= 0 && item[k].IsGroup) { i = k; continue; }
                    if (k >= 0 && item[k].Is("FILLFACTOR")) { int eq = NextSig(item, k); int v = eq >= 0 ? NextSig(item, eq) : -1; i = v >= 0 ? v : item.Count; continue; }
                    if (k >= 0 && (item[k].Is("NOCHECK") || item[k].Is("CHECK"))) { i = k; continue; }
                }
                if (n.Is("ON"))
                {
                    int k = NextSig(item, i);
                    if (k >= 0 && !(item[k].Is("DELETE") || item[k].Is("UPDATE"))) { i = k; continue; }
                }
                if (n.Is("NOT"))
                {
                    int k = NextSig(item, i);
                    if (k >= 0 && item[k].Is("FOR")) { int r = NextSig(item, k); i = r >= 0 ? r : k; continue; }   // NOT FOR REPLICATION
                }
                outp.Add(n);
            }
            return outp;
        }

        // A column definition: name, type, then IDENTITY, NULL/NOT NULL, DEFAULT, constraints.
        List<Node> ColumnDef(List<Node> item, out bool isIdentity, out long seed, out bool inlineKey, out string reference)
        {
            isIdentity = false; seed = 1; inlineKey = false; reference = null;
            var outp = new List<Node>();
            int nameIdx = FirstSig(item);
            outp.Add(item[nameIdx]);
            int t = NextSig(item, nameIdx);
            if (t < 0) return outp;
            if (item[t].Is("AS"))
                throw new SqlError(50000, "Computed columns are not supported by this server.");
            string typeName = item[t].Tok.Value;
            int after = t;
            if (item[t].Is("DOUBLE") && NextSig(item, t) >= 0 && item[NextSig(item, t)].Is("PRECISION")) { typeName = "float"; after = NextSig(item, t); }
            else if ((item[t].Is("NATIONAL") || item[t].Is("CHAR") || item[t].Is("CHARACTER")) && NextSig(item, t) >= 0 && (item[NextSig(item, t)].Is("VARYING") || item[NextSig(item, t)].Is("CHARACTER") || item[NextSig(item, t)].Is("CHAR")))
            {
                int k = NextSig(item, t);
                typeName = item[k].Is("VARYING") || (NextSig(item, k) >= 0 && item[NextSig(item, k)].Is("VARYING")) ? "varchar" : "char";
                after = item[k].Is("VARYING") ? k : (NextSig(item, k) >= 0 && item[NextSig(item, k)].Is("VARYING") ? NextSig(item, k) : k);
            }
            var args = new List<string>();
            int g = NextSig(item, after);
            if (g >= 0 && item[g].IsGroup) { args = ArgTexts(item[g]); after = g; }
            outp.Add(Node.Raw(" " + MapType(typeName, args)));
            for (int i = after + 1; i < item.Count; i++)
            {
                var n = item[i];
                if (!n.IsSig) { outp.Add(n); continue; }
                if (n.Is("IDENTITY"))
                {
                    isIdentity = true;
                    int k = NextSig(item, i);
                    if (k >= 0 && item[k].IsGroup)
                    {
                        var a = ArgTexts(item[k]);
                        // Only the seed is read from IDENTITY(seed, increment), and the increment
                        // is dropped. The column then counts up by the server's auto-increment
                        // step, where SQL Server would step by the given increment. For example,
                        // IDENTITY(100, 10) starts at 100 but does not go on 110, 120.
                        if (a.Count > 0) long.TryParse(a[0], NumberStyles.Integer, CultureInfo.InvariantCulture, out seed);
                        i = k;
                    }
                    outp.Add(Node.Raw("AUTO_INCREMENT"));
                    continue;
                }
                if (n.Is("CONSTRAINT")) { int k = NextSig(item, i); if (k >= 0) i = k; continue; }
                // These options are dropped with no effect in the output. A FILESTREAM column in
                // SQL Server keeps its data outside the table, and a ROWGUIDCOL marks the table's
                // row GUID column. Here neither has any meaning.
                if (n.Is("CLUSTERED") || n.Is("NONCLUSTERED") || n.Is("ROWGUIDCOL") || n.Is("SPARSE") || n.Is("FILESTREAM")) continue;
                // The COLLATE clause and its collation name are skipped. The column takes the
                // table's default collation, not the comparison and sorting rules SQL Server would
                // apply to it.
                if (n.Is("COLLATE")) { int k = NextSig(item, i); if (k >= 0) i = k; continue; }
                if (n.Is("NOT"))
                {
                    int k = NextSig(item, i);
                    if (k >= 0 && item[k].Is("FOR")) { int r = NextSig(item, k); i = r >= 0 ? r : k; continue; }
                }
                if (n.Is("PRIMARY") || n.Is("UNIQUE")) inlineKey = true;
                if (n.Is("DEFAULT"))
                {
                    outp.Add(n);
                    int k = NextSig(item, i);
                    if (k < 0) continue;
                    string expr = Node.Text(new[] { item[k] }).Trim();
                    int end = k;
                    if (item[k].IsIdent && k + 1 < item.Count && item[k + 1].IsGroup) { expr = Node.Text(item.GetRange(k, 2)).Trim(); end = k + 1; }
                    outp.Add(Node.Raw(" " + DefaultValue(expr)));
                    i = end;
                    continue;
                }
                if (n.Is("REFERENCES"))
                {
                    // MariaDB ignores an inline REFERENCES: it becomes a table-level FOREIGN KEY
                    int k = i;
                    var refNodes = new List<Node>();
                    for (; k < item.Count; k++) refNodes.Add(item[k]);
                    reference = Node.Text(Constraint(refNodes)).Trim();
                    break;
                }
                outp.Add(n);
            }
            return outp;
        }

        static string DefaultValue(string expr)
        {
            string inner = expr;
            while (inner.StartsWith("(") && inner.EndsWith(")")) inner = inner.Substring(1, inner.Length - 2).Trim();
            string low = inner.ToLowerInvariant().Replace(" ", "");
            if (low == "getdate()" || low == "current_timestamp" || low == "getutcdate()" || low == "sysdatetime()") return "CURRENT_TIMESTAMP(3)";
            if (low == "newid()") return "(UUID())";
            if (inner.StartsWith("'") || inner.StartsWith("N'") || inner.Length > 0 && (char.IsDigit(inner[0]) || inner[0] == '-' || inner[0] == '.')) return inner.StartsWith("N'") ? inner.Substring(1) : inner;
            return "(" + inner + ")";
        }

        // ALTER TABLE t ADD col type ... | ADD CONSTRAINT ... | ALTER COLUMN col type ...
        void AlterTable(List<Node> l, int tableWord)
        {
            int name = NextSig(l, tableWord);
            Chain(l, name, out int last);
            int op = NextSig(l, last);
            if (op < 0) return;
            if (l[op].Is("WITH")) { int k = NextSig(l, op); if (k >= 0 && (l[k].Is("NOCHECK") || l[k].Is("CHECK"))) { l.RemoveRange(op, k - op + 1); op = NextSig(l, op - 1); } }
            if (op < 0) return;
            // ALTER TABLE ... NOCHECK/CHECK CONSTRAINT becomes the no-op DO 0. SQL Server turns
            // checking of the named constraints off or on, but here every constraint keeps the
            // state it had.
            if (l[op].Is("NOCHECK") || l[op].Is("CHECK")) { l.Clear(); l.Add(Node.Raw("DO 0")); return; }
            if (l[op].Is("ALTER"))
            {
                int c = NextSig(l, op);
                if (c >= 0 && l[c].Is("COLUMN"))
                {
                    l[op] = Node.Raw("MODIFY");
                    var item = l.GetRange(NextSig(l, c), l.Count - NextSig(l, c));
                    var col = ColumnDef(item, out _, out _, out _, out _);
                    l.RemoveRange(NextSig(l, c), l.Count - NextSig(l, c));
                    l.AddRange(col);
                }
                return;
            }
            if (l[op].Is("ADD"))
            {
                var items = SplitItems(l.GetRange(op + 1, l.Count - op - 1));
                var clauses = new List<string>();
                foreach (var item in items)
                {
                    int f = FirstSig(item);
                    if (f < 0) continue;
                    if (IsConstraintStart(item[f]))
                    {
                        var sig = item.Where(x => x.IsSig).ToList();
                        int d = sig.FindIndex(x => x.Is("DEFAULT"));
                        int forIdx = sig.FindIndex(x => x.Is("FOR"));
                        if (d >= 0 && forIdx > d && forIdx + 1 < sig.Count)
                        {
                            // ADD CONSTRAINT name DEFAULT value FOR column
                            string value = DefaultValue(Node.Text(sig.GetRange(d + 1, forIdx - d - 1)).Trim());
                            clauses.Add("ALTER COLUMN " + Node.Text(new[] { sig[forIdx + 1] }) + " SET DEFAULT " + value);
                            continue;
                        }
                        clauses.Add("ADD " + Node.Text(Constraint(item)).Trim());
                    }
                    else
                    {
                        var col = ColumnDef(item, out bool ident, out _, out bool key, out string reference);
                        clauses.Add("ADD " + Node.Text(col).Trim());
                        if (ident && !key) clauses.Add("ADD KEY (" + Node.Text(new[] { item[f] }) + ")");
                        if (reference != null) clauses.Add("ADD FOREIGN KEY (" + Node.Text(new[] { item[f] }) + ") " + reference);
                    }
                }
                l.RemoveRange(op, l.Count - op);
                l.Add(Node.Raw(" " + string.Join(", ", clauses)));
            }
        }

        // CREATE [UNIQUE] [CLUSTERED|NONCLUSTERED] INDEX ix ON t (cols) [WITH ...] [ON filegroup]
        static void CreateIndex(List<Node> l, int second)
        {
            bool isIndex = false;
            for (int i = second; i >= 0 && i < l.Count; i = NextSig(l, i))
            {
                if (l[i].Is("INDEX")) { isIndex = true; break; }
                if (!(l[i].Is("UNIQUE") || l[i].Is("CLUSTERED") || l[i].Is("NONCLUSTERED"))) break;
            }
            if (!isIndex) return;
            l.RemoveAll(n => n.Is("CLUSTERED") || n.Is("NONCLUSTERED"));
            int g = l.FindIndex(n => n.IsGroup);
            if (g >= 0) l.RemoveRange(g + 1, l.Count - g - 1);
        }

        // DROP INDEX t.ix -> DROP INDEX ix ON t
        static void DropIndex(List<Node> l, int indexWord)
        {
            int n = NextSig(l, indexWord);
            var parts = Chain(l, n, out int last);
            int on = NextSig(l, last);
            if (parts.Count >= 2 && (on < 0 || !l[on].Is("ON")))
            {
                string ix = parts[parts.Count - 1], table = string.Join(".", parts.Take(parts.Count - 1).Select(p => "`" + p.Replace("`", "``") + "`"));
                l.RemoveRange(n, last - n + 1);
                l.Insert(n, Node.Raw("`" + ix.Replace("`", "``") + "` ON " + table));
            }
        }

    }
}
