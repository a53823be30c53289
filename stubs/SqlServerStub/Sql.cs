// Stand-in for Microsoft SQL Server for this project's code: T-SQL tokens, statement splitting and the rewriting of
// T-SQL into SQLite's dialect (TOP, CONVERT, DATEADD, ISNULL, INSERT without INTO, UPDATE/DELETE ... FROM joins, ...).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace SqlServerStub
{
    enum K { Word, Var, Str, Num, Op, LP, RP, Comma, Semi }

    sealed class Tok
    {
        public K K;
        public string S;
        public bool IsText;   // a string-valued expression ends here (for + and comparisons with numbers)
        public Tok(K k, string s) { K = k; S = s; }
        public string U => S.ToUpperInvariant();
        public bool Is(string w) => K == K.Word && string.Equals(S, w, StringComparison.OrdinalIgnoreCase);
        public override string ToString() => S;
    }

    /// <summary>A parsed statement: plain SQL, or a control-flow form of a batch or procedure body.</summary>
    sealed class Stmt
    {
        public string Kind;            // SQL, BLOCK, IF, WHILE, NOP
        public List<Tok> T = new List<Tok>();
        public List<Stmt> Body;        // BLOCK
        public Stmt Then, Else;        // IF / WHILE
        public string First => T.Count > 0 ? T[0].U : "";
    }

    static class Sql
    {
        // ---------------- tokens ----------------
        public static List<Tok> Tokenize(string s)
        {
            var r = new List<Tok>();
            int i = 0, n = s.Length;
            while (i < n)
            {
                char c = s[i];
                if (char.IsWhiteSpace(c)) { i++; continue; }
                if (c == '-' && i + 1 < n && s[i + 1] == '-') { while (i < n && s[i] != '\n') i++; continue; }
                if (c == '/' && i + 1 < n && s[i + 1] == '*') { int e = s.IndexOf("*/", i + 2); i = e < 0 ? n : e + 2; continue; }
                if (c == '\'' || ((c == 'N' || c == 'n') && i + 1 < n && s[i + 1] == '\''))
                {
                    if (c != '\'') i++;
                    int st = i++;
                    while (i < n) { if (s[i] == '\'') { if (i + 1 < n && s[i + 1] == '\'') i += 2; else break; } else i++; }
                    i++;
                    r.Add(new Tok(K.Str, s.Substring(st, Math.Min(i, n) - st)) { IsText = true });
                    continue;
                }
                if (c == '0' && i + 1 < n && (s[i + 1] == 'x' || s[i + 1] == 'X'))
                {
                    int st = i += 2; while (i < n && Uri.IsHexDigit(s[i])) i++;
                    var hex = s.Substring(st, i - st); if (hex.Length % 2 == 1) hex = "0" + hex;
                    r.Add(new Tok(K.Str, "X'" + hex + "'"));
                    continue;
                }
                if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(s[i + 1])))
                {
                    int st = i;
                    while (i < n && (char.IsDigit(s[i]) || s[i] == '.')) i++;
                    if (i < n && (s[i] == 'e' || s[i] == 'E') && i + 1 < n && (char.IsDigit(s[i + 1]) || s[i + 1] == '-' || s[i + 1] == '+')) { i += 2; while (i < n && char.IsDigit(s[i])) i++; }
                    r.Add(new Tok(K.Num, s.Substring(st, i - st)));
                    continue;
                }
                if (c == '@')
                {
                    int st = i++; while (i < n && (s[i] == '@' || IsIdChar(s[i]))) i++;
                    r.Add(new Tok(K.Var, s.Substring(st, i - st).ToLowerInvariant()));
                    continue;
                }
                if (IsIdChar(c) || c == '[' || c == '"')
                {
                    var sb = new StringBuilder();
                    while (true)
                    {
                        if (i < n && s[i] == '[') { int e = s.IndexOf(']', i); if (e < 0) e = n; sb.Append('"').Append(s, i + 1, e - i - 1).Append('"'); i = e + 1; }
                        else if (i < n && s[i] == '"') { int e = s.IndexOf('"', i + 1); if (e < 0) e = n; sb.Append(s, i, e - i + 1); i = e + 1; }
                        else if (i < n && s[i] == '*' && sb.Length > 0) { sb.Append('*'); i++; break; }
                        else { int st = i; while (i < n && IsIdChar(s[i])) i++; sb.Append(s, st, i - st); }
                        if (i < n && s[i] == '.' && sb.Length > 0) { sb.Append('.'); i++; continue; }
                        break;
                    }
                    var w = sb.ToString();
                    // Only a dbo schema prefix is dropped, so dbo.T and T name the same table,
                    // while a name such as sales.T stays one word with its prefix. SQL Server
                    // resolves schemas on their own.
                    if (w.StartsWith("dbo.", StringComparison.OrdinalIgnoreCase)) w = w.Substring(4);
                    else if (w.StartsWith("\"dbo\".", StringComparison.OrdinalIgnoreCase)) w = w.Substring(6);
                    r.Add(new Tok(K.Word, w));
                    continue;
                }
                if (c == '(') { r.Add(new Tok(K.LP, "(")); i++; continue; }
                if (c == ')') { r.Add(new Tok(K.RP, ")")); i++; continue; }
                if (c == ',') { r.Add(new Tok(K.Comma, ",")); i++; continue; }
                if (c == ';') { r.Add(new Tok(K.Semi, ";")); i++; continue; }
                string two = i + 1 < n ? s.Substring(i, 2) : "";
                if (two == "<=" || two == ">=" || two == "<>" || two == "!=" || two == "||" || two == "+=" || two == "-=") { r.Add(new Tok(K.Op, two == "!=" ? "<>" : two)); i += 2; continue; }
                if (two == "!<") { r.Add(new Tok(K.Op, ">=")); i += 2; continue; }
                if (two == "!>") { r.Add(new Tok(K.Op, "<=")); i += 2; continue; }
                r.Add(new Tok(K.Op, c.ToString())); i++;
            }
            return r;
        }

        static bool IsIdChar(char c) => char.IsLetterOrDigit(c) || c == '_' || c == '#' || c == '$';

        public static string Join(IEnumerable<Tok> t) => string.Join(" ", t.Select(x => x.S));

        public static string Unquote(string w) => w.Replace("\"", "");

        // ---------------- statements ----------------
        static readonly HashSet<string> Starts = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        { "SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "DROP", "ALTER", "EXEC", "EXECUTE", "DECLARE", "SET", "IF", "BEGIN",
          "RETURN", "PRINT", "WHILE", "USE", "TRUNCATE", "COMMIT", "ROLLBACK", "BREAK", "CONTINUE", "GRANT", "DENY", "REVOKE", "RAISERROR", "THROW" };

        public static List<Stmt> Parse(List<Tok> t)
        {
            int i = 0; var r = new List<Stmt>();
            while (i < t.Count) { var s = ParseStmt(t, ref i); if (s != null) r.Add(s); }
            return r;
        }

        static Stmt ParseStmt(List<Tok> t, ref int i)
        {
            while (i < t.Count && t[i].K == K.Semi) i++;
            if (i >= t.Count) return null;
            var f = t[i];
            if (f.Is("BEGIN") && !(i + 1 < t.Count && (t[i + 1].Is("TRAN") || t[i + 1].Is("TRANSACTION"))))
            {
                i++;
                var b = new Stmt { Kind = "BLOCK", Body = new List<Stmt>() };
                while (i < t.Count && !t[i].Is("END")) { var s = ParseStmt(t, ref i); if (s != null) b.Body.Add(s); }
                i++;
                return b;
            }
            if (f.Is("IF") || f.Is("WHILE"))
            {
                var s = new Stmt { Kind = f.U }; i++;
                int d = 0;
                while (i < t.Count && !(d == 0 && t[i].K == K.Word && Starts.Contains(t[i].S)))
                {
                    if (t[i].K == K.LP) d++; else if (t[i].K == K.RP) d--;
                    s.T.Add(t[i++]);
                }
                s.Then = ParseStmt(t, ref i);
                while (i < t.Count && t[i].K == K.Semi) i++;
                if (f.Is("IF") && i < t.Count && t[i].Is("ELSE")) { i++; s.Else = ParseStmt(t, ref i); }
                return s;
            }
            var st = new Stmt { Kind = "SQL" };
            if ((f.Is("CREATE") || f.Is("ALTER")) && i + 1 < t.Count &&
                (t[i + 1].Is("PROC") || t[i + 1].Is("PROCEDURE") || t[i + 1].Is("VIEW") || t[i + 1].Is("TRIGGER") || t[i + 1].Is("FUNCTION")))
            {
                st.T.AddRange(t.Skip(i)); i = t.Count; return st;
            }
            int depth = 0, cases = 0; bool sawValues = false, sawSelect = false, sawSet = false;
            st.T.Add(t[i++]);
            while (i < t.Count)
            {
                var x = t[i];
                if (x.K == K.LP) depth++;
                else if (x.K == K.RP) depth--;
                else if (depth == 0)
                {
                    if (x.K == K.Semi) { i++; break; }
                    if (x.Is("CASE")) cases++;
                    else if (x.Is("END")) { if (cases == 0) break; cases--; }
                    else if (x.Is("ELSE") && cases == 0) break;
                    else if (x.Is("VALUES")) sawValues = true;
                    else if (x.K == K.Word && Starts.Contains(x.S) && cases == 0)
                    {
                        var prev = st.T[st.T.Count - 1];
                        bool cont = (prev.Is("ON") && (x.Is("DELETE") || x.Is("UPDATE"))) || prev.Is("UNION") || prev.Is("ALL") || prev.Is("EXCEPT") || prev.Is("INTERSECT")
                            || (x.Is("SELECT") && st.First == "INSERT" && !sawValues && !sawSelect)
                            || (x.Is("SET") && (st.First == "UPDATE" && !sawSet || prev.Is("DELETE") || prev.Is("UPDATE")))
                            || (x.Is("EXEC") && st.First == "INSERT" && !sawValues && !sawSelect);
                        if (!cont) break;
                        if (x.Is("SELECT")) sawSelect = true;
                        if (x.Is("SET")) sawSet = true;
                    }
                }
                st.T.Add(x); i++;
            }
            return st;
        }

        // ---------------- helpers ----------------
        public static int Close(List<Tok> t, int open)
        {
            int d = 0;
            for (int i = open; i < t.Count; i++)
            {
                if (t[i].K == K.LP) d++;
                else if (t[i].K == K.RP && --d == 0) return i;
            }
            return t.Count - 1;
        }

        /// <summary>Index of the first word w at paren depth 0 from 'from' on, or -1.</summary>
        public static int Find(List<Tok> t, string w, int from = 0, int to = -1)
        {
            int d = 0; if (to < 0) to = t.Count;
            for (int i = from; i < to; i++)
            {
                if (t[i].K == K.LP) d++; else if (t[i].K == K.RP) d--;
                else if (d == 0 && t[i].Is(w)) return i;
            }
            return -1;
        }

        /// <summary>Splits t[from..to) on commas at depth 0.</summary>
        public static List<List<Tok>> SplitCommas(List<Tok> t, int from, int to)
        {
            var r = new List<List<Tok>> { new List<Tok>() }; int d = 0;
            for (int i = from; i < to; i++)
            {
                if (t[i].K == K.LP) d++; else if (t[i].K == K.RP) d--;
                if (d == 0 && t[i].K == K.Comma) { r.Add(new List<Tok>()); continue; }
                r[r.Count - 1].Add(t[i]);
            }
            return r;
        }

        static readonly HashSet<string> NotAlias = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        { "FROM", "JOIN", "INNER", "LEFT", "RIGHT", "OUTER", "CROSS", "FULL", "ON", "WHERE", "AND", "OR", "AS", "WITH" };

        /// <summary>The table that the name or alias 'target' stands for in a FROM clause.</summary>
        static string ResolveTable(List<Tok> from, string target)
        {
            for (int k = 0; k < from.Count; k++)
            {
                if (from[k].K != K.Word || !string.Equals(Unquote(from[k].S), Unquote(target), StringComparison.OrdinalIgnoreCase)) continue;
                if (k >= 2 && from[k - 1].Is("AS")) return from[k - 2].S;
                if (k >= 1 && from[k - 1].K == K.Word && !NotAlias.Contains(from[k - 1].S)) return from[k - 1].S;
                return from[k].S;
            }
            return null;
        }

        /// <summary>
        /// Table hints such as NOLOCK, UPDLOCK or WITH (INDEX ...) are deleted outright, so none of
        /// SQL Server's locking or index choices take effect. A WITH (...) holding any other word
        /// is left in place.
        /// </summary>
        static void RemoveHints(List<Tok> t)
        {
            for (int i = 0; i + 2 < t.Count; i++)
            {
                int at = t[i].Is("WITH") && t[i + 1].K == K.LP ? i + 1 : t[i].K == K.LP && (t[i + 1].Is("NOLOCK") || t[i + 1].Is("ROWLOCK") || t[i + 1].Is("UPDLOCK")) && (i == 0 || t[i - 1].K == K.Word) ? i : -1;
                if (at < 0) continue;
                int e = Close(t, at);
                var inner = t.Skip(at + 1).Take(e - at - 1).Where(x => x.K == K.Word).ToList();
                if (inner.Count == 0 || !inner.All(x => x.U is "ROWLOCK" or "NOLOCK" or "UPDLOCK" or "HOLDLOCK" or "READPAST" or "TABLOCK" or "TABLOCKX" or "PAGLOCK" or "XLOCK" or "READUNCOMMITTED" or "READCOMMITTED" or "SERIALIZABLE" or "REPEATABLEREAD" or "NOWAIT" or "INDEX")) continue;
                t.RemoveRange(i, e - i + 1); i--;
            }
        }

        // ---------------- translation ----------------
        /// <summary>Rewrites one T-SQL DML/query statement into SQLite SQL.</summary>
        public static string Translate(List<Tok> src)
        {
            var t = src.Select(x => new Tok(x.K, x.S) { IsText = x.IsText }).ToList();
            RemoveHints(t);
            Expressions(t);
            string f = t.Count > 0 ? t[0].U : "";
            if (f == "INSERT")
            {
                if (t.Count > 1 && !t[1].Is("INTO")) t.Insert(1, new Tok(K.Word, "INTO"));
                int i = 3;
                if (i < t.Count && t[i].K == K.LP && !(i + 1 < t.Count && t[i + 1].Is("SELECT"))) i = Close(t, i) + 1;
                if (i < t.Count && t[i].K == K.LP && i + 1 < t.Count && t[i + 1].Is("SELECT")) { int e = Close(t, i); t.RemoveAt(e); t.RemoveAt(i); }
            }
            else if (f == "DELETE")
            {
                int i = t.Count > 1 && t[1].Is("FROM") ? 2 : 1;
                if (i < t.Count)
                {
                    string target = t[i].S;
                    int from2 = Find(t, "FROM", i + 1);
                    if (from2 > 0)
                    {
                        var rest = t.Skip(from2 + 1).ToList();
                        string real = ResolveTable(rest, target) ?? target;
                        return "DELETE FROM " + real + " WHERE rowid IN (SELECT " + target + ".rowid FROM " + Join(rest) + ")";
                    }
                    if (i == 1) t.Insert(1, new Tok(K.Word, "FROM"));
                }
            }
            else if (f == "UPDATE" && t.Count > 3)
            {
                string target = t[1].S;
                int set = Find(t, "SET", 2), from = set < 0 ? -1 : Find(t, "FROM", set), where = from < 0 ? -1 : Find(t, "WHERE", from);
                if (set > 0)
                {
                    int end = from > 0 ? from : Find(t, "WHERE", set) is int w && w > 0 ? w : t.Count;
                    foreach (var a in SplitCommas(t, set + 1, end))
                        if (a.Count > 1 && a[0].K == K.Word && a[1].S == "=" && a[0].S.Contains('.')) a[0].S = a[0].S.Substring(a[0].S.LastIndexOf('.') + 1);
                }
                if (from > 0)
                {
                    var fromToks = t.Skip(from + 1).Take((where > 0 ? where : t.Count) - from - 1).ToList();
                    string real = ResolveTable(fromToks, target);
                    // target first in FROM, then INNER JOIN x ON c ... or , x ...: UPDATE target AS alias SET ... FROM x ... WHERE c AND w
                    int k = fromToks.Count > 0 && fromToks[0].Is(real ?? "") ? 1 : -1;
                    if (k == 1 && k < fromToks.Count && fromToks[k].Is("AS")) k++;
                    string alias = k > 0 && k < fromToks.Count && fromToks[k].K == K.Word && !NotAlias.Contains(fromToks[k].S) ? fromToks[k++].S : real;
                    if (k > 0 && k < fromToks.Count && string.Equals(Unquote(alias), Unquote(target), StringComparison.OrdinalIgnoreCase))
                    {
                        string cond = null; var rest = fromToks.Skip(k).ToList();
                        if (rest[0].K == K.Comma) rest.RemoveAt(0);
                        else if (rest[0].Is("JOIN") || (rest[0].Is("INNER") && rest.Count > 1 && rest[1].Is("JOIN")))
                        {
                            rest.RemoveRange(0, rest[0].Is("JOIN") ? 1 : 2);
                            int on = Find(rest, "ON");
                            int end = on + 1; while (end < rest.Count && !(rest[end].Is("JOIN") || rest[end].Is("INNER") || rest[end].Is("LEFT") || rest[end].Is("RIGHT") || rest[end].Is("CROSS") || rest[end].Is("FULL"))) end++;
                            if (on > 0) { cond = Join(rest.Skip(on + 1).Take(end - on - 1)); rest.RemoveRange(on, end - on); }
                        }
                        else rest = null;
                        if (rest != null && rest.Count > 0)
                        {
                            var conds = new List<string>();
                            if (cond != null) conds.Add("(" + cond + ")");
                            if (where > 0) conds.Add("(" + Join(t.Skip(where + 1)) + ")");
                            return "UPDATE " + real + (alias != real ? " AS " + alias : "") + " SET " + Join(t.Skip(set + 1).Take(from - set - 1)) + " FROM " + Join(rest)
                                + (conds.Count > 0 ? " WHERE " + string.Join(" AND ", conds) : "");
                        }
                    }
                    if (real != null)
                    {
                        var sb = new StringBuilder("UPDATE " + real + " AS __u SET " + Join(t.Skip(set + 1).Take(from - set - 1)));
                        sb.Append(" FROM " + Join(fromToks) + " WHERE __u.rowid = " + target + ".rowid");
                        if (where > 0) sb.Append(" AND (" + Join(t.Skip(where + 1)) + ")");
                        return sb.ToString();
                    }
                }
            }
            return Join(t);
        }

        static readonly HashSet<string> CmpOps = new HashSet<string> { "=", "<", ">", "<=", ">=", "<>" };

        /// <summary>Expression-level rewrites in place: functions, CONVERT/CAST, @@ values, TOP, alias = expr, string +.</summary>
        public static void Expressions(List<Tok> t)
        {
            for (int i = 0; i < t.Count; i++)
            {
                var x = t[i];
                bool call = i + 1 < t.Count && t[i + 1].K == K.LP;
                if (x.K == K.Var)
                {
                    switch (x.S)
                    {
                        case "@@identity": x.K = K.Word; x.S = "last_insert_rowid()"; break;
                        case "@@rowcount": x.S = "@__rowcount"; break;
                        // @@ERROR, @@TRANCOUNT and @@SPID always become the number 0 in this stub.
                        // In SQL Server they give the last error number, the count of open
                        // transactions and the session id.
                        case "@@error": case "@@trancount": case "@@spid": x.K = K.Num; x.S = "0"; break;
                        // @@VERSION is a fixed string in this stub, not SQL Server's real version
                        // text.
                        case "@@version": x.K = K.Str; x.S = "'Microsoft SQL Server (stand-in on SQLite)'"; break;
                    }
                    continue;
                }
                if (x.K != K.Word) continue;
                switch (x.U)
                {
                    // SQLite's ifnull keeps the type of whichever argument it returns. SQL
                    // Server's ISNULL converts the result to the type of the first argument.
                    case "ISNULL": if (call) x.S = "ifnull"; break;
                    case "LEN": if (call) x.S = "tslen"; break;
                    case "LEFT": if (call) x.S = "tsleft"; break;
                    case "RIGHT": if (call) x.S = "tsright"; break;
                    // The argument list is removed and both functions become last_insert_rowid(),
                    // the connection's last inserted rowid. IDENT_CURRENT therefore ignores its
                    // table name, where SQL Server gives that table's last identity from any
                    // session. SCOPE_IDENTITY is not limited to the current scope.
                    case "SCOPE_IDENTITY": case "IDENT_CURRENT": if (call) { int e = Close(t, i + 1); t.RemoveRange(i + 1, e - i); x.S = "last_insert_rowid()"; } break;
                    case "DATEADD": case "DATEDIFF": case "DATEPART": case "DATENAME":
                        if (call && i + 2 < t.Count && t[i + 2].K == K.Word) { t[i + 2].K = K.Str; t[i + 2].S = "'" + t[i + 2].S.ToLowerInvariant() + "'"; }
                        break;
                    case "CONVERT":
                        if (call)
                        {
                            int comma = i + 2; while (comma < t.Count && t[comma].K != K.Comma) comma++;
                            string type = Join(t.Skip(i + 2).Take(comma - i - 2)).Replace(" ", "").ToLowerInvariant();
                            t.RemoveRange(i + 2, comma - i - 2);
                            t.Insert(i + 2, new Tok(K.Str, "'" + Unquote(type) + "'"));
                            x.S = "tsconvert";
                            if (IsTextType(type)) { x.IsText = true; t[Close(t, i + 1)].IsText = true; }
                        }
                        break;
                    case "CAST":
                        if (call)
                        {
                            int e = Close(t, i + 1), a = Find(t, "AS", i + 2, e);
                            if (a > 0)
                            {
                                string type = Join(t.Skip(a + 1).Take(e - a - 1)).Replace(" ", "").ToLowerInvariant();
                                t.RemoveRange(a, e - a);
                                t.Insert(i + 2, new Tok(K.Str, "'" + Unquote(type) + "'")); t.Insert(i + 3, new Tok(K.Comma, ","));
                                x.S = "tsconvert";
                                if (IsTextType(type)) { x.IsText = true; t[Close(t, i + 1)].IsText = true; }
                            }
                        }
                        break;
                    case "TOP":
                        if (i > 0 && (t[i - 1].Is("SELECT") || t[i - 1].Is("DISTINCT") || t[i - 1].Is("ALL")))
                        {
                            int e = t[i + 1].K == K.LP ? Close(t, i + 1) : i + 1;
                            var n = t.Skip(i + 1).Take(e - i).ToList();
                            t.RemoveRange(i, e - i + 1);
                            // TOP n PERCENT loses PERCENT here and becomes LIMIT n, so it returns
                            // n rows. SQL Server returns n percent of the rows.
                            if (i < t.Count && t[i].Is("PERCENT")) t.RemoveAt(i);
                            int d = 0, j = i;
                            for (; j < t.Count; j++)
                            {
                                if (t[j].K == K.LP) d++;
                                else if (t[j].K == K.RP && --d < 0) break;
                                else if (d == 0 && (t[j].Is("UNION") || t[j].K == K.Semi)) break;
                            }
                            t.Insert(j, new Tok(K.Word, "LIMIT"));
                            t.InsertRange(j + 1, n);
                            i--;
                        }
                        break;
                }
            }
            // alias = expr in select lists
            for (int i = 0; i < t.Count; i++)
            {
                if (!t[i].Is("SELECT")) continue;
                int d = 0, j = i + 1, itemStart = i + 1;
                for (; j <= t.Count; j++)
                {
                    bool end = j == t.Count;
                    if (!end)
                    {
                        if (t[j].K == K.LP) { d++; continue; }
                        if (t[j].K == K.RP && --d >= 0) continue;
                        if (d > 0) continue;
                    }
                    if (end || d < 0 || t[j].K == K.Comma || t[j].Is("FROM") || t[j].Is("WHERE") || t[j].Is("UNION") || t[j].Is("ORDER") || t[j].Is("GROUP") || t[j].Is("INTO") || t[j].K == K.Semi || t[j].Is("LIMIT"))
                    {
                        int s = itemStart;
                        if (s < t.Count && (t[s].Is("DISTINCT") || t[s].Is("ALL"))) s++;
                        if (s + 1 < j && (t[s].K == K.Word || t[s].K == K.Str) && t[s + 1].S == "=" && t[s + 1].K == K.Op)
                        {
                            var alias = t[s]; alias.K = K.Word; if (alias.S.StartsWith("'")) alias.S = "\"" + alias.S.Trim('\'') + "\"";
                            t.RemoveRange(s, 2);
                            j -= 2;
                            t.Insert(j, new Tok(K.Word, "AS")); t.Insert(j + 1, alias); j += 2;
                        }
                        if (end || t[j].K != K.Comma) break;
                        itemStart = j + 1;
                    }
                }
            }
            // string + and numbers compared with strings
            for (int i = 0; i < t.Count; i++)
            {
                var x = t[i];
                // A + becomes || only when a side is known to be text: a string literal, a CONVERT
                // or CAST to a text type, or something after ||. A + between two plain text
                // columns stays SQLite's numeric addition. SQL Server concatenates them.
                if (x.K == K.Op && x.S == "+" && i > 0 && i + 1 < t.Count && (t[i - 1].IsText || t[i + 1].K == K.Str || t[i + 1].IsText)) { x.S = "||"; x.IsText = true; }
                if (x.K == K.Op && x.S == "||") { if (i + 1 < t.Count && t[i + 1].K != K.LP) t[i + 1].IsText = true; }
                if (x.K == K.Op && CmpOps.Contains(x.S) && i > 0 && i + 1 < t.Count)
                {
                    // Number literals compared with text are quoted, so the test is done as
                    // strings. For example, code = 1 with a text code '01' becomes '01' = '1',
                    // which is false. SQL Server converts '01' to the number 1 and finds it equal.
                    if (t[i - 1].IsText && t[i + 1].K == K.Num) Quote(t[i + 1]);
                    else if (t[i + 1].IsText && t[i - 1].K == K.Num) Quote(t[i - 1]);
                }
                if (x.Is("BETWEEN") && i > 0 && t[i - 1].IsText && i + 3 < t.Count && t[i + 1].K == K.Num && t[i + 3].K == K.Num) { Quote(t[i + 1]); Quote(t[i + 3]); }
            }
        }

        static void Quote(Tok n) { n.K = K.Str; n.S = "'" + n.S + "'"; n.IsText = true; }

        public static bool IsTextType(string type) { var b = BaseType(type); return b.Contains("char") || b.Contains("text") || b == "sysname"; }

        public static string BaseType(string type) { int p = type.IndexOf('('); return (p < 0 ? type : type.Substring(0, p)).Trim().ToLowerInvariant(); }
    }
}
