/*
 * Exercises the rules the generic checks share. Each test builds its own database with
 * StandIn.NewDatabase and wraps one TableElement as the only table of application "XX" through
 * Context. It then runs one check class through Run and reads the log back by prefix through
 * Lines. Checks run on one context share its log, so their lines accumulate in run order. The last
 * test covers EnumUtils description lookups on a private enum.
 */
using LansaTra.DBToolsLib;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.SqlClient;
using System.Linq;
using Xunit;

namespace LansaTra.DBTestLib.Tests {

  /// <summary>
  /// The rules the generic checks rest on, each run on a table of its own.
  /// </summary>
  public class CheckRuleTests {

    /// <summary>
    /// Registers the table under app id "XX", the id Run looks up, and reads the data dictionary
    /// from the same connection the check will query.
    /// </summary>
    private static TestContext Context(SqlConnection conn, TableElement table) {
      AppInfo app = new AppInfo { id = "XX", version = "67A" };
      app.appDesc.tables.Add(table);
      TestContext cntxt = new TestContext { conn = conn, dictionary = Datadict.Read(conn) };
      cntxt.activeApps[app.id] = app;
      return cntxt;
    }

    private static T Run<T>(TestContext cntxt) where T : BaseTest, new() {
      T test = new T { cntxt = cntxt, app = cntxt.activeApps["XX"] };
      test.performTests();
      return test;
    }

    /// <summary>
    /// Splits the whole log on '\n' and trims a trailing '\r', so CRLF-written lines still compare
    /// equal, and keeps their order. For example "E: a\r\nW: b" with prefix "E: " gives just "E:
    /// a".
    /// </summary>
    private static string[] Lines(TestContext cntxt, string prefix) {
      return cntxt.log.ToString().Split('\n').Select(l => l.TrimEnd('\r')).Where(l => l.StartsWith(prefix)).ToArray();
    }

    [Fact]
    public void AllowNullIsReadInItsFormsAndExcludesTheNullValue() {
      AllowNull value;
      Assert.True(AllowNullHelpers.parse("Always", out value) && value == AllowNull.Always);
      Assert.True(AllowNullHelpers.parse("yes", out value) && value == AllowNull.Always);
      Assert.True(AllowNullHelpers.parse("NEVER", out value) && value == AllowNull.Never);
      Assert.False(AllowNullHelpers.parse("sometimes", out value));
      Assert.False(AllowNullHelpers.parse(null));

      // Row 1 names an existing group, row 2 a blank group and row 3 the missing group 'Z'.
      SqlConnection conn = StandIn.NewDatabase(
        "CREATE TABLE GRP (G char(6) NOT NULL, PRIMARY KEY (G))",
        "CREATE TABLE CUS (C char(6) NOT NULL, G char(6) NOT NULL, PRIMARY KEY (C))",
        "INSERT INTO GRP VALUES ('A')",
        "INSERT INTO CUS VALUES ('1', 'A')", "INSERT INTO CUS VALUES ('2', ' ')", "INSERT INTO CUS VALUES ('3', 'Z')");
      // With allow_null "always", the blank group of row 2 is accepted, so only row 3 is expected
      // as an error.
      ForeignKeyElement fk = new ForeignKeyElement { name = "GRP", label = "Group", allowNull = "always" };
      fk.foreignKeyFields.Add(new ForeignKeyFieldElement { name = "G", field = "G" });
      TestContext cntxt = Context(conn, new TableElement { name = "CUS", alias = "c", foreignKeys = new List<ForeignKeyElement> { fk } });
      Run<ForeignKeyTest>(cntxt);
      Assert.Equal(new[] { "E: C [3]: Group 'Z' does not exist." }, Lines(cntxt, "E: "));

      fk.allowNull = "sometimes";
      // A new context starts with an empty log. The same table object is reused, so the check
      // reads the changed allowNull.
      cntxt = Context(conn, cntxt.activeApps["XX"].appDesc.tables[0]);
      Run<ForeignKeyTest>(cntxt);
      // An unreadable allow_null is expected to give one warning and no error lines, not even for
      // row 3.
      Assert.Empty(Lines(cntxt, "E: "));
      Assert.Contains("invalid 'allow_null' specification (sometimes)", Lines(cntxt, "W: ").Single());
    }

