using LansaTra.DBToolsLib;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Globalization;
using System.Linq;
using System.Text;

namespace LansaTra.DBTestLib {

  /// <summary>
  /// An active application of the company: its ID and version (CSAPP) and its description.
  /// </summary>
  public class AppInfo {
    public string id;
    public string version;
    public AppDescriptor appDesc = new AppDescriptor();
    public bool deleteOrphans;
  }

  public class CompanyInfo {
    public string OrgID = String.Empty;
    public string Name = String.Empty;
    public string HomeCurrency = String.Empty;
    public int HomeCurDecimals = 2;
  }

  /// <summary>
  /// The last posting sequences of each batch type that were sent to the G/L.
  /// </summary>
  public class SubledgerInfo {
    public decimal LastInvcToGL;
    public decimal LastPaymToGL;
    public decimal LastAdjToGL;
    public decimal LastRfndToGL;
    public decimal LastRvalToGL;
  }

  /// <summary>
  /// What every check of one run shares: the open connection, the company, its dictionary and
  /// active applications, and the log. Fault lines (level 2) are logged as "E: ", lines telling that
  /// a check could not run as "W: ", and details (level 3) under the fault they belong to.
  /// </summary>
  public class TestContext {
    public SqlConnection conn;
    public bool cancelled;
    public int maxErrors = 100;
    public string earliestFiscalYear;
    public bool testCompletedTransactions;
    public CompanyInfo companyInfo = new CompanyInfo();
    public SubledgerInfo apInfo = new SubledgerInfo();
    public SubledgerInfo arInfo = new SubledgerInfo();
    public Dictionary<string, AppInfo> activeApps = new Dictionary<string, AppInfo>();
    public Datadict dictionary = new Datadict();
    public LanguageDictionary labels = new LanguageDictionary();
    public Func<TestEvent, bool> callback;
    public int warnings;
    public readonly StringBuilder log = new StringBuilder();

    public void AppendLine() {
      log.AppendLine();
    }

    public void AppendLine(int level, string text) {
      string prefix;
      if (level < 2)
        prefix = String.Empty;
      else if (level > 2)
        prefix = "     ";
      else if (text.StartsWith("ERROR:") || text.StartsWith("DESCRIPTOR ERROR:")) {
        prefix = "W: ";
        warnings++;
      }
      else if (text.StartsWith("###"))
        prefix = "   ";
      else
        prefix = "E: ";
      log.AppendLine(prefix + text);
    }

    /// <summary>
    /// Tells the caller how the run goes; an answer of false cancels it.
    /// </summary>
    public void Report(TestEventID eventId, string msg) {
      if (callback != null && !callback(new TestEvent { eventId = eventId, databaseName = conn.Database, msg = msg }))
        cancelled = true;
    }

    public bool isAppActive(string appId) {
      return activeApps.ContainsKey(appId);
    }

    public DCTTABLE lookupTableInDictionary(string tableName) {
      return dictionary.getTable(tableName);
    }

    public TableElement lookupTableElement(string tableName) {
      return activeApps.Values.SelectMany(a => a.appDesc.tables).FirstOrDefault(t => t.name.Equals(tableName, StringComparison.OrdinalIgnoreCase));
    }

    public string ReplaceRelativeAliases(TableElement t, string s) {
      return s == null ? null : s.Replace("@.", t.alias + ".");
    }

    /// <summary>
    /// The fields that name a row of the table in the log: the segments of its key 0.
    /// </summary>
    public string getLogFields(TableElement t, string alias) {
      return getKeyFields(lookupTableInDictionary(t.name), 0, alias);
    }

    public string getLogFieldValues(TableElement t, SqlDataReader rdr) {
      DCTKEY key = lookupTableInDictionary(t.name).keys[0];
      return String.Join(", ", key.segments.Select((field, i) => String.Format("{0} [{1}]", labels.GetLabel(t.name, field), rdrGetFieldAsString(rdr, i))));
    }

    /// <summary>
    /// The segments of key keyIndex as a select list, each qualified by prefix when one is given.
    /// </summary>
    public static string getKeyFields(DCTTABLE table, int keyIndex, string prefix) {
      return String.Join(", ", table.keys[keyIndex].segments.Select(s => String.IsNullOrEmpty(prefix) ? "[" + s + "]" : prefix + ".[" + s + "]"));
    }

    /// <summary>
    /// The count values that follow the first offset columns, joined by commas.
    /// </summary>
    public static string getKeyFieldValues(SqlDataReader rdr, int count, int offset) {
      return String.Join(", ", Enumerable.Range(offset, count).Select(i => rdrGetFieldAsString(rdr, i)));
    }

    public static string rdrGetFieldAsString(SqlDataReader rdr, int ordinal) {
      if (rdr.IsDBNull(ordinal))
        return String.Empty;
      return Convert.ToString(rdr.GetValue(ordinal), CultureInfo.InvariantCulture).TrimEnd();
    }

    public static string rdrGetFieldAsString(SqlDataReader rdr, string name) {
      return rdrGetFieldAsString(rdr, rdr.GetOrdinal(name));
    }

    public static string rdrGetString(SqlDataReader rdr, string name) {
      int i = rdr.GetOrdinal(name);
      return rdr.IsDBNull(i) ? String.Empty : rdr.GetString(i);
    }

    public static decimal rdrGetDecimal(SqlDataReader rdr, string name) {
      int i = rdr.GetOrdinal(name);
      return rdr.IsDBNull(i) ? 0m : Convert.ToDecimal(rdr.GetValue(i), CultureInfo.InvariantCulture);
    }

    public static int rdrGetInt32(SqlDataReader rdr, string name) {
      int i = rdr.GetOrdinal(name);
      return rdr.IsDBNull(i) ? 0 : Convert.ToInt32(rdr.GetValue(i), CultureInfo.InvariantCulture);
    }
  }

}
