// Part of the SQL Server stand-in (see Program.cs): one login's session. Each statement runs in
// SQLite after the few T-SQL forms the program sends are rewritten; the statements and procedures
// that only SQL Server has (databases, backup and restore, the file browsing procedures) are
// carried out here on this machine.
using System.Data;
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

/// <summary>
/// Turns each request of one connection into work on one SQLite file per database. ExecuteRpc
/// decodes an RPC message and hands sp_executesql text to ExecuteBatch, which splits the batch at
/// top-level semicolons and passes each statement to Execute. Execute matches the database, backup,
/// restore, procedure and SET forms by pattern and sends anything else through Rewrite to SQLite.
/// Replies go out through the TokenWriter as result sets and done tokens. USE reopens the
/// connection, so later statements in the batch run against the new file.
/// </summary>
public class Session : IDisposable {
  private readonly Server _server;
  private string _database;
  private SqliteConnection _conn;

  const RegexOptions IC = RegexOptions.IgnoreCase | RegexOptions.Singleline;
  static readonly Regex Literal = new(@"('(?:[^']|'')*'|\[[^\]]*\])", RegexOptions.Singleline);
  static readonly Regex Use = new(@"^USE\s+\[?([^\]\s;]+)\]?$", IC);
  static readonly Regex CreateDb = new(@"^CREATE\s+DATABASE\s+\[?([^\]\s;]+)\]?$", IC);
  static readonly Regex DropDb = new(@"^DROP\s+DATABASE\s+\[?([^\]\s;]+)\]?$", IC);
  static readonly Regex Backup = new(@"^BACKUP\s+DATABASE\s+\[?([^\]\s]+)\]?\s+TO\s+DISK\s*=\s*(N?'(?:[^']|'')*'|@\w+)", IC);
  static readonly Regex Restore = new(@"^RESTORE\s+DATABASE\s+\[?([^\]\s]+)\]?\s+FROM\s+DISK\s*=\s*(N?'(?:[^']|'')*'|@\w+)", IC);
  static readonly Regex Procedure = new(@"^(?:EXEC(?:UTE)?\s+)?(?:master\.dbo\.)?(xp_dirtree|xp_availablemedia|xp_instance_regread)\b(.*)$", IC);
  static readonly Regex Top = new(@"^(\s*SELECT\s+)TOP\s*\(?\s*(\d+)\s*\)?", IC);
  static readonly Regex Parameter = new(@"@\w+");

  public Session(Server server, string database) {
    _server = server;
    Open(database);
  }

  public void Dispose() => _conn?.Dispose();

