// Stands in for SQL Server's T-SQL dialect: turns the T-SQL the project sends (and its CREATE TABLE
// scripts) into PostgreSQL text. Unquoted names are left for PostgreSQL to fold to lower case;
// [bracketed] names become plain names (or lower-case quoted ones where PostgreSQL reserves the word).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace SqlServerStandIn
{
    enum TokenKind { Id, QId, Str, Num, Var, Op, Raw }

    class Tok
    {
        public TokenKind Kind; public string Text; public bool SpaceBefore;
        public Tok(TokenKind k, string t, bool sp) { Kind = k; Text = t; SpaceBefore = sp; }
        public bool Is(string s) => (Kind == TokenKind.Id || Kind == TokenKind.Op) && string.Equals(Text, s, StringComparison.OrdinalIgnoreCase);
        public string Name => Kind == TokenKind.Id || Kind == TokenKind.QId ? Text : null;
    }

    /// <summary>A translated statement: PostgreSQL text with @p0.. placeholders for the T-SQL @names in Params.</summary>
    class PgStatement
    {
        public string Sql;
        public List<string> Params = new List<string>();
        public Dictionary<string, string> Spelling = new Dictionary<string, string>();
    }

    static class TSql
    {
        static readonly HashSet<string> Reserved = new HashSet<string>(("all analyse analyze and any array as asc asymmetric both case cast check collate column " +
            "constraint create current_catalog current_date current_role current_time current_timestamp current_user default deferrable desc " +
            "distinct do else end except false fetch for foreign from grant group having in initially intersect into lateral leading limit " +
            "localtime localtimestamp not null offset on only or order placing primary references returning select session_user some " +
            "symmetric table then to trailing true union unique user using variadic when where window with").Split(' '));

        public static List<Tok> Tokenize(string s)
        {
            var r = new List<Tok>();
            int i = 0; bool sp = false;
            while (i < s.Length)
            {
                char c = s[i];
                if (char.IsWhiteSpace(c)) { sp = true; i++; continue; }
                if (c == '-' && At(s, i + 1) == '-') { while (i < s.Length && s[i] != '\n' && s[i] != '\r') i++; sp = true; continue; }
                if (c == '/' && At(s, i + 1) == '*') { int e = s.IndexOf("*/", i + 2, StringComparison.Ordinal); i = e < 0 ? s.Length : e + 2; sp = true; continue; }
                int st = i;
                if ((c == 'N' || c == 'n') && At(s, i + 1) == '\'') { i++; c = '\''; st = i; }
                if (c == '\'')
                {
                    i++;
                    while (i < s.Length) { if (s[i] == '\'') { if (At(s, i + 1) == '\'') i += 2; else break; } else i++; }
                    i++; r.Add(new Tok(TokenKind.Str, s.Substring(st, Math.Min(i, s.Length) - st), sp));
                }
                else if (c == '[' || c == '"')
                {
                    char close = c == '[' ? ']' : '"';
                    var sb = new StringBuilder(); i++;
                    while (i < s.Length) { if (s[i] == close) { if (At(s, i + 1) == close) { sb.Append(close); i += 2; } else break; } else sb.Append(s[i++]); }
                    i++; r.Add(new Tok(TokenKind.QId, sb.ToString(), sp));
                }
                else if (c == '$' && Regex.Match(s.Substring(i), @"^\$[A-Za-z_]*\$") is Match dm && dm.Success)
                {
                    int e = s.IndexOf(dm.Value, i + dm.Length, StringComparison.Ordinal);
                    i = e < 0 ? s.Length : e + dm.Length; r.Add(new Tok(TokenKind.Str, s.Substring(st, i - st), sp));
                }
                else if (c == '0' && (At(s, i + 1) == 'x' || At(s, i + 1) == 'X'))
                {
                    i += 2; while (i < s.Length && Uri.IsHexDigit(s[i])) i++;
                    r.Add(new Tok(TokenKind.Raw, "'\\x" + s.Substring(st + 2, i - st - 2) + "'::bytea", sp));
                }
                else if (char.IsDigit(c) || (c == '.' && char.IsDigit(At(s, i + 1))))
                {
                    while (i < s.Length && (char.IsDigit(s[i]) || s[i] == '.')) i++;
                    if (i < s.Length && (s[i] == 'e' || s[i] == 'E') && (char.IsDigit(At(s, i + 1)) || ((At(s, i + 1) == '-' || At(s, i + 1) == '+') && char.IsDigit(At(s, i + 2))))) { i += 2; while (i < s.Length && char.IsDigit(s[i])) i++; }
                    r.Add(new Tok(TokenKind.Num, s.Substring(st, i - st), sp));
                }
                else if (char.IsLetter(c) || c == '_' || c == '@' || c == '#')
                {
                    i++;
                    while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '@' || s[i] == '#' || s[i] == '$')) i++;
                    r.Add(new Tok(c == '@' ? TokenKind.Var : TokenKind.Id, s.Substring(st, i - st), sp));
                }
                else
                {
                    string two = i + 1 < s.Length ? s.Substring(i, 2) : "";
                    int n = two == "<=" || two == ">=" || two == "<>" || two == "!=" || two == "||" || two == "::" ? 2 : 1;
                    r.Add(new Tok(TokenKind.Op, s.Substring(i, n), sp)); i += n;
                }
                sp = false;
            }
            return r;
        }

        static char At(string s, int i) => i < s.Length ? s[i] : '\0';

        /// <summary>Splits a batch into GO batches, then into statements (by ';' or by a new statement keyword at top level).
        /// IF (condition) keeps the one statement after it.</summary>
        public static List<List<Tok>> Split(string text)
        {
            var res = new List<List<Tok>>();
            foreach (var part in Regex.Split(text, @"^[ \t]*GO[ \t]*(?:--[^\n]*)?\r?$", RegexOptions.Multiline | RegexOptions.IgnoreCase))
            {
                var toks = Tokenize(part);
                var cur = new List<Tok>(); int depth = 0, body = 0;
                for (int i = 0; i < toks.Count; i++)
                {
                    var t = toks[i];
                    if (t.Is("(")) depth++;
                    if (t.Is(")")) depth--;
                    if (depth == 0 && t.Is(";")) { if (cur.Count > 0) res.Add(cur); cur = new List<Tok>(); body = 0; continue; }
                    if (depth == 0 && t.Kind == TokenKind.Id && cur.Count > 0 && StartsNew(t.Text.ToUpperInvariant(), cur[body], toks[i - 1]))
                    {
                        if (Upper(cur[0]) == "IF" && body == 0) body = cur.Count;
                        else { res.Add(cur); cur = new List<Tok>(); body = 0; }
                    }
                    cur.Add(t);
                }
                if (cur.Count > 0) res.Add(cur);
            }
            return res;
        }

        static bool StartsNew(string kw, Tok head, Tok prev)
        {
            string first = head.Kind == TokenKind.Id ? head.Text.ToUpperInvariant() : "";
            if (prev.Is("ON") || prev.Is("FOR")) return false;
            switch (kw)
            {
                case "INSERT": case "DELETE": case "CREATE": case "EXEC": case "EXECUTE": case "USE": case "TRUNCATE": case "PRINT": case "DECLARE": case "UPDATE":
                    return true;
                case "DROP": case "ALTER":
                    return first != "ALTER";
                case "SELECT":
                    return !(prev.Is("UNION") || prev.Is("ALL") || prev.Is("EXCEPT") || prev.Is("INTERSECT") || prev.Is("AS"))
                        && first != "INSERT" && first != "CREATE" && first != "ALTER";
                case "SET":
                    return first != "UPDATE" && first != "ALTER";
                default: return false;
            }
        }

        public static string Upper(Tok t) => t.Kind == TokenKind.Id ? t.Text.ToUpperInvariant() : "";

        public static string Render(IEnumerable<Tok> toks)
        {
            var sb = new StringBuilder();
            foreach (var t in toks)
            {
                if (t.SpaceBefore && sb.Length > 0) sb.Append(' ');
                if (t.Kind == TokenKind.QId)
                    sb.Append(Regex.IsMatch(t.Text, "^[A-Za-z_][A-Za-z0-9_]*$") && !Reserved.Contains(t.Text.ToLowerInvariant()) ? t.Text : "\"" + t.Text.ToLowerInvariant().Replace("\"", "\"\"") + "\"");
                else sb.Append(t.Text);
            }
            return sb.ToString();
        }

        /// <summary>Translates one T-SQL statement (not USE/SET/EXEC) into PostgreSQL.</summary>
        public static PgStatement Translate(List<Tok> toks, Action<string, string> names)
        {
            var st = new PgStatement();
            foreach (var t in toks) if (t.Name != null && !st.Spelling.ContainsKey(t.Text.ToLowerInvariant())) st.Spelling[t.Text.ToLowerInvariant()] = t.Text;
            toks = new List<Tok>(toks);
            if (Upper(toks[0]) == "IF")
            {
                // IF [NOT] EXISTS (query) statement: a DO block with the statement translated as usual.
                int close = Match(toks, toks.FindIndex(x => x.Is("(")));
                string body = "IF " + Render(X(toks.GetRange(1, close), st)) + " THEN " + Translate(toks.GetRange(close + 1, toks.Count - close - 1), names).Sql + "; END IF;";
                string tag = "$$";
                for (int n = 0; body.Contains(tag); n++) tag = "$if" + n + "$";
                st.Sql = "DO " + tag + " BEGIN " + body + " END " + tag;
                return st;
            }
            if (Upper(toks[0]) == "DELETE" && toks.Count > 1 && Upper(toks[1]) != "FROM") toks.Insert(1, new Tok(TokenKind.Id, "FROM", true));
            if ((Upper(toks[0]) == "CREATE" || Upper(toks[0]) == "ALTER") && toks.Count > 2 && Upper(toks[1]) == "TABLE") Ddl(toks, names);
            st.Sql = Render(X(toks, st));
            return st;
        }

        /// <summary>Maps column types in CREATE TABLE / ALTER TABLE ADD, and records each name's spelling.</summary>
        static void Ddl(List<Tok> t, Action<string, string> names)
        {
            int open = t.FindIndex(x => x.Is("("));
            if (Upper(t[0]) == "CREATE" && open > 0)
            {
                names(t[open - 1].Text.ToLowerInvariant(), t[open - 1].Text);
                int end = Match(t, open);
                int start = open + 1;
                for (int i = open + 1; i <= end; i++)
                {
                    if (i == end || t[i].Is(","))
                    {
                        if (start < i) { int d = Column(t, start, names); i += d; end += d; }
                        start = i + 1;
                    }
                    else if (t[i].Is("(")) i = Match(t, i) - 1;
                }
            }
            else
            {
                for (int i = 3; i < t.Count - 1; i++)
                    if ((Upper(t[i]) == "ADD" || (Upper(t[i]) == "COLUMN" && Upper(t[i - 1]) == "ALTER")) && t[i + 1].Name != null && Upper(t[i + 1]) != "CONSTRAINT")
                    { Column(t, i + 1, names); break; }
            }
        }

        static readonly HashSet<string> NotColumns = new HashSet<string> { "CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK", "INDEX" };

        /// <summary>Replaces the type after the column name at t[at]; returns the change in token count.</summary>
        static int Column(List<Tok> t, int at, Action<string, string> names)
        {
            if (t[at].Name == null || NotColumns.Contains(Upper(t[at])) || at + 1 >= t.Count || t[at + 1].Name == null) return 0;
            names(t[at].Text.ToLowerInvariant(), t[at].Text);
            int n = 1; var args = new List<string>();
            if (at + 2 < t.Count && t[at + 2].Is("("))
            {
                int e = Match(t, at + 2);
                args = t.GetRange(at + 3, e - at - 3).Where(x => !x.Is(",")).Select(x => x.Text).ToList();
                n = e - at;
            }
            string pg = MapType(t[at + 1].Text, args);
            t.RemoveRange(at + 1, n);
            t.Insert(at + 1, new Tok(TokenKind.Raw, pg, true));
            return 1 - n;
        }

        public static string MapType(string name, List<string> args)
        {
            string a = args.Count > 0 ? "(" + string.Join(",", args) + ")" : "";
            bool max = args.Count > 0 && args[0].Equals("max", StringComparison.OrdinalIgnoreCase);
            switch (name.ToLowerInvariant())
            {
                // tinyint becomes smallint, so values below 0 or above 255 are stored here,
                // whereas SQL Server rejects them as out of range for tinyint.
                case "tinyint": return "smallint";
                case "bit": return "boolean";
                case "decimal": case "numeric": return "numeric" + (args.Count > 0 ? a : "(18,0)");
                case "money": return "numeric(19,4)";
                case "smallmoney": return "numeric(10,4)";
                // Any float, including float(24) or less, becomes double precision, whereas SQL
                // Server stores float(1) through float(24) as 4-byte real.
                case "float": return "double precision";
                // All three keep milliseconds. Here smalldatetime keeps seconds, which SQL Server
                // rounds to the minute, and datetime2 drops the 100-nanosecond digits that SQL
                // Server keeps by default.
                case "datetime": case "datetime2": case "smalldatetime": return "timestamp(3)";
                // PostgreSQL timestamptz stores an instant without its offset, so the offset that
                // SQL Server keeps in datetimeoffset is not returned.
                case "datetimeoffset": return "timestamptz";
                case "time": return "time";
                case "char": case "nchar": return max ? "text" : "char" + a;
                // A varchar or nvarchar with no length becomes an unbounded varchar here, whereas
                // SQL Server gives it length 1 in a declaration and 30 in CAST or CONVERT.
                case "varchar": case "nvarchar": return max ? "text" : "varchar" + a;
                case "text": case "ntext": case "xml": case "sql_variant": return "text";
                // timestamp and rowversion become a plain bytea column that nothing fills in,
                // unlike SQL Server, which sets a new value on every insert and update.
                case "binary": case "varbinary": case "image": case "timestamp": case "rowversion": return "bytea";
                case "uniqueidentifier": return "uuid";
                case "sysname": return "varchar(128)";
                default: return name + a;
            }
        }

        public static int Match(List<Tok> t, int open)
        {
            int d = 0;
            for (int i = open; i < t.Count; i++) { if (t[i].Is("(")) d++; else if (t[i].Is(")") && --d == 0) return i; }
            throw new FormatException("Incorrect syntax: missing ')'.");
        }

        /// <summary>Comma-separated arguments of the group opened at t[open] (closed at t[close]).</summary>
        static List<List<Tok>> Args(List<Tok> t, int open, int close)
        {
            var r = new List<List<Tok>> { new List<Tok>() };
            for (int i = open + 1; i < close; i++)
            {
                if (t[i].Is(",")) { r.Add(new List<Tok>()); continue; }
                if (t[i].Is("(")) { int e = Match(t, i); r[r.Count - 1].AddRange(t.GetRange(i, e - i + 1)); i = e; continue; }
                r[r.Count - 1].Add(t[i]);
            }
            return r;
        }

        static Tok Raw(string s, bool sp = true) => new Tok(TokenKind.Raw, s, sp);

        /// <summary>The rewriting pass over one level of tokens (groups in parentheses recurse).</summary>
        static List<Tok> X(List<Tok> t, PgStatement st)
        {
            var o = new List<Tok>(); string limit = null;
            for (int i = 0; i < t.Count; i++)
            {
                var k = t[i];
                if (k.Is("("))
                {
                    int j = Match(t, i);
                    var inner = t.GetRange(i + 1, j - i - 1);
                    if (inner.Count == 1 && inner[0].Is("NOLOCK")) { i = j; continue; }
                    if (o.Count > 0 && (o[o.Count - 1].Is("KEY") || o[o.Count - 1].Is("UNIQUE"))) inner = inner.Where(x => !x.Is("ASC") && !x.Is("DESC")).ToList();
                    o.Add(k); o.AddRange(X(inner, st)); o.Add(t[j]); i = j; continue;
                }
                if (k.Kind == TokenKind.Var)
                {
                    string u0 = k.Text.ToUpperInvariant();
                    if (u0 == "@@IDENTITY") { o.Add(Raw("lastval()", k.SpaceBefore)); continue; }
                    if (u0.StartsWith("@@")) { o.Add(k); continue; }
                    string p = k.Text.ToLowerInvariant();
                    int n = st.Params.IndexOf(p);
                    if (n < 0) { n = st.Params.Count; st.Params.Add(p); }
                    o.Add(Raw("@p" + n, k.SpaceBefore)); continue;
                }
                if (k.Kind != TokenKind.Id) { o.Add(k); continue; }
                string u = k.Text.ToUpperInvariant();
                bool call = i + 1 < t.Count && t[i + 1].Is("(");
                if (u == "TOP" && o.Count > 0 && (o[o.Count - 1].Is("SELECT") || o[o.Count - 1].Is("DISTINCT")))
                {
                    if (call) { int j = Match(t, i + 1); limit = Render(X(t.GetRange(i + 2, j - i - 2), st)); i = j; }
                    else { limit = t[i + 1].Text; i++; }
                    // PERCENT is skipped, so TOP (10) PERCENT yields LIMIT 10 rows, unlike SQL
                    // Server, which returns ten percent of the rows.
                    if (i + 1 < t.Count && t[i + 1].Is("PERCENT")) i++;
                    continue;
                }
                if (u == "CLUSTERED" || u == "NONCLUSTERED") continue;
                if (u == "TEXTIMAGE_ON") { i++; continue; }
                if (u == "ON" && i + 1 < t.Count && t[i + 1].Name != null && t[i + 1].Text.Equals("PRIMARY", StringComparison.OrdinalIgnoreCase)
                    && !(i + 2 < t.Count && t[i + 2].Is("KEY"))) { i++; continue; }
                if (u == "WITH" && call)
                {
                    int j = Match(t, i + 1);
                    if (t.Skip(i + 2).Take(j - i - 2).Any(x => x.Is("=") || x.Is("NOLOCK"))) { i = j; continue; }
                }
                if (u == "IDENTITY")
                {
                    // Seed and increment are dropped, so the column starts at 1 and steps by 1. BY
                    // DEFAULT also accepts explicit inserted values, which SQL Server refuses
                    // unless IDENTITY_INSERT is ON.
                    o.Add(Raw("GENERATED BY DEFAULT AS IDENTITY", k.SpaceBefore));
                    if (call) i = Match(t, i + 1);
                    continue;
                }
                if (!call || (i > 0 && t[i - 1].Is("."))) { o.Add(k); continue; }
                int close = Match(t, i + 1);
                var a = Args(t, i + 1, close);
                string rep = null;
                switch (u)
                {
                    // LOCALTIMESTAMP is the transaction start time in PostgreSQL, so every call
                    // inside one transaction returns the same value, unlike GETDATE. SYSDATETIME
                    // also drops from seven fractional digits to three.
                    case "GETDATE": case "SYSDATETIME": rep = "LOCALTIMESTAMP(3)"; break;
                    case "GETUTCDATE": rep = "(now() AT TIME ZONE 'utc')"; break;
                    // lastval() gives the last value that any sequence produced in the session,
                    // including ones bumped by triggers. It raises an error before any has been
                    // produced, where SCOPE_IDENTITY returns NULL.
                    case "SCOPE_IDENTITY": rep = "lastval()"; break;
                    // coalesce takes its result type from all of its arguments, whereas SQL
                    // Server's ISNULL uses the first argument's type and truncates a longer
                    // replacement to fit.
                    case "ISNULL": rep = "coalesce(" + string.Join(", ", a.Select(x => Render(X(x, st)))) + ")"; break;
                    case "LEN": rep = "length(rtrim(" + Render(X(a[0], st)) + "))"; break;
                    case "COUNT": rep = "CAST(count(" + Render(X(a[0], st)) + ") AS int)"; break;
                    case "SUM": rep = "public.tsql_sum(" + Render(X(a[0], st)) + ")"; break;
                    case "CAST":
                        {
                            var inner = t.GetRange(i + 2, close - i - 2);
                            int asAt = inner.FindLastIndex(x => x.Is("AS"));
                            rep = "CAST(" + Render(X(inner.GetRange(0, asAt), st)) + " AS " + TypeOf(inner.GetRange(asAt + 1, inner.Count - asAt - 1)) + ")";
                            break;
                        }
                    case "CONVERT":
                        {
                            string type = TypeOf(a[0]); string e = Render(X(a[1], st));
                            if (a.Count > 2)
                            {
                                string len = a[0].Count > 1 && a[0][1].Is("(") ? a[0][2].Text : null;
                                rep = "public.tsql_conv(" + e + ", " + Render(X(a[2], st)) + ")";
                                // With a style, char and nchar targets come back as varchar, so
                                // CONVERT(char(10), x, style) is not padded with spaces the way
                                // SQL Server pads it.
                                if (type.StartsWith("char") || type.StartsWith("varchar")) rep = "CAST(" + rep + " AS varchar" + (len != null && !len.Equals("max", StringComparison.OrdinalIgnoreCase) ? "(" + len + ")" : "") + ")";
                                else rep = "CAST(" + rep + " AS " + type + ")";
                            }
                            else rep = "CAST(" + e + " AS " + type + ")";
                            break;
                        }
                    case "DATEADD": case "DATEDIFF":
                        rep = "public." + u.ToLowerInvariant() + "('" + a[0][0].Text.ToLowerInvariant() + "', " + Render(X(a[1], st)) + ", " + Render(X(a[2], st)) + ")"; break;
                    case "DATEPART":
                        rep = "CAST(date_part('" + DatePart(a[0][0].Text) + "', " + Render(X(a[1], st)) + ") AS int)"; break;
                    case "YEAR": case "MONTH": case "DAY":
                        rep = "CAST(date_part('" + u.ToLowerInvariant() + "', " + Render(X(a[0], st)) + ") AS int)"; break;
                }
                if (rep == null) { o.Add(k); continue; }
                o.Add(Raw(rep, k.SpaceBefore)); i = close;
            }
            if (limit != null) { o.Add(Raw("LIMIT")); o.Add(Raw(limit)); }
            return o;
        }

        static string DatePart(string p)
        {
            switch (p.ToLowerInvariant())
            {
                case "yy": case "yyyy": return "year";
                case "mm": case "m": return "month";
                case "dd": case "d": return "day";
                case "hh": return "hour";
                case "mi": case "n": return "minute";
                case "ss": case "s": return "second";
                // PostgreSQL's dow counts Sunday as 0 through Saturday as 6, so results are one
                // lower than SQL Server's weekday under the default us_english DATEFIRST of 7.
                case "dw": case "weekday": return "dow";
                default: return p.ToLowerInvariant();
            }
        }

        static string TypeOf(List<Tok> t)
        {
            var args = t.Count > 1 && t[1].Is("(") ? t.Skip(2).Take(t.Count - 3).Where(x => !x.Is(",")).Select(x => x.Text).ToList() : new List<string>();
            return MapType(t[0].Text, args);
        }
    }
}
