using System;
using System.Data.SqlClient;

namespace BelleTro.Tests
{
    /// <summary>
    /// New, empty databases of the SQL Server stand-in that the README test command starts.
    /// </summary>
    static class TestDatenbank
    {
        public static string NeuerName()
        {
            return "cs" + Guid.NewGuid().ToString("N");
        }

        public static string ConnectString(string Datenbank)
        {
            return "Data Source=127.0.0.1;Initial Catalog=" + Datenbank + ";User ID=sa;Password=test";
        }

        public static object Wert(string Datenbank, string Sql)
        {
            using (SqlConnection con = new SqlConnection(ConnectString(Datenbank)))
            {
                con.Open();
                return new SqlCommand(Sql, con).ExecuteScalar();
            }
        }
    }
}
