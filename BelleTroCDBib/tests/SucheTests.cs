/*
 * Tests the wholesaler searches and the lifetime methods of clsCDBib. The search cases run on a
 * fresh database with wholesaler source rows for ProgIDs P1 and P2. TestDatenbank.Verbunden
 * connects as P1, so the P2 row must stay unused. Aktiv_Und_Quit needs no database and checks the
 * forms and the message loop around Quit.
 */
using System;
using System.Windows.Forms;
using BelleTro;
using Xunit;

namespace BelleTro.Tests
{
    [Collection("Datenbank")]
    public class SucheTests
    {
        // Two wholesaler sources, given out of SortID order.
        static void ZweiKNVQuellen(string Datenbank)
        {
            // P1's rows are inserted with SortID 2 first; the P2 row, with supplier 800, is the
            // one no P1 search may use.
            TestDatenbank.Wert(Datenbank, "INSERT INTO Artikel_KNV_Biblio(ProgID,SortID,LieferantNr,VKN,Login,Pwd,CDDB) VALUES('P1',2,700,'12345','u','p','KNV'),('P1',1,600,'12345','u','p','KNV'),('P2',1,800,'1','u','p','KNV')");
        }

        [Fact]
        public void KNV_Search_ISBN_ImportiertUeberBeideQuellen()
        {
            UiThread.Run(() =>
            {
                string db = TestDatenbank.NeuerName();
                ZweiKNVQuellen(db);
                // The hyphenated ISBN is expected back as its 13-digit EAN in the hit row.
                TestDatenbank.Verbunden(db).KNV_Search_ISBN("3-596-29431-2");
                Assert.Equal("9783596294312", TestDatenbank.Wert(db, "SELECT EAN FROM TMP_Artikel_SucheErgebnis WHERE ProgID='P1' AND Artikelident=1"));
                Assert.Equal("A0000001", TestDatenbank.Wert(db, "SELECT Artikelnummer FROM Artikel WHERE Artikelident=1"));
                // This is a first-row value, not a count: the SortID 1 source is expected to be
                // written first.
                Assert.Equal(600, TestDatenbank.Anzahl(db, "SELECT LieferantNr FROM [Artikel Einkauf] WHERE LieferantNr IN (600,700) ORDER BY rowid"));
                Assert.Equal(1, TestDatenbank.Anzahl(db, "SELECT COUNT(*) FROM [Artikel Einkauf] WHERE LieferantNr=700"));
                Assert.Equal(0, TestDatenbank.Anzahl(db, "SELECT COUNT(*) FROM [Artikel Einkauf] WHERE LieferantNr=800"));
                // Two sources found the title, yet only one article is expected.
                Assert.Equal(1, TestDatenbank.Anzahl(db, "SELECT COUNT(*) FROM Artikel"));
            });
        }

        [Fact]
        public void SEARCH_ISBN_FindetBeimGrossisten()
        {
            UiThread.Run(() =>
            {
                string db = TestDatenbank.NeuerName();
                ZweiKNVQuellen(db);
                clsCDBib objCDBib = TestDatenbank.Verbunden(db);
                // The return value is expected to be null although the search finds hits.
                Assert.Null(objCDBib.SEARCH_ISBN("9783150000014"));
                // One hit row from each source, both linked to the imported article.
                Assert.Equal(2, TestDatenbank.Anzahl(db, "SELECT COUNT(*) FROM TMP_Artikel_SucheErgebnis WHERE ProgID='P1' AND Artikelident=1"));
                Assert.Equal(2, TestDatenbank.Anzahl(db, "SELECT COUNT(*) FROM [Artikel Einkauf] WHERE LieferantNr IN (600,700)"));
                // This ISBN is expected to find nothing, and the table keeps the two linked rows
                // of the first search.
                objCDBib.SEARCH_ISBN("9780000000002");
                Assert.Equal(2, TestDatenbank.Anzahl(db, "SELECT COUNT(*) FROM TMP_Artikel_SucheErgebnis"));
            });
        }

        [Fact]
        public void Aktiv_Und_Quit()
        {
            UiThread.Run(() =>
            {
                clsCDBib objCDBib = new clsCDBib();
                // A new clsCDBib is expected to report active and to have opened at least one
                // form.
                Assert.True(objCDBib.Aktiv());
                Assert.NotEmpty(Application.OpenForms);
                objCDBib.Quit();
                Assert.Empty(Application.OpenForms);
                // Quit also ends the running message loop: the next modal loop takes that end and
                // returns at once (the timer only guards against a wait).
                using (Form objDialog = new Form())
                using (Timer objWache = new Timer())
                {
                    objWache.Interval = 3000;
                    objWache.Tick += (s, e) => objDialog.Close();
                    objWache.Start();
                    DateTime datStart = DateTime.Now;
                    objDialog.ShowDialog();
                    // The 2-second bound lies below the timer's 3 seconds, so only an immediate
                    // return passes.
                    Assert.True((DateTime.Now - datStart).TotalSeconds < 2);
                }
            });
        }
    }
}
