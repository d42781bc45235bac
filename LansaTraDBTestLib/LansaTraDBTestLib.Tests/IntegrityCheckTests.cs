/*
 * Runs the whole suite end to end through TestRunner.Run on a fresh database and checks what the
 * run writes to its log file and to TestResults. PlantedCompany gives AP and AR with four known
 * faults. Against that company, the first test pins the exact error lines, the total and the first
 * and last events. The last test stops the run from the callback. The middle test builds an OE
 * order whose header totals are compared with its detail lines.
 */
using LansaTra.DBToolsLib;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using Xunit;

namespace LansaTra.DBTestLib.Tests {

  public class IntegrityCheckTests {

    /// <summary>
    /// A small company with AP and AR active and one fault of each kind planted: an AP document of
    /// a vendor that does not exist, a distribution code's G/L account that does not exist, and a
    /// vendor and a customer whose balances differ from their documents.
    /// </summary>
    private static SqlConnection PlantedCompany() {
      // CSAPP marks AP and AR at 67A. Vendor 1200 and its document agree. Vendor 1300 has source
      // balance 75 against a document source amount of 50, while the home amounts agree. Document
      // IN-3 names vendor 9999, which is not in APVEN, and distribution RENT names account 6100,
      // which is absent from GLAMF. Customer C1 has source balance 30.5 against a document of 20.
      return StandIn.NewDatabase(
        "CREATE TABLE CSCOM (ORGID char(6) NOT NULL, CONAME char(60) NOT NULL, HOMECUR char(3) NOT NULL, PRIMARY KEY (ORGID))",
        "CREATE TABLE CSCCD (CURID char(3) NOT NULL, DECIMALS smallint NOT NULL, PRIMARY KEY (CURID))",
        "CREATE TABLE CSAPP (SELECTOR char(2) NOT NULL, PGMVER char(3) NOT NULL, PRIMARY KEY (SELECTOR))",
        "CREATE TABLE GLAMF (ACCTID char(45) NOT NULL, ACCTFMTTD char(45) NOT NULL, PRIMARY KEY (ACCTID))",
        "CREATE TABLE APVGR (GROUPID char(6) NOT NULL, PRIMARY KEY (GROUPID))",
        "CREATE TABLE APVEN (VENDORID char(12) NOT NULL, IDGRP char(6) NOT NULL, CURNCODE char(3) NOT NULL, AMTBALDUET decimal(19,3) NOT NULL, AMTBALDUEH decimal(19,3) NOT NULL, PRIMARY KEY (VENDORID))",
        "CREATE TABLE APOBL (IDVEND char(12) NOT NULL, IDINVC char(22) NOT NULL, AMTDUETC decimal(19,3) NOT NULL, AMTDUEHC decimal(19,3) NOT NULL, PRIMARY KEY (IDVEND, IDINVC))",
        "CREATE TABLE APDIST (DISTID char(6) NOT NULL, IDGLACCT char(45) NOT NULL, PRIMARY KEY (DISTID))",
        "CREATE TABLE ARGRO (IDGRP char(6) NOT NULL, PRIMARY KEY (IDGRP))",
        "CREATE TABLE ARCUS (IDCUST char(12) NOT NULL, IDGRP char(6) NOT NULL, IDNATACCT char(12) NOT NULL, AMTBALDUET decimal(19,3) NOT NULL, AMTBALDUEH decimal(19,3) NOT NULL, PRIMARY KEY (IDCUST))",
        "CREATE TABLE AROBL (IDCUST char(12) NOT NULL, IDINVC char(22) NOT NULL, AMTDUETC decimal(19,3) NOT NULL, AMTDUEHC decimal(19,3) NOT NULL, PRIMARY KEY (IDCUST, IDINVC))",
        "INSERT INTO CSCOM VALUES ('SAMLTD', 'Sample Company Ltd.', 'CAD')",
        "INSERT INTO CSCCD VALUES ('CAD', 2)",
        "INSERT INTO CSAPP VALUES ('AP', '67A')",
        "INSERT INTO CSAPP VALUES ('AR', '67A')",
        "INSERT INTO GLAMF VALUES ('1000', '1000')",
        "INSERT INTO APVGR VALUES ('TRADE')",
        "INSERT INTO APVEN VALUES ('1200', 'TRADE', 'CAD', 100.25, 100.25)",
        "INSERT INTO APVEN VALUES ('1300', 'TRADE', 'CAD', 75, 75)",
        "INSERT INTO APOBL VALUES ('1200', 'IN-1', 100.25, 100.25)",
        "INSERT INTO APOBL VALUES ('1300', 'IN-2', 50, 75)",
        "INSERT INTO APOBL VALUES ('9999', 'IN-3', 10, 10)",
        "INSERT INTO APDIST VALUES ('GOODS', '1000')",
        "INSERT INTO APDIST VALUES ('RENT', '6100')",
        "INSERT INTO ARGRO VALUES ('RTL')",
        "INSERT INTO ARCUS VALUES ('C1', 'RTL', ' ', 30.5, 20)",
        "INSERT INTO AROBL VALUES ('C1', 'IN-1', 20, 20)");
    }

