// Stands in for SQL Server's database engine: each catalog is a PostgreSQL database (made on first use,
// tables in schema dbo), each T-SQL statement runs there through Npgsql, a stored procedure is the
// PostgreSQL function of the same name.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Npgsql;
using NpgsqlTypes;

namespace SqlServerStandIn
{
    /// <summary>
    /// Serves one client session: Open binds a catalog's PostgreSQL connection, Batch splits T-SQL
    /// into statements, and Statement handles USE, CREATE DATABASE, EXEC and ignored commands
    /// itself, translating the rest and running them through Exec and Query. Results and errors are
    /// written through the TokenWriter. Names maps, per database, names as PostgreSQL returns them
    /// to the spellings kept in public.tds_names, so result columns keep their T-SQL spelling.
    /// Ensure fills that map once per catalog under CreateLock. Open must run before Batch or
    /// Procedure.
    /// </summary>
    class Session : IDisposable
    {
        NpgsqlConnection pg;
        string loginDb;
        public string Database;
        public readonly List<string> Errors = new List<string>();
        static readonly bool Trace = Environment.GetEnvironmentVariable("TDS_TRACE") == "1";
        static readonly object CreateLock = new object();
        static readonly ConcurrentDictionary<string, ConcurrentDictionary<string, string>> Names = new ConcurrentDictionary<string, ConcurrentDictionary<string, string>>();

        static string ConnString(string db) => new NpgsqlConnectionStringBuilder
        {
            Host = Environment.GetEnvironmentVariable("PGHOST") ?? "127.0.0.1",
            Port = int.Parse(Environment.GetEnvironmentVariable("PGPORT") ?? "5432"),
            Username = Environment.GetEnvironmentVariable("PGUSER") ?? "postgres",
            Password = Environment.GetEnvironmentVariable("PGPASSWORD") ?? "postgres",
            Database = db,
            Enlist = false,
            Timezone = TimeZoneInfo.Local.Id.Contains("/") ? TimeZoneInfo.Local.Id : null,
        }.ToString();

        /// <summary>Opens (creating on first use) the PostgreSQL database for a SQL Server catalog.</summary>
        public void Open(string catalog, bool login = false)
        {
            string db = Ensure(catalog);
            var conn = new NpgsqlConnection(ConnString(db) + ";Pooling=false"); // SqlClient pools; idle PostgreSQL backends would pile up
            conn.Open();
            var map = new ConcurrentDictionary<string, string>();
            using (var r = new NpgsqlCommand("SELECT lname, name FROM public.tds_names", conn).ExecuteReader())
                while (r.Read()) map[r.GetString(0)] = r.GetString(1);
            Names[db] = map;
            pg?.Dispose();
            pg = conn;
            Database = catalog;
            if (login) loginDb = catalog;
        }

        /// <summary>The first time this process meets a catalog: makes its database if missing, then schema dbo and the helpers.</summary>
        static string Ensure(string catalog)
        {
            string db = catalog.ToLowerInvariant();
            lock (CreateLock)
            {
                if (Names.ContainsKey(db)) return db;
                using (var c = new NpgsqlConnection(ConnString("postgres") + ";Pooling=false"))
                {
                    c.Open();
                    var exists = new NpgsqlCommand("SELECT 1 FROM pg_database WHERE datname = @n", c);
                    exists.Parameters.AddWithValue("n", db);
                    if (exists.ExecuteScalar() == null)
                        new NpgsqlCommand("CREATE DATABASE \"" + db.Replace("\"", "\"\"") + "\" ENCODING 'UTF8' TEMPLATE template0 LC_COLLATE 'C.UTF-8' LC_CTYPE 'C.UTF-8'", c).ExecuteNonQuery();
                }
                using (var c = new NpgsqlConnection(ConnString(db) + ";Pooling=false"))
                {
                    c.Open();
                    new NpgsqlCommand(Init.Replace("$DB$", "\"" + db.Replace("\"", "\"\"") + "\""), c).ExecuteNonQuery();
                }
                Names[db] = new ConcurrentDictionary<string, string>();
            }
            return db;
        }

        /// <summary>A pooled connection handed to a new user: back to the login's catalog.</summary>
        public void Reset()
        {
            if (loginDb != null && Database != loginDb) Open(loginDb);
        }

        public void Dispose() => pg?.Dispose();

