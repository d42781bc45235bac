/*
 * Runs a fixed series of read-only SQL consistency checks over the PM tables and writes one
 * message for each inconsistent row it finds. performTests calls each check in turn. Each check
 * returns at once if the shared context is cancelled. Otherwise it opens with TestProlog and
 * closes with TestEpilog, and between them passes one query to performTest with a delegate that
 * formats the current reader row at level 2 and returns 1. Every check returns true on every path,
 * so the combined result depends only on the checks being called, not on what they find.
 */
using System;
using System.Data.SqlClient;
using System.Reflection;

namespace LansaTra.DBTestLib {
    [Obfuscation(Exclude = true, ApplyToMembers = true)]
    internal class AppSpecificTests_PM : BaseTest {
        /// <summary>
        /// The checks run in the written order, and their messages reach the context in that order.
        /// Problems found are reported through the context's text, not through the returned flag.
        /// </summary>
        public override bool performTests() {
            bool bTested = true;

            // Uses &= rather than && so that every check is called even if an earlier one returns
            // false. Each check then decides for itself whether to stop because of cancellation.
            bTested &= testOptions();

            bTested &= testCharges();

            bTested &= testCategories();

            bTested &= testEquipment();

            bTested &= testMiscExpenses();

            bTested &= testOverheadExpenses();

            bTested &= testEmployees();

            bTested &= testSubcontractors();

            bTested &= testContracts();

            bTested &= testProjects();

            return bTested;
        }

        /// <summary>
        /// Reports default A/R item and unit-of-measure pairs in PMOPT that have no matching ARITD
        /// row.
        /// </summary>
        private bool testOptions() {
            // A cancelled run returns true before TestProlog, so no heading is written and the AND
            // in performTests is left unchanged. Each later check also stops here while the flag
            // stays set.
            if (cntxt.cancelled) {
                return true;
            }

            TestProlog("Checking Options...");

            // The NOT EXISTS needs one ARITD row that matches both the item and the unit. An
            // existing item paired with an unset unit is reported the same way as a missing item,
            // which is why the message names both.
            string strSql = "select [ARITEM], [ARUOM] from [PMOPT]" +
                                    " where not exists(select * from [ARITD] where [IDITEM]=[ARITEM] and [UNITMEAS]=[ARUOM])";

            performTest(strSql, delegate(SqlDataReader rdr) {
                var arItem = rdr.GetString(rdr.GetOrdinal("ARITEM")).TrimEnd();
                var arUom = rdr.GetString(rdr.GetOrdinal("ARUOM")).TrimEnd();
                cntxt.AppendLine(2, string.Format("Default A/R Item Number {0} does not exist or Default A/R Unit Of Measure {1} is not setup.", arItem, arUom));
                return 1;
            });

            TestEpilog();

            return true;
        }

        /// <summary>
        /// Each detail row in PMCHARGD must repeat its header's A/R item and unit of measure. For
        /// example, a header with UOM EA and a detail row for one currency with UOM HR gives one
        /// line for that code and currency.
        /// </summary>
        private bool testCharges() {
            if (cntxt.cancelled) {
                return true;
            }

            TestProlog("Checking Charges...");

            // Under default SQL null handling, != is not true when either side is NULL, so such
            // rows are not reported. Ordering by code and then currency keeps all lines for one
            // code together.
            string strSql = "select d.[CHARGECODE], d.[CCY]" +
                                    " from [PMCHARG] h join [PMCHARGD] d on d.[CHARGECODE]=h.[CHARGECODE]" +
                                    " where h.[ARITEM]!=d.[ARITEM] or h.[UOM]!=d.[UOM] order by d.[CHARGECODE], d.[CCY]";

            performTest(strSql, delegate(SqlDataReader rdr) {
                var pmCharge = rdr.GetString(rdr.GetOrdinal("CHARGECODE")).TrimEnd();
                var currency = rdr.GetString(rdr.GetOrdinal("CCY")).TrimEnd();
                cntxt.AppendLine(2, string.Format("Charge Code {0}: A/R Item No. or Unit of Measure for currency {1} does not match with header.", pmCharge, currency));
                return 1;
            });

            TestEpilog();

            return true;
        }