  /// <summary>
  /// master has no tables of its own: it is an empty in-memory database.
  /// </summary>
  private void Open(string database) {
    _conn?.Dispose();
    bool master = database.Equals("master", StringComparison.OrdinalIgnoreCase);
    _conn = new SqliteConnection(master ? "Data Source=:memory:" : $"Data Source={_server.DatabasePath(database)};Pooling=False");
    _conn.Open();
    _database = master ? "master" : database;
    _conn.CreateFunction("LEN", (string s) => s?.TrimEnd(' ').Length, isDeterministic: true);
    // GETDATE gives text in this stub, unlike SQL Server, where it returns a datetime value.
    _conn.CreateFunction("GETDATE", () => DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture));
    _conn.CreateFunction("ss_type", (string decl) => Column.ParseDeclType(decl).type, isDeterministic: true);
    _conn.CreateFunction("ss_length", (string decl) => Column.ParseDeclType(decl).length, isDeterministic: true);
    _conn.CreateFunction("ss_precision", (string decl) => Column.ParseDeclType(decl).precision, isDeterministic: true);
    _conn.CreateFunction("ss_scale", (string decl) => Column.ParseDeclType(decl).scale, isDeterministic: true);
    // Only primary keys appear as constraints here, named PK_ plus the table and all in schema
    // dbo. SQL Server also lists unique, foreign key and check constraints, and by default gives
    // primary keys generated names.
    Run(@"PRAGMA synchronous=OFF;
      CREATE TEMP VIEW INFORMATION_SCHEMA_TABLES AS SELECT 'dbo' AS TABLE_SCHEMA, name AS TABLE_NAME, CASE type WHEN 'view' THEN 'VIEW' ELSE 'BASE TABLE' END AS TABLE_TYPE
        FROM main.sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite_%';
      CREATE TEMP VIEW INFORMATION_SCHEMA_COLUMNS AS SELECT 'dbo' AS TABLE_SCHEMA, m.name AS TABLE_NAME, p.name AS COLUMN_NAME, p.cid + 1 AS ORDINAL_POSITION,
        ss_type(p.type) AS DATA_TYPE, ss_length(p.type) AS CHARACTER_MAXIMUM_LENGTH, ss_precision(p.type) AS NUMERIC_PRECISION, ss_scale(p.type) AS NUMERIC_SCALE,
        CASE p.""notnull"" WHEN 1 THEN 'NO' ELSE 'YES' END AS IS_NULLABLE
        FROM main.sqlite_master m JOIN pragma_table_info(m.name) p WHERE m.type='table' AND m.name NOT LIKE 'sqlite_%';
      CREATE TEMP VIEW INFORMATION_SCHEMA_TABLE_CONSTRAINTS AS SELECT 'PK_' || m.name AS CONSTRAINT_NAME, 'dbo' AS TABLE_SCHEMA, m.name AS TABLE_NAME, 'PRIMARY KEY' AS CONSTRAINT_TYPE
        FROM main.sqlite_master m WHERE m.type='table' AND EXISTS (SELECT 1 FROM pragma_table_info(m.name) p WHERE p.pk > 0);
      CREATE TEMP VIEW INFORMATION_SCHEMA_KEY_COLUMN_USAGE AS SELECT 'PK_' || m.name AS CONSTRAINT_NAME, 'dbo' AS TABLE_SCHEMA, m.name AS TABLE_NAME, p.name AS COLUMN_NAME, p.pk AS ORDINAL_POSITION
        FROM main.sqlite_master m JOIN pragma_table_info(m.name) p WHERE m.type='table' AND p.pk > 0;");
  }

  private void Run(string sql) {
    using var cmd = _conn.CreateCommand();
    cmd.CommandText = sql;
    cmd.ExecuteNonQuery();
  }