        const string Init = @"
CREATE SCHEMA IF NOT EXISTS dbo;
ALTER DATABASE $DB$ SET search_path = dbo, public;
CREATE TABLE IF NOT EXISTS public.tds_names (lname text PRIMARY KEY, name text NOT NULL);
UPDATE pg_cast SET castcontext = 'i' WHERE castsource = 'int4'::regtype AND casttarget = 'bool'::regtype;
DO $$ BEGIN CREATE OPERATOR public.+ (LEFTARG = text, RIGHTARG = text, FUNCTION = textcat); EXCEPTION WHEN duplicate_function THEN NULL; END $$;
CREATE OR REPLACE FUNCTION public.tsql_datetime(text) RETURNS timestamp LANGUAGE sql STABLE AS $$
  SELECT CASE WHEN $1 ~ '^\s*\d{1,2}:\d\d' THEN date '1900-01-01' + $1::time ELSE timestamp_in(textout($1), 0, -1) END $$;
DO $$ BEGIN CREATE CAST (text AS timestamp) WITH FUNCTION public.tsql_datetime(text) AS ASSIGNMENT; EXCEPTION WHEN duplicate_object THEN NULL; END $$;
DO $$ BEGIN CREATE CAST (varchar AS timestamp) WITH FUNCTION public.tsql_datetime(text) AS ASSIGNMENT; EXCEPTION WHEN duplicate_object THEN NULL; END $$;
CREATE OR REPLACE FUNCTION public.tsql_conv(timestamp, int) RETURNS text LANGUAGE sql IMMUTABLE AS $$
  SELECT to_char($1, CASE $2 WHEN 111 THEN 'YYYY/MM/DD' WHEN 108 THEN 'HH24:MI:SS' WHEN 112 THEN 'YYYYMMDD' WHEN 103 THEN 'DD/MM/YYYY'
    WHEN 101 THEN 'MM/DD/YYYY' WHEN 23 THEN 'YYYY-MM-DD' WHEN 126 THEN 'YYYY-MM-DD""T""HH24:MI:SS.MS' ELSE 'YYYY-MM-DD HH24:MI:SS' END) $$;
CREATE OR REPLACE FUNCTION public.tsql_conv(timestamptz, int) RETURNS text LANGUAGE sql STABLE AS $$ SELECT public.tsql_conv($1::timestamp, $2) $$;
CREATE OR REPLACE FUNCTION public.tsql_conv(text, int) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT $1 $$;
CREATE OR REPLACE FUNCTION public.tsql_conv(time, int) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT public.tsql_conv(date '1900-01-01' + $1, $2) $$;
CREATE OR REPLACE FUNCTION public.tsql_conv(numeric, int) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT $1::text $$;
CREATE OR REPLACE FUNCTION public.dateadd(text, int, timestamp) RETURNS timestamp LANGUAGE sql IMMUTABLE AS $$
  SELECT $3 + $2 * CASE $1 WHEN 'yy' THEN interval '1 year' WHEN 'yyyy' THEN interval '1 year' WHEN 'year' THEN interval '1 year'
    WHEN 'mm' THEN interval '1 month' WHEN 'm' THEN interval '1 month' WHEN 'month' THEN interval '1 month'
    WHEN 'wk' THEN interval '7 days' WHEN 'ww' THEN interval '7 days' WHEN 'week' THEN interval '7 days'
    WHEN 'hh' THEN interval '1 hour' WHEN 'hour' THEN interval '1 hour' WHEN 'mi' THEN interval '1 minute' WHEN 'n' THEN interval '1 minute'
    WHEN 'minute' THEN interval '1 minute' WHEN 'ss' THEN interval '1 second' WHEN 's' THEN interval '1 second' WHEN 'second' THEN interval '1 second'
    WHEN 'ms' THEN interval '1 millisecond' ELSE interval '1 day' END $$;
CREATE OR REPLACE FUNCTION public.dateadd(text, int, int) RETURNS timestamp LANGUAGE sql IMMUTABLE AS $$
  SELECT public.dateadd($1, $2, timestamp '1900-01-01' + $3 * interval '1 day') $$;
CREATE OR REPLACE FUNCTION public.datediff(text, timestamp, timestamp) RETURNS int LANGUAGE sql IMMUTABLE AS $$
  SELECT CAST(CASE WHEN $1 IN ('yy', 'yyyy', 'year') THEN date_part('year', $3) - date_part('year', $2)
    WHEN $1 IN ('mm', 'm', 'month') THEN (date_part('year', $3) - date_part('year', $2)) * 12 + date_part('month', $3) - date_part('month', $2)
    WHEN $1 IN ('hh', 'hour') THEN (date_part('epoch', date_trunc('hour', $3)) - date_part('epoch', date_trunc('hour', $2))) / 3600
    WHEN $1 IN ('mi', 'n', 'minute') THEN (date_part('epoch', date_trunc('minute', $3)) - date_part('epoch', date_trunc('minute', $2))) / 60
    WHEN $1 IN ('ss', 's', 'second') THEN date_part('epoch', date_trunc('second', $3)) - date_part('epoch', date_trunc('second', $2))
    ELSE $3::date - $2::date END AS int) $$;
CREATE OR REPLACE FUNCTION public.datediff(text, int, timestamp) RETURNS int LANGUAGE sql IMMUTABLE AS $$
  SELECT public.datediff($1, timestamp '1900-01-01' + $2 * interval '1 day', $3) $$;
CREATE OR REPLACE AGGREGATE public.tsql_sum(int) (SFUNC = int4pl, STYPE = int);
CREATE OR REPLACE AGGREGATE public.tsql_sum(bigint) (SFUNC = int8pl, STYPE = bigint);
CREATE OR REPLACE AGGREGATE public.tsql_sum(numeric) (SFUNC = numeric_add, STYPE = numeric);
CREATE OR REPLACE AGGREGATE public.tsql_sum(double precision) (SFUNC = float8pl, STYPE = double precision);
CREATE OR REPLACE AGGREGATE public.tsql_sum(real) (SFUNC = float4pl, STYPE = real);
CREATE OR REPLACE FUNCTION public.round(double precision, int) RETURNS double precision LANGUAGE sql IMMUTABLE AS $$ SELECT round($1::numeric, $2)::float8 $$;
";

