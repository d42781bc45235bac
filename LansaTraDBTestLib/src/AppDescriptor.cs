using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace LansaTra.DBTestLib {

  /// <summary>
  /// How a descriptor's allow_null attribute is spelled: always/yes/true or never/no/false, in any
  /// case.
  /// </summary>
  public enum AllowNull { Never, Always }

  public static class AllowNullHelpers {
    public static bool parse(string s, out AllowNull allowNull) {
      allowNull = AllowNull.Never;
      switch ((s ?? String.Empty).Trim().ToLowerInvariant()) {
        case "always": case "yes": case "true":
          allowNull = AllowNull.Always;
          return true;
        case "never": case "no": case "false":
          return true;
        default:
          return false;
      }
    }

    /// <summary>
    /// True when blanks are allowed; a missing or unreadable value allows none.
    /// </summary>
    public static bool parse(string s) {
      AllowNull allowNull;
      return parse(s, out allowNull) && allowNull == AllowNull.Always;
    }
  }

  /// <summary>
  /// One application's description: the tables its checks read and the links between them. It is
  /// shipped as an XML file per application (Descriptors/&lt;ID&gt;.xml).
  /// </summary>
  [XmlRoot("application")]
  public class AppDescriptor {
    [XmlAttribute] public string id;
    [XmlElement("table")] public List<TableElement> tables = new List<TableElement>();
  }

  /// <summary>
  /// A table of an application. filter and joins may name the table's own alias as "@"; the
  /// computed forms have it replaced by the alias.
  /// </summary>
  public class TableElement {
    [XmlAttribute] public string name;
    [XmlAttribute] public string alias;
    [XmlAttribute] public string description;
    [XmlAttribute] public string label;
    [XmlAttribute] public string filter;
    [XmlAttribute] public string joins;
    [XmlIgnore] public string computedFilter;
    [XmlIgnore] public string computedJoins;
    [XmlElement("foreign_key")] public List<ForeignKeyElement> foreignKeys;
    [XmlElement("gl_account")] public GLAccountElement[] glAccounts;
    [XmlElement("ic_item")] public ICItemElement[] icItems;
    [XmlElement("ic_itemuom")] public ICItemUOMElement[] icItemUOMs;
    [XmlElement("ic_weightuom")] public ICWeightUOMElement[] icWeightUOMs;
  }

  /// <summary>
  /// A link from the table to the key of table name: each segment is joined to a field of the
  /// table, or compared with a constant value.
  /// </summary>
  public class ForeignKeyElement {
    [XmlAttribute] public string name;
    [XmlAttribute] public string label;
    [XmlAttribute] public string filter;
    [XmlAttribute("allow_null")] public string allowNull;
    [XmlElement("field")] public List<ForeignKeyFieldElement> foreignKeyFields = new List<ForeignKeyFieldElement>();
  }

  public class ForeignKeyFieldElement {
    [XmlAttribute] public string name;
    [XmlAttribute] public string field;
    [XmlAttribute] public string value;
    [XmlAttribute("null_value")] public string nullValue;
  }

  /// <summary>
  /// A G/L account field; formatted is yes, no or mixed.
  /// </summary>
  public class GLAccountElement {
    [XmlAttribute] public string field;
    [XmlAttribute] public string label;
    [XmlAttribute] public string filter;
    [XmlAttribute] public string formatted;
    [XmlAttribute("allow_null")] public string allowNull;
  }

  public class ICItemElement {
    [XmlAttribute] public string field;
    [XmlAttribute] public string label;
    [XmlAttribute] public string filter;
    [XmlAttribute] public string formatted;
    [XmlAttribute("allow_null")] public string allowNull;
  }

  /// <summary>
  /// A unit of measure field; itemno names the field of the table's ic_item that the unit belongs
  /// to.
  /// </summary>
  public class ICItemUOMElement {
    [XmlAttribute] public string itemno;
    [XmlAttribute] public string uom;
    [XmlAttribute] public string label;
    [XmlAttribute] public string filter;
    [XmlAttribute("allow_null")] public string allowNull;
  }

  public class ICWeightUOMElement {
    [XmlAttribute] public string uom;
    [XmlAttribute] public string label;
    [XmlAttribute] public string filter;
    [XmlAttribute("allow_null")] public string allowNull;
  }

}
