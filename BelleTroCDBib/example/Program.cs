/*
 * Runs one clsCDBib method chosen by the first argument, then lists the hit rows stored for its
 * ProgID. ProgID comes from BELLETRO_PROGID or a fixed default. When BELLETRO_CONNECT is unset,
 * the connection is set from its parts and an equivalent connect string is built for the
 * read-back; otherwise both use the given string. Aktiv and Quit print and return 0 without the
 * read-back, and a missing or unknown name returns 2.
 */
using System;
using System.Data.SqlClient;

namespace BelleTro
{
    /// <summary>
    /// Example of the program that calls clsCDBib through COM: it sets ProgID and the connection
    /// (Form2's, or the connect string of BELLETRO_CONNECT), calls the method named on the command
    /// line and prints what the caller then reads from TMP_Artikel_SucheErgebnis.
    /// Usage: Aufrufer.exe SEARCH_ISBN|KNV_Search_ISBN|VLB_Search_ISBN ISBN
    ///        Aufrufer.exe VLB_Check_ArtikelVK Artikelident ISBN
    ///        Aufrufer.exe search_isbn_stapel|Aktiv|Quit
    /// </summary>
    static class Aufrufer
    {
        [STAThread]
        static int Main(string[] args)
        {
            string strProgID = Environment.GetEnvironmentVariable("BELLETRO_PROGID") ?? "071013091241";
            string strConnect = Environment.GetEnvironmentVariable("BELLETRO_CONNECT");
            clsCDBib objCDBib = new clsCDBib();
            objCDBib.ProgID = strProgID;
            if (strConnect == null)
            {
                objCDBib.SetConnection(@"(local)\quavetix", "librasvva", "sa", "<password>", true);
                // Built by hand with integrated security on the same server and database, so the
                // read-back at the end has a connect string to use.
                strConnect = @"Data Source=(local)\quavetix;Initial Catalog=librasvva;Integrated Security=true";
            }
            else
            {
                objCDBib.SetConnectString(strConnect);
            }
            // Arguments after the name are indexed without a length check, so a method given
            // without its ISBN throws IndexOutOfRangeException; no arguments at all select the
            // default case.
            switch (args.Length > 0 ? args[0] : "")
            {
                case "SEARCH_ISBN": objCDBib.SEARCH_ISBN(args[1]); break;
                case "KNV_Search_ISBN": objCDBib.KNV_Search_ISBN(args[1]); break;
                case "VLB_Search_ISBN": objCDBib.VLB_Search_ISBN(args[1]); break;
                case "VLB_Check_ArtikelVK": objCDBib.VLB_Check_ArtikelVK(int.Parse(args[1]), args[2]); break;
                case "search_isbn_stapel": objCDBib.search_isbn_stapel(); break;
                case "Aktiv": Console.WriteLine("Aktiv: " + objCDBib.Aktiv()); return 0;
                case "Quit": objCDBib.Quit(); Console.WriteLine("Quit"); return 0;
                default: Console.Error.WriteLine("Methode fehlt: SEARCH_ISBN, KNV_Search_ISBN, VLB_Search_ISBN, VLB_Check_ArtikelVK, search_isbn_stapel, Aktiv oder Quit"); return 2;
            }
            using (SqlConnection objCon = new SqlConnection(strConnect))
            {
                objCon.Open();
                // The LEFT JOIN keeps hit rows whose Artikelident has no Artikel row; their
                // article columns are DBNull and print as empty text.
                SqlCommand objCommand = new SqlCommand("SELECT E.EAN, E.Artikelident, A.Artikelnummer, A.Bezeichnung, A.Autor, A.VK FROM TMP_Artikel_SucheErgebnis E LEFT JOIN Artikel A ON A.Artikelident = E.Artikelident WHERE E.ProgID = @ProgID", objCon);
                objCommand.Parameters.AddWithValue("@ProgID", strProgID);
                using (SqlDataReader r = objCommand.ExecuteReader())
                {
                    while (r.Read())
                    {
                        // A DBNull or empty Bezeichnung fails the pattern, so Autor is printed
                        // instead.
                        string strText = r["Bezeichnung"] is string b && b != "" ? b : r["Autor"].ToString();
                        Console.WriteLine(r["EAN"] + "\t" + r["Artikelident"] + "\t" + r["Artikelnummer"] + "\t" + strText + "\t" + r["VK"]);
                    }
                }
            }
            return 0;
        }
    }
}
