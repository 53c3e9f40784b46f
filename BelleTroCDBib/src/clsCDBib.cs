/*
 * Lets a COM caller search for an ISBN across supplier sources that are configured as rows in the
 * database, with matches kept in TMP_Artikel_SucheErgebnis. The caller first sets ProgID and a
 * connection through SetConnection or SetConnectString. Each search method then opens that one
 * SqlConnection and publishes it in modProgGlobals. It clears unlinked result rows for the ProgID
 * and calls each clsKNVAPI or clsVLBAPI source in SortID order. Finally it links result rows to
 * Artikel by ISBN and closes the connection. The frmMain created in the constructor is told about
 * each pass.
 */
using System;
using System.Runtime;
using System.Runtime.InteropServices;
using System.Data;
using System.Windows.Forms;
using BelleTro;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Data.SqlClient;


namespace BelleTro
{
 /// <summary>
 /// The ids in Guid and ComClass repeat ClassId, InterfaceId and EventsId. They must stay
 /// identical, or registered COM clients no longer match the class and its interface.
 /// </summary>
 [Guid("1ea05b87-b0ad-4d1f-ae4a-019ee2a5970e")]
 [ComClass("1ea05b87-b0ad-4d1f-ae4a-019ee2a5970e", "6c602df9-c038-40af-8636-55cc631695aa", "e9f75a8e-6bd4-41bd-8d7c-95547a3d4f4b")]
 [ClassInterface(ClassInterfaceType.None)]
 public class clsCDBib : clsCDBib._clsCDBib
 {
  /// <summary>
  /// The info form is created once per instance and minimized. Every search method reports to it,
  /// so it has to exist before any search.
  /// </summary>
  public clsCDBib(){
   objInfoForm = new frmMain();
   objInfoForm.Minimize();
  }
  #region "Deklarationsbereich"
  public const string ClassId = "1ea05b87-b0ad-4d1f-ae4a-019ee2a5970e";
  public const string InterfaceId = "6c602df9-c038-40af-8636-55cc631695aa";
  public const string EventsId = "e9f75a8e-6bd4-41bd-8d7c-95547a3d4f4b";

  frmMain objInfoForm;
  frmProzessbar objProzessBar;
  SqlConnection objCon;
  clsVorgaben objVorgaben;
  string strProgID;
  #endregion

  #region "strProgID"
  public string ProgID{
   get {return strProgID; }
   set {strProgID = value; }
  }

  /// <summary>
  /// Turns ProgID into text for a quoted SQL literal. Null becomes an empty string and each single
  /// quote is doubled, so O'B becomes O''B and the quote does not end the literal.
  /// </summary>
  private string SqlProgID(){
   return ProgID == null ? "" : ProgID.Replace("'", "''");
  }
  #endregion
  
  #region "Aktiv"
  /// <summary>
  /// Always returns true, so a COM caller gets true whenever the call reaches the object.
  /// </summary>
  public bool Aktiv(){
   return true;
  }
  #endregion

  #region "Quit"
  public void Quit(){
   // Ends the Windows Forms message loops of the process, which also closes the info form.
   Application.Exit();
  }
  #endregion

  #region "SetConnection"
  /// <summary>
  /// This only builds the connection; nothing is opened until a method runs. Until this or
  /// SetConnectString succeeds, objCon is null and the methods that open it fail.
  /// </summary>
  public void SetConnection(string ServerName, string Datenbank, string User, string Pwd, bool Trusted){
   SqlConnectionStringBuilder objSqlVerbindung = new SqlConnectionStringBuilder();

   objSqlVerbindung.DataSource = ServerName;
   objSqlVerbindung.InitialCatalog = Datenbank;
   if(Trusted){
    objSqlVerbindung.IntegratedSecurity = true;
   }
   else{
    objSqlVerbindung.IntegratedSecurity = false;
    objSqlVerbindung.UserID = User;
    objSqlVerbindung.Password = Pwd;
   }
   try{
    objCon = new SqlConnection(objSqlVerbindung.ConnectionString);
   }
   catch(Exception ex){
    // A failure is only shown in a message box. objCon then keeps its previous value, which is
    // null if no connection was set before.
    Interaction.MsgBox(ex.Message, MsgBoxStyle.OkOnly, null);
   }
  }
  #endregion

