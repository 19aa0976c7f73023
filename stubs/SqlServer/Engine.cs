// Stand-in for SQL Server (see Tds.cs): the part that hands the statements to SQLite.
// All client connections share one in-memory database, loaded from teldavel.sql at start; each
// client connection has its own SQLite connection, so a transaction stays on the one that began it.
// One transaction is open at a time: a second BEGIN waits until the first ends, as a locked row would.
// GUIDs are kept as lower-case "d" text and dates as "yyyy-MM-dd HH:mm:ss.fff" text.
//
// T-SQL that SQLite cannot parse, rewritten by Translate:
//  - the schema prefixes [dbo]. and dbo. are dropped, and so are table hints such as WITH (UPDLOCK);
//  - N'...' literals lose their N;
//  - INSERT without INTO gets INTO, and DELETE without FROM gets FROM;
//  - SELECT TOP (n) at the start of a statement becomes LIMIT n at its end;
//  - @@ROWCOUNT becomes changes() and SCOPE_IDENTITY() becomes last_insert_rowid();
//  - CAST(x AS uniqueidentifier|datetime|datetime2|date) becomes CAST(x AS TEXT), since SQLite
//    would turn the text into a number (the client still gets the type the CAST names);
//  - a SELECT on the line after INSERT ... VALUES (...) gets the ";" before it.
// A computed column reaches the client in the type its CAST names, in the statement or in a view.
// CREATE PROCEDURE name @param type [= default] [OUTPUT], ... AS body is kept by the stand-in; in a
// body, DECLARE @v type [= expr] and SET @v = expr are run by the stand-in, not by SQLite.
// T-SQL functions supplied as SQLite functions: GETDATE(), NEWID(), ISNULL(a, b), LEN(s), and
// CONVERT(VARCHAR(n) or NVARCHAR(n), value[, style]) with style 101 giving mm/dd/yyyy.
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;
using SQLitePCL;

class Result
{
    public List<(string Name, TdsType Type)> Columns;
    public List<object[]> Rows = new List<object[]>();
    public long Count;
    public byte Command;
}

class Procedure
{
    public List<(string Name, string Default)> Parameters = new List<(string, string)>();
    public string Body;
}

class Engine : IDisposable
{
    const string SharedDatabase = "Data Source=teldavel;Mode=Memory;Cache=Shared";
    public const string DateFormat = "yyyy-MM-dd HH:mm:ss.fff";
    public static readonly object Gate = new object();
    static readonly Dictionary<string, Procedure> Procedures = new Dictionary<string, Procedure>(StringComparer.OrdinalIgnoreCase);
    static readonly Dictionary<string, string> ViewCasts = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
    static SqliteConnection keeper;
    static Engine holder;

    readonly SqliteConnection db = Open();
    SqliteTransaction transaction;

    public static void Load(string scriptPath)
    {
        keeper = Open();
        using var engine = new Engine();
        foreach (var batch in Regex.Split(File.ReadAllText(scriptPath), @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase))
            engine.Run(batch, new Dictionary<string, object>());
    }

