/*
 * Checks unit-of-measure fields against ICUNIT for the item on the same row. Each ic_itemuom
 * element names, through itemno, one of the table's ic_item elements. That element supplies the
 * item column, its formatting rule and its label. A query returns rows whose item/unit pair has no
 * ICUNIT entry, and they are logged. Tables are walked until cancellation, with
 * TestProlog/TestEpilog around each table.
 */
using LansaTra.DBToolsLib;
using System;
using System.Data.SqlClient;

namespace LansaTra.DBTestLib {

  class ICItemUOMTest : BaseTest {

    public override bool performTests() {
      bool success = true;
      foreach (TableElement t in app.appDesc.tables) {
        if (cntxt.cancelled)
          break;
        if (doTestICItemUOMs(t))
          success &= TestICItemUOMs(t);
      }
      return success;
    }

    private bool doTestICItemUOMs(TableElement t) {
      if ((t == null) || (t.icItemUOMs == null) || (t.icItemUOMs.Length == 0))
        return false;
      return true;
    }

    /// <summary>
    /// Returns the first ic_item element whose field matches itemno, ignoring case. It returns null
    /// when there is no match or the table has no ic_item elements.
    /// </summary>
    private ICItemElement getICItemElement(TableElement t, string itemno) {
      if (t.icItems == null)
        return null;
      foreach (ICItemElement e in t.icItems)
        if (e.field.Equals(itemno, StringComparison.InvariantCultureIgnoreCase))
          return e;
      return null;
    }

    private bool TestICItemUOMs(TableElement t) {
      string outMsg = String.Format("Checking I/C units of measure for table {0} - {1}...", t.name, t.description);
      TestProlog(outMsg);
      DCTTABLE dct = cntxt.lookupTableInDictionary(t.name);
      if (dct == null) {
        cntxt.AppendLine(2, String.Format("ERROR: Table {0} does not exist in data dictionary.", t.name));
        runtimeError = true;
        TestEpilog();
        return true;
      }

      foreach (ICItemUOMElement e in t.icItemUOMs) {
        numTests++;
        ICItemElement icItemElement = getICItemElement(t, e.itemno);
        // A UOM element whose itemno names no ic_item field logs an error, sets runtimeError and
        // is skipped.
        if (icItemElement == null) {
          cntxt.AppendLine(2, String.Format("ERROR: Invalid 'itemno' value in <ic_itemuom> element for table {0}.", t.name));
          runtimeError = true;
          continue;
        }
        // Both the item and the unit columns are aliased so the message can quote the pair.
        string sSelectFields = String.Format("{0}, {1}.[{2}] as [IC_ITEMNO_VALUE], {1}.[{3}] as [IC_ITEMUOM_VALUE]",
          cntxt.getLogFields(t, t.alias), t.alias, icItemElement.field, e.uom);
        string sSubJoinFields;
        string sComputedFilter = t.computedFilter;
        if (!string.IsNullOrWhiteSpace(e.filter)) {
          string sElementFilter = cntxt.ReplaceRelativeAliases(t, e.filter);
          if (!string.IsNullOrWhiteSpace(sComputedFilter))
            sComputedFilter += " AND ";
          sComputedFilter += "(" + sElementFilter + ")";
        }
        // When allow_null parses as true, single-space unit values are excluded; blank item values
        // are not filtered here.
        if (AllowNullHelpers.parse(e.allowNull)) {
          if (!string.IsNullOrWhiteSpace(sComputedFilter))
            sComputedFilter += " AND ";
          sComputedFilter += String.Format("(NOT {0}.[{1}]=' ')", t.alias, e.uom);
        }
        // Formatting comes from the referenced item element. "yes" and "mixed" both strip format
        // characters before comparing ITEMNO, and "no" compares the raw value. Other values skip
        // the element.
        switch (icItemElement.formatted) {
          case ("yes"):
          case ("mixed"):
            sSubJoinFields = String.Format("SELECT [UNIT] FROM [ICUNIT] WHERE [ITEMNO]=dbo.fnStripItemNumFormatChars({0}.[{1}]) AND [UNIT]={0}.[{2}]",
                     t.alias, icItemElement.field, e.uom);
            break;
          case ("no"):
            sSubJoinFields = String.Format("SELECT [UNIT] FROM [ICUNIT] WHERE [ITEMNO]={0}.[{1}] AND [UNIT]={0}.[{2}]",
                     t.alias, icItemElement.field, e.uom);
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
              // Example message: "<row>: Unit 'EA' not defined for Item 'A-100'.", using both
              // element labels.
              string sMsg = String.Format("{0}: {1} '{2}' not defined for {3} '{4}'.",
                cntxt.getLogFieldValues(t, oRdr), e.label, TestContext.rdrGetFieldAsString(oRdr, "IC_ITEMUOM_VALUE"), icItemElement.label, TestContext.rdrGetFieldAsString(oRdr, "IC_ITEMNO_VALUE"));
              cntxt.AppendLine(2, sMsg);
              if (maxErrorsLogged(++errCount))
                break;
            }
            sumErrorsLogged(errCount);
          }
        }
        catch (Exception ex) {
          // The failing SQL and message are logged, and the next UOM element still runs.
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
