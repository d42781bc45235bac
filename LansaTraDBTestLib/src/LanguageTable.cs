using System.Collections.Generic;
using System.Xml.Serialization;

namespace LansaTra.DBTestLib {
  /// <summary>
  /// The labels of one table's fields in a LanguageDictionary.
  /// </summary>
  public class LanguageTable {
    public LanguageTable() {
      Fields = new List<LanguageField>();
    }

    [XmlAttribute("name")]
    public string Name { get; set; }

    [XmlElement("field")]
    public List<LanguageField> Fields { get; set; }
  }

  /// <summary>
  /// One field's display label.
  /// </summary>
  public class LanguageField {
    [XmlAttribute("name")]
    public string Name { get; set; }

    [XmlAttribute("label")]
    public string Label { get; set; }
  }

  /// <summary>
  /// A label shared by the named fields of every table; Count is the number of those fields.
  /// </summary>
  public class LanguageGlobalLabel {
    public LanguageGlobalLabel() {
      Fields = new List<string>();
    }

    [XmlAttribute("name")]
    public string Name { get; set; }

    [XmlElement("field")]
    public List<string> Fields { get; set; }

    [XmlIgnore]
    public int Count {
      get { return Fields.Count; }
    }

    public void AddField(string sField) {
      if (!Fields.Contains(sField))
        Fields.Add(sField);
    }
  }

}
