/*
 * Runs consistency checks over bank-module tables through a SQL Server connection held by the
 * shared context, and logs one line per mismatch found. performTests first loads the BK01 options
 * row into fields with getBkInfo and stops if that fails, then runs five checks in a fixed order;
 * testNextPostSeq relies on the posting sequence loaded there. Each check follows one pattern: it
 * returns early when the context is cancelled, announces itself and bumps the test counter, and
 * runs a query that selects only inconsistent rows. It then logs mismatches up to the error cap,
 * passes the count on, and closes the reader in finally. Query failures are logged with their SQL
 * text and set runtimeError instead of propagating, and several checks narrow their rows to an
 * earliest fiscal year when the context sets one.
 */
using System;
using System.Reflection;

namespace LansaTra.DBTestLib
{
    [Obfuscation(Exclude = true, ApplyToMembers = true)]
    class AppSpecificTests_BK : BaseTest
    {
        /// <summary>
        /// These values are loaded once by getBkInfo. testNextPostSeq compares against the posting
        /// sequence loaded here.
        /// </summary>
        decimal bkopt_NextPostSeq;
        /// <summary>
        /// Read from the TFRNUMBER and ENTRYNUM columns of the options row. GetDecimal throws if a
        /// column holds NULL or a non-decimal type; getBkInfo catches that and returns false, so no
        /// check runs.
        /// </summary>
        decimal bkopt_NextTransferNbr, bkopt_NextEntryNbr;
        /// <summary>
        /// Read with GetInt32 from SEQTFR and SEQENTRY, so those columns must map to 32-bit
        /// integers or the options load fails.
        /// </summary>
        int bkopt_NextTransferSeq, bkopt_NextEntrySeq;

        public AppSpecificTests_BK()
        {
        }

        /// <summary>
        /// Returns false only when the options row cannot be loaded. Each check returns true on
        /// every path, including cancellation and query errors, so the ANDs below leave ret true.
        /// Data mismatches and query failures show up only through the log, the error counts and
        /// runtimeError.
        /// </summary>
        public override bool performTests()
        {
            bool ret = true;

            // Without the BK01 options row, no BK test runs, because testNextPostSeq would compare
            // against an unset sequence.
            ret = getBkInfo();
            if (!ret)
                return ret;

            ret &= testDistSetLineCount();
            ret &= testBankEntryLineCount();
            ret &= testBankEntryTotals();
            ret &= testTransactionLineCounts();
            // Runs last among the checks and reads bkopt_NextPostSeq, which getBkInfo set before
            // any check ran.
            ret &= testNextPostSeq();

            return ret;
        }

        /// <summary>
        /// Reads the BK01 options row into the bkopt_ fields. Returns true only when a row was read
        /// and all five columns converted. A NULL value or a type mismatch throws inside the try,
        /// is logged with the query text, and yields false.
        /// </summary>
        bool getBkInfo()
        {
            // retrieve options information
            string queryOption = "select NXTSEQ, TFRNUMBER, ENTRYNUM, SEQTFR, SEQENTRY from BKOPT where OPTIONNBR='BK01'";
            System.Data.SqlClient.SqlDataReader myReader = null;
            try
            {
                System.Data.SqlClient.SqlCommand myCommand = cntxt.conn.CreateCommand();
                myCommand.CommandText = queryOption;
                // In ADO.NET a CommandTimeout of 0 means the command waits with no time limit.
                myCommand.CommandTimeout = 0; // this is okay, since the user chose to start the testing
                myReader = myCommand.ExecuteReader();
                if (myReader != null)
                {
                    // Only the first row is read. If there is no row, the method falls through and
                    // returns false.
                    if (myReader.Read())
                    {
                        bkopt_NextPostSeq = myReader.GetDecimal(0);
                        bkopt_NextTransferNbr = myReader.GetDecimal(1);
                        bkopt_NextEntryNbr = myReader.GetDecimal(2);
                        bkopt_NextTransferSeq = myReader.GetInt32(3);
                        bkopt_NextEntrySeq = myReader.GetInt32(4);
                        return true;
                    }
                }
            }
            catch (Exception ex)
            {
                // Logging the query text alongside the exception message shows which statement
                // failed.
                cntxt.AppendLine(2, "ERROR: " + queryOption);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
            }
            finally
            {
                // Closing the reader here matters because the next query runs on the same
                // connection, and a SqlConnection cannot run another command while a reader on it
                // is still open unless multiple active result sets are enabled.
                if (myReader != null)
                    myReader.Close();
            }
            // Reached when the options query throws or returns no row. A runtime error is not
            // flagged here; performTests just stops.
            return false;
        }

