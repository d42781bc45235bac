// Part of the SQL Server stand-in (see Program.cs): the SQL Server column types of result sets and
// parameters, and how SQLite's values and declared types map to them.
using System.Globalization;
using System.Numerics;
using System.Text;
using System.Text.RegularExpressions;

namespace SqlServerStandIn;

public enum Kind { Int, Bit, Decimal, Float, DateTime, NVarChar, VarBinary }

public class Column {
  public string Name = "";
  public Kind Kind = Kind.NVarChar;
  public int Size = 4;
  public int Precision = 38, Scale = 10;

  static readonly Regex DeclType = new(@"^\s*(\w+)\s*(?:\(\s*(\d+|max)\s*(?:,\s*(\d+)\s*)?\))?", RegexOptions.IgnoreCase);

  /// <summary>
  /// SQL Server's name of a column type as the stand-in declared it in SQLite ("decimal_real(19,3)"
  /// is a decimal kept with REAL affinity), with its length, precision and scale.
  /// </summary>
  public static (string type, int? length, int? precision, int? scale) ParseDeclType(string decl) {
    var m = DeclType.Match(decl ?? "");
    if (!m.Success)
      return ("", null, null, null);
    string type = m.Groups[1].Value.ToLowerInvariant().Replace("_real", "");
    int? a = m.Groups[2].Success ? (m.Groups[2].Value.ToLowerInvariant() == "max" ? -1 : int.Parse(m.Groups[2].Value)) : null;
    int? b = m.Groups[3].Success ? int.Parse(m.Groups[3].Value) : null;
    switch (type) {
      case "decimal": case "numeric":
        return (type, null, a ?? 18, b ?? 0);
      case "money": return (type, null, 19, 4);
      case "int": return (type, null, 10, 0);
      case "smallint": return (type, null, 5, 0);
      case "bigint": return (type, null, 19, 0);
      case "tinyint": return (type, null, 3, 0);
      case "float": return (type, null, 53, null);
      case "real": return (type, null, 24, null);
      case "char": case "varchar": case "binary": case "varbinary": return (type, a ?? 1, null, null);
      case "nchar": case "nvarchar": return (type, a ?? 1, null, null);
      default: return (type, null, null, null);
    }
  }

  /// <summary>
  /// The column type for a declared SQLite column, or null for an expression (no declared type).
  /// </summary>
  public static Column FromDeclType(string name, string decl) {
    if (string.IsNullOrEmpty(decl))
      return null;
    var (type, _, precision, scale) = ParseDeclType(decl);
    switch (type) {
      case "int": return new Column { Name = name, Kind = Kind.Int, Size = 4 };
      case "smallint": return new Column { Name = name, Kind = Kind.Int, Size = 2 };
      case "tinyint": return new Column { Name = name, Kind = Kind.Int, Size = 1 };
      case "bigint": case "integer": return new Column { Name = name, Kind = Kind.Int, Size = 8 };
      case "bit": return new Column { Name = name, Kind = Kind.Bit, Size = 1 };
      // In this stub, money is sent as decimal(19,4), whereas SQL Server sends a money column in
      // its own money type.
      case "decimal": case "numeric": case "money":
        return new Column { Name = name, Kind = Kind.Decimal, Precision = precision.Value, Scale = scale.Value };
      // In this stub, a real column is sent as an 8-byte float, whereas SQL Server sends real as a
      // 4-byte float.
      case "float": case "real": case "double": return new Column { Name = name, Kind = Kind.Float, Size = 8 };
      // In this stub, date, smalldatetime and datetime2 columns all go out as 8-byte datetime, so
      // their time part is rounded to datetime's 1/300 second. SQL Server sends date and datetime2
      // in their own formats.
      case "datetime": case "smalldatetime": case "date": case "datetime2": return new Column { Name = name, Kind = Kind.DateTime, Size = 8 };
      case "binary": case "varbinary": case "image": case "blob": return new Column { Name = name, Kind = Kind.VarBinary };
      // In this stub, any other declared type, such as uniqueidentifier or time, becomes nvarchar.
      // SQL Server, unlike this stub, sends each of these in its own type.
      default: return new Column { Name = name, Kind = Kind.NVarChar };
    }
  }

