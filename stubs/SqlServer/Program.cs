// Stand-in for Microsoft SQL Server, which cannot run here: a small TDS 7.4 server that hands the
// SQL it receives to SQLite, one SQLite file per database in its data folder. It serves what the
// program and its library send (logins, SQL batches, sp_executesql with parameters, result sets,
// row counts and errors) and carries out for real the few statements and procedures they call
// (see Session.cs). Not Microsoft's code.
//
// Usage: SqlServerStandIn --port 14330 --data DIR [--user sa] [--password PASSWORD] [--instance STANDIN]
// Like SQL Server Browser, it tells clients on UDP 1434 (loopback) which port the instance uses.
using System.Net;
using System.Net.Sockets;
using System.Text;

namespace SqlServerStandIn;

public static class Program {
  public static int Main(string[] args) {
    var options = new Dictionary<string, string> { ["--port"] = "14330", ["--data"] = "data", ["--user"] = "sa", ["--password"] = "sa", ["--instance"] = "STANDIN" };
    for (int i = 0; i + 1 < args.Length; i += 2)
      options[args[i]] = args[i + 1];
    var server = new Server(Path.GetFullPath(options["--data"]), options["--user"], options["--password"]);
    Directory.CreateDirectory(server.DataFolder);
    var listener = new TcpListener(IPAddress.Loopback, int.Parse(options["--port"]));
    listener.Start();
    Console.WriteLine($"SQL Server stand-in listening on 127.0.0.1,{options["--port"]}, data in {server.DataFolder}");
    foreach (IPAddress address in new[] { IPAddress.Loopback, IPAddress.IPv6Loopback })
      new Thread(() => Browser(address, options["--instance"], options["--port"])) { IsBackground = true }.Start();
    while (true) {
      TcpClient client = listener.AcceptTcpClient();
      new Thread(() => new Connection(server, client).Run()) { IsBackground = true }.Start();
    }
  }

  /// <summary>
  /// Answers SSRP requests for this instance (or for all instances) with its TCP port.
  /// </summary>
  private static void Browser(IPAddress address, string instance, string port) {
    UdpClient udp;
    try {
      udp = new UdpClient(new IPEndPoint(address, 1434));
    }
    catch (SocketException ex) {
      Console.WriteLine($"No instance lookups on {address}: {ex.Message}");
      return;
    }
    byte[] answer = Encoding.ASCII.GetBytes($"ServerName;{Dns.GetHostName()};InstanceName;{instance};IsClustered;No;Version;15.0.2000.5;tcp;{port};;");
    byte[] reply = new byte[] { 5, (byte)answer.Length, (byte)(answer.Length >> 8) }.Concat(answer).ToArray();
    while (true) {
      IPEndPoint from = null;
      byte[] request = udp.Receive(ref from);
      string asked = request.Length > 1 ? Encoding.ASCII.GetString(request, 1, request.Length - 1).TrimEnd('\0') : "";
      if (request.Length > 0 && (request[0] is 2 or 3 || (request[0] == 4 && asked.Equals(instance, StringComparison.OrdinalIgnoreCase))))
        udp.Send(reply, reply.Length, from);
    }
  }
}

/// <summary>
/// What all connections share: the data folder and the one login the server accepts.
/// </summary>
public class Server {
  public readonly string DataFolder;
  public readonly string Login;
  public readonly string Password;
  public readonly object Lock = new();

  public Server(string dataFolder, string login, string password) {
    DataFolder = dataFolder;
    Login = login;
    Password = password;
  }

  public string DatabasePath(string name) => Path.Combine(DataFolder, name + ".db");

  public bool DatabaseExists(string name) => name.Equals("master", StringComparison.OrdinalIgnoreCase) || File.Exists(DatabasePath(name));
}

/// <summary>
/// TDS packet types and token codes used here.
/// </summary>
static class Tds {
  public const byte SqlBatch = 1, Rpc = 3, Reply = 4, Attention = 6, Login7 = 16, PreLogin = 18;
  public const byte ColMetadata = 0x81, Row = 0xD1, Done = 0xFD, DoneProc = 0xFE, ReturnStatus = 0x79, Error = 0xAA, Info = 0xAB, LoginAck = 0xAD, EnvChange = 0xE3;
  public const ushort DoneMore = 0x1, DoneError = 0x2, DoneCount = 0x10, DoneAttn = 0x20;
  // Latin1_General, case insensitive: LCID 0x0409 with the comparison flags, sort ID 52.
  public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
}