        bool testDistSetLineCount()
        {
            // On cancel the check returns before TestProlog and numTests++, so a skipped check is
            // not counted as run.
            if (cntxt.cancelled) return true;

            // Start the test
            TestProlog("Checking Distribution Set line count...");
            numTests++;

            // Build the query to find inconsistent distribution sets
            string queryBad = "select t1.[DSETCODE], t1.[LINES], ISNULL(t2.[NUMLINES],0) " +
                "from (select [DSETCODE], [LINES] from BKDISTH) t1 " +
                "left outer join (select [DSETCODE], COUNT([DSETCODE]) as [NUMLINES] from BKDISTD group by [DSETCODE]) t2 on t2.[DSETCODE]=t1.[DSETCODE] " +
                "where (t1.[LINES] != ISNULL(t2.[NUMLINES],0))";
            System.Data.SqlClient.SqlDataReader myReader = null;
            try
            {
                System.Data.SqlClient.SqlCommand myCommand = cntxt.conn.CreateCommand();
                myCommand.CommandText = queryBad;
                myCommand.CommandTimeout = 0; // this is okay, since the user chose to start the testing
                myReader = myCommand.ExecuteReader();
                if (myReader != null)
                {
                    int myErrorCount = 0;
                    String dsDesc;
                    while (myReader.Read())
                    {
                        dsDesc = "";
                        // GetString and GetInt32 require DSETCODE to be a string column and LINES
                        // an int column; COUNT and ISNULL(...,0) give an int for the third value.
                        // TrimEnd strips trailing padding, so codes from fixed-width columns read
                        // cleanly in the log.
                        dsDesc = string.Format("Distribution Set [{0}]: Line count [{1}] does not match the actual number of lines [{2}].", 
                            myReader.GetString(0).TrimEnd(),
                            myReader.GetInt32(1),
                            myReader.GetInt32(2));
                        cntxt.AppendLine(2, dsDesc);
                        // The counter is incremented before the call, so the first logged row
                        // passes 1. When maxErrorsLogged returns true the loop stops and the
                        // remaining bad rows are left unread.
                        if (maxErrorsLogged(++myErrorCount))
                            break;
                    }
                    // Receives the number of rows logged: 0 when the query found none, and the
                    // value where the cap was hit when the loop broke early.
                    sumErrorsLogged(myErrorCount);
                }
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + queryBad);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                // Marks that the check could not complete, as distinct from finding data errors;
                // the method still returns true.
                runtimeError = true;
            }
            finally
            {
                if (myReader != null)
                    myReader.Close();
            }

            return true;
        }

