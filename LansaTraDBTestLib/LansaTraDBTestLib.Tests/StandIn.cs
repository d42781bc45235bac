/*
 * Gives each caller a new SQL Server database of its own. It uses the server and sa password from
 * SOX_SQL_SERVER and SOX_SQL_PASSWORD and fills the database by running the given statements in
 * order.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;

namespace LansaTra.DBTestLib.Tests {

  /// <summary>
  /// The SQL Server stand-in that test.sh starts, named by SOX_SQL_SERVER.
  /// </summary>
  static class StandIn {
    static string ConnectionString(string database) {
      return new SqlConnectionStringBuilder {
        DataSource = Environment.GetEnvironmentVariable("SOX_SQL_SERVER"), UserID = "sa",
        Password = Environment.GetEnvironmentVariable("SOX_SQL_PASSWORD"), InitialCatalog = database }.ConnectionString;
    }

    /// <summary>
    /// A new database of the given statements, opened.
    /// </summary>
    public static SqlConnection NewDatabase(params string[] statements) {
      // "DIC_" plus the first eight hex digits of a new GUID, so each call gets a distinct
      // database name.
      string name = "DIC_" + Guid.NewGuid().ToString("N").Substring(0, 8);
      using (SqlConnection master = new SqlConnection(ConnectionString("master"))) {
        master.Open();
        new SqlCommand("CREATE DATABASE [" + name + "]", master).ExecuteNonQuery();
      }
      SqlConnection conn = new SqlConnection(ConnectionString(name));
      conn.Open();
      // Any failing statement throws out of NewDatabase. On success the connection is returned
      // still open, for the caller to dispose.
      foreach (string sql in statements)
        new SqlCommand(sql, conn).ExecuteNonQuery();
      return conn;
    }
  }

}
