/*
 * Holds field labels loaded from XML: global labels, each naming many fields, and per-table field
 * labels. GetLabel and LabelDefined share a lookup that is built lazily on first use. Its keys are
 * "table.field" for table entries and "*.field" for global ones. Assigning Labels or Tables
 * discards the lookup, but editing the lists in place does not. SetGlobalLabels reorganizes the
 * data: it promotes the most widely shared labels to global labels, removes the table entries they
 * cover, and sorts everything by name.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;

namespace LansaTra.DBTestLib {
  [XmlRoot("dictionary")]
  public class LanguageDictionary {

    #region Constructors
    public LanguageDictionary() {
      Labels = new List<LanguageGlobalLabel>();
      Tables = new List<LanguageTable>();
    }
    #endregion

    #region Properties
    [XmlElement("label")]
    public List<LanguageGlobalLabel> Labels {
      get { return _labels;  }
      set {
        // Dropping the cache forces the next lookup to rebuild from the new list.
        _dTableFieldLabels = null;
        _labels = value;
      }
    }

    [XmlElement("table")]
    public List<LanguageTable> Tables { 
      get { return _tables;  }
      set {
        _dTableFieldLabels = null;
        _tables = value;
      }
    }
    #endregion

    #region Methods
    public string GetLabel(string sTable, string sField) {
      string sTableField;
      if (_dTableFieldLabels == null) {
        // Dictionary.Add throws on a duplicate key. That happens when a field is listed under two
        // global labels, or appears twice in one table.
        _dTableFieldLabels = new Dictionary<string, string>();
        foreach (LanguageGlobalLabel gl in Labels)
          foreach (string f in gl.Fields) {
            sTableField = "*." + f;
            _dTableFieldLabels.Add(sTableField, gl.Name);
          }
        foreach (LanguageTable t in Tables)
          foreach (LanguageField f in t.Fields) {
            sTableField = t.Name + "." + f.Name;
            _dTableFieldLabels.Add(sTableField, f.Label);
          }
      }
      // A table-specific label takes precedence over a global label: a table keeps its own label
      // only where it differs from the global one. A field with no label falls back to its own name.
      sTableField = sTable + "." + sField;
      if (_dTableFieldLabels.ContainsKey(sTableField))
        return _dTableFieldLabels[sTableField];
      sTableField = "*." + sField;
      if (_dTableFieldLabels.ContainsKey(sTableField))
        return _dTableFieldLabels[sTableField];
      return sField;
    }

    /// <summary>
    /// LabelDefined builds the same lookup as GetLabel. The order of checks does not matter because
    /// only presence is reported.
    /// </summary>
    public bool LabelDefined(string sTable, string sField) {
      string sTableField;
      if (_dTableFieldLabels == null) {
        _dTableFieldLabels = new Dictionary<string, string>();
        foreach (LanguageGlobalLabel gl in Labels)
          foreach (string f in gl.Fields) {
            sTableField = "*." + f;
            _dTableFieldLabels.Add(sTableField, gl.Name);
          }
        foreach (LanguageTable t in Tables)
          foreach (LanguageField f in t.Fields) {
            sTableField = t.Name + "." + f.Name;
            _dTableFieldLabels.Add(sTableField, f.Label);
          }
      }
      sTableField = "*." + sField;
      if (_dTableFieldLabels.ContainsKey(sTableField))
        return true;
      sTableField = sTable + "." + sField;
      if (_dTableFieldLabels.ContainsKey(sTableField))
        return true;
      return false;
    }

    public void SetGlobalLabels() {
      List<LanguageGlobalLabel> lglLabels = new List<LanguageGlobalLabel>();
      Dictionary<string, LanguageGlobalLabel> dLabelInstances = new Dictionary<string, LanguageGlobalLabel>();
      List<LanguageGlobalLabel> lglLabelsSortedByCount = new List<LanguageGlobalLabel>();

      // Step one groups every table field by its label text, so each distinct label becomes a
      // candidate global label holding the field names that use it.
      foreach (LanguageTable lt in Tables)
        foreach (LanguageField lf in lt.Fields) {
          LanguageGlobalLabel lgl;
          if (!dLabelInstances.ContainsKey(lf.Label)) {
            lgl = new LanguageGlobalLabel() { Name = lf.Label };
            dLabelInstances.Add(lf.Label, lgl);
          }
          else
            lgl = dLabelInstances[lf.Label];
          lgl.AddField(lf.Name);
        }

      foreach (LanguageGlobalLabel lgl in dLabelInstances.Values)
        lglLabelsSortedByCount.Add(lgl);
      // Candidates with the largest Count are considered first. A candidate is rejected if any of
      // its fields was already claimed. For example, if "Customer" covers CUSTNO and IDCUST and
      // wins, "Cust No." covering CUSTNO is rejected. Each field name ends up under at most one
      // global label.
      lglLabelsSortedByCount = lglLabelsSortedByCount.OrderByDescending(o => o.Count).ToList<LanguageGlobalLabel>();
      // The dictionary is reused as a set of claimed field names; its values stay null.
      dLabelInstances.Clear();

      foreach (LanguageGlobalLabel lgl in lglLabelsSortedByCount) {
        bool forcesExclusion = false;
        foreach (string f in lgl.Fields) {
          if (dLabelInstances.ContainsKey(f)) {
            forcesExclusion = true;
            break;
          }
        }
        if (!forcesExclusion) {
          lglLabels.Add(lgl);
          foreach (string f in lgl.Fields)
            dLabelInstances.Add(f, null);
        }
      }

      lglLabels = lglLabels.OrderBy(o => o.Name).ToList<LanguageGlobalLabel>();
      Tables = Tables.OrderBy(o => o.Name).ToList<LanguageTable>();

      // Walking backwards keeps RemoveAt from shifting indices not yet visited. A table field is
      // removed when its label text equals a chosen global label's name. The names are unique, so
      // each field is removed at most once.
      for (int ltIdx = Tables.Count - 1; ltIdx >= 0; --ltIdx) {
        LanguageTable lt = Tables[ltIdx];
        for (int lfIdx = lt.Fields.Count - 1; lfIdx >= 0; --lfIdx) {
          LanguageField lf = lt.Fields[lfIdx];
          foreach (LanguageGlobalLabel glIterator in lglLabels)
            if (glIterator.Name.Equals(lf.Label))
              lt.Fields.RemoveAt(lfIdx);
        }
      }

      // Assigning through the setters (here and for Tables above) clears the cached lookup.
      Labels = lglLabels;
      foreach (LanguageTable lt in Tables)
        lt.Fields = lt.Fields.OrderBy(o => o.Name).ToList<LanguageField>();
      return;
    }
    #endregion

    #region Member Data
    /// <summary>
    /// The combined lookup for GetLabel and LabelDefined; null means not yet built.
    /// </summary>
    private Dictionary<string, string> _dTableFieldLabels;
    private List<LanguageGlobalLabel> _labels;
    private List<LanguageTable> _tables;
    #endregion

  }

}