        /// <summary>
        /// Checks BKENTH bank-entry headers against their BKENTD detail rows. Headers and details
        /// are matched on SEQUENCENO, but the log names the entry by ENTRYNBR. For example, an
        /// entry whose header says 4 lines but has 3 detail rows is logged as [4] against [3].
        /// </summary>
        bool testBankEntryLineCount()
        {
            if (cntxt.cancelled) return true;

            // Start the test
            TestProlog("Checking Bank Entry line count...");
            numTests++;

            // Build the query to find inconsistent transactions
            string queryBad = "select t1.[ENTRYNBR], t1.[LINES], ISNULL(t2.[NUMLINES],0) " +
                "from (select [SEQUENCENO], [ENTRYNBR], [LINES], [POSTYEAR] from BKENTH) t1 " +
                "left outer join (select [SEQUENCENO], COUNT([SEQUENCENO]) as [NUMLINES] from BKENTD group by [SEQUENCENO]) t2 on t2.[SEQUENCENO]=t1.[SEQUENCENO] " +
                "where (t1.[LINES] != ISNULL(t2.[NUMLINES],0))";
            // The fiscal-year filter is appended after the WHERE clause, so it must be joined with
            // "and". It applies only when an earliest year is set.
            if (cntxt.earliestFiscalYear != null)
                queryBad += " and (t1.[POSTYEAR] >= @fiscalYear)";
            System.Data.SqlClient.SqlDataReader myReader = null;
            try
            {
                System.Data.SqlClient.SqlCommand myCommand = cntxt.conn.CreateCommand();
                myCommand.CommandText = queryBad;
                // This null test must match the one that appended @fiscalYear to the text. If the
                // placeholder is present but the parameter is not, the command fails and the check
                // ends in runtimeError.
                if (cntxt.earliestFiscalYear != null)
                    myCommand.Parameters.AddWithValue("@fiscalYear", cntxt.earliestFiscalYear);
                myCommand.CommandTimeout = 0; // this is okay, since the user chose to start the testing
                myReader = myCommand.ExecuteReader();
                if (myReader != null)
                {
                    int myErrorCount = 0;
                    String entryDesc;
                    while (myReader.Read())
                    {
                        entryDesc = "";
                        entryDesc = string.Format("Bank Entry [{0}]: Line count [{1}] does not match the actual number of lines [{2}].",
                            myReader.GetString(0).TrimEnd(),
                            myReader.GetInt32(1),
                            myReader.GetInt32(2));
                        cntxt.AppendLine(2, entryDesc);
                        if (maxErrorsLogged(++myErrorCount))
                            break;
                    }
                    sumErrorsLogged(myErrorCount);
                }
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + queryBad);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally
            {
                if (myReader != null)
                    myReader.Close();
            }

            return true;
        }

        /// <summary>
        /// Compares each BKENTH header's two totals with sums over its BKENTD lines. TOTSRCEAMT is
        /// checked against the plain sum of SRCEAMT. TOTSRCEGRO is checked against a sum that takes
        /// SRCEAMT for lines with SWTAXBL 0 and AMTGRODIST otherwise. Example: a line with SRCEAMT
        /// 100 (SWTAXBL 0) and a taxable line with SRCEAMT 50 and AMTGRODIST 55 give 150 and 155. A
        /// header holding 150 and 160 is then logged only for the second total.
        /// </summary>
        bool testBankEntryTotals()
        {
            if (cntxt.cancelled) return true;

            // Start the test
            TestProlog("Checking Bank Entry totals...");
            numTests++;

            // Build the query to find inconsistent entries
            string queryBad = "select t1.[ENTRYNBR], t1.[TOTSRCEAMT], ISNULL(t2.[SUMSRCEAMT],0), t1.[TOTSRCEGRO], ISNULL(t2.[SUMSRCEGRO],0) " +
                "from BKENTH t1 " +
                "left outer join (select [SEQUENCENO], SUM([SRCEAMT]) as [SUMSRCEAMT], SUM(CASE WHEN [SWTAXBL]=0 THEN [SRCEAMT] ELSE [AMTGRODIST] END) as [SUMSRCEGRO] from BKENTD group by [SEQUENCENO]) t2 on t2.[SEQUENCENO]=t1.[SEQUENCENO] " +
                "where ((t1.[TOTSRCEAMT] != ISNULL(t2.[SUMSRCEAMT],0)) or (t1.[TOTSRCEGRO] != ISNULL(t2.[SUMSRCEGRO],0)) )";
            // Here BKENTH is used directly rather than through a subquery; the year filter still
            // reaches POSTYEAR through the t1 alias.
            if (cntxt.earliestFiscalYear != null)
                queryBad += " and (t1.[POSTYEAR] >= @fiscalYear)";
            System.Data.SqlClient.SqlDataReader myReader = null;
            try
            {
                System.Data.SqlClient.SqlCommand myCommand = cntxt.conn.CreateCommand();
                myCommand.CommandText = queryBad;
                if (cntxt.earliestFiscalYear != null)
                    myCommand.Parameters.AddWithValue("@fiscalYear", cntxt.earliestFiscalYear);
                myCommand.CommandTimeout = 0; // this is okay, since the user chose to start the testing
                myReader = myCommand.ExecuteReader();
                if (myReader != null)
                {
                    int myErrorCount = 0;
                    String entDesc;
                    while (myReader.Read())
                    {
                        // GetDecimal on columns 1 to 4 needs decimal-typed amount columns. A SUM
                        // over decimal stays decimal, and ISNULL supplies 0 for entries with no
                        // lines.
                        string entryNbr = myReader.GetString(0).TrimEnd();
                        decimal totSrceAmt = myReader.GetDecimal(1);
                        decimal sumSrceAmt = myReader.GetDecimal(2);
                        decimal totSrceGro = myReader.GetDecimal(3);
                        decimal sumSrceGro = myReader.GetDecimal(4);

                        entDesc = "";
                        // The query returns a row when either total differs, so at least one of
                        // these two messages is written for every row read.
                        if (totSrceAmt != sumSrceAmt)
                        {
                            entDesc = string.Format("Bank Entry [{0}]: Source total w/o tax [{1}] does not match sum from lines [{2}].",
                                entryNbr,
                                totSrceAmt,
                                sumSrceAmt);
                            cntxt.AppendLine(2, entDesc);
                        }
                        if (totSrceGro != sumSrceGro)
                        {
                            entDesc = string.Format("Bank Entry [{0}]: Source total w/ tax [{1}] does not match sum from lines [{2}].",
                                entryNbr,
                                totSrceGro,
                                sumSrceGro);
                            cntxt.AppendLine(2, entDesc);
                        }
                        // Each entry counts as one error toward the cap, even when both totals are
                        // logged for it.
                        if (maxErrorsLogged(++myErrorCount))
                            break;
                    }
                    sumErrorsLogged(myErrorCount);
                }
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + queryBad);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally
            {
                if (myReader != null)
                    myReader.Close();
            }

            return true;
        }

