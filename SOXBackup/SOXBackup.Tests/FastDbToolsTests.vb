''' <summary>
''' The fast DB tools: a company database dumped and loaded straight through SQL by SignOn53.
''' </summary>
Public Class FastDbToolsTests

    ''' <summary>
    ''' The rows cover what a CSV dump must carry through: a comma and doubled quotes in a company
    ''' name, an apostrophe and a real line feed (vbLf) in a short name, three-place decimals, and a
    ''' two-column key in APOBL.
    ''' </summary>
    Private Shared ReadOnly CompanyTables As String() = {
        "CREATE TABLE CSCOM (ORGID char(6) NOT NULL, CONAME char(60) NOT NULL, HOMECUR char(3) NOT NULL, PRIMARY KEY (ORGID))",
        "CREATE TABLE APVEN (VENDORID char(12) NOT NULL, SHORTNAME char(10) NOT NULL, AMTBALDUET decimal(19,3) NOT NULL, PRIMARY KEY (VENDORID))",
        "CREATE TABLE APOBL (IDVEND char(12) NOT NULL, IDINVC char(22) NOT NULL, AMTDUETC decimal(19,3) NOT NULL, PRIMARY KEY (IDVEND, IDINVC))",
        "INSERT INTO CSCOM VALUES ('SAMLTD', 'Sample, ""Quoted"" Ltd.', 'CAD')",
        "INSERT INTO APVEN VALUES ('1200', 'O''Brien" & vbLf & "Ltd', 150.125)",
        "INSERT INTO APOBL VALUES ('1200', 'IN-1', 100.5)",
        "INSERT INTO APOBL VALUES ('1200', 'IN-2', 49.625)"}

    Private Shared Function Dump(sOrgId As String, sDatabase As String) As String
        ' The folder name comes from the database name, so each database dumps to its own folder;
        ' ADumpOrLoadThatFailsReturnsFalse rebuilds this path to block it in advance.
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "dump_" & sDatabase)
        ' Dumping here uses a plain Tools without signing on.
        Assert.True(New SignOn53(New Tools()).FastDumpCompany(sFolder, FastCredentials(sOrgId, sDatabase)))
        Return sFolder
    End Function

    Private Shared Function SignedOn(tools As Tools) As SignOn53
        Dim session As New SignOn53(tools)
        ' Loading under another ID and checks against Database Setup are done through a session
        ' signed on by this helper; the plain load in the first test uses no sign-on.
        Assert.True(session.SignMeOn("ADMIN", "ADMIN", "SAMLTD", "67A"))
        Return session
    End Function

    <Fact>
    Public Sub ACompanyDumpedLoadsBackUnderItsIdAndRestoredAsAnother()
        Dim sSource As String = NewDatabase("SRC", CompanyTables)
        Dim sFolder As String = Dump("SAMLTD", sSource)
        ' A dump writes <OrgID>.DCT next to a <OrgID> folder that holds one CSV per table.
        Assert.True(File.Exists(Path.Combine(sFolder, "SAMLTD.DCT")))
        Assert.True(File.Exists(Path.Combine(sFolder, "SAMLTD", "APVEN.csv")))

        Dim sSame As String = NewDatabase("SAME")
        Assert.True(New SignOn53(New Tools()).FastLoadCompany(sFolder, FastCredentials("SAMLTD", sSame)))
        For Each sql As String In {"SELECT * FROM CSCOM", "SELECT * FROM APVEN", "SELECT * FROM APOBL ORDER BY IDINVC"}
            ' Each table is compared whole between the source and the reload; APOBL is ordered by
            ' IDINVC because vendor 1200 has two documents.
            Assert.Equal(Rows(sSource, sql), Rows(sSame, sql))
        Next
        ' The expected row shows that the apostrophe and the line feed came back intact and
        ' 150.125 kept its three decimal places.
        Assert.Equal({"1200|O'Brien" & vbLf & "Ltd|150.125"}, Rows(sSame, "SELECT * FROM APVEN"))

        Dim session As SignOn53 = SignedOn(New Tools())
        Dim sOther As String = NewDatabase("OTHER")
        ' Loading the SAMLTD dump as SAMINC rewrites ORGID in CSCOM while the rest of the row,
        ' quotes and comma included, stays the same, and APOBL is copied unchanged.
        Assert.True(session.FastLoadCompany(sFolder, FastCredentials("SAMLTD", sOther, "SAMINC")))
        Assert.Equal({"SAMINC|Sample, ""Quoted"" Ltd.|CAD"}, Rows(sOther, "SELECT * FROM CSCOM"))
        Assert.Equal(Rows(sSource, "SELECT * FROM APOBL ORDER BY IDINVC"), Rows(sOther, "SELECT * FROM APOBL ORDER BY IDINVC"))
        session.SignMeOff()
    End Sub

    <Fact>
    Public Sub ACompanyDumpIsNotRestoredAsASystemDatabaseButAnUntypedDumpIs()
        Dim log As TextBox = Nothing
        Dim session As SignOn53 = SignedOn(LoggingTools(log))
        Dim sCompanyDump As String = Dump("SAMLTD", NewDatabase("COMP", CompanyTables))

        ' A dump that has CSCOM is refused for SAMSYS. A dump built without CSCOM loads into
        ' SAMSYS below, so CSCOM is what makes a dump count as a company.
        Assert.False(session.FastLoadCompany(sCompanyDump, FastCredentials("SAMLTD", NewDatabase("TOSYS"), "SAMSYS")))
        Assert.Contains("Database ID SAMSYS is defined as a System Database", log.Text)

        Dim sUntyped As String = Dump("SAMLTD", NewDatabase("UNTYPED", CompanyTables.Where(Function(s) Not s.Contains("CSCOM")).ToArray()))
        Dim sTarget As String = NewDatabase("TOSYS")
        Assert.True(session.FastLoadCompany(sUntyped, FastCredentials("SAMLTD", sTarget, "SAMSYS")))
        ' Both APOBL rows for vendor 1200 must arrive in the target.
        Assert.Equal(2, Rows(sTarget, "SELECT * FROM APOBL").Count)
        session.SignMeOff()
    End Sub

    <Fact>
    Public Sub ALoadRefusesAMissingDumpAnUnknownIdAndANonSageDatabase()
        Dim log As TextBox = Nothing
        Dim session As SignOn53 = SignedOn(LoggingTools(log))
        Dim sFolder As String = Dump("SAMLTD", NewDatabase("REF", CompanyTables))

        ' All refusals write to the same log TextBox, so each Contains check finds its message
        ' among the earlier ones.
        Assert.False(session.FastLoadCompany(Path.Combine(sFolder, "nowhere"), FastCredentials("SAMLTD", NewDatabase("E1"), "SAMINC")))
        Assert.Contains("SAMLTD.DCT does not exist. SAMLTD not restored.", log.Text)

        ' Moving the table folder leaves SAMLTD.DCT in place but no data for the load to read.
        Directory.Move(Path.Combine(sFolder, "SAMLTD"), Path.Combine(sFolder, "moved"))
        Assert.False(session.FastLoadCompany(sFolder, FastCredentials("SAMLTD", NewDatabase("E2"), "SAMINC")))
        Assert.Contains("does not exist. SAMLTD not restored.", log.Text)

        Assert.False(session.FastLoadCompany(sFolder, FastCredentials("SAMLTD", NewDatabase("E3"), "NOSUCH")))
        Assert.Contains("Database ID NOSUCH does not exist in Sage 300 Database Setup.", log.Text)

        ' The target already holds a table unrelated to Sage 300 and is refused, while the empty
        ' databases from NewDatabase in other tests are accepted.
        Dim sOther As String = NewDatabase("PAYROLL", "CREATE TABLE EMPLOYEES (ID int NOT NULL)")
        Assert.False(session.FastLoadCompany(sFolder, FastCredentials("SAMLTD", sOther)))
        Assert.Contains(sOther & " is not a Sage 300 database.", log.Text)
        session.SignMeOff()
    End Sub

    <Fact>
    Public Sub ADumpOrLoadThatFailsReturnsFalse()
        Dim sDatabase As String = NewDatabase("FAIL", CompanyTables)
        Dim sBlocked As String = Path.Combine(Path.GetTempPath(), "dump_" & sDatabase)
        Directory.CreateDirectory(sBlocked)
        ' A file named SAMLTD occupies the place where the dump creates its data folder; the dump
        ' must report False rather than throw.
        File.WriteAllText(Path.Combine(sBlocked, "SAMLTD"), "a file where the data folder goes")
        Assert.False(New SignOn53(New Tools()).FastDumpCompany(sBlocked, FastCredentials("SAMLTD", sDatabase)))

        Dim sFolder As String = Dump("SAMLTD", NewDatabase("PART", CompanyTables))
        ' With one table's CSV deleted, FastLoadCompany returns False instead of loading the
        ' remaining tables.
        File.Delete(Path.Combine(sFolder, "SAMLTD", "APOBL.csv"))
        Assert.False(New SignOn53(New Tools()).FastLoadCompany(sFolder, FastCredentials("SAMLTD", NewDatabase("TOPART"))))
    End Sub

End Class
