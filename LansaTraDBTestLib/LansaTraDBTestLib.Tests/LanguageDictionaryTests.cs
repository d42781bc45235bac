/*
 * Checks how LanguageDictionary resolves field labels. A table's own label comes first, then a
 * global label listing the field, then the field name itself. The second test checks how
 * SetGlobalLabels moves a label shared across tables into Labels.
 */
using System.Collections.Generic;
using System.Linq;
using Xunit;

namespace LansaTra.DBTestLib.Tests {

  public class LanguageDictionaryTests {

    private static LanguageDictionary Sample() {
      LanguageDictionary dict = new LanguageDictionary();
      dict.Tables.Add(new LanguageTable { Name = "APVEN", Fields = new List<LanguageField> { new LanguageField { Name = "VENDORID", Label = "Vendor Number" }, new LanguageField { Name = "SHORTNAME", Label = "Short Name" } } });
      // "Vendor Number" is used three times: for VENDORID in both tables and for IDVEND in APOBL.
      // "Short Name" is used once.
      dict.Tables.Add(new LanguageTable { Name = "APOBL", Fields = new List<LanguageField> { new LanguageField { Name = "IDVEND", Label = "Vendor Number" }, new LanguageField { Name = "VENDORID", Label = "Vendor Number" } } });
      return dict;
    }

    [Fact]
    public void TableLabelsWinOverGlobalLabelsAndUnknownFieldsKeepTheirName() {
      LanguageDictionary dict = Sample();
      dict.Labels.Add(new LanguageGlobalLabel { Name = "Vendor", Fields = new List<string> { "VENDORID" } });

      Assert.Equal("Vendor Number", dict.GetLabel("APVEN", "VENDORID"));
      Assert.Equal("Vendor", dict.GetLabel("ARCUS", "VENDORID"));
      Assert.Equal("Short Name", dict.GetLabel("APVEN", "SHORTNAME"));
      Assert.Equal("SHORTNAME", dict.GetLabel("APOBL", "SHORTNAME"));
      Assert.False(dict.LabelDefined("APOBL", "SHORTNAME"));
    }

    [Fact]
    public void SetGlobalLabelsPromotesTheWidestLabelAndRemovesItFromTheTables() {
      LanguageDictionary dict = Sample();
      dict.SetGlobalLabels();

      LanguageGlobalLabel vendor = dict.Labels.Single(l => l.Name == "Vendor Number");
      // After promotion, the global label lists IDVEND and VENDORID, and APOBL keeps no table
      // label. A table with no labels of its own, here ARCUS, finds "Vendor Number" for IDVEND.
      Assert.Equal(new[] { "IDVEND", "VENDORID" }, vendor.Fields.OrderBy(f => f));
      Assert.Empty(dict.Tables.Single(t => t.Name == "APOBL").Fields);
      Assert.Equal("Short Name", dict.GetLabel("APVEN", "SHORTNAME"));
      Assert.Equal("Vendor Number", dict.GetLabel("ARCUS", "IDVEND"));
    }
  }

}