  /// <summary>
  /// An expression's type from the values it gave: text, then binary, then any real number
  /// (decimal), then whole numbers (int, or bigint when one is too large).
  /// </summary>
  public static Column FromValues(string name, IEnumerable<object> values) {
    var list = values.Where(v => v != null && v is not DBNull).ToList();
    if (list.Count == 0 || list.Any(v => v is string))
      return new Column { Name = name, Kind = Kind.NVarChar };
    if (list.Any(v => v is byte[]))
      return new Column { Name = name, Kind = Kind.VarBinary };
    if (list.Any(v => v is double))
      return new Column { Name = name, Kind = Kind.Decimal, Precision = 38, Scale = 10 };
    bool big = list.Any(v => Convert.ToInt64(v) is > int.MaxValue or < int.MinValue);
    return new Column { Name = name, Kind = Kind.Int, Size = big ? 8 : 4 };
  }

  public void WriteTypeInfo(BinaryWriter w) {
    switch (Kind) {
      case Kind.Int: w.Write((byte)0x26); w.Write((byte)Size); break;
      case Kind.Bit: w.Write((byte)0x68); w.Write((byte)1); break;
      case Kind.Decimal: w.Write((byte)0x6A); w.Write((byte)17); w.Write((byte)Precision); w.Write((byte)Scale); break;
      case Kind.Float: w.Write((byte)0x6D); w.Write((byte)8); break;
      case Kind.DateTime: w.Write((byte)0x6F); w.Write((byte)8); break;
      case Kind.VarBinary: w.Write((byte)0xA5); w.Write((ushort)8000); break;
      default: w.Write((byte)0xE7); w.Write((ushort)8000); w.Write(Tds.Collation); break;
    }
  }

