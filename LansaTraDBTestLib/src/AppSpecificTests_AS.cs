/*
 * Checks that records tied to user IDs point at users that still exist. The user list is loaded
 * once into the users dictionary. Each test then reads user IDs from a database table or from the
 * customization directory list and looks each one up. It logs one line per missing user until the
 * error cap stops the loop. Tests share the base class counters, the context connection and the
 * runtimeError flag, and run in the order performTests sets, with the process flow test only for
 * newer versions.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using LansaTra.AccpacAPI;

namespace LansaTra.DBTestLib
{
    [Obfuscation(Exclude = true, ApplyToMembers = true)]
    class AppSpecificTests_AS : BaseTest
    {
        /// <summary>
        /// Keyed by user ID as GetUsers returns it. It starts empty so a lookup before readUsers
        /// finds nothing instead of failing, and readUsers replaces the whole instance.
        /// </summary>
        Dictionary<string, AccpacUser> users = new Dictionary<string, AccpacUser>();

        public AppSpecificTests_AS()
        {
        }

        /// <summary>
        /// Returns false only when the user list cannot be read. Each test method returns true even
        /// after logging errors or a runtime failure, so problems show up through numErrors and
        /// runtimeError rather than through this result.
        /// </summary>
        public override bool performTests()
        {
            bool ret = true;

            // This is a plain assignment, not &=, so the combined result starts from whether the
            // user list could be read. Every later test compares against this dictionary, so when
            // the read fails none of them runs: each would report every assigned user as
            // non-existent.
            ret = readUsers();
            if (!ret) return ret;
            ret &= testUserAuthorizations();
            // This is a string comparison, not a numeric one: a version such as "62A" sorts after
            // "61A" and runs the process flow test, while "60A" skips it.
            if (cntxt.activeApps["AS"].version.CompareTo("61A") >= 0)
            {
                ret &= testProcessFlows();
            }
            ret &= testUICustomizations();
            ret &= testCustomizationDirectories();
            ret &= testSchedules();

            return ret;
        }

        private bool readUsers()
        {
            try
            {
                AccpacUsers usersObj = new AccpacUsers();
                // Any exception here is logged with its full stack text and flags runtimeError,
                // and performTests then stops before any test runs.
                users = usersObj.GetUsers(AccpacPaths.Instance.SharedDataPath);
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + ex.ToString());
                runtimeError = true;
                return false;
            }

            return true;
        }

        private bool testUserAuthorizations()
        {
            // A cancelled run returns before TestProlog, so the skipped test is neither counted
            // nor closed with TestEpilog.
            if (cntxt.cancelled) return true;

            // Start the test
            TestProlog("Checking user authorizations...");
            numTests++;

            // Build the query to find user authorizations
            string query = "select USERID, PROFILEID from CSAUTH where COMPANYID=@orgId group by USERID, PROFILEID order by USERID, PROFILEID";
            // The group by makes each user and profile pair appear once, so three authorization
            // rows for the same pair yield one message. The order by keeps the log sorted by user.
            System.Data.SqlClient.SqlDataReader myReader = null;
            try
            {
                System.Data.SqlClient.SqlCommand myCommand = cntxt.conn.CreateCommand();
                myCommand.CommandText = query;
                // OrgID is passed as a parameter and limits the rows to the current company.
                myCommand.Parameters.AddWithValue("@orgId", cntxt.companyInfo.OrgID);
                myCommand.CommandTimeout = 0; // this is okay, since the user chose to start the testing
                myReader = myCommand.ExecuteReader();
                if (myReader != null)
                {
                    int myErrorCount = 0;
                    String auDesc;
                    while (myReader.Read())
                    {
                        // The dictionary lookup is exact and, under the default comparer,
                        // case-sensitive, so trailing blanks read from the column are removed
                        // first or every padded ID would miss.
                        string userid = TestContext.rdrGetString(myReader, "USERID").TrimEnd();
                        string profileid = TestContext.rdrGetString(myReader, "PROFILEID").TrimEnd();
                        if (!users.ContainsKey(userid))
                        {
                            auDesc = "";
                            auDesc = string.Format("Security profile {0} is assigned to non-existent user {1}.", profileid, userid);
                            cntxt.AppendLine(2, auDesc);
                            // maxErrorsLogged receives the count including this error. Once it
                            // reports the cap reached, the loop ends, and later missing users are
                            // neither logged nor counted.
                            if (maxErrorsLogged(++myErrorCount))
                                break;
                        }
                    }
                    // This test adds its count straight to numErrors, while the others pass theirs
                    // to sumErrorsLogged.
                    numErrors += myErrorCount;
                }
            }
            catch (Exception ex)
            {
                // A query failure logs the SQL text and message, sets runtimeError and falls
                // through to TestEpilog. Errors counted before the failure are not added, because
                // the sum happens inside the try.
                cntxt.AppendLine(2, "ERROR: " + query);
                cntxt.AppendLine(2, "ERROR: " + ex.Message);
                runtimeError = true;
            }
            finally
            {
                // The reader is closed on every path, including after an exception mid-loop. A
                // connection allows one open reader at a time unless multiple active result sets
                // are enabled, and the next test reuses this connection.
                if (myReader != null)
                    myReader.Close();
            }
            TestEpilog();

            return true;
        }

        private bool testProcessFlows()
        {
            if (cntxt.cancelled) return true;

            // Start the test
            TestProlog("Checking process flows...");
            numTests++;

            // Build the query to find process flow records
            string query = "select USERID from CSPFLOW group by USERID order by USERID";
            // No company filter applies here: every user with process flow rows is checked, each
            // once because of the group by.
            System.Data.SqlClient.SqlDataReader myReader = null;
            try
            {
                System.Data.SqlClient.SqlCommand myCommand = cntxt.conn.CreateCommand();
                myCommand.CommandText = query;
                myCommand.CommandTimeout = 0; // this is okay, since the user chose to start the testing
                myReader = myCommand.ExecuteReader();
                if (myReader != null)
                {
                    int myErrorCount = 0;
                    String auDesc;
                    while (myReader.Read())
                    {
                        string userid = TestContext.rdrGetString(myReader, "USERID").TrimEnd();
                        if (!users.ContainsKey(userid))
                        {
                            auDesc = "";
                            auDesc = string.Format("Visual process flows are assigned to non-existent user {0}.", userid);
                            cntxt.AppendLine(2, auDesc);
                            if (maxErrorsLogged(++myErrorCount))
                                break;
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
            TestEpilog();

            return true;
        }

        private bool testUICustomizations()
        {
            if (cntxt.cancelled) return true;

            // Start the test
            TestProlog("Checking UI customizations...");
            numTests++;

            // Build the query to find UI customizations
            string query = "select USERID, PROFILEID from CSUSCST where COMPANYID=@orgId group by USERID, PROFILEID order by USERID, PROFILEID";
            // Like the authorization check, rows are limited to the current company and grouped so
            // each user and profile pair is reported once.
            System.Data.SqlClient.SqlDataReader myReader = null;
            try
            {
                System.Data.SqlClient.SqlCommand myCommand = cntxt.conn.CreateCommand();
                myCommand.CommandText = query;
                myCommand.Parameters.AddWithValue("@orgId", cntxt.companyInfo.OrgID);
                myCommand.CommandTimeout = 0; // this is okay, since the user chose to start the testing
                myReader = myCommand.ExecuteReader();
                if (myReader != null)
                {
                    int myErrorCount = 0;
                    String auDesc;
                    while (myReader.Read())
                    {
                        string userid = TestContext.rdrGetString(myReader, "USERID").TrimEnd();
                        string profileid = TestContext.rdrGetString(myReader, "PROFILEID").TrimEnd();
                        if (!users.ContainsKey(userid))
                        {
                            auDesc = "";
                            auDesc = string.Format("UI customization profile {0} is assigned to non-existent user {1}.", profileid, userid);
                            cntxt.AppendLine(2, auDesc);
                            if (maxErrorsLogged(++myErrorCount))
                                break;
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
            TestEpilog();

            return true;
        }

        private bool testCustomizationDirectories()
        {
            if (cntxt.cancelled) return true;

            // Start the test
            TestProlog("Checking customization directories...");

            // The list comes from the shared data path rather than the database. If loading fails,
            // the method returns before numTests++ and TestEpilog, so this test is not counted.
            Dictionary<string, AccpacCustDir> custDirs = new Dictionary<string, AccpacCustDir>();
            try
            {
                AccpacCustDirs custDirsObj = new AccpacCustDirs();
                custDirs = custDirsObj.GetCustDirs(AccpacPaths.Instance.SharedDataPath);
            }
            catch (Exception ex)
            {
                cntxt.AppendLine(2, "ERROR: " + ex.ToString());
                runtimeError = true;
                return true;
            }

            int myErrorCount = 0;
            String auDesc;
            foreach (AccpacCustDir custDir in custDirs.Values)
            {
                // Entries whose user ID is "*" are skipped. Of the rest, only those whose orgId
                // equals the trimmed current OrgID or is "*" are checked; an entry for user A
                // under another company is ignored.
                if (!custDir.userId.Equals("*"))
                {
                    if (custDir.orgId.Equals(cntxt.companyInfo.OrgID.TrimEnd()) || custDir.orgId.Equals("*"))
                    {
                        if (!users.ContainsKey(custDir.userId))
                        {
                            auDesc = "";
                            auDesc = string.Format("Customization directories are assigned to non-existent user {0}.", custDir.userId);
                            cntxt.AppendLine(2, auDesc);
                            if (maxErrorsLogged(++myErrorCount))
                                break;
                        }
                    }
                }
            }
            sumErrorsLogged(myErrorCount);
            // The test is counted after the loop, unlike the query-based tests, so it is counted
            // only when the directory list loaded.
            numTests++;
            TestEpilog();

            return true;
        }

        private bool testSchedules()
        {
            if (cntxt.cancelled) return true;

            // Start the test
            TestProlog("Checking schedules...");
            numTests++;

            // Build the query to find schedules
            string query = "select SCHEDKEY, USERID from CSSKTB where USERID != '' order by USERID, SCHEDKEY";
            // Blank user IDs are excluded in SQL, and SQL Server ignores trailing spaces when
            // comparing with '', so all-space values drop out too. There is no company filter and
            // no group by, so each schedule key is reported separately.
            System.Data.SqlClient.SqlDataReader myReader = null;
            try
            {
                System.Data.SqlClient.SqlCommand myCommand = cntxt.conn.CreateCommand();
                myCommand.CommandText = query;
                myCommand.CommandTimeout = 0; // this is okay, since the user chose to start the testing
                myReader = myCommand.ExecuteReader();
                if (myReader != null)
                {
                    int myErrorCount = 0;
                    String auDesc;
                    while (myReader.Read())
                    {
                        string schedkey = TestContext.rdrGetString(myReader, "SCHEDKEY").TrimEnd();
                        string userid = TestContext.rdrGetString(myReader, "USERID").TrimEnd();
                        if (!users.ContainsKey(userid))
                        {
                            auDesc = "";
                            auDesc = string.Format("Schedule {0} is assigned to non-existent user {1}.", schedkey, userid);
                            cntxt.AppendLine(2, auDesc);
                            if (maxErrorsLogged(++myErrorCount))
                                break;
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
            TestEpilog();

            return true;
        }

    }
}