  #region "SetConnectString"
  /// <summary>
  /// SqlConnectionStringBuilder parses the string, so a malformed one throws to the caller instead
  /// of being shown in a message box.
  /// </summary>
  public void SetConnectString(string ConString){
   SqlConnectionStringBuilder objSqlVerbindung = new SqlConnectionStringBuilder(ConString);
   objCon = new SqlConnection(objSqlVerbindung.ConnectionString);
  }
  #endregion

  #region "VLB_Check_ArtikelVK"
  /// <summary>
  /// The connection is opened outside the try, so a failure to open reaches the caller rather than
  /// the message box. Sources are tried in SortID order, and the first one whose
  /// CheckArtikelVK_ISBN returns true ends the loop. For example, with sources A, B and C and a hit
  /// at B, C is never opened.
  /// </summary>
  public void VLB_Check_ArtikelVK(int Artikelident, string ISBN){
   objCon.Open();
   modProgGlobals.objActiveConnection = objCon;
   objInfoForm.AddAufrufVLB(1);
   try{
    DataSet objDataSet = modArtikel.OpenRecordset("SELECT * FROM Artikel_VLB_Biblio WHERE ProgID='" + SqlProgID() + "' ORDER BY SortID" , objCon);
    DataRow objRow;
    clsVLBAPI objVLB = new clsVLBAPI();
    objVLB.ProgID = ProgID;
    int i;
    int k = objDataSet.Tables[0].Rows.Count;
    for(i = 0; i < k; i++){
     objRow = objDataSet.Tables[0].Rows[i];
     objVLB.ProgID = ProgID;
     objVLB.LieferantNr = Conversions.ToInteger(objRow["Lieferantnr"]);
     objVLB.CDDB = objRow["CDDB"].ToString();
     objVLB.CDLogin = objRow["login"].ToString();
     objVLB.CDPwd = objRow["Pwd"].ToString();
     objVLB.CDPfad = objRow["PfadZuCD"].ToString();
     objVLB.OpenDatabase();
     if(objVLB.CheckArtikelVK_ISBN(Artikelident, ISBN)){
      // The database is closed here because break skips the CloseDatabase call below.
      objVLB.CloseDatabase();
      break;
     }
     objVLB.CloseDatabase();
    }
   }
   catch(Exception ex){
    Interaction.MsgBox(ex.Message, MsgBoxStyle.OkOnly, null);
   }
   // This runs after success and after a shown error alike, since the catch does not rethrow.
   objCon.Close();
  }
  #endregion
  #region "SEARCH_ISBN"
  /// <summary>
  /// Searches the KNV sources first and falls back to the VLB sources only when none of them
  /// reported a hit. Results stay in the temp table, and the method always returns null.
  /// </summary>
  public object SEARCH_ISBN(string ISBN){
   SqlCommand objCommand = new SqlCommand();
   objCon.Open();
   modProgGlobals.objActiveConnection = objCon;
   // objVorgaben is made once per instance, and GlobalVar is made only if it is still unset. Both
   // are built from the connection that was just opened.
   if(Information.IsNothing(objVorgaben)){
    objVorgaben = new clsVorgaben(objCon);
   }
   if(Information.IsNothing(modProgGlobals.GlobalVar)){
    modProgGlobals.GlobalVar = new System_GlobaleVariablen(objCon);
   }
   objInfoForm.AddAufrufKNV(1);
   bool blnKNVGefunden = false;
   try{
    // Only this ProgID's rows that were never linked to an article are dropped, so linked rows
    // from earlier searches stay.
    objCommand.CommandText = "DELETE FROM TMP_Artikel_SucheErgebnis WHERE TMP_Artikel_SucheErgebnis.ProgID='" + SqlProgID() + "' AND Artikelident=0";
    objCommand.CommandType = CommandType.Text;
    objCommand.Connection = objCon;
    objCommand.ExecuteNonQuery();
    DataSet objDataSet = modArtikel.OpenRecordset("SELECT * FROM Artikel_KNV_Biblio WHERE ProgID='" + SqlProgID() + "' ORDER BY SortID", objCon);
    DataRow objRow;
    clsKNVAPI objKNV = new clsKNVAPI();
    objKNV.ProgID = ProgID;
    int i;
    int k = objDataSet.Tables[0].Rows.Count;
    for(i = 0; i < k; i++){
     objRow = objDataSet.Tables[0].Rows[i];
     // The KNV sources are given their web login fields, as in KNV_Search_ISBN.
     objKNV.Verkehrsnummer = Conversions.ToString(objRow["VKN"]);
     objKNV.LieferantNr = Conversions.ToInteger(objRow["Lieferantnr"]);
     objKNV.WebPwd = Conversions.ToString(objRow["Pwd"]);
     objKNV.WebLogin = Conversions.ToString(objRow["Login"]);
     objKNV.WebDB = Conversions.ToString(objRow["CDDB"]);
     objKNV.OpenDatabase();
     // Every KNV source is queried even after a hit, and a single true sets the flag. With source
     // A returning false and B true, the flag ends true and the VLB pass below is skipped.
     if(objKNV.SearchISBN(ISBN)){
      blnKNVGefunden = true;
     }
     objKNV.CloseDatabase();
    }
   }
   catch(Exception){
   }
   // This runs even when a source threw, because the empty catch discards the error. Rows with
   // Artikelident 0 whose EAN equals an Artikel.ISBN take that article's ident. Rows without a
   // match keep 0 and are removed by the next DELETE for this ProgID.
   objCommand.CommandText = "UPDATE TMP_Artikel_SucheErgebnis SET TMP_Artikel_SucheErgebnis.Artikelident=Artikel.artikelident FROM TMP_Artikel_SucheErgebnis INNER JOIN Artikel ON TMP_Artikel_SucheErgebnis.EAN = Artikel.ISBN WHERE TMP_Artikel_SucheErgebnis.Artikelident=0 AND TMP_Artikel_SucheErgebnis.ProgID='" + SqlProgID() + "'";
   objCommand.Connection = objCon;
   objCommand.ExecuteNonQuery();
   DataSet objGetDataSet;

