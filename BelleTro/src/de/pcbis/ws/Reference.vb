' Defines the classes that XmlSerializer maps to and from the SOAP message bodies of a title web
' service, all bound to one XML namespace through XmlType. The request wrappers titelSucheLesen
' and titelLesen, and the response wrappers titelSucheLesenResponse, titelLesenResponse and
' titelSucheResponse, each hold a single parameter element whose type carries the real fields.
' selectFormat and selectFormatResponse instead put their fields directly on the wrapper.
' TitelSucheLesenIN combines the search fields of TitelSucheIN with the paging, format and flag
' fields of TitelLesenIN, plus a field list like selectFormat's. Every property only gets or sets
' its backing field, so the XML shape comes entirely from the serialization attributes. Option
' Strict Off allows implicit narrowing and late binding in this file, while Option Explicit On
' still requires every variable to be declared.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace de.pcbis.ws
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class NEUKKurz
        
        ''' <summary>
        ''' Backing store for the element's text. XmlText on Value makes the serializer write this
        ''' string as the inner text of the NEUKKurz element itself rather than as a child element,
        ''' and read the text back the same way.
        ''' </summary>
        Private valueField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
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
    Public Class NEUKLang
        
        ''' <summary>
        ''' Same text-only shape as NEUKKurz. It is kept as a separate class so the serializer binds
        ''' it to its own XML type name in the service namespace.
        ''' </summary>
        Private valueField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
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
    Public Class BWAT101Kurz
        
        ''' <summary>
        ''' Same text-only shape as NEUKKurz, bound to its own XML type name, so the element's text
        ''' content maps directly to Value.
        ''' </summary>
        Private valueField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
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
    Public Class BWAT101Lang
        
        ''' <summary>
        ''' Same text-only shape as NEUKKurz, bound to its own XML type name, so the element's text
        ''' content maps directly to Value.
        ''' </summary>
        Private valueField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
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
    Public Class titelSucheLesenResponse
        
        ''' <summary>
        ''' Filled from the single unqualified parameter child of the response body. Because
        ''' IsNullable is true, an xsi:nil parameter, or a missing one, leaves this Nothing, so
        ''' callers must check it before reading any result fields.
        ''' </summary>
        Private parameterField As TitelSucheLesenOUT
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property parameter() As TitelSucheLesenOUT
            Get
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
    Public Class TitelSucheLesenIN
        
        ''' <summary>
        ''' Written as an unqualified SessionID element. Because IsNullable is true, Nothing is sent
        ''' as an element marked xsi:nil="true" rather than being left out of the message.
        ''' </summary>
        Private sessionIDField As String
        
        ''' <summary>
        ''' With XmlElement rather than XmlArray, each entry becomes its own sibling Datenbank
        ''' element with no wrapping element. For example, two databases produce two consecutive
        ''' Datenbank elements, and a Nothing array produces none.
        ''' </summary>
        Private datenbankField() As String
        
        ''' <summary>
        ''' Each search term becomes a repeated Suchangabe element with no wrapper. Its content is
        ''' carried in attributes, as laid out by the Suchterm class below.
        ''' </summary>
        Private suchangabeField() As Suchterm
        
        ''' <summary>
        ''' The element type is Nullable, so single entries may be Nothing. With IsNullable such an
        ''' entry is written as a nil Einschraenk element, which keeps the other entries in their
        ''' original order and position.
        ''' </summary>
        Private einschraenkField() As System.Nullable(Of EinschraenkType)
        
        ''' <summary>
        ''' Nullable and IsNullable together mean that, once the element is sent at all, a Nothing
        ''' value goes out as a nil Sortierfeld element.
        ''' </summary>
        Private sortierfeldField As System.Nullable(Of SuchfeldType)
        
        ''' <summary>
        ''' Marked XmlIgnore, so the flag never appears in the XML. The serializer checks it before
        ''' writing Sortierfeld: while it is False the element is omitted even if a value is set.
        ''' After a message is read, the flag is True only if the element was present.
        ''' </summary>
        Private sortierfeldFieldSpecified As Boolean
        
        ''' <summary>
        ''' Follows the same nil rule as Sortierfeld: once sent, a Nothing direction is written as a
        ''' nil element.
        ''' </summary>
        Private sortierrichtungField As System.Nullable(Of RichtungType)
        
        ''' <summary>
        ''' Controls whether Sortierrichtung is written at all, under the same Specified rule as
        ''' sortierfeldFieldSpecified.
        ''' </summary>
        Private sortierrichtungFieldSpecified As Boolean
        
        ''' <summary>
        ''' SatzVon and SatzBis are unsigned, so a negative record bound cannot be expressed. They
        ''' have no Specified flag, so Nothing is always sent as a nil element rather than omitted.
        ''' </summary>
        Private satzVonField As System.Nullable(Of ULong)
        
        Private satzBisField As System.Nullable(Of ULong)
        
        ''' <summary>
        ''' Has no Specified companion, so an unset format is still sent, as a nil Format element.
        ''' </summary>
        Private formatField As System.Nullable(Of FormatType)
        
        ''' <summary>
        ''' Serialized as repeated lower-case field elements with no wrapper. A Nothing array adds
        ''' no field elements to the request.
        ''' </summary>
        Private fieldField() As String
        
        ''' <summary>
        ''' Plain Boolean with neither a Specified companion nor IsNullable, so it is always
        ''' written, as false unless set. The message never distinguishes an unset value from an
        ''' explicit False.
        ''' </summary>
        Private ohneDuplikateField As Boolean
        
        ''' <summary>
        ''' A Nothing string is sent as a nil NeueWarengruppen element, while an empty string is
        ''' sent as an empty element.
        ''' </summary>
        Private neueWarengruppenField As String
        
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
        <System.Xml.Serialization.XmlElementAttribute("Datenbank", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Datenbank() As String()
            Get
                Return Me.datenbankField
            End Get
            Set
                Me.datenbankField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Suchangabe", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Suchangabe() As Suchterm()
            Get
                Return Me.suchangabeField
            End Get
            Set
                Me.suchangabeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Einschraenk", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Einschraenk() As System.Nullable(Of EinschraenkType)()
            Get
                Return Me.einschraenkField
            End Get
            Set
                Me.einschraenkField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Sortierfeld() As System.Nullable(Of SuchfeldType)
            Get
                Return Me.sortierfeldField
            End Get
            Set
                ' Assigning a value here does not set SortierfeldSpecified. Unless that flag is
                ' also set to True, the sort field is dropped from the outgoing request.
                Me.sortierfeldField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property SortierfeldSpecified() As Boolean
            Get
                Return Me.sortierfeldFieldSpecified
            End Get
            Set
                Me.sortierfeldFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Sortierrichtung() As System.Nullable(Of RichtungType)
            Get
                Return Me.sortierrichtungField
            End Get
            Set
                ' As with Sortierfeld, SortierrichtungSpecified must also be set to True, or the
                ' direction is not serialized.
                Me.sortierrichtungField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property SortierrichtungSpecified() As Boolean
            Get
                Return Me.sortierrichtungFieldSpecified
            End Get
            Set
                Me.sortierrichtungFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property SatzVon() As System.Nullable(Of ULong)
            Get
                Return Me.satzVonField
            End Get
            Set
                Me.satzVonField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property SatzBis() As System.Nullable(Of ULong)
            Get
                Return Me.satzBisField
            End Get
            Set
                Me.satzBisField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Format() As System.Nullable(Of FormatType)
            Get
                Return Me.formatField
            End Get
            Set
                Me.formatField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("field", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property field() As String()
            Get
                Return Me.fieldField
            End Get
            Set
                Me.fieldField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property OhneDuplikate() As Boolean
            Get
                Return Me.ohneDuplikateField
            End Get
            Set
                Me.ohneDuplikateField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property NeueWarengruppen() As String
            Get
                Return Me.neueWarengruppenField
            End Get
            Set
                Me.neueWarengruppenField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class Suchterm
        
        ''' <summary>
        ''' Suchart, Suchfeld, Suchwert and Suchwert2 are all written as XML attributes of one
        ''' Suchangabe element, not as child elements. Only simple values can therefore appear here.
        ''' </summary>
        Private suchartField As SuchartType
        
        ''' <summary>
        ''' Marked XmlIgnore, so it is not itself serialized. The Suchart attribute is written only
        ''' while this is True, and the serializer sets it to True when it reads a term that carries
        ''' the attribute.
        ''' </summary>
        Private suchartFieldSpecified As Boolean
        
        ''' <summary>
        ''' Non-nullable, so an unread or unset term holds the type's default value. Only
        ''' suchfeldFieldSpecified tells whether the attribute was actually present.
        ''' </summary>
        Private suchfeldField As SuchfeldType
        
        ''' <summary>
        ''' Gates the Suchfeld attribute in the same way suchartFieldSpecified gates Suchart.
        ''' </summary>
        Private suchfeldFieldSpecified As Boolean
        
        ''' <summary>
        ''' Attributes have no nil form, so a Nothing Suchwert is simply left off the element, while
        ''' an empty string is written as an empty attribute.
        ''' </summary>
        Private suchwertField As String
        
        ''' <summary>
        ''' Follows the same rule as Suchwert: written only when not Nothing, so a term carries one
        ''' or two values depending on whether this is set.
        ''' </summary>
        Private suchwert2Field As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Suchart() As SuchartType
            Get
                Return Me.suchartField
            End Get
            Set
                ' Setting Suchart alone leaves SuchartSpecified False, and the attribute is still
                ' dropped when the term is sent.
                Me.suchartField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property SuchartSpecified() As Boolean
            Get
                Return Me.suchartFieldSpecified
            End Get
            Set
                Me.suchartFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Suchfeld() As SuchfeldType
            Get
                Return Me.suchfeldField
            End Get
            Set
                ' Setting Suchfeld without also setting SuchfeldSpecified to True means the
                ' attribute is not sent.
                Me.suchfeldField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property SuchfeldSpecified() As Boolean
            Get
                Return Me.suchfeldFieldSpecified
            End Get
            Set
                Me.suchfeldFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Suchwert() As String
            Get
                Return Me.suchwertField
            End Get
            Set
                Me.suchwertField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Suchwert2() As String
            Get
                Return Me.suchwert2Field
            End Get
            Set
                Me.suchwert2Field = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class titelSucheLesen
        
        ''' <summary>
        ''' The entire search-and-read request travels as one unqualified parameter child of this
        ''' body element. If it is left Nothing, it is written as a nil element and the request
        ''' carries no fields.
        ''' </summary>
        Private parameterField As TitelSucheLesenIN
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property parameter() As TitelSucheLesenIN
            Get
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
    Public Class TitelLesenOUT
        
        ''' <summary>
        ''' Filled from the response's SessionID element. A nil or absent element leaves it Nothing.
        ''' </summary>
        Private sessionIDField As String
        
        ''' <summary>
        ''' Holds the WSVersion element's text exactly as received, with no parsing, and is Nothing
        ''' when the element is nil or absent.
        ''' </summary>
        Private wSVersionField As String
        
        ''' <summary>
        ''' SatzVon and SatzBis report the record range this response covers. Being nullable, a
        ''' response without the bounds leaves them Nothing rather than zero.
        ''' </summary>
        Private satzVonField As System.Nullable(Of ULong)
        
        Private satzBisField As System.Nullable(Of ULong)
        
        ''' <summary>
        ''' Has no nil handling and no Specified flag. If the element is absent, the property keeps
        ''' its default of False.
        ''' </summary>
        Private weitereVorhandenField As Boolean
        
        ''' <summary>
        ''' XmlArray wraps the items in one Saetze element whose children are each named Dokumente.
        ''' A nil Saetze yields Nothing, while an empty wrapper yields a zero-length array, so
        ''' callers need to handle both.
        ''' </summary>
        Private saetzeField() As Dokument
        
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
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property WSVersion() As String
            Get
                Return Me.wSVersionField
            End Get
            Set
                Me.wSVersionField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property SatzVon() As System.Nullable(Of ULong)
            Get
                Return Me.satzVonField
            End Get
            Set
                Me.satzVonField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property SatzBis() As System.Nullable(Of ULong)
            Get
                Return Me.satzBisField
            End Get
            Set
                Me.satzBisField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property WeitereVorhanden() As Boolean
            Get
                Return Me.weitereVorhandenField
            End Get
            Set
                Me.weitereVorhandenField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true),  _
         System.Xml.Serialization.XmlArrayItemAttribute("Dokumente", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Saetze() As Dokument()
            Get
                Return Me.saetzeField
            End Get
            Set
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
    Public Class titelLesenResponse
        
        ''' <summary>
        ''' Response wrapper for a read. The unqualified parameter child carries the TitelLesenOUT
        ''' fields, and this stays Nothing if that child is nil or missing.
        ''' </summary>
        Private parameterField As TitelLesenOUT
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property parameter() As TitelLesenOUT
            Get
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
    Public Class TitelLesenIN
        
        ''' <summary>
        ''' Holds the same read fields as TitelSucheLesenIN, with the same attributes, but without
        ''' the search criteria, database list or field list. If the read part of the contract
        ''' changes, the two classes must be kept in step.
        ''' </summary>
        Private sessionIDField As String
        
        ''' <summary>
        ''' SatzVon and SatzBis are unsigned and sent as nil elements when Nothing, since neither
        ''' has a Specified flag.
        ''' </summary>
        Private satzVonField As System.Nullable(Of ULong)
        
        Private satzBisField As System.Nullable(Of ULong)
        
        ''' <summary>
        ''' Sent as a nil Format element when no format is chosen.
        ''' </summary>
        Private formatField As System.Nullable(Of FormatType)
        
        ''' <summary>
        ''' Always serialized, as false unless set, because a plain Boolean has neither a nil form
        ''' nor a Specified flag here.
        ''' </summary>
        Private ohneDuplikateField As Boolean
        
        ''' <summary>
        ''' Nothing is sent as a nil element, and an empty string as an empty element.
        ''' </summary>
        Private neueWarengruppenField As String
        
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
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property SatzVon() As System.Nullable(Of ULong)
            Get
                Return Me.satzVonField
            End Get
            Set
                Me.satzVonField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property SatzBis() As System.Nullable(Of ULong)
            Get
                Return Me.satzBisField
            End Get
            Set
                Me.satzBisField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Format() As System.Nullable(Of FormatType)
            Get
                Return Me.formatField
            End Get
            Set
                Me.formatField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property OhneDuplikate() As Boolean
            Get
                Return Me.ohneDuplikateField
            End Get
            Set
                Me.ohneDuplikateField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property NeueWarengruppen() As String
            Get
                Return Me.neueWarengruppenField
            End Get
            Set
                Me.neueWarengruppenField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class titelLesen
        
        ''' <summary>
        ''' Request wrapper for a read. The parameter child is written unqualified, and as nil if
        ''' left Nothing.
        ''' </summary>
        Private parameterField As TitelLesenIN
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property parameter() As TitelLesenIN
            Get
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
    Public Class selectFormatResponse
        
        ''' <summary>
        ''' Unlike the title responses, the fields sit directly on this response element rather than
        ''' inside a parameter child.
        ''' </summary>
        Private sessionIDField As String
        
        ''' <summary>
        ''' Kept as raw text with no parsing. It is Nothing when the status element is nil or
        ''' absent.
        ''' </summary>
        Private statusField As String
        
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
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class selectFormat
        
        ''' <summary>
        ''' Unlike titelLesen, this request carries SessionID and the field list directly rather
        ''' than inside a parameter child.
        ''' </summary>
        Private sessionIDField As String
        
        ''' <summary>
        ''' Each entry becomes a repeated lower-case field element with no wrapper, in the same
        ''' layout as TitelSucheLesenIN.field.
        ''' </summary>
        Private fieldField() As String
        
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
        <System.Xml.Serialization.XmlElementAttribute("field", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property field() As String()
            Get
                Return Me.fieldField
            End Get
            Set
                Me.fieldField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class TitelSucheOUT
        
        ''' <summary>
        ''' Filled from the response's SessionID element, and Nothing when that element is nil or
        ''' absent.
        ''' </summary>
        Private sessionIDField As String
        
        ''' <summary>
        ''' Holds the version text as received, with no parsing.
        ''' </summary>
        Private wSVersionField As String
        
        ''' <summary>
        ''' XmlElement makes each result a repeated Ergebnis element directly under the parameter
        ''' element. This differs from TitelLesenOUT.Saetze, which uses a Saetze wrapper with
        ''' Dokumente items.
        ''' </summary>
        Private ergebnisField() As Suchergebnis
        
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
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property WSVersion() As String
            Get
                Return Me.wSVersionField
            End Get
            Set
                Me.wSVersionField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Ergebnis", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Ergebnis() As Suchergebnis()
            Get
                Return Me.ergebnisField
            End Get
            Set
                Me.ergebnisField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ws.pcbis.de/")>  _
    Public Class titelSucheResponse
        
        ''' <summary>
        ''' Response wrapper for a search. The unqualified parameter child carries the TitelSucheOUT
        ''' fields, and this stays Nothing if that child is nil or missing.
        ''' </summary>
        Private parameterField As TitelSucheOUT
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property parameter() As TitelSucheOUT
            Get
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
    Public Class TitelSucheIN
        
        ''' <summary>
        ''' Holds the search criteria only, with the same attributes as the first fields of
        ''' TitelSucheLesenIN, but with no record range, format, flags or field list.
        ''' </summary>
        Private sessionIDField As String
        
        ''' <summary>
        ''' Each database becomes its own Datenbank element with no wrapper. A Nothing array writes
        ''' none.
        ''' </summary>
        Private datenbankField() As String
        
        ''' <summary>
        ''' Written as repeated Suchangabe elements, with each term's values carried as attributes
        ''' by Suchterm.
        ''' </summary>
        Private suchangabeField() As Suchterm
        
        ''' <summary>
        ''' Nothing entries inside the array are written as nil Einschraenk elements, so the
        ''' remaining entries keep their order.
        ''' </summary>
        Private einschraenkField() As System.Nullable(Of EinschraenkType)
        
        Private sortierfeldField As System.Nullable(Of SuchfeldType)
        
        ''' <summary>
        ''' Marked XmlIgnore. Sortierfeld is written only while this is True, and after reading a
        ''' message it is True only if the element was present.
        ''' </summary>
        Private sortierfeldFieldSpecified As Boolean
        
        Private sortierrichtungField As System.Nullable(Of RichtungType)
        
        ''' <summary>
        ''' Gates Sortierrichtung under the same rule that sortierfeldFieldSpecified applies to
        ''' Sortierfeld.
        ''' </summary>
        Private sortierrichtungFieldSpecified As Boolean
        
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
        <System.Xml.Serialization.XmlElementAttribute("Datenbank", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Datenbank() As String()
            Get
                Return Me.datenbankField
            End Get
            Set
                Me.datenbankField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Suchangabe", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Suchangabe() As Suchterm()
            Get
                Return Me.suchangabeField
            End Get
            Set
                Me.suchangabeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("Einschraenk", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Einschraenk() As System.Nullable(Of EinschraenkType)()
            Get
                Return Me.einschraenkField
            End Get
            Set
                Me.einschraenkField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Sortierfeld() As System.Nullable(Of SuchfeldType)
            Get
                Return Me.sortierfeldField
            End Get
            Set
                ' A value set here is not serialized unless SortierfeldSpecified is also set to
                ' True.
                Me.sortierfeldField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property SortierfeldSpecified() As Boolean
            Get
                Return Me.sortierfeldFieldSpecified
            End Get
            Set
                Me.sortierfeldFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Sortierrichtung() As System.Nullable(Of RichtungType)
            Get
                Return Me.sortierrichtungField
            End Get
            Set
                ' A value set here is not serialized unless SortierrichtungSpecified is also set
                ' to True.
                Me.sortierrichtungField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property SortierrichtungSpecified() As Boolean
            Get
                Return Me.sortierrichtungFieldSpecified
            End Get
            Set
                Me.sortierrichtungFieldSpecified = value
            End Set
        End Property
    End Class
    
End Namespace
