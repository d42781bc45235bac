using System;
using System.Data.SqlClient;

namespace LansaTra.DBTestLib {

  /// <summary>
  /// A group of checks run on one application of a company database. numErrors counts the faults
  /// reported, errorsLogged the fault lines written; runtimeError marks a check that could not run.
  /// </summary>
  abstract class BaseTest {
    public TestContext cntxt;
    public AppInfo app;
    public int numTests;
    public int numErrors;
    public int errorsLogged;
    public bool runtimeError;

    public abstract bool performTests();

    protected void TestProlog(string msg) {
      cntxt.AppendLine(1, msg);
      cntxt.Report(TestEventID.tstFieldExample, msg);
    }

    protected void TestEpilog() {
      cntxt.Report(TestEventID.tstKey, String.Empty);
    }

    /// <summary>
    /// True once count fault lines have been logged for one check, the most it logs.
    /// </summary>
    protected bool maxErrorsLogged(int count) {
      return count >= cntxt.maxErrors;
    }

    protected void sumErrorsLogged(int count) {
      numErrors += count;
      errorsLogged += count;
    }

    /// <summary>
    /// Runs one check's query; onRow logs a fault for a row and answers how many it counts.
    /// </summary>
    protected void performTest(string sql, Func<SqlDataReader, int> onRow) {
      numTests++;
      SqlDataReader rdr = null;
      try {
        SqlCommand cmd = cntxt.conn.CreateCommand();
        cmd.CommandText = sql;
        cmd.CommandTimeout = 0;
        rdr = cmd.ExecuteReader();
        int errCount = 0;
        while (rdr.Read()) {
          errCount += onRow(rdr);
          if (maxErrorsLogged(errCount))
            break;
        }
        sumErrorsLogged(errCount);
      }
      catch (Exception ex) {
        cntxt.AppendLine(2, "ERROR: " + sql);
        cntxt.AppendLine(2, "ERROR: " + ex.Message);
        runtimeError = true;
      }
      finally {
        if (rdr != null)
          rdr.Close();
      }
    }
  }

}