   // The second pass over the VLB sources runs only when no KNV source found the ISBN; linked rows
   // kept from earlier searches do not count.
   if(!blnKNVGefunden){
    objInfoForm.AddAufrufVLB(1);
    try{
     // Only rows with Artikelident 0 are deleted here. Since no KNV source found the ISBN, this
     // delete normally finds nothing.
     objCommand.CommandText = "DELETE FROM TMP_Artikel_SucheErgebnis WHERE TMP_Artikel_SucheErgebnis.ProgID='" + SqlProgID() + "' AND Artikelident=0";
     objCommand.CommandType = CommandType.Text;
     objCommand.Connection = objCon;
     objCommand.ExecuteNonQuery();
     objGetDataSet = modArtikel.OpenRecordset("SELECT * FROM Artikel_VLB_Biblio WHERE ProgID='" + SqlProgID() + "' ORDER BY SortID", objCon);
     DataRow objRow;
     clsVLBAPI objVLB = new clsVLBAPI();
     objVLB.ProgID = ProgID;
     int i;
     int k = objGetDataSet.Tables[0].Rows.Count;
     for(i = 0; i < k; i++){
      objRow = objGetDataSet.Tables[0].Rows[i];
      objVLB.LieferantNr = Conversions.ToInteger(objRow["Lieferantnr"]);
      objVLB.CDDB = objRow["CDDB"].ToString();
      objVLB.CDLogin = objRow["login"].ToString();
      objVLB.CDPwd = objRow["Pwd"].ToString();
      objVLB.CDPfad = objRow["PfadZuCD"].ToString();
      objVLB.OpenDatabase();
      // The result is ignored here, so every VLB source is searched.
      objVLB.SearchISBN(ISBN);
      objVLB.CloseDatabase();
     }
    }
    catch(Exception){
    }
    objCommand.CommandText = "UPDATE TMP_Artikel_SucheErgebnis SET TMP_Artikel_SucheErgebnis.Artikelident=Artikel.artikelident FROM TMP_Artikel_SucheErgebnis INNER JOIN Artikel ON TMP_Artikel_SucheErgebnis.EAN = Artikel.ISBN WHERE TMP_Artikel_SucheErgebnis.Artikelident=0 AND TMP_Artikel_SucheErgebnis.ProgID='" + SqlProgID() + "'";
    objCommand.Connection = objCon;
    objCommand.ExecuteNonQuery();
   }
   objCon.Close();
   return null;
  }
  #endregion
  #region "VLB_Search_ISBN"
  /// <summary>
  /// Works like the VLB fallback of SEARCH_ISBN but runs unconditionally: it clears unlinked rows,
  /// queries every VLB source, links the results by ISBN and returns null.
  /// </summary>
  public object VLB_Search_ISBN(string ISBN){
   SqlCommand objCommand = new SqlCommand();
   objCon.Open();
   modProgGlobals.objActiveConnection = objCon;
   if(Information.IsNothing(objVorgaben)){
    objVorgaben = new clsVorgaben(objCon);
   }
   if(Information.IsNothing(modProgGlobals.GlobalVar)){
    modProgGlobals.GlobalVar = new System_GlobaleVariablen(objCon);
   }
   objInfoForm.AddAufrufVLB(1);
   try{
    objCommand.CommandText = "DELETE FROM TMP_Artikel_SucheErgebnis WHERE TMP_Artikel_SucheErgebnis.ProgID='" + SqlProgID() + "' AND Artikelident=0";
    objCommand.CommandType = CommandType.Text;
    objCommand.Connection = objCon;
    objCommand.ExecuteNonQuery();
    DataSet objDataSet = modArtikel.OpenRecordset("SELECT * FROM Artikel_VLB_Biblio WHERE ProgID='" + SqlProgID() + "' ORDER BY SortID", objCon);
    DataRow objRow;
    clsVLBAPI objVLB = new clsVLBAPI();
    objVLB.ProgID = ProgID;
    int i;
    int k = objDataSet.Tables[0].Rows.Count;
    for(i=0; i< k;i++){
     objRow = objDataSet.Tables[0].Rows[i];
     objVLB.LieferantNr = Conversions.ToInteger(objRow["Lieferantnr"]);
     objVLB.CDDB = objRow["CDDB"].ToString();
     objVLB.CDLogin = objRow["login"].ToString();
     objVLB.CDPwd = objRow["Pwd"].ToString();
     objVLB.CDPfad = objRow["PfadZuCD"].ToString();
     objVLB.OpenDatabase();
     objVLB.SearchISBN(ISBN);
     objVLB.CloseDatabase();
    }
   }
   catch(Exception){
   }
   objCommand.CommandText = "UPDATE TMP_Artikel_SucheErgebnis SET TMP_Artikel_SucheErgebnis.Artikelident=Artikel.artikelident FROM TMP_Artikel_SucheErgebnis INNER JOIN Artikel ON TMP_Artikel_SucheErgebnis.EAN = Artikel.ISBN WHERE TMP_Artikel_SucheErgebnis.Artikelident=0 AND TMP_Artikel_SucheErgebnis.ProgID='" + SqlProgID() + "'";
   objCommand.Connection = objCon;
   objCommand.ExecuteNonQuery();
   objCon.Close();
   return null;
  }
  #endregion
  #region "KNV_Search_ISBN"
  /// <summary>
  /// The KNV counterpart of VLB_Search_ISBN, setting the KNV login fields for each source. It has
  /// no VLB fallback and also returns null.
  /// </summary>
  public object KNV_Search_ISBN(string ISBN){
   SqlCommand objCommand = new SqlCommand();
   objCon.Open();
   modProgGlobals.objActiveConnection = objCon;
   if(Information.IsNothing(objVorgaben)){
    objVorgaben = new clsVorgaben(objCon);
   }
   if(Information.IsNothing(modProgGlobals.GlobalVar)){
    modProgGlobals.GlobalVar = new System_GlobaleVariablen(objCon);
   }
   objInfoForm.AddAufrufKNV(1);
   try{
    objCommand.CommandText = "DELETE FROM TMP_Artikel_SucheErgebnis WHERE TMP_Artikel_SucheErgebnis.ProgID='" + SqlProgID() + "' AND Artikelident=0";
    objCommand.CommandType = CommandType.Text;
    objCommand.Connection = objCon;
    objCommand.ExecuteNonQuery();
    DataSet objDataSet = modArtikel.OpenRecordset("SELECT * FROM Artikel_KNV_Biblio WHERE ProgID='" + SqlProgID() + "' ORDER BY SortID", objCon);
    DataRow objRow;
    clsKNVAPI objKNV = new clsKNVAPI();
    objKNV.ProgID = ProgID;
    int i;
    int k = objDataSet.Tables[0].Rows.Count;
    for(i=0; i< k;i++){
     objRow = objDataSet.Tables[0].Rows[i];
     objKNV.Verkehrsnummer = Conversions.ToString(objRow["VKN"]);
     objKNV.LieferantNr = Conversions.ToInteger(objRow["Lieferantnr"]);
     objKNV.WebPwd = Conversions.ToString(objRow["Pwd"]);
     objKNV.WebLogin = Conversions.ToString(objRow["Login"]);
     objKNV.WebDB = Conversions.ToString(objRow["CDDB"]);
     objKNV.OpenDatabase();
     objKNV.SearchISBN(ISBN);
     objKNV.CloseDatabase();
    }
   }
   catch(Exception){
   }
   objCommand.CommandText = "UPDATE TMP_Artikel_SucheErgebnis SET TMP_Artikel_SucheErgebnis.Artikelident=Artikel.artikelident FROM TMP_Artikel_SucheErgebnis INNER JOIN Artikel ON TMP_Artikel_SucheErgebnis.EAN = Artikel.ISBN WHERE TMP_Artikel_SucheErgebnis.Artikelident=0 AND TMP_Artikel_SucheErgebnis.ProgID='" + SqlProgID() + "'";
   objCommand.Connection = objCon;
   objCommand.ExecuteNonQuery();
   objCon.Close();
   return null;
  }
  #endregion