        /// <summary>
        /// Compares the options' next posting sequence with the highest PSTSEQ already in BKJCTL.
        /// ISNULL turns an empty table into 0, so with no postings an error appears only if NXTSEQ
        /// is 0 or below. Example: NXTSEQ 10 is reported when the highest PSTSEQ is 10 or more, and
        /// passes when it is 9.
        /// </summary>
        bool testNextPostSeq()
        {
            if (cntxt.cancelled) return true;

            // Start the test
            TestProlog("Checking Options Next Posting Sequence...");
            numTests++;

            // Build the query to find the highest posting sequence in use
            string query = "select ISNULL(MAX(PSTSEQ),0) from BKJCTL";
            System.Data.SqlClient.SqlDataReader myReader = null;
            try
            {
                System.Data.SqlClient.SqlCommand myCommand = cntxt.conn.CreateCommand();
                myCommand.CommandText = query;
                myCommand.CommandTimeout = 0; // this is okay, since the user chose to start the testing
                myReader = myCommand.ExecuteReader();
                if (myReader != null)
                {
                    // Unlike the other checks there is a single aggregate row, so the count here
                    // is 0 or 1 and the cap is never consulted.
                    int myErrorCount = 0;
                    if (myReader.Read())
                    {
                        // An error is reported when a used sequence is at or above the stored next
                        // value, which the next posting would then reuse.
                        if (myReader.GetDecimal(0) >= bkopt_NextPostSeq)
                        {
                            String trsDesc;
                            myErrorCount++;
                            trsDesc = "";
                            trsDesc = string.Format("Options: The next posting sequence [{0}] is smaller than values already in use.", bkopt_NextPostSeq);
                            cntxt.AppendLine(2, trsDesc);
                        }
                    }
                    sumErrorsLogged(myErrorCount);
                }
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + query);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally
            {
                if (myReader != null)
                    myReader.Close();
            }

            return true;
        }