  /// <summary>
  /// An RPC: sp_executesql (its statement, its parameters' declarations, then the parameters) or one
  /// of the procedures with its arguments in order.
  /// </summary>
  public void ExecuteRpc(byte[] message, int offset, TokenWriter reply) {
    var r = new BinaryReader(new MemoryStream(message, offset, message.Length - offset), Encoding.Unicode);
    ushort nameLength = r.ReadUInt16();
    string name = nameLength == 0xFFFF ? (r.ReadUInt16() == 10 ? "sp_executesql" : "?") : Encoding.Unicode.GetString(r.ReadBytes(nameLength * 2));
    r.ReadUInt16();
    var values = new List<(string, object)>();
    while (r.BaseStream.Position < r.BaseStream.Length) {
      int n = r.ReadByte();
      string paramName = Encoding.Unicode.GetString(r.ReadBytes(n * 2));
      r.ReadByte();
      values.Add((paramName, Column.ReadParameter(r)));
    }
    bool ok;
    if (name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase)) {
      var parameters = values.Skip(2).ToDictionary(p => p.Item1, p => p.Item2, StringComparer.OrdinalIgnoreCase);
      ok = ExecuteBatch(Convert.ToString(values[0].Item2), parameters, reply, inProc: true);
    }
    else {
      var m = Procedure.Match(name);
      ok = m.Success && RunProcedure(m.Groups[1].Value, values.Select(v => v.Item2).ToList(), reply, 0xFF);
      if (!m.Success)
        reply.Error(2812, 16, $"Could not find stored procedure '{name}'.");
    }
    reply.ReturnStatus(ok ? 0 : -6);
    reply.Done(ok ? (ushort)0 : Tds.DoneError, 0, 0, Tds.DoneProc);
  }

  /// <summary>
  /// Runs the batch's statements in order and stops at the first that fails.
  /// </summary>
  public bool ExecuteBatch(string batch, Dictionary<string, object> parameters, TokenWriter reply, bool inProc = false) {
    byte done = inProc ? (byte)0xFF : Tds.Done;
    var statements = Split(batch);
    if (statements.Count == 0)
      reply.Done(0, 0, 0, done);
    // The batch stops at its first failing statement here, whereas SQL Server goes on after
    // statement-level errors such as a key violation. Statements are also parted only at
    // semicolons.
    for (int i = 0; i < statements.Count; ++i) {
      ushort more = i < statements.Count - 1 ? Tds.DoneMore : (ushort)0;
      try {
        Execute(statements[i], parameters ?? new Dictionary<string, object>(), reply, more, done);
      }
      catch (Exception ex) {
        var (number, text) = Translate(ex);
        reply.Error(number, 16, text);
        reply.Done(Tds.DoneError, 0, 0, done);
        return false;
      }
    }
    return true;
  }

  private void Execute(string sql, Dictionary<string, object> parameters, TokenWriter reply, ushort more, byte done) {
    Match m;
    if ((m = Use.Match(sql)).Success) {
      if (!_server.DatabaseExists(m.Groups[1].Value))
        throw new SqlError(911, $"Database '{m.Groups[1].Value}' does not exist. Make sure that the name is entered correctly.");
      string old = _database;
      Open(m.Groups[1].Value);
      reply.EnvChange(1, _database, old);
      reply.Done(more, 0, 0, done);
    }
    else if ((m = CreateDb.Match(sql)).Success) {
      lock (_server.Lock) {
        if (_server.DatabaseExists(m.Groups[1].Value))
          throw new SqlError(1801, $"Database '{m.Groups[1].Value}' already exists. Choose a different database name.");
        using (var db = new SqliteConnection($"Data Source={_server.DatabasePath(m.Groups[1].Value)};Pooling=False")) {
          db.Open();
          using var cmd = db.CreateCommand();
          cmd.CommandText = "PRAGMA user_version=1";
          cmd.ExecuteNonQuery();
        }
      }
      reply.Done(more, 0, 0, done);
    }
    else if ((m = DropDb.Match(sql)).Success) {
      string name = m.Groups[1].Value;
      if (!File.Exists(_server.DatabasePath(name)))
        throw new SqlError(3701, $"Cannot drop the database '{name}', because it does not exist or you do not have permission.");
      // Only this session's own database counts as in use, while SQL Server refuses to drop a
      // database that any connection is using.
      if (name.Equals(_database, StringComparison.OrdinalIgnoreCase))
        throw new SqlError(3702, $"Cannot drop database \"{name}\" because it is currently in use.");
      File.Delete(_server.DatabasePath(name));
      reply.Done(more, 0, 0, done);
    }
    else if ((m = Backup.Match(sql)).Success) {
      string name = m.Groups[1].Value, file = Value(m.Groups[2].Value, parameters);
      if (!File.Exists(_server.DatabasePath(name)))
        throw new SqlError(911, $"Database '{name}' does not exist. Make sure that the name is entered correctly.");
      try {
        Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(file)));
        // An existing backup file is replaced, whereas SQL Server by default appends the new
        // backup set to it.
        File.Delete(file);
        using var source = new SqliteConnection($"Data Source={_server.DatabasePath(name)};Pooling=False");
        using var target = new SqliteConnection($"Data Source={file};Pooling=False");
        source.Open();
        source.BackupDatabase(target);
      }
      catch (Exception ex) when (ex is IOException or UnauthorizedAccessException or SqliteException) {
        throw new SqlError(3201, $"Cannot open backup device '{file}'. Operating system error: {ex.Message}");
      }
      SetRegistryValue("LastBackupFileDir", Path.GetDirectoryName(Path.GetFullPath(file)));
      reply.Info($"BACKUP DATABASE successfully processed for database '{name}'.");
      reply.Done(more, 0, 0, done);
    }
    else if ((m = Restore.Match(sql)).Success) {
      string name = m.Groups[1].Value, file = Value(m.Groups[2].Value, parameters);
      if (!File.Exists(file))
        throw new SqlError(3201, $"Cannot open backup device '{file}'. Operating system error 2(The system cannot find the file specified.).");
      var header = new byte[16];
      using (var f = File.OpenRead(file))
        f.ReadExactly(header, 0, Math.Min(16, (int)f.Length));
      if (Encoding.ASCII.GetString(header) != "SQLite format 3\0")
        throw new SqlError(3241, $"The media family on device '{file}' is incorrectly formed. SQL Server cannot process this media family.");
      if (name.Equals(_database, StringComparison.OrdinalIgnoreCase))
        throw new SqlError(3101, "Exclusive access could not be obtained because the database is in use.");
      // WITH options after the device are ignored, and an existing database is always overwritten.
      // SQL Server honours options such as MOVE and REPLACE, and without REPLACE it refuses to
      // overwrite a database other than the one the backup holds.
      File.Copy(file, _server.DatabasePath(name), true);
      reply.Info($"RESTORE DATABASE successfully processed for database '{name}'.");
      reply.Done(more, 0, 0, done);
    }
    else if ((m = Procedure.Match(sql)).Success) {
      var args = Split(m.Groups[2].Value, ',').Select(a => (object)Value(a.Trim(), parameters)).ToList();
      RunProcedure(m.Groups[1].Value, args, reply, done);
    }
    else if (Regex.IsMatch(sql, @"^SET\s", IC)) {
      reply.Done(more, 0, 0, done);
    }
    else {
      Query(Rewrite(sql), parameters, reply, more, done);
    }
  }

  private void Query(string sql, Dictionary<string, object> parameters, TokenWriter reply, ushort more, byte done) {
    if (sql.Contains("temp.sys_databases", StringComparison.OrdinalIgnoreCase))
      RefreshDatabases();
    using var cmd = _conn.CreateCommand();
    cmd.CommandText = sql;
    foreach (string name in Parameter.Matches(Literal.Replace(sql, "''")).Select(p => p.Value).Distinct(StringComparer.OrdinalIgnoreCase)) {
      if (!parameters.TryGetValue(name, out object value))
        throw new SqlError(137, $"Must declare the scalar variable \"{name}\".");
      cmd.Parameters.AddWithValue(name, value);
    }
    using var rdr = cmd.ExecuteReader();
    if (rdr.FieldCount == 0) {
      reply.Done((ushort)(more | Tds.DoneCount), 0, Math.Max(0, rdr.RecordsAffected), done);
      return;
    }
    DataTable schema = rdr.GetSchemaTable();
    var rows = new List<object[]>();
    while (rdr.Read()) {
      var row = new object[rdr.FieldCount];
      rdr.GetValues(row);
      rows.Add(row);
    }
    var columns = Enumerable.Range(0, rdr.FieldCount).Select(i =>
      Column.FromDeclType(rdr.GetName(i), DeclaredType(schema.Rows[i]["BaseTableName"] as string, schema.Rows[i]["BaseColumnName"] as string))
      ?? Column.FromValues(rdr.GetName(i), rows.Select(r => r[i]))).ToList();
    reply.ResultSet(columns, rows);
    reply.Done((ushort)(more | Tds.DoneCount), 0xC1, rows.Count, done);
  }

  /// <summary>
  /// A table column's type as declared, with its length or precision; null for an expression.
  /// </summary>
  private string DeclaredType(string table, string column) {
    if (table == null || column == null)
      return null;
    using var cmd = _conn.CreateCommand();
    cmd.CommandText = "SELECT type FROM pragma_table_info(@table) WHERE name=@column";
    cmd.Parameters.AddWithValue("@table", table);
    cmd.Parameters.AddWithValue("@column", column);
    return cmd.ExecuteScalar() as string;
  }

  /// <summary>
  /// The T-SQL forms the program sends that SQLite spells otherwise: N'' literals, TOP n, ISNULL, the
  /// INFORMATION_SCHEMA views, sys.databases, and in CREATE TABLE decimals kept as REAL (so
  /// aggregates stay numeric) and text that compares without trailing blanks.
  /// </summary>
  private static string Rewrite(string sql) {
    var parts = Literal.Split(sql);
    bool create = Regex.IsMatch(sql, @"^CREATE\s+TABLE\b", IC);
    int limit = -1;
    for (int i = 0; i < parts.Length; i += 2) {
      string code = parts[i];
      if (i + 1 < parts.Length && parts[i + 1].StartsWith("'") && Regex.IsMatch(code, @"(^|\W)N$"))
        code = code.Substring(0, code.Length - 1);
      if (i == 0) {
        var top = Top.Match(code);
        if (top.Success) {
          limit = int.Parse(top.Groups[2].Value);
          code = top.Groups[1].Value + code.Substring(top.Length);
        }
      }
      code = Regex.Replace(code, @"\bISNULL\s*\(", "IFNULL(", IC);
      code = Regex.Replace(code, @"\bINFORMATION_SCHEMA\.(\w+)", "INFORMATION_SCHEMA_$1", IC);
      code = Regex.Replace(code, @"\bsys\.databases\b", "temp.sys_databases", IC);
      if (create) {
        // Decimal, numeric and money columns hold binary floating-point values here, so they lose
        // the exact decimal arithmetic SQL Server keeps.
        code = Regex.Replace(code, @"\b(decimal|numeric|money)\b", "$1_real", IC);
        code = Regex.Replace(code, @"\b(n?char|n?varchar|n?text)\b(\s*\(\s*(\d+|max)\s*\))?", "$0 COLLATE RTRIM", IC);
      }
      parts[i] = code;
    }
    string result = string.Concat(parts);
    return limit >= 0 ? result + " LIMIT " + limit : result;
  }

  private void RefreshDatabases() {
    var names = new List<string> { "master" };
    names.AddRange(Directory.GetFiles(_server.DataFolder, "*.db").Select(Path.GetFileNameWithoutExtension).OrderBy(n => n, StringComparer.OrdinalIgnoreCase));
    // Only master and the files in the data folder are listed, numbered by sorted name, so an id
    // can change when a database is added. SQL Server keeps each database_id and also lists
    // tempdb, model and msdb.
    Run("DROP TABLE IF EXISTS temp.sys_databases; CREATE TEMP TABLE sys_databases (name TEXT COLLATE RTRIM, database_id INTEGER)");
    for (int i = 0; i < names.Count; ++i) {
      using var cmd = _conn.CreateCommand();
      cmd.CommandText = "INSERT INTO temp.sys_databases VALUES (@name, @id)";
      cmd.Parameters.AddWithValue("@name", names[i]);
      cmd.Parameters.AddWithValue("@id", i + 1);
      cmd.ExecuteNonQuery();
    }
  }

  /// <summary>
  /// xp_availablemedia lists this machine's root folder, xp_dirtree a folder's subfolders and files,
  /// xp_instance_regread a value the server keeps (the folder of its last backup).
  /// </summary>
  private bool RunProcedure(string name, List<object> args, TokenWriter reply, byte done) {
    Column Int(string n) => new() { Name = n, Kind = Kind.Int, Size = 4 };
    Column Text(string n) => new() { Name = n, Kind = Kind.NVarChar };
    var rows = new List<object[]>();
    switch (name.ToLowerInvariant()) {
      case "xp_availablemedia": {
        var root = new DriveInfo("/");
        // Only the root folder is reported, where SQL Server lists each fixed drive.
        rows.Add(new object[] { "/", (long)(root.AvailableFreeSpace & 0xFFFFFFFF), (long)(root.AvailableFreeSpace >> 32), 2L });
        reply.ResultSet(new[] { Text("name"), Int("low free"), Int("high free"), Int("media type") }, rows);
        break;
      }
      case "xp_dirtree": {
        string path = Convert.ToString(args.ElementAtOrDefault(0));
        // The depth argument is ignored and only one level is listed. In SQL Server the depth
        // argument chooses how many levels are listed, with zero meaning all.
        bool files = args.Count > 2 && Convert.ToInt32(args[2]) != 0;
        if (Directory.Exists(path)) {
          try {
            rows.AddRange(Directory.GetDirectories(path).OrderBy(d => d, StringComparer.Ordinal).Select(d => new object[] { Path.GetFileName(d), 1L, 0L }));
            if (files)
              rows.AddRange(Directory.GetFiles(path).OrderBy(f => f, StringComparer.Ordinal).Select(f => new object[] { Path.GetFileName(f), 1L, 1L }));
          }
          catch (UnauthorizedAccessException) {
          }
        }
        var columns = new List<Column> { Text("subdirectory"), Int("depth") };
        if (files)
          columns.Add(Int("file"));
        reply.ResultSet(columns, files ? rows : rows.Select(r => r.Take(2).ToArray()));
        break;
      }
      case "xp_instance_regread": {
        // The root key and key path arguments are ignored: the value comes from a text file in the
        // data folder instead of the Windows registry.
        string valueName = Convert.ToString(args.ElementAtOrDefault(2));
        string value = GetRegistryValue(valueName);
        if (value != null)
          rows.Add(new object[] { valueName, value });
        reply.ResultSet(new[] { Text("Value"), Text("Data") }, rows);
        break;
      }
    }
    reply.Done(Tds.DoneCount, 0xC1, rows.Count, done);
    return true;
  }

  private string RegistryFile => Path.Combine(_server.DataFolder, "registry.txt");

  private string GetRegistryValue(string name) {
    lock (_server.Lock) {
      if (!File.Exists(RegistryFile))
        return null;
      return File.ReadAllLines(RegistryFile).Where(l => l.StartsWith(name + "=", StringComparison.OrdinalIgnoreCase)).Select(l => l.Substring(name.Length + 1)).FirstOrDefault();
    }
  }

  private void SetRegistryValue(string name, string value) {
    lock (_server.Lock) {
      var lines = File.Exists(RegistryFile) ? File.ReadAllLines(RegistryFile).Where(l => !l.StartsWith(name + "=", StringComparison.OrdinalIgnoreCase)).ToList() : new List<string>();
      lines.Add(name + "=" + value);
      File.WriteAllLines(RegistryFile, lines);
    }
  }

  /// <summary>
  /// A literal, number or parameter argument as its value.
  /// </summary>
  private static string Value(string token, Dictionary<string, object> parameters) {
    if (token.StartsWith("@"))
      return parameters.TryGetValue(token, out object v) ? Convert.ToString(v, CultureInfo.InvariantCulture) : throw new SqlError(137, $"Must declare the scalar variable \"{token}\".");
    if (token.StartsWith("N'", StringComparison.OrdinalIgnoreCase))
      token = token.Substring(1);
    return token.StartsWith("'") ? token.Substring(1, token.Length - 2).Replace("''", "'") : token;
  }

  /// <summary>
  /// Splits at the separator where it stands outside literals, brackets and parentheses.
  /// </summary>
  private static List<string> Split(string text, char separator = ';') {
    var result = new List<string>();
    var current = new StringBuilder();
    int depth = 0;
    char quote = '\0';
    foreach (char c in text) {
      if (quote != '\0') {
        if (c == quote) quote = '\0';
      }
      else if (c == '\'') quote = '\'';
      else if (c == '[') quote = ']';
      else if (c == '(') depth++;
      else if (c == ')') depth--;
      else if (c == separator && depth == 0) {
        result.Add(current.ToString().Trim());
        current.Clear();
        continue;
      }
      current.Append(c);
    }
    result.Add(current.ToString().Trim());
    return result.Where(s => s.Length > 0).ToList();
  }

  /// <summary>
  /// SQL Server's error number and wording for a failure.
  /// </summary>
  private static (int, string) Translate(Exception ex) {
    if (ex is SqlError se)
      return (se.Number, se.Message);
    string msg = ex.Message;
    Match m;
    if ((m = Regex.Match(msg, @"no such table: (?:\w+\.)?([^'\s]+)")).Success)
      return (208, $"Invalid object name '{m.Groups[1].Value}'.");
    if ((m = Regex.Match(msg, @"no such column: ([^'\s]+)")).Success)
      return (207, $"Invalid column name '{m.Groups[1].Value}'.");
    if ((m = Regex.Match(msg, @"no such function: ([^'\s]+)")).Success)
      return (195, $"'{m.Groups[1].Value}' is not a recognized built-in function name.");
    if ((m = Regex.Match(msg, @"table ([^'\s]+) already exists")).Success)
      return (2714, $"There is already an object named '{m.Groups[1].Value}' in the database.");
    // Every UNIQUE failure is reported as a primary key violation, while SQL Server reports a
    // unique constraint or unique index as such.
    if (msg.Contains("UNIQUE constraint failed"))
      return (2627, "Violation of PRIMARY KEY constraint. Cannot insert duplicate key. " + msg);
    if (msg.Contains("NOT NULL constraint failed"))
      return (515, "Cannot insert the value NULL into a column that does not allow nulls. " + msg);
    if (msg.Contains("syntax error"))
      return (102, "Incorrect syntax. " + msg);
    return (50000, msg);
  }
}

public class SqlError : Exception {
  public readonly int Number;

  public SqlError(int number, string message) : base(message) {
    Number = number;
  }
}
