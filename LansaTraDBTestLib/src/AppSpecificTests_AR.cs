/*
 * Runs a series of SQL consistency checks over the AR tables on the shared cntxt.conn connection.
 * Each check compares a stored header value, total or counter with values derived from related
 * detail rows. performTests calls the checks in turn. Each check returns at once if
 * cntxt.cancelled is set; otherwise it calls TestProlog, increments numTests, runs one query,
 * writes a message through cntxt.AppendLine for each mismatching row until maxErrorsLogged says to
 * stop, and passes its count to sumErrorsLogged. Query failures are logged with the SQL text and
 * set runtimeError instead of propagating. Three shared helpers build ROUND-based currency-decimal
 * queries from a table name, its dictionary key fields and a list of amount columns, and only
 * testMultipleContacts can change data.
 */
using System;
using System.Data.SqlClient;
using LansaTra.DBToolsLib;

namespace LansaTra.DBTestLib
{
    /// <summary>
    /// Contains specific tests for the AR application.
    /// </summary>
    [System.Reflection.Obfuscation(Exclude = true, ApplyToMembers = true)]
    class AppSpecificTests_AR : BaseTest
    {
        /// <summary>
        /// Performs app-specific tests.
        /// </summary>
        public override bool performTests()
        {
            // The checks' return values are not combined into success, so this method returns
            // true. Findings reach the caller only through the log, numTests, the error counts
            // passed to sumErrorsLogged and runtimeError.
            bool success = true;

            // start testing
            testCustomerOpenInvcCount();
            // Each check tests cntxt.cancelled on entry, so a cancellation between two calls makes
            // every remaining check return without querying or counting a test.
            testCustomerBalances();
            testCustomerPrepaymentTotals();
            testARCUSNextCUID();
            testNatAcctBalances();
            testAROBLCurrencyDecimals();
            testARCUSCurrencyDecimals();
            testARNATCurrencyDecimals();
            testDocumentPaymentSchedules();
            testDocumentScheduleAmountsPaid();
            testDocumentPaidFlag();
            testDocumentDetailCounts();
            testDocumentLatestActivity();
            testARRRHCurrencyDecimals();
            testRecChargeAmounts();
            testPostSeqHighWaterMarks();
            testInvoiceBatches();
            testMultipleContacts();

            return (success);

        } // performTests

