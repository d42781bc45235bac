/*
 * Checks that document headers agree with their detail rows for orders, shipments, invoices and
 * credit/debit notes. For each document type, one SQL query sums the detail lines, and for orders
 * and invoices also the terms rows. It joins those sums to each header and returns only headers
 * whose stored totals, line counts or tax bases differ. performTests runs the four checks in a
 * fixed order. Each check reads the shared cancellation flag, optional earliest fiscal year and
 * completed-transaction switch from cntxt, brackets its work with TestProlog and TestEpilog, and
 * writes indented findings through cntxt.AppendLine. Each check also caps the rows it logs through
 * maxErrorsLogged and passes its row count to sumErrorsLogged.
 */
using System;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using System.Reflection; // For obfuscation attributes

namespace LansaTra.DBTestLib
{
    /// <summary>
    /// Compares stored header totals with totals recomputed from detail rows; the cntxt, numTests
    /// and runtimeError members used throughout are inherited from BaseTest, not declared here.
    /// </summary>
    [Obfuscation(Exclude = true, ApplyToMembers = true)]
    class AppSpecificTests_OE : BaseTest
    {
        /// <summary>
        /// Values of OEORDH.COMPLETE. Only the day-end value is formatted into SQL: when completed
        /// transactions are not tested, headers whose COMPLETE equals 5 are filtered out of both
        /// the order query and the shipment query.
        /// </summary>
        private const short OEORDH_STATUS_NOTCOMPLETE_NOTCOUNTED = 1;
        private const short OEORDH_STATUS_NOTCOMPLETE_COUNTED = 2;
        private const short OEORDH_STATUS_COMPLETE_NOTCOUNTED = 3;
        private const short OEORDH_STATUS_COMPLETE_COUNTED = 4;
        private const short OEORDH_STATUS_COMPLETE_DAYEND = 5;

        /// <summary>
        /// Shipment header COMPLETE values, numbered the same way as the order values above.
        /// </summary>
        private const short OESHIH_STATUS_NOTCOMPLETE_NOTCOUNTED = 1;
        private const short OESHIH_STATUS_NOTCOMPLETE_COUNTED = 2;
        private const short OESHIH_STATUS_COMPLETE_NOTCOUNTED = 3;
        private const short OESHIH_STATUS_COMPLETE_COUNTED = 4;
        private const short OESHIH_STATUS_COMPLETE_DAYEND = 5;

        /// <summary>
        /// Detail-line completion values; the order query uses NOTCOMPLETE (0) to decide which
        /// miscellaneous-charge lines count toward ORDMTOTAL for orders whose TYPE is not 4.
        /// </summary>
        private const short DETAIL_STATUS_NOTCOMPLETE = 0;
        private const short DETAIL_STATUS_COMPLETENOSAVE = 1;
        private const short DETAIL_STATUS_COMPLETE = 2;
        private const short DETAIL_STATUS_COMPLETEDAYEND = 3;

        /// <summary>
        /// INVSTATUS values; when completed transactions are skipped, invoices at COSTED (2) are
        /// excluded from the check.
        /// </summary>
        private const short OEINVH_STATUS_NOT_COSTED = 1;
        private const short OEINVH_STATUS_COSTED = 2;

        /// <summary>
        /// CRDSTATUS values; COSTED (2) plays the same filtering role for credit/debit notes.
        /// </summary>
        private const short OECRDH_STATUS_NOT_COSTED = 1;
        private const short OECRDH_STATUS_COSTED = 2;

        /// <summary>
        /// LINETYPE values for detail rows, formatted into each query as {0} and {1}, so the
        /// generated SQL reads LINETYPE = 1 for the item sums and LINETYPE = 2 for the misc-charge
        /// sums.
        /// </summary>
        private const short LINE_TYPE_ITEM = 1;
        private const short LINE_TYPE_MISC_CHARGE = 2;

