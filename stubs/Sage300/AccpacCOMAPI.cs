// Stand-in for Sage 300 ERP's COM API (AccpacCOMAPI), which needs a Sage 300 installation on
// Windows. Not Sage's code: it holds only the members this program calls, written from those
// calls. Its site (organisations, users, version) is a folder of plain XML files that plays the
// part of Sage's shared data folder; the registry records where it is (see setup-site.sh).
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using LansaTra.DBToolsLib;
using Microsoft.Win32;

namespace AccpacCOMAPI {

  public enum tagOrganizationTypeEnum { TYPE_SYSTEM = 0, TYPE_COMPANY = 1 }

  public enum tagDBLinkTypeEnum { DBLINK_SYSTEM = 1, DBLINK_COMPANY = 2 }

  public enum tagDBLinkFlagsEnum { DBLINK_FLG_READONLY = 1, DBLINK_FLG_READWRITE = 2 }

  public enum tagErrorPriority { ERR_PRI_MESSAGE = 0, ERR_PRI_WARNING = 1, ERR_PRI_SECURITY = 2, ERR_PRI_ERROR = 3, ERR_PRI_INTERNAL = 4, ERR_PRI_OVERFLOW = 5 }

  public class AccpacOrganization {
    public string DatabaseID { get; internal set; }
    public string Description { get; internal set; }
    public tagOrganizationTypeEnum Type { get; internal set; }
    public string SystemID { get; internal set; }
    public string ServerName { get; internal set; }
    public string DatabaseName { get; internal set; }
    public string SignonID { get; internal set; }
    public string Password { get; internal set; }
  }

  public class AccpacOrganizations {
    private readonly List<AccpacOrganization> _orgs;

    internal AccpacOrganizations(List<AccpacOrganization> orgs) {
      _orgs = orgs;
    }

    public int Count {
      get { return _orgs.Count; }
    }

    public object ItemByIndex(int index) {
      return _orgs[index];
    }
  }

  public class AccpacError {
    public string Description;
    public tagErrorPriority Priority;
    public string Source;

    public override string ToString() {
      return Description;
    }
  }

  public class AccpacErrors {
    private readonly List<AccpacError> _errors = new List<AccpacError>();

    public int Count {
      get { return _errors.Count; }
    }

    public AccpacError Item(int index) {
      return _errors[index];
    }

    public void Clear() {
      _errors.Clear();
    }

    public void Get(int index, ref string message, ref tagErrorPriority priority, ref string sender, ref string idTableOrFunc, ref string debugInfo, ref string idError) {
      AccpacError e = _errors[index];
      message = e.Description;
      priority = e.Priority;
      sender = e.Source;
      idTableOrFunc = String.Empty;
      debugInfo = String.Empty;
      idError = String.Empty;
    }

    /// <summary>
    /// Each failure is added to Errors and then thrown as an InvalidOperationException in this
    /// stub, whereas a failing call into Sage 300's real COM library reaches .NET callers as a
    /// COMException through interop.
    /// </summary>
    internal Exception Add(string message) {
      _errors.Add(new AccpacError { Description = message, Priority = tagErrorPriority.ERR_PRI_ERROR, Source = "AccpacSession" });
      return new InvalidOperationException(message);
    }
  }

  public class AccpacDBLink {
    public tagDBLinkTypeEnum LinkType { get; internal set; }
    public AccpacOrganization Organization { get; internal set; }
    public bool IsOpened { get; private set; } = true;

    public void Close() {
      IsOpened = false;
    }
  }

  /// <summary>
  /// A session signed on to one organisation of the site by a user of the site.
  /// </summary>
  public class AccpacSession {
    public const string ConfigurationKey = @"HKEY_LOCAL_MACHINE\SOFTWARE\ACCPAC International, Inc.\ACCPAC\Configuration";

    private string _version;
    private List<AccpacOrganization> _orgs = new List<AccpacOrganization>();

    public AccpacErrors Errors { get; } = new AccpacErrors();
    public bool IsOpened { get; private set; }
    public string CompanyID { get; private set; } = String.Empty;
    public string UserID { get; private set; } = String.Empty;
    public string AppVersion { get { return _version; } }

    public AccpacOrganizations Organizations {
      get { return new AccpacOrganizations(_orgs); }
    }

    public static string SiteFolder {
      get { return (Registry.GetValue(ConfigurationKey, "SharedData", null) as string) ?? String.Empty; }
    }

    public void Init(string objectHandle, string appID, string programName, string appVersion) {
      if (!File.Exists(Path.Combine(SiteFolder, "config.xml")))
        throw Errors.Add("Sage 300 is not installed.");
      _version = appVersion;
    }