  #region "search_isbn_stapel"
  /// <summary>
  /// Runs VLB_Search_ISBN once for each ISBN in Artikel_ISBN_Stapel, with GROUP BY making the ISBNs
  /// distinct. Each call opens and closes the connection itself.
  /// </summary>
  public void search_isbn_stapel(){
   int i;
   objProzessBar = new frmProzessbar();
   DataSet objDataSet = modArtikel.OpenRecordset("SELECT ISBN FROM Artikel_ISBN_Stapel GROUP BY ISBN" ,objCon);
   DataRow objRow;
   objProzessBar.Show();
   objProzessBar.ProzBarStart(objDataSet.Tables[0].Rows.Count);
   // j is the last index. With no rows it is -1 and the loop is skipped, so the bar is started
   // with 0 and ended at once.
   int j = objDataSet.Tables[0].Rows.Count - 1;
   for(i = 0; i <= j; i++){
    objRow = objDataSet.Tables[0].Rows[i];
    // The bar gets the one-based position and the message box the zero-based index. For example,
    // the third ISBN shows 3 on the bar and ends with "- 2" in the box.
    objProzessBar.ProzBarInit(i + 1,objRow["isbn"].ToString());
    // The message box is modal, so each ISBN waits until the user presses OK before its search
    // starts.
    Interaction.MsgBox(objRow["ISBN"] + " - " + i, MsgBoxStyle.OkOnly, null);
    this.VLB_Search_ISBN(objRow["isbn"].ToString());
   }
   objProzessBar.ProzBarEnde();
  }
  #endregion

  #region "_clsCDBib"
  /// <summary>
  /// The dispatch interface that COM clients see. Its DispIds fix the numbers that late-bound
  /// callers use, so changing or reusing them breaks existing callers. The ProgID getter and setter
  /// share DispId 1 as one property.
  /// </summary>
  [Guid("6c602df9-c038-40af-8636-55cc631695aa")]
  [ComVisible(true)]
  public interface _clsCDBib
  {
   [DispId(1)]
   string ProgID{
    [DispId(1)]
    get;
    [DispId(1)]
    set;
   }
   [DispId(2)]
   bool Aktiv();
   [DispId(3)]
   void Quit();
   [DispId(4)]
   void SetConnection(string ServerName, string Datenbank, string User, string Pwd, bool Trusted);
   [DispId(5)]
   void SetConnectString(string ConString);
   [DispId(6)]
   void VLB_Check_ArtikelVK(int Artikelident, string ISBN);
   [DispId(7)]
   object SEARCH_ISBN(string ISBN);
   [DispId(8)]
   object VLB_Search_ISBN(string ISBN);
   [DispId(9)]
   object KNV_Search_ISBN(string ISBN);
   [DispId(10)]
   void search_isbn_stapel();
  }
  #endregion
 }
}