        /// <summary>
        /// Same header-versus-detail rule as testCharges, applied to PMCTG and PMCTGD by category
        /// code.
        /// </summary>
        private bool testCategories() {
            if (cntxt.cancelled) {
                return true;
            }

            TestProlog("Checking Categories...");

            string strSql = "select d.[CATEGORY], d.[CCY]" +
                                    " from [PMCTG] h join [PMCTGD] d on d.[CATEGORY]=h.[CATEGORY]" +
                                    " where h.[ARITEM]!=d.[ARITEM] or h.[UOM]!=d.[UOM] order by d.[CATEGORY], d.[CCY]";

            performTest(strSql, delegate(SqlDataReader rdr) {
                var pmCategory = rdr.GetString(rdr.GetOrdinal("CATEGORY")).TrimEnd();
                var currency = rdr.GetString(rdr.GetOrdinal("CCY")).TrimEnd();
                cntxt.AppendLine(2, string.Format("Category Code {0}: A/R Item No. or Unit of Measure for currency {1} does not match with header.", pmCategory, currency));
                return 1;
            });

            TestEpilog();

            return true;
        }

        /// <summary>
        /// Same header-versus-detail rule, applied to PMEQMT and PMEQMTD by equipment code.
        /// </summary>
        private bool testEquipment() {
            if (cntxt.cancelled) {
                return true;
            }

            TestProlog("Checking Equipment...");

            string strSql = "select d.[EQUIPMENT], d.[CCY]" +
                                    " from [PMEQMT] h join [PMEQMTD] d on d.[EQUIPMENT]=h.[EQUIPMENT]" +
                                    " where h.[ARITEM]!=d.[ARITEM] or h.[UOM]!=d.[UOM] order by d.[EQUIPMENT], d.[CCY]";

            performTest(strSql, delegate(SqlDataReader rdr) {
                var pmEquipment = rdr.GetString(rdr.GetOrdinal("EQUIPMENT")).TrimEnd();
                var currency = rdr.GetString(rdr.GetOrdinal("CCY")).TrimEnd();
                cntxt.AppendLine(2, string.Format("Equipment Code {0}: A/R Item No. or Unit of Measure for currency {1} does not match with header.", pmEquipment, currency));
                return 1;
            });

            TestEpilog();

            return true;
        }

        /// <summary>
        /// Same header-versus-detail rule, applied to PMMIEXP and PMMIEXPD by miscellaneous code.
        /// </summary>
        private bool testMiscExpenses() {
            if (cntxt.cancelled) {
                return true;
            }

            TestProlog("Checking Miscellaneous Expenses...");

            string strSql = "select d.[MISCCODE], d.[CCY]" +
                                    " from [PMMIEXP] h join [PMMIEXPD] d on d.[MISCCODE]=h.[MISCCODE]" +
                                    " where h.[ARITEM]!=d.[ARITEM] or h.[UOM]!=d.[UOM] order by d.[MISCCODE], d.[CCY]";

            performTest(strSql, delegate(SqlDataReader rdr) {
                var pmMiscCode = rdr.GetString(rdr.GetOrdinal("MISCCODE")).TrimEnd();
                var currency = rdr.GetString(rdr.GetOrdinal("CCY")).TrimEnd();
                cntxt.AppendLine(2, string.Format("Miscellaneous Code {0}: A/R Item No. or Unit of Measure for currency {1} does not match with header.", pmMiscCode, currency));
                return 1;
            });

            TestEpilog();

            return true;
        }

