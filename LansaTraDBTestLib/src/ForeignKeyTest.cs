/*
 * Finds rows whose foreign key values have no matching row in the referenced table, and logs each
 * one. performTests walks the described tables, stops once the context is cancelled, and skips
 * tables without foreign keys. For each key, checkForeignKeys builds one query from several parts:
 * the table's computed filter, the key's own filter, an optional exclusion of "null" key values,
 * and a NOT EXISTS subquery on the referenced table. Each pass is bracketed by
 * TestProlog/TestEpilog. Failures are recorded through runtimeError and the error counts, not
 * through the return value.
 */
using LansaTra.DBToolsLib;
using System;
using System.Data.SqlClient;

namespace LansaTra.DBTestLib {
  class ForeignKeyTest : BaseTest {

    /// <summary>
    /// checkForeignKeys returns true on every path, so success stays true here. Problems show only
    /// in the log, in runtimeError and in the summed error counts.
    /// </summary>
    public override bool performTests() {
      bool success = true;
      foreach (TableElement t in app.appDesc.tables) {
        if (cntxt.cancelled)
          break;
        if (doCheckForeignKeys(t))
          success &= checkForeignKeys(t);
      }
      return success;
    }

    /// <summary>
    /// A table qualifies only when it has at least one foreign key; a null table or a null or empty
    /// list is skipped.
    /// </summary>
    private bool doCheckForeignKeys(TableElement t) {
      if ((t == null) || (t.foreignKeys == null) || (t.foreignKeys.Count <= 0))
        return false;
      return true;
    }