/// <summary>
/// One client connection: reads messages packet by packet and answers each with one reply.
/// </summary>
class Connection {
  private readonly Server _server;
  private readonly TcpClient _client;
  private readonly NetworkStream _stream;
  private int _packetSize = 4096;
  private Session _session;

  public Connection(Server server, TcpClient client) {
    _server = server;
    _client = client;
    _stream = client.GetStream();
  }

  public void Run() {
    try {
      while (true) {
        var (type, message) = ReadMessage();
        if (message == null)
          break;
        var reply = new TokenWriter();
        switch (type) {
          case Tds.PreLogin:
            SendRaw(PreLoginReply());
            continue;
          case Tds.Login7:
            if (!Login(message, reply)) {
              Send(reply);
              return;
            }
            break;
          case Tds.SqlBatch:
            _session.ExecuteBatch(Encoding.Unicode.GetString(message, SkipHeaders(message), message.Length - SkipHeaders(message)), null, reply);
            break;
          case Tds.Rpc:
            _session.ExecuteRpc(message, SkipHeaders(message), reply);
            break;
          case Tds.Attention:
            reply.Done(Tds.DoneAttn, 0, 0);
            break;
          default:
            reply.Error(50000, 16, $"TDS message type {type} is not supported by this server.");
            reply.Done(Tds.DoneError, 0, 0);
            break;
        }
        Send(reply);
      }
    }
    catch (IOException) {
    }
    catch (SocketException) {
    }
    finally {
      _session?.Dispose();
      _client.Close();
    }
  }

  private static int SkipHeaders(byte[] message) => message.Length >= 4 ? BitConverter.ToInt32(message, 0) : 0;

  private (byte, byte[]) ReadMessage() {
    var body = new MemoryStream();
    byte type = 0;
    var header = new byte[8];
    while (true) {
      if (!ReadExactly(header))
        return (0, null);
      type = header[0];
      int length = (header[2] << 8) | header[3];
      var data = new byte[length - 8];
      if (!ReadExactly(data))
        return (0, null);
      body.Write(data);
      if ((header[1] & 0x01) != 0)
        return (type, body.ToArray());
    }
  }

  private bool ReadExactly(byte[] buffer) {
    int read = 0;
    while (read < buffer.Length) {
      int n = _stream.Read(buffer, read, buffer.Length - read);
      if (n == 0)
        return false;
      read += n;
    }
    return true;
  }

  private void Send(TokenWriter reply) => SendRaw(reply.ToArray());

  private void SendRaw(byte[] data) {
    int max = _packetSize - 8, offset = 0;
    byte id = 1;
    do {
      int n = Math.Min(max, data.Length - offset);
      var packet = new byte[n + 8];
      packet[0] = Tds.Reply;
      packet[1] = (byte)(offset + n >= data.Length ? 1 : 0);
      packet[2] = (byte)((n + 8) >> 8);
      packet[3] = (byte)(n + 8);
      packet[6] = id++;
      Array.Copy(data, offset, packet, 8, n);
      _stream.Write(packet);
      offset += n;
    } while (offset < data.Length);
  }

  /// <summary>
  /// Version 15.0, no encryption (so the login and everything after it go in the clear), no MARS.
  /// </summary>
  private static byte[] PreLoginReply() {
    byte[][] options = { new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, Array.Empty<byte>(), new byte[] { 0 } };
    var ms = new MemoryStream();
    int offset = options.Length * 5 + 1;
    for (int i = 0; i < options.Length; ++i) {
      ms.WriteByte((byte)i);
      ms.WriteByte((byte)(offset >> 8));
      ms.WriteByte((byte)offset);
      ms.WriteByte((byte)(options[i].Length >> 8));
      ms.WriteByte((byte)options[i].Length);
      offset += options[i].Length;
    }
    ms.WriteByte(0xFF);
    foreach (var o in options)
      ms.Write(o);
    return ms.ToArray();
  }