  public void WriteValue(BinaryWriter w, object value) {
    bool isNull = value == null || value is DBNull;
    switch (Kind) {
      case Kind.Int:
        if (isNull) { w.Write((byte)0); break; }
        long l = Convert.ToInt64(value, CultureInfo.InvariantCulture);
        w.Write((byte)Size);
        if (Size == 1) w.Write((byte)l);
        else if (Size == 2) w.Write((short)l);
        else if (Size == 4) w.Write((int)l);
        else w.Write(l);
        break;
      case Kind.Bit:
        if (isNull) { w.Write((byte)0); break; }
        w.Write((byte)1);
        w.Write((byte)(Convert.ToInt64(value, CultureInfo.InvariantCulture) != 0 ? 1 : 0));
        break;
      case Kind.Decimal:
        if (isNull) { w.Write((byte)0); break; }
        decimal d = Math.Round(Convert.ToDecimal(value, CultureInfo.InvariantCulture), Scale, MidpointRounding.AwayFromZero);
        var magnitude = BigInteger.Abs(new BigInteger(d * (decimal)Math.Pow(10, Scale)));
        var bytes = new byte[16];
        magnitude.ToByteArray(isUnsigned: true).CopyTo(bytes, 0);
        w.Write((byte)17);
        w.Write((byte)(d < 0 ? 0 : 1));
        w.Write(bytes);
        break;
      case Kind.Float:
        if (isNull) { w.Write((byte)0); break; }
        w.Write((byte)8);
        w.Write(Convert.ToDouble(value, CultureInfo.InvariantCulture));
        break;
      case Kind.DateTime:
        if (isNull) { w.Write((byte)0); break; }
        DateTime dt = value is DateTime t ? t : DateTime.Parse(Convert.ToString(value, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture);
        var since = dt - new DateTime(1900, 1, 1);
        w.Write((byte)8);
        w.Write((int)Math.Floor(since.TotalDays));
        w.Write((int)Math.Round((since - TimeSpan.FromDays(Math.Floor(since.TotalDays))).TotalMilliseconds * 0.3));
        break;
      case Kind.VarBinary:
        if (isNull) { w.Write((ushort)0xFFFF); break; }
        var blob = value as byte[] ?? Encoding.UTF8.GetBytes(Convert.ToString(value, CultureInfo.InvariantCulture));
        w.Write((ushort)Math.Min(blob.Length, 8000));
        w.Write(blob, 0, Math.Min(blob.Length, 8000));
        break;
      default:
        if (isNull) { w.Write((ushort)0xFFFF); break; }
        string s = value is double dbl ? dbl.ToString("R", CultureInfo.InvariantCulture) : Convert.ToString(value, CultureInfo.InvariantCulture);
        // In this stub, text beyond 4000 characters is cut off here, and binary data beyond 8000
        // bytes is cut off above. SQL Server sends nvarchar(max) and varbinary(max) values whole.
        var text = Encoding.Unicode.GetBytes(s.Length > 4000 ? s.Substring(0, 4000) : s);
        w.Write((ushort)text.Length);
        w.Write(text);
        break;
    }
  }

  /// <summary>
  /// Reads one RPC parameter's TYPE_INFO and value, as a value SQLite can bind.
  /// </summary>
  public static object ReadParameter(BinaryReader r) {
    byte type = r.ReadByte();
    switch (type) {
      case 0x30: return (long)r.ReadByte();
      case 0x32: return (long)r.ReadByte();
      case 0x34: return (long)r.ReadInt16();
      case 0x38: return (long)r.ReadInt32();
      case 0x7F: return r.ReadInt64();
      case 0x3B: return (double)r.ReadSingle();
      case 0x3E: return r.ReadDouble();
      case 0x3D: return ReadDateTime(r, 8);
      case 0x26: case 0x68: case 0x6D: case 0x6F: case 0x6E: case 0x24: {
        r.ReadByte();
        int len = r.ReadByte();
        if (len == 0) return DBNull.Value;
        if (type == 0x6D) return len == 4 ? r.ReadSingle() : r.ReadDouble();
        if (type == 0x6F) return ReadDateTime(r, len);
        if (type == 0x6E) return len == 4 ? r.ReadInt32() / 10000.0 : (((long)r.ReadInt32() << 32) | r.ReadUInt32()) / 10000.0;
        if (type == 0x24) return new Guid(r.ReadBytes(16)).ToString();
        return len switch { 1 => (long)r.ReadByte(), 2 => (long)r.ReadInt16(), 4 => (long)r.ReadInt32(), _ => r.ReadInt64() };
      }
      case 0x6A: case 0x6C: {
        r.ReadByte();
        r.ReadByte();
        int scale = r.ReadByte();
        int len = r.ReadByte();
        if (len == 0) return DBNull.Value;
        bool positive = r.ReadByte() == 1;
        var magnitude = new BigInteger(r.ReadBytes(len - 1), isUnsigned: true);
        double v = (double)((decimal)magnitude / (decimal)Math.Pow(10, scale));
        return positive ? v : -v;
      }
      case 0x28: {
        int len = r.ReadByte();
        if (len == 0) return DBNull.Value;
        var b = r.ReadBytes(3);
        return new DateTime(1, 1, 1).AddDays(b[0] | (b[1] << 8) | (b[2] << 16)).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture);
      }
      case 0x29: case 0x2A: case 0x2B: {
        int scale = r.ReadByte();
        int len = r.ReadByte();
        if (len == 0) return DBNull.Value;
        var b = r.ReadBytes(len);
        int timeLen = scale <= 2 ? 3 : scale <= 4 ? 4 : 5;
        var ticks = new byte[8];
        Array.Copy(b, 0, ticks, 0, Math.Min(timeLen, len));
        var time = TimeSpan.FromTicks((long)(BitConverter.ToUInt64(ticks, 0) * Math.Pow(10, 7 - scale)));
        if (type == 0x29) return time.ToString();
        int days = b[timeLen] | (b[timeLen + 1] << 8) | (b[timeLen + 2] << 16);
        return new DateTime(1, 1, 1).AddDays(days).Add(time).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture);
      }
      case 0xA7: case 0xAF: case 0xE7: case 0xEF: case 0xA5: case 0xAD: {
        int max = r.ReadUInt16();
        bool text = type is 0xA7 or 0xAF or 0xE7 or 0xEF;
        if (text) r.ReadBytes(5);
        byte[] data;
        if (max == 0xFFFF) {
          data = ReadPlp(r);
        }
        else {
          int len = r.ReadUInt16();
          data = len == 0xFFFF ? null : r.ReadBytes(len);
        }
        if (data == null) return DBNull.Value;
        if (!text) return data;
        return type is 0xE7 or 0xEF ? Encoding.Unicode.GetString(data) : Encoding.Latin1.GetString(data);
      }
      default:
        throw new NotSupportedException($"Parameter type 0x{type:X2} is not supported by this server.");
    }
  }

  private static byte[] ReadPlp(BinaryReader r) {
    ulong total = r.ReadUInt64();
    if (total == ulong.MaxValue) return null;
    var ms = new MemoryStream();
    while (true) {
      int chunk = r.ReadInt32();
      if (chunk == 0) break;
      ms.Write(r.ReadBytes(chunk));
    }
    return ms.ToArray();
  }

  private static object ReadDateTime(BinaryReader r, int len) {
    DateTime dt = len == 4
      ? new DateTime(1900, 1, 1).AddDays(r.ReadUInt16()).AddMinutes(r.ReadUInt16())
      : new DateTime(1900, 1, 1).AddDays(r.ReadInt32()).AddMilliseconds(r.ReadInt32() / 0.3);
    return dt.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture);
  }
}