    private bool checkForeignKeys(TableElement t) {
      string outMsg = String.Format("Checking foreign keys for table {0} - {1}...", t.name, t.description);
      TestProlog(outMsg);
      DCTTABLE tableMaster = cntxt.lookupTableInDictionary(t.name);
      // A table missing from the data dictionary is reported, and TestEpilog still runs before
      // returning, so prolog and epilog stay paired.
      if (tableMaster == null) {
        cntxt.AppendLine(2, String.Format("ERROR: Table {0} does not exist in data dictionary.", t.name));
        runtimeError = true;
        TestEpilog();
        return true;
      }

      string sSelectFields = cntxt.getLogFields(t, t.alias);
      foreach (ForeignKeyElement fk in t.foreignKeys) {
        DCTTABLE dctfk = cntxt.lookupTableInDictionary(fk.name);
        if (dctfk != null) {
          // These are the referenced table's key fields, used only as the select list of the NOT
          // EXISTS subquery.
          string sSubJoinFields = TestContext.getKeyFields(dctfk, 0, null);
          // Each key starts from fresh copies of the base select list and filter, so one key's
          // clauses never leak into the next key's query.
          string sSelectFields2 = sSelectFields;
          string sComputedFilter = t.computedFilter;
          string sSubJoinFieldValues = String.Empty;
          // numTests is counted before any descriptor check, so a key skipped by a later continue
          // still counts as a test.
          ++numTests;
          if (!string.IsNullOrWhiteSpace(fk.filter)) {
            string sFkFilter = cntxt.ReplaceRelativeAliases(t, fk.filter);
            if (!string.IsNullOrWhiteSpace(sComputedFilter))
              sComputedFilter += " AND ";
            // The key filter is parenthesized so an OR inside it cannot bind with the surrounding
            // ANDs.
            sComputedFilter += "(" + sFkFilter + ")";
          }
          if (fk.allowNull != null) {
            AllowNull allowNull = AllowNull.Never;
            // An unparsable allow_null logs a descriptor error and skips this key without running
            // a query.
            if (!AllowNullHelpers.parse(fk.allowNull, out allowNull)) {
              cntxt.AppendLine(2, String.Format("DESCRIPTOR ERROR: Table {0}. Foreign_key descriptor contains an invalid 'allow_null' specification ({1}).", t.name, fk.allowNull));
              continue;
            }
            bool doAllowNull;
            switch (allowNull) {
              case AllowNull.Always:
                doAllowNull = true;
                break;
              case AllowNull.Never:
              default:
                doAllowNull = false;
                break;
            }
            if (doAllowNull) {
              string sNullValueClause = String.Empty;
              if (fk.foreignKeyFields.Count == 1 && fk.foreignKeyFields[0].nullValue == null)
                fk.foreignKeyFields[0].nullValue = " ";
              for (int i = 0; i < fk.foreignKeyFields.Count; ++i) {
                if ((fk.foreignKeyFields[i].nullValue != null) && (fk.foreignKeyFields[i].field != null)) {
                  if (sNullValueClause.Length > 0)
                    sNullValueClause += " AND ";
                  sNullValueClause += String.Format("{0}.[{1}]='{2}'", t.alias, fk.foreignKeyFields[i].field, fk.foreignKeyFields[i].nullValue);
                }
              }
              if (sNullValueClause.Length == 0) {
                cntxt.AppendLine(2, String.Format("DESCRIPTOR ERROR: Table {0}. The null_value attribute must be specified for at least one segment of a foreign key that allows null.", t.name));
                continue;
              }
              if (!string.IsNullOrWhiteSpace(sComputedFilter))
                sComputedFilter += " AND ";
              sComputedFilter += "NOT (" + sNullValueClause + ")";
            }
          }
          // Each segment adds a join condition and a select column. A field segment compares the
          // referenced column to this table's column. A constant compares it to the raw value,
          // which the select list quotes if it is not already quoted. The appended columns carry
          // the key values read back for the message.
          for (int i = 0; i < fk.foreignKeyFields.Count; ++i) {
            if (i > 0)
              sSubJoinFieldValues += " AND ";
            if (fk.foreignKeyFields[i].field != null) {
              sSubJoinFieldValues += String.Format("[{0}].[{1}]={2}.[{3}]", fk.name, fk.foreignKeyFields[i].name, t.alias, fk.foreignKeyFields[i].field);
              sSelectFields2 += String.Format(", {0}.[{1}]", t.alias, fk.foreignKeyFields[i].field);
            }
            else {
              sSubJoinFieldValues += String.Format("[{0}].[{1}]={2}", fk.name, fk.foreignKeyFields[i].name, fk.foreignKeyFields[i].value);
              if (fk.foreignKeyFields[i].value.StartsWith("'"))
                sSelectFields2 += ", " + fk.foreignKeyFields[i].value;
              else
                sSelectFields2 += ", '" + fk.foreignKeyFields[i].value + "'";
            }
          }
          if (!string.IsNullOrWhiteSpace(sComputedFilter))
            sComputedFilter += " AND ";
          // Example result: "SELECT <log fields>, a.[F1] FROM [TBL] a <joins> WHERE <filter> AND
          // NOT EXISTS (SELECT <keys> FROM [FK] WHERE [FK].[K1]=a.[F1])". Every returned row is an
          // orphan.
          sComputedFilter += String.Format("NOT EXISTS (SELECT {0} FROM [{1}] WHERE {2})", sSubJoinFields, fk.name, sSubJoinFieldValues);
          string sSQL = String.Format("SELECT {0} FROM [{1}] {2} {3} WHERE {4}",
              sSelectFields2, t.name, t.alias, t.computedJoins, sComputedFilter);
          SqlDataReader oRdr = null;
          try {
            SqlCommand cmd = cntxt.conn.CreateCommand();
            cmd.CommandText = sSQL;
            // A CommandTimeout of 0 lets the query run without a time limit.
            cmd.CommandTimeout = 0;
            oRdr = cmd.ExecuteReader();
            if (oRdr != null) {
              string sLabel;
              // The label falls back in order: the key's label, the referenced table element's
              // label, the comma-joined segment fields, then "Foreign Key".
              if (!String.IsNullOrEmpty(fk.label))
                sLabel = fk.label;
              else {
                sLabel = null;
                TableElement fkTableElement = cntxt.lookupTableElement(fk.name);
                if ((fkTableElement != null) && (!String.IsNullOrEmpty(fkTableElement.label)))
                  sLabel = fkTableElement.label;
                else {
                  sLabel = String.Empty;
                  foreach (ForeignKeyFieldElement fke in fk.foreignKeyFields) {
                    if (!String.IsNullOrEmpty(sLabel))
                      sLabel += ", ";
                    sLabel += fke.field;
                  }
                  if (String.IsNullOrEmpty(sLabel))
                    sLabel = "Foreign Key";
                }
              }
              int errCount = 0;
              while (oRdr.Read()) {
                // The key values are formatted from the reader using the key's segment count and
                // the segment count of this table's first dictionary key.
                string sMsg = String.Format("{0}: {1} '{2}' does not exist.",
                  cntxt.getLogFieldValues(t, oRdr), sLabel, TestContext.getKeyFieldValues(oRdr, fk.foreignKeyFields.Count, tableMaster.keys[0].numSegments));
                cntxt.AppendLine(2, sMsg);
                // Logging for this key stops once maxErrorsLogged reports the cap. sumErrorsLogged
                // adds only the rows actually logged.
                if (maxErrorsLogged(++errCount))
                  break;
              }
              sumErrorsLogged(errCount);
            }
          }
          catch (Exception ex) {
            // Any failure logs the SQL text and message and sets runtimeError, then processing
            // moves on to the next key.
            cntxt.AppendLine(2, "ERROR: " + sSQL);
            cntxt.AppendLine(2, "ERROR: " + ex.Message);
            runtimeError = true;
          }
          finally {
            // The reader is closed in finally so the shared connection is free for the next
            // command.
            if (oRdr != null)
              oRdr.Close();
          }
        }
      }
      TestEpilog();
      return true;
    }

  }

}