        /// <summary>
        /// Same header-versus-detail rule, applied to PMOHEXP and PMOHEXPD by overhead code.
        /// </summary>
        private bool testOverheadExpenses() {
            if (cntxt.cancelled) {
                return true;
            }

            TestProlog("Checking Overhead Expenses...");

            string strSql = "select d.[OHCODE], d.[CCY]" +
                                    " from [PMOHEXP] h join [PMOHEXPD] d on d.[OHCODE]=h.[OHCODE]" +
                                    " where h.[ARITEM]!=d.[ARITEM] or h.[UOM]!=d.[UOM] order by d.[OHCODE], d.[CCY]";

            performTest(strSql, delegate(SqlDataReader rdr) {
                var pmOverheadCode = rdr.GetString(rdr.GetOrdinal("OHCODE")).TrimEnd();
                var currency = rdr.GetString(rdr.GetOrdinal("CCY")).TrimEnd();
                cntxt.AppendLine(2, string.Format("Overhead Code {0}: A/R Item No. or Unit of Measure for currency {1} does not match with header.", pmOverheadCode, currency));
                return 1;
            });

            TestEpilog();

            return true;
        }

        /// <summary>
        /// The values are numbered from 1, so UsPayroll is 1, CdnPayroll is 2 and None is 3. The
        /// integer values are placed in the PAYTYPE filter.
        /// </summary>
        private enum PayrollType {
            UsPayroll = 1,
            CdnPayroll,
            None
        }

        /// <summary>
        /// Checks that employee earnings codes exist in the active payroll's CPDTLM or UPDTLM
        /// table. When neither CP nor UP is active, no query runs, but the heading and epilog are
        /// still written.
        /// </summary>
        private bool testEmployees() {
            if (cntxt.cancelled) {
                return true;
            }

            TestProlog("Checking Employees...");

            if (cntxt.isAppActive("CP") || cntxt.isAppActive("UP")) {
                string strSql;

                // CP takes priority. When both apps are active, only staff with PAYTYPE 2 are
                // checked, against CPDTLM, and PAYTYPE 1 staff are not checked at all.
                if (cntxt.isAppActive("CP")) {
                    // Staff with an empty earnings code are excluded, so only codes that are set
                    // but missing from the payroll table are reported.
                    strSql = string.Format("select [STAFFCODE], [NAME], [EARNCODE] from [PMSTAFF]" +
                                   " where [PAYTYPE]={0} and [EARNCODE] != '' and not exists(select * from [CPDTLM] where [EARNDED]=[PMSTAFF].[EARNCODE])",
                                    (int)PayrollType.CdnPayroll);
                } else {
                    // This branch runs only when UP is active and CP is not. It checks PAYTYPE 1
                    // staff against UPDTLM.
                    strSql = string.Format("select [STAFFCODE], [NAME], [EARNCODE] from [PMSTAFF]" +
                                   " where [PAYTYPE]={0} and [EARNCODE] != '' and not exists(select * from [UPDTLM] where [EARNDED]=[PMSTAFF].[EARNCODE])",
                                    (int)PayrollType.UsPayroll);
                }

                performTest(strSql, delegate(SqlDataReader rdr) {
                    var staffCode = rdr.GetString(rdr.GetOrdinal("STAFFCODE")).TrimEnd();
                    var staffName = rdr.GetString(rdr.GetOrdinal("NAME")).TrimEnd();
                    var earnCode = rdr.GetString(rdr.GetOrdinal("EARNCODE")).TrimEnd();
                    cntxt.AppendLine(2, string.Format("Employee {0} - {1}: Earnings Code {2} is not setup in Payroll.", staffCode, staffName, earnCode));
                    return 1;
                });
            }

            TestEpilog();

            return true;
        }

