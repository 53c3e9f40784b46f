/*
 * Tests the CD searches of clsCDBib, each on a fresh database that MitQuellen fills with two CD
 * source rows and one wholesaler source row for ProgID P1. Each test body goes through
 * UiThread.Run, which runs it on the shared STA thread and then disposes the forms left open.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using BelleTro;
using Xunit;

namespace BelleTro.Tests
{
    /// <summary>
    /// Sharing this collection name with the other database test classes makes xUnit run them one
    /// after another, not in parallel.
    /// </summary>
    [Collection("Datenbank")]
    public class CDTests
    {
        // Two CD sources, given out of SortID order, and one wholesaler source.
        static string MitQuellen()
        {
            string db = TestDatenbank.NeuerName();
            // Quotes are doubled because the path goes into an SQL string literal.
            string cd = TestDatenbank.CDPfad().Replace("'", "''");
            TestDatenbank.Wert(db, "INSERT INTO Artikel_VLB_Biblio(ProgID,SortID,LieferantNr,CDDB,Login,Pwd,PfadZuCD) VALUES('P1',2,700,'VLB','u','p','" + cd + "'),('P1',1,600,'VLB','u','p','" + cd + "')");
            TestDatenbank.Wert(db, "INSERT INTO Artikel_KNV_Biblio(ProgID,SortID,LieferantNr,VKN,Login,Pwd,CDDB) VALUES('P1',1,500,'12345','u','p','KNV')");
            return db;
        }

        [Fact]
        public void VLB_Search_ISBN_ImportiertUeberBeideQuellen()
        {
            UiThread.Run(() =>
            {
                string db = MitQuellen();
                TestDatenbank.Verbunden(db).VLB_Search_ISBN("3-499-22563-8");
                Assert.Equal("Die Farben der Magie", TestDatenbank.Wert(db, "SELECT Bezeichnung FROM Artikel"));
                // This is a first-row value, not a count: Anzahl returns the first column of the
                // first row. So 600 means the SortID 1 source's purchase row has the lowest rowid,
                // although its source row was inserted second.
                Assert.Equal(600, TestDatenbank.Anzahl(db, "SELECT LieferantNr FROM [Artikel Einkauf] WHERE LieferantNr IN (600,700) ORDER BY rowid"));
                Assert.Equal(2, TestDatenbank.Anzahl(db, "SELECT COUNT(*) FROM TMP_Artikel_SucheErgebnis WHERE ProgID='P1' AND Artikelident=1"));
                // No purchase row is expected for the wholesaler source 500, so the CD search
                // leaves the wholesaler alone.
                Assert.Equal(0, TestDatenbank.Anzahl(db, "SELECT COUNT(*) FROM [Artikel Einkauf] WHERE LieferantNr=500"));
            });
        }

        [Fact]
        public void SEARCH_ISBN_FragtDieCDNurOhneGrossistenTreffer()
        {
            UiThread.Run(() =>
            {
                string db = MitQuellen();
                TestDatenbank.Verbunden(db).SEARCH_ISBN("3257261691");
                Assert.Equal("Das Parfum", TestDatenbank.Wert(db, "SELECT Bezeichnung FROM Artikel"));
                Assert.Equal(2, TestDatenbank.Anzahl(db, "SELECT COUNT(*) FROM SonstPreise"));

                // A second database keeps the two cases apart; for this ISBN a wholesaler purchase
                // row is expected, with no CD rows and no SonstPreise.
                string db2 = MitQuellen();
                TestDatenbank.Verbunden(db2).SEARCH_ISBN("3150000017");
                Assert.Equal(1, TestDatenbank.Anzahl(db2, "SELECT COUNT(*) FROM [Artikel Einkauf] WHERE LieferantNr=500"));
                Assert.Equal(0, TestDatenbank.Anzahl(db2, "SELECT COUNT(*) FROM [Artikel Einkauf] WHERE LieferantNr IN (600,700)"));
                Assert.Equal(0, TestDatenbank.Anzahl(db2, "SELECT COUNT(*) FROM SonstPreise"));
                // The linked row of that hit does not keep the CD from an ISBN the wholesaler lacks.
                TestDatenbank.Verbunden(db2).SEARCH_ISBN("3257261691");
                Assert.Equal(1, TestDatenbank.Anzahl(db2, "SELECT COUNT(*) FROM Artikel WHERE Bezeichnung='Das Parfum'"));
            });
        }

        [Fact]
        public void VLB_Check_ArtikelVK_GleichtVKAb()
        {
            UiThread.Run(() =>
            {
                string db = MitQuellen();
                // Article 4 starts at VK 1.5 and is expected to hold 3.0 afterwards, the price
                // found for that EAN.
                TestDatenbank.Wert(db, "INSERT INTO Artikel(Artikelident,VK) VALUES(4,1.5)");
                TestDatenbank.Verbunden(db).VLB_Check_ArtikelVK(4, "9783150000014");
                Assert.Equal(3.0, Convert.ToDouble(TestDatenbank.Wert(db, "SELECT VK FROM Artikel WHERE Artikelident=4")));
            });
        }

        [Fact]
        public void search_isbn_stapel_SuchtJedeISBNEinmal()
        {
            UiThread.Run(() =>
            {
                string db = MitQuellen();
                // One ISBN is queued twice, yet two articles and two message boxes are expected,
                // so each distinct ISBN is searched once.
                TestDatenbank.Wert(db, "INSERT INTO Artikel_ISBN_Stapel(ISBN) VALUES('3150000017'),('3257261691'),('3150000017')");
                clsCDBib objCDBib = TestDatenbank.Verbunden(db);
                // Clicks OK in the message box that the batch shows for each ISBN.
                int intMeldungen = 0;
                // A Windows Forms Timer raises Tick on this thread, so clicks happen only while
                // search_isbn_stapel pumps messages here.
                Timer objTimer = new Timer();
                objTimer.Interval = 200;
                objTimer.Tick += (s, e) =>
                {
                    // OpenForms is copied to a list first, since a click that closes a form
                    // changes the collection.
                    foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
                    {
                        if (f.GetType().Name.Contains("MessageBox"))
                        {
                            intMeldungen++;
                            f.Controls.OfType<Button>().First().PerformClick();
                        }
                    }
                };
                objTimer.Start();
                objCDBib.search_isbn_stapel();
                // Stopped before the asserts so that no late tick clicks anything.
                objTimer.Stop();
                Assert.Equal(2, TestDatenbank.Anzahl(db, "SELECT COUNT(*) FROM Artikel"));
                // Each of the two ISBNs imported once from each of the two CD sources.
                Assert.Equal(4, TestDatenbank.Anzahl(db, "SELECT COUNT(*) FROM TMP_Artikel_LetztImportierte_verarbeiten"));
                Assert.Equal(2, intMeldungen);
            });
        }
    }
}