    [Fact]
    public void ARunReportsExactlyThePlantedFaults() {
      string logFile = Path.GetTempFileName();
      TestResults results = new TestResults();
      List<TestEventID> events = new List<TestEventID>();
      // The callback records every event id and answers true, so the run is never stopped.
      using (SqlConnection conn = PlantedCompany())
        Assert.True(TestRunner.Run(conn, false, logFile, e => { events.Add(e.eventId); return true; }, results));

      // Only "E: " lines are compared, in the order the run wrote them. Balances show with the
      // column's three decimals and the sums with ten.
      List<string> faults = File.ReadAllLines(logFile).Where(l => l.StartsWith("E: ")).ToList();
      Assert.Equal(new[] {
        "E: Vendor Number [9999], Document Number [IN-3]: Vendor '9999' does not exist.",
        "E: DISTID [RENT]: G/L Account '6100' does not exist.",
        "E: Vendor [1300]: Source balance [75.000] does not match sum of document outstanding source amounts [50.0000000000].",
        "E: Customer [C1]: Source balance [30.500] does not match sum of document outstanding source amounts [20.0000000000]." },
        faults);
      // One total error per planted fault, with tstInit as the first event and tstComplete as the
      // last.
      Assert.Equal(4, results.totalErrors);
      Assert.Equal(TestEventID.tstInit, events.First());
      Assert.Equal(TestEventID.tstComplete, events.Last());
    }

    [Fact]
    public void AQuoteCountsAllItsMiscellaneousChargesInItsTotals() {
      string logFile = Path.GetTempFileName();
      string amounts = "TBASE1 decimal(19,3) NOT NULL, TBASE2 decimal(19,3) NOT NULL, TBASE3 decimal(19,3) NOT NULL, TBASE4 decimal(19,3) NOT NULL, TBASE5 decimal(19,3) NOT NULL";
      using (SqlConnection conn = StandIn.NewDatabase(
        "CREATE TABLE CSAPP (SELECTOR char(2) NOT NULL, PGMVER char(3) NOT NULL, PRIMARY KEY (SELECTOR))",
        "CREATE TABLE OEORDH (ORDUNIQ int NOT NULL, ORDNUMBER char(22) NOT NULL, ORDTOTAL decimal(19,3) NOT NULL, ORDMTOTAL decimal(19,3) NOT NULL, ORDLINES smallint NOT NULL, " + amounts
          + ", TERMTTLDUE decimal(19,3) NOT NULL, DISCAVAIL decimal(19,3) NOT NULL, ORDFISCYR char(4) NOT NULL, COMPLETE smallint NOT NULL, [TYPE] smallint NOT NULL, PRIMARY KEY (ORDUNIQ))",
        "CREATE TABLE OEORDD (ORDUNIQ int NOT NULL, LINENUM int NOT NULL, LINETYPE smallint NOT NULL, COMPLETE smallint NOT NULL, EXTINVMISC decimal(19,3) NOT NULL, " + amounts + ", PRIMARY KEY (ORDUNIQ, LINENUM))",
        "CREATE TABLE OETERMO (ORDUNIQ int NOT NULL, PAYMENT int NOT NULL, DUEAMT decimal(19,3) NOT NULL, DISCAMT decimal(19,3) NOT NULL, PRIMARY KEY (ORDUNIQ, PAYMENT))",
        "INSERT INTO CSAPP VALUES ('OE', '67A')",
        "INSERT INTO OEORDH VALUES (1, 'ORD1', 99, 5, 2, 0, 0, 0, 0, 0, 0, 0, '2026', 1, 4)",
        "INSERT INTO OEORDD VALUES (1, 1, 1, 0, 100, 0, 0, 0, 0, 0)",
        "INSERT INTO OEORDD VALUES (1, 2, 2, 2, 5, 0, 0, 0, 0, 0)"))
        Assert.True(TestRunner.Run(conn, false, logFile, e => true, new TestResults()));

      string log = File.ReadAllText(logFile);
      // The error is a header line naming the order, then a next line of five spaces and the
      // header amount with three decimals.
      Assert.Contains("E: Order Number ORD1 has the following errors:" + Environment.NewLine + "     Total Amount Items 99.000.", log);
      Assert.DoesNotContain("Miscellaneous", log);
    }

    [Fact]
    public void ACallbackAnsweringFalseStopsTheRun() {
      // A path that does not exist yet, unlike GetTempFileName, which creates an empty file.
      string logFile = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".log");
      TestResults results = new TestResults();
      int checks = 0;
      using (SqlConnection conn = PlantedCompany())
        Assert.True(TestRunner.Run(conn, false, logFile, e => e.eventId != TestEventID.tstFieldExample || ++checks < 2, results));
      // Stopping this way still returns true from Run, sets cancelled, and keeps the one error
      // found before the stop.
      Assert.True(results.cancelled);
      Assert.Equal(2, checks);
      Assert.Equal(1, results.totalErrors);
    }
  }

}