    /// <summary>
    /// sessionDate, flags and reserved are ignored in this stub, whereas a real Sage 300 session
    /// takes sessionDate as its session date; the password here is compared as plain text with
    /// users.xml.
    /// </summary>
    public void Open(string userID, string password, string databaseID, DateTime sessionDate, int flags, string reserved) {
      if (_version == null)
        throw Errors.Add("The session is not initialized.");
      XElement user = XElement.Load(Path.Combine(SiteFolder, "users.xml")).Elements("user")
        .FirstOrDefault(u => String.Equals((string)u.Attribute("id"), userID, StringComparison.OrdinalIgnoreCase));
      if (user == null || (string)user.Attribute("password") != password)
        throw Errors.Add("Invalid Sign-on information.");
      _orgs = XElement.Load(Path.Combine(SiteFolder, "orgs.xml")).Elements("organization").Select(o => new AccpacOrganization {
        DatabaseID = (string)o.Attribute("id"),
        Description = (string)o.Attribute("description") ?? String.Empty,
        SystemID = (string)o.Attribute("systemId") ?? String.Empty,
        Type = String.IsNullOrEmpty((string)o.Attribute("systemId")) || (string)o.Attribute("systemId") == (string)o.Attribute("id") ? tagOrganizationTypeEnum.TYPE_SYSTEM : tagOrganizationTypeEnum.TYPE_COMPANY,
        ServerName = (string)o.Attribute("server") ?? String.Empty,
        DatabaseName = (string)o.Attribute("database") ?? String.Empty,
        SignonID = (string)o.Attribute("signonId") ?? String.Empty,
        Password = (string)o.Attribute("password") ?? String.Empty
      }).ToList();
      if (!_orgs.Any(o => String.Equals(o.DatabaseID, databaseID, StringComparison.OrdinalIgnoreCase)))
        throw Errors.Add(String.Format("Database {0} does not exist.", databaseID));
      UserID = ((string)user.Attribute("id")).ToUpperInvariant();
      CompanyID = databaseID.ToUpperInvariant();
      IsOpened = true;
    }

    internal AccpacOrganization Company {
      get { return _orgs.First(o => o.DatabaseID.Equals(CompanyID, StringComparison.OrdinalIgnoreCase)); }
    }

    public AccpacDBLink OpenDBLink(tagDBLinkTypeEnum linkType, tagDBLinkFlagsEnum flags) {
      if (!IsOpened)
        throw Errors.Add("The session is not open.");
      AccpacOrganization org = Company;
      if (linkType == tagDBLinkTypeEnum.DBLINK_SYSTEM)
        org = _orgs.First(o => o.DatabaseID.Equals(String.IsNullOrEmpty(Company.SystemID) ? Company.DatabaseID : Company.SystemID, StringComparison.OrdinalIgnoreCase));
      return new AccpacDBLink { LinkType = linkType, Organization = org };
    }

    public void Close() {
      IsOpened = false;
    }

    private AccpacOrganization Organization(string databaseID) {
      AccpacOrganization org = _orgs.FirstOrDefault(o => o.DatabaseID.Equals(databaseID, StringComparison.OrdinalIgnoreCase));
      if (!IsOpened || org == null)
        throw Errors.Add(String.Format("Database {0} does not exist.", databaseID));
      return org;
    }

    private static SqlConnection Connect(AccpacOrganization org) {
      SqlConnection conn = new SqlConnection(new SqlConnectionStringBuilder {
        DataSource = org.ServerName, UserID = org.SignonID, Password = org.Password, InitialCatalog = org.DatabaseName }.ConnectionString);
      conn.Open();
      return conn;
    }

    /// <summary>
    /// Sage 300's Database Dump of one organisation: its database written to the folder as a
    /// dataset (&lt;folder&gt;/&lt;ID&gt;.DCT and &lt;folder&gt;/&lt;ID&gt;/), the layout Database Load reads.
    /// </summary>
    public void DumpDatabase(string databaseID, string folder) {
      AccpacOrganization org = Organization(databaseID);
      using (SqlConnection conn = Connect(org))
        if (!new Database().Dump(conn, "Database Dump", org.DatabaseName, folder, org.DatabaseID, Dataset.DataFormat.CSV))
          throw Errors.Add(String.Format("Database Dump of {0} to {1} failed.", databaseID, folder));
    }

    /// <summary>
    /// Sage 300's Database Load: the dataset of databaseID in the folder is loaded into the database
    /// of targetID. A company dataset (it holds CSCOM) is not loaded into a system database, nor a
    /// system dataset (CSSEC) into a company.
    /// </summary>
    public void LoadDatabase(string databaseID, string targetID, string folder) {
      AccpacOrganization target = Organization(targetID);
      Dataset dataset = new Dataset(folder, databaseID);
      if (!File.Exists(dataset.DictionaryPath))
        throw Errors.Add(String.Format("Dataset {0} does not exist in {1}.", databaseID, folder));
      if (dataset.getTable("CSCOM") != null && target.Type == tagOrganizationTypeEnum.TYPE_SYSTEM)
        throw Errors.Add(String.Format("{0} is a system database. A company dataset cannot be loaded into it.", targetID));
      if (dataset.getTable("CSCOM") == null && dataset.getTable("CSSEC") != null && target.Type == tagOrganizationTypeEnum.TYPE_COMPANY)
        throw Errors.Add(String.Format("{0} is a company database. A system dataset cannot be loaded into it.", targetID));
      using (SqlConnection conn = Connect(target))
        if (!new Database().Load(conn, "Database Load", target.DatabaseName, folder, databaseID, targetID, 0))
          throw Errors.Add(String.Format("Database Load of {0} into {1} failed.", databaseID, targetID));
    }
  }

}
