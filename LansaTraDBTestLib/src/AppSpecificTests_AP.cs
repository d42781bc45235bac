/*
 * Runs a fixed series of consistency checks on the Accounts Payable tables of a SQL Server
 * database. Each check compares a stored total, count, flag or high-water mark with a value
 * recomputed from related detail rows, or checks amounts against a currency's allowed decimals,
 * and writes one log line per mismatch through the shared context. The context holds the
 * connection, the cancel flag, the optional earliest fiscal year and the log. The inherited
 * numTests and runtimeError fields collect the outcome. Three parameterised helpers carry the
 * decimal checks for the vendor, document and payment tables, and one check can also delete
 * orphaned rows.
 */
using System;
using System.Data.SqlClient;
using System.Reflection;
using LansaTra.DBToolsLib;

namespace LansaTra.DBTestLib
{
    [Obfuscation(Exclude = true, ApplyToMembers = true)]
    class AppSpecificTests_AP : BaseTest
    {
        /// <summary>
        /// Runs every check in a fixed order. The non-short-circuit &amp;= means a false result
        /// never stops later checks, though every check shown returns true on all paths, so this
        /// method always returns true. The real outcome is in the log lines and in runtimeError.
        /// </summary>
        public override bool performTests()
        {
            Boolean ok = true;
            ok &= testVendorOpenInvcCount();
            ok &= testVendorBalances();
            ok &= testVendorPrepaymentTotals();
            ok &= this.testAPOBLCurrencyDecimals();
            ok &= this.testAPVENCurrencyDecimals();
            ok &= this.testDocumentPaymentSchedules();
            ok &= this.testDocumentScheduleAmountsPaid();
            ok &= this.testDocumentPaidFlag();
            ok &= this.testDocumentDetailCounts();
            ok &= this.testDocumentLatestActivity();
            ok &= this.testAPPYMCurrencyDecimals();
            ok &= this.testRecPayableAmounts();
            ok &= this.testPostSeqHighWaterMarks();
            ok &= this.testInvoiceBatches();
            ok &= this.testMultipleContacts();
            return ok;
        }

