using System;
using System.Collections.Concurrent;
using System.Linq;
using System.Runtime.ExceptionServices;
using System.Threading;
using System.Windows.Forms;
using System.Data.SqlClient;

namespace BelleTro.Tests
{
    /// <summary>
    /// Runs the tests' calls of clsCDBib and its forms on one thread, as the program runs them on
    /// its UI thread, and closes the forms that a call leaves open there afterwards.
    /// </summary>
    static class UiThread
    {
        static readonly BlockingCollection<Action> objAuftraege = new BlockingCollection<Action>();

        static UiThread()
        {
            Thread objThread = new Thread(() => { foreach (Action a in objAuftraege.GetConsumingEnumerable()) a(); });
            objThread.IsBackground = true;
            objThread.SetApartmentState(ApartmentState.STA);
            objThread.Start();
        }

        public static void Run(Action Aufruf)
        {
            Exception objFehler = null;
            ManualResetEventSlim objFertig = new ManualResetEventSlim();
            objAuftraege.Add(() =>
            {
                try { Aufruf(); }
                catch (Exception ex) { objFehler = ex; }
                finally
                {
                    foreach (Form f in Application.OpenForms.Cast<Form>().ToList()) f.Dispose();
                    objFertig.Set();
                }
            });
            objFertig.Wait();
            if (objFehler != null) ExceptionDispatchInfo.Capture(objFehler).Throw();
        }
    }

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

        /// <summary>
        /// The sample CD of the vlbapi stand-in, found from the test's folder upwards.
        /// </summary>
        public static string CDPfad()
        {
            string strDir = AppDomain.CurrentDomain.BaseDirectory;
            while (!System.IO.Directory.Exists(System.IO.Path.Combine(strDir, "stubs")))
            {
                strDir = System.IO.Path.GetDirectoryName(strDir.TrimEnd('/'));
            }
            return System.IO.Path.Combine(strDir, "stubs", "vlbapi", "cd");
        }

        /// <summary>
        /// A clsCDBib of ProgID P1 on the database, with the program's globals cleared as in a new
        /// process.
        /// </summary>
        public static clsCDBib Verbunden(string Datenbank)
        {
            modProgGlobals.ReleaseGlobals();
            clsCDBib objCDBib = new clsCDBib();
            objCDBib.ProgID = "P1";
            objCDBib.SetConnectString(ConnectString(Datenbank));
            return objCDBib;
        }

        public static int Anzahl(string Datenbank, string Sql)
        {
            return Convert.ToInt32(Wert(Datenbank, Sql));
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