        /// <summary>Runs a SQL batch (or sp_executesql's statement with its parameters).</summary>
        public void Batch(string text, List<RpcParam> ps, TokenWriter w, bool rpc)
        {
            int doneTok = rpc ? 0xFF : 0xFD;
            try
            {
                var stmts = TSql.Split(text);
                for (int i = 0; i < stmts.Count; i++)
                {
                    bool last = i == stmts.Count - 1 && !rpc;
                    Statement(stmts[i], ps, w, doneTok, last ? 0 : 1);
                }
                if (stmts.Count == 0 && !rpc) w.Done(0xFD, 0, 0);
                if (rpc) { w.B(0x79); w.I32(0); w.Done(0xFE, 0, 0); }
            }
            catch (Exception e) { Fail(e, w, rpc); }
        }

        /// <summary>An RPC naming a stored procedure: calls the PostgreSQL function of that name.</summary>
        public void Procedure(string proc, List<RpcParam> ps, TokenWriter w)
        {
            try
            {
                var st = new PgStatement();
                var args = ps.Select((p, i) => new KeyValuePair<string, string>(p.Name.TrimStart('@'), "@p" + i)).ToList();
                foreach (var p in ps) st.Params.Add(p.Name.ToLowerInvariant());
                Call(proc, args, st, ps, w, 0xFF);
                w.B(0x79); w.I32(0); w.Done(0xFE, 0, 0);
            }
            catch (Exception e) { Fail(e, w, true); }
        }

        void Fail(Exception e, TokenWriter w, bool rpc)
        {
            var pe = e as PostgresException;
            int number = pe == null ? (e is SqlError se ? se.Number : 50000) : Number(pe.SqlState);
            string msg = pe == null ? e.Message : pe.MessageText;
            Errors.Add(msg);
            w.Error(number, msg);
            if (rpc) { w.B(0x79); w.I32(0); w.Done(0xFE, 0x02, 0); } else w.Done(0xFD, 0x02, 0);
        }

        static int Number(string state)
        {
            switch (state)
            {
                case "23505": return 2627;
                case "23502": return 515;
                case "23503": return 547;
                case "42P01": return 208;
                case "42703": return 207;
                case "42601": return 102;
                case "22P02": case "22007": case "22008": return 245;
                case "22001": return 8152;
                case "42883": return 195;
                case "42P07": return 2714;
                case "22012": return 8134;
                // A SQLSTATE missing from this table is reported as 50000, whereas SQL Server
                // reports each error under its own number.
                default: return 50000;
            }
        }

        class SqlError : Exception { public int Number; public SqlError(int n, string m) : base(m) { Number = n; } }