        /// <summary>
        /// Compares each vendor's stored open-invoice count in APVEN with the number of APOBL
        /// documents for that vendor that have SWPAID=0 and TXTTRXTYPE=1.
        /// </summary>
        bool testVendorOpenInvcCount()
        {
            // A cancelled run returns true before TestProlog and before numTests is incremented,
            // so a skipped check is not counted. Every check in this class begins this way.
            if (cntxt.cancelled) { return true; }

            TestProlog("Checking Vendor open invoice count...");
            numTests++;

            // With select *, the reader columns are 0 VENDORID and 1 the stored CNTOPENINV from
            // t1, then 2 IDVEND and 3 the computed CNTOPENINV from t2. A vendor with no matching
            // APOBL rows gets NULL in t2, and the != comparison with NULL is never true, so that
            // vendor is not returned.
            String sql = "select * from (select VENDORID, CNTOPENINV from APVEN) t1"
                + " left outer join"
                + " (select IDVEND, COUNT(IDINVC) as CNTOPENINV from APOBL where SWPAID=0 and TXTTRXTYPE=1 group by IDVEND) t2"
                + " on t2.IDVEND=t1.VENDORID"
                + " where (t2.CNTOPENINV != t1.CNTOPENINV)";

            SqlDataReader rdr = null;
            try
            {
                SqlCommand sqc = cntxt.conn.CreateCommand();
                sqc.CommandText = sql;
                // A CommandTimeout of 0 tells SqlClient to wait indefinitely, so a long scan of a
                // large table is not cut off. Every query in this class sets it.
                sqc.CommandTimeout = 0;
                rdr = sqc.ExecuteReader();
                // Counts reported rows. The loop stops as soon as maxErrorsLogged returns true for
                // the running count, and sumErrorsLogged receives the final count, including when
                // the loop ended early through break.
                Int32 errorsLogged = 0;
                while (rdr.Read())
                {
                    // The stored count comes back as a decimal column (GetDecimal(1)). The
                    // computed COUNT comes back as int, so it is read with GetInt32(3) from the t2
                    // side of the row.
                    String s = String.Format("Vendor [{0}]: Open invoice count [{1}] does not match the number of invoices with an unpaid balance [{2}].", rdr.GetString(0).TrimEnd(), rdr.GetDecimal(1), rdr.GetInt32(3));
                    cntxt.AppendLine(2, s);
                    if (maxErrorsLogged(++errorsLogged)) { break; }
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (System.Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sql);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally
            {
                // The reader is null when ExecuteReader itself threw. Otherwise it is closed here
                // whether the loop finished, broke at the error limit or threw.
                if (rdr != null)
                {
                    rdr.Close();
                }
            }
            return true;
        }

        /// <summary>
        /// Compares each vendor's stored source and functional balances in APVEN with the sums of
        /// outstanding source and functional amounts over all of that vendor's APOBL documents,
        /// paid or not.
        /// </summary>
        bool testVendorBalances()
        {
            if (cntxt.cancelled) { return true; }

            TestProlog("Checking Vendor balances...");
            numTests++;

            // A row is returned when either currency's balance differs. Reader columns are 0
            // VENDORID, 1 AMTBALDUET, 2 AMTBALDUEH, 3 IDVEND, 4 sumAMTDUETC and 5 sumAMTDUEHC,
            // which is why the reads below use indices 1/4 and 2/5.
            String sql = "select * from (select VENDORID, AMTBALDUET, AMTBALDUEH from APVEN) t1"
                + " left outer join (select IDVEND, SUM(AMTDUETC) as sumAMTDUETC, SUM(AMTDUEHC) as sumAMTDUEHC from APOBL group by IDVEND) t2"
                + " on t2.IDVEND=t1.VENDORID"
                + " where ((t2.sumAMTDUETC != t1.AMTBALDUET) or (t2.sumAMTDUEHC != t1.AMTBALDUEH))";

            SqlDataReader rdr = null;
            try
            {
                SqlCommand sqc = cntxt.conn.CreateCommand();
                sqc.CommandText = sql;
                sqc.CommandTimeout = 0;
                rdr = sqc.ExecuteReader();
                Int32 errorsLogged = 0;
                while (rdr.Read())
                {
                    String s;
                    String key = rdr.GetString(0).TrimEnd();
                    Decimal srcAMTBALDUE = rdr.GetDecimal(1);
                    Decimal srcSumAMTDUE = rdr.GetDecimal(4);
                    Decimal homeAMTBALDUE = rdr.GetDecimal(2);
                    Decimal homeSumAMTDUE = rdr.GetDecimal(5);
                    // The query cannot say which side differed, so each currency is compared again
                    // and only the differing ones are written. For example, a source balance of
                    // 500 with a document sum of 450, and equal functional amounts, logs only the
                    // source message.
                    if (srcAMTBALDUE != srcSumAMTDUE)
                    {
                        s = String.Format("Vendor [{0}]: Source balance [{1}] does not match sum of document outstanding source amounts [{2}].", key, srcAMTBALDUE, srcSumAMTDUE);
                        cntxt.AppendLine(2, s);
                    }
                    if (homeAMTBALDUE != homeSumAMTDUE)
                    {
                        s = String.Format("Vendor [{0}]: Functional balance [{1}] does not match sum of document outstanding functional amounts [{2}].", key, homeAMTBALDUE, homeSumAMTDUE);
                        cntxt.AppendLine(2, s);
                    }
                    // The error count grows once per vendor, even when both the source and the
                    // functional message were written for it.
                    if (maxErrorsLogged(++errorsLogged)) { break; }
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (System.Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sql);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally
            {
                if (rdr != null)
                {
                    rdr.Close();
                }
            }
            return true;
        }

        // Check APVEN.CNTPPDINVC, APVEN.AMTPPDINVT, APVEN.AMTPPDINVH against APOBL
        bool testVendorPrepaymentTotals()
        {
            // Counts and sums only APOBL rows with TXTTRXTYPE=10 and SWPAID=0, and compares them
            // with the vendor's stored prepayment count and its source and functional prepayment
            // amounts.
            if (cntxt.cancelled) { return true; }

            TestProlog("Checking Vendor prepayment totals...");
            numTests++;

            // Reader columns are 0 VENDORID, 1 CNTPPDINVC, 2 AMTPPDINVT, 3 AMTPPDINVH, 4 IDVEND, 5
            // NUMPP, 6 TOTPPT and 7 TOTPPH. A mismatch in any of the three values returns the row.
            String sql = "select * from (select VENDORID, CNTPPDINVC, AMTPPDINVT, AMTPPDINVH from APVEN) t1"
                + " left outer join (select IDVEND, count(IDINVC) as NUMPP, sum(AMTDUETC) as TOTPPT, sum(AMTDUEHC) as TOTPPH from APOBL"
                + " where TXTTRXTYPE=10 and SWPAID=0"
                + " group by IDVEND) t2"
                + " on (t2.IDVEND = t1.VENDORID)"
                + " where ((t1.CNTPPDINVC != t2.NUMPP) or (t1.AMTPPDINVT != t2.TOTPPT) or (t1.AMTPPDINVH != t2.TOTPPH))";

            SqlDataReader rdr = null;
            try
            {
                SqlCommand sqc = cntxt.conn.CreateCommand();
                sqc.CommandText = sql;
                sqc.CommandTimeout = 0;
                rdr = sqc.ExecuteReader();
                Int32 errorsLogged = 0;
                while (rdr.Read())
                {
                    String s;
                    String key = rdr.GetString(0).TrimEnd();
                    Decimal rec_CNTPPDINVC = rdr.GetDecimal(1);
                    Decimal rec_AMTPPDINVT = rdr.GetDecimal(2);
                    Decimal rec_AMTPPDINVH = rdr.GetDecimal(3);
                    // NUMPP comes from COUNT and so is an int, while the stored count CNTPPDINVC
                    // is read as a decimal. The comparison below promotes the int to decimal.
                    Int32 cntNumPP = rdr.GetInt32(5);
                    Decimal sumPPT = rdr.GetDecimal(6);
                    Decimal sumPPH = rdr.GetDecimal(7);
                    if (rec_CNTPPDINVC != cntNumPP)
                    {
                        s = String.Format("Vendor [{0}]: Number of open prepayments [{1}] does not match count of unpaid prepayments [{2}].", key, rec_CNTPPDINVC, cntNumPP);
                        cntxt.AppendLine(2, s);
                    }
                    if (rec_AMTPPDINVT != sumPPT)
                    {
                        s = String.Format("Vendor [{0}]: Open prepayment balance in source [{1}] does not match sum of outstanding prepayment source amounts [{2}].", key, rec_AMTPPDINVT, sumPPT);
                        cntxt.AppendLine(2, s);
                    }
                    if (rec_AMTPPDINVH != sumPPH)
                    {
                        s = String.Format("Vendor [{0}]: Open prepayment balance in functional [{1}] does not match sum of outstanding prepayment functional amounts [{2}].", key, rec_AMTPPDINVH, sumPPH);
                        cntxt.AppendLine(2, s);
                    }
                    // One increment per vendor, however many of the three messages were written
                    // for it.
                    if (maxErrorsLogged(++errorsLogged)) { break; }
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (System.Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sql);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally
            {
                if (rdr != null)
                {
                    rdr.Close();
                }
            }
            return true;
        }

        /// <summary>
        /// Test to ensure that currency amount columns do not have more decimals than allowed by CSCCD.DECIMALS
        /// </summary>
        bool testVendorCurrencyDecimals(String tableName, string fiscYearField,
            String label, String[] curAmountFields, String curVendorCodeField)
        {
            // Checks amounts held in the vendor's currency. The checked table is joined to APVEN
            // on the vendor code column to get CURNCODE, that code is joined to CSCCD to get its
            // DECIMALS, and rows where any listed amount changes when rounded to those decimals
            // are reported.
            String sqlSelCols = "";
            String sqlWhere = "";
            DCTTABLE dctTable = cntxt.lookupTableInDictionary(tableName);
            // The key segments of the table's first dictionary key come first in the select list.
            // This puts reader columns 0 to numSegments-1 in key order for the message built
            // below, and the amount columns follow them.
            sqlSelCols = TestContext.getKeyFields(dctTable, 0, String.Format("[{0}]", tableName));
            for (Int32 i = 0; i < curAmountFields.Length; i++)
            {
                sqlSelCols += String.Format(", [{0}].[{1}]", tableName, curAmountFields[i]);
            }
            // The fiscal-year column must be in t1's select list, because the filter added later
            // is applied outside the derived table and can only see columns that t1 exposes.
            if (fiscYearField != null && cntxt.earliestFiscalYear != null)
            {
                sqlSelCols += String.Format(", [{0}].[{1}]", tableName, fiscYearField);
            }
            for (Int32 i = 0; i < curAmountFields.Length; i++)
            {
                if (i > 0)
                {
                    sqlWhere += " or ";
                }
                // A value with extra digits changes when rounded. With DECIMALS = 2, 10.125 rounds
                // to 10.13 and is reported, while 10.12 is unchanged and is not. A vendor currency
                // missing from CSCCD leaves DECIMALS NULL, so none of the vendor's rows can
                // satisfy the comparison.
                sqlWhere += String.Format("(ROUND(t1.[{0}],t2.DECIMALS) != t1.[{1}])", curAmountFields[i], curAmountFields[i]);
            }
            // The vendor's currency is aliased APVEN_CURNCODE so the outer join can refer to it as
            // t1.APVEN_CURNCODE. The OR list is wrapped in parentheses so the fiscal-year AND
            // added next applies to all of it.
            String sql = String.Format("select * from (select {0}, APVEN.CURNCODE as APVEN_CURNCODE from [{1}], APVEN where APVEN.VENDORID=[{2}].[{3}]) t1 left outer join (select CURID, DECIMALS from CSCCD) t2 on (t2.CURID=t1.APVEN_CURNCODE) where ({4})",
                sqlSelCols, tableName, tableName, curVendorCodeField, sqlWhere);
            // The year filter is added only when the caller names a year column and the context
            // sets an earliest year. Otherwise every row of the table is checked.
            if (fiscYearField != null && cntxt.earliestFiscalYear != null)
            {
                sql += String.Format(" and (t1.[{0}] >= @earliestFiscalYear)", fiscYearField);
            }
            SqlDataReader rdr = null;
            try
            {
                SqlCommand sqc = cntxt.conn.CreateCommand();
                sqc.CommandText = sql;
                sqc.CommandTimeout = 0;
                if (fiscYearField != null && cntxt.earliestFiscalYear != null)
                {
                    // The year is passed as a parameter, not written into the SQL text. The same
                    // condition guards both the text and the parameter so the two always stay in
                    // step.
                    sqc.Parameters.AddWithValue("@earliestFiscalYear", cntxt.earliestFiscalYear);
                }
                rdr = sqc.ExecuteReader();
                Int32 errorsLogged = 0;
                while (rdr.Read())
                {
                    String key = String.Empty;
                    // Builds the key as comma-separated segments, for example "V100, INV7" for a
                    // two-segment key, using the same key 0 that chose the leading columns.
                    for (Int32 i = 0; i < dctTable.keys[0].numSegments; i++)
                    {
                        if (i > 0)
                        {
                            key += ", ";
                        }
                        key += TestContext.rdrGetFieldAsString(rdr, i);
                    }
                    String msg = String.Format("{0}: [{1}]: One or more source currency amounts has too many digits after the decimal point.", label, key);
                    cntxt.AppendLine(2, msg);
                    if (maxErrorsLogged(++errorsLogged)) { break; }
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (System.Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sql);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally
            {
                if (rdr != null)
                {
                    rdr.Close();
                }
            }
            return true;
        }

        /// <summary>
        /// Test to ensure that currency amount columns do not have more decimals than allowed by CSCCD.DECIMALS
        /// </summary>
        bool testSourceCurrencyDecimals(String tableName, string fiscYearField,
            String label, String[] curAmountFields, String curCodeField)
        {
            // Checks amounts whose currency code is stored on the row itself. The table is
            // left-joined directly to CSCCD through the given code column, and rows with any
            // amount that has more decimals than that currency allows are reported.
            String sqlSelCols = "";
            String sqlWhere = "";
            DCTTABLE dctTable = cntxt.lookupTableInDictionary(tableName);
            // The key columns are qualified with the alias t1, the name given to the checked table
            // in the FROM clause below.
            sqlSelCols = TestContext.getKeyFields(dctTable, 0, "t1"); 
            for (Int32 i = 0; i < curAmountFields.Length; i++)
            {
                sqlSelCols += String.Format(", t1.[{0}]", curAmountFields[i]);
            }
            if (fiscYearField != null && cntxt.earliestFiscalYear != null)
            {
                sqlSelCols += String.Format(", t1.[{1}]", tableName, fiscYearField);
            }
            for (Int32 i = 0; i < curAmountFields.Length; i++)
            {
                if (i > 0)
                {
                    sqlWhere += " or ";
                }
                // Uses the same rounding test as the vendor helper, with DECIMALS taken from the
                // CSCCD row that matches this row's own currency code.
                sqlWhere += String.Format("(ROUND(t1.[{0}],t2.DECIMALS) != t1.[{1}])", curAmountFields[i], curAmountFields[i]);
            }
            // curCodeField is inserted without brackets and the table name with them. The where
            // clause is parenthesised so the optional year filter applies to the whole OR list.
            String sql = String.Format("select {0} from [{1}] t1 left outer join CSCCD t2 on (t2.CURID=t1.{2}) where ({3})",
                sqlSelCols, tableName, curCodeField, sqlWhere);
            if (fiscYearField != null && cntxt.earliestFiscalYear != null)
            {
                // The year column is referred to directly through the t1 alias, because there is
                // no derived table here.
                sql += String.Format(" and (t1.[{0}] >= @earliestFiscalYear)", fiscYearField);
            }
            SqlDataReader rdr = null;
            try
            {
                SqlCommand sqc = cntxt.conn.CreateCommand();
                sqc.CommandText = sql;
                sqc.CommandTimeout = 0;
                if (fiscYearField != null && cntxt.earliestFiscalYear != null)
                {
                    sqc.Parameters.AddWithValue("@earliestFiscalYear", cntxt.earliestFiscalYear);
                }
                rdr = sqc.ExecuteReader();
                Int32 errorsLogged = 0;
                while (rdr.Read())
                {
                    String key = String.Empty;
                    // Key segments are read from the leading reader columns, exactly as in the
                    // vendor helper.
                    for (Int32 i = 0; i < dctTable.keys[0].numSegments; i++)
                    {
                        if (i > 0)
                        {
                            key += ", ";
                        }
                        key += TestContext.rdrGetFieldAsString(rdr, i);
                    }
                    String msg = String.Format("{0}: [{1}]: One or more source currency amounts has too many digits after the decimal point.", label, key);
                    cntxt.AppendLine(2, msg);
                    if (maxErrorsLogged(++errorsLogged)) { break; }
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (System.Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sql);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally
            {
                if (rdr != null)
                {
                    rdr.Close();
                }
            }
            return true;
        }

        /// <summary>
        /// Test to ensure that currency amount columns do not have more decimals than allowed by CSCCD.DECIMALS
        /// </summary>
        bool testFunctionalCurrencyDecimals(String tableName, string fiscYearField,
            String label, String[] curAmountFields)
        {
            // Checks functional-currency amounts against the single decimal count of the company's
            // home currency, so no currency table is joined and column names are used without a
            // table qualifier.
            String sqlSelCols = "";
            String sqlWhere = "";
            DCTTABLE dctTable = cntxt.lookupTableInDictionary(tableName);
            // The home-currency decimal count is written into the SQL text as a literal, not
            // passed as a parameter.
            Int32 homeDecs = cntxt.companyInfo.HomeCurDecimals;
            sqlSelCols = TestContext.getKeyFields(dctTable, 0, null);
            for (Int32 i = 0; i < curAmountFields.Length; i++)
            {
                sqlSelCols += String.Format(", [{0}]", curAmountFields[i]);
            }
            if (fiscYearField != null && cntxt.earliestFiscalYear != null)
            {
                sqlSelCols += String.Format(", [{0}]", fiscYearField);
            }
            for (Int32 i = 0; i < curAmountFields.Length; i++)
            {
                if (i > 0)
                {
                    sqlWhere += " or ";
                }
                // With homeDecs = 2 and two fields A and B, the clause becomes "(ROUND([A],2) !=
                // [A]) or (ROUND([B],2) != [B])", so a row is reported when any field has a third
                // decimal digit.
                sqlWhere += String.Format("(ROUND([{0}],{1}) != [{2}])", curAmountFields[i], homeDecs, curAmountFields[i]);
            }
            // Passing null as the alias to getKeyFields matches the unqualified column names used
            // in the rest of this query.
            String sql = String.Format("select {0} from [{1}] where ({2})", sqlSelCols, tableName, sqlWhere);
            if (fiscYearField != null && cntxt.earliestFiscalYear != null)
            {
                // The AND follows the parenthesised OR list, so it narrows every decimal condition
                // to rows at or after the earliest fiscal year.
                sql += String.Format(" and ([{0}] >= @earliestFiscalYear)", fiscYearField);
            }
            SqlDataReader rdr = null;            
            try
            {
                SqlCommand sqc = cntxt.conn.CreateCommand();
                sqc.CommandText = sql;
                sqc.CommandTimeout = 0;
                if (fiscYearField != null && cntxt.earliestFiscalYear != null)
                {
                    sqc.Parameters.AddWithValue("@earliestFiscalYear", cntxt.earliestFiscalYear);
                }
                rdr = sqc.ExecuteReader();
                Int32 errorsLogged = 0;
                while (rdr.Read())
                {
                    String key = String.Empty;
                    // Key text is assembled from the leading key columns, the same way as in the
                    // other two helpers.
                    for (Int32 i = 0; i < dctTable.keys[0].numSegments; i++)
                    {
                        if (i > 0)
                        {
                            key += ", ";
                        }
                        key += TestContext.rdrGetFieldAsString(rdr, i);
                    }                  
                    String msg = String.Format("{0}: [{1}]: One or more functional currency amounts has too many digits after the decimal point.", label, key);
                    cntxt.AppendLine(2, msg);
                    if (maxErrorsLogged(++errorsLogged)) { break; }
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (System.Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sql);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally
            {
                if (rdr != null)
                {
                    rdr.Close();
                }
            }
            return true;
        }


        /// <summary>
        /// Check amount fields to ensure that decimals are not disallowed per Dictionary currency rounding specs
        /// </summary>
        bool testAPVENCurrencyDecimals()
        {
            // Both APVEN checks pass null as the year column, so every vendor is checked whatever
            // earliestFiscalYear is set to.
            Boolean ok = true;
            if (cntxt.cancelled) { return true; }

            //APVEN
            string[] homeAmtFields = { "AMTBALDUEH", "AMTPPDINVH", "RTGAMTHC" };
            string[] srcAmtFields = { "AMTBALDUET", "AMTPPDINVT", "RTGAMTTC" };
            string tableName = "APVEN";
            TestProlog("Checking Vendor functional currency decimals...");
            numTests++;
            // Functional amounts use the home-currency decimals, while the source amounts below
            // use the decimals of the vendor's own CURNCODE.
            ok &= testFunctionalCurrencyDecimals(tableName, null, "Vendor", homeAmtFields);

            TestProlog("Checking Vendor source currency decimals...");
            numTests++;
            ok &= testSourceCurrencyDecimals(tableName, null, "Vendor", srcAmtFields, "CURNCODE");

            return ok;
        }

        /// <summary>
        /// Check amount fields to ensure that decimals are not disallowed per Dictionary currency rounding specs
        /// </summary>
        bool testAPOBLCurrencyDecimals()
        {
            // Both APOBL checks pass FISCYR, so documents before the context's earliest fiscal
            // year are skipped when that year is set.
            Boolean ok = true;
            if (cntxt.cancelled) { return true; }

            //APOBL
            string[] aOblHomeAmtFields = { "AMTINVCHC", "AMTDUEHC", "AMTTXBLHC", "AMTNONTXHC", "AMTTAXHC" };
            string[] aOblSrcAmtFields = { "AMTINVCTC", "AMTDUETC", "AMTTXBLTC", "AMTNONTXTC", "AMTTAXTC" };
            string tableName = "APOBL";
            TestProlog("Checking Document functional currency decimals...");
            numTests++;
            // Each helper call gets its own TestProlog and numTests increment, so this method adds
            // two to the test count.
            ok &= testFunctionalCurrencyDecimals(tableName, "FISCYR", "Document", aOblHomeAmtFields);

            TestProlog("Checking Document source currency decimals...");
            numTests++;
            // Source amounts are checked against the currency named in the document's own CODECURN
            // column.
            ok &= testSourceCurrencyDecimals(tableName, "FISCYR", "Document", aOblSrcAmtFields, "CODECURN");

            return ok;
        }

        /// <summary>
        /// APPYM is checked three ways. AMTRMITHC uses the home-currency decimals, AMTPAYM uses the
        /// currency in the payment's CODECURN, and AMTRMITTC uses the vendor's currency reached
        /// through IDVEND. Each check filters on CNTFISCYR when an earliest year is set.
        /// </summary>
        bool testAPPYMCurrencyDecimals()
        {
            Boolean ok = true;
            if (cntxt.cancelled) { return true; }

            String tableName = "APPYM";
            string[] appymHomeAmtFields = { "AMTRMITHC" };
            string[] appymSrcAmtFields = { "AMTRMITTC" };
            string[] appymVendAmtFields = { "AMTPAYM" };

            TestProlog("Checking Payment functional currency decimals...");
            numTests++;
            ok &= testFunctionalCurrencyDecimals(tableName, "CNTFISCYR", "Payment", appymHomeAmtFields);

            TestProlog("Checking Payment bank currency decimals...");
            numTests++;
            // The label here says "bank", but the decimals come from the currency in
            // APPYM.CODECURN through testSourceCurrencyDecimals.
            ok &= testSourceCurrencyDecimals(tableName, "CNTFISCYR", "Payment", appymVendAmtFields, "CODECURN");

            TestProlog("Checking Payment vendor currency decimals...");
            numTests++;
            // IDVEND is the column joined to APVEN.VENDORID to pick up the vendor's currency.
            ok &= testVendorCurrencyDecimals(tableName, "CNTFISCYR", "Payment", appymSrcAmtFields, "IDVEND");

            return ok;
        }

        /// <summary>
        /// Test to ensure that scheduled payment amounts for a document sum to document totals
        /// </summary>
        bool testDocumentPaymentSchedules()
        {
            // Compares each APOBL document's invoice and outstanding amounts, in both currencies,
            // with the sums over its APOBS schedule rows.
            if (cntxt.cancelled) { return true; }

            TestProlog("Checking Document scheduled payments...");
            numTests++;

            // The subquery's aliases are renamed to line up with APOBL: the schedules' due amounts
            // are summed as AMTINVCHC/AMTINVCTC and their remaining amounts as AMTDUEHC/AMTDUETC.
            // For example, schedules due 60 and 40 with 40 and 0 remaining must match a document
            // with invoice total 100 and amount due 40.
            String sql = "select t1.IDVEND, t1.IDINVC, t1.TXTTRXTYPE, t1.AMTINVCHC, t2.AMTINVCHC, t1.AMTINVCTC, t2.AMTINVCTC, t1.AMTDUEHC, t2.AMTDUEHC, t1.AMTDUETC, t2.AMTDUETC "
                + " from APOBL t1 left outer join (select IDVEND, IDINVC, SUM(AMTDUEHC) as AMTINVCHC, SUM(AMTDUETC) as AMTINVCTC, SUM(AMTPYMRMHC) as AMTDUEHC, SUM(AMTPYMRMTC) as AMTDUETC"
                + " from APOBS group by IDVEND, IDINVC) t2 on (t2.IDVEND=t1.IDVEND and t2.IDINVC=t1.IDINVC)"
                + " where ((t1.AMTINVCHC != t2.AMTINVCHC) or (t1.AMTINVCTC != t2.AMTINVCTC) or (t1.AMTDUEHC != t2.AMTDUEHC) or (t1.AMTDUETC != t2.AMTDUETC))";
            // The whole where clause sits inside outer parentheses, so this AND limits every
            // amount comparison to documents at or after the earliest year.
            if (cntxt.earliestFiscalYear != null)
            {
                sql += " and (t1.FISCYR >= @earliestFiscalYear)";
            }
            SqlDataReader rdr = null;
            try
            {
                SqlCommand sqc = cntxt.conn.CreateCommand();
                sqc.CommandText = sql;
                sqc.CommandTimeout = 0;
                if (cntxt.earliestFiscalYear != null)
                {
                    sqc.Parameters.AddWithValue("@earliestFiscalYear", cntxt.earliestFiscalYear);
                }
                rdr = sqc.ExecuteReader();
                Int32 errorsLogged = 0;
                while (rdr.Read())
                {
                    // Reader columns 0 and 1 are the vendor and document ids from APOBL. Trailing
                    // padding is trimmed for the message.
                    String key1 = rdr.GetString(0).TrimEnd();
                    String key2 = rdr.GetString(1).TrimEnd();
                    String s = String.Format("Document [{0}, {1}]: Payment schedule amounts do not sum up to document total.", key1, key2);
                    cntxt.AppendLine(2, s);
                    if (maxErrorsLogged(++errorsLogged)) { break; }
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (System.Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sql);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally
            {
                if (rdr != null)
                {
                    rdr.Close();
                }
            }
            return true;
        }


        /// <summary>
        /// Test to ensure that schedule amounts paid sum up to data in APOBP
        /// </summary>
        bool testDocumentScheduleAmountsPaid()
        {
            // Checks, for each APOBS schedule row, that the amount already paid off equals the sum
            // of the matching APOBP payments. Rows with TRANSTYPE 18 are left out of the sum.
            if (cntxt.cancelled) { return true; }

            TestProlog("Checking Document schedule amounts paid...");
            numTests++;

            // The paid amount is derived as due minus remaining for each schedule. For example,
            // due 100 with remaining 40 gives AMTPAIDTC 60. Payments are grouped by vendor,
            // document and payment number so that they line up with one schedule row.
            String s1 = "select * from"
                + " (select IDVEND, IDINVC, CNTPAYM, AMTPYMRMTC, AMTPYMRMHC, AMTDUETC, AMTDUEHC, (AMTDUETC-AMTPYMRMTC) as AMTPAIDTC, (AMTDUEHC-AMTPYMRMHC) as AMTPAIDHC from APOBS) t1"
                + " left outer join (select IDVEND, IDINVC, CNTPAYMNBR, SUM(AMTPAYMTC) as TotAMTPAYMTC, SUM(AMTPAYMHC) as TotAMTPAYMHC"
                + " from APOBP where TRANSTYPE != 18 group by IDVEND, IDINVC, CNTPAYMNBR) t2"
                + " on t2.IDVEND=t1.IDVEND and t2.IDINVC=t1.IDINVC and t2.CNTPAYMNBR=t1.CNTPAYM";
            // Payment amounts in APOBP are compared with their sign flipped. A summed payment of
            // -60 becomes 60 and matches the 60 paid in the example above.
            String sql = s1
                + " where ((t1.AMTPAIDTC != t2.TotAMTPAYMTC*-1) or (t1.AMTPAIDHC != t2.TotAMTPAYMHC*-1))";
            // The first clause can never be true when a schedule has no APOBP rows, because
            // comparing with a NULL sum is unknown. This clause reports such schedules when they
            // still show a nonzero paid amount in either currency.
            sql += String.Format(" or (t2.TotAMTPAYMTC is NULL and (t1.AMTPAIDTC != 0 or t1.AMTPAIDHC != 0))");


            SqlDataReader rdr = null;
            try
            {
                SqlCommand sqc = cntxt.conn.CreateCommand();
                sqc.CommandText = sql;
                sqc.CommandTimeout = 0;
                rdr = sqc.ExecuteReader();
                Int32 errorsLogged = 0;
                while (rdr.Read())
                {
                    String key1 = rdr.GetString(0).TrimEnd();
                    String key2 = rdr.GetString(1).TrimEnd();
                    // Column 2 is the schedule's CNTPAYM, which is read as a decimal and shown as
                    // the third key part.
                    Decimal key3 = rdr.GetDecimal(2);
                    String s = String.Format("Document [{0}, {1}, {2}]: Payment schedule amount paid off does not match sum of payments.", key1, key2, key3);
                    cntxt.AppendLine(2, s);
                    if (maxErrorsLogged(++errorsLogged)) { break; }
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (System.Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sql);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally
            {
                if (rdr != null)
                {
                    rdr.Close();
                }
            }
            return true;
        }

        /// <summary>
        /// Test to ensure that a Document's SWPAID flag is set correctly
        /// </summary>
        bool testDocumentPaidFlag()
        {
            // Reports documents whose SWPAID flag disagrees with the outstanding amounts.
            if (cntxt.cancelled) { return true; }

            TestProlog("Checking Document paid flag...");
            numTests++;

            // SWPAID=1 requires both due amounts to be zero, and SWPAID=0 requires at least one of
            // them to be nonzero. For example, a document flagged paid with AMTDUETC 0.01 is
            // reported, and so is one flagged unpaid with both amounts at 0.
            String sql = "select IDVEND, IDINVC from APOBL where ((SWPAID=1 and (AMTDUEHC!=0 or AMTDUETC!=0)) or (SWPAID=0 and (AMTDUEHC=0 and AMTDUETC=0)))";
            if (cntxt.earliestFiscalYear != null)
            {
                sql += " and (FISCYR >= @earliestFiscalYear)";
            }

            SqlDataReader rdr = null;
            try
            {
                SqlCommand sqc = cntxt.conn.CreateCommand();
                sqc.CommandText = sql;
                sqc.CommandTimeout = 0;
                if (cntxt.earliestFiscalYear != null)
                {
                    sqc.Parameters.AddWithValue("@earliestFiscalYear", cntxt.earliestFiscalYear);
                }
                rdr = sqc.ExecuteReader();
                Int32 errorsLogged = 0;
                while (rdr.Read())
                {
                    String key1 = rdr.GetString(0).TrimEnd();
                    String key2 = rdr.GetString(1).TrimEnd();
                    String s = String.Format("Document [{0}, {1}]: Paid flag is not set correctly.", key1, key2);
                    cntxt.AppendLine(2, s);
                    if (maxErrorsLogged(++errorsLogged)) { break; }
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (System.Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sql);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally
            {
                if (rdr != null)
                {
                    rdr.Close();
                }
            }
            return true;
        }


        /// <summary>
        /// Test to ensure that denormalized counts at Document level (APOBL) sum up to actual
        /// number of related records in APOBLJ - Normal (Line) type and APOBS - Schedule type
        /// </summary>
        bool testDocumentDetailCounts()
        {
            // Recounts APOBLJ detail rows and APOBS schedule rows for each APOBL document and
            // compares those counts with the stored CNTOBLJ and CNTTOTPAYM.
            if (cntxt.cancelled) { return true; }

            TestProlog("Checking Document detail counts...");
            numTests++;

            // Left joins keep documents that have no detail or schedule rows, and ISNULL turns
            // their missing count into 0. A document that stores CNTOBLJ 2 but has no APOBLJ rows
            // is therefore compared as 2 against 0 and reported.
            String s1 = "select t1.IDVEND, t1.IDINVC, t1.CNTOBLJ, t1.CNTTOTPAYM, ISNULL(t2.numOBLJ,0), ISNULL(t3.numOBS,0)"
                   + " from (select IDVEND, IDINVC, CNTOBLJ, CNTTOTPAYM, FISCYR from APOBL) t1"
                   + " left outer join"
                   + " (select IDVEND, IDINVC, COUNT(*) as numOBLJ from APOBLJ group by IDVEND, IDINVC) t2"
                   + " on t2.IDVEND=t1.IDVEND and t2.IDINVC=t1.IDINVC"
                   + " left outer join"
                   + " (select IDVEND, IDINVC, COUNT(*) as numOBS from APOBS group by IDVEND, IDINVC) t3"
                   + " on t3.IDVEND=t1.IDVEND and t3.IDINVC=t1.IDINVC";
            // The same ISNULL appears in the filter, because without it a document with no child
            // rows would compare against NULL and never be returned.
            String sql = s1 + " where ((t1.CNTOBLJ != ISNULL(t2.numOBLJ,0)) or (t1.CNTTOTPAYM != ISNULL(t3.numOBS,0)))";

            if (cntxt.earliestFiscalYear != null)
            {
                sql += " and (t1.FISCYR >= @earliestFiscalYear)";
            }

            SqlDataReader rdr = null;
            try
            {
                SqlCommand sqc = cntxt.conn.CreateCommand();
                sqc.CommandText = sql;
                sqc.CommandTimeout = 0;
                if (cntxt.earliestFiscalYear != null)
                {
                    sqc.Parameters.AddWithValue("@earliestFiscalYear", cntxt.earliestFiscalYear);
                }
                rdr = sqc.ExecuteReader();
                Int32 errorsLogged = 0;
                while (rdr.Read())
                {
                    String s;
                    String key1 = rdr.GetString(0).TrimEnd();
                    String key2 = rdr.GetString(1).TrimEnd();
                    // CNTOBLJ is read as an int, and the COUNT(*) results at columns 4 and 5 are
                    // ints through ISNULL with 0. Only CNTTOTPAYM needs the decimal conversion on
                    // the next line.
                    Int32 countOBLJ = rdr.GetInt32(2);
                    Int32 countOBS = Decimal.ToInt32(rdr.GetDecimal(3));    // APOBL.CNTTOTPAYM is a decimal column
                    Int32 countActJ = rdr.GetInt32(4);
                    Int32 countActS = rdr.GetInt32(5);
                    if (countOBLJ != countActJ)
                    {
                        s = String.Format("Document [{0}, {1}]: Number of document details [{2}] does not match actual count [{3}].", key1, key2, countOBLJ, countActJ);
                        cntxt.AppendLine(2, s);
                    }
                    if (countOBS != countActS)
                    {
                        s = String.Format("Document [{0}, {1}]: Number of payment schedules [{2}] does not match actual count [{3}].", key1, key2, countOBS, countActS);
                        cntxt.AppendLine(2, s);
                    }
                    // Counts once per document, even if both the detail and the schedule messages
                    // were written.
                    if (maxErrorsLogged(++errorsLogged)) { break; }
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (System.Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sql);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally
            {
                if (rdr != null)
                {
                    rdr.Close();
                }
            }
            return true;
        }


        // Check APOBL.DATELSTACT and APOBL.YPLASTACT against APOBP
        bool testDocumentLatestActivity()
        {
            // Checks that each APOBL document's last-activity date and year-period agree with the
            // latest DATEBUS and FISCYR+FISCPER among its APOBP rows.
            if (cntxt.cancelled) { return true; }

            TestProlog("Checking Document latest activity date / year-period...");
            numTests++;

            // The year and period are joined as strings by +, so MAX picks the latest year-period
            // by string order, and the result is later read with GetString. Reader columns are 0
            // IDVEND, 1 IDINVC, 2 FISCYR, 3 DATELSTACT, 4 YPLASTACT, 5 IDVEND from t2, 6 IDINVC
            // from t2, 7 maxDate and 8 maxYP.
            String sql = "select * from (select IDVEND, IDINVC, FISCYR, DATELSTACT, YPLASTACT from APOBL) t1"
                + " left outer join (SELECT IDVEND, IDINVC, MAX(DATEBUS) as maxDate, MAX(FISCYR+FISCPER) as maxYP from APOBP group by IDVEND, IDINVC) t2"
                + " on t2.IDVEND=t1.IDVEND and t2.IDINVC=t1.IDINVC"
                + " where ((t2.IDVEND is NULL and (t1.YPLASTACT != ' ' or t1.DATELSTACT != 0)) or (t2.maxYP > t1.YPLASTACT) or (t2.maxDate > t1.DATELSTACT))";
            // This AND follows the outer parentheses of the where clause, so all three conditions
            // are limited to documents at or after the earliest year.
            if (cntxt.earliestFiscalYear != null)
            {
                sql += " and (t1.FISCYR >= @earliestFiscalYear)";
            }

            SqlDataReader rdr = null;
            try
            {
                SqlCommand sqc = cntxt.conn.CreateCommand();
                sqc.CommandText = sql;
                sqc.CommandTimeout = 0;
                if (cntxt.earliestFiscalYear != null)
                {
                    sqc.Parameters.AddWithValue("@earliestFiscalYear", cntxt.earliestFiscalYear);
                }
                rdr = sqc.ExecuteReader();
                Int32 errorsLogged = 0;
                while (rdr.Read())
                {
                    String s;
                    String key1 = rdr.GetString(0).TrimEnd();
                    String key2 = rdr.GetString(1).TrimEnd();
                    Decimal ra_date = rdr.GetDecimal(3);
                    String ra_yp = rdr.GetString(4);
                    // A NULL t2.IDVEND at column 5 means the document has no APOBP rows. The query
                    // only returns such a document when its year-period is not blank or its date
                    // is nonzero.
                    if (rdr.IsDBNull(5))
                    {
                        s = String.Format("Document [{0}, {1}]: Latest Activity Date or Year-Period are set when there is no activity for the document.", key1, key2);
                        cntxt.AppendLine(2, s);
                    }
                    else
                    {                        
                        // When payment rows exist, both fields are compared exactly, so a row
                        // returned because only the date is behind can also report the year-period
                        // if the two strings differ in any way.
                        Decimal maxDate = rdr.GetDecimal(7);
                        String maxYP = rdr.GetString(8);
                        if (ra_date != maxDate)
                        {
                            s = String.Format("Document [{0}, {1}]: Latest Activity Date not set correctly.", key1, key2);
                            cntxt.AppendLine(2, s);
                        }
                        if (!ra_yp.Equals(maxYP))
                        {
                            s = String.Format("Document [{0}, {1}]: Latest Activity Year-Period not set correctly.", key1, key2);
                            cntxt.AppendLine(2, s);
                        }
                    }
                    if (maxErrorsLogged(++errorsLogged)) { break; }
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (System.Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sql);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally
            {
                if (rdr != null)
                {
                    rdr.Close();
                }
            }
            return true;
        }

        /// <summary>
        /// Checks each recurring payable header in APRPH against its APRPD lines: the header total
        /// must equal the sum of net plus tax over the lines, and the header tax must equal the sum
        /// of the line tax.
        /// </summary>
        bool testRecPayableAmounts()
        {
            if (cntxt.cancelled) { return true; }

            TestProlog("Checking Recurring Payable amounts...");
            numTests++;

            // For example, lines with net 100 and tax 10 and with net 50 and tax 5 require
            // AMTTOTAL 165 and AMTTAXTOT 15. A header with no lines gets NULL sums and is not
            // returned.
            String sql = "select * from (select IDVEND, IDRECURR, AMTTOTAL, AMTTAXTOT from APRPH) t1"
                + " left outer join (select IDVEND, IDRECURR, SUM(AMTDISTNET + AMTTOTTAX) as sumAMTTOTAL, SUM(AMTTOTTAX) as sumAMTTOTTX from APRPD group by IDVEND, IDRECURR) t2"
                + " on t2.IDVEND=t1.IDVEND and t2.IDRECURR=t1.IDRECURR"
                + " where ((t1.AMTTOTAL != t2.sumAMTTOTAL) or (t1.AMTTAXTOT != t2.sumAMTTOTTX))";

            SqlDataReader rdr = null;
            try
            {
                SqlCommand sqc = cntxt.conn.CreateCommand();
                sqc.CommandText = sql;
                sqc.CommandTimeout = 0;
                rdr = sqc.ExecuteReader();
                Int32 errorsLogged = 0;
                while (rdr.Read())
                {
                    String s;
                    String key1 = rdr.GetString(0).TrimEnd();
                    String key2 = rdr.GetString(1).TrimEnd();
                    Decimal amttotal = rdr.GetDecimal(2);
                    Decimal amttaxtot = rdr.GetDecimal(3);
                    // Reader columns are 0 IDVEND, 1 IDRECURR, 2 AMTTOTAL, 3 AMTTAXTOT, 4 IDVEND,
                    // 5 IDRECURR, 6 sumAMTTOTAL and 7 sumAMTTOTTX.
                    Decimal sumAMTTOTAL = rdr.GetDecimal(6);
                    Decimal sumAMTTOTTX = rdr.GetDecimal(7);
                    if (amttotal != sumAMTTOTAL)
                    {
                        s = String.Format("Recurring Payable [{0}, {1}]: Document total [{2}] does not match sum of lines [{3}].", key1, key2, amttotal, sumAMTTOTAL);
                        cntxt.AppendLine(2, s);
                    }
                    if (amttaxtot != sumAMTTOTTX)
                    {
                        s = String.Format("Recurring Payable [{0}, {1}]: Total tax [{2}] does not match sum of tax on lines [{3}].", key1, key2, amttaxtot, sumAMTTOTTX);
                        cntxt.AppendLine(2, s);
                    }

                    if (maxErrorsLogged(++errorsLogged)) { break; }
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (System.Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sql);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally
            {
                if (rdr != null)
                {
                    rdr.Close();
                }
            }
            return true;
        }

        /// <summary>
        /// Compares the lowest posting sequence not yet sent to GL for each batch type in APPJS
        /// with the matching last-sent sequence held in the context's apInfo.
        /// </summary>
        bool testPostSeqHighWaterMarks()
        {
            String sql;

            if (cntxt.cancelled) { return true; }

            TestProlog("Checking Last Posting Sequences Sent to GL values...");
            numTests++;

            // Rows come from posting journals not yet sent to GL (SWPOSTGL=0): one row per batch
            // type, with its lowest unsent sequence.
            sql = "select TYPEBTCH, MIN(POSTSEQNCE) from APPJS"
                + " where SWPOSTGL=0"
                + " group by TYPEBTCH";

            SqlDataReader rdr = null;
            String s = null;
            try
            {
                SqlCommand sqc = cntxt.conn.CreateCommand();
                sqc.CommandText = sql;
                sqc.CommandTimeout = 0;
                rdr = sqc.ExecuteReader();
                Int32 errorsLogged = 0;
                while (rdr.Read())
                {
                    s = null;
                    String typeBtch = rdr.GetString(0).TrimEnd();
                    // The lowest unsent sequence must not be below the recorded last-sent value.
                    // For example, with LastInvcToGL at 50 and an unsent "IN" journal at 42, the
                    // recorded value is reported as incorrect.
                    Decimal minPostSeq = rdr.GetDecimal(1);
                    // Only the batch types IN, PY, AD and RV are checked. A row with any other
                    // TYPEBTCH leaves s null and is ignored.
                    if (typeBtch.Equals("IN"))
                    {
                        if (minPostSeq < cntxt.apInfo.LastInvcToGL)
                        {
                            s = "The value of Last Invoice Posting Sequence Sent to GL is incorrect.";
                        }
                    }
                    else if (typeBtch.Equals("PY"))
                    {
                        if (minPostSeq < cntxt.apInfo.LastPaymToGL)
                        {
                            s = "The value of Last Payment Posting Sequence Sent to GL is incorrect.";
                        }
                    }
                    else if (typeBtch.Equals("AD"))
                    {
                        if (minPostSeq < cntxt.apInfo.LastAdjToGL)
                        {
                            s = "The value of Last Adjustment Posting Sequence Sent to GL is incorrect.";
                        }
                    }
                    else if (typeBtch.Equals("RV"))
                    {
                        if (minPostSeq < cntxt.apInfo.LastRvalToGL)
                        {
                            s = "The value of Last Revaluation Posting Sequence Sent to GL is incorrect.";
                        }
                    }
                    // Only rows that produced a message count toward the error limit, so rows that
                    // pass or are ignored never stop the loop.
                    if (s != null)
                    {
                        cntxt.AppendLine(2, s);
                        if (maxErrorsLogged(++errorsLogged)) { break; }
                    }
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (System.Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sql);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally
            {
                if (rdr != null)
                {
                    rdr.Close();
                }
            }

            return true;
        }

        /// <summary>
        /// Checks each entry of the invoice batches whose BTCHSTTS is not 3. The entry header's
        /// detail count and its totals including tax, excluding tax and tax alone must equal the
        /// count and sums over its APIBD detail lines.
        /// </summary>
        bool testInvoiceBatches()
        {
            if (cntxt.cancelled) { return true; }

            TestProlog("Checking Invoice Batches...");
            numTests++;

            // Invoice
            String sql = @"select t1.CNTBTCH, t1.CNTITEM, t1.INV_DETAILCNT, t1.INV_TOT_W_TAX, t1.INV_TOT_WO_TAX, t1.INV_TOT_TAX, t2.DETAILCNT, t2.TOT_W_TAX, t2.TOT_WO_TAX, t2.TOT_TAX
                        from (select h.CNTBTCH, h.CNTITEM, h.DETAILCNT as INV_DETAILCNT, h.AMTGROSDST as INV_TOT_W_TAX, h.AMTTOTDIST as INV_TOT_WO_TAX, h.AMTTAXTOT as INV_TOT_TAX
                            from APIBH h join APIBC b on b.CNTBTCH=h.CNTBTCH where b.BTCHSTTS != 3
                             ) t1
                        left outer join
                            (select d.CNTBTCH, d.CNTITEM, COUNT(*) as DETAILCNT, SUM(AMTDISTNET + AMTTOTTAX) as TOT_W_TAX, SUM(AMTDISTNET) as TOT_WO_TAX, SUM(AMTTOTTAX) as TOT_TAX
                            from APIBD d join APIBC b on b.CNTBTCH=d.CNTBTCH where b.BTCHSTTS != 3
                            group by d.CNTBTCH, d.CNTITEM) t2
                        on t2.CNTBTCH=t1.CNTBTCH and t2.CNTITEM=t1.CNTITEM
                        where (t2.DETAILCNT != t1.INV_DETAILCNT) or (t2.TOT_W_TAX != t1.INV_TOT_W_TAX) or (t2.TOT_WO_TAX != t1.INV_TOT_WO_TAX) or (t2.TOT_TAX != t1.INV_TOT_TAX)";

            SqlDataReader rdr = null;
            try
            {
                SqlCommand sqc = cntxt.conn.CreateCommand();
                sqc.CommandText = sql;
                sqc.CommandTimeout = 0;
                rdr = sqc.ExecuteReader();
                Int32 errorsLogged = 0;
                while (rdr.Read())
                {
                    // The columns are read in the order of the explicit select list: header batch
                    // and entry, then header values 2 to 5, then recomputed values 6 to 9. An
                    // entry with no details yields NULL comparisons and is not returned.
                    Decimal batch = rdr.GetDecimal(0);
                    Decimal entry = rdr.GetDecimal(1);
                    Int32 detailCnt_hdr = rdr.GetInt32(2);
                    Decimal totInclTax_hdr = rdr.GetDecimal(3);
                    Decimal totExclTax_hdr = rdr.GetDecimal(4);
                    Decimal tottax_hdr = rdr.GetDecimal(5);
                    Int32 detailCnt_Actual = rdr.GetInt32(6);
                    Decimal totInclTax_Actual = rdr.GetDecimal(7);
                    Decimal totExclTax_Actual = rdr.GetDecimal(8);
                    Decimal tottax_Actual = rdr.GetDecimal(9);
                    // Writes one heading line per entry at level 2 and then each differing value
                    // at level 3, so one entry can produce up to five lines.
                    cntxt.AppendLine(2, String.Format("Batch {0} Entry {1} has the following errors:", batch, entry));
                    if(detailCnt_hdr != detailCnt_Actual)
                    {
                        cntxt.AppendLine(3, String.Format("Number of Details: Value in header {0}. Actual {1}.", detailCnt_hdr, detailCnt_Actual));
                    }
                    if(totInclTax_hdr != totInclTax_Actual)
                    {
                        cntxt.AppendLine(3, String.Format("Total Including Tax: Value in header {0}. Summed from details {1}.", totInclTax_hdr, totInclTax_Actual));
                    }
                    if(totExclTax_hdr != totExclTax_Actual)
                    {
                        cntxt.AppendLine(3, String.Format("Total Excluding Tax: Value in header {0}. Summed from details {1}.", totExclTax_hdr, totExclTax_Actual));
                    }
                    if(tottax_hdr != tottax_Actual)
                    {
                        cntxt.AppendLine(3, String.Format("Total Tax: Value in header {0}. Summed from details {1}.", tottax_hdr, tottax_Actual));
                    }
                    // The error limit counts entries, not individual differing values.
                    if (maxErrorsLogged(++errorsLogged)) { break; }
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (System.Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sql);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally
            {
                if (rdr != null)
                {
                    rdr.Close();
                }
            }


            return true;
        }
        
        /// <summary>
        /// Report records in the APVENC table whose contact does not exist in the MTCONC table,
        /// and delete them when orphan deletion is enabled
        /// </summary>
        /// <returns>always true</returns>
        bool testMultipleContacts()
        {
            // The check runs only when the application set contains "MT", since the query reads
            // its MTCONC table.
            if (cntxt.cancelled) { return true; }
            if (!cntxt.activeApps.ContainsKey("MT")) { return true; }

            TestProlog("Checking Multiple Contacts...");
            numTests++;
            
            // Selects vendor-contact rows whose IDCONTACT has no match in MTCONC.
            String sql = @"SELECT [VENDORID],[IDCONTACT] from [APVENC] where [IDCONTACT] NOT IN (SELECT [IDCONTACT] FROM [MTCONC])";

            SqlDataReader rdr = null;
            SqlCommand sqc;
            Int32 errorsLogged;
            try
            {
                sqc = cntxt.conn.CreateCommand();
                sqc.CommandText = sql;
                sqc.CommandTimeout = 0;
                rdr = sqc.ExecuteReader();
                errorsLogged = 0;
                while (rdr.Read())
                {
                    String strVendor = rdr.GetString(0).TrimEnd();
                    String strContact = rdr.GetString(1).TrimEnd();
                    cntxt.AppendLine(2, String.Format("Contact '{0}' does not exist for Vendor Number '{1}'.", strContact, strVendor));

                    if (maxErrorsLogged(++errorsLogged)) { break; }
                }

                // The reader is closed before the same command and connection run the DELETE,
                // because a SqlConnection without multiple active result sets rejects a new
                // command while a reader is open. Setting it to null keeps the finally block from
                // closing it a second time.
                rdr.Close();
                rdr = null;
                
                // Deletion needs at least one reported orphan and deleteOrphans enabled. The
                // DELETE removes every orphan that matches, including any beyond those logged
                // before the error limit stopped the loop.
                if (errorsLogged > 0 && this.app.deleteOrphans)
                {
                    // sql is reassigned before execution, so if the delete fails, the catch block
                    // logs the DELETE text instead of the SELECT.
                    sql = @"DELETE FROM [APVENC] WHERE [IDCONTACT] NOT IN (SELECT IDCONTACT FROM [MTCONC])";
                    sqc.CommandText = sql;
                    sqc.CommandTimeout = 0;
                    Int32 rowsAffected = sqc.ExecuteNonQuery();
                    if (rowsAffected > 0)
                    {
                        String msg;
                        // Picks the singular or the plural wording. For example, 1 row gives
                        // "Multiple Contact deleted" and 3 rows give "Multiple Contacts deleted".
                        if (rowsAffected == 1)
                        {
                            msg = String.Format("### {0} Vendor linked Multiple Contact deleted.", rowsAffected);
                        }
                        else
                        {
                            msg = String.Format("### {0} Vendor linked Multiple Contacts deleted.", rowsAffected);
                        }
                        cntxt.AppendLine();
                        cntxt.AppendLine(2, msg);
                        cntxt.AppendLine();
                    }
                }
                // Reports the number of orphans that were logged, not the number of rows deleted.
                sumErrorsLogged(errorsLogged);

            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sql);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally
            {
                if (rdr != null)
                {
                    rdr.Close();
                }
            }

            return true;
        }
    }
}
