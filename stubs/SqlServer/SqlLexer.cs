// Stands in for SQL Server: reads Transact-SQL text into tokens and splits a batch into its
// statements, as SQL Server's parser does before it runs them one by one.
using System;
using System.Collections.Generic;
using System.Text;

namespace SqlServerStandIn
{
    enum Tk { Space, Comment, Word, Quoted, Str, Num, Var, Param, Op, Comma, Dot, LPar, RPar, Semi, Raw }

    sealed class Token
    {
        public Tk Kind;
        public string Text;      // text as written
        public string Value;     // identifier name (Word/Quoted) or string content (Str)

        public Token(Tk kind, string text, string value = null) { Kind = kind; Text = text; Value = value ?? text; }

        public static Token Raw(string text) { return new Token(Tk.Raw, text); }

        public bool IsSignificant { get { return Kind != Tk.Space && Kind != Tk.Comment; } }

        public bool Is(string word)
        {
            return Kind == Tk.Word && string.Equals(Text, word, StringComparison.OrdinalIgnoreCase);
        }

        public bool IsIdent { get { return Kind == Tk.Word || Kind == Tk.Quoted; } }

        public override string ToString() { return Text; }
    }

    static class SqlLexer
    {
        public static List<Token> Lex(string sql)
        {
            var list = new List<Token>();
            int i = 0, n = sql.Length;
            while (i < n)
            {
                char c = sql[i];
                int start = i;
                if (char.IsWhiteSpace(c))
                {
                    while (i < n && char.IsWhiteSpace(sql[i])) i++;
                    list.Add(new Token(Tk.Space, sql.Substring(start, i - start)));
                }
                else if (c == '-' && i + 1 < n && sql[i + 1] == '-')
                {
                    while (i < n && sql[i] != '\n') i++;
                    list.Add(new Token(Tk.Comment, sql.Substring(start, i - start)));
                }
                else if (c == '/' && i + 1 < n && sql[i + 1] == '*')
                {
                    int depth = 0;
                    while (i < n)
                    {
                        if (sql[i] == '/' && i + 1 < n && sql[i + 1] == '*') { depth++; i += 2; }
                        else if (sql[i] == '*' && i + 1 < n && sql[i + 1] == '/') { depth--; i += 2; if (depth == 0) break; }
                        else i++;
                    }
                    list.Add(new Token(Tk.Comment, sql.Substring(start, i - start)));
                }
                else if (c == '[' || c == '"' || c == '`')
                {
                    // Backticks are taken as identifier quotes here, which SQL Server does not
                    // accept. Double quotes always delimit an identifier here, while SQL Server
                    // reads them as a string literal when QUOTED_IDENTIFIER is OFF.
                    char close = c == '[' ? ']' : c;
                    var sb = new StringBuilder();
                    i++;
                    while (i < n)
                    {
                        if (sql[i] == close)
                        {
                            if (i + 1 < n && sql[i + 1] == close) { sb.Append(close); i += 2; continue; }
                            i++;
                            break;
                        }
                        sb.Append(sql[i++]);
                    }
                    list.Add(new Token(Tk.Quoted, sql.Substring(start, i - start), sb.ToString()));
                }
                else if (c == '\'' || ((c == 'N' || c == 'n') && i + 1 < n && sql[i + 1] == '\''))
                {
                    if (c != '\'') i++;
                    i++;
                    var sb = new StringBuilder();
                    // An unclosed string runs to the end of the text without error here, whereas
                    // SQL Server rejects it with an unclosed quotation mark error. Unclosed
                    // bracketed identifiers and block comments above are likewise accepted here,
                    // where SQL Server reports an error.
                    while (i < n)
                    {
                        if (sql[i] == '\'')
                        {
                            if (i + 1 < n && sql[i + 1] == '\'') { sb.Append('\''); i += 2; continue; }
                            i++;
                            break;
                        }
                        sb.Append(sql[i++]);
                    }
                    list.Add(new Token(Tk.Str, sql.Substring(start, i - start), sb.ToString()));
                }
                else if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(sql[i + 1])))
                {
                    if (c == '0' && i + 1 < n && (sql[i + 1] == 'x' || sql[i + 1] == 'X'))
                    {
                        i += 2;
                        while (i < n && Uri.IsHexDigit(sql[i])) i++;
                    }
                    else
                    {
                        while (i < n && (char.IsDigit(sql[i]) || sql[i] == '.')) i++;
                        if (i < n && (sql[i] == 'e' || sql[i] == 'E'))
                        {
                            int j = i + 1;
                            if (j < n && (sql[j] == '+' || sql[j] == '-')) j++;
                            if (j < n && char.IsDigit(sql[j])) { i = j; while (i < n && char.IsDigit(sql[i])) i++; }
                        }
                    }
                    list.Add(new Token(Tk.Num, sql.Substring(start, i - start)));
                }
                else if (c == '@')
                {
                    i++;
                    while (i < n && (char.IsLetterOrDigit(sql[i]) || sql[i] == '_' || sql[i] == '@' || sql[i] == '#' || sql[i] == '$')) i++;
                    list.Add(new Token(Tk.Var, sql.Substring(start, i - start)));
                }
                else if (char.IsLetter(c) || c == '_' || c == '#')
                {
                    while (i < n && (char.IsLetterOrDigit(sql[i]) || sql[i] == '_' || sql[i] == '#' || sql[i] == '$' || sql[i] == '@')) i++;
                    list.Add(new Token(Tk.Word, sql.Substring(start, i - start)));
                }
                else
                {
                    i++;
                    switch (c)
                    {
                        case '?': list.Add(new Token(Tk.Param, "?")); break;
                        case ',': list.Add(new Token(Tk.Comma, ",")); break;
                        case '.': list.Add(new Token(Tk.Dot, ".")); break;
                        case '(': list.Add(new Token(Tk.LPar, "(")); break;
                        case ')': list.Add(new Token(Tk.RPar, ")")); break;
                        case ';': list.Add(new Token(Tk.Semi, ";")); break;
                        default:
                            if (i < n && ((c == '<' && (sql[i] == '>' || sql[i] == '=')) || (c == '>' && sql[i] == '=')
                                || (c == '!' && (sql[i] == '=' || sql[i] == '<' || sql[i] == '>'))))
                                i++;
                            list.Add(new Token(Tk.Op, sql.Substring(start, i - start)));
                            break;
                    }
                }
            }
            return list;
        }

        static readonly HashSet<string> SetOptions = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "FMTONLY", "NO_BROWSETABLE", "NOCOUNT", "XACT_ABORT", "ANSI_NULLS", "ANSI_PADDING", "ANSI_WARNINGS",
            "ANSI_NULL_DFLT_ON", "ANSI_NULL_DFLT_OFF", "ANSI_DEFAULTS", "QUOTED_IDENTIFIER", "ARITHABORT",
            "ARITHIGNORE", "CONCAT_NULL_YIELDS_NULL", "NUMERIC_ROUNDABORT", "CURSOR_CLOSE_ON_COMMIT",
            "IMPLICIT_TRANSACTIONS", "TRANSACTION", "DATEFORMAT", "DATEFIRST", "LANGUAGE", "TEXTSIZE",
            "ROWCOUNT", "LOCK_TIMEOUT", "DEADLOCK_PRIORITY", "IDENTITY_INSERT", "STATISTICS", "SHOWPLAN_ALL",
            "SHOWPLAN_TEXT", "SHOWPLAN_XML", "NOEXEC", "PARSEONLY", "QUERY_GOVERNOR_COST_LIMIT", "CONTEXT_INFO",
            "FORCEPLAN", "REMOTE_PROC_TRANSACTIONS", "OFFSETS"
        };

        static readonly HashSet<string> StatementStarts = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "DROP", "ALTER", "TRUNCATE", "USE", "BACKUP",
            "RESTORE", "DECLARE", "EXEC", "EXECUTE", "PRINT", "BEGIN", "COMMIT", "ROLLBACK", "SAVE", "SET",
            "GRANT", "REVOKE", "DENY"
        };

        static Token NextSig(List<Token> t, int i)
        {
            for (int k = i + 1; k < t.Count; k++) if (t[k].IsSignificant) return t[k];
            return null;
        }

        // Splits a batch at ';' and where a new statement starts without one, as Transact-SQL
        // allows ("BEGIN TRANSACTION INSERT ...", "SELECT ... SET FMTONLY OFF").
        public static List<List<Token>> Split(List<Token> tokens)
        {
            var result = new List<List<Token>>();
            var cur = new List<Token>();
            int depth = 0;
            Token first = null, prev = null;
            bool insertHasSource = false;

            Action flush = () =>
            {
                if (first != null) result.Add(cur);
                cur = new List<Token>();
                first = null; prev = null; insertHasSource = false;
            };

            for (int i = 0; i < tokens.Count; i++)
            {
                var t = tokens[i];
                if (t.Kind == Tk.LPar) depth++;
                else if (t.Kind == Tk.RPar) depth = Math.Max(0, depth - 1);
                if (depth == 0 && t.Kind == Tk.Semi) { flush(); continue; }
                if (!t.IsSignificant) { cur.Add(t); continue; }

                // Whether a keyword begins a new statement is guessed from fixed word lists and
                // neighbouring tokens, unlike SQL Server, which parses the batch with its full
                // grammar. Splits here can therefore differ from SQL Server's where a statement
                // falls outside these checks.
                if (depth == 0 && first != null && t.Kind == Tk.Word && StatementStarts.Contains(t.Text) && StartsNew(t, prev, first, tokens, i, insertHasSource))
                    flush();

                if (depth == 0 && first != null && first.Is("INSERT") && (t.Is("SELECT") || t.Is("VALUES") || t.Is("EXEC") || t.Is("EXECUTE")))
                    insertHasSource = true;
                cur.Add(t);
                if (first == null) first = t;
                prev = t;
            }
            flush();
            return result;
        }

        static bool StartsNew(Token t, Token prev, Token first, List<Token> tokens, int i, bool insertHasSource)
        {
            string p = prev == null ? "" : prev.Kind == Tk.Word ? prev.Text.ToUpperInvariant() : prev.Text;
            string w = t.Text.ToUpperInvariant();
            string f = first.Text.ToUpperInvariant();
            switch (w)
            {
                case "SELECT":
                    if (p == "UNION" || p == "ALL" || p == "EXCEPT" || p == "INTERSECT" || p == "AS" || p == "FOR" || p == "DISTINCT") return false;
                    if (f == "INSERT" && !insertHasSource) return false;
                    if (f == "CREATE" || f == "ALTER" || f == "GRANT" || f == "REVOKE" || f == "DENY") return false;
                    return true;
                case "INSERT":
                case "UPDATE":
                case "DELETE":
                    if (p == "ON" || p == "FOR" || p == "OF" || p == "," || p == "GRANT" || p == "REVOKE" || p == "DENY" || p == "AFTER") return false;
                    if (f == "GRANT" || f == "REVOKE" || f == "DENY") return false;
                    return true;
                case "SET":
                    {
                        if (f != "UPDATE") return true;
                        var next = NextSig(tokens, i);
                        if (next == null || next.Kind != Tk.Word || !SetOptions.Contains(next.Text)) return false;
                        int k = tokens.IndexOf(next, i);
                        var after = NextSig(tokens, k);
                        return after == null || after.Text != "=";
                    }
                case "DROP":
                case "ALTER":
                    return f != "ALTER";
                case "BEGIN":
                    {
                        var next = NextSig(tokens, i);
                        return next != null && (next.Is("TRAN") || next.Is("TRANSACTION") || next.Is("DISTRIBUTED"));
                    }
                case "CREATE":
                case "TRUNCATE":
                case "USE":
                case "BACKUP":
                case "RESTORE":
                case "DECLARE":
                case "EXEC":
                case "EXECUTE":
                case "PRINT":
                case "COMMIT":
                case "ROLLBACK":
                case "SAVE":
                    if (f == "INSERT" && (w == "EXEC" || w == "EXECUTE") && !insertHasSource) return false;
                    return true;
                default:
                    return f != "GRANT" && f != "REVOKE" && f != "DENY";
            }
        }
    }
}