    static SqliteConnection Open()
    {
        var c = new SqliteConnection(SharedDatabase);
        c.Open();
        c.CreateFunction("GETDATE", () => DateTime.Now.ToString(DateFormat, CultureInfo.InvariantCulture), false);
        c.CreateFunction("NEWID", () => Guid.NewGuid().ToString(), false);
        c.CreateFunction("VARCHAR", (long size) => "varchar");
        c.CreateFunction("NVARCHAR", (long size) => "varchar");
        c.CreateFunction("CONVERT", (string type, object value) => Text(value));
        c.CreateFunction("CONVERT", (string type, object value, long style) =>
            value is string s && style == 101 && DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, out var d)
                ? d.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture) : Text(value));
        c.CreateFunction("ISNULL", (object a, object b) => a is null || a is DBNull ? b : a);
        c.CreateFunction("LEN", (string s) => s?.TrimEnd().Length);
        using (var pragma = c.CreateCommand())
        {
            pragma.CommandText = "PRAGMA read_uncommitted = 1";
            pragma.ExecuteNonQuery();
        }
        return c;
    }

    static string Text(object value) => value is null || value is DBNull ? null : Convert.ToString(value, CultureInfo.InvariantCulture);

    /// <summary>Called under Gate, which it gives up while another engine's transaction is open.</summary>
    public void Begin()
    {
        while (holder != null && holder != this) Monitor.Wait(Gate);
        transaction = db.BeginTransaction();
        holder = this;
    }

    public void Commit() { transaction?.Commit(); End(); }

    public void Rollback() { transaction?.Rollback(); End(); }

    public void Dispose() { transaction?.Dispose(); End(); db.Dispose(); }

    void End()
    {
        transaction = null;
        if (holder != this) return;
        holder = null;
        Monitor.PulseAll(Gate);
    }

    static string Key(string name) => name.TrimStart('@');

    /// <summary>Runs a batch: a CREATE PROCEDURE, or statements separated by ";".</summary>
    public List<Result> Run(string batch, Dictionary<string, object> variables)
    {
        var results = new List<Result>();
        batch = Regex.Replace(batch, @"^(\s*--[^\n]*)*", "");
        var create = Regex.Match(batch, @"^\s*CREATE\s+PROC(?:EDURE)?\s+(?<name>[\w\[\]\.]+)(?<params>.*?)\bAS\b(?<body>.*)$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
        if (create.Success)
        {
            var procedure = new Procedure { Body = create.Groups["body"].Value };
            foreach (Match p in Regex.Matches(create.Groups["params"].Value, @"@(?<name>\w+)\s+\w+(?:\s*\([^)]*\))?(?:\s*=\s*(?<default>'[^']*'|[^\s,]+))?", RegexOptions.IgnoreCase))
                procedure.Parameters.Add((p.Groups["name"].Value, p.Groups["default"].Success ? p.Groups["default"].Value : null));
            lock (Procedures) Procedures[ProcedureName(create.Groups["name"].Value)] = procedure;
            return results;
        }
        foreach (var statement in Statements(batch).Where(s => s.Length > 0))
        {
            var declare = Regex.Match(statement, @"^DECLARE\s+@(?<name>\w+)\s+[\w\s\(\),]*?(?:=\s*(?<value>.*))?$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
            var set = Regex.Match(statement, @"^SET\s+@(?<name>\w+)\s*=\s*(?<value>.*)$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
            var assign = declare.Success ? declare : set.Success ? set : null;
            if (assign != null)
                variables[assign.Groups["name"].Value] = assign.Groups["value"].Success ? Evaluate(assign.Groups["value"].Value, variables) : null;
            else
                results.Add(Execute(statement, variables));
            if (Regex.IsMatch(statement, @"^CREATE\s+VIEW\b", RegexOptions.IgnoreCase))
                lock (ViewCasts) foreach (var cast in CastTypes(statement)) ViewCasts[cast.Key] = cast.Value;
        }
        return results;
    }

    /// <summary>Runs a stored procedure with the call's parameters bound; outputs holds their values after it.</summary>
    public List<Result> Call(string name, Dictionary<string, object> arguments, out Dictionary<string, object> outputs)
    {
        Procedure procedure;
        lock (Procedures)
            if (!Procedures.TryGetValue(ProcedureName(name), out procedure))
                throw new SqliteException("Could not find stored procedure '" + name + "'.", 2812);
        var given = new Dictionary<string, object>(arguments.Select(a => KeyValuePair.Create(Key(a.Key), a.Value)), StringComparer.OrdinalIgnoreCase);
        var variables = new Dictionary<string, object>();
        foreach (var (parameter, fallback) in procedure.Parameters)
            variables[parameter] = given.TryGetValue(parameter, out var value) ? value : fallback == null ? null : Evaluate(fallback, variables);
        var results = Run(procedure.Body, variables);
        outputs = new Dictionary<string, object>(variables, StringComparer.OrdinalIgnoreCase);
        return results;
    }

    static string ProcedureName(string name) => Regex.Replace(name, @"^(\[?dbo\]?\.)|[\[\]]", "", RegexOptions.IgnoreCase);

    object Evaluate(string expression, Dictionary<string, object> variables) => Execute("SELECT " + expression, variables).Rows.FirstOrDefault()?[0];

    Result Execute(string statement, Dictionary<string, object> variables)
    {
        var sql = Translate(statement);
        using var command = db.CreateCommand();
        command.CommandText = sql;
        command.Transaction = transaction;
        foreach (var variable in variables)
            command.Parameters.AddWithValue("@" + Key(variable.Key), ToSqlite(variable.Value));
        var result = new Result();
        using var reader = command.ExecuteReader();
        if (reader.FieldCount == 0)
        {
            var verb = Regex.Match(sql, @"^\s*(\w+)").Groups[1].Value.ToUpperInvariant();
            result.Command = verb switch { "INSERT" => (byte)0xC3, "DELETE" => (byte)0xC4, "UPDATE" => (byte)0xC5, _ => (byte)0 };
            result.Count = result.Command == 0 ? -1 : reader.RecordsAffected;
            return result;
        }
        while (reader.Read())
        {
            var row = new object[reader.FieldCount];
            for (var i = 0; i < row.Length; i++)
                row[i] = reader.IsDBNull(i) ? null : reader.GetValue(i);
            result.Rows.Add(row);
        }
        var declared = DeclaredTypes(sql, reader.FieldCount);
        var casts = CastTypes(statement);
        result.Columns = Enumerable.Range(0, reader.FieldCount).Select(i =>
        {
            var name = reader.GetName(i);
            var values = result.Rows.Select(r => r[i]).Where(v => v != null).ToList();
            string type;
            lock (ViewCasts) type = declared[i] ?? (casts.TryGetValue(name, out var cast) || ViewCasts.TryGetValue(name, out cast) ? cast : Inferred(values));
            return (name, TdsType.ForColumn(type, values));
        }).ToList();
        result.Command = 0xC1;
        result.Count = result.Rows.Count;
        return result;
    }

    /// <summary>The column types that the tables declare (null for a computed column).</summary>
    string[] DeclaredTypes(string sql, int count)
    {
        var types = new string[count];
        if (raw.sqlite3_prepare_v2(db.Handle, sql, out var statement) != raw.SQLITE_OK)
            return types;
        using (statement)
            for (var i = 0; i < count; i++)
                types[i] = raw.sqlite3_column_decltype(statement, i).utf8_to_string();
        return types;
    }

    static Dictionary<string, string> CastTypes(string statement)
    {
        var casts = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        foreach (Match m in Regex.Matches(statement, @"CAST\s*\(.+?\s+AS\s+(?<type>\w+)(?:\s*\([\d\s,]+\))?\s*\)\s+(?:AS\s+)?\[?(?<alias>\w+)\]?", RegexOptions.IgnoreCase | RegexOptions.Singleline))
            casts[m.Groups["alias"].Value] = m.Groups["type"].Value;
        return casts;
    }

    static string Inferred(List<object> values) =>
        values.Count == 0 ? "nvarchar"
        : values.All(v => v is long l && l >= int.MinValue && l <= int.MaxValue) ? "int"
        : values.All(v => v is long) ? "bigint"
        : values.All(v => v is long || v is double) ? "float"
        : "nvarchar";

    static object ToSqlite(object value) => value switch
    {
        null => DBNull.Value,
        Guid g => g.ToString(),
        DateTime d => d.ToString(DateFormat, CultureInfo.InvariantCulture),
        decimal m => (double)m,
        bool b => b ? 1L : 0L,
        _ => value,
    };

    public static string Translate(string sql)
    {
        sql = Regex.Replace(sql, @"(\[dbo\]|\bdbo)\.", "", RegexOptions.IgnoreCase);
        sql = Regex.Replace(sql, @"(?<![\w'])N'", "'");
        sql = Regex.Replace(sql, @"\s+WITH\s*\(\s*\w+(\s*,\s*\w+)*\s*\)", "", RegexOptions.IgnoreCase);
        sql = Regex.Replace(sql, @"^(\s*INSERT)\s+(?!INTO\b)", "$1 INTO ", RegexOptions.IgnoreCase);
        sql = Regex.Replace(sql, @"^(\s*DELETE)\s+(?!FROM\b)", "$1 FROM ", RegexOptions.IgnoreCase);
        sql = Regex.Replace(sql, @"@@ROWCOUNT", "changes()", RegexOptions.IgnoreCase);
        sql = Regex.Replace(sql, @"scope_identity\(\)", "last_insert_rowid()", RegexOptions.IgnoreCase);
        sql = Regex.Replace(sql, @"(CAST\s*\(.+?\s+AS\s+)(uniqueidentifier|datetime2?|date)(\s*\))", "$1TEXT$3", RegexOptions.IgnoreCase | RegexOptions.Singleline);
        var top = Regex.Match(sql, @"^\s*SELECT\s+TOP\s*\(?\s*(\d+)\s*\)?", RegexOptions.IgnoreCase);
        if (top.Success)
            sql = "SELECT" + sql.Substring(top.Length) + " LIMIT " + top.Groups[1].Value;
        return sql;
    }

    /// <summary>Splits on ";" outside quotes, brackets and comments, and after INSERT ... VALUES (...) before a SELECT.</summary>
    static IEnumerable<string> Statements(string batch)
    {
        batch = Regex.Replace(batch, @"(^\s*INSERT\b[^;]*?\bVALUES\s*\([^;]*?\))(\s*\r?\n\s*SELECT\b)", "$1;$2", RegexOptions.IgnoreCase | RegexOptions.Multiline);
        var current = new StringBuilder();
        char quote = '\0';
        for (var i = 0; i < batch.Length; i++)
        {
            var c = batch[i];
            if (quote == '\0' && c == '-' && i + 1 < batch.Length && batch[i + 1] == '-')
            {
                while (i < batch.Length && batch[i] != '\n') i++;
                continue;
            }
            if (quote != '\0') { if (c == quote) quote = '\0'; }
            else if (c == '\'') quote = '\'';
            else if (c == '[') quote = ']';
            else if (c == ';') { yield return current.ToString().Trim(); current.Clear(); continue; }
            current.Append(c);
        }
        yield return current.ToString().Trim();
    }
}