        /// <summary>
        /// Checks BKTRANH transaction headers, matched to BKTRAND detail rows by BANK and SERIAL,
        /// in three ways. LINES must equal the detail count. LINESPOST, LINESREC, LINESCCC and
        /// LINESEXCH must not exceed LINES. LINESEXCH must equal LINES minus the detail rows whose
        /// SRCECURN equals the account's CURNSTMT from BKACCT. Example: with 5 lines, 3 of them in
        /// the statement currency, LINESEXCH must be 2. With no BKACCT row for the bank, CURNSTMT
        /// is NULL, the currency join matches nothing, and LINESEXCH must equal LINES.
        /// </summary>
        bool testTransactionLineCounts()
        {
            if (cntxt.cancelled) return true;

            // Start the test
            TestProlog("Checking Transaction line counts...");
            numTests++;

            // Build the query to find inconsistent transactions
            string queryBad = "select t1.[BANK], t1.[SERIAL], t1.[TRANSNUM], t1.[LINES], t1.[LINESPOST], t1.[LINESREC], ISNULL(t2.[NUMLINES],0) as [CNTLINES], t1.[LINESCCC], ISNULL(t3.[NUMLINESCCC],0) as [CNTLINESCCC], t1.[LINESEXCH], ISNULL(t4.[NUMLINESSTMT],0) as [CNTLINESSTMT] " +
                "from (select [BANK], [SERIAL], [TRANSNUM], [LINES], [LINESPOST], [LINESREC], [LINESCCC], [LINESEXCH], [FSCYEAR] from BKTRANH) t1 " +
                "left outer join (select [BANK], [CURNSTMT] from BKACCT) t5 on t5.[BANK]=t1.[BANK] " +
                "left outer join (select [BANK], [SERIAL], COUNT([SERIAL]) as [NUMLINES] from BKTRAND group by [BANK], [SERIAL]) t2 on t2.[BANK]=t1.[BANK] and t2.[SERIAL]=t1.[SERIAL] " +
                "left outer join (select [BANK], [SERIAL], COUNT([SERIAL]) as [NUMLINESCCC] from BKTRAND where [TYPE]=5 group by [BANK], [SERIAL]) t3 on t3.[BANK]=t1.[BANK] and t3.[SERIAL]=t1.[SERIAL] " +
                "left outer join (select [BANK], [SERIAL], [SRCECURN], COUNT([SERIAL]) as [NUMLINESSTMT] from BKTRAND group by [BANK], [SERIAL], [SRCECURN]) t4 on t4.[BANK]=t1.[BANK] and t4.[SERIAL]=t1.[SERIAL] and t4.[SRCECURN]=t5.[CURNSTMT] " +
                "where ((t1.[LINES] != ISNULL(t2.[NUMLINES],0))" +
                " or (t1.[LINESEXCH] != (t1.[LINES] - ISNULL(t4.[NUMLINESSTMT],0)))" +
                " or (t1.[LINESPOST] > t1.[LINES])" +
                " or (t1.[LINESREC] > t1.[LINES])" +
                " or (t1.[LINESCCC] > t1.[LINES])" +
                " or (t1.[LINESEXCH] > t1.[LINES]))";
            // In the transaction checks the year filter uses FSCYEAR rather than POSTYEAR.
            if (cntxt.earliestFiscalYear != null)
                queryBad += " and (t1.[FSCYEAR] >= @fiscalYear)";
            // The ORDER BY must come after the optional fiscal-year filter, or the SQL would be
            // invalid.
            queryBad += " order by t1.[BANK], t1.[TRANSNUM]";
            System.Data.SqlClient.SqlDataReader myReader = null;
            try
            {
                System.Data.SqlClient.SqlCommand myCommand = cntxt.conn.CreateCommand();
                myCommand.CommandText = queryBad;
                if (cntxt.earliestFiscalYear != null)
                    myCommand.Parameters.AddWithValue("@fiscalYear", cntxt.earliestFiscalYear);
                myCommand.CommandTimeout = 0; // this is okay, since the user chose to start the testing
                myReader = myCommand.ExecuteReader();
                if (myReader != null)
                {
                    int myErrorCount = 0;
                    String trsDesc;
                    while (myReader.Read())
                    {
                        trsDesc = "";
                        string bank = myReader.GetString(0).TrimEnd();
                        // SERIAL may be stored as a 32-bit or a 64-bit integer, so its type is
                        // checked before reading it. Both are widened to long.
                        long serial = (myReader.GetFieldType(1) == typeof(System.Int64)) ? myReader.GetInt64(1) : myReader.GetInt32(1);
                        // TRANSNUM is read as decimal and, together with the bank, names the
                        // transaction in each message.
                        decimal transnum = myReader.GetDecimal(2);

                        // LINES, LINESPOST, LINESREC, LINESCCC and LINESEXCH are read with
                        // GetInt32, so these header columns must be 32-bit integers. Any other
                        // type throws and ends the check as a runtime error.
                        int lines = myReader.GetInt32(3);
                        int linesPost = myReader.GetInt32(4);
                        int linesRec = myReader.GetInt32(5);
                        // Columns 6, 8 and 10 are the computed counts. ISNULL supplies 0 when no
                        // detail row matched, so GetInt32 never meets NULL in them.
                        int linesNum = myReader.GetInt32(6);
                        int linesCCC = myReader.GetInt32(7);
                        int linesNumCCC = myReader.GetInt32(8);
                        int linesExch = myReader.GetInt32(9);
                        int linesNumExch = myReader.GetInt32(10);

                        // When the stored line count is wrong, the checks against LINES are
                        // skipped. They would compare against an untrustworthy number.
                        if (lines != linesNum)
                        {
                            trsDesc = string.Format("Transaction [Bank: {0}, Transaction Number: {1}]: Lines [{2}] does not equal the number of lines [{3}].",
                                    bank,
                                    transnum,
                                    lines,
                                    linesNum);
                            cntxt.AppendLine(2, trsDesc);
                        }
                        else
                        {
                            // The query selects a row only when some condition fails, and these
                            // checks use the same LINES value as the SQL. So every row reaching
                            // this branch writes at least one message.
                            if (linesPost > lines)
                            {
                                trsDesc = string.Format("Transaction [Bank: {0}, Transaction Number: {1}]: Lines Outstanding [{2}] is greater than Lines [{3}].",
                                    bank,
                                    transnum,
                                    linesPost,
                                    lines);
                                cntxt.AppendLine(2, trsDesc);
                            }
                            if (linesRec > lines)
                            {
                                trsDesc = string.Format("Transaction [Bank: {0}, Transaction Number: {1}]: Lines Reconciled [{2}] is greater than Lines [{3}].",
                                    bank,
                                    transnum,
                                    linesRec,
                                    lines);
                                cntxt.AppendLine(2, trsDesc);
                            }
                            if (linesCCC > lines)
                            {
                                trsDesc = string.Format("Transaction [Bank: {0}, Transaction Number: {1}]: Lines Credit Card Charges [{2}] is greater than Lines [{3}].",
                                    bank,
                                    transnum,
                                    linesCCC,
                                    lines);
                                cntxt.AppendLine(2, trsDesc);
                            }
                            if (linesExch > lines)
                            {
                                trsDesc = string.Format("Transaction [Bank: {0}, Transaction Number: {1}]: Lines Non-Statement Currency [{2}] is greater than Lines [{3}].",
                                    bank,
                                    transnum,
                                    linesExch,
                                    lines);
                                cntxt.AppendLine(2, trsDesc);
                            }
                            // This repeats the LINESEXCH rule from the query, here to report the
                            // expected value. It mirrors the SQL and must be kept in step with it.
                            if (linesExch != (lines - linesNumExch))
                            {
                                trsDesc = string.Format("Transaction [Bank: {0}, Transaction Number: {1}]: Lines Non-Statement Currency [{2}] does not equal the number of matching lines [{3}].",
                                    bank,
                                    transnum,
                                    linesExch,
                                    lines - linesNumExch);
                                cntxt.AppendLine(2, trsDesc);
                            }
                        }
                        // A transaction counts once toward the error cap, however many of its
                        // checks failed.
                        if (maxErrorsLogged(++myErrorCount))
                            break;
                    }
                    sumErrorsLogged(myErrorCount);
                }
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + queryBad);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally
            {
                if (myReader != null)
                    myReader.Close();
            }

            return true;
        }

