/*
 * Checks weight unit fields against the ICWCOD weight code table. For each element, it builds a
 * query returning rows whose unit matches no WEIGHTUNIT, logs them up to the error cap, and
 * reports failures through runtimeError. Tables are walked until cancellation, with
 * TestProlog/TestEpilog around each table.
 */
using LansaTra.DBToolsLib;
using System;
using System.Data.SqlClient;

namespace LansaTra.DBTestLib {

  class ICWeightUOMTest : BaseTest {

    public override bool performTests() {
      bool success = true;
      foreach (TableElement t in app.appDesc.tables) {
        if (cntxt.cancelled)
          break;
        if (doTestICWeightUOMs(t))
          success &= TestICWeightUOMs(t);
      }
      return success;
    }

    private bool doTestICWeightUOMs(TableElement t) {
      // Only tables with at least one weight UOM element are tested.
      if ((t == null) || (t.icWeightUOMs == null) || (t.icWeightUOMs.Length == 0))
        return false;
      return true;
    }

    private bool TestICWeightUOMs(TableElement t) {
      string outMsg = String.Format("Checking I/C weight units of measure for table {0} - {1}...", t.name, t.description);
      TestProlog(outMsg);
      DCTTABLE dct = cntxt.lookupTableInDictionary(t.name);
      if (dct == null) {
        cntxt.AppendLine(2, String.Format("ERROR: Table {0} does not exist in data dictionary.", t.name));
        runtimeError = true;
        TestEpilog();
        return true;
      }

      foreach (ICWeightUOMElement e in t.icWeightUOMs) {
        numTests++;
        string sSelectFields = String.Format("{0}, {1}.[{2}] as [IC_WEIGHTUOM_VALUE]", cntxt.getLogFields(t, t.alias), t.alias, e.uom);
        // The subquery needs no formatting variants, so it is fixed before the filter is
        // assembled.
        string sSubJoinFields = String.Format("SELECT [WEIGHTUNIT] FROM [ICWCOD] WHERE [WEIGHTUNIT]={0}.[{1}]", t.alias, e.uom);
        string sComputedFilter = t.computedFilter;
        if (!string.IsNullOrWhiteSpace(e.filter)) {
          string sElementFilter = cntxt.ReplaceRelativeAliases(t, e.filter);
          if (!string.IsNullOrWhiteSpace(sComputedFilter))
            sComputedFilter += " AND ";
          sComputedFilter += "(" + sElementFilter + ")";
        }
        // When allow_null parses as true, single-space units are excluded before the existence
        // check.
        if (AllowNullHelpers.parse(e.allowNull)) {
          if (!string.IsNullOrWhiteSpace(sComputedFilter))
            sComputedFilter += " AND ";
          sComputedFilter += String.Format("(NOT {0}.[{1}]=' ')", t.alias, e.uom);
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
          if (oRdr != null) {
            int errCount = 0;
            while (oRdr.Read()) {
              // Each orphan row is reported with its log fields, the element's label and the
              // unknown unit value.
              string sMsg = String.Format("{0}: {1} '{2}' does not exist.",
                cntxt.getLogFieldValues(t, oRdr), e.label, TestContext.rdrGetFieldAsString(oRdr, "IC_WEIGHTUOM_VALUE"));
              cntxt.AppendLine(2, sMsg);
              if (maxErrorsLogged(++errCount))
                break;
            }
            sumErrorsLogged(errCount);
          }
        }
        catch (Exception ex) {
          // Query failures are logged with the SQL text, and the loop moves on to the next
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
