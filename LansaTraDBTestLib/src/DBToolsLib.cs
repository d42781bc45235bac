/*
 * Copies a SQL Server database to files and back using plain SQL. Datadict.Read builds a
 * dictionary of tables, columns and primary keys from INFORMATION_SCHEMA. Dump saves that
 * dictionary as XML and then writes each table's rows as quoted CSV through ToCsv. Load reads the
 * dictionary back through Dataset and creates or empties each table. LoadRows then rebuilds each
 * record with ReadRecord and ParseCsvLine, converts each value with FromCsv by its dumped type,
 * and inserts it with a parameterized command inside explicit transactions.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Serialization;

namespace LansaTra.DBToolsLib {

  /// <summary>
  /// One column of a table in the data dictionary, as the database's catalog describes it.
  /// </summary>
  public class DCTFIELD {
    [XmlAttribute] public string name;
    [XmlAttribute] public string type;
    /// <summary>
    /// Taken from CHARACTER_MAXIMUM_LENGTH, where SQL Server gives -1 for max types; Read stores 0
    /// when the catalog value is NULL.
    /// </summary>
    [XmlAttribute] public int length;
    [XmlAttribute] public int precision;
    [XmlAttribute] public int scale;

    /// <summary>
    /// The column's type as it is written in CREATE TABLE, e.g. char(12) or decimal(19,3).
    /// </summary>
    public string SqlType() {
      switch (type) {
        case "char": case "varchar": case "nchar": case "nvarchar": case "binary": case "varbinary":
          // For example, varchar with length -1 gives varchar(max), and nchar with length 10 gives
          // nchar(10).
          return String.Format("{0}({1})", type, length < 0 ? "max" : length.ToString());
        case "decimal": case "numeric":
          return String.Format("{0}({1},{2})", type, precision, scale);
        default:
          // Other types, such as int or datetime2, are written bare, so a created column gets that
          // type's default size or precision.
          return type;
      }
    }
  }

  /// <summary>
  /// A key of a table: its segments are field names in key order.
  /// </summary>
  public class DCTKEY {
    [XmlElement("segment")] public List<string> segments = new List<string>();

    [XmlIgnore]
    public int numSegments {
      get { return segments.Count; }
    }
  }

  public class DCTTABLE {
    [XmlAttribute] public string name;
    [XmlElement("field")] public List<DCTFIELD> fields = new List<DCTFIELD>();
    [XmlElement("key")] public List<DCTKEY> keys = new List<DCTKEY>();

    public DCTFIELD getField(string fieldName) {
      // Returns null when no field matches; with names differing only in case, the first in list
      // order wins.
      return fields.FirstOrDefault(f => f.name.Equals(fieldName, StringComparison.OrdinalIgnoreCase));
    }
  }

  /// <summary>
  /// The data dictionary of a company or system database, read from the database's own catalog.
  /// Key 0 of each table is its primary key; a table without one has no keys.
  /// </summary>
  [XmlRoot("dictionary")]
  public class Datadict {
    /// <summary>
    /// Read adds tables in the catalog query's TABLE_NAME order.
    /// </summary>
    [XmlElement("table")] public List<DCTTABLE> tables = new List<DCTTABLE>();

    public DCTTABLE getTable(string tableName) {
      return tables.FirstOrDefault(t => t.name.Equals(tableName, StringComparison.OrdinalIgnoreCase));
    }

    /// <summary>
    /// A Sage 300 database holds CSCOM (a company) or CSSEC (a system database). An empty database
    /// counts too: Database Setup creates it empty, ready for a load.
    /// </summary>
    public static bool IsAccpacDatabase(SqlConnection conn) {
      using (SqlCommand cmd = conn.CreateCommand()) {
        // The aggregates always yield exactly one row. With no base tables, COUNT is 0 and SUM is
        // NULL, and the || test returns true before column 0 is ever converted.
        cmd.CommandText = "SELECT SUM(CASE WHEN TABLE_NAME IN ('CSCOM','CSSEC') THEN 1 ELSE 0 END), COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE='BASE TABLE'";
        using (SqlDataReader rdr = cmd.ExecuteReader()) {
          rdr.Read();
          int total = Convert.ToInt32(rdr.GetValue(1));
          return total == 0 || Convert.ToInt32(rdr.GetValue(0)) > 0;
        }
      }
    }

    public static Datadict Read(SqlConnection conn) {
      Datadict dict = new Datadict();
      Dictionary<string, DCTTABLE> byName = new Dictionary<string, DCTTABLE>(StringComparer.OrdinalIgnoreCase);
      using (SqlCommand cmd = conn.CreateCommand()) {
        cmd.CommandText = "SELECT TABLE_NAME, COLUMN_NAME, DATA_TYPE, CHARACTER_MAXIMUM_LENGTH, NUMERIC_PRECISION, NUMERIC_SCALE FROM INFORMATION_SCHEMA.COLUMNS ORDER BY TABLE_NAME, ORDINAL_POSITION";
        using (SqlDataReader rdr = cmd.ExecuteReader()) {
          while (rdr.Read()) {
            string tableName = rdr.GetString(0);
            DCTTABLE table;
            // byName ignores case like getTable, and lets each table be found in one step while
            // dict.tables keeps the query order.
            if (!byName.TryGetValue(tableName, out table)) {
              table = new DCTTABLE { name = tableName };
              byName.Add(tableName, table);
              dict.tables.Add(table);
            }
            table.fields.Add(new DCTFIELD {
              name = rdr.GetString(1), type = rdr.GetString(2).ToLowerInvariant(),
              length = rdr.IsDBNull(3) ? 0 : Convert.ToInt32(rdr.GetValue(3)),
              precision = rdr.IsDBNull(4) ? 0 : Convert.ToInt32(rdr.GetValue(4)),
              scale = rdr.IsDBNull(5) ? 0 : Convert.ToInt32(rdr.GetValue(5))
            });
          }
        }
        // The same command is reused only after the first reader has been disposed. Ordering by
        // ORDINAL_POSITION puts key segments in key order.
        cmd.CommandText = "SELECT k.TABLE_NAME, k.COLUMN_NAME FROM INFORMATION_SCHEMA.TABLE_CONSTRAINTS tc JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE k ON k.CONSTRAINT_NAME=tc.CONSTRAINT_NAME AND k.TABLE_NAME=tc.TABLE_NAME WHERE tc.CONSTRAINT_TYPE='PRIMARY KEY' ORDER BY k.TABLE_NAME, k.ORDINAL_POSITION";
        using (SqlDataReader rdr = cmd.ExecuteReader()) {
          while (rdr.Read()) {
            DCTTABLE table;
            if (byName.TryGetValue(rdr.GetString(0), out table)) {
              // Key 0 is created on a table's first primary-key column, so a table with no primary
              // key keeps an empty keys list.
              if (table.keys.Count == 0)
                table.keys.Add(new DCTKEY());
              table.keys[0].segments.Add(rdr.GetString(1));
            }
          }
        }
      }
      return dict;
    }
  }

  /// <summary>
  /// A dump of one database: &lt;folder&gt;/&lt;orgID&gt;.DCT holds its dictionary and
  /// &lt;folder&gt;/&lt;orgID&gt;/ one data file per table.
  /// </summary>
  public class Dataset {
    public enum DataFormat { CSV }

    private readonly string _folder;
    private readonly string _orgID;
    /// <summary>
    /// Filled on the first Dictionary access and reused afterwards, so later changes to the file
    /// are not seen.
    /// </summary>
    private Datadict _dict;

    public Dataset(string folder, string orgID) {
      _folder = folder;
      _orgID = orgID;
    }

    public string DictionaryPath {
      // For example, folder D and orgID ABC give D/ABC.DCT, and the data goes in D/ABC/.
      get { return Path.Combine(_folder, _orgID + ".DCT"); }
    }

    public string DataFolder {
      get { return Path.Combine(_folder, _orgID); }
    }

    public Datadict Dictionary {
      get {
        if (_dict == null) {
          // A missing or malformed file throws here, on first access.
          using (StreamReader reader = new StreamReader(DictionaryPath))
            _dict = (Datadict)new XmlSerializer(typeof(Datadict)).Deserialize(reader);
        }
        return _dict;
      }
    }

    /// <summary>
    /// The dumped table's dictionary entry, or null when the dump has no such table.
    /// </summary>
    public DCTTABLE getTable(string tableName) {
      return Dictionary.getTable(tableName);
    }

    public string DataFilePath(string tableName) {
      return Path.Combine(DataFolder, tableName + ".csv");
    }
  }

  /// <summary>
  /// Dumps a database to a Dataset and loads one back, straight through SQL. Both report progress
  /// under the meter title and return false on any failure, leaving the logging to the caller.
  /// </summary>
  public class Database {

    public bool Dump(SqlConnection conn, string meterTitle, string database, string folder, string orgID, Dataset.DataFormat format) {
      try {
        Dataset ds = new Dataset(folder, orgID);
        Datadict dict = Datadict.Read(conn);
        // Also creates the parent folder that DictionaryPath needs, and does nothing if it already
        // exists.
        Directory.CreateDirectory(ds.DataFolder);
        using (StreamWriter writer = new StreamWriter(ds.DictionaryPath))
          new XmlSerializer(typeof(Datadict)).Serialize(writer, dict);
        foreach (DCTTABLE table in dict.tables) {
          Trace.WriteLine(String.Format("{0}: {1}", meterTitle, table.name));
          using (SqlCommand cmd = conn.CreateCommand()) {
            // Columns are selected in dictionary order, so the values array lines up with the
            // header written below.
            cmd.CommandText = String.Format("SELECT {0} FROM [{1}]", String.Join(", ", table.fields.Select(f => "[" + f.name + "]")), table.name);
            cmd.CommandTimeout = 0;
            using (SqlDataReader rdr = cmd.ExecuteReader())
            using (StreamWriter writer = new StreamWriter(ds.DataFilePath(table.name), false, new UTF8Encoding(false))) {
              // The header holds bare field names; LoadRows maps values to columns by these names,
              // not by position.
              writer.WriteLine(String.Join(",", table.fields.Select(f => f.name)));
              object[] values = new object[table.fields.Count];
              while (rdr.Read()) {
                rdr.GetValues(values);
                // For example, the values 5, NULL and a give the line "5",,"a".
                writer.WriteLine(String.Join(",", values.Select(ToCsv)));
              }
            }
          }
        }
        return true;
      }
      catch (Exception) {
        // Files written before the failure are left in place.
        return false;
      }
    }

    /// <summary>
    /// Replaces the rows of every dumped table in the connection's database, creating the tables
    /// that are missing. Restored as another ID, the company record takes that ID. batchSize rows
    /// are committed at a time; 0 commits each table whole.
    /// </summary>
    public bool Load(SqlConnection conn, string meterTitle, string database, string folder, string orgID, string orgIDRestoreAs, int batchSize) {
      try {
        Dataset ds = new Dataset(folder, orgID);
        // Read once before the loop to decide, per table, whether to create it or only empty it.
        Datadict existing = Datadict.Read(conn);
        foreach (DCTTABLE table in ds.Dictionary.tables) {
          Trace.WriteLine(String.Format("{0}: {1}", meterTitle, table.name));
          if (existing.getTable(table.name) == null)
            Execute(conn, CreateTableSql(table));
          else
            Execute(conn, String.Format("DELETE FROM [{0}]", table.name));
          LoadRows(conn, table, ds.DataFilePath(table.name), batchSize);
        }
        DCTTABLE company = ds.getTable("CSCOM");
        // For example, orgID ABC restored as XYZ sets ORGID to XYZ in every CSCOM row. Nothing
        // changes when the IDs are equal or the dump lacks CSCOM or its ORGID column.
        if (orgIDRestoreAs != orgID && company != null && company.getField("ORGID") != null) {
          using (SqlCommand cmd = conn.CreateCommand()) {
            cmd.CommandText = "UPDATE [CSCOM] SET [ORGID]=@orgID";
            cmd.Parameters.AddWithValue("@orgID", orgIDRestoreAs);
            cmd.ExecuteNonQuery();
          }
        }
        return true;
      }
      catch (Exception) {
        return false;
      }
    }

    private static string CreateTableSql(DCTTABLE table) {
      // Every column is NOT NULL. Table T with A int, B char(4) and key A gives CREATE TABLE [T]
      // ([A] int NOT NULL, [B] char(4) NOT NULL, PRIMARY KEY ([A])).
      string sql = String.Format("CREATE TABLE [{0}] ({1}", table.name, String.Join(", ", table.fields.Select(f => String.Format("[{0}] {1} NOT NULL", f.name, f.SqlType()))));
      if (table.keys.Count > 0)
        sql += String.Format(", PRIMARY KEY ({0})", String.Join(", ", table.keys[0].segments.Select(s => "[" + s + "]")));
      return sql + ")";
    }

    private static void Execute(SqlConnection conn, string sql) {
      using (SqlCommand cmd = new SqlCommand(sql, conn))
        cmd.ExecuteNonQuery();
    }

    private static void LoadRows(SqlConnection conn, DCTTABLE table, string dataFile, int batchSize) {
      using (StreamReader reader = new StreamReader(dataFile)) {
        // The first record is the header. An empty file gives a null record, which makes
        // ParseCsvLine throw, and Load then returns false.
        List<string> header = ParseCsvLine(ReadRecord(reader));
        // Types come from the dumped dictionary. A header name not in it gives a null entry.
        List<DCTFIELD> fields = header.Select(table.getField).ToList();
        string sql = String.Format("INSERT INTO [{0}] ({1}) VALUES ({2})", table.name,
          String.Join(", ", header.Select(h => "[" + h + "]")), String.Join(", ", header.Select((h, i) => "@p" + i)));
        Execute(conn, "BEGIN TRANSACTION");
        int rows = 0;
        string line;
        while ((line = ReadRecord(reader)) != null) {
          List<string> values = ParseCsvLine(line);
          using (SqlCommand cmd = new SqlCommand(sql, conn)) {
            // Values are read by header position, so a record with fewer values than the header
            // throws.
            for (int i = 0; i < fields.Count; ++i)
              cmd.Parameters.AddWithValue("@p" + i, FromCsv(values[i], fields[i]));
            cmd.ExecuteNonQuery();
          }
          // rows is only counted when batchSize is positive. With batchSize 500, commits follow
          // rows 500, 1000 and so on.
          if (batchSize > 0 && ++rows % batchSize == 0) {
            Execute(conn, "COMMIT TRANSACTION");
            Execute(conn, "BEGIN TRANSACTION");
          }
        }
        // Commits the rows after the last full batch, and also runs when the file holds no data
        // rows.
        Execute(conn, "COMMIT TRANSACTION");
      }
    }

    private static string ToCsv(object value) {
      string s;
      // NULL is written as an empty unquoted field, which ParseCsvLine reads back as null. An
      // empty string is written as "" and stays an empty string.
      if (value == null || value is DBNull)
        return String.Empty;
      else if (value is DateTime)
        s = ((DateTime)value).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture);
      else if (value is byte[])
        s = Convert.ToBase64String((byte[])value);
      else if (value is bool)
        s = (bool)value ? "1" : "0";
      else
        s = Convert.ToString(value, CultureInfo.InvariantCulture);
      // Embedded quotes are doubled, so a"b becomes "a""b".
      return "\"" + s.Replace("\"", "\"\"") + "\"";
    }

    private static object FromCsv(string s, DCTFIELD field) {
      if (s == null)
        return DBNull.Value;
      switch (field.type) {
        case "decimal": case "numeric": case "money": case "smallmoney":
          return Decimal.Parse(s, CultureInfo.InvariantCulture);
        case "smallint": return Int16.Parse(s, CultureInfo.InvariantCulture);
        case "int": return Int32.Parse(s, CultureInfo.InvariantCulture);
        case "bigint": return Int64.Parse(s, CultureInfo.InvariantCulture);
        case "tinyint": return Byte.Parse(s, CultureInfo.InvariantCulture);
        case "float": return Double.Parse(s, CultureInfo.InvariantCulture);
        case "real": return Single.Parse(s, CultureInfo.InvariantCulture);
        // Any text other than 1 gives false.
        case "bit": return s == "1";
        case "datetime": case "smalldatetime": case "date": case "datetime2":
          return DateTime.Parse(s, CultureInfo.InvariantCulture);
        case "binary": case "varbinary": case "image":
          return Convert.FromBase64String(s);
        // Character and other unlisted types are passed as the string itself.
        default:
          return s;
      }
    }

    /// <summary>
    /// One CSV record: a quoted value may go on over several lines.
    /// </summary>
    private static string ReadRecord(StreamReader reader) {
      string record = reader.ReadLine();
      // An odd quote count means a quoted value is still open. Doubled quotes add two and keep the
      // parity. For example, "1","a followed by b" joins into "1","a\nb".
      while (record != null && record.Count(c => c == '"') % 2 == 1) {
        string next = reader.ReadLine();
        if (next == null)
          break;
        // ReadLine also ends lines at \r\n, so such a break inside a value comes back as \n.
        record += "\n" + next;
      }
      return record;
    }

    /// <summary>
    /// Splits one CSV record; a quoted field may hold commas and doubled quotes, and an empty
    /// unquoted field is null.
    /// </summary>
    private static List<string> ParseCsvLine(string line) {
      List<string> values = new List<string>();
      int i = 0;
      while (true) {
        // After each field, i points at the separating comma or at the end. For example, "5",,"a"
        // splits into 5, null and a.
        if (i < line.Length && line[i] == '"') {
          StringBuilder sb = new StringBuilder();
          ++i;
          while (i < line.Length) {
            if (line[i] == '"') {
              // A quote followed by another quote is a literal quote. A lone quote closes the
              // field.
              if (i + 1 < line.Length && line[i + 1] == '"') { sb.Append('"'); i += 2; }
              else { ++i; break; }
            }
            else
              sb.Append(line[i++]);
          }
          values.Add(sb.ToString());
        }
        else {
          // An unquoted field runs to the next comma or to the end of the line.
          int end = line.IndexOf(',', i);
          string raw = end < 0 ? line.Substring(i) : line.Substring(i, end - i);
          values.Add(raw.Length == 0 ? null : raw);
          i = end < 0 ? line.Length : end;
        }
        // Any character other than a comma after a field ends the record. A trailing comma, as in
        // "a", adds a final null.
        if (i >= line.Length || line[i] != ',')
          return values;
        ++i;
      }
    }
  }

}