        /// <summary>
        /// Compares each BKTRANH header's TOTAMOUNT and TOTFUNCAMT with the sums of SRCEAMOUNT and
        /// FUNCAMOUNT over its BKTRAND rows, matched by BANK and SERIAL. Rows are filtered by
        /// FSCYEAR and sorted as in the line-count check. Example: details of 100 and 25 source and
        /// 90 and 22.5 functional, against a header of 125 and 112, log only the functional
        /// mismatch, 112 against 112.5.
        /// </summary>
        bool testTransactionTotals()
        {
            if (cntxt.cancelled) return true;

            // Start the test
            TestProlog("Checking Transaction totals...");
            numTests++;

            // Build the query to find inconsistent transactions
            string queryBad = "select t1.[BANK], t1.[SERIAL], t1.[TRANSNUM], t1.[TOTAMOUNT], ISNULL(t2.[SUMSRCEAMT],0), t1.[TOTFUNCAMT], ISNULL(t2.[SUMFUNCAMT],0) " +
                "from (select [BANK], [SERIAL], [TRANSNUM], [TOTAMOUNT], [TOTFUNCAMT], [FSCYEAR] from BKTRANH) t1 " +
                "left outer join (select [BANK], [SERIAL], SUM([SRCEAMOUNT]) as [SUMSRCEAMT], SUM([FUNCAMOUNT]) as [SUMFUNCAMT] from BKTRAND group by [BANK], [SERIAL]) t2 on t2.[BANK]=t1.[BANK] and t2.[SERIAL]=t1.[SERIAL] " +
                "where ((t1.[TOTAMOUNT] != ISNULL(t2.[SUMSRCEAMT],0)) or (t1.[TOTFUNCAMT] != ISNULL(t2.[SUMFUNCAMT],0)))";
            if (cntxt.earliestFiscalYear != null)
                queryBad += " and (t1.[FSCYEAR] >= @fiscalYear)";
            // As in the line-count check, the order by follows the optional filter; rows come out
            // grouped by bank, then by transaction number.
            queryBad += " order by t1.[BANK], t1.[TRANSNUM]";
            System.Data.SqlClient.SqlDataReader myReader = null;
            try
            {
                System.Data.SqlClient.SqlCommand myCommand = cntxt.conn.CreateCommand();
                myCommand.CommandText = queryBad;
                if (cntxt.earliestFiscalYear != null)
                    myCommand.Parameters.AddWithValue("@fiscalYear", cntxt.earliestFiscalYear);
                myCommand.CommandTimeout = 0; // this is okay, since the user chose to start the testing
                myReader = myCommand.ExecuteReader();
                if (myReader != null)
                {
                    int myErrorCount = 0;
                    String trsDesc;
                    while (myReader.Read())
                    {
                        string bank = myReader.GetString(0).TrimEnd();
                        // SERIAL is read according to its column type, for the same reason as in
                        // the transaction line-count check.
                        long serial = (myReader.GetFieldType(1) == typeof(System.Int64)) ? myReader.GetInt64(1) : myReader.GetInt32(1);
                        decimal transnum = myReader.GetDecimal(2);

                        decimal totSrceAmt = myReader.GetDecimal(3);
                        decimal sumSrceAmt = myReader.GetDecimal(4);
                        decimal totFuncAmt = myReader.GetDecimal(5);
                        decimal sumFuncAmt = myReader.GetDecimal(6);

                        trsDesc = "";
                        // Both amounts may differ on one transaction. Each mismatch gets its own
                        // line, but the transaction adds only one to the cap count.
                        if (totSrceAmt != sumSrceAmt)
                        {
                            trsDesc = string.Format("Transaction [Bank: {0}, Transaction Number: {1}]: Source amount [{2}] does not match sum of detail source amounts [{3}].",
                                bank,
                                transnum,
                                totSrceAmt, 
                                sumSrceAmt);
                            cntxt.AppendLine(2, trsDesc);
                        }
                        if (totFuncAmt != sumFuncAmt)
                        {
                            trsDesc = string.Format("Transaction [Bank: {0}, Transaction Number: {1}]: Functional amount [{2}] does not match sum of detail functional amounts [{3}].",
                                bank,
                                transnum,
                                totFuncAmt,
                                sumFuncAmt);
                            cntxt.AppendLine(2, trsDesc);
                        }
                        if (maxErrorsLogged(++myErrorCount))
                            break;
                    }
                    sumErrorsLogged(myErrorCount);
                }
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + queryBad);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally
            {
                if (myReader != null)
                    myReader.Close();
            }

            return true;
        }