        // ----------------------------------------------------------------------------
        public override bool performTests()
        {
            // Uses the non-short-circuit & so every check runs even after one returns false; &&
            // would skip the later checks. Each check shown returns true on every path, so
            // mismatches and SQL failures surface through the logged lines, sumErrorsLogged and
            // runtimeError rather than through this result.
            bool success = true;

            success = success & TestOEORDHtotals();
            success = success & TestOESHIHtotals();
            success = success & TestOEINVHtotals();
            success = success & TestOECRDHtotals();

            return success;
        }
        // ----------------------------------------------------------------------------
        bool TestOEORDHtotals()
        {
            // When the run is cancelled the check exits before TestProlog, so it is neither
            // counted in numTests nor given a prolog/epilog pair.
            if (cntxt.cancelled)
            {
                return true;
            }

            // The prolog and the numTests increment come before any SQL runs, so a query that
            // fails still counts as one test.
            TestProlog("Checking Order Totals...");
            numTests++;

            // Returns only inconsistent orders. Each detail aggregate is built in its own derived
            // table grouped by ORDUNIQ before joining, so several joins never multiply rows;
            // joining OEORDD directly more than once would inflate every SUM. Left outer joins
            // keep headers with no detail or terms rows, and ISNULL(...,0) makes those compare
            // against zero: a header with ORDLINES 3 and no OEORDD rows gets a NULL count, treated
            // as 0, so it is returned.
            string theQuery =
                string.Format(""
                    + "select * from (select ORDUNIQ,ORDNUMBER,ORDTOTAL,ORDMTOTAL,ORDLINES,TBASE1,TBASE2,TBASE3,TBASE4,TBASE5,TERMTTLDUE,DISCAVAIL,ORDFISCYR,COMPLETE,[TYPE] from OEORDH) OEORDH"
                    + " left outer join (select ORDUNIQ, SUM(TBASE1) as sumTBASE1, SUM(TBASE2) as sumTBASE2, SUM(TBASE3) as sumTBASE3, SUM(TBASE4) as sumTBASE4, SUM(TBASE5) as sumTBASE5 from OEORDD GROUP BY ORDUNIQ) OEORDD_1 on OEORDD_1.ORDUNIQ = OEORDH.ORDUNIQ"
                    + " left outer join (select ORDUNIQ, SUM(EXTINVMISC) as sumORDTOTAL from OEORDD where LINETYPE = {0} GROUP BY ORDUNIQ) OEORDD_2 on OEORDD_2.ORDUNIQ = OEORDH.ORDUNIQ"
                    + " left outer join (select ORDUNIQ, SUM(EXTINVMISC) as sumORDMTOTAL from OEORDD where LINETYPE = {1} AND COMPLETE = {2} GROUP BY ORDUNIQ) OEORDD_3 on OEORDD_3.ORDUNIQ = OEORDH.ORDUNIQ and OEORDH.[TYPE] != 4"
                    + " left outer join (select ORDUNIQ, SUM(EXTINVMISC) as sumORDMTOTALq from OEORDD where LINETYPE = {1} GROUP BY ORDUNIQ) OEORDD_3q on OEORDD_3q.ORDUNIQ = OEORDH.ORDUNIQ and OEORDH.[TYPE] = 4"
                    + " left outer join (select ORDUNIQ, COUNT(*) as cntORDLINES from OEORDD GROUP BY ORDUNIQ) OEORDD_4 on OEORDD_4.ORDUNIQ = OEORDH.ORDUNIQ"
                    + " left outer join (select ORDUNIQ, SUM(DUEAMT) as sumDUEAMT, SUM(DISCAMT) as sumDISCAMT from OETERMO GROUP BY ORDUNIQ) OETERMO on OETERMO.ORDUNIQ = OEORDH.ORDUNIQ"
                    + " where"
                    + " ((OEORDH.ORDLINES != ISNULL(OEORDD_4.cntORDLINES,0))"
                    + " or (OEORDH.ORDTOTAL != ISNULL(OEORDD_2.sumORDTOTAL,0))"
                    + " or (OEORDH.ORDMTOTAL != (ISNULL(OEORDD_3.sumORDMTOTAL,0) + ISNULL(OEORDD_3q.sumORDMTOTALq,0)))"
                    + " or (OEORDH.TBASE1 != ISNULL(OEORDD_1.sumTBASE1,0))"
                    + " or (OEORDH.TBASE2 != ISNULL(OEORDD_1.sumTBASE2,0))"
                    + " or (OEORDH.TBASE3 != ISNULL(OEORDD_1.sumTBASE3,0))"
                    + " or (OEORDH.TBASE4 != ISNULL(OEORDD_1.sumTBASE4,0))"
                    + " or (OEORDH.TBASE5 != ISNULL(OEORDD_1.sumTBASE5,0))"
                    + " or (OEORDH.TERMTTLDUE != ISNULL(OETERMO.sumDUEAMT,0))"
                    + " or (OEORDH.DISCAVAIL != ISNULL(OETERMO.sumDISCAMT,0))"
                    + ")", LINE_TYPE_ITEM, LINE_TYPE_MISC_CHARGE, DETAIL_STATUS_NOTCOMPLETE
                    );

            // The whole OR list of the WHERE clause sits inside one pair of parentheses, which is
            // why these filters can simply be appended with and; without them and would bind only
            // to the last comparison, and the filter would not narrow the other mismatch tests.
            if (cntxt.earliestFiscalYear != null)
            {
                // Only the placeholder is added here; the value is bound below under the same null
                // test, and the two tests must change together or the command refers to an
                // undeclared variable.
                theQuery += " and (OEORDH.ORDFISCYR >= @earliestFiscalYear)";
            }

            // With testCompletedTransactions false, orders whose COMPLETE is 5 are left out; the
            // status goes into the SQL as a literal, not a parameter.
            if (!cntxt.testCompletedTransactions)
            {
                theQuery += string.Format(" and (OEORDH.COMPLETE != {0})", OEORDH_STATUS_COMPLETE_DAYEND);
            }

            // Declared outside the try so finally can close the reader even when ExecuteReader or
            // a column read throws.
            SqlDataReader rdr = null;
            try
            {
                // The command runs on the connection held by cntxt; this method closes only the
                // reader, not the command or the connection.
                SqlCommand cmd = cntxt.conn.CreateCommand();
                cmd.CommandText = theQuery;
                if (cntxt.earliestFiscalYear != null)
                {
                    // AddWithValue infers the SQL parameter type from the runtime type of
                    // earliestFiscalYear.
                    cmd.Parameters.AddWithValue("@earliestFiscalYear", cntxt.earliestFiscalYear);
                }
                // A value of zero removes the command timeout, so the query runs until it finishes
                // or fails.
                cmd.CommandTimeout = 0; // Default is 30 sec
                rdr = cmd.ExecuteReader();
                // Counts returned headers, not individual mismatches: one order with three wrong
                // totals adds one.
                int errorsLogged = 0;
                while (rdr.Read())
                {
                    // Header columns are read with the typed getters, which throw on NULL; such an
                    // exception ends the loop and is logged by the catch below as a runtime error.
                    // TrimEnd removes trailing spaces from the number before it is printed.
                    string ORDNUMBER = rdr.GetString(rdr.GetOrdinal("ORDNUMBER")).TrimEnd();
                    decimal ORDTOTAL = rdr.GetDecimal(rdr.GetOrdinal("ORDTOTAL")); // sumORDTOTAL
                    decimal ORDMTOTAL = rdr.GetDecimal(rdr.GetOrdinal("ORDMTOTAL")); // sumORDMTOTAL
                    // ORDLINES is read as Int16 and later compared with the Int32 count; C# widens
                    // it to int for that comparison.
                    Int16 ORDLINES = rdr.GetInt16(rdr.GetOrdinal("ORDLINES")); // cntORDLINES
                    decimal TBASE1 = rdr.GetDecimal(rdr.GetOrdinal("TBASE1")); // sumTBASE1
                    decimal TBASE2 = rdr.GetDecimal(rdr.GetOrdinal("TBASE2")); // sumTBASE2
                    decimal TBASE3 = rdr.GetDecimal(rdr.GetOrdinal("TBASE3")); // sumTBASE3
                    decimal TBASE4 = rdr.GetDecimal(rdr.GetOrdinal("TBASE4")); // sumTBASE4
                    decimal TBASE5 = rdr.GetDecimal(rdr.GetOrdinal("TBASE5")); // sumTBASE5
                    decimal TERMTTLDUE = rdr.GetDecimal(rdr.GetOrdinal("TERMTTLDUE")); // sumDUEAMT
                    decimal DISCAVAIL = rdr.GetDecimal(rdr.GetOrdinal("DISCAVAIL")); // sumDISCAMT

                    // These columns come from left outer joins and are NULL when a header has no
                    // matching rows, so they are read through the TestContext helpers instead of
                    // the typed getters.
                    decimal sumTBASE1 = TestContext.rdrGetDecimal(rdr, "sumTBASE1");
                    decimal sumTBASE2 = TestContext.rdrGetDecimal(rdr, "sumTBASE2");
                    decimal sumTBASE3 = TestContext.rdrGetDecimal(rdr, "sumTBASE3");
                    decimal sumTBASE4 = TestContext.rdrGetDecimal(rdr, "sumTBASE4");
                    decimal sumTBASE5 = TestContext.rdrGetDecimal(rdr, "sumTBASE5");
                    decimal sumORDTOTAL = TestContext.rdrGetDecimal(rdr, "sumORDTOTAL");
                    // Mirrors the SQL: for an order of TYPE 4 only the q join matches and every
                    // misc-charge line counts; for other types only the other join matches and
                    // only lines whose COMPLETE is 0 count. At most one of the two columns is
                    // non-NULL for a header, so misc lines of 10 (complete) and 5 (not complete)
                    // give 15 for TYPE 4 and 5 otherwise.
                    decimal sumORDMTOTAL = TestContext.rdrGetDecimal(rdr, "sumORDMTOTAL") + TestContext.rdrGetDecimal(rdr, "sumORDMTOTALq");
                    decimal sumDUEAMT = TestContext.rdrGetDecimal(rdr, "sumDUEAMT");
                    decimal sumDISCAMT = TestContext.rdrGetDecimal(rdr, "sumDISCAMT");
                    // Read as Int32 because COUNT(*) in SQL Server returns int.
                    Int32 cntORDLINES = TestContext.rdrGetInt32(rdr, "cntORDLINES");

                    // The heading is written for every returned row before any comparison, so each
                    // order gets its heading followed by one level-3 line per differing field;
                    // decimal equality ignores trailing zeros in both C# and SQL, so 10.50 against
                    // 10.5 adds no line.
                    cntxt.AppendLine(2, string.Format("Order Number {0} has the following errors:", ORDNUMBER));
                    // Each comparison below repeats one term of the SQL WHERE clause, printing the
                    // stored header value first and the recomputed detail value second.
                    if (ORDTOTAL != sumORDTOTAL)
                    {
                        cntxt.AppendLine(3, string.Format("Total Amount Items {0}. Actual {1}.",
                            ORDTOTAL, sumORDTOTAL));
                    }
                    if (ORDMTOTAL != sumORDMTOTAL)
                    {
                        cntxt.AppendLine(3, string.Format("Total Amount Miscellaneous Charges {0}. Actual {1}.",
                            ORDMTOTAL, sumORDMTOTAL));
                    }
                    if (ORDLINES != cntORDLINES)
                    {
                        cntxt.AppendLine(3, string.Format("Number of Lines on Order {0}. Actual {1}.",
                            ORDLINES, cntORDLINES));
                    }
                    if (TBASE1 != sumTBASE1)
                    {
                        cntxt.AppendLine(3, string.Format("Total Tax Base 1 {0}. Actual {1}.",
                            TBASE1, sumTBASE1));
                    }
                    if (TBASE2 != sumTBASE2)
                    {
                        cntxt.AppendLine(3, string.Format("Total Tax Base 2 {0}. Actual {1}.",
                            TBASE2, sumTBASE2));
                    }
                    if (TBASE3 != sumTBASE3)
                    {
                        cntxt.AppendLine(3, string.Format("Total Tax Base 3 {0}. Actual {1}.",
                            TBASE3, sumTBASE3));
                    }
                    if (TBASE4 != sumTBASE4)
                    {
                        cntxt.AppendLine(3, string.Format("Total Tax Base 4 {0}. Actual {1}.",
                            TBASE4, sumTBASE4));
                    }
                    if (TBASE5 != sumTBASE5)
                    {
                        cntxt.AppendLine(3, string.Format("Total Tax Base 5 {0}. Actual {1}.",
                            TBASE5, sumTBASE5));
                    }
                    // The terms checks compare with OETERMO: TERMTTLDUE against the summed DUEAMT
                    // and DISCAVAIL against the summed DISCAMT of the order's terms rows.
                    if (TERMTTLDUE != sumDUEAMT)
                    {
                        cntxt.AppendLine(3, string.Format("Total Terms Amount Due {0}. Actual {1}.",
                            TERMTTLDUE, sumDUEAMT));
                    }
                    if (DISCAVAIL != sumDISCAMT)
                    {
                        cntxt.AppendLine(3, string.Format("Discount Available {0}. Actual {1}.",
                            DISCAVAIL, sumDISCAMT));
                    }
                    // Pre-increment means the value passed already counts this order, which has
                    // been logged above; once maxErrorsLogged returns true the remaining rows stay
                    // unread and the reader is closed in finally.
                    if (this.maxErrorsLogged(++errorsLogged))
                    {
                        break;
                    }
                }
                // Reached only when the loop ends or breaks without an exception, so a failed
                // query adds nothing to the error total.
                sumErrorsLogged(errorsLogged);
            }
            catch (Exception e)
            {
                // The full SQL text is logged with the message so a syntax or column error can be
                // traced; the method still reaches TestEpilog and returns true, leaving
                // runtimeError as the only failure signal.
                cntxt.AppendLine(2, "ERROR: " + theQuery);
                cntxt.AppendLine(2, "ERROR: " + e.Message);
                this.runtimeError = true;
            }
            finally
            {
                // Closing the reader frees the shared connection for the next check, since a
                // SqlConnection normally allows only one open reader at a time and a later
                // ExecuteReader can fail while this one stays open.
                if (rdr != null) rdr.Close();
            }

            // Runs on success and on failure alike, closing the section opened by TestProlog.
            TestEpilog();
            return true;
        }
        // ----------------------------------------------------------------------------
        bool CheckOEORDHDetails()
        {
            // Counts one test and brackets it with prolog and epilog, but runs no query, so it
            // logs nothing beyond those; it returns true on every path, cancellation included.
            bool passed = true;

            if (cntxt.cancelled)
            {
                return true;
            }

            TestProlog("Checking Order Details...");
            numTests++;
            TestEpilog();
            return passed;
        }
        // ----------------------------------------------------------------------------
        bool TestOESHIHtotals()
        {
            // Same cancellation exit as the order check: nothing is counted when cancelled.
            if (cntxt.cancelled)
            {
                return true;
            }

            TestProlog("Checking Shipment Totals...");
            numTests++;

            // Same grouped derived-table pattern, keyed by SHIUNIQ. Item and misc totals are sums
            // of EXTSHIMISC split by LINETYPE, SHILINES is compared with the count of all detail
            // rows of any type, and there is no terms join, so shipments get no due-amount or
            // discount check. A shipment with one item line of 40 and one misc line of 5 must
            // carry SHIITMTOT 40, SHIMISC 5 and SHILINES 2.
            string theQuery =
                string.Format(
                    "select * from ("
                    + "select SHIUNIQ,SHINUMBER,SHIITMTOT,SHIMISC,SHILINES,TBASE1,TBASE2,TBASE3,TBASE4,TBASE5,SHIFISCYR,COMPLETE from OESHIH) OESHIH "
                    + "left outer join (select SHIUNIQ, SUM(TBASE1) as sumTBASE1, SUM(TBASE2) as sumTBASE2, SUM(TBASE3) as sumTBASE3, SUM(TBASE4) as sumTBASE4, SUM(TBASE5) as sumTBASE5 from OESHID GROUP BY SHIUNIQ) OESHID_1 on OESHID_1.SHIUNIQ = OESHIH.SHIUNIQ "
                    + "left outer join (select SHIUNIQ, SUM(EXTSHIMISC) as sumSHIITMTOT from OESHID where LINETYPE={0} GROUP BY SHIUNIQ) OESHID_2 on OESHID_2.SHIUNIQ = OESHIH.SHIUNIQ "
                    + "left outer join (select SHIUNIQ, SUM(EXTSHIMISC) as sumSHIMISC from OESHID where LINETYPE={1} GROUP BY SHIUNIQ) OESHID_3 on OESHID_3.SHIUNIQ = OESHIH.SHIUNIQ "
                    + "left outer join (select SHIUNIQ, COUNT(*) as cntSHILINES from OESHID GROUP BY SHIUNIQ) OESHID_4 on OESHID_4.SHIUNIQ = OESHIH.SHIUNIQ "
                    + "left outer join (select SHIUNIQ, COUNT(*) as cntNOMISCLINE from OESHID where LINETYPE={1} GROUP BY SHIUNIQ) OESHID_5 on OESHID_5.SHIUNIQ = OESHIH.SHIUNIQ "
                    + "where "
                    + "((OESHIH.SHILINES != ISNULL(OESHID_4.cntSHILINES,0))"
                    + " or (OESHIH.SHIITMTOT != ISNULL(OESHID_2.sumSHIITMTOT,0))"
                    + " or (OESHIH.SHIMISC != ISNULL(OESHID_3.sumSHIMISC,0))"
                    + " or (OESHIH.TBASE1 != ISNULL(OESHID_1.sumTBASE1,0))"
                    + " or (OESHIH.TBASE2 != ISNULL(OESHID_1.sumTBASE2,0))"
                    + " or (OESHIH.TBASE3 != ISNULL(OESHID_1.sumTBASE3,0))"
                    + " or (OESHIH.TBASE4 != ISNULL(OESHID_1.sumTBASE4,0))"
                    + " or (OESHIH.TBASE5 != ISNULL(OESHID_1.sumTBASE5,0))"
                    + ")",
                    LINE_TYPE_ITEM, LINE_TYPE_MISC_CHARGE
                    );

            // Appended after the closing parenthesis of the OR group, so it narrows the whole
            // mismatch test.
            if (cntxt.earliestFiscalYear != null)
            {
                theQuery += " and (OESHIH.SHIFISCYR >= @earliestFiscalYear)";
            }

            if (!cntxt.testCompletedTransactions)
            {
                // Shipments whose COMPLETE equals 5 are skipped when completed transactions are
                // not tested; the number goes into the SQL as a literal.
                theQuery += string.Format(" and (OESHIH.COMPLETE != {0})", OEORDH_STATUS_COMPLETE_DAYEND);
            }

            // The reader's lifetime is handled as in the order check: closed in finally on every
            // path.
            SqlDataReader rdr = null;
            try
            {
                SqlCommand cmd = cntxt.conn.CreateCommand();
                cmd.CommandText = theQuery;
                if (cntxt.earliestFiscalYear != null)
                {
                    cmd.Parameters.AddWithValue("@earliestFiscalYear", cntxt.earliestFiscalYear);
                }
                cmd.CommandTimeout = 0; // Default is 30 sec
                rdr = cmd.ExecuteReader();
                // Counts shipments logged; this is the number maxErrorsLogged and sumErrorsLogged
                // receive.
                int errorsLogged = 0;
                while (rdr.Read())
                {
                    string SHINUMBER = rdr.GetString(rdr.GetOrdinal("SHINUMBER")).TrimEnd();
                    decimal SHIITMTOT = rdr.GetDecimal(rdr.GetOrdinal("SHIITMTOT")); // sumSHIITMTOT
                    decimal SHIMISC = rdr.GetDecimal(rdr.GetOrdinal("SHIMISC")); // sumSHIMISC
                    // Read as Int16 and compared below with the Int32 COUNT(*) result.
                    Int16 SHILINES = rdr.GetInt16(rdr.GetOrdinal("SHILINES")); // cntSHILINES
                    decimal TBASE1 = rdr.GetDecimal(rdr.GetOrdinal("TBASE1")); // sumTBASE1
                    decimal TBASE2 = rdr.GetDecimal(rdr.GetOrdinal("TBASE2")); // sumTBASE2
                    decimal TBASE3 = rdr.GetDecimal(rdr.GetOrdinal("TBASE3")); // sumTBASE3
                    decimal TBASE4 = rdr.GetDecimal(rdr.GetOrdinal("TBASE4")); // sumTBASE4
                    decimal TBASE5 = rdr.GetDecimal(rdr.GetOrdinal("TBASE5")); // sumTBASE5

                    // Aggregate columns from the left outer joins; a shipment with no OESHID rows
                    // has NULL in every one of them, hence the TestContext helpers.
                    decimal sumTBASE1 = TestContext.rdrGetDecimal(rdr, "sumTBASE1");
                    decimal sumTBASE2 = TestContext.rdrGetDecimal(rdr, "sumTBASE2");
                    decimal sumTBASE3 = TestContext.rdrGetDecimal(rdr, "sumTBASE3");
                    decimal sumTBASE4 = TestContext.rdrGetDecimal(rdr, "sumTBASE4");
                    decimal sumTBASE5 = TestContext.rdrGetDecimal(rdr, "sumTBASE5");
                    decimal sumSHIITMTOT = TestContext.rdrGetDecimal(rdr, "sumSHIITMTOT");
                    decimal sumSHIMISC = TestContext.rdrGetDecimal(rdr, "sumSHIMISC");
                    Int32 cntSHILINES = TestContext.rdrGetInt32(rdr, "cntSHILINES"); 

                    // Heading first, then one indented line for each of the eight compared fields
                    // that differs.
                    cntxt.AppendLine(2, string.Format("Shipment Number {0} has the following errors:", SHINUMBER));
                    if (SHIITMTOT != sumSHIITMTOT)
                    {
                        cntxt.AppendLine(3, string.Format("Total Amount Items {0}. Actual {1}.",
                            SHIITMTOT, sumSHIITMTOT));
                    }
                    if (SHIMISC != sumSHIMISC)
                    {
                        cntxt.AppendLine(3, string.Format("Total Amount Miscellaneous Charges {0}. Actual {1}.",
                            SHIMISC, sumSHIMISC));
                    }
                    if (SHILINES != cntSHILINES)
                    {
                        cntxt.AppendLine(3, string.Format("Number of Item Lines on Shipment {0}. Actual {1}.",
                            SHILINES, cntSHILINES));
                    }
                    if (TBASE1 != sumTBASE1)
                    {
                        cntxt.AppendLine(3, string.Format("Total Tax Base 1 {0}. Actual {1}.",
                            TBASE1, sumTBASE1));
                    }
                    if (TBASE2 != sumTBASE2)
                    {
                        cntxt.AppendLine(3, string.Format("Total Tax Base 2 {0}. Actual {1}.",
                            TBASE2, sumTBASE2));
                    }
                    if (TBASE3 != sumTBASE3)
                    {
                        cntxt.AppendLine(3, string.Format("Total Tax Base 3 {0}. Actual {1}.",
                            TBASE3, sumTBASE3));
                    }
                    if (TBASE4 != sumTBASE4)
                    {
                        cntxt.AppendLine(3, string.Format("Total Tax Base 4 {0}. Actual {1}.",
                            TBASE4, sumTBASE4));
                    }
                    if (TBASE5 != sumTBASE5)
                    {
                        cntxt.AppendLine(3, string.Format("Total Tax Base 5 {0}. Actual {1}.",
                            TBASE5, sumTBASE5));
                    }
                    // Stops reading once maxErrorsLogged reports the limit; the count passed
                    // already includes this shipment.
                    if (this.maxErrorsLogged(++errorsLogged))
                    {
                        break;
                    }
                }
                // Only the number of shipments logged before any break is reported here.
                sumErrorsLogged(errorsLogged);
            }
            catch (Exception e)
            {
                // Any failure here, whether an SQL error, a missing column or a NULL in a header
                // column read by a typed getter, is logged with the query and sets runtimeError;
                // the later checks still run because this method returns true.
                cntxt.AppendLine(2, "ERROR: " + theQuery);
                cntxt.AppendLine(2, "ERROR: " + e.Message);
                this.runtimeError = true;
            }
            finally
            {
                // Closed here so the invoice check can open its own reader on the same connection.
                if (rdr != null) rdr.Close();
            }

            TestEpilog();
            return true;
        }
        // ----------------------------------------------------------------------------
        bool CheckOESHIHDetails()
        {
            // Like the order-details method: counts a test and logs its heading, with no query
            // behind it.
            bool passed = true;

            if (cntxt.cancelled)
            {
                return true;
            }

            TestProlog("Checking Shipment Details...");
            numTests++;
            TestEpilog();
            return passed;
        }
        // ----------------------------------------------------------------------------
        bool TestOEINVHtotals()
        {
            // Cancelled runs leave before the prolog, as in the other checks.
            if (cntxt.cancelled)
            {
                return true;
            }

            TestProlog("Checking Invoice Totals...");
            numTests++;

            // Item and misc totals come from EXTINVMISC on OEINVD split by LINETYPE, the line
            // count from all OEINVD rows, the tax bases from per-invoice sums, and TERMTTLDUE from
            // the summed DUEAMT of OETERMI. Unlike orders there is no discount comparison and no
            // TYPE-dependent misc rule. OETERMI rows of 60 and 40 for one invoice require
            // TERMTTLDUE 100; an invoice with no OETERMI rows requires 0.
            string theQuery =
                string.Format(
                    "select * from ("
                    + "select INVUNIQ,INVNUMBER,INVITMTOT,INVMISC,INVLINES,TBASE1,TBASE2,TBASE3,TBASE4,TBASE5,TERMTTLDUE,INVFISCYR,INVSTATUS from OEINVH) OEINVH "
                    + " left outer join (select INVUNIQ, SUM(TBASE1) as sumTBASE1, SUM(TBASE2) as sumTBASE2, SUM(TBASE3) as sumTBASE3, SUM(TBASE4) as sumTBASE4, SUM(TBASE5) as sumTBASE5 from OEINVD GROUP BY INVUNIQ) OEINVD_1 on OEINVD_1.INVUNIQ = OEINVH.INVUNIQ"
                    + " left outer join (select INVUNIQ, SUM(EXTINVMISC) as sumINVITMTOT from OEINVD where LINETYPE={0} GROUP BY INVUNIQ) OEINVD_2 on OEINVD_2.INVUNIQ = OEINVH.INVUNIQ"
                    + " left outer join (select INVUNIQ, SUM(EXTINVMISC) as sumINVMISC from OEINVD where LINETYPE={1} GROUP BY INVUNIQ) OEINVD_3 on OEINVD_3.INVUNIQ = OEINVH.INVUNIQ"
                    + " left outer join (select INVUNIQ, COUNT(*) as cntINVLINES from OEINVD GROUP BY INVUNIQ) OEINVD_4 on OEINVD_4.INVUNIQ = OEINVH.INVUNIQ"
                    + " left outer join (select INVUNIQ, SUM(DUEAMT) as sumDUEAMT from OETERMI GROUP BY INVUNIQ) OETERMI on OETERMI.INVUNIQ = OEINVH.INVUNIQ"
                    + " where"
                    + " ((OEINVH.INVLINES != ISNULL(OEINVD_4.cntINVLINES,0))"
                    + " or (OEINVH.INVITMTOT != ISNULL(OEINVD_2.sumINVITMTOT,0))"
                    + " or (OEINVH.INVMISC != ISNULL(OEINVD_3.sumINVMISC,0))"
                    + " or (OEINVH.TBASE1 != ISNULL(OEINVD_1.sumTBASE1,0))"
                    + " or (OEINVH.TBASE2 != ISNULL(OEINVD_1.sumTBASE2,0))"
                    + " or (OEINVH.TBASE3 != ISNULL(OEINVD_1.sumTBASE3,0))"
                    + " or (OEINVH.TBASE4 != ISNULL(OEINVD_1.sumTBASE4,0))"
                    + " or (OEINVH.TBASE5 != ISNULL(OEINVD_1.sumTBASE5,0))"
                    + " or (OEINVH.TERMTTLDUE != ISNULL(OETERMI.sumDUEAMT,0))"
                    + ")", LINE_TYPE_ITEM, LINE_TYPE_MISC_CHARGE
                    );

            // Filters on INVFISCYR, the invoice header's own fiscal-year column.
            if (cntxt.earliestFiscalYear != null)
            {
                theQuery += " and (OEINVH.INVFISCYR >= @earliestFiscalYear)";
            }

            if (!cntxt.testCompletedTransactions)
            {
                // Unlike orders and shipments, the exclusion is keyed on INVSTATUS: costed
                // invoices (2) are skipped and not-costed ones (1) are checked.
                theQuery += string.Format(" and (OEINVH.INVSTATUS != {0})", OEINVH_STATUS_COSTED);
            }

            SqlDataReader rdr = null;
            try
            {
                SqlCommand cmd = cntxt.conn.CreateCommand();
                cmd.CommandText = theQuery;
                if (cntxt.earliestFiscalYear != null)
                {
                    cmd.Parameters.AddWithValue("@earliestFiscalYear", cntxt.earliestFiscalYear);
                }
                cmd.CommandTimeout = 0; // Default is 30 sec
                rdr = cmd.ExecuteReader();
                // One count per invoice returned, however many of its fields differ.
                int errorsLogged = 0;
                while (rdr.Read())
                {
                    string INVNUMBER = rdr.GetString(rdr.GetOrdinal("INVNUMBER")).TrimEnd();
                    decimal INVITMTOT = rdr.GetDecimal(rdr.GetOrdinal("INVITMTOT")); // sumINVITMTOT
                    decimal INVMISC = rdr.GetDecimal(rdr.GetOrdinal("INVMISC")); // sumINVMISC
                    Int16 INVLINES = rdr.GetInt16(rdr.GetOrdinal("INVLINES")); // cntINVLINES
                    decimal TBASE1 = rdr.GetDecimal(rdr.GetOrdinal("TBASE1")); // sumTBASE1
                    decimal TBASE2 = rdr.GetDecimal(rdr.GetOrdinal("TBASE2")); // sumTBASE2
                    decimal TBASE3 = rdr.GetDecimal(rdr.GetOrdinal("TBASE3")); // sumTBASE3
                    decimal TBASE4 = rdr.GetDecimal(rdr.GetOrdinal("TBASE4")); // sumTBASE4
                    decimal TBASE5 = rdr.GetDecimal(rdr.GetOrdinal("TBASE5")); // sumTBASE5
                    // TERMTTLDUE is the one invoice field whose counterpart lies outside OEINVD,
                    // in the OETERMI join.
                    decimal TERMTTLDUE = rdr.GetDecimal(rdr.GetOrdinal("TERMTTLDUE")); // sumDUEAMT

                    decimal sumTBASE1 = TestContext.rdrGetDecimal(rdr, "sumTBASE1");
                    decimal sumTBASE2 = TestContext.rdrGetDecimal(rdr, "sumTBASE2");
                    decimal sumTBASE3 = TestContext.rdrGetDecimal(rdr, "sumTBASE3");
                    decimal sumTBASE4 = TestContext.rdrGetDecimal(rdr, "sumTBASE4");
                    decimal sumTBASE5 = TestContext.rdrGetDecimal(rdr, "sumTBASE5");
                    decimal sumINVITMTOT = TestContext.rdrGetDecimal(rdr, "sumINVITMTOT");
                    decimal sumINVMISC = TestContext.rdrGetDecimal(rdr, "sumINVMISC");
                    Int32 cntINVLINES = TestContext.rdrGetInt32(rdr, "cntINVLINES"); 
                    // NULL when the invoice has no OETERMI rows; the SQL treats that case as 0
                    // through ISNULL.
                    decimal sumDUEAMT = TestContext.rdrGetDecimal(rdr, "sumDUEAMT");

                    // Heading for every returned invoice, followed by one indented line per
                    // differing field.
                    cntxt.AppendLine(2, string.Format("Invoice Number {0} has the following errors:", INVNUMBER));
                    if (INVITMTOT != sumINVITMTOT)
                    {
                        cntxt.AppendLine(3, string.Format("Total Amount Items {0}. Actual {1}.",
                            INVITMTOT, sumINVITMTOT));
                    }
                    if (INVMISC != sumINVMISC)
                    {
                        cntxt.AppendLine(3, string.Format("Total Amount Miscellaneous Charges {0}. Actual {1}.",
                            INVMISC, sumINVMISC));
                    }
                    if (INVLINES != cntINVLINES)
                    {
                        cntxt.AppendLine(3, string.Format("Number of Lines on Invoice {0}. Actual {1}.",
                            INVLINES, cntINVLINES));
                    }
                    if (TBASE1 != sumTBASE1)
                    {
                        cntxt.AppendLine(3, string.Format("Total Tax Base 1 {0}. Actual {1}.",
                            TBASE1, sumTBASE1));
                    }
                    if (TBASE2 != sumTBASE2)
                    {
                        cntxt.AppendLine(3, string.Format("Total Tax Base 2 {0}. Actual {1}.",
                            TBASE2, sumTBASE2));
                    }
                    if (TBASE3 != sumTBASE3)
                    {
                        cntxt.AppendLine(3, string.Format("Total Tax Base 3 {0}. Actual {1}.",
                            TBASE3, sumTBASE3));
                    }
                    if (TBASE4 != sumTBASE4)
                    {
                        cntxt.AppendLine(3, string.Format("Total Tax Base 4 {0}. Actual {1}.",
                            TBASE4, sumTBASE4));
                    }
                    if (TBASE5 != sumTBASE5)
                    {
                        cntxt.AppendLine(3, string.Format("Total Tax Base 5 {0}. Actual {1}.",
                            TBASE5, sumTBASE5));
                    }
                    // The SQL returns an invoice even when this is its only mismatch, so such an
                    // invoice shows just the heading and this line.
                    if (TERMTTLDUE != sumDUEAMT)
                    {
                        cntxt.AppendLine(3, string.Format("Total Terms Amount Due {0}. Actual {1}.",
                            TERMTTLDUE, sumDUEAMT));
                    }
                    // The cap applies per check: each of the four methods starts its own count at
                    // zero.
                    if (this.maxErrorsLogged(++errorsLogged))
                    {
                        break;
                    }
                }
                // Reports the invoices logged, up to the point where maxErrorsLogged stopped the
                // loop.
                sumErrorsLogged(errorsLogged);
            }
            catch (Exception e)
            {
                // The query text is logged first, so the failing SQL appears above the exception
                // message.
                cntxt.AppendLine(2, "ERROR: " + theQuery);
                cntxt.AppendLine(2, "ERROR: " + e.Message);
                this.runtimeError = true;
            }
            finally
            {
                // Closed on every path so the credit/debit note check can use the connection.
                if (rdr != null) rdr.Close();
            }

            TestEpilog();
            return true;
        }
        // ----------------------------------------------------------------------------
        bool CheckOEINVHDetails()
        {
            // Counts a test and logs its heading without querying; returns true on every path.
            bool passed = true;

            if (cntxt.cancelled)
            {
                return true;
            }

            TestProlog("Checking Invoice Details...");
            numTests++;
            TestEpilog();
            return passed;
        }
        // ----------------------------------------------------------------------------
        bool TestOECRDHtotals()
        {
            // Cancelled runs leave before the prolog, so the final check adds nothing to numTests.
            if (cntxt.cancelled)
            {
                return true;
            }

            TestProlog("Checking Credit/Debit Note Totals...");
            numTests++;

            // Same shape as the shipment query, with OECRDD keyed by CRDUNIQ and amounts from
            // EXTCRDMISC. There is no terms join, so only the line count, the item and misc totals
            // and the five tax bases are compared. A note with item lines of 12.50 and 7.50 and no
            // misc lines must carry CRDITMTOT 20, CRDMISC 0 and CRDLINES 2.
            string theQuery =
                string.Format(
                    "select * from ("
                    + "select CRDUNIQ,CRDNUMBER,CRDITMTOT,CRDMISC,CRDLINES,TBASE1,TBASE2,TBASE3,TBASE4,TBASE5,CRDFISCYR,CRDSTATUS from OECRDH) OECRDH "
                    + "left outer join (select CRDUNIQ, SUM(TBASE1) as sumTBASE1, SUM(TBASE2) as sumTBASE2, SUM(TBASE3) as sumTBASE3, SUM(TBASE4) as sumTBASE4, SUM(TBASE5) as sumTBASE5 from OECRDD GROUP BY CRDUNIQ) OECRDD_1 on OECRDD_1.CRDUNIQ = OECRDH.CRDUNIQ "
                    + "left outer join (select CRDUNIQ, SUM(EXTCRDMISC) as sumCRDITMTOT from OECRDD where LINETYPE={0} GROUP BY CRDUNIQ) OECRDD_2 on OECRDD_2.CRDUNIQ = OECRDH.CRDUNIQ "
                    + "left outer join (select CRDUNIQ, SUM(EXTCRDMISC) as sumCRDMISC from OECRDD where LINETYPE={1} GROUP BY CRDUNIQ) OECRDD_3 on OECRDD_3.CRDUNIQ = OECRDH.CRDUNIQ "
                    + "left outer join (select CRDUNIQ, COUNT(*) as cntCRDLINES from OECRDD GROUP BY CRDUNIQ) OECRDD_4 on OECRDD_4.CRDUNIQ = OECRDH.CRDUNIQ "
                    + "where "
                    + "((OECRDH.CRDLINES != ISNULL(OECRDD_4.cntCRDLINES,0))"
                    + " or (OECRDH.CRDITMTOT != ISNULL(OECRDD_2.sumCRDITMTOT,0))"
                    + " or (OECRDH.CRDMISC != ISNULL(OECRDD_3.sumCRDMISC,0))"
                    + " or (OECRDH.TBASE1 != ISNULL(OECRDD_1.sumTBASE1,0))"
                    + " or (OECRDH.TBASE2 != ISNULL(OECRDD_1.sumTBASE2,0))"
                    + " or (OECRDH.TBASE3 != ISNULL(OECRDD_1.sumTBASE3,0))"
                    + " or (OECRDH.TBASE4 != ISNULL(OECRDD_1.sumTBASE4,0))"
                    + " or (OECRDH.TBASE5 != ISNULL(OECRDD_1.sumTBASE5,0))"
                    + ")",
                    LINE_TYPE_ITEM, LINE_TYPE_MISC_CHARGE
                    );

            // Filters on CRDFISCYR, bound from the same earliestFiscalYear value as the other
            // checks.
            if (cntxt.earliestFiscalYear != null)
            {
                theQuery += " and (OECRDH.CRDFISCYR >= @earliestFiscalYear)";
            }

            if (!cntxt.testCompletedTransactions)
            {
                // Costed notes (2) are skipped when completed transactions are not tested,
                // mirroring the invoice rule.
                theQuery += string.Format(" and (OECRDH.CRDSTATUS != {0})", OECRDH_STATUS_COSTED);
            }

            // Declared before the try so finally can close it whatever fails.
            SqlDataReader rdr = null;
            try
            {
                SqlCommand cmd = cntxt.conn.CreateCommand();
                cmd.CommandText = theQuery;
                if (cntxt.earliestFiscalYear != null)
                {
                    cmd.Parameters.AddWithValue("@earliestFiscalYear", cntxt.earliestFiscalYear);
                }
                cmd.CommandTimeout = 0; // Default is 30 sec
                rdr = cmd.ExecuteReader();
                // Counts notes, not mismatched fields.
                int errorsLogged = 0;
                while (rdr.Read())
                {
                    string CRDNUMBER = rdr.GetString(rdr.GetOrdinal("CRDNUMBER")).TrimEnd();
                    decimal CRDITMTOT = rdr.GetDecimal(rdr.GetOrdinal("CRDITMTOT")); // sumCRDITMTOT
                    decimal CRDMISC = rdr.GetDecimal(rdr.GetOrdinal("CRDMISC")); // sumCRDMISC
                    Int16 CRDLINES = rdr.GetInt16(rdr.GetOrdinal("CRDLINES")); // cntCRDLINES
                    decimal TBASE1 = rdr.GetDecimal(rdr.GetOrdinal("TBASE1")); // sumTBASE1
                    decimal TBASE2 = rdr.GetDecimal(rdr.GetOrdinal("TBASE2")); // sumTBASE2
                    decimal TBASE3 = rdr.GetDecimal(rdr.GetOrdinal("TBASE3")); // sumTBASE3
                    decimal TBASE4 = rdr.GetDecimal(rdr.GetOrdinal("TBASE4")); // sumTBASE4
                    decimal TBASE5 = rdr.GetDecimal(rdr.GetOrdinal("TBASE5")); // sumTBASE5

                    // Left-outer-join aggregates, NULL for a note with no OECRDD rows, so they go
                    // through the TestContext helpers.
                    decimal sumTBASE1 = TestContext.rdrGetDecimal(rdr, "sumTBASE1");
                    decimal sumTBASE2 = TestContext.rdrGetDecimal(rdr, "sumTBASE2");
                    decimal sumTBASE3 = TestContext.rdrGetDecimal(rdr, "sumTBASE3");
                    decimal sumTBASE4 = TestContext.rdrGetDecimal(rdr, "sumTBASE4");
                    decimal sumTBASE5 = TestContext.rdrGetDecimal(rdr, "sumTBASE5");
                    decimal sumCRDITMTOT = TestContext.rdrGetDecimal(rdr, "sumCRDITMTOT");
                    decimal sumCRDMISC = TestContext.rdrGetDecimal(rdr, "sumCRDMISC");
                    Int32 cntCRDLINES = TestContext.rdrGetInt32(rdr, "cntCRDLINES");

                    // The heading is logged unconditionally for each returned note before the
                    // field comparisons.
                    cntxt.AppendLine(2, string.Format("Credit/Debit Note {0} has the following errors:", CRDNUMBER));
                    if (CRDITMTOT != sumCRDITMTOT)
                    {
                        cntxt.AppendLine(3, string.Format("Total Amount Items {0}. Actual {1}.",
                            CRDITMTOT, sumCRDITMTOT));
                    }
                    if (CRDMISC != sumCRDMISC)
                    {
                        cntxt.AppendLine(3, string.Format("Total Amount Miscellaneous Charges {0}. Actual {1}.",
                            CRDMISC, sumCRDMISC));
                    }
                    // The Int16 header count is compared with the Int32 COUNT(*) result; a note
                    // with CRDLINES 0 and no detail rows passes here and in SQL alike.
                    if (CRDLINES != cntCRDLINES)
                    {
                        cntxt.AppendLine(3, string.Format("Number of Lines on Credit/Debit Note {0}. Actual {1}.",
                            CRDLINES, cntCRDLINES));
                    }
                    if (TBASE1 != sumTBASE1)
                    {
                        cntxt.AppendLine(3, string.Format("Total Tax Base 1 {0}. Actual {1}.",
                            TBASE1, sumTBASE1));
                    }
                    if (TBASE2 != sumTBASE2)
                    {
                        cntxt.AppendLine(3, string.Format("Total Tax Base 2 {0}. Actual {1}.",
                            TBASE2, sumTBASE2));
                    }
                    if (TBASE3 != sumTBASE3)
                    {
                        cntxt.AppendLine(3, string.Format("Total Tax Base 3 {0}. Actual {1}.",
                            TBASE3, sumTBASE3));
                    }
                    if (TBASE4 != sumTBASE4)
                    {
                        cntxt.AppendLine(3, string.Format("Total Tax Base 4 {0}. Actual {1}.",
                            TBASE4, sumTBASE4));
                    }
                    if (TBASE5 != sumTBASE5)
                    {
                        cntxt.AppendLine(3, string.Format("Total Tax Base 5 {0}. Actual {1}.",
                            TBASE5, sumTBASE5));
                    }
                    // Breaks out once maxErrorsLogged returns true; the count passed already
                    // includes this note.
                    if (this.maxErrorsLogged(++errorsLogged))
                    {
                        break;
                    }
                }
                // Skipped when an exception jumps to the catch, so failed queries never add to the
                // error total.
                sumErrorsLogged(errorsLogged);
            }
            catch (Exception e)
            {
                // Logs the query and message and sets runtimeError; performTests still receives
                // true from this method.
                cntxt.AppendLine(2, "ERROR: " + theQuery);
                cntxt.AppendLine(2, "ERROR: " + e.Message);
                this.runtimeError = true;
            }
            finally
            {
                // The last reader of the run is closed here; the connection itself stays open for
                // whatever uses cntxt next.
                if (rdr != null) rdr.Close();
            }

            // Closes the section opened by TestProlog on both the success and the error path.
            TestEpilog();
            return true;
        }
        // ----------------------------------------------------------------------------
        bool CheckOECRDHDetails()
        {
            // Counts a test and logs its heading without a query; returns true on every path,
            // including cancellation.
            bool passed = true;

            if (cntxt.cancelled)
            {
                return true;
            }

            TestProlog("Checking Credit/Debit Note Details...");
            numTests++;
            TestEpilog();
            return passed;
        }
    }
}
