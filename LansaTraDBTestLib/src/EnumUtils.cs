/*
 * Maps enum values to and from the text of their DescriptionAttribute by reflection.
 * GetDescription reads the public field named by the value's ToString and returns its first
 * description, or the fallback when there is none. FromDescription scans every field of T for an
 * exact match.
 */
using System;
using System.ComponentModel;
using System.Reflection;

namespace LansaTra.DBTestLib {
  public class EnumUtils<T> {

    public static string GetDescription(T enumValue, string defDesc) {

      // A value with no matching field name has no FieldInfo, so it gets defDesc. For example, an
      // undefined value 99 gives "99", and combined flags give "A, B".
      FieldInfo fi = enumValue.GetType().GetField(enumValue.ToString());

      if (null != fi) {
        object[] attrs = fi.GetCustomAttributes(typeof(DescriptionAttribute), true);
        if (attrs != null && attrs.Length > 0)
          return ((DescriptionAttribute)attrs[0]).Description;
      }
      return defDesc;
    }

    public static string GetDescription(T enumValue) {
      return EnumUtils<T>.GetDescription(enumValue, string.Empty);
    }

    public static T FromDescription(string description) {
      FieldInfo[] fis = typeof(T).GetFields();
      foreach (FieldInfo fi in fis) {
        object[] attrs = fi.GetCustomAttributes(typeof(DescriptionAttribute), true);
        if (attrs != null && attrs.Length > 0) {
          foreach (object attr in attrs) {
            if (((DescriptionAttribute)attr).Description.Equals(description)) {
              return (T)fi.GetValue(null);
            }
          }
        }
      }
      // When no description matches, the result is default(T), usually the member whose value is
      // 0.
      return default(T);
    }

  }

}
