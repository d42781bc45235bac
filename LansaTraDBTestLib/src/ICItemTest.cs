/*
 * Checks item number fields against the ICITEM item master. For each ic_item element of a table,
 * it builds a query returning rows whose item value matches no ICITEM row, and logs them. Tables
 * are walked until cancellation, each pass is bracketed by TestProlog/TestEpilog, and query
 * failures set runtimeError.
 */
using LansaTra.DBToolsLib;
using System;
using System.Data.SqlClient;

namespace LansaTra.DBTestLib {

  class ICItemTest : BaseTest {

    public override bool performTests() {
      bool success = true;
      foreach (TableElement t in app.appDesc.tables) {
        if (cntxt.cancelled)
          break;
        if (doTestICItems(t))
          success &= TestICItems(t);
      }
      return success;
    }

    private bool doTestICItems(TableElement t) {
      // ICITEM itself is skipped, as are tables without ic_item elements.
      if ((t == null) || (t.name.Equals("ICITEM")) || (t.icItems == null) || (t.icItems.Length == 0))
        return false;
      return true;
    }

    private bool TestICItems(TableElement t) {
      string outMsg = String.Format("Checking I/C items for table {0} - {1}...", t.name, t.description);
      TestProlog(outMsg);
      DCTTABLE dct = cntxt.lookupTableInDictionary(t.name);
      if (dct == null) {
        cntxt.AppendLine(2, String.Format("ERROR: Table {0} does not exist in data dictionary.", t.name));
        runtimeError = true;
        TestEpilog();
        return true;
      }

      foreach (ICItemElement e in t.icItems) {
        numTests++;
        string sSelectFields = String.Format("{0}, {1}.[{2}] as [IC_ITEMNO_VALUE]", cntxt.getLogFields(t, t.alias), t.alias, e.field);
        string sSubJoinFields;
        string sComputedFilter = t.computedFilter;
        if (!string.IsNullOrWhiteSpace(e.filter)) {
          string sElementFilter = cntxt.ReplaceRelativeAliases(t, e.filter);
          if (!string.IsNullOrWhiteSpace(sComputedFilter))
            sComputedFilter += " AND ";
          sComputedFilter += "(" + sElementFilter + ")";
        }
        // When allow_null parses as true, single-space item values are excluded.
        if (AllowNullHelpers.parse(e.allowNull)) {
          if (!string.IsNullOrWhiteSpace(sComputedFilter))
            sComputedFilter += " AND ";
          sComputedFilter += String.Format("(NOT {0}.[{1}]=' ')", t.alias, e.field);
        }
        // "yes" compares the formatted FMTITEMNO, "no" compares ITEMNO directly. "mixed" strips
        // format characters with dbo.fnStripItemNumFormatChars, which must exist in the database
        // or the query fails into the catch block. Other values skip the element.
        switch (e.formatted) {
          case ("yes"):
            sSubJoinFields = String.Format("SELECT [ITEMNO] FROM [ICITEM] WHERE [FMTITEMNO]={0}.[{1}]", t.alias, e.field);
            break;
          case ("mixed"):
            sSubJoinFields = String.Format("SELECT [ITEMNO] FROM [ICITEM] WHERE [ITEMNO]=dbo.fnStripItemNumFormatChars({0}.[{1}])", t.alias, e.field);
            break;
          case ("no"):
            sSubJoinFields = String.Format("SELECT [ITEMNO] FROM [ICITEM] WHERE [ITEMNO]={0}.[{1}]", t.alias, e.field);
            break;
          default:
            cntxt.AppendLine(2, String.Format("ERROR: Unhandled 'formatted' value in <ic_item> element for table {0}.", t.name));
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
          if (oRdr != null) {
            int errCount = 0;
            while (oRdr.Read()) {
              // The element's label is used as is; unlike the G/L test, there is no default when
              // it is empty.
              string sMsg = String.Format("{0}: {1} '{2}' does not exist.",
                cntxt.getLogFieldValues(t, oRdr), e.label, TestContext.rdrGetFieldAsString(oRdr, "IC_ITEMNO_VALUE"));
              cntxt.AppendLine(2, sMsg);
              if (maxErrorsLogged(++errCount))
                break;
            }
            sumErrorsLogged(errCount);
          }
        }
        catch (Exception ex) {
          // The SQL text and exception message are both logged, so the query can be rerun by hand.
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