  /// <summary>
  /// Checks LOGIN7's user and password and opens the requested database (master when none).
  /// </summary>
  private bool Login(byte[] login, TokenWriter reply) {
    string Field(int at) {
      int offset = BitConverter.ToUInt16(login, at), length = BitConverter.ToUInt16(login, at + 2);
      return Encoding.Unicode.GetString(login, offset, length * 2);
    }
    int packetSize = BitConverter.ToInt32(login, 8);
    string user = Field(40);
    // The password travels with each byte's nibbles swapped and then XORed with 0xA5.
    int pwOffset = BitConverter.ToUInt16(login, 44), pwLength = BitConverter.ToUInt16(login, 46) * 2;
    var pw = new byte[pwLength];
    for (int i = 0; i < pwLength; ++i) {
      int b = login[pwOffset + i] ^ 0xA5;
      pw[i] = (byte)(((b & 0x0F) << 4) | (b >> 4));
    }
    string password = Encoding.Unicode.GetString(pw);
    string database = Field(68);
    if (database.Length == 0)
      database = "master";
    if (!user.Equals(_server.Login, StringComparison.OrdinalIgnoreCase) || password != _server.Password) {
      reply.Error(18456, 14, $"Login failed for user '{user}'.");
      reply.Done(Tds.DoneError, 0, 0);
      return false;
    }
    if (!_server.DatabaseExists(database)) {
      reply.Error(4060, 11, $"Cannot open database \"{database}\" requested by the login. The login failed.");
      reply.Error(18456, 14, $"Login failed for user '{user}'.");
      reply.Done(Tds.DoneError, 0, 0);
      return false;
    }
    _session = new Session(_server, database);
    reply.EnvChange(1, database, "master");
    reply.EnvChangeCollation();
    reply.EnvChange(2, "us_english", "");
    if (packetSize >= 512 && packetSize <= 32767)
      _packetSize = packetSize;
    reply.EnvChange(4, _packetSize.ToString(), "4096");
    reply.LoginAck("Microsoft SQL Server");
    reply.Done(0, 0, 0);
    return true;
  }
}

/// <summary>
/// Builds the tokens of one reply.
/// </summary>
public class TokenWriter {
  private readonly MemoryStream _ms = new();
  private readonly BinaryWriter _w;

  public TokenWriter() {
    _w = new BinaryWriter(_ms, Encoding.Unicode);
  }

  public byte[] ToArray() => _ms.ToArray();

  public void BVarChar(string s) {
    _w.Write((byte)s.Length);
    _w.Write(Encoding.Unicode.GetBytes(s));
  }

  public void UsVarChar(string s) {
    _w.Write((ushort)s.Length);
    _w.Write(Encoding.Unicode.GetBytes(s));
  }

  public void EnvChange(byte type, string newValue, string oldValue) {
    _w.Write(Tds.EnvChange);
    _w.Write((ushort)(3 + 2 * (newValue.Length + oldValue.Length)));
    _w.Write(type);
    BVarChar(newValue);
    BVarChar(oldValue);
  }

  public void EnvChangeCollation() {
    _w.Write(Tds.EnvChange);
    _w.Write((ushort)(3 + Tds.Collation.Length));
    _w.Write((byte)7);
    _w.Write((byte)Tds.Collation.Length);
    _w.Write(Tds.Collation);
    _w.Write((byte)0);
  }

  public void LoginAck(string program) {
    _w.Write(Tds.LoginAck);
    _w.Write((ushort)(1 + 4 + 1 + 2 * program.Length + 4));
    _w.Write((byte)1);
    _w.Write(new byte[] { 0x74, 0x00, 0x00, 0x04 });
    BVarChar(program);
    _w.Write(new byte[] { 15, 0, 0x07, 0xD0 });
  }

  public void Error(int number, byte severity, string message) => Message(Tds.Error, number, severity, message);

  public void Info(string message) => Message(Tds.Info, 0, 0, message);

  private void Message(byte token, int number, byte severity, string message) {
    const string server = "STANDIN";
    _w.Write(token);
    _w.Write((ushort)(4 + 1 + 1 + 2 + 2 * message.Length + 1 + 2 * server.Length + 1 + 4));
    _w.Write(number);
    _w.Write((byte)1);
    _w.Write(severity);
    UsVarChar(message);
    BVarChar(server);
    BVarChar("");
    _w.Write(1);
  }

  public void Done(ushort status, ushort command, long rowCount, byte token = Tds.Done) {
    _w.Write(token);
    _w.Write(status);
    _w.Write(command);
    _w.Write(rowCount);
  }

  public void ReturnStatus(int value) {
    _w.Write(Tds.ReturnStatus);
    _w.Write(value);
  }

  /// <summary>
  /// A result set: its columns' metadata and then its rows.
  /// </summary>
  public void ResultSet(IReadOnlyList<Column> columns, IEnumerable<object[]> rows) {
    _w.Write(Tds.ColMetadata);
    _w.Write((ushort)columns.Count);
    foreach (var c in columns) {
      _w.Write(0u);
      _w.Write((ushort)0x0001);
      c.WriteTypeInfo(_w);
      BVarChar(c.Name);
    }
    foreach (var row in rows) {
      _w.Write(Tds.Row);
      for (int i = 0; i < columns.Count; ++i)
        columns[i].WriteValue(_w, row[i]);
    }
  }
}
