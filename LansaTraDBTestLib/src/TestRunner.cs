/*
 * Checks one company database for data integrity and reports progress through the caller's
 * callback. Run first loads the data dictionary, the embedded labels and the company's own tables
 * into one shared TestContext. If any of that throws, it reports tstComplete with the message and
 * returns false. It then creates, for each active application, each generic test and any
 * application-specific test found by name, and gives each one the shared context and that
 * application. Their test and error counts are added into the caller's TestResults, and the log
 * goes to the file only if errors or warnings were found.
 */
using LansaTra.DBToolsLib;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml.Serialization;

namespace LansaTra.DBTestLib {

  public enum TestEventID { tstInit, tstFieldExample, tstLengthMin, tstLengthMax, tstKey, tstComplete }

  /// <summary>
  /// A step of a run, reported to the caller's callback.
  /// </summary>
  public class TestEvent {
    public TestEventID eventId;
    public string databaseName;
    public string msg;
  }

  public class TestResults {
    public int totalTests;
    public int totalErrors;
    public int totalWarnings;
    public bool cancelled;
  }

  /// <summary>
  /// Runs the data integrity checks on one company database: the generic checks over each active
  /// application's description, then that application's own checks.
  /// </summary>
  public static class TestRunner {
    /// <summary>
    /// Every active application runs these tests in this order. Each type must derive from BaseTest
    /// and have a public parameterless constructor, since Run creates it with
    /// Activator.CreateInstance.
    /// </summary>
    private static readonly Type[] GenericTests = { typeof(ForeignKeyTest), typeof(GLAccountTest), typeof(ICItemTest), typeof(ICItemUOMTest), typeof(ICWeightUOMTest) };

    /// <summary>
    /// Writes the log to logFile only when something was found. clean deletes the orphans that the
    /// checks can delete. Returns false when the company could not be read.
    /// </summary>
    public static bool Run(SqlConnection conn, bool clean, string logFile, Func<TestEvent, bool> callback, TestResults results) {
      TestContext cntxt = new TestContext { conn = conn, callback = callback };
      cntxt.Report(TestEventID.tstInit, "Reading the data dictionary...");
      try {
        cntxt.dictionary = Datadict.Read(conn);
        cntxt.labels = (LanguageDictionary)new XmlSerializer(typeof(LanguageDictionary)).Deserialize(OpenResource("Labels.xml"));
        ReadCompany(cntxt, clean);
      }
      catch (Exception ex) {
        cntxt.Report(TestEventID.tstComplete, ex.Message);
        return false;
      }
      cntxt.AppendLine(0, String.Format("Data integrity check of {0} ({1}) on {2:yyyy-MM-dd HH:mm}", cntxt.companyInfo.OrgID, conn.Database, DateTime.Now));
      foreach (AppInfo app in cntxt.activeApps.Values) {
        // For an application id such as AR, the class looked up is
        // LansaTra.DBTestLib.AppSpecificTests_AR. When no such type is found, only the generic
        // tests run.
        Type specific = Type.GetType(typeof(TestRunner).Namespace + ".AppSpecificTests_" + app.id);
        foreach (Type testType in specific == null ? GenericTests : GenericTests.Concat(new[] { specific })) {
          // Cancellation is checked only between tests, so a running test finishes first. Later
          // applications still loop but start nothing.
          if (cntxt.cancelled)
            break;
          BaseTest test = (BaseTest)Activator.CreateInstance(testType);
          test.cntxt = cntxt;
          test.app = app;
          // A failing test is logged and the run goes on with the next one. The counts that test
          // gathered before it threw are still added below.
          try {
            test.performTests();
          }
          catch (Exception ex) {
            cntxt.AppendLine(2, String.Format("ERROR: {0} ({1}): {2}", testType.Name, app.id, ex.Message));
          }
          results.totalTests += test.numTests;
          results.totalErrors += test.numErrors;
        }
      }
      // Warnings are tallied in the shared context across all tests, so they are assigned here.
      // Tests and errors, by contrast, are added to whatever the results already held.
      results.totalWarnings = cntxt.warnings;
      results.cancelled = cntxt.cancelled;
      // When nothing was found no file is written, so an older log at that path stays as it was.
      if (results.totalErrors > 0 || results.totalWarnings > 0)
        File.WriteAllText(logFile, cntxt.log.ToString());
      cntxt.Report(TestEventID.tstComplete, String.Format("{0} errors, {1} warnings", results.totalErrors, results.totalWarnings));
      return true;
    }

