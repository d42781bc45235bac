/*
 * Checks G/L account fields against the GLAMF account master. For each gl_account element of a
 * table, it builds a query returning rows whose account value matches no GLAMF account, and logs
 * them. Tables are walked until cancellation. Each pass is bracketed by TestProlog/TestEpilog, and
 * runtime failures set runtimeError.
 */
using LansaTra.DBToolsLib;
using System;
using System.Data.SqlClient;

namespace LansaTra.DBTestLib {

  class GLAccountTest : BaseTest {

    public override bool performTests() {
      bool success = true;
      foreach (TableElement t in app.appDesc.tables) {
        if (cntxt.cancelled)
          break;
        if (doTestGLAccounts(t))
          success &= TestGLAccounts(t);
      }
      return success;
    }

    private bool doTestGLAccounts(TableElement t) {
      // GLAMF itself is never checked against itself. Tables without gl_account elements are
      // skipped.
      if ((t == null) || (t.name.Equals("GLAMF")) || (t.glAccounts == null) || (t.glAccounts.Length == 0))
        return false;
      return true;
    }

    private bool TestGLAccounts(TableElement t) {
      string outMsg = String.Format("Checking G/L accounts for table {0} - {1}...", t.name, t.description);
      TestProlog(outMsg);
      DCTTABLE dct = cntxt.lookupTableInDictionary(t.name);
      if (dct == null) {
        cntxt.AppendLine(2, String.Format("ERROR: Table {0} does not exist in data dictionary.", t.name));
        runtimeError = true;
        TestEpilog();
        return true;
      }

      foreach (GLAccountElement e in t.glAccounts) {
        numTests++;
        // The account column is aliased GL_ACCOUNT_VALUE so the message can read it by name,
        // whatever the source field is called.
        string sSelectFields = String.Format("{0}, {1}.[{2}] as [GL_ACCOUNT_VALUE]", cntxt.getLogFields(t, t.alias), t.alias, e.field);
        string sSubJoinFields;
        string sComputedFilter = t.computedFilter;
        if (!string.IsNullOrWhiteSpace(e.filter)) {
          string sElementFilter = cntxt.ReplaceRelativeAliases(t, e.filter);
          if (!string.IsNullOrWhiteSpace(sComputedFilter))
            sComputedFilter += " AND ";
          sComputedFilter += "(" + sElementFilter + ")";
        }
        // When allow_null parses as true, rows whose field is a single space are excluded before
        // the existence check.
        if (AllowNullHelpers.parse(e.allowNull)) {
          if (!string.IsNullOrWhiteSpace(sComputedFilter))
            sComputedFilter += " AND ";
          sComputedFilter += String.Format("(NOT {0}.[{1}]=' ')", t.alias, e.field);
        }
        // "formatted" picks the match: "yes" compares ACCTFMTTD, "no" compares ACCTID, and "mixed"
        // accepts either. Any other value, including null, logs an error and skips the element.
        switch(e.formatted) {
          case ("yes"):
            sSubJoinFields = String.Format("SELECT [ACCTID] FROM [GLAMF] WHERE [ACCTFMTTD]={0}.[{1}]", t.alias, e.field);
            break;
          case ("mixed"):
            sSubJoinFields = String.Format("SELECT [ACCTID] FROM [GLAMF] WHERE (([ACCTID]={0}.[{1}]) OR ([ACCTFMTTD]={0}.[{1}]))", t.alias, e.field);
            break;
          case ("no"):
            sSubJoinFields = String.Format("SELECT [ACCTID] FROM [GLAMF] WHERE [ACCTID]={0}.[{1}]", t.alias, e.field);
            break;
          default:
            cntxt.AppendLine(2, String.Format("ERROR: Unhandled 'formatted' value in <gl_account> element for table {0}.", t.name));
            runtimeError = true;
            continue;
        }
        if (!string.IsNullOrWhiteSpace(sComputedFilter))
          sComputedFilter += " AND ";
        sComputedFilter += "NOT EXISTS (" + sSubJoinFields + ")";
        string sSQL = String.Format("SELECT {0} FROM [{1}] {2} {3} WHERE {4}",
            sSelectFields, t.name, t.alias, t.computedJoins, sComputedFilter);
        SqlDataReader oRdr = null;
        try {
          SqlCommand cmd = cntxt.conn.CreateCommand();
          cmd.CommandText = sSQL;
          cmd.CommandTimeout = 0;
          oRdr = cmd.ExecuteReader();
          string sLabel = "G/L Account";
          // A blank label falls back to "G/L Account".
          if (!string.IsNullOrWhiteSpace(e.label))
            sLabel = e.label;
          if (oRdr != null) {
            int errCount = 0;
            while (oRdr.Read()) {
              string sMsg = String.Format("{0}: {1} '{2}' does not exist.",
                cntxt.getLogFieldValues(t, oRdr), sLabel, TestContext.rdrGetFieldAsString(oRdr, "GL_ACCOUNT_VALUE"));
              cntxt.AppendLine(2, sMsg);
              if (maxErrorsLogged(++errCount))
                break;
            }
            sumErrorsLogged(errCount);
          }
        }
        catch (Exception ex) {
          // A failed query is logged with its SQL text, and the loop continues with the next
          // element.
          cntxt.AppendLine(2, "ERROR: " + sSQL);
          cntxt.AppendLine(2, "ERROR: " + ex.Message);
          runtimeError = true;
        }
        finally {
          if (oRdr != null)
            oRdr.Close();
        }
      }
      TestEpilog();
      return true;
    }

  }

}