    [Fact]
    public void GLAccountsMatchTheFormattedOrTheRawIdAsDescribed() {
      SqlConnection conn = StandIn.NewDatabase(
        "CREATE TABLE GLAMF (ACCTID char(45) NOT NULL, ACCTFMTTD char(45) NOT NULL, PRIMARY KEY (ACCTID))",
        "CREATE TABLE DST (K int NOT NULL, A char(45) NOT NULL, PRIMARY KEY (K))",
        "INSERT INTO GLAMF VALUES ('100010', '1000-10')",
        "INSERT INTO DST VALUES (1, '1000-10')", "INSERT INTO DST VALUES (2, '100010')");
      // Four checks of the same field A. "yes" is expected to accept only the ACCTFMTTD form and
      // "no" only the ACCTID form. "mixed" accepts either, and "sometimes" is not a handled value.
      TableElement table = new TableElement { name = "DST", alias = "d", glAccounts = new[] {
        new GLAccountElement { field = "A", formatted = "yes", label = "Yes" },
        new GLAccountElement { field = "A", formatted = "no", label = "No" },
        new GLAccountElement { field = "A", formatted = "mixed", label = "Mixed" },
        new GLAccountElement { field = "A", formatted = "sometimes", label = "Other" } } };
      TestContext cntxt = Context(conn, table);
      GLAccountTest test = Run<GLAccountTest>(cntxt);

      Assert.Equal(new[] { "E: K [2]: Yes '100010' does not exist.", "E: K [1]: No '1000-10' does not exist." }, Lines(cntxt, "E: "));
      Assert.Contains("Unhandled 'formatted' value", Lines(cntxt, "W: ").Single());
      // The unhandled value marks a runtime error, and numErrors counts only the two error lines.
      Assert.True(test.runtimeError);
      Assert.Equal(2, test.numErrors);
    }

    [Fact]
    public void EachCheckLogsNoMoreFaultsThanTheCap() {
      // GRP and GLAMF stay empty, so all three CUS rows fail both checks.
      SqlConnection conn = StandIn.NewDatabase(
        "CREATE TABLE GLAMF (ACCTID char(45) NOT NULL, ACCTFMTTD char(45) NOT NULL, PRIMARY KEY (ACCTID))",
        "CREATE TABLE GRP (G char(6) NOT NULL, PRIMARY KEY (G))",
        "CREATE TABLE CUS (C char(6) NOT NULL, G char(6) NOT NULL, A char(45) NOT NULL, PRIMARY KEY (C))",
        "INSERT INTO CUS VALUES ('1', 'X', 'X')", "INSERT INTO CUS VALUES ('2', 'Y', 'Y')", "INSERT INTO CUS VALUES ('3', 'Z', 'Z')");
      ForeignKeyElement fk = new ForeignKeyElement { name = "GRP", label = "Group" };
      fk.foreignKeyFields.Add(new ForeignKeyFieldElement { name = "G", field = "G" });
      TestContext cntxt = Context(conn, new TableElement { name = "CUS", alias = "c", foreignKeys = new List<ForeignKeyElement> { fk },
        glAccounts = new[] { new GLAccountElement { field = "A", formatted = "no", label = "Account" } } });
      // With a cap of 2, each check stops after two of its three faulty rows. Both log into this
      // one context, giving 2 + 2 = 4 error lines.
      cntxt.maxErrors = 2;

      Assert.Equal(2, Run<ForeignKeyTest>(cntxt).numErrors);
      Assert.Equal(2, Run<GLAccountTest>(cntxt).numErrors);
      Assert.Equal(4, Lines(cntxt, "E: ").Length);
    }

    private enum Colour {
      Green,
      [Description("Bright red")] Red
    }

    [Fact]
    public void EnumDescriptionsMapBothWays() {
      // Red returns its Description text. Green has none, so the given fallback "none" comes back.
      // FromDescription is case-sensitive: "bright red" matches nothing and yields Green, the
      // enum's zero value.
      Assert.Equal("Bright red", EnumUtils<Colour>.GetDescription(Colour.Red));
      Assert.Equal("none", EnumUtils<Colour>.GetDescription(Colour.Green, "none"));
      Assert.Equal(Colour.Red, EnumUtils<Colour>.FromDescription("Bright red"));
      Assert.Equal(Colour.Green, EnumUtils<Colour>.FromDescription("bright red"));
    }
  }

}