        /// <summary>
        /// Tests that open invoice count is consistent with details.
        /// </summary>
        private bool testCustomerOpenInvcCount()
        {
            // When the run is cancelled, the check returns true without counting a test; every
            // check in this class starts this way.
            if (cntxt.cancelled) { return (true); }

            TestProlog("Checking Customer open invoice count...");
            numTests++;

            // Compares each customer's stored open-invoice count with the number of AROBL rows
            // that are unpaid (SWPAID=0) and have TRXTYPETXT 1. Example: ARCUS holds 3 and AROBL
            // has 2 such rows, so the customer is returned. A customer with no such rows gets NULL
            // from the outer join; NULL != x is not true in SQL, so that customer is not returned
            // whatever its stored count.
            string sqlStatement = "select * from (select IDCUST, CNTOPENINV from ARCUS) t1 " +
                                  "left outer join (select IDCUST, COUNT(IDINVC) as CNTOPENINV " +
                                                    "from AROBL " +
                                                    "where SWPAID=0 and TRXTYPETXT=1 " + // 1=Invoice
                                                    "group by IDCUST) t2 " +
                                  "on t2.IDCUST=t1.IDCUST " +
                                  "where (t2.CNTOPENINV != t1.CNTOPENINV)";

            SqlDataReader rdr = null;
            try
            {
                // The command is created on cntxt.conn, which has to be open already for
                // ExecuteReader to succeed.
                SqlCommand tsqlCmd = cntxt.conn.CreateCommand();
                tsqlCmd.CommandText = sqlStatement;
                // A CommandTimeout of 0 gives the command no time limit.
                tsqlCmd.CommandTimeout = 0;

                rdr = tsqlCmd.ExecuteReader();
                int errorsLogged = 0;
                while (rdr.Read())
                {
                    // select * returns the t1 columns IDCUST (0) and CNTOPENINV (1), then the t2
                    // columns IDCUST (2) and the count (3). The stored count is read as a decimal,
                    // and the COUNT result is read as an int.
                    string msg = string.Format(
                        "Customer [{0}]: Open invoice count [{1}] does not match the number of invoices with an unpaid balance [{2}].",
                        rdr.GetString(0).TrimEnd(),
                        rdr.GetDecimal(1),
                        rdr.GetInt32(3));
                    cntxt.AppendLine(2, msg);
                    // maxErrorsLogged is asked after each reported row; once it returns true, the
                    // remaining rows are left unread.
                    if (maxErrorsLogged(++errorsLogged))
                        break;
                }
                // Receives the number of rows reported, which is zero when nothing mismatched.
                sumErrorsLogged(errorsLogged);
            }
            catch (Exception ex)
            {
                // On any failure, the SQL text and the exception message are logged and
                // runtimeError is set. The method still returns true, so performTests goes on to
                // the later checks.
                cntxt.AppendLine(2, "ERROR: " + sqlStatement);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally { if (rdr != null) rdr.Close(); }

            return (true);
        } // testCustomerOpenInvcCount

        /// <summary>
        /// Tests that Customer balances are consistent with outstanding invoice amounts.
        /// </summary>
        private bool testCustomerBalances()
        {
            if (cntxt.cancelled) { return (true); }

            TestProlog("Checking Customer balances...");
            numTests++;

            // Sums AMTDUETC and AMTDUEHC over all AROBL rows of each customer, whatever their type
            // or paid state, and returns customers whose stored balance differs in either
            // currency. Example: AMTBALDUET 500 with documents due 300 and 150 gives sumAMTDUETC
            // 450, so the customer is returned.
            string sqlStatement = "select * from (select IDCUST, AMTBALDUET, AMTBALDUEH from ARCUS) t1 " +
                                  "left outer join (select IDCUST, SUM(AMTDUETC) as sumAMTDUETC, " +
                                                                 "SUM(AMTDUEHC) as sumAMTDUEHC " +
                                                    "from AROBL group by IDCUST) t2 " +
                                  "on t2.IDCUST=t1.IDCUST " +
                                  "where ((t2.sumAMTDUETC != t1.AMTBALDUET) or (t2.sumAMTDUEHC != t1.AMTBALDUEH))";

            SqlDataReader rdr = null;
            try
            {
                SqlCommand tsqlCmd = cntxt.conn.CreateCommand();
                tsqlCmd.CommandText = sqlStatement;
                tsqlCmd.CommandTimeout = 0;

                // Only mismatching customers come back from the query, so every row read is an
                // error to report.
                rdr = tsqlCmd.ExecuteReader();
                int errorsLogged = 0;
                while (rdr.Read())
                {
                    // Columns 0-2 are the ARCUS IDCUST, AMTBALDUET and AMTBALDUEH; column 3 is the
                    // joined IDCUST, and columns 4 and 5 are the two sums.
                    string msg;
                    string custid = rdr.GetString(0).TrimEnd();
                    decimal srcBal = rdr.GetDecimal(1);
                    decimal srcSum = rdr.GetDecimal(4);
                    decimal homeBal = rdr.GetDecimal(2);
                    decimal homeSum = rdr.GetDecimal(5);
                    // The two currencies are checked separately. One row can therefore write two
                    // messages, but it adds only one to errorsLogged.
                    if (srcBal != srcSum)
                    {
                        msg = string.Format(
                            "Customer [{0}]: Source balance [{1}] does not match sum of document outstanding source amounts [{2}].",
                            custid, srcBal, srcSum);
                        cntxt.AppendLine(2, msg);
                    }
                    if (homeBal != homeSum)
                    {
                        msg = string.Format(
                            "Customer [{0}]: Functional balance [{1}] does not match sum of document outstanding functional amounts [{2}].",
                            custid, homeBal, homeSum);
                        cntxt.AppendLine(2, msg);
                    }
                    if (maxErrorsLogged(++errorsLogged))
                        break;
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sqlStatement);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally { if (rdr != null) rdr.Close(); }

            return (true);
        } // testCustomerBalances

        /// <summary>
        /// Tests that Customer prepayment totals are consistent with outstanding prepayments.
        /// </summary>
        private bool testCustomerPrepaymentTotals()
        {
            if (cntxt.cancelled) { return (true); }

            TestProlog("Checking Customer prepayment totals...");
            numTests++;

            // Counts and sums only unpaid AROBL rows with TRXTYPETXT 10. A mismatch in the count,
            // the source total or the functional total returns the customer; customers with no
            // such rows get NULLs and are not returned.
            string sqlStatement = "select * from (select IDCUST, CNTPPDINVC, AMTPPDINVT, AMTPPDINVH from ARCUS) t1 " +
                                  "left outer join (select IDCUST, count(IDINVC) as NUMPP, sum(AMTDUETC) as TOTPPT, sum(AMTDUEHC) as TOTPPH " +
                                                     "from AROBL where TRXTYPETXT=10 and SWPAID=0 group by IDCUST) t2 " + // 10=prepayment
                                  "on (t2.IDCUST = t1.IDCUST) " +
                                  "where ((t1.CNTPPDINVC != t2.NUMPP) or (t1.AMTPPDINVT != t2.TOTPPT) or (t1.AMTPPDINVH != t2.TOTPPH))";

            SqlDataReader rdr = null;
            try
            {
                SqlCommand tsqlCmd = cntxt.conn.CreateCommand();
                tsqlCmd.CommandText = sqlStatement;
                tsqlCmd.CommandTimeout = 0;

                rdr = tsqlCmd.ExecuteReader();
                int errorsLogged = 0;
                while (rdr.Read())
                {
                    string msg;
                    // Columns 0-3 are the ARCUS fields, and columns 4-7 are the joined IDCUST,
                    // NUMPP, TOTPPT and TOTPPH. The stored count is a decimal, and C# widens the
                    // int COUNT to decimal for the comparison.
                    string custid = rdr.GetString(0).TrimEnd();
                    decimal cnt_arcus = rdr.GetDecimal(1);
                    decimal amt_arcus_trn = rdr.GetDecimal(2);
                    decimal amt_arcus_home = rdr.GetDecimal(3);
                    int cnt_arobl = rdr.GetInt32(5);
                    decimal amt_arobl_trn = rdr.GetDecimal(6);
                    decimal amt_arobl_home = rdr.GetDecimal(7);
                    if (cnt_arcus != cnt_arobl)
                    {
                        msg = string.Format(
                            "Customer [{0}]: Number of open prepayments [{1}] does not match count of unpaid prepayments [{2}].",
                            custid, cnt_arcus, cnt_arobl);
                        cntxt.AppendLine(2, msg);
                    }
                    if (amt_arcus_trn != amt_arobl_trn)
                    {
                        msg = string.Format(
                            "Customer [{0}]: Open prepayment balance in source [{1}] does not match sum of outstanding prepayment source amounts [{2}].",
                            custid, amt_arcus_trn, amt_arobl_trn);
                        cntxt.AppendLine(2, msg);
                    }
                    if (amt_arcus_home != amt_arobl_home)
                    {
                        msg = string.Format(
                            "Customer [{0}]: Open prepayment balance in functional [{1}] does not match sum of outstanding prepayment functional amounts [{2}].",
                            custid, amt_arcus_home, amt_arobl_home);
                        cntxt.AppendLine(2, msg);
                    }
                    if (maxErrorsLogged(++errorsLogged))
                        break;
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sqlStatement);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally { if (rdr != null) rdr.Close(); }

            return (true);
        } // testCustomerPrepaymentTotals

        /// <summary>
        /// Tests that ARCUS.NEXTCUID is greater than the maximum value of ARPYM.CUID for the customer.
        /// </summary>
        private bool testARCUSNextCUID()
        {
            if (cntxt.cancelled) { return (true); }

            TestProlog("Checking Customer Next CUID values...");
            numTests++;

            // Returns customers whose NEXTCUID is not above the highest CUID among their ARPYM
            // rows. Example: NEXTCUID 7 with ARPYM CUIDs up to 7 is returned, while NEXTCUID 8
            // passes. A customer with no ARPYM rows gets NULL MAXPYMCUID, fails the <= test and is
            // never returned.
            string sqlStatement = "select t1.IDCUST, t1.NEXTCUID, t2.MAXPYMCUID from " +
                                  "(select IDCUST, NEXTCUID from ARCUS) t1 " +
                                  "left outer join (select IDCUST, MAX(CUID) as MAXPYMCUID from ARPYM group by IDCUST) t2 " +
                                  "on t2.IDCUST=t1.IDCUST " +
                                  "where t1.NEXTCUID <= t2.MAXPYMCUID";

            SqlDataReader rdr = null;
            try
            {
                SqlCommand tsqlCmd = cntxt.conn.CreateCommand();
                tsqlCmd.CommandText = sqlStatement;
                tsqlCmd.CommandTimeout = 0;

                rdr = tsqlCmd.ExecuteReader();
                int errorsLogged = 0;
                while (rdr.Read())
                {
                    string custid = rdr.GetString(0).TrimEnd();
                    // This query selects exactly three columns, so indexes 0-2 map directly, and
                    // both numbers are read as int.
                    int nextCUID = rdr.GetInt32(1);
                    int maxCUID = rdr.GetInt32(2);
                    string msg = string.Format(
                        "Customer [{0}]: The value of NEXTCUID [{1}] should be greater than the maximum value of CUID [{2}] in ARPYM for the customer.",
                        custid, nextCUID, maxCUID);
                    cntxt.AppendLine(2, msg);
                    if (maxErrorsLogged(++errorsLogged))
                        break;
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sqlStatement);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally { if (rdr != null) rdr.Close(); }

            return (true);
        } // testARCUSNextCUID

        /// <summary>
        /// Tests that National Account balances are consistent with member customers.
        /// </summary>
        private bool testNatAcctBalances()
        {
            if (cntxt.cancelled) { return (true); }

            TestProlog("Checking National Account balances...");
            numTests++;

            // Rolls up ARCUS open-invoice counts and due balances by IDNATACCT and compares the
            // totals with the ARNAT header. Example: members with counts 2 and 3 give
            // sumCNTOPENINV 5, so an ARNAT count of 4 returns the account. ARNAT names its
            // balances AMTBALDUTC and AMTBALDUHC, while ARCUS uses AMTBALDUET and AMTBALDUEH.
            string sqlStatement = "select * from (select IDNATACCT, CNTOPENINV, AMTBALDUTC, AMTBALDUHC from ARNAT) t1 " +
                                  "left outer join (select IDNATACCT, SUM(CNTOPENINV) as sumCNTOPENINV, " +
                                                                     "SUM(AMTBALDUET) as sumAMTBALDUET, " +
                                                                     "SUM(AMTBALDUEH) as sumAMTBALDUEH " +
                                                    "from ARCUS group by IDNATACCT) t2 " +
                                  "on (t2.IDNATACCT = t1.IDNATACCT) " +
                                  "where ((t1.CNTOPENINV != t2.sumCNTOPENINV) or " +
                                         "(t1.AMTBALDUTC != t2.sumAMTBALDUET) or " +
                                         "(t1.AMTBALDUHC != t2.sumAMTBALDUEH))";

            SqlDataReader rdr = null;
            try
            {
                SqlCommand tsqlCmd = cntxt.conn.CreateCommand();
                tsqlCmd.CommandText = sqlStatement;
                tsqlCmd.CommandTimeout = 0;

                rdr = tsqlCmd.ExecuteReader();
                int errorsLogged = 0;
                while (rdr.Read())
                {
                    string msg;
                    // Columns 0-3 come from ARNAT and columns 5-7 are the sums; column 4, the
                    // joined IDNATACCT, is not read.
                    string natacct = rdr.GetString(0).TrimEnd();
                    decimal cnt_arnat = rdr.GetDecimal(1);
                    decimal amt_arnat_trn = rdr.GetDecimal(2);
                    decimal amt_arnat_home = rdr.GetDecimal(3);
                    decimal cnt_arcus = rdr.GetDecimal(5);
                    decimal amt_arcus_trn = rdr.GetDecimal(6);
                    decimal amt_arcus_home = rdr.GetDecimal(7);
                    if (cnt_arnat != cnt_arcus)
                    {
                        msg = string.Format(
                            "National Account [{0}]: Open invoice count [{1}] does not match sum of member customer open invoice counts [{2}].",
                            natacct, cnt_arnat, cnt_arcus);
                        cntxt.AppendLine(2, msg);
                    }
                    if (amt_arnat_trn != amt_arcus_trn)
                    {
                        msg = string.Format(
                            "National Account [{0}]: Source balance [{1}] does not match sum of member customer source balances [{2}].",
                            natacct, amt_arnat_trn, amt_arcus_trn);
                        cntxt.AppendLine(2, msg);
                    }
                    if (amt_arnat_home != amt_arcus_home)
                    {
                        msg = string.Format(
                            "National Account [{0}]: Functional balance [{1}] does not match sum of member customer functional balances [{2}].",
                            natacct, amt_arnat_home, amt_arcus_home);
                        cntxt.AppendLine(2, msg);
                    }
                    if (maxErrorsLogged(++errorsLogged))
                        break;
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sqlStatement);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally { if (rdr != null) rdr.Close(); }

            return (true);
        } // testNatAcctBalances

        /// <summary>
        /// Test that amounts in the specific currency fields have the correct number of digits after the decimal place.
        /// </summary>
        /// <param name="tableName">Name of the database table to look in.</param>
        /// <param name="fiscYearField">Name of the fiscal year field for filtering (or NULL).</param>
        /// <param name="label">Text label for this test.</param>
        /// <param name="curAmountFields">Array of fields containing amounts in the specific currency to test.</param>
        /// <param name="curCustomerCodeField">Name of the field holding the joining Customer ID.</param>
        private bool testCustomerCurrencyDecimals(
            string tableName,
            string fiscYearField,
            string label,
            string[] curAmountFields, 
            string curCustomerCodeField)
        {
            // The currency here comes from the customer, not the row itself. Each row of tableName
            // is joined to ARCUS on curCustomerCodeField, and its amounts are rounded to the
            // DECIMALS that CSCCD holds for ARCUS.CODECURN.
            string mathStmt = string.Empty;

            // get the DD info for the table
            DCTTABLE table = cntxt.lookupTableInDictionary(tableName);

            // build the sql statement
            string fieldNames = TestContext.getKeyFields(table, 0, string.Format("[{0}]", tableName));
            // The select list starts with the key-0 fields qualified by the table name and
            // continues with each amount column, so the leading numSegments reader columns form
            // the key.
            for (int t = 0; t < curAmountFields.Length; t++)
            {
                fieldNames += string.Format(", [{0}].[{1}]", tableName, curAmountFields[t]);
            }
            // The fiscal-year column is added to the inner select only when the filter applies.
            // The later condition refers to t1.[fiscYearField], and t1 here is a derived table
            // that exposes only the columns it lists.
            if (fiscYearField != null && cntxt.earliestFiscalYear != null)
            {
                fieldNames += string.Format(", [{0}].[{1}]", tableName, fiscYearField);
            }
            // Builds one ROUND test per amount column, joined by or. Example: 12.345 with DECIMALS
            // 2 rounds to 12.350, which differs, so the row is returned; 12.340 rounds to itself
            // and passes. A currency missing from CSCCD leaves DECIMALS NULL, the test is not
            // true, and the row is not returned.
            for (int t = 0; t < curAmountFields.Length; t++)
            {
                if (t > 0) mathStmt += " or ";
                mathStmt += string.Format("(ROUND(t1.[{0}],t2.DECIMALS) != t1.[{1}])", curAmountFields[t], curAmountFields[t]);
            }
            // The comma join with ARCUS is an inner join, so rows whose customer is not in ARCUS
            // drop out. The customer currency is exposed as ARCUS_CODECURN for the CSCCD join.
            string sqlStatement = string.Format(
                "select * from (select {0}, ARCUS.CODECURN as ARCUS_CODECURN from [{1}], ARCUS where ARCUS.IDCUST=[{2}].[{3}]) t1 " +
                "left outer join (select CURID, DECIMALS from CSCCD) t2 on (t2.CURID=t1.ARCUS_CODECURN) " +
                "where ({4})",
                fieldNames, tableName, tableName, curCustomerCodeField, mathStmt);
            // The condition is appended after the parenthesised or-list, so the fiscal-year limit
            // applies to every amount test.
            if (fiscYearField != null && cntxt.earliestFiscalYear != null)
            {
                sqlStatement += string.Format(" and (t1.[{0}] >= @fiscYear)", fiscYearField);
            }

            SqlDataReader rdr = null;
            try
            {
                SqlCommand tsqlCmd = cntxt.conn.CreateCommand();
                tsqlCmd.CommandText = sqlStatement;
                tsqlCmd.CommandTimeout = 0;
                // The parameter is added under the same condition that put @fiscYear into the
                // text, which keeps the two in step.
                if (fiscYearField != null && cntxt.earliestFiscalYear != null)
                    tsqlCmd.Parameters.AddWithValue("@fiscYear", cntxt.earliestFiscalYear);

                rdr = tsqlCmd.ExecuteReader();
                int errorsLogged = 0;
                while (rdr.Read())
                {
                    // construct key fields
                    string keys = string.Empty;
                    // Joins the leading numSegments columns with commas to identify the row in the
                    // message.
                    for (int t = 0; t < table.keys[0].numSegments; t++)
                    {
                        if (t > 0) keys += ", ";
                        keys += TestContext.rdrGetFieldAsString(rdr, t);
                    }
                    string msg = string.Format("{0}: [{1}]: One or more source currency amounts has too many digits after the decimal point.", label, keys);
                    cntxt.AppendLine(2, msg);
                    if (maxErrorsLogged(++errorsLogged))
                        break;
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sqlStatement);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally { if (rdr != null) rdr.Close(); }

            return (true);
        } // testCustomerCurrencyDecimals

        /// <summary>
        /// Test that Source amounts have the correct number of digits after the decimal place.
        /// </summary>
        /// <param name="tableName">Name of the database table to look in.</param>
        /// <param name="fiscYearField">Name of the fiscal year field for filtering (or NULL).</param>
        /// <param name="label">Text label for this test.</param>
        /// <param name="curAmountFields">Array of fields containing amounts in the specific currency to test.</param>
        /// <param name="curCodeField">Name of the text field holding the specific currency code.</param>
        /// <returns></returns>
        private bool testSourceCurrencyDecimals(
            string tableName,
            string fiscYearField,
            string label,
            string[] curAmountFields, 
            string curCodeField)
        {
            // Rounds each amount to the DECIMALS of the currency named in the row's own
            // curCodeField, found through a left join to CSCCD.
            string mathStmt = string.Empty;

            // get the DD info for the table
            DCTTABLE table = cntxt.lookupTableInDictionary(tableName);

            // build the sql statement
            string fieldNames = TestContext.getKeyFields(table, 0, "t1");
            // Key fields are prefixed with the alias t1 and the amount columns follow them, so the
            // first numSegments reader columns form the key.
            for (int t = 0; t < curAmountFields.Length; t++)
            {
                fieldNames += string.Format(", t1.[{0}]", curAmountFields[t]);
            }
            for (int t = 0; t < curAmountFields.Length; t++)
            {
                if (t > 0) mathStmt += " or ";
                // Uses the same per-amount ROUND test as testCustomerCurrencyDecimals; any one
                // failing amount returns the row.
                mathStmt += string.Format("(ROUND(t1.[{0}],t2.DECIMALS) != t1.[{1}])",  curAmountFields[t], curAmountFields[t]);
            }
            string sqlStatement = string.Format(
                "select {0} from [{1}] t1 " +
                "left outer join CSCCD t2 on (t2.CURID=t1.{2}) " +
                "where ({3})", 
                fieldNames, tableName, curCodeField, mathStmt);
            // Here t1 is the alias of the base table, so the fiscal-year column can be filtered on
            // without being in the select list.
            if (fiscYearField != null && cntxt.earliestFiscalYear != null)
            {
                sqlStatement += string.Format(" and (t1.[{0}] >= @fiscYear)", fiscYearField);
            }

            SqlDataReader rdr = null;
            try
            {
                SqlCommand tsqlCmd = cntxt.conn.CreateCommand();
                tsqlCmd.CommandText = sqlStatement;
                tsqlCmd.CommandTimeout = 0;
                if (fiscYearField != null && cntxt.earliestFiscalYear != null)
                    tsqlCmd.Parameters.AddWithValue("@fiscYear", cntxt.earliestFiscalYear);

                rdr = tsqlCmd.ExecuteReader();
                int errorsLogged = 0;
                while (rdr.Read())
                {
                    // construct key fields
                    string keys = string.Empty;
                    for (int t = 0; t < table.keys[0].numSegments; t++)
                    {
                        if (t > 0) keys += ", ";
                        keys += TestContext.rdrGetFieldAsString(rdr, t);
                    }
                    string msg = string.Format("{0}: [{1}]: One or more source currency amounts has too many digits after the decimal point.", label, keys);
                    cntxt.AppendLine(2, msg);
                    if (maxErrorsLogged(++errorsLogged))
                        break;
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sqlStatement);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally { if (rdr != null) rdr.Close(); }

            return (true);
        } // testSourceCurrencyDecimals

        /// <summary>
        /// Test that Functional amounts have the correct number of digits after the decimal place.
        /// </summary>
        /// <param name="tableName">Name of the database table to look in.</param>
        /// <param name="fiscYearField">Name of the fiscal year field for filtering (or NULL).</param>
        /// <param name="label">Text label for this test.</param>
        /// <param name="curAmountFields">Array of fields containing amounts in the specific currency to test.</param>
        /// <returns></returns>
        private bool testFunctionalCurrencyDecimals(
            string tableName,
            string fiscYearField,
            string label,
            string[] curAmountFields)
        {
            // All functional amounts use the single precision cntxt.companyInfo.HomeCurDecimals,
            // which is written into the SQL as a literal, so no currency table is joined.
            string mathStmt = string.Empty;

            // get the DD info for the table
            DCTTABLE table = cntxt.lookupTableInDictionary(tableName);
            int decimalPlaces = cntxt.companyInfo.HomeCurDecimals;

            // build the sql statement
            string fieldNames = TestContext.getKeyFields(table, 0, null);
            // Column names have no table prefix because the query reads only one table.
            for (int t = 0; t < curAmountFields.Length; t++)
            {
                fieldNames += string.Format(", [{0}]", curAmountFields[t]);
            }
            for (int t = 0; t < curAmountFields.Length; t++)
            {
                if (t > 0) mathStmt += " or ";
                // Example: with 2 home decimals, an amount of 10.005 rounds to 10.010, which
                // differs, so the row is returned.
                mathStmt += string.Format("(ROUND([{0}],{1}) != [{2}])", curAmountFields[t], decimalPlaces, curAmountFields[t]);
            }
            string sqlStatement = string.Format("select {0} from [{1}] where ({2})", fieldNames, tableName, mathStmt);
            // The filter is added only when both a field name and cntxt.earliestFiscalYear are
            // present.
            if (fiscYearField != null && cntxt.earliestFiscalYear != null)
            {
                sqlStatement += string.Format(" and ([{0}] >= @fiscYear)", fiscYearField);
            }

            SqlDataReader rdr = null;
            try
            {
                SqlCommand tsqlCmd = cntxt.conn.CreateCommand();
                tsqlCmd.CommandText = sqlStatement;
                tsqlCmd.CommandTimeout = 0;
                if (fiscYearField != null && cntxt.earliestFiscalYear != null)
                    tsqlCmd.Parameters.AddWithValue("@fiscYear", cntxt.earliestFiscalYear);

                rdr = tsqlCmd.ExecuteReader();
                int errorsLogged = 0;
                while (rdr.Read())
                {
                    // construct key fields
                    string keys = string.Empty;
                    for (int t = 0; t < table.keys[0].numSegments; t++)
                    {
                        if (t > 0) keys += ", ";
                        keys += TestContext.rdrGetFieldAsString(rdr, t);
                    }
                    string msg = string.Format("{0}: [{1}]: One or more functional currency amounts has too many digits after the decimal point.", label, keys);
                    cntxt.AppendLine(2, msg);
                    if (maxErrorsLogged(++errorsLogged))
                        break;
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sqlStatement);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally { if (rdr != null) rdr.Close(); }

            return (true);
        } // testFunctionalCurrencyDecimals

        /// <summary>
        /// Tests Customer Functional and Source currency amounts have the correct number of digits after the decimal place.
        /// </summary>
        private bool testARCUSCurrencyDecimals()
        {
            // Runs the functional check and then the source check on ARCUS, each counted as its
            // own test. The source check takes each customer's currency from its CODECURN. Both
            // helpers return true, so success stays true.
            bool success = true;

            if (cntxt.cancelled) { return (true); }

            string[] colsFunctional = { "AMTBALDUEH", "AMTPPDINVH", "RTGAMTHC" };
            string[] colsSource = { "AMTBALDUET", "AMTPPDINVT", "RTGAMTTC" };

            TestProlog("Checking Customer functional currency decimals...");
            numTests++;
            // ARCUS passes no fiscal-year field, so every customer is checked whatever
            // earliestFiscalYear holds.
            success &= testFunctionalCurrencyDecimals("ARCUS", null, "Customer", colsFunctional);

            TestProlog("Checking Customer source currency decimals...");
            numTests++;
            success &= testSourceCurrencyDecimals("ARCUS", null, "Customer", colsSource, "CODECURN");

            return (success);
        } // testARCUSCurrencyDecimals

        /// <summary>
        /// Tests National Account Functional and Source currency amounts have the correct number of digits after the decimal place.
        /// </summary>
        private bool testARNATCurrencyDecimals()
        {
            // Follows the same pattern for ARNAT, with one amount column per currency and no
            // fiscal-year filter.
            bool success = true;

            if (cntxt.cancelled) { return (true); }

            string[] colsFunctional = {"AMTBALDUHC" };
            string[] colsSource = { "AMTBALDUTC" };

            TestProlog("Checking National Account functional currency decimals...");
            numTests++;
            success &= testFunctionalCurrencyDecimals("ARNAT", null, "National Account", colsFunctional);

            TestProlog("Checking National Account source currency decimals...");
            numTests++;
            success &= testSourceCurrencyDecimals("ARNAT", null, "National Account", colsSource, "CODECURN");

            return (success);
        } // testARNATCurrencyDecimals

        /// <summary>
        /// Tests Document Functional and Source currency amounts have the correct number of digits after the decimal place.
        /// </summary>
        private bool testAROBLCurrencyDecimals()
        {
            // AROBL passes FISCYR, so both checks skip documents before cntxt.earliestFiscalYear
            // when that value is set.
            bool success = true;

            if (cntxt.cancelled) { return (true); }

            string[] colsFunctional = { "AMTINVCHC", "AMTDUEHC", "AMTTXBLHC", "AMTNONTXHC", "AMTTAXHC" };
            string[] colsSource = { "AMTINVCTC", "AMTDUETC", "AMTTXBLTC", "AMTNONTXTC", "AMTTAXTC" };

            TestProlog("Checking Document functional currency decimals...");
            numTests++;
            success &= testFunctionalCurrencyDecimals("AROBL", "FISCYR", "Document", colsFunctional);

            TestProlog("Checking Document source currency decimals...");
            numTests++;
            success &= testSourceCurrencyDecimals("AROBL", "FISCYR", "Document", colsSource, "CODECURN");

            return (success);
        } // testAROBLCurrencyDecimals

        /// <summary>
        /// Tests Receipt Functional and Source currency amounts have the correct number of digits after the decimal place.
        /// </summary>
        private bool testARRRHCurrencyDecimals()
        {
            // ARRRH gets three counted checks. Functional amounts are rounded at company
            // precision, AMTPAYM at the precision of the receipt's CODECURN, and AMTRMITTC at the
            // precision of the paying customer's currency found through IDCUST in ARCUS.
            bool success = true;

            if (cntxt.cancelled) { return (true); }

            string[] colsFunctional = { "AMTRMITHC" };
            string[] colsSource = { "AMTRMITTC" };
            string[] colsBankSource = { "AMTPAYM" };

            TestProlog("Checking Receipt functional currency decimals...");
            numTests++;
            success &= testFunctionalCurrencyDecimals("ARRRH", "FISCYR", "Receipt", colsFunctional);

            TestProlog("Checking Receipt bank currency decimals...");
            numTests++;
            success &= testSourceCurrencyDecimals("ARRRH", "FISCYR", "Receipt", colsBankSource, "CODECURN");

            TestProlog("Checking Receipt customer currency decimals...");
            numTests++;
            success &= testCustomerCurrencyDecimals("ARRRH", "FISCYR", "Receipt", colsSource, "IDCUST");

            return (success);
        } // testARRRHCurrencyDecimals

        /// <summary>
        /// Test that Document payment schedule amounts add up to the total amount.
        /// </summary>
        private bool testDocumentPaymentSchedules()
        {
            if (cntxt.cancelled) { return (true); }

            TestProlog("Checking Document scheduled payments...");
            numTests++;

            // build sql statement
            string sqlStatement =
                "select t1.IDCUST, t1.IDINVC, t1.TRXTYPETXT, t1.AMTINVCHC, t2.AMTINVCHC, t1.AMTINVCTC, t2.AMTINVCTC, t1.AMTDUEHC, t2.AMTDUEHC, t1.AMTDUETC, t2.AMTDUETC " +
                "from AROBL t1 " +
                "left outer join (select IDCUST, IDINVC, SUM(AMTDUEHC) as AMTINVCHC, SUM(AMTDUETC) as AMTINVCTC, SUM(AMTPYMRMHC) as AMTDUEHC, SUM(AMTPYMRMTC) as AMTDUETC " +
                                    "from AROBS group by IDCUST, IDINVC) t2 " +
                "on (t2.IDCUST=t1.IDCUST and t2.IDINVC=t1.IDINVC) " +
                "where ((t1.AMTINVCHC != t2.AMTINVCHC) or (t1.AMTINVCTC != t2.AMTINVCTC) or " +
                       "(t1.AMTDUEHC != t2.AMTDUEHC) or (t1.AMTDUETC != t2.AMTDUETC))";
            // The query aliases the AROBS schedule sums with AROBL's column names. Due amounts
            // across the schedules must add up to the document amount (AMTINVCHC/TC), and
            // remaining amounts to the document outstanding (AMTDUEHC/TC). Example: schedules due
            // 60 and 40 pass against a 100 invoice, while 60 and 30 return the document. A
            // document with no schedules gets NULLs and is not returned.
            if (cntxt.earliestFiscalYear != null)
            {
                sqlStatement += " and (t1.FISCYR >= @fiscYear)";
            }

            SqlDataReader rdr = null;
            try
            {
                SqlCommand tsqlCmd = cntxt.conn.CreateCommand();
                tsqlCmd.CommandText = sqlStatement;
                tsqlCmd.CommandTimeout = 0;
                if (cntxt.earliestFiscalYear != null)
                    tsqlCmd.Parameters.AddWithValue("@fiscYear", cntxt.earliestFiscalYear);

                rdr = tsqlCmd.ExecuteReader();
                int errorsLogged = 0;
                while (rdr.Read())
                {
                    // Only the document key is reported; the message does not say which of the
                    // four totals differs.
                    string custid = rdr.GetString(0).TrimEnd();
                    string invcid = rdr.GetString(1).TrimEnd();
                    string msg = string.Format("Document [{0}, {1}]: Payment schedule amounts do not sum up to document total.", custid, invcid);
                    cntxt.AppendLine(2, msg);
                    if (maxErrorsLogged(++errorsLogged))
                        break;
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sqlStatement);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally { if (rdr != null) rdr.Close(); }

            return (true);
        } // testDocumentPaymentSchedules

        /// <summary>
        /// Tests that schedule amounts paid off are consistent with payments.
        /// </summary>
        private bool testDocumentScheduleAmountsPaid()
        {
            if (cntxt.cancelled) { return (true); }

            TestProlog("Checking Document schedule amounts paid...");
            numTests++;

            // build sql statement
            string sqlStatement =
                "select * from " +
                "(select IDCUST, IDINVC, CNTPAYM, AMTPYMRMTC, AMTPYMRMHC, AMTDUETC, AMTDUEHC, (AMTDUETC-AMTPYMRMTC) as AMTPAIDTC, " +
                "(AMTDUEHC-AMTPYMRMHC) as AMTPAIDHC from AROBS) t1 " +
                "left outer join (select IDCUST, IDINVC, CNTPAYMNBR, SUM(AMTPAYMTC) as TotAMTPAYMTC, SUM(AMTPAYMHC) as TotAMTPAYMHC " +
                "from AROBP where TRANSTYPE != 18 group by IDCUST, IDINVC, CNTPAYMNBR) t2 " +
                "on t2.IDCUST=t1.IDCUST and t2.IDINVC=t1.IDINVC and t2.CNTPAYMNBR=t1.CNTPAYM " +
                "where (((t1.AMTPAIDTC != t2.TotAMTPAYMTC*-1) or (t1.AMTPAIDHC != t2.TotAMTPAYMHC*-1)) " +
                        "or (t2.TotAMTPAYMTC is NULL and (t1.AMTPAIDTC != 0 or t1.AMTPAIDHC != 0)))";

            // The query derives each AROBS schedule's paid amount as due minus remaining. It
            // compares that with the negated sum of the AROBP rows for the same schedule number,
            // excluding TRANSTYPE 18. Example: due 100 and remaining 30 give 70 paid, and payments
            // totalling -70 pass. With no payments at all, the schedule is returned only when a
            // paid amount is non-zero; no fiscal-year filter is applied.
            SqlDataReader rdr = null;
            try
            {
                SqlCommand tsqlCmd = cntxt.conn.CreateCommand();
                tsqlCmd.CommandText = sqlStatement;
                tsqlCmd.CommandTimeout = 0;

                rdr = tsqlCmd.ExecuteReader();
                int errorsLogged = 0;
                while (rdr.Read())
                {
                    string custid = rdr.GetString(0).TrimEnd();
                    string invcid = rdr.GetString(1).TrimEnd();
                    // CNTPAYM, the schedule number, is column 2 and is read as a decimal.
                    decimal schdno = rdr.GetDecimal(2);
                    string msg = string.Format(
                        "Document [{0}, {1}, {2}]: Payment schedule amount paid off does not match sum of payments.",
                        custid, invcid, schdno);
                    cntxt.AppendLine(2, msg);
                    if (maxErrorsLogged(++errorsLogged))
                        break;
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sqlStatement);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally { if (rdr != null) rdr.Close(); }

            return (true);
        } // testDocumentScheduleAmountsPaid

        /// <summary>
        /// Tests that Document paid flag is consistent with balance amounts.
        /// </summary>
        private bool testDocumentPaidFlag()
        {
            if (cntxt.cancelled) { return (true); }

            TestProlog("Checking Document paid flag...");
            numTests++;

            // build sql statement
            string sqlStatement = 
                "select IDCUST, IDINVC from AROBL where ((SWPAID=1 and (AMTDUEHC!=0 or AMTDUETC!=0)) or (SWPAID=0 and (AMTDUEHC=0 and AMTDUETC=0)))";
            // The query returns documents flagged paid with any amount still due, or flagged
            // unpaid with both due amounts at zero. Example: SWPAID 0 with AMTDUEHC 0 and AMTDUETC
            // 0 is returned.
            if (cntxt.earliestFiscalYear != null)
            {
                sqlStatement += " and (FISCYR >= @fiscYear)";
            }

            SqlDataReader rdr = null;
            try
            {
                SqlCommand tsqlCmd = cntxt.conn.CreateCommand();
                tsqlCmd.CommandText = sqlStatement;
                tsqlCmd.CommandTimeout = 0;
                if (cntxt.earliestFiscalYear != null)
                    tsqlCmd.Parameters.AddWithValue("@fiscYear", cntxt.earliestFiscalYear);

                rdr = tsqlCmd.ExecuteReader();
                int errorsLogged = 0;
                while (rdr.Read())
                {
                    string custid = rdr.GetString(0).TrimEnd();
                    string invcid = rdr.GetString(1).TrimEnd();
                    string msg = string.Format(
                        "Document [{0}, {1}]: Paid flag is not set correctly.",
                        custid, invcid);
                    cntxt.AppendLine(2, msg);
                    if (maxErrorsLogged(++errorsLogged))
                        break;
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sqlStatement);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally { if (rdr != null) rdr.Close(); }

            return (true);
        } // testDocumentPaidFlag

        /// <summary>
        /// Tests that Document Detail counts are consistent with detail records.
        /// </summary>
        private bool testDocumentDetailCounts()
        {
            if (cntxt.cancelled) { return (true); }

            TestProlog("Checking Document detail counts...");
            numTests++;

            // build sql statement
            string sqlStatement =
                "select t1.IDCUST, t1.IDINVC, t1.CNTOBLJ, t1.CNTTOTPAYM, ISNULL(t2.numOBLJ,0), ISNULL(t3.numOBS,0) from " +
                "(select IDCUST, IDINVC, CNTOBLJ, CNTTOTPAYM, FISCYR from AROBL) t1 " +
                "left outer join (select IDCUST, IDINVC, COUNT(*) as numOBLJ from AROBLJ group by IDCUST, IDINVC) t2 " +
                    "on t2.IDCUST=t1.IDCUST and t2.IDINVC=t1.IDINVC " +
                "left outer join (select IDCUST, IDINVC, COUNT(*) as numOBS from AROBS group by IDCUST, IDINVC) t3 " +
                    "on t3.IDCUST=t1.IDCUST and t3.IDINVC=t1.IDINVC " +
                "where ((t1.CNTOBLJ != ISNULL(t2.numOBLJ,0)) or (t1.CNTTOTPAYM != ISNULL(t3.numOBS,0)))";
            // ISNULL turns a missing AROBLJ or AROBS group into 0. A document with a non-zero
            // CNTOBLJ or CNTTOTPAYM but no such rows is therefore returned, while one with both
            // counts 0 and no rows passes.
            if (cntxt.earliestFiscalYear != null)
            {
                sqlStatement += " and (t1.FISCYR >= @fiscYear)";
            }

            SqlDataReader rdr = null;
            try
            {
                SqlCommand tsqlCmd = cntxt.conn.CreateCommand();
                tsqlCmd.CommandText = sqlStatement;
                tsqlCmd.CommandTimeout = 0;
                if (cntxt.earliestFiscalYear != null)
                    tsqlCmd.Parameters.AddWithValue("@fiscYear", cntxt.earliestFiscalYear);

                rdr = tsqlCmd.ExecuteReader();
                int errorsLogged = 0;
                while (rdr.Read())
                {
                    string msg;
                    string custid = rdr.GetString(0).TrimEnd();
                    string invcid = rdr.GetString(1).TrimEnd();
                    // CNTOBLJ and the two ISNULL counts are read as int. CNTTOTPAYM is read as a
                    // decimal and converted with Decimal.ToInt32, which drops any fraction and
                    // throws OverflowException outside the int range; that exception is handled by
                    // the catch below.
                    int hdrdet = rdr.GetInt32(2);
                    int hdrpay = Decimal.ToInt32(rdr.GetDecimal(3));
                    int actdet = rdr.GetInt32(4);
                    int actpay = rdr.GetInt32(5);
                    // Both counts are checked, so one document may log two messages while adding
                    // one to errorsLogged.
                    if (hdrdet != actdet)
                    {
                        msg = string.Format("Document [{0}, {1}]: Number of document details [{2}] does not match actual count [{3}].",
                                custid, invcid, hdrdet, actdet);
                        cntxt.AppendLine(2, msg);
                    }
                    if (hdrpay != actpay)
                    {
                        msg = string.Format("Document [{0}, {1}]: Number of payment schedules [{2}] does not match actual count [{3}].",
                                custid, invcid, hdrpay, actpay);
                        cntxt.AppendLine(2, msg);
                    }
                    if (maxErrorsLogged(++errorsLogged))
                        break;
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sqlStatement);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally { if (rdr != null) rdr.Close(); }

            return (true);
        } // testDocumentDetailCounts

        /// <summary>
        /// Tests Document Latest Activity date and year/period.
        /// </summary>
        private bool testDocumentLatestActivity()
        {
            if (cntxt.cancelled) { return (true); }

            TestProlog("Checking Document latest activity date / year-period...");
            numTests++;

            // build sql statement
            string sqlStatement =
                "select * from (select IDCUST, IDINVC, FISCYR, DATELSTACT, YPLASTACT from AROBL) t1 " +
                "left outer join (SELECT IDCUST, IDINVC, MAX(DATEBUS) as maxDate, MAX(FISCYR+FISCPER) as maxYP " +
                "from AROBP group by IDCUST, IDINVC) t2 on t2.IDCUST=t1.IDCUST and t2.IDINVC=t1.IDINVC " +
                "where ((t2.IDCUST is NULL and (t1.YPLASTACT != ' ' or t1.DATELSTACT != 0)) or (t2.maxYP > t1.YPLASTACT) or (t2.maxDate > t1.DATELSTACT))";
            // The query returns a document in two cases: it has no AROBP rows but YPLASTACT is not
            // blank or DATELSTACT is not zero, or its latest AROBP DATEBUS or FISCYR+FISCPER is
            // later than the stored value. maxYP is the largest concatenated year-and-period text,
            // compared as strings.
            if (cntxt.earliestFiscalYear != null)
            {
                sqlStatement += " and (t1.FISCYR >= @fiscYear)";
            }

            SqlDataReader rdr = null;
            try
            {
                SqlCommand tsqlCmd = cntxt.conn.CreateCommand();
                tsqlCmd.CommandText = sqlStatement;
                tsqlCmd.CommandTimeout = 0;
                if (cntxt.earliestFiscalYear != null)
                    tsqlCmd.Parameters.AddWithValue("@fiscYear", cntxt.earliestFiscalYear);

                rdr = tsqlCmd.ExecuteReader();
                int errorsLogged = 0;
                while (rdr.Read())
                {
                    string msg;
                    string custid = rdr.GetString(0).TrimEnd();
                    string invcid = rdr.GetString(1).TrimEnd();
                    // Columns 0-4 are the AROBL IDCUST, IDINVC, FISCYR, DATELSTACT and YPLASTACT.
                    // Columns 5-8 are the joined IDCUST, IDINVC, maxDate and maxYP, so a NULL at
                    // column 5 marks a document with no AROBP rows.
                    decimal arobl_datelstact = rdr.GetDecimal(3);
                    string arobl_yplstact = rdr.GetString(4);
                    if (rdr.IsDBNull(5))
                    {
                        // only report this if WDB value is non-default
                        msg = string.Format("Document [{0}, {1}]: Latest Activity Date or Year-Period are set when there is no activity for the document.",
                                        custid, invcid);
                        cntxt.AppendLine(2, msg);
                    }
                    else
                    {
                        decimal arobp_datelstact = rdr.GetDecimal(7);
                        string arobp_yplstact = rdr.GetString(8);
                        // data was out of sync, either because listed item was older than payments, or YPLASTACT is out of sync with DATELSTACT
                        if (arobl_datelstact != arobp_datelstact)
                        {
                            msg = string.Format("Document [{0}, {1}]: Latest Activity Date not set correctly.",
                                    custid, invcid);
                            cntxt.AppendLine(2, msg);
                        }
                        // Rows reaching this branch have a later payment date or year-period, and
                        // each value is tested for any inequality. One row may therefore log one
                        // or both messages but adds one to errorsLogged.
                        if (!arobl_yplstact.Equals(arobp_yplstact))
                        {
                            msg = string.Format("Document [{0}, {1}]: Latest Activity Year-Period not set correctly.",
                                    custid, invcid);
                            cntxt.AppendLine(2, msg);
                        }
                    }
                    if (maxErrorsLogged(++errorsLogged))
                        break;
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sqlStatement);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally { if (rdr != null) rdr.Close(); }

            return (true);
        } // testDocumentLatestActivity

        /// <summary>
        /// Tests that Recurring Charge amounts are consistent with line detail.
        /// </summary>
        private bool testRecChargeAmounts()
        {
            if (cntxt.cancelled) { return (true); }

            TestProlog("Checking Recurring Charge amounts...");
            numTests++;

            // The header net total must equal taxable plus tax summed over the ARSID lines, and
            // the header tax must equal the line tax. Example: lines taxable 100 and 50 with tax
            // 13 and 6.5 give 163.5 net and 19.5 tax. A header with no lines gets NULL sums and is
            // not returned.
            string sqlStatement = "select * from (select IDCUST, IDSTDINVC, AMTNETTOT, AMTTAXTOT from ARSIA) t1 " +
                                  "left outer join (select IDCUST, IDSTDINVC, SUM(AMTTXBL) as sumAMTTXBL, SUM(AMTTOTTX) as sumAMTTOTTX from ARSID group by IDCUST, IDSTDINVC) t2 " +
                                  "on t2.IDCUST=t1.IDCUST and t2.IDSTDINVC=t1.IDSTDINVC " +
                                  "where ((t1.AMTNETTOT != (t2.sumAMTTXBL + t2.sumAMTTOTTX)) or (t1.AMTTAXTOT != t2.sumAMTTOTTX))";

            SqlDataReader rdr = null;
            try
            {
                SqlCommand tsqlCmd = cntxt.conn.CreateCommand();
                tsqlCmd.CommandText = sqlStatement;
                tsqlCmd.CommandTimeout = 0;

                rdr = tsqlCmd.ExecuteReader();
                int errorsLogged = 0;
                while (rdr.Read())
                {
                    string msg;
                    string custid = rdr.GetString(0).TrimEnd();
                    string stdinvcid = rdr.GetString(1).TrimEnd();
                    decimal amtnettotHdr = rdr.GetDecimal(2);
                    decimal amttaxtotHdr = rdr.GetDecimal(3);
                    // Columns 4 and 5 are the joined keys, and columns 6 and 7 are the line sums
                    // of AMTTXBL and AMTTOTTX.
                    decimal amtnettotDtl = rdr.GetDecimal(6);
                    decimal amttaxtotDtl = rdr.GetDecimal(7);
                    if (amtnettotHdr != (amtnettotDtl + amttaxtotDtl))
                    {
                        msg = string.Format("Recurring Charge [{0}, {1}]: Document total [{2}] does not match sum of lines [{3}].",
                                        custid, stdinvcid, amtnettotHdr, amtnettotDtl + amttaxtotDtl);
                        cntxt.AppendLine(2, msg);
                    }
                    if (amttaxtotHdr != amttaxtotDtl)
                    {
                        msg = string.Format("Recurring Charge [{0}, {1}]: Total tax [{2}] does not match sum of tax on lines [{3}].",
                                        custid, stdinvcid, amttaxtotHdr, amttaxtotDtl);
                        cntxt.AppendLine(2, msg);
                    }
                    if (maxErrorsLogged(++errorsLogged))
                        break;
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sqlStatement);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally { if (rdr != null) rdr.Close(); }

            return (true);
        } // testRecChargeAmounts

        /// <summary>
        /// Tests that the last posting sequences sent to GL values in ARINFO are <= the lowest posting sequence number in ARPJS.
        /// </summary>
        private bool testPostSeqHighWaterMarks()
        {
            if (cntxt.cancelled) { return (true); }

            TestProlog("Checking Last Posting Sequences Sent to GL values...");
            numTests++;

            // For each batch type, takes the lowest POSTSEQNCE among ARPJS rows whose SWPOSTGL is
            // 0.
            string sqlStatement = "select TYPEBTCH, MIN(POSTSEQNCE) from ARPJS where SWPOSTGL=0 group by TYPEBTCH";

            SqlDataReader rdr = null;
            try
            {
                SqlCommand tsqlCmd = cntxt.conn.CreateCommand();
                tsqlCmd.CommandText = sqlStatement;
                tsqlCmd.CommandTimeout = 0;

                rdr = tsqlCmd.ExecuteReader();
                int errorsLogged = 0;
                while (rdr.Read())
                {
                    // msg stays null unless a known batch type fails its comparison.
                    string msg = null;
                    string batchtype = rdr.GetString(0).TrimEnd();
                    decimal minpostseq = rdr.GetDecimal(1);
                    // Each known type is compared with its own value in cntxt.arInfo, and any
                    // other type writes nothing. Example: LastInvcToGL 50 with a lowest IN
                    // sequence of 45 logs the invoice message, while a lowest sequence of 50 or
                    // more passes.
                    if (batchtype.Equals("IN"))
                    {
                        if (minpostseq < cntxt.arInfo.LastInvcToGL)
                            msg = "The value of Last Invoice Posting Sequence Sent to GL is incorrect.";
                    }
                    else if (batchtype.Equals("CA"))
                    {
                        if (minpostseq < cntxt.arInfo.LastPaymToGL)
                            msg = "The value of Last Payment Posting Sequence Sent to GL is incorrect.";
                    }
                    else if (batchtype.Equals("AD"))
                    {
                        if (minpostseq < cntxt.arInfo.LastAdjToGL)
                            msg = "The value of Last Adjustment Posting Sequence Sent to GL is incorrect.";
                    }
                    else if (batchtype.Equals("RF"))
                    {
                        if (minpostseq < cntxt.arInfo.LastRfndToGL)
                            msg = "The value of Last Refund Posting Sequence Sent to GL is incorrect.";
                    }
                    else if (batchtype.Equals("RV"))
                    {
                        if (minpostseq < cntxt.arInfo.LastRvalToGL)
                            msg = "The value of Last Revaluation Posting Sequence Sent to GL is incorrect.";
                    }
                    // Writes at most one message per batch-type row. This loop does not consult
                    // maxErrorsLogged, and the grouped result has one row per type.
                    if (msg != null)
                    {
                        cntxt.AppendLine(2, msg);
                        errorsLogged++;
                    }
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sqlStatement);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally { if (rdr != null) rdr.Close(); }

            return (true);
        } // testPostSeqHighWaterMarks

        /// <summary>
        /// Tests that Invoice Batch headers are consistent with detail lines.
        /// </summary>
        private bool testInvoiceBatches()
        {
            if (cntxt.cancelled) { return (true); }

            TestProlog("Checking Invoice Batches...");
            numTests++;

            string sqlStatement = "select t1.CNTBTCH, t1.CNTITEM, t1.INV_DETAILCNT, t1.INV_TOT_W_TAX, t1.INV_TOT_WO_TAX, t1.INV_TOT_TAX, " +
                                  "t2.DETAILCNT, t2.TOT_W_TAX, t2.TOT_WO_TAX, t2.TOT_TAX from " +
                                  "(select h.CNTBTCH, h.CNTITEM, CAST(h.LASTLINE as INT) as INV_DETAILCNT, h.AMTNETTOT as INV_TOT_W_TAX," +
                                  " h.AMTINVCTOT as INV_TOT_WO_TAX, h.AMTTAXTOT as INV_TOT_TAX from ARIBH h join ARIBC b " +
                                  "on b.CNTBTCH=h.CNTBTCH where b.BTCHSTTS != 3 ) t1 " +
                                  "left outer join (select d.CNTBTCH, d.CNTITEM, COUNT(*) as DETAILCNT, SUM(AMTTXBL + TOTTAX) as TOT_W_TAX, " +
                                  "SUM(AMTTXBL) as TOT_WO_TAX, SUM(TOTTAX) as TOT_TAX from ARIBD d join ARIBC b on b.CNTBTCH=d.CNTBTCH " +
                                  "where b.BTCHSTTS != 3 group by d.CNTBTCH, d.CNTITEM) t2 " +
                                  "on t2.CNTBTCH=t1.CNTBTCH and t2.CNTITEM=t1.CNTITEM " +
                                  "where (t2.DETAILCNT != t1.INV_DETAILCNT) or (t2.TOT_W_TAX != t1.INV_TOT_W_TAX) or (t2.TOT_WO_TAX != t1.INV_TOT_WO_TAX) or (t2.TOT_TAX != t1.INV_TOT_TAX)";

            SqlDataReader rdr = null;
            try
            {
                SqlCommand tsqlCmd = cntxt.conn.CreateCommand();
                tsqlCmd.CommandText = sqlStatement;
                tsqlCmd.CommandTimeout = 0;

                rdr = tsqlCmd.ExecuteReader();
                int errorsLogged = 0;
                while (rdr.Read())
                {
                    // Batch and entry numbers are read as decimals, and the cast LASTLINE and
                    // COUNT(*) are read as int.
                    decimal batchno = rdr.GetDecimal(0);
                    decimal batchentry = rdr.GetDecimal(1);
                    int headerDtlCnt = rdr.GetInt32(2);
                    decimal headerTotInTx = rdr.GetDecimal(3);
                    decimal headerTotExTx = rdr.GetDecimal(4);
                    decimal headerTotTax = rdr.GetDecimal(5);
                    int dtlCnt = rdr.GetInt32(6);
                    decimal dtlTotInTx = rdr.GetDecimal(7);
                    decimal dtlTotExTx = rdr.GetDecimal(8);
                    decimal dtlTotTax = rdr.GetDecimal(9);
                    // Writes a heading line for each mismatching entry, then one line per
                    // differing value; the entry adds one to errorsLogged.
                    cntxt.AppendLine(2, string.Format("Batch {0} Entry {1} has the following errors:", batchno.ToString(), batchentry.ToString()));
                    if (headerDtlCnt != dtlCnt)
                    {
                        cntxt.AppendLine(3, string.Format("Number of Details: Value in header {0}. Actual {1}.", headerDtlCnt.ToString(), dtlCnt.ToString()));
                    }
                    if (headerTotInTx != dtlTotInTx)
                    {
                        cntxt.AppendLine(3, string.Format("Total Including Tax: Value in header {0}. Summed from details {1}.", headerTotInTx.ToString(), dtlTotInTx.ToString()));
                    }
                    if (headerTotExTx != dtlTotExTx)
                    {
                        cntxt.AppendLine(3, string.Format("Total Excluding Tax: Value in header {0}. Summed from details {1}.", headerTotExTx.ToString(), dtlTotExTx.ToString()));
                    }
                    if (headerTotTax != dtlTotTax)
                    {
                        cntxt.AppendLine(3, string.Format("Total Tax: Value in header {0}. Summed from details {1}.", headerTotTax.ToString(), dtlTotTax.ToString()));
                    }

                    if (maxErrorsLogged(++errorsLogged))
                        break;
                }
                sumErrorsLogged(errorsLogged);
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sqlStatement);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally { if (rdr != null) rdr.Close(); }

            return (true);
        }

        /// <summary>
        /// Test Multiple Contacts tables
        /// </summary>
        private bool testMultipleContacts()
        {
            if (cntxt.cancelled) { return (true); }

            // Unless cntxt.activeApps contains the key MT, the check is skipped without counting a
            // test.
            if (!cntxt.activeApps.ContainsKey("MT"))
            {
                return (true);
            }

            TestProlog("Checking Multiple Contacts...");
            numTests++;

            // Lists the ARCUSC contact links whose IDCONTACT is not found in MTCONC.
            string sqlStatement = "SELECT [IDCUST],[IDCONTACT] from [ARCUSC] where [IDCONTACT] NOT IN (SELECT [IDCONTACT] FROM [MTCONC])";

            SqlDataReader rdr = null;
            try
            {
                SqlCommand tsqlCmd = cntxt.conn.CreateCommand();
                tsqlCmd.CommandText = sqlStatement;
                tsqlCmd.CommandTimeout = 0;

                rdr = tsqlCmd.ExecuteReader();
                int errorsLogged = 0;
                while (rdr.Read())
                {
                    // Both keys are trimmed of trailing blanks for the message, which names the
                    // contact first and the customer second.
                    string cusid = rdr.GetString(0).TrimEnd();
                    string contid = rdr.GetString(1).TrimEnd();
                    cntxt.AppendLine(2, string.Format("Contact '{0}' does not exist for Customer Number '{1}'.", contid, cusid));

                    // quit if exceeded maximum logged errors
                    if (maxErrorsLogged(++errorsLogged))
                        break;
                }
                // The reader is closed before the same command runs the delete, because SqlClient
                // does not let a connection run another command while a reader is open unless
                // multiple active result sets are enabled. Setting rdr to null keeps the finally
                // block from closing it again.
                rdr.Close();
                rdr = null;

                // Deletion runs only when at least one orphan was logged and app.deleteOrphans is
                // set. It removes every orphan, including any left unlisted after maxErrorsLogged
                // stopped the loop.
                if (errorsLogged > 0 && app.deleteOrphans)
                {
                    sqlStatement = "DELETE FROM [ARCUSC] WHERE [IDCONTACT] NOT IN (SELECT IDCONTACT FROM [MTCONC])";
                    tsqlCmd.CommandText = sqlStatement;
                    tsqlCmd.CommandTimeout = 0;

                    // execute the statement
                    int numRows = tsqlCmd.ExecuteNonQuery();
                    // numRows selects singular or plural wording, and nothing is written when no
                    // rows were deleted.
                    if (numRows > 0)
                    {
                        string msg;
                        if (numRows == 1)
                            msg = string.Format("### {0} Customer linked Multiple Contact deleted.", numRows);
                        else
                            msg = string.Format("### {0} Customer linked Multiple Contacts deleted.", numRows);
                        cntxt.AppendLine();
                        cntxt.AppendLine(2, msg);
                        cntxt.AppendLine();
                    }
                }

                // The count passed on is the number of orphans listed, which can differ from the
                // number deleted.
                sumErrorsLogged(errorsLogged);
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + sqlStatement);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally { if (rdr != null) rdr.Close(); }

            return (true);
        } // testMultipleContacts
    }
}
