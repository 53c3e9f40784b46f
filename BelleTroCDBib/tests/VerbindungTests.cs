/*
 * Checks that each way of setting the connection reaches the intended database. Every case hands
 * its connect call to SucheLeertErgebnis, which seeds an unlinked hit row, runs a search and
 * expects the table to be empty afterwards.
 */
using System;
using BelleTro;
using Xunit;

namespace BelleTro.Tests
{
    [Collection("Datenbank")]
    public class VerbindungTests
    {
        // A search clears the ProgID's unlinked rows of TMP_Artikel_SucheErgebnis on the connection
        // that was set, so a row left there shows whether a statement ran.
        static void SucheLeertErgebnis(string Datenbank, Action<clsCDBib> Verbinden)
        {
            // Cleared first so the search starts as in a new process, with no global carried over
            // from an earlier test.
            modProgGlobals.ReleaseGlobals();
            // Artikelident 0 makes the row unlinked, the kind of row a search is expected to
            // clear.
            TestDatenbank.Wert(Datenbank, "INSERT INTO TMP_Artikel_SucheErgebnis(ProgID,EAN,Artikelident) VALUES('P1','x',0)");
            clsCDBib objCDBib = new clsCDBib();
            objCDBib.ProgID = "P1";
            Verbinden(objCDBib);
            objCDBib.KNV_Search_ISBN("9780306406157");
            // Zero rows afterwards show that the search ran on this database.
            Assert.Equal(0, Convert.ToInt32(TestDatenbank.Wert(Datenbank, "SELECT COUNT(*) FROM TMP_Artikel_SucheErgebnis")));
        }

        [Fact]
        public void SetConnection_MitSqlAnmeldung()
        {
            UiThread.Run(() =>
            {
                string db = TestDatenbank.NeuerName();
                SucheLeertErgebnis(db, o => o.SetConnection("127.0.0.1", db, "sa", "geheim", false));
            });
        }

        [Fact]
        public void SetConnection_MitWindowsAnmeldungWieForm2()
        {
            UiThread.Run(() =>
            {
                string db = TestDatenbank.NeuerName();
                SucheLeertErgebnis(db, o => o.SetConnection(@"(local)\quavetix", db, "sa", "<password>", true));
            });
        }

        [Fact]
        public void SetConnectString_NimmtDieVerbindung()
        {
            UiThread.Run(() =>
            {
                string db = TestDatenbank.NeuerName();
                SucheLeertErgebnis(db, o => o.SetConnectString(TestDatenbank.ConnectString(db)));
            });
        }
    }
}