        void Statement(List<Tok> t, List<RpcParam> ps, TokenWriter w, int doneTok, int more)
        {
            string kw = TSql.Upper(t[0]);
            if (kw == "USE")
            {
                string old = Database;
                // A catalog that does not exist is created by Open through Ensure, unlike SQL
                // Server, which rejects USE of a missing database with error 911.
                Open(t[1].Text);
                w.EnvChange(1, Database, old);
                w.Done(doneTok, more, 0);
                return;
            }
            if (kw == "CREATE" && t.Count == 3 && TSql.Upper(t[1]) == "DATABASE")
            {
                // A catalog that already exists is accepted without error here, while SQL Server
                // fails CREATE DATABASE with error 1801.
                Ensure(t[2].Text);
                w.Done(doneTok, more, 0);
                return;
            }
            // SET options such as NOCOUNT, PRINT and short BEGIN, COMMIT or ROLLBACK statements
            // only get a done token. SQL Server would apply the option, send the PRINT text as an
            // informational message, and start, commit or roll back a transaction. Here no
            // transaction is opened, so each statement commits on its own and a ROLLBACK undoes
            // nothing.
            if (kw == "SET" && t.Count > 1 && t[1].Kind != TokenKind.Var || kw == "PRINT" || (kw == "BEGIN" || kw == "COMMIT" || kw == "ROLLBACK") && t.Count <= 3)
            {
                w.Done(doneTok, more, 0);
                return;
            }
            if (kw == "EXEC" || kw == "EXECUTE")
            {
                int i = 1;
                if (t.Count > 2 && t[1].Kind == TokenKind.Var && t[2].Is("=")) i = 3;
                string name = t[i].Text; i++;
                while (i + 1 < t.Count && t[i].Is(".")) { name += "." + t[i + 1].Text; i += 2; }
                var rest = t.Skip(i).ToList();
                var st = new PgStatement();
                var args = new List<KeyValuePair<string, string>>();
                var cur = new List<Tok>(); int depth = 0;
                for (int j = 0; j <= rest.Count; j++)
                {
                    if (j == rest.Count || (depth == 0 && rest[j].Is(",")))
                    {
                        if (cur.Count > 0)
                        {
                            string pn = null;
                            if (cur.Count > 2 && cur[0].Kind == TokenKind.Var && cur[1].Is("=")) { pn = cur[0].Text.Substring(1); cur = cur.Skip(2).ToList(); }
                            var a = TSql.Translate(cur, (x, y) => { });
                            foreach (var p in a.Params) if (!st.Params.Contains(p)) st.Params.Add(p);
                            string sql = a.Sql;
                            for (int k = a.Params.Count - 1; k >= 0; k--) sql = sql.Replace("@p" + k, "@q" + st.Params.IndexOf(a.Params[k]));
                            args.Add(new KeyValuePair<string, string>(pn, sql.Replace("@q", "@p")));
                        }
                        cur = new List<Tok>(); continue;
                    }
                    if (rest[j].Is("(")) depth++;
                    if (rest[j].Is(")")) depth--;
                    cur.Add(rest[j]);
                }
                Call(name, args, st, ps, w, doneTok, more);
                return;
            }
            var names = Names[Database.ToLowerInvariant()];
            var s = TSql.Translate(t, (l, n) =>
            {
                if (names.TryAdd(l, n)) Run("INSERT INTO public.tds_names VALUES (@p0, @p1) ON CONFLICT DO NOTHING", new[] { l, n });
            });
            Exec(s, ps, w, doneTok, more, false);
        }

        void Run(string sql, string[] values)
        {
            using (var c = new NpgsqlCommand(sql, pg))
            {
                for (int i = 0; i < values.Length; i++) c.Parameters.AddWithValue("p" + i, values[i]);
                c.ExecuteNonQuery();
            }
        }

        void Call(string proc, List<KeyValuePair<string, string>> args, PgStatement st, List<RpcParam> ps, TokenWriter w, int doneTok, int more = 0)
        {
            string name = proc.Split('.').Last().Trim('[', ']').ToLowerInvariant();
            string kind = null; bool isVoid = false; string[] argNames = null;
            using (var c = new NpgsqlCommand("SELECT p.prokind::text, p.prorettype = 'void'::regtype, p.proargnames FROM pg_proc p JOIN pg_namespace n ON n.oid = p.pronamespace " +
                "WHERE p.proname = @n AND n.nspname IN ('dbo', 'public') ORDER BY n.nspname = 'dbo' DESC LIMIT 1", pg))
            {
                c.Parameters.AddWithValue("n", name);
                using (var r = c.ExecuteReader())
                    if (r.Read()) { kind = r.GetString(0); isVoid = r.GetBoolean(1); argNames = r.IsDBNull(2) ? new string[0] : (string[])r.GetValue(2); }
            }
            if (kind == null) throw new SqlError(2812, "Could not find stored procedure '" + proc + "'.");
            var lower = argNames.Select(x => x.ToLowerInvariant().TrimStart('@')).ToList();
            bool named = args.All(a => a.Key != null && lower.Contains(a.Key.ToLowerInvariant()));
            string list = string.Join(", ", args.Select(a => (named ? "\"" + lower[lower.IndexOf(a.Key.ToLowerInvariant())].Replace("\"", "\"\"") + "\" => " : "") + a.Value));
            string fn = "\"" + name.Replace("\"", "\"\"") + "\"(" + list + ")";
            st.Sql = kind == "p" ? "CALL " + fn : isVoid ? "SELECT " + fn : "SELECT * FROM " + fn;
            Exec(st, ps, w, doneTok, more, kind == "p" || isVoid);
        }

