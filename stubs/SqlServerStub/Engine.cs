// Stand-in for Microsoft SQL Server for this project's code: runs T-SQL batches, RPC calls and stored procedures
// on one SQLite file per database (Microsoft.Data.Sqlite), with DDL (CREATE TABLE/VIEW/PROCEDURE) translated.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using Microsoft.Data.Sqlite;

namespace SqlServerStub
{
    sealed class Ctx
    {
        public Dictionary<string, object> Vars = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        public IResults Out;
        public bool InProc, NoCount, Returned, Break, Continue;
        public int? Return;
    }

    sealed class Engine : IDisposable
    {
        readonly SqliteConnection db;
        public readonly string Name;
        static readonly Dictionary<string, (List<(string name, List<Tok> def, bool output)> ps, List<Stmt> body)> ProcCache = new();

        public Engine(string dataDir, string name)
        {
            Name = name;
            var file = Path.Combine(dataDir, new string(name.ToLowerInvariant().Select(ch => char.IsLetterOrDigit(ch) || ch == '_' || ch == '-' ? ch : '_').ToArray()) + ".db");
            db = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = file, DefaultTimeout = 120, Pooling = false }.ToString());
            db.Open();
            Types.Register(db);
            db.CreateFunction("object_id", (string n) => ObjectId(n), false);
            // The object-type argument of OBJECT_ID is ignored in this stub, so a name matches any
            // table, view or procedure, unlike SQL Server, which returns NULL when the object is
            // of another type.
            db.CreateFunction("object_id", (string n, string type) => ObjectId(n), false);
            Exec("PRAGMA busy_timeout = 120000");
            try { Exec("PRAGMA journal_mode = WAL"); } catch (SqliteException) { }
            Exec("CREATE TABLE IF NOT EXISTS __procs (name TEXT PRIMARY KEY COLLATE NOCASE, src TEXT)");
        }

        public void Dispose() => db.Dispose();

        /// <summary>OBJECT_ID(name): an id for a table, view or procedure of this database, else NULL.</summary>
        object ObjectId(string n)
        {
            if (n == null) return null;
            // Any schema prefix is stripped here, so two names that differ only by schema resolve
            // to the same object, which SQL Server keeps apart.
            n = ProcName(n.Replace("[", "").Replace("]", ""));
            using var c = db.CreateCommand();
            c.CommandText = "SELECT rowid FROM sqlite_master WHERE name = @n COLLATE NOCASE AND type IN ('table', 'view') UNION ALL SELECT rowid + 1000000 FROM __procs WHERE name = @n";
            c.Parameters.AddWithValue("@n", n);
            return c.ExecuteScalar();
        }

        void Exec(string sql)
        {
            using var c = db.CreateCommand(); c.CommandText = sql; c.ExecuteNonQuery();
        }

        // ---------------- entry points ----------------
        public void Transaction(string verb) => Exec(verb);

        public void RunBatch(string sql, Dictionary<string, object> vars, IResults o)
        {
            var c = new Ctx { Vars = vars, Out = o };
            foreach (var s in Sql.Parse(Sql.Tokenize(sql))) { Run(s, c); if (c.Returned) break; }
        }

        public int? RunRpc(string name, List<RpcParam> ps, IResults o)
        {
            name = Sql.Unquote(name); if (name.Contains('.')) name = name.Substring(name.LastIndexOf('.') + 1);
            if (name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
            {
                var vars = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
                // The parameter-definition string in the second argument is skipped. Values bind
                // by name only, with none of the declaration check or type conversion SQL Server
                // applies.
                foreach (var p in ps.Skip(2)) vars[p.Name] = p.Value;
                RunBatch(Types.ToText(ps[0].Value) ?? "", vars, o);
                foreach (var p in ps.Skip(2)) if (p.Output) p.Value = vars[p.Name];
                return null;
            }
            return CallProc(name, ps, o);
        }

        // ---------------- statements ----------------
        void Run(Stmt s, Ctx c)
        {
            switch (s.Kind)
            {
                case "BLOCK":
                    foreach (var x in s.Body) { Run(x, c); if (c.Returned || c.Break || c.Continue) break; }
                    return;
                case "IF":
                    if (Cond(s.T, c)) { if (s.Then != null) Run(s.Then, c); }
                    else if (s.Else != null) Run(s.Else, c);
                    return;
                case "WHILE":
                    // Loops end silently after a million passes in this stub. SQL Server sets no
                    // such cap on WHILE.
                    for (int n = 0; n < 1000000 && !c.Returned && Cond(s.T, c); n++)
                    {
                        if (s.Then != null) Run(s.Then, c);
                        c.Continue = false;
                        if (c.Break) { c.Break = false; break; }
                    }
                    return;
            }
            var t = s.T;
            foreach (var x in t) if (x.K == K.Var) x.IsText = c.Vars.TryGetValue(x.S, out var xv) && xv is string;
            string f = s.First, second = t.Count > 1 ? t[1].U : "";
            switch (f)
            {
                case "DECLARE":
                    foreach (var d in Sql.SplitCommas(t, 1, t.Count))
                    {
                        if (d.Count == 0 || d[0].K != K.Var) continue;
                        int eq = d.FindIndex(x => x.K == K.Op && x.S == "=");
                        // Table variables and cursors raise an error here, while SQL Server
                        // supports both.
                        if (d.Count > 1 && (d[1].Is("TABLE") || d[1].Is("CURSOR"))) throw new SqlError(50000, "DECLARE of a table or cursor is not supported by the SQL Server stand-in");
                        c.Vars[d[0].S] = eq > 0 ? Eval(d.Skip(eq + 1).ToList(), c) : null;
                    }
                    return;
                case "SET":
                    if (t.Count > 2 && t[1].K == K.Var)
                    {
                        var v = Eval(t.Skip(3).ToList(), c);
                        if (t[2].S == "+=") v = Types.ToText(c.Vars.GetValueOrDefault(t[1].S)) is string a && !(v is long || v is double) ? a + v : Types.ToDouble(c.Vars.GetValueOrDefault(t[1].S)) + Types.ToDouble(v) is double r && r == Math.Floor(r) ? (object)(long)r : r;
                        c.Vars[t[1].S] = v;
                    }
                    else if (second == "NOCOUNT") c.NoCount = t.Count > 2 && t[2].Is("ON");
                    return;
                case "RETURN":
                    c.Return = t.Count > 1 ? (int)Types.ToLong(Eval(t.Skip(1).ToList(), c)) : 0;
                    c.Returned = true;
                    return;
                case "BREAK": c.Break = true; return;
                case "CONTINUE": c.Continue = true; return;
                case "RAISERROR": case "THROW":
                    {
                        var args = Sql.SplitCommas(t, t.Count > 1 && t[1].K == K.LP ? 2 : 1, t.Count > 1 && t[1].K == K.LP ? Sql.Close(t, 1) : t.Count);
                        int mi = f == "THROW" ? 1 : 0;
                        if (args.Count <= mi || args[0].Count == 0) throw new SqlError(50000, "THROW");
                        // A RAISERROR of severity 10 or below produces nothing in this stub,
                        // whereas SQL Server sends it to the client as an informational message. A
                        // numeric first argument is used as message text under number 50000, not
                        // looked up as a message id.
                        if (f == "RAISERROR" && args.Count > 1 && Types.ToLong(Eval(args[1], c)) < 11) return;
                        throw new SqlError(f == "THROW" ? (int)Types.ToLong(Eval(args[0], c)) : 50000, Types.ToText(Eval(args[mi], c)));
                    }
                // In this stub PRINT sends no message, USE does not switch database, and COMMIT,
                // ROLLBACK, GRANT, DENY and REVOKE do nothing, unlike SQL Server.
                case "PRINT": case "USE": case "COMMIT": case "ROLLBACK": case "GRANT": case "DENY": case "REVOKE": return;
                // No transaction is opened by BEGIN TRAN inside a batch here. A later ROLLBACK in
                // the same batch therefore undoes nothing, where SQL Server would roll the work
                // back.
                case "BEGIN": return; // BEGIN TRAN
                case "EXEC": case "EXECUTE": Execute(t, c); return;
                case "TRUNCATE":
                    RunSql("DELETE FROM " + t[2].S, c, 0);
                    ExecP("DELETE FROM sqlite_sequence WHERE name = @n COLLATE NOCASE", Sql.Unquote(t[2].S));
                    return;
                case "CREATE": case "ALTER": case "DROP":
                    if (Ddl(t, c)) return;
                    break;
                case "SELECT":
                    if (t.Count > 2 && t[1].K == K.Var && t[2].S == "=") { SelectInto(t, c); return; }
                    RunSql(Sql.Translate(t), c, 0xC1); return;
            }
            int cmd = f == "INSERT" ? 0xC3 : f == "DELETE" ? 0xC4 : f == "UPDATE" ? 0xC5 : 0;
            RunSql(Sql.Translate(t), c, cmd);
        }

        bool Cond(List<Tok> cond, Ctx c)
        {
            var e = new List<Tok> { new Tok(K.Word, "CASE"), new Tok(K.Word, "WHEN") };
            e.AddRange(cond); e.Add(new Tok(K.Word, "THEN")); e.Add(new Tok(K.Num, "1")); e.Add(new Tok(K.Word, "ELSE")); e.Add(new Tok(K.Num, "0")); e.Add(new Tok(K.Word, "END"));
            return Types.ToLong(Eval(e, c)) == 1;
        }

        object Eval(List<Tok> expr, Ctx c)
        {
            var t = new List<Tok> { new Tok(K.Word, "SELECT") }; t.AddRange(expr);
            foreach (var x in t) if (x.K == K.Var) x.IsText = c.Vars.TryGetValue(x.S, out var xv) && xv is string;
            using var cmd = Command(Sql.Translate(t), c);
            var r = cmd.ExecuteScalar();
            return r is DBNull ? null : r;
        }

        void SelectInto(List<Tok> t, Ctx c)
        {
            int from = Sql.Find(t, "FROM", 1);
            int end = from > 0 ? from : t.Count;
            var items = Sql.SplitCommas(t, 1, end);
            var q = new List<Tok> { new Tok(K.Word, "SELECT") };
            foreach (var it in items) { if (q.Count > 1) q.Add(new Tok(K.Comma, ",")); q.AddRange(it.Skip(2)); }
            q.AddRange(t.Skip(end));
            using var cmd = Command(Sql.Translate(q), c);
            using var r = cmd.ExecuteReader();
            while (r.Read())
                for (int i = 0; i < items.Count; i++) c.Vars[items[i][0].S] = r.IsDBNull(i) ? null : r.GetValue(i);
        }

        SqliteCommand Command(string sql, Ctx c)
        {
            var cmd = db.CreateCommand();
            cmd.CommandText = sql;
            if (sql.Contains('@'))
                foreach (var kv in c.Vars)
                    if (sql.IndexOf(kv.Key, StringComparison.OrdinalIgnoreCase) >= 0)
                        cmd.Parameters.AddWithValue(kv.Key.ToLowerInvariant(), Types.ToSqlite(kv.Value));
            if (sql.Contains("@__rowcount") && !c.Vars.ContainsKey("@__rowcount")) cmd.Parameters.AddWithValue("@__rowcount", 0L);
            return cmd;
        }

        void RunSql(string sql, Ctx c, int curCmd)
        {
            using var cmd = Command(sql, c);
            SqliteDataReader r;
            try { r = cmd.ExecuteReader(); }
            catch (SqliteException e) { throw Map(e, sql); }
            catch (InvalidOperationException e) when (e.Message.Contains("Must add values")) { throw new SqlError(137, "Must declare the scalar variable: " + e.Message + " in: " + sql); }
            using (r)
            {
                if (r.FieldCount > 0)
                {
                    var rows = new List<object[]>();
                    var decl = new string[r.FieldCount];
                    try
                    {
                        while (r.Read())
                        {
                            if (rows.Count == 0) for (int i = 0; i < decl.Length; i++) decl[i] = r.GetDataTypeName(i);
                            var row = new object[r.FieldCount];
                            for (int i = 0; i < row.Length; i++) row[i] = r.IsDBNull(i) ? null : r.GetValue(i);
                            rows.Add(row);
                        }
                    }
                    catch (SqliteException e) { throw Map(e, sql); }
                    var cols = new List<Column>();
                    for (int i = 0; i < r.FieldCount; i++)
                    {
                        var d = decl[i];
                        if (rows.Count == 0) try { d = r.GetDataTypeName(i); } catch (Exception) { }
                        cols.Add(new Column(r.GetName(i), (d == "INTEGER" ? null : Types.FromDecl(d)) ?? Types.Infer(rows, i)));
                    }
                    c.Out.Rows(cols, rows);
                    c.Vars["@__rowcount"] = (long)rows.Count;
                    c.Out.Done(rows.Count, !c.NoCount, 0xC1, c.InProc);
                }
                else
                {
                    long n = Math.Max(0, r.RecordsAffected);
                    if (curCmd != 0) c.Vars["@__rowcount"] = n;
                    c.Out.Done(n, curCmd != 0 && !c.NoCount, curCmd, c.InProc);
                }
            }
        }

        static SqlError Map(SqliteException e, string sql)
        {
            string m = e.Message;
            // Only five kinds of SQLite message get SQL Server error numbers. Every other failure
            // comes back as 50000 with the SQLite text, where SQL Server would raise its own
            // numbered error.
            int num = m.Contains("no such table") ? 208 : m.Contains("no such column") ? 207 : m.Contains("UNIQUE constraint") ? 2627 : m.Contains("NOT NULL constraint") ? 515 : m.Contains("syntax error") ? 102 : 50000;
            return new SqlError(num, m + " [SQLite: " + sql + "]");
        }

        // ---------------- DDL ----------------
        bool Ddl(List<Tok> t, Ctx c)
        {
            string what = t.Count > 1 ? t[1].U : "";
            if (t[0].Is("DROP"))
            {
                if (what == "PROC" || what == "PROCEDURE")
                {
                    foreach (var n in Sql.SplitCommas(t, 2, t.Count)) ExecP("DELETE FROM __procs WHERE name = @n", ProcName(n[0].S));
                    return true;
                }
                return false;
            }
            if (what == "PROC" || what == "PROCEDURE")
            {
                string name = ProcName(t[2].S);
                if (t[0].Is("CREATE") && Scalar("SELECT count(*) FROM __procs WHERE name = @n", name) > 0)
                    throw new SqlError(2714, "There is already an object named '" + name + "' in the database.");
                // The procedure body is stored as text and first parsed at its first call, so
                // syntax errors appear at EXEC rather than at CREATE as in SQL Server. ALTER of a
                // missing procedure also creates it instead of failing.
                ExecP("INSERT OR REPLACE INTO __procs (name, src) VALUES (@n, @s)", name, Sql.Join(t));
                c.Out.Done(0, false, 0, c.InProc);
                return true;
            }
            if (what == "VIEW")
            {
                int a = Sql.Find(t, "AS", 3);
                string name = t[2].S;
                if (t[0].Is("ALTER")) Exec("DROP VIEW IF EXISTS " + name);
                RunSql("CREATE VIEW " + name + " AS " + Sql.Translate(t.Skip(a + 1).ToList()), c, 0);
                return true;
            }
            // Triggers and user functions are rejected here, though SQL Server supports them.
            if (what == "TRIGGER" || what == "FUNCTION") throw new SqlError(50000, "CREATE " + what + " is not supported by the SQL Server stand-in");
            if (t[0].Is("CREATE") && what == "TABLE") { CreateTable(t, c); return true; }
            if (t[0].Is("ALTER") && what == "TABLE") { AlterTable(t, c); return true; }
            if (t[0].Is("CREATE") && t.Any(x => x.Is("INDEX")))
            {
                var x = t.Where(k => !k.Is("CLUSTERED") && !k.Is("NONCLUSTERED")).ToList();
                int lp = x.FindIndex(k => k.K == K.LP), rp = Sql.Close(x, lp);
                // CLUSTERED or NONCLUSTERED and everything after the column list, such as INCLUDE,
                // WHERE or WITH, are dropped, so only a plain SQLite index on the listed columns
                // is built.
                RunSql(Sql.Join(x.Take(rp + 1)), c, 0);
                return true;
            }
            return false;
        }

        static string ProcName(string n) { n = Sql.Unquote(n); return n.Contains('.') ? n.Substring(n.LastIndexOf('.') + 1) : n; }

        void ExecP(string sql, params object[] v)
        {
            using var c = db.CreateCommand(); c.CommandText = sql;
            c.Parameters.AddWithValue("@n", v[0]); if (v.Length > 1) c.Parameters.AddWithValue("@s", v[1]);
            c.ExecuteNonQuery();
        }

        long Scalar(string sql, string n)
        {
            using var c = db.CreateCommand(); c.CommandText = sql; c.Parameters.AddWithValue("@n", n);
            return Types.ToLong(c.ExecuteScalar());
        }

        /// <summary>One column definition of CREATE/ALTER TABLE in SQLite form; identity/pk are reported.</summary>
        static string ColumnDef(List<Tok> it, bool forAlter, out bool identity, out long seed, out bool pk)
        {
            identity = false; seed = 1; pk = false;
            var sb = new StringBuilder(it[0].S);
            int k = 1;
            string type = Sql.Unquote(it[k++].S).ToLowerInvariant();
            if (k < it.Count && it[k].K == K.LP) { int e = Sql.Close(it, k); type += Sql.Join(it.Skip(k).Take(e - k + 1)).Replace(" ", "").Replace("(max)", "", StringComparison.OrdinalIgnoreCase); k = e + 1; }
            string notNull = "", extra = "";
            while (k < it.Count)
            {
                var x = it[k];
                if (x.Is("IDENTITY"))
                {
                    identity = true; k++;
                    // Only the seed of IDENTITY(seed, increment) is read. The increment is
                    // ignored, so values rise by one, unlike SQL Server.
                    if (k < it.Count && it[k].K == K.LP) { seed = Types.ToLong(it[k + 1].S); k = Sql.Close(it, k) + 1; }
                }
                else if (x.Is("NOT") && k + 1 < it.Count && it[k + 1].Is("NULL")) { notNull = " NOT NULL"; k += 2; }
                else if (x.Is("PRIMARY")) { pk = true; k += 2; }
                else if (x.Is("UNIQUE")) { extra += " UNIQUE"; k++; }
                else if (x.Is("CONSTRAINT") || x.Is("COLLATE")) k += 2;
                else if (x.Is("DEFAULT"))
                {
                    k++;
                    int e = k;
                    if (it[k].K == K.LP) e = Sql.Close(it, k);
                    else if (it[k].K == K.Op && k + 1 < it.Count) e = k + 1;
                    else if (k + 1 < it.Count && it[k + 1].K == K.LP) e = Sql.Close(it, k + 1);
                    var d = it.Skip(k).Take(e - k + 1).ToList();
                    Sql.Expressions(d);
                    string ds = Sql.Join(d);
                    // A getdate default on a column added by ALTER is left out, so later inserts
                    // get no default value there, unlike SQL Server.
                    if (!(forAlter && ds.Contains("getdate"))) extra += " DEFAULT (" + ds + ")";
                    k = e + 1;
                }
                else if (x.K == K.LP) k = Sql.Close(it, k) + 1;
                else k++;
            }
            // An identity column becomes an SQLite integer key whatever its declared type, so a
            // decimal identity keeps no decimal type.
            if (identity) return sb.Append(" INTEGER PRIMARY KEY AUTOINCREMENT").ToString();
            sb.Append(' ').Append(type);
            if (Sql.IsTextType(type) || Sql.BaseType(type) == "uniqueidentifier") sb.Append(" COLLATE SQLSRV");
            // For a column added by ALTER, PRIMARY KEY and UNIQUE are dropped and NOT NULL is kept
            // only together with a DEFAULT. SQL Server would enforce these or reject the ALTER.
            if (pk && !forAlter) sb.Append(" PRIMARY KEY");
            if (forAlter && !extra.Contains("DEFAULT")) notNull = "";
            if (forAlter) extra = extra.Replace(" UNIQUE", "");
            return sb.Append(notNull).Append(extra).ToString();
        }

        void CreateTable(List<Tok> t, Ctx c)
        {
            string name = t[2].S;
            int lp = t.FindIndex(x => x.K == K.LP), rp = Sql.Close(t, lp);
            var cols = new List<string>(); var cons = new List<string>();
            string identity = null; long seed = 1;
            foreach (var item in Sql.SplitCommas(t, lp + 1, rp))
            {
                var it = item;
                if (it.Count == 0) continue;
                if (it[0].Is("CONSTRAINT")) it = it.Skip(2).ToList();
                if (it[0].Is("PRIMARY") || it[0].Is("UNIQUE"))
                {
                    int p = it.FindIndex(x => x.K == K.LP);
                    var names = it.Skip(p + 1).Take(Sql.Close(it, p) - p - 1).Where(x => x.K == K.Word && !x.Is("ASC") && !x.Is("DESC")).Select(x => x.S).ToList();
                    cons.Add((it[0].Is("PRIMARY") ? "PRIMARY KEY" : "UNIQUE") + " (" + string.Join(", ", names) + ")");
                    continue;
                }
                // FOREIGN KEY and CHECK constraints are not created, so this stub never enforces
                // them as SQL Server does.
                if (it[0].Is("FOREIGN") || it[0].Is("CHECK")) continue;
                cols.Add(ColumnDef(it, false, out bool id, out long s, out bool pk));
                if (id) { identity = Sql.Unquote(it[0].S); seed = s; }
            }
            if (identity != null)
            {
                for (int i = 0; i < cons.Count; i++)
                    if (cons[i].StartsWith("PRIMARY KEY"))
                        cons[i] = cons[i].Equals("PRIMARY KEY (" + identity + ")", StringComparison.OrdinalIgnoreCase) || cons[i].Equals("PRIMARY KEY (\"" + identity + "\")", StringComparison.OrdinalIgnoreCase) ? null : "UNIQUE" + cons[i].Substring(11);
                // With an identity column, a primary key on any other column is created as UNIQUE,
                // because SQLite allows one PRIMARY KEY and the AUTOINCREMENT column takes it.
                for (int i = 0; i < cols.Count; i++)
                    if (!cols[i].Contains("AUTOINCREMENT")) cols[i] = cols[i].Replace(" PRIMARY KEY", " UNIQUE");
            }
            RunSql("CREATE TABLE " + name + " (" + string.Join(", ", cols.Concat(cons.Where(x => x != null))) + ")", c, 0);
            if (identity != null && seed != 1) Exec("INSERT INTO sqlite_sequence (name, seq) VALUES ('" + Sql.Unquote(name) + "', " + (seed - 1) + ")");
            Triggers(Sql.Unquote(name));
        }

        void AlterTable(List<Tok> t, Ctx c)
        {
            string name = t[2].S;
            if (t.Count > 4 && t[3].Is("ADD") && !t[4].Is("CONSTRAINT") && !t[4].Is("PRIMARY") && !t[4].Is("FOREIGN") && !t[4].Is("UNIQUE") && !t[4].Is("CHECK"))
            {
                foreach (var it in Sql.SplitCommas(t, 4, t.Count))
                    RunSql("ALTER TABLE " + name + " ADD COLUMN " + ColumnDef(it[0].Is("COLUMN") ? it.Skip(1).ToList() : it, true, out _, out _, out _), c, 0);
                Triggers(Sql.Unquote(name));
            }
            else if (t.Count > 4 && t[3].Is("DROP") && t[4].Is("COLUMN"))
                foreach (var it in Sql.SplitCommas(t, 5, t.Count)) RunSql("ALTER TABLE " + name + " DROP COLUMN " + it[0].S, c, 0);
            else if (t.Count > 4 && t[3].Is("ADD")) c.Out.Done(0, false, 0, c.InProc); // constraints: not kept
            else throw new SqlError(50000, "This ALTER TABLE form is not supported by the SQL Server stand-in: " + Sql.Join(t));
        }

        /// <summary>Triggers that store bit columns as 0/1 and datetime columns in one sortable text form.</summary>
        void Triggers(string table)
        {
            var fix = new List<(string col, string expr)>();
            using (var cmd = db.CreateCommand())
            {
                cmd.CommandText = "SELECT name, type FROM pragma_table_info(@n)"; cmd.Parameters.AddWithValue("@n", table);
                using var r = cmd.ExecuteReader();
                while (r.Read())
                {
                    string col = "\"" + r.GetString(0) + "\"", b = Sql.BaseType(r.GetString(1));
                    if (b == "bit") fix.Add((col, "tsbit(NEW." + col + ")"));
                    else if (b == "datetime" || b == "smalldatetime" || b == "date" || b == "datetime2") fix.Add((col, "tsdt(NEW." + col + ", '" + b + "')"));
                }
            }
            string q = "\"" + table + "\"";
            Exec("DROP TRIGGER IF EXISTS \"__fix_" + table + "_i\""); Exec("DROP TRIGGER IF EXISTS \"__fix_" + table + "_u\"");
            if (fix.Count == 0) return;
            string when = string.Join(" OR ", fix.Select(x => "NEW." + x.col + " IS NOT " + x.expr));
            string upd = "UPDATE " + q + " SET " + string.Join(", ", fix.Select(x => x.col + " = " + x.expr)) + " WHERE rowid = NEW.rowid; END";
            Exec("CREATE TRIGGER \"__fix_" + table + "_i\" AFTER INSERT ON " + q + " WHEN " + when + " BEGIN " + upd);
            Exec("CREATE TRIGGER \"__fix_" + table + "_u\" AFTER UPDATE OF " + string.Join(", ", fix.Select(x => x.col)) + " ON " + q + " WHEN " + when + " BEGIN " + upd);
        }

        // ---------------- procedures ----------------
        void Execute(List<Tok> t, Ctx c)
        {
            int i = 1; string retVar = null;
            if (t.Count > 3 && t[1].K == K.Var && t[2].S == "=") { retVar = t[1].S; i = 3; }
            // EXEC of a string expression is refused here, though SQL Server runs it as dynamic
            // SQL.
            if (i < t.Count && t[i].K == K.LP) throw new SqlError(50000, "EXEC of a string is not supported by the SQL Server stand-in");
            string name = t[i].S;
            var ps = new List<RpcParam>(); var outVars = new List<(int idx, string v)>();
            if (i + 1 < t.Count)
                foreach (var a in Sql.SplitCommas(t, i + 1, t.Count))
                {
                    if (a.Count == 0) continue;
                    var p = new RpcParam();
                    var v = a;
                    if (a.Count > 2 && a[0].K == K.Var && a[1].S == "=") { p.Name = a[0].S; v = a.Skip(2).ToList(); }
                    if (v.Count > 1 && (v[v.Count - 1].Is("OUTPUT") || v[v.Count - 1].Is("OUT"))) { p.Output = true; v = v.Take(v.Count - 1).ToList(); if (v[0].K == K.Var) outVars.Add((ps.Count, v[0].S)); }
                    p.Value = v.Count == 1 && v[0].K == K.Word && !v[0].Is("NULL") && !v[0].Is("DEFAULT") ? v[0].S : v.Count == 1 && v[0].Is("DEFAULT") ? DBNull.Value : Eval(v, c);
                    ps.Add(p);
                }
            int? ret = RunRpc(name, ps, c.Out);
            foreach (var (idx, v) in outVars) c.Vars[v] = ps[idx].Value;
            if (retVar != null) c.Vars[retVar] = (long)(ret ?? 0);
        }

        int? CallProc(string name, List<RpcParam> ps, IResults o)
        {
            // sp_spaceused ignores its arguments and returns one result set of three
            // database-level columns. SQL Server returns a second set with reserved, data, index
            // and unused sizes, or per-object figures when given a name.
            if (name.Equals("sp_spaceused", StringComparison.OrdinalIgnoreCase)) { SpaceUsed(o); return 0; }
            string src;
            using (var cmd = db.CreateCommand())
            {
                cmd.CommandText = "SELECT src FROM __procs WHERE name = @n"; cmd.Parameters.AddWithValue("@n", name);
                src = cmd.ExecuteScalar() as string;
            }
            if (src == null) throw new SqlError(2812, "Could not find stored procedure '" + name + "'.");
            (List<(string name, List<Tok> def, bool output)> ps, List<Stmt> body) proc;
            lock (ProcCache)
                if (!ProcCache.TryGetValue(src, out proc)) ProcCache[src] = proc = ParseProc(src);
            var c = new Ctx { Out = o, InProc = true };
            var bound = new Dictionary<RpcParam, string>();
            for (int i = 0; i < proc.ps.Count; i++)
            {
                var decl = proc.ps[i];
                var arg = ps.FirstOrDefault(p => p.Name != null && p.Name.Length > 0 && string.Equals(p.Name.StartsWith("@") ? p.Name : "@" + p.Name, decl.name, StringComparison.OrdinalIgnoreCase))
                          ?? (i < ps.Count && string.IsNullOrEmpty(ps[i].Name) ? ps[i] : null);
                if (arg != null) bound[arg] = decl.name;
                if (arg != null && !(arg.Value is DBNull && decl.def != null && arg.Name == null)) c.Vars[decl.name] = arg.Value is DBNull ? null : arg.Value;
                else if (decl.def != null) c.Vars[decl.name] = Eval(decl.def, c);
                else throw new SqlError(201, "Procedure or function '" + name + "' expects parameter '" + decl.name + "', which was not supplied.");
            }
            foreach (var s in proc.body) { Run(s, c); if (c.Returned) break; }
            foreach (var p in ps)
                if (p.Output && bound.TryGetValue(p, out var key)) p.Value = c.Vars.GetValueOrDefault(key);
            return c.Return ?? 0;
        }

        static (List<(string, List<Tok>, bool)>, List<Stmt>) ParseProc(string src)
        {
            var t = Sql.Tokenize(src);
            int a = Sql.Find(t, "AS", 3);
            var head = t.Skip(3).Take(a - 3).ToList();
            int w = Sql.Find(head, "WITH"); if (w >= 0) head = head.Take(w).ToList();
            if (head.Count > 0 && head[0].K == K.LP && Sql.Close(head, 0) == head.Count - 1) head = head.Skip(1).Take(head.Count - 2).ToList();
            var ps = new List<(string, List<Tok>, bool)>();
            foreach (var p in Sql.SplitCommas(head, 0, head.Count))
            {
                if (p.Count == 0) continue;
                int eq = p.FindIndex(x => x.K == K.Op && x.S == "=");
                bool output = p.Any(x => x.Is("OUTPUT") || x.Is("OUT"));
                List<Tok> def = null;
                if (eq > 0) def = p.Skip(eq + 1).Where(x => !x.Is("OUTPUT") && !x.Is("OUT") && !x.Is("READONLY")).ToList();
                ps.Add((p[0].S, def, output));
            }
            return (ps, Sql.Parse(t.Skip(a + 1).ToList()));
        }

        void SpaceUsed(IResults o)
        {
            long Pragma(string p) { using var c = db.CreateCommand(); c.CommandText = "PRAGMA " + p; return Types.ToLong(c.ExecuteScalar()); }
            long size = Pragma("page_size"), pages = Pragma("page_count"), free = Pragma("freelist_count");
            string Mb(long bytes) => (bytes / 1048576.0).ToString("0.00", System.Globalization.CultureInfo.InvariantCulture) + " MB";
            o.Rows(new List<Column> { new Column("database_name", TdsType.NVarChar), new Column("database_size", TdsType.NVarChar), new Column("unallocated space", TdsType.NVarChar) },
                   new List<object[]> { new object[] { Name, Mb(size * pages), Mb(size * free) } });
            o.Done(1, true, 0xC1, true);
        }
    }
}