        /// <summary>
        /// Same header-versus-detail rule, applied to PMSUBCN and PMSUBCND by subcontractor code.
        /// </summary>
        private bool testSubcontractors() {
            if (cntxt.cancelled) {
                return true;
            }

            TestProlog("Checking Subcontractors...");

            string strSql = "select d.[SUBCONT], d.[CCY]" +
                                    " from [PMSUBCN] h join [PMSUBCND] d on d.[SUBCONT]=h.[SUBCONT]" +
                                    " where h.[ARITEM]!=d.[ARITEM] or h.[UOM]!=d.[UOM] order by d.[SUBCONT], d.[CCY]";

            performTest(strSql, delegate(SqlDataReader rdr) {
                var subCode = rdr.GetString(rdr.GetOrdinal("SUBCONT")).TrimEnd();
                var currency = rdr.GetString(rdr.GetOrdinal("CCY")).TrimEnd();
                cntxt.AppendLine(2, string.Format("Subcontractor Code {0}: A/R Item No. or Unit of Measure for currency {1} does not match with header.", subCode, currency));
                return 1;
            });

            TestEpilog();

            return true;
        }

        private bool testContracts() {
            if (cntxt.cancelled) {
                return true;
            }

            TestProlog("Checking Contracts...");

            // Check that all contract tax groups exist
            string strSql = "select c.FMTCONTNO, c2.CODETAXGRP from PMCONTS c join PMCONTT c2 on c2.CTUNIQ = c.CTUNIQ where not exists (select * from TXGRP where GROUPID=c2.CODETAXGRP and TTYPE=1)";

            // The join on CTUNIQ yields one row per contract and tax group pair, so a contract
            // with several missing groups produces several lines. A group counts as existing only
            // when its TXGRP row has TTYPE 1.
            performTest(strSql, delegate (SqlDataReader rdr) {
                string fmtContNo = rdr.GetString(rdr.GetOrdinal("FMTCONTNO")).TrimEnd();
                string taxCode = rdr.GetString(rdr.GetOrdinal("CODETAXGRP")).TrimEnd();
                cntxt.AppendLine(2, string.Format("Contract {0}: Tax Group {1} does not exist.", fmtContNo, taxCode));
                return 1;
            });

            TestEpilog();

            return true;
        }

        /// <summary>
        /// Reports projects whose customer differs from their contract's customer when the
        /// contract's PMCONTT row has BONECUST 1.
        /// </summary>
        private bool testProjects() {
            if (cntxt.cancelled) {
                return true;
            }

            TestProlog("Checking Projects...");

            // The two CUSTOMER columns get the aliases CONTCUSTOMER and PROJCUSTOMER because both
            // tables use the same column name and the reader looks columns up by name. Projects
            // under contracts with any other BONECUST value are not checked.
            string strSql = "select c.FMTCONTNO, p.PROJECT, c.CUSTOMER as CONTCUSTOMER, p.CUSTOMER as PROJCUSTOMER " +
                			        "from PMPROJS p join PMCONTS c on c.CTUNIQ = p.CTUNIQ join PMCONTT c2 on c2.CTUNIQ = c.CTUNIQ " +
                			        "where c2.BONECUST = 1 and p.CUSTOMER != c.CUSTOMER";

            performTest(strSql, delegate (SqlDataReader rdr) {
                string fmtContNo = rdr.GetString(rdr.GetOrdinal("FMTCONTNO")).TrimEnd();
                string project = rdr.GetString(rdr.GetOrdinal("PROJECT")).TrimEnd();
                string custContract = rdr.GetString(rdr.GetOrdinal("CONTCUSTOMER")).TrimEnd();
                string custProject = rdr.GetString(rdr.GetOrdinal("PROJCUSTOMER")).TrimEnd();
                // The message names only the contract and project. A contract with several
                // mismatched projects produces one line per project.
                cntxt.AppendLine(2, string.Format("Contract {0} Project {1} has a different customer number than the contract but the contract does not allow multiple customers.", fmtContNo, project));
                return 1;
            });

            TestEpilog();

            return true;
        }
    }
}
