using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Microsoft.Win32;

namespace LansaTra.AccpacAPI {

  /// <summary>
  /// Where Sage 300 is installed. Its installer records the shared data folder (the site: the
  /// organisations, users and configuration) under the configuration key in the registry.
  /// </summary>
  public class AccpacPaths {
    public const string ConfigurationKey = @"HKEY_LOCAL_MACHINE\SOFTWARE\ACCPAC International, Inc.\ACCPAC\Configuration";

    private static readonly AccpacPaths _instance = new AccpacPaths();

    public static AccpacPaths Instance {
      get { return _instance; }
    }

    /// <summary>
    /// Read on each use, so a site recorded after start-up is found; empty when none is recorded.
    /// </summary>
    public string SharedDataPath {
      get { return (Registry.GetValue(ConfigurationKey, "SharedData", null) as string) ?? String.Empty; }
    }

    internal XElement ReadSiteFile(string fileName) {
      string path = Path.Combine(SharedDataPath, fileName);
      return File.Exists(path) ? XElement.Load(path) : new XElement("none");
    }
  }

  /// <summary>
  /// Sage 300's version and client details from the site's config.xml.
  /// </summary>
  public class AccpacConfig {
    private static readonly AccpacConfig _instance = new AccpacConfig();

    public static AccpacConfig GetInstance() {
      return _instance;
    }

    private string Attribute(string name) {
      return (string)AccpacPaths.Instance.ReadSiteFile("config.xml").Attribute(name) ?? String.Empty;
    }

    public bool IsInstalled {
      get {
        string path = AccpacPaths.Instance.SharedDataPath;
        return path.Length > 0 && File.Exists(Path.Combine(path, "config.xml"));
      }
    }

    /// <summary>
    /// The installed version as it reads in the given language; the site keeps one version string.
    /// </summary>
    public string GetVersionString(string language) {
      return Attribute("version");
    }

    public string ClientName {
      get { return Attribute("clientName"); }
    }

    public string ClientID {
      get { return Attribute("clientID"); }
    }

    public bool SupportsIncreasedPasswordComplexity {
      get { return Attribute("increasedPasswordComplexity") == "true"; }
    }
  }

  /// <summary>
  /// One organisation of Database Setup. A system database's SystemOrgID is its own ID.
  /// </summary>
  public class AccpacOrg {
    public string OrgID { get; set; }
    public string SystemOrgID { get; set; }
    public string Description { get; set; }
    public string ServerName { get; set; }
    public string DatabaseName { get; set; }
    public string SignonID { get; set; }
  }

  /// <summary>
  /// Reads Database Setup's organisations in ID order. GetGE and GetNext answer 0 with a record,
  /// 8 for a record too incomplete to use (skip it and read on) and 9 at the end.
  /// </summary>
  public class AccpacOrgs {
    public const int OK = 0;
    public const int SKIPPED = 8;
    public const int END = 9;

    private List<XElement> _orgs = new List<XElement>();
    private int _next;

    public void Open() {
      _orgs = AccpacPaths.Instance.ReadSiteFile("orgs.xml").Elements("organization")
        .OrderBy(o => (string)o.Attribute("id") ?? String.Empty, StringComparer.Ordinal).ToList();
      _next = 0;
    }

    public int GetGE(string key, ref AccpacOrg org) {
      _next = _orgs.FindIndex(o => String.CompareOrdinal((string)o.Attribute("id") ?? String.Empty, key) >= 0);
      if (_next < 0)
        _next = _orgs.Count;
      return GetNext(ref org);
    }

    public int GetNext(ref AccpacOrg org) {
      if (_next >= _orgs.Count)
        return END;
      XElement o = _orgs[_next++];
      if (String.IsNullOrEmpty((string)o.Attribute("id")) || String.IsNullOrEmpty((string)o.Attribute("database")))
        return SKIPPED;
      org = new AccpacOrg {
        OrgID = (string)o.Attribute("id"),
        SystemOrgID = (string)o.Attribute("systemId") ?? String.Empty,
        Description = (string)o.Attribute("description") ?? String.Empty,
        ServerName = (string)o.Attribute("server") ?? String.Empty,
        DatabaseName = (string)o.Attribute("database"),
        SignonID = (string)o.Attribute("signonId") ?? String.Empty
      };
      return OK;
    }

    public void Close() {
      _orgs.Clear();
    }
  }

  public class AccpacUser {
    public string UserID { get; set; }
    public string UserName { get; set; }
  }

  /// <summary>
  /// Sage 300's users, read from users.xml in the given shared data folder.
  /// </summary>
  public class AccpacUsers {
    public Dictionary<string, AccpacUser> GetUsers(string sharedDataPath) {
      return XElement.Load(Path.Combine(sharedDataPath, "users.xml")).Elements("user")
        .Select(u => new AccpacUser { UserID = ((string)u.Attribute("id")).TrimEnd(), UserName = (string)u.Attribute("name") })
        .ToDictionary(u => u.UserID);
    }
  }

  /// <summary>
  /// A customization directory assignment: a user ("*" for all) in a company ("*" for all).
  /// </summary>
  public class AccpacCustDir {
    public string userId;
    public string orgId;
    public string directory;
  }

  /// <summary>
  /// The customization directories of custdirs.xml in the shared data folder; none when the file
  /// is absent.
  /// </summary>
  public class AccpacCustDirs {
    public Dictionary<string, AccpacCustDir> GetCustDirs(string sharedDataPath) {
      string path = Path.Combine(sharedDataPath, "custdirs.xml");
      if (!File.Exists(path))
        return new Dictionary<string, AccpacCustDir>();
      return XElement.Load(path).Elements("custdir")
        .Select(c => new AccpacCustDir { userId = (string)c.Attribute("user"), orgId = (string)c.Attribute("org"), directory = (string)c.Attribute("directory") })
        .ToDictionary(c => c.userId + "/" + c.orgId);
    }
  }

}