    private static Stream OpenResource(string name) {
      return Assembly.GetExecutingAssembly().GetManifestResourceStream(typeof(TestRunner).Namespace + ".Descriptors." + name);
    }

    /// <summary>
    /// The company (CSCOM), its home currency's decimals (CSCCD), its active applications (CSAPP)
    /// and the subledgers' G/L posting sequences (APOPT, AROPT), each when the table exists.
    /// </summary>
    private static void ReadCompany(TestContext cntxt, bool clean) {
      // Query skips any table absent from the data dictionary, leaving the matching context fields
      // at their defaults.
      Query(cntxt, "CSCOM", "SELECT ORGID, CONAME, HOMECUR FROM CSCOM", rdr => {
        cntxt.companyInfo.OrgID = rdr.GetString(0).TrimEnd();
        cntxt.companyInfo.Name = rdr.GetString(1).TrimEnd();
        cntxt.companyInfo.HomeCurrency = rdr.GetString(2).TrimEnd();
      });
      // This binds HomeCurrency as @p0, so it must run after the CSCOM query fills it.
      Query(cntxt, "CSCCD", "SELECT DECIMALS FROM CSCCD WHERE CURID=@p0", rdr => cntxt.companyInfo.HomeCurDecimals = Convert.ToInt32(rdr.GetValue(0)), cntxt.companyInfo.HomeCurrency);
      Query(cntxt, "CSAPP", "SELECT SELECTOR, PGMVER FROM CSAPP ORDER BY SELECTOR", rdr => {
        AppInfo app = new AppInfo { id = rdr.GetString(0).TrimEnd(), version = rdr.GetString(1).TrimEnd(), deleteOrphans = clean };
        Stream desc = OpenResource(app.id + ".xml");
        if (desc != null)
          app.appDesc = (AppDescriptor)new XmlSerializer(typeof(AppDescriptor)).Deserialize(desc);
        foreach (TableElement t in app.appDesc.tables) {
          t.computedFilter = cntxt.ReplaceRelativeAliases(t, t.filter);
          t.computedJoins = cntxt.ReplaceRelativeAliases(t, t.joins);
        }
        cntxt.activeApps[app.id] = app;
      });
      ReadSubledger(cntxt, "APOPT", cntxt.apInfo);
      ReadSubledger(cntxt, "AROPT", cntxt.arInfo);
    }

    private static void ReadSubledger(TestContext cntxt, string table, SubledgerInfo info) {
      // AROPT has a fifth column, so for it the SQL is SELECT LSTINVCGL, LSTPAYMGL, LSTADJGL,
      // LSTRVALGL, LSTRFNDGL FROM AROPT. APOPT's FieldCount of four leaves LastRfndToGL untouched.
      Query(cntxt, table, String.Format("SELECT LSTINVCGL, LSTPAYMGL, LSTADJGL, LSTRVALGL{0} FROM {1}", table == "AROPT" ? ", LSTRFNDGL" : String.Empty, table), rdr => {
        info.LastInvcToGL = rdr.GetDecimal(0);
        info.LastPaymToGL = rdr.GetDecimal(1);
        info.LastAdjToGL = rdr.GetDecimal(2);
        info.LastRvalToGL = rdr.GetDecimal(3);
        if (rdr.FieldCount > 4)
          info.LastRfndToGL = rdr.GetDecimal(4);
      });
    }

    private static void Query(TestContext cntxt, string table, string sql, Action<SqlDataReader> onRow, params object[] values) {
      if (cntxt.lookupTableInDictionary(table) == null)
        return;
      using (SqlCommand cmd = cntxt.conn.CreateCommand()) {
        cmd.CommandText = sql;
        // Parameters are named by position, so values[0] binds @p0 and values[1] binds @p1.
        for (int i = 0; i < values.Length; ++i)
          cmd.Parameters.AddWithValue("@p" + i, values[i]);
        // onRow runs once per row, so for the single-value tables a second row would overwrite the
        // first.
        using (SqlDataReader rdr = cmd.ExecuteReader())
          while (rdr.Read())
            onRow(rdr);
      }
    }
  }

}