        /// <summary>Runs one translated statement and writes its result set (if any) and DONE.</summary>
        void Exec(PgStatement s, List<RpcParam> ps, TokenWriter w, int doneTok, int more, bool noRows)
        {
            if (Trace) Console.Error.WriteLine("[" + Database + "] " + s.Sql);
            try { Query(s, ps, w, doneTok, more, noRows); }
            catch (Exception e) { Console.Error.WriteLine("[" + Database + "] error: " + e.Message + "\n  in: " + s.Sql); throw; }
        }

        void Query(PgStatement s, List<RpcParam> ps, TokenWriter w, int doneTok, int more, bool noRows)
        {
            using (var cmd = new NpgsqlCommand(s.Sql, pg))
            {
                cmd.CommandTimeout = 0;
                for (int i = 0; i < s.Params.Count; i++)
                {
                    var rp = ps.FirstOrDefault(p => p.Name.Equals(s.Params[i], StringComparison.OrdinalIgnoreCase));
                    if (rp == null) throw new SqlError(137, "Must declare the scalar variable \"" + s.Params[i] + "\".");
                    cmd.Parameters.Add(Param("p" + i, rp.Value));
                }
                // Unconstrained numeric columns come as text: PostgreSQL's products and quotients carry
                // scales System.Decimal cannot hold; like SQL Server, their scale is capped (here at 10).
                bool[] texto = new bool[0];
                if (!noRows)
                    using (var d = cmd.ExecuteReader(System.Data.CommandBehavior.SchemaOnly))
                        texto = Enumerable.Range(0, d.FieldCount).Select(i => d.GetDataTypeName(i) == "numeric").ToArray();
                if (texto.Contains(true)) cmd.UnknownResultTypeList = texto;
                using (var r = cmd.ExecuteReader())
                {
                    if (r.FieldCount == 0 || noRows)
                    {
                        while (r.Read()) { }
                        int n = r.RecordsAffected;
                        w.Done(doneTok, more | (n >= 0 && !noRows ? 0x10 : 0), Math.Max(n, 0));
                        return;
                    }
                    var names = Names[Database.ToLowerInvariant()];
                    var cols = new string[r.FieldCount]; var types = new Type[r.FieldCount];
                    for (int i = 0; i < cols.Length; i++)
                    {
                        string n = r.GetName(i);
                        cols[i] = s.Spelling.TryGetValue(n, out var sp) || names.TryGetValue(n, out sp) ? sp : n;
                        if (n == "?column?") cols[i] = "";
                        types[i] = i < texto.Length && texto[i] ? typeof(decimal) : r.GetFieldType(i);
                    }
                    var rows = new List<object[]>();
                    while (r.Read())
                    {
                        var v = new object[cols.Length]; r.GetValues(v);
                        for (int i = 0; i < texto.Length; i++)
                            if (texto[i] && v[i] is string t) v[i] = Math.Round(decimal.Parse(t, NumberStyles.Float, CultureInfo.InvariantCulture), 10);
                        rows.Add(v);
                    }
                    w.Result(cols, types, rows);
                    w.Done(doneTok, more | 0x10, rows.Count, 0xC1);
                }
            }
        }

        /// <summary>Parameters go as untyped text (PostgreSQL infers the type from where they stand), binary as bytea.</summary>
        static NpgsqlParameter Param(string name, object v)
        {
            if (v is byte[] b) return new NpgsqlParameter(name, NpgsqlDbType.Bytea) { Value = b };
            string s = v == null || v is DBNull ? null
                : v is bool x ? (x ? "1" : "0")
                : v is DateTime d ? d.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
                : v is TimeSpan ts ? ts.ToString(@"hh\:mm\:ss\.fff")
                : Convert.ToString(v, CultureInfo.InvariantCulture);
            return new NpgsqlParameter(name, NpgsqlDbType.Unknown) { Value = (object)s ?? DBNull.Value };
        }
    }
}