        /// <summary>
        /// Compares three stored totals on each BKACCT row with sums computed from other tables.
        /// RECDEPOSIT is checked against TOTBALAMT summed over BKTRANH rows of TRANSTYPE 2 and
        /// STATUS 3, and RECCHECK against the same sum for TRANSTYPE 1. RECBKENT is checked against
        /// TOTSRCEGRO summed over BKENTH rows of STATUS 0. A bank with no matching rows gets 0 from
        /// ISNULL, so any nonzero stored total for it is reported.
        /// </summary>
        bool testBankAccountTotals()
        {
            if (cntxt.cancelled) return true;

            // Start the test
            TestProlog("Checking Bank Account totals...");
            numTests++;

            // Build the query to find inconsistent transactions
            string queryBad = "select t1.[BANK], t1.[RECDEPOSIT], ISNULL(t2.[TOTDEP],0), t1.[RECCHECK], ISNULL(t3.[TOTCHK],0), t1.[RECBKENT], ISNULL(t4.[TOTENT],0) " +
                "from (select [BANK], [RECDEPOSIT], [RECCHECK], [RECBKENT] from BKACCT) t1 " +
                "left outer join (select [BANK], SUM([TOTBALAMT]) as [TOTDEP] from BKTRANH where [TRANSTYPE]=2 and [STATUS]=3 group by [BANK]) t2 on t2.[BANK]=t1.[BANK] " +
                "left outer join (select [BANK], SUM([TOTBALAMT]) as [TOTCHK] from BKTRANH where [TRANSTYPE]=1 and [STATUS]=3 group by [BANK]) t3 on t3.[BANK]=t1.[BANK] " +
                "left outer join (select [BANK], SUM([TOTSRCEGRO]) as [TOTENT] from BKENTH where [STATUS]=0 group by [BANK]) t4 on t4.[BANK]=t1.[BANK] " +
                "where (t1.[RECDEPOSIT] != ISNULL(t2.[TOTDEP],0))" +
                " or (t1.[RECCHECK]   != ISNULL(t3.[TOTCHK],0))" +
                " or (t1.[RECBKENT]   != ISNULL(t4.[TOTENT],0))";
            System.Data.SqlClient.SqlDataReader myReader = null;
            try
            {
                // There is no fiscal-year filter here. The account fields are running totals over
                // all open items.
                System.Data.SqlClient.SqlCommand myCommand = cntxt.conn.CreateCommand();
                myCommand.CommandText = queryBad;
                myCommand.CommandTimeout = 0; // this is okay, since the user chose to start the testing
                myReader = myCommand.ExecuteReader();
                if (myReader != null)
                {
                    int myErrorCount = 0;
                    String entDesc;
                    while (myReader.Read())
                    {
                        string bank = myReader.GetString(0).TrimEnd();

                        // All six values are read as decimal, so the stored totals and the summed
                        // columns must be decimal-typed; the sums cannot be NULL because of
                        // ISNULL.
                        decimal recDep = myReader.GetDecimal(1);
                        decimal totDep = myReader.GetDecimal(2);
                        decimal recChk = myReader.GetDecimal(3);
                        decimal totChk = myReader.GetDecimal(4);
                        decimal recEnt = myReader.GetDecimal(5);
                        decimal totEnt = myReader.GetDecimal(6);
                        
                        entDesc = "";
                        if (recDep != totDep)
                        {
                            entDesc = string.Format("Bank [{0}]: Outstanding deposit amount [{1}] does not match sum of transactions [{2}].", bank, recDep, totDep);
                            cntxt.AppendLine(2, entDesc);
                        }
                        if (recChk != totChk)
                        {
                            entDesc = string.Format("Bank [{0}]: Outstanding withdrawal amount [{1}] does not match sum of transactions [{2}].", bank, recChk, totChk);
                            cntxt.AppendLine(2, entDesc);
                        }
                        // RECBKENT is compared with the same TOTSRCEGRO header field that
                        // testBankEntryTotals checks against entry lines, here summed only over
                        // status-0 entries.
                        if (recEnt != totEnt)
                        {
                            entDesc = string.Format("Bank [{0}]: Unposted entry amount [{1}] does not match sum of unposted entries [{2}].", bank, recEnt, totEnt);
                            cntxt.AppendLine(2, entDesc);
                        }
                        // A bank counts once toward the cap, even when all three of its totals are
                        // logged.
                        if (maxErrorsLogged(++myErrorCount))
                            break;
                    }
                    sumErrorsLogged(myErrorCount);
                }
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + queryBad);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally
            {
                if (myReader != null)
                    myReader.Close();
            }

            return true;
        }
    }
}
