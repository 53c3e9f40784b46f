Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace de.pcbis.ws
    
    ''' <summary>
    ''' Answer of login; its parameter carries the SessionID that every later call sends.
    ''' </summary>
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class loginResponse
        
        ''' <summary>
        ''' A new loginResponse, such as clsKNVAPI holds before any login, has this field Nothing.
        ''' KNV_Titel_Suchen_Start and KNV_WebService_logout both read parameter.SessionID, so both
        ''' then throw before any request is sent.
        ''' </summary>
        Private parameterField As LoginOUT
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property parameter() As LoginOUT
            Get
                ' Hands out the stored LoginOUT object itself, so changing its SessionID through
                ' this getter changes the session that every later search of clsKNVAPI sends.
                Return Me.parameterField
            End Get
            Set
                ' The XmlSerializer calls this setter while reading the login answer; with
                ' IsNullable, an element marked xsi:nil arrives as Nothing instead of an empty
                ' LoginOUT.
                Me.parameterField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class LoginOUT
        
        ''' <summary>
        ''' The only value clsKNVAPI takes from a login answer. It is copied unchanged into the
        ''' search request and into LogoutIN, with no check for Nothing or empty text.
        ''' </summary>
        Private sessionIDField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property SessionID() As String
            Get
                ' Read afresh on every title search, so a new login replaces the session for all
                ' later searches at once.
                Return Me.sessionIDField
            End Get
            Set
                ' Accepts any text, including Nothing when the answer marks the element nil;
                ' clsKNVAPI does not check the value before sending it on.
                Me.sessionIDField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class logout
        
        ''' <summary>
        ''' Like quickOla, this wrapper holds its request in a single parameter element;
        ''' KNV_WebService_logout builds a new one for each logout.
        ''' </summary>
        Private parameterField As LogoutIN
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property parameter() As LogoutIN
            Get
                Return Me.parameterField
            End Get
            Set
                ' logoutResponse has no members, so the result of a logout carries no data a
                ' caller could test.
                Me.parameterField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class LogoutIN
        
        ''' <summary>
        ''' Must carry the SessionID of the login being ended; CloseDatabase passes objSession, so
        ''' the session ended is the one the last login stored.
        ''' </summary>
        Private sessionIDField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property SessionID() As String
            Get
                Return Me.sessionIDField
            End Get
            Set
                ' Set once per logout from LoginDaten.parameter.SessionID; a response with no
                ' parameter throws on that read, before this setter runs.
                Me.sessionIDField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class logoutResponse
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class titelSuche
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class titelRegister
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class titelRegisterResponse
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class ola
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class olaResponse
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class quickOla
        
        ''' <summary>
        ''' KNV_QuickOla builds a fresh QuickOlaIN for each order and sets it here just before
        ''' calling quickOla, so no order data carry over between calls.
        ''' </summary>
        Private parameterField As QuickOlaIN
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property parameter() As QuickOlaIN
            Get
                ' Read by the XmlSerializer when the request is written; a Nothing here would go
                ' out as a nil parameter element.
                Return Me.parameterField
            End Get
            Set
                Me.parameterField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class quickOlaResponse
        
        ''' <summary>
        ''' KNV_QuickOla returns this whole response, or Nothing when the ISBN is empty, the
        ''' quantity is 0 or the call throws, so test the response before reading parameter.
        ''' </summary>
        Private parameterField As QuickOlaOUT
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property parameter() As QuickOlaOUT
            Get
                ' Nothing when the answer's parameter element is nil, even though the call itself
                ' returned normally.
                Return Me.parameterField
            End Get
            Set
                ' Filled by the XmlSerializer from the answer; KNV_QuickOla neither reads nor
                ' checks it.
                Me.parameterField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' An order of one title: the login data travel with it, as in LoginIN.
    ''' </summary>
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class QuickOlaIN
        
        ''' <summary>
        ''' A VKNType wrapper, not a plain string; KNV_QuickOla creates one per order and puts the
        ''' caller's number into its Value, just as the login does.
        ''' </summary>
        Private vKNField As VKNType
        
        ''' <summary>
        ''' Sent with every order next to Passwort, because QuickOlaIN has no SessionID member, so
        ''' KNV_QuickOla does not need OpenDatabase first.
        ''' </summary>
        Private benutzerField As String
        
        Private passwortField As String
        
        ''' <summary>
        ''' ArtType names only Bestellung. Unlike the reference fields, this member has no
        ''' IsNullable, because an enum value cannot be Nothing; it is written by its name.
        ''' </summary>
        Private artField As ArtType
        
        ''' <summary>
        ''' KNV_QuickOla fills only the ISBN member of this object.
        ''' </summary>
        Private bestellnummerField As Bestellnummertyp
        
        ''' <summary>
        ''' Unsigned, so it cannot hold a negative count. KNV_QuickOla converts its Integer argument
        ''' into it and sends no order at all when that argument is 0.
        ''' </summary>
        Private mengeField As UInteger
        
        ''' <summary>
        ''' Set on every order KNV_QuickOla sends, even when all four optional fields are empty;
        ''' members left Nothing are then written as nil elements because of IsNullable, rather than
        ''' left out.
        ''' </summary>
        Private bestelldatenField As Bestelldatentyp
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property VKN() As VKNType
            Get
                ' No check on the number happens here or in KNV_QuickOla; whatever text the caller
                ' gave is serialized.
                Return Me.vKNField
            End Get
            Set
                ' Receives the VKNType that KNV_QuickOla built for this order alone.
                Me.vKNField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Benutzer() As String
            Get
                Return Me.benutzerField
            End Get
            Set
                Me.benutzerField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Passwort() As String
            Get
                ' Stored and sent as the plain string the caller passed to KNV_QuickOla.
                Return Me.passwortField
            End Get
            Set
                Me.passwortField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Art() As ArtType
            Get
                ' KNV_QuickOla sets this from its Art argument. Being a value type, it is written
                ' even if never set, and then holds the first member of ArtType.
                Return Me.artField
            End Get
            Set
                Me.artField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Bestellnummer() As Bestellnummertyp
            Get
                Return Me.bestellnummerField
            End Get
            Set
                Me.bestellnummerField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Menge() As UInteger
            Get
                Return Me.mengeField
            End Get
            Set
                Me.mengeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Bestelldaten() As Bestelldatentyp
            Get
                Return Me.bestelldatenField
            End Get
            Set
                Me.bestelldatenField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class Bestelldatentyp
        
        ''' <summary>
        ''' Stays Nothing unless KNV_QuickOla received a non-empty name, so that method never stores
        ''' an empty string here.
        ''' </summary>
        Private abholnameField As String
        
        ''' <summary>
        ''' A plain string, unlike the VKNType wrapper that QuickOlaIN uses for the main number.
        ''' </summary>
        Private untervknField As String
        
        ''' <summary>
        ''' Filled from the optional argument of the same name, under the same non-empty rule as the
        ''' other three fields.
        ''' </summary>
        Private bestellzeichenField As String
        
        Private abteilungField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Abholname() As String
            Get
                Return Me.abholnameField
            End Get
            Set
                Me.abholnameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Untervkn() As String
            Get
                Return Me.untervknField
            End Get
            Set
                Me.untervknField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Bestellzeichen() As String
            Get
                Return Me.bestellzeichenField
            End Get
            Set
                Me.bestellzeichenField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Abteilung() As String
            Get
                Return Me.abteilungField
            End Get
            Set
                Me.abteilungField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class Bestellnummertyp
        
        ''' <summary>
        ''' Takes the caller's ISBN unchanged, so any hyphens or spaces in it are sent as they are.
        ''' </summary>
        Private iSBNField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property ISBN() As String
            Get
                ' KNV_QuickOla sends no order when its ISBN is empty or Nothing, since Nothing
                ' equals an empty string in that comparison, so this is never Nothing in a sent
                ' order.
                Return Me.iSBNField
            End Get
            Set
                Me.iSBNField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Answer of titelSucheLesen: the hit counts of TitelSucheOUT and the records of TitelLesenOUT,
    ''' the latter wrapped in one Saetze element with a Dokumente child per record.
    ''' </summary>
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class TitelSucheLesenOUT
        
        ''' <summary>
        ''' clsKNVAPI does not read this; its searches keep sending the SessionID that the login
        ''' stored in objSession.
        ''' </summary>
        Private sessionIDField As String
        
        ''' <summary>
        ''' Repeated Ergebnis elements with no wrapper fill this array in document order.
        ''' StartISBNSearch reads only index 0, and KNV_Titel_Suchen_Start asks for exactly one
        ''' database.
        ''' </summary>
        Private ergebnisField As Suchergebnis()
        
        ''' <summary>
        ''' GefundeneDatenÜbernehmen reads index SatzNr, and EndISBNSearch moves SatzNr up to Length
        ''' - 1. An ISBN search requests records 1 to 2, an author or title search records 1 to 25.
        ''' </summary>
        Private saetzeField As Dokument()
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property SessionID() As String
            Get
                Return Me.sessionIDField
            End Get
            Set
                Me.sessionIDField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Ergebnis", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Ergebnis() As Suchergebnis()
            Get
                ' Nothing when the answer has no Ergebnis element; StartISBNSearch then throws
                ' inside its Try, shows the message and returns False.
                Return Me.ergebnisField
            End Get
            Set
                ' Filled as the repeated elements are read, so the array length equals the number
                ' of Ergebnis elements in the answer.
                Me.ergebnisField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true),  _
         System.Xml.Serialization.XmlArrayItemAttribute("Dokumente", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Saetze() As Dokument()
            Get
                ' EndISBNSearch and GefundeneDatenÜbernehmen read this array without testing for
                ' Nothing, so both depend on the answer carrying a Saetze element.
                Return Me.saetzeField
            End Get
            Set
                ' Filled from the Dokumente children of Saetze, one entry per record, in the order
                ' the answer lists them.
                Me.saetzeField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class Suchergebnis
        
        ''' <summary>
        ''' One hit count for each Ergebnis entry; StartISBNSearch keeps the response only when the
        ''' count in entry 0 is above 0.
        ''' </summary>
        Private trefferField As TrefferType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Treffer() As TrefferType
            Get
                ' Nothing when an Ergebnis entry has no Treffer element; StartISBNSearch reads
                ' Treffer.Value without a check, so it then throws and returns False.
                Return Me.trefferField
            End Get
            Set
                Me.trefferField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class TrefferType
        
        ''' <summary>
        ''' Unsigned 64-bit, so the count cannot be negative, and the greater-than-0 test in
        ''' StartISBNSearch separates no hit from at least one.
        ''' </summary>
        Private valueField As ULong
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As ULong
            Get
                ' XmlText maps the element's inner text to this number, so a Treffer element
                ' reading 3 gives Value 3.
                Return Me.valueField
            End Get
            Set
                ' Set while the answer is read. Text that is not a non-negative whole number makes
                ' reading fail, so the search returns Nothing and StartISBNSearch ends with False.
                Me.valueField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class Dokument
        
        ''' <summary>
        ''' KNV_Titel_Suchen_Start always sets Format to KNOKVXMLLang, and GefundeneDatenÜbernehmen
        ''' reaches each record's data only through this member.
        ''' </summary>
        Private langKNOKVXMLField As KNOKVXMLLang
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property LangKNOKVXML() As KNOKVXMLLang
            Get
                ' Read once per record by GefundeneDatenÜbernehmen, through index SatzNr of
                ' Saetze.
                Return Me.langKNOKVXMLField
            End Get
            Set
                Me.langKNOKVXMLField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class KNOKVXMLLang
        
        ''' <summary>
        ''' One link in the path Saetze(SatzNr).LangKNOKVXML.TITEL.BAND; a Nothing anywhere along it
        ''' makes GefundeneDatenÜbernehmen throw before it copies any field.
        ''' </summary>
        Private tITELField As XMLLangTitelSatz
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property TITEL() As XMLLangTitelSatz
            Get
                Return Me.tITELField
            End Get
            Set
                Me.tITELField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class XMLLangTitelSatz
        
        ''' <summary>
        ''' One BAND per record; GefundeneDatenÜbernehmen keeps it in a local variable while copying
        ''' and sets that variable to Nothing afterwards.
        ''' </summary>
        Private bANDField As XMLLangTitel
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property BAND() As XMLLangTitel
            Get
                Return Me.bANDField
            End Get
            Set
                Me.bANDField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One volume of a title in the long format. EAN, AutorSachtitel and Titelnr may repeat.
    ''' </summary>
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class XMLLangTitel
        
        ''' <summary>
        ''' Only element 0 reaches the article's EAN; further EANs of the volume are dropped, and an
        ''' empty or missing array makes that read throw.
        ''' </summary>
        Private eANField As XMLLangFeld()
        
        ''' <summary>
        ''' Element 0 becomes Autor; later elements are not joined to it.
        ''' </summary>
        Private autorSachtitelField As XMLLangFeld()
        
        ''' <summary>
        ''' Element 0 is stored as the article's KNONr; the others are ignored.
        ''' </summary>
        Private titelnrField As XMLLangFeld()
        
        ''' <summary>
        ''' Copied as text to Einband without conversion.
        ''' </summary>
        Private einbandField As XMLLangFeld
        
        ''' <summary>
        ''' Copied as text to Erscheinung, so no date or year parsing happens.
        ''' </summary>
        Private erschjahrField As XMLLangFeld
        
        ''' <summary>
        ''' Text that the copy turns into the Double Gewicht by implicit conversion, which reads the
        ''' decimal separator of the current culture; empty text makes it throw.
        ''' </summary>
        Private gewichtField As XMLLangFeld
        
        ''' <summary>
        ''' Converted from text into the Byte MWST, so it must read as a number that fits a Byte, 0
        ''' to 255, or the copy throws.
        ''' </summary>
        Private mwstknzField As XMLLangFeld
        
        ''' <summary>
        ''' Text converted to a number under the current culture before the division by 100; empty
        ''' text throws there.
        ''' </summary>
        Private preisEurDField As XMLLangFeld
        
        ''' <summary>
        ''' Copied unchanged into WarGrIndex, not into Warengruppe.
        ''' </summary>
        Private wGField As XMLLangFeld
        
        ''' <summary>
        ''' Only the publisher name reaches the article; GetVerlagsdaten in clsKNVAPI fills no
        ''' address from it.
        ''' </summary>
        Private verlagField As XMLLangFeld
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("EAN", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property EAN() As XMLLangFeld()
            Get
                ' An XmlElement name on an array property makes each EAN element a direct child of
                ' BAND, without a wrapper; the same holds for AutorSachtitel and Titelnr.
                Return Me.eANField
            End Get
            Set
                Me.eANField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("AutorSachtitel", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property AutorSachtitel() As XMLLangFeld()
            Get
                Return Me.autorSachtitelField
            End Get
            Set
                Me.autorSachtitelField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Titelnr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Titelnr() As XMLLangFeld()
            Get
                Return Me.titelnrField
            End Get
            Set
                Me.titelnrField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Einband() As XMLLangFeld
            Get
                Return Me.einbandField
            End Get
            Set
                Me.einbandField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Erschjahr() As XMLLangFeld
            Get
                Return Me.erschjahrField
            End Get
            Set
                Me.erschjahrField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Gewicht() As XMLLangFeld
            Get
                Return Me.gewichtField
            End Get
            Set
                Me.gewichtField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Mwstknz() As XMLLangFeld
            Get
                Return Me.mwstknzField
            End Get
            Set
                Me.mwstknzField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property PreisEurD() As XMLLangFeld
            Get
                Return Me.preisEurDField
            End Get
            Set
                Me.preisEurDField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property WG() As XMLLangFeld
            Get
                Return Me.wGField
            End Get
            Set
                Me.wGField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Verlag() As XMLLangFeld
            Get
                Return Me.verlagField
            End Get
            Set
                Me.verlagField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class XMLLangFeld
        
        ''' <summary>
        ''' Every field of the long format is held as a string, whatever it contains; number fields
        ''' are converted only when they are copied into clsBaseQuaveTixArtikel.
        ''' </summary>
        Private valueField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As String
            Get
                ' XmlText maps the element's own text to this string; this class reads no child
                ' elements or attributes.
                Return Me.valueField
            End Get
            Set
                ' Assigned by the XmlSerializer while it reads the answer;
                ' GefundeneDatenÜbernehmen only reads it.
                Me.valueField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Enum ArtType
        
        '''<remarks/>
        Bestellung
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Enum SuchartType
        
        '''<remarks/>
        Genau
        
        '''<remarks/>
        RechtsUngenau
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Enum SuchfeldType
        
        '''<remarks/>
        ISBN
        
        '''<remarks/>
        Autor
        
        '''<remarks/>
        AutorPhonetisch
        
        '''<remarks/>
        Titel
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Enum RichtungType
        
        '''<remarks/>
        Vor
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Enum FormatType
        
        '''<remarks/>
        KNOKVXMLLang
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Enum EinschraenkType
        
        '''<remarks/>
        Lieferbar
    End Enum
    
End Namespace
