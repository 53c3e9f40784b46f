Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace de.pcbis.ws
    
    ''' <summary>
    ''' Client for the wholesaler's SOAP service. Each operation sends one request object as the
    ''' whole body element (document, literal, bare) and returns the single response element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1434"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="KNOKVSWHPortSoapBinding", [Namespace]:="http://ws.pcbis.de/")>  _
    Public Class KNOKVSWHService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' True once the caller has chosen credentials, or when the endpoint is not local. The Url
        ''' setter only resets credentials it turned on itself.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The constructor's Url assignment resolves to the shadowed property of this class, so its
        ''' setter runs the credential check even on the very first endpoint, before any caller code
        ''' can touch the proxy.
        ''' </summary>
        Public Sub New()
            ' The base constructor runs first, so MyBase.Url and MyBase.UseDefaultCredentials hold
            ' their base values when the shadowed Url setter reads them on the next step.
            MyBase.New()
            ' The default endpoint is plain HTTP on port 80, so the local check is false and the
            ' Else branch runs.
            Me.Url = "http://ws.pcbis.de/knv-1.8/services/KNOKVSWHPort"
            ' For a local endpoint (localhost on port 1024 or higher), Windows default credentials
            ' are sent without the caller asking.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the shadowed UseDefaultCredentials setter, which
                ' marks the choice as explicit as a side effect; the next line exists to undo that
                ' mark.
                Me.UseDefaultCredentials = true
                ' Must stay after the line above. If the two were swapped, the flag would end True
                ' and the Url setter would never turn these automatic credentials off when the
                ' endpoint later moves to a remote host.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A remote starting endpoint is treated like a caller's own decision.
                ' UseDefaultCredentials keeps the base class value, and no later Url change, local
                ' or remote, resets it automatically, because the reset needs this flag to be
                ' False.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows hides the base property, so the credential rule runs only when Url is set
        ''' through this type, not through a SoapHttpClientProtocol reference.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Reads the base value directly, so a Url assigned through a
                ' SoapHttpClientProtocol reference still shows here, even though that assignment
                ' skipped the credential rule.
                Return MyBase.Url
            End Get
            Set
                ' This reads MyBase.Url before the assignment. Moving from a local endpoint to a
                ' remote one drops credentials that were switched on automatically. For example,
                ' going from localhost:8080 to a remote host turns them off unless the caller set
                ' them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' MyBase is used here so the explicit flag stays False. Going through
                    ' Me.UseDefaultCredentials would mark the reset as a caller choice and stop
                    ' later automatic handling.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The value is stored in every case. It is parsed only when the old Url was local
                ' with automatic credentials, because AndAlso stops early; in that case a relative
                ' or malformed string throws UriFormatException before anything is stored.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Also shadowed; setting this through a base-class reference does not mark the choice as
        ''' explicit.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Reads the base value, so a change made through a base-class reference is visible
                ' here without being marked explicit.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Setting False counts as explicit just as True does, so a caller who switches
                ' credentials off keeps that setting through later Url changes.
                MyBase.UseDefaultCredentials = value
                ' Once marked, a later Url change never overrides the caller's choice.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' The empty first argument sends an empty SOAPAction, so only the login body element names
        ''' the operation. Literal means the request object is written exactly as its XmlSerializer
        ''' attributes describe, with no SOAP encoding rules.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function login(<System.Xml.Serialization.XmlElementAttribute("login", [Namespace]:="http://ws.pcbis.de/")> ByVal login1 As login) As <System.Xml.Serialization.XmlElementAttribute("loginResponse", [Namespace]:="http://ws.pcbis.de/")> loginResponse
            ' Invoke throws a SoapException when the service returns a fault. results(0) is the
            ' deserialized response element, and a mismatched type makes CType throw
            ' InvalidCastException.
            Dim results() As Object = Me.Invoke("login", New Object() {login1})
            Return CType(results(0),loginResponse)
        End Function
        
        ''' <summary>
        ''' Each Begin/End pair sends the same request without blocking. End must receive the
        ''' IAsyncResult from the matching Begin, and it rethrows any error raised by the call.
        ''' </summary>
        Public Function Beginlogin(ByVal login1 As login, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' BeginInvoke returns at once. The callback, when given, runs after the response
            ' arrives, and asyncState comes back as the AsyncState of the returned IAsyncResult.
            Return Me.BeginInvoke("login", New Object() {login1}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' End methods take no request object; the IAsyncResult alone tells the proxy which pending
        ''' call to finish.
        ''' </summary>
        Public Function Endlogin(ByVal asyncResult As System.IAsyncResult) As loginResponse
            ' EndInvoke waits for the call to finish if it is still running, then hands back the
            ' deserialized response parts.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),loginResponse)
        End Function
        
        ''' <summary>
        ''' Built the same way as login, with the logout element as the whole body. This class keeps
        ''' nothing from loginResponse, so any value a later call needs has to travel in that call's
        ''' request object.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function logout(<System.Xml.Serialization.XmlElementAttribute("logout", [Namespace]:="http://ws.pcbis.de/")> ByVal logout1 As logout) As <System.Xml.Serialization.XmlElementAttribute("logoutResponse", [Namespace]:="http://ws.pcbis.de/")> logoutResponse
            Dim results() As Object = Me.Invoke("logout", New Object() {logout1})
            Return CType(results(0),logoutResponse)
        End Function
        
        Public Function Beginlogout(ByVal logout1 As logout, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The request is wrapped in a one-element array because the bare style sends exactly
            ' one body part.
            Return Me.BeginInvoke("logout", New Object() {logout1}, callback, asyncState)
        End Function
        
        Public Function Endlogout(ByVal asyncResult As System.IAsyncResult) As logoutResponse
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),logoutResponse)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function titelSuche(<System.Xml.Serialization.XmlElementAttribute("titelSuche", [Namespace]:="http://ws.pcbis.de/")> ByVal titelSuche1 As titelSuche) As <System.Xml.Serialization.XmlElementAttribute("titelSucheResponse", [Namespace]:="http://ws.pcbis.de/")> titelSucheResponse
            ' The string given to Invoke must equal this method's own name, because the proxy
            ' looks up the SoapDocumentMethod settings by that name. Renaming the method without
            ' changing the string breaks the call.
            Dim results() As Object = Me.Invoke("titelSuche", New Object() {titelSuche1})
            Return CType(results(0),titelSucheResponse)
        End Function
        
        Public Function BegintitelSuche(ByVal titelSuche1 As titelSuche, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same non-blocking pattern as Beginlogin; only the operation name and the request
            ' type differ.
            Return Me.BeginInvoke("titelSuche", New Object() {titelSuche1}, callback, asyncState)
        End Function
        
        Public Function EndtitelSuche(ByVal asyncResult As System.IAsyncResult) As titelSucheResponse
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),titelSucheResponse)
        End Function
        
        ''' <summary>
        ''' Every operation in this class carries the same empty SOAPAction and bare literal
        ''' settings, so selectFormat differs from the others only in its element names and types.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function selectFormat(<System.Xml.Serialization.XmlElementAttribute("selectFormat", [Namespace]:="http://ws.pcbis.de/")> ByVal selectFormat1 As selectFormat) As <System.Xml.Serialization.XmlElementAttribute("selectFormatResponse", [Namespace]:="http://ws.pcbis.de/")> selectFormatResponse
            Dim results() As Object = Me.Invoke("selectFormat", New Object() {selectFormat1})
            Return CType(results(0),selectFormatResponse)
        End Function
        
        Public Function BeginselectFormat(ByVal selectFormat1 As selectFormat, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("selectFormat", New Object() {selectFormat1}, callback, asyncState)
        End Function
        
        Public Function EndselectFormat(ByVal asyncResult As System.IAsyncResult) As selectFormatResponse
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),selectFormatResponse)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function titelLesen(<System.Xml.Serialization.XmlElementAttribute("titelLesen", [Namespace]:="http://ws.pcbis.de/")> ByVal titelLesen1 As titelLesen) As <System.Xml.Serialization.XmlElementAttribute("titelLesenResponse", [Namespace]:="http://ws.pcbis.de/")> titelLesenResponse
            Dim results() As Object = Me.Invoke("titelLesen", New Object() {titelLesen1})
            Return CType(results(0),titelLesenResponse)
        End Function
        
        Public Function BegintitelLesen(ByVal titelLesen1 As titelLesen, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("titelLesen", New Object() {titelLesen1}, callback, asyncState)
        End Function
        
        Public Function EndtitelLesen(ByVal asyncResult As System.IAsyncResult) As titelLesenResponse
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),titelLesenResponse)
        End Function
        
        ''' <summary>
        ''' A fault from the service surfaces as SoapException and an HTTP or network failure as
        ''' WebException. None of these methods catch anything, so both reach the caller unchanged.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function titelSucheLesen(<System.Xml.Serialization.XmlElementAttribute("titelSucheLesen", [Namespace]:="http://ws.pcbis.de/")> ByVal titelSucheLesen1 As titelSucheLesen) As <System.Xml.Serialization.XmlElementAttribute("titelSucheLesenResponse", [Namespace]:="http://ws.pcbis.de/")> titelSucheLesenResponse
            Dim results() As Object = Me.Invoke("titelSucheLesen", New Object() {titelSucheLesen1})
            Return CType(results(0),titelSucheLesenResponse)
        End Function
        
        Public Function BegintitelSucheLesen(ByVal titelSucheLesen1 As titelSucheLesen, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("titelSucheLesen", New Object() {titelSucheLesen1}, callback, asyncState)
        End Function
        
        Public Function EndtitelSucheLesen(ByVal asyncResult As System.IAsyncResult) As titelSucheLesenResponse
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),titelSucheLesenResponse)
        End Function
        
        ''' <summary>
        ''' Like the other synchronous operations, this blocks the calling thread until the response
        ''' is read or the proxy's Timeout elapses.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function titelRegister(<System.Xml.Serialization.XmlElementAttribute("titelRegister", [Namespace]:="http://ws.pcbis.de/")> ByVal titelRegister1 As titelRegister) As <System.Xml.Serialization.XmlElementAttribute("titelRegisterResponse", [Namespace]:="http://ws.pcbis.de/")> titelRegisterResponse
            Dim results() As Object = Me.Invoke("titelRegister", New Object() {titelRegister1})
            Return CType(results(0),titelRegisterResponse)
        End Function
        
        Public Function BegintitelRegister(ByVal titelRegister1 As titelRegister, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("titelRegister", New Object() {titelRegister1}, callback, asyncState)
        End Function
        
        Public Function EndtitelRegister(ByVal asyncResult As System.IAsyncResult) As titelRegisterResponse
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),titelRegisterResponse)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function ola(<System.Xml.Serialization.XmlElementAttribute("ola", [Namespace]:="http://ws.pcbis.de/")> ByVal ola1 As ola) As <System.Xml.Serialization.XmlElementAttribute("olaResponse", [Namespace]:="http://ws.pcbis.de/")> olaResponse
            Dim results() As Object = Me.Invoke("ola", New Object() {ola1})
            Return CType(results(0),olaResponse)
        End Function
        
        Public Function Beginola(ByVal ola1 As ola, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ola", New Object() {ola1}, callback, asyncState)
        End Function
        
        Public Function Endola(ByVal asyncResult As System.IAsyncResult) As olaResponse
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),olaResponse)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function quickOla(<System.Xml.Serialization.XmlElementAttribute("quickOla", [Namespace]:="http://ws.pcbis.de/")> ByVal quickOla1 As quickOla) As <System.Xml.Serialization.XmlElementAttribute("quickOlaResponse", [Namespace]:="http://ws.pcbis.de/")> quickOlaResponse
            Dim results() As Object = Me.Invoke("quickOla", New Object() {quickOla1})
            Return CType(results(0),quickOlaResponse)
        End Function
        
        Public Function BeginquickOla(ByVal quickOla1 As quickOla, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("quickOla", New Object() {quickOla1}, callback, asyncState)
        End Function
        
        Public Function EndquickOla(ByVal asyncResult As System.IAsyncResult) As quickOlaResponse
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),quickOlaResponse)
        End Function
        
        ''' <summary>
        ''' Unlike the other operations, this one sends and receives a plain string, written as the
        ''' text of the checkVersion element and read from the text of checkVersionResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function checkVersion(<System.Xml.Serialization.XmlElementAttribute("checkVersion", [Namespace]:="http://ws.pcbis.de/")> ByVal checkVersion1 As String) As <System.Xml.Serialization.XmlElementAttribute("checkVersionResponse", [Namespace]:="http://ws.pcbis.de/")> String
            Dim results() As Object = Me.Invoke("checkVersion", New Object() {checkVersion1})
            Return CType(results(0),String)
        End Function
        
        Public Function BegincheckVersion(ByVal checkVersion1 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("checkVersion", New Object() {checkVersion1}, callback, asyncState)
        End Function
        
        Public Function EndcheckVersion(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' The structured counterpart of checkVersion: the request carries vnr and an optional
        ''' knvapi flag, and the answer comes back as six text fields in
        ''' checkVersionExtendedResponseType.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function checkVersionExtended(<System.Xml.Serialization.XmlElementAttribute("checkVersionExtended", [Namespace]:="http://ws.pcbis.de/")> ByVal checkVersionExtended1 As checkVersionExtendedType) As <System.Xml.Serialization.XmlElementAttribute("checkVersionExtendedResponse", [Namespace]:="http://ws.pcbis.de/")> checkVersionExtendedResponseType
            Dim results() As Object = Me.Invoke("checkVersionExtended", New Object() {checkVersionExtended1})
            Return CType(results(0),checkVersionExtendedResponseType)
        End Function
        
        Public Function BegincheckVersionExtended(ByVal checkVersionExtended1 As checkVersionExtendedType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("checkVersionExtended", New Object() {checkVersionExtended1}, callback, asyncState)
        End Function
        
        Public Function EndcheckVersionExtended(ByVal asyncResult As System.IAsyncResult) As checkVersionExtendedResponseType
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),checkVersionExtendedResponseType)
        End Function
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Is compares references, not content. Any string that gets past this test must be an
            ' absolute URI, or New Uri throws UriFormatException.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' Nothing and the String.Empty reference count as not local, which lets the
                ' constructor and the Url setter handle an unset Url without parsing it.
                Return false
            End If
            ' Uri supplies the scheme's default port when the string names none, so an http URL
            ' without a port reads as 80 and an https one as 443, both below 1024.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' OrdinalIgnoreCase lets LOCALHOST and localhost match alike, but only that literal
            ' host name counts; an IP address or the machine's own name fails this test.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Request wrapper for login; the login data travels inside its parameter element. These data
    ''' classes only hold values for the XML serializer, and the debugger steps over them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ws.pcbis.de/")>  _
    Public Class login
        
        ''' <summary>
        ''' Holds the LoginIN that becomes the parameter child of the login element. The class adds
        ''' no checks, so whatever is assigned here is sent as is.
        ''' </summary>
        Private parameterField As LoginIN
        
        ''' <summary>
        ''' Unqualified means the child element carries no namespace prefix. IsNullable means a
        ''' Nothing value is written as a nil element instead of being left out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property parameter() As LoginIN
            Get
                Return Me.parameterField
            End Get
            Set
                Me.parameterField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Login data is sent as VKN, Benutzer and Passwort elements in that order. Any member left as
    ''' Nothing is sent as a nil element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ws.pcbis.de/")>  _
    Public Class LoginIN
        
        ''' <summary>
        ''' VKN is a wrapper object rather than a string, so its text is set through VKNType.Value;
        ''' a Nothing wrapper gives a nil VKN element.
        ''' </summary>
        Private vKNField As VKNType
        
        Private benutzerField As String
        
        ''' <summary>
        ''' Stored and sent as the plain text of the Passwort element; this class neither encodes
        ''' nor clears it.
        ''' </summary>
        Private passwortField As String
        
        ''' <summary>
        ''' The serializer writes these properties in declaration order, so moving a property
        ''' changes the element order the service receives.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property VKN() As VKNType
            Get
                Return Me.vKNField
            End Get
            Set
                Me.vKNField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Benutzer is nillable like its siblings, so an unset user name still produces a Benutzer
        ''' element, marked nil.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Benutzer() As String
            Get
                Return Me.benutzerField
            End Get
            Set
                Me.benutzerField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Passwort() As String
            Get
                Return Me.passwortField
            End Get
            Set
                Me.passwortField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The VKN value is written as the element's text content, not as a child element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ws.pcbis.de/")>  _
    Public Class VKNType
        
        ''' <summary>
        ''' Backs Value. When the wrapper exists but Value is Nothing, the VKN element is still
        ''' written, just without text.
        ''' </summary>
        Private valueField As String
        
        ''' <summary>
        ''' XmlText places Value straight between the tags: Value 1234 becomes
        ''' &lt;VKN&gt;1234&lt;/VKN&gt;, with no child element.
        ''' </summary>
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
    
    ''' <summary>
    ''' Response of checkVersionExtended. Every field is text, so ablaufdatum is not parsed as a
    ''' date and any conversion is up to the caller.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ws.pcbis.de/")>  _
    Public Class checkVersionExtendedResponseType
        
        Private vnrField As String
        
        Private statusField As String
        
        Private ablaufdatumField As String
        
        ''' <summary>
        ''' Backs urlneu; the element name url-neu is given on the property attribute, not here.
        ''' </summary>
        Private urlneuField As String
        
        Private vnrneuField As String
        
        Private infoField As String
        
        ''' <summary>
        ''' Every element in this response is nillable and has no Specified flag, so a nil element
        ''' and a missing one both leave Nothing, and callers cannot tell the two apart from this
        ''' class.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property vnr() As String
            Get
                Return Me.vnrField
            End Get
            Set
                Me.vnrField = value
            End Set
        End Property
        
        ''' <summary>
        ''' status is plain text; no enum restricts it here, so any check against expected values is
        ''' left to the caller.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property ablaufdatum() As String
            Get
                Return Me.ablaufdatumField
            End Get
            Set
                Me.ablaufdatumField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A hyphen cannot appear in a member name, so url-neu maps to urlneu and vnr-neu to
        ''' vnrneu. Renaming the property leaves the element name unchanged.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("url-neu", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property urlneu() As String
            Get
                Return Me.urlneuField
            End Get
            Set
                Me.urlneuField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("vnr-neu", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property vnrneu() As String
            Get
                Return Me.vnrneuField
            End Get
            Set
                Me.vnrneuField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property info() As String
            Get
                Return Me.infoField
            End Get
            Set
                Me.infoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Request for checkVersionExtended.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ws.pcbis.de/")>  _
    Public Class checkVersionExtendedType
        
        Private vnrField As String
        
        ''' <summary>
        ''' knvapi is written only when knvapiSpecified is True. If that flag is False, the element
        ''' is omitted even when knvapi holds a value. On read, the serializer sets knvapiSpecified
        ''' when the element is present.
        ''' </summary>
        Private knvapiField As System.Nullable(Of Boolean)
        
        ''' <summary>
        ''' vnr is nillable, so leaving it Nothing still sends a vnr element marked nil, unlike
        ''' knvapi, which can be left out altogether.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property vnr() As String
            Get
                Return Me.vnrField
            End Get
            Set
                Me.vnrField = value
            End Set
        End Property
        
        ''' <summary>
        ''' With knvapiSpecified True, a Nothing value is written as a nil element and a set value
        ''' as true or false, so a request can carry no element, a nil one or a Boolean.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property knvapi() As System.Nullable(Of Boolean)
            Get
                Return Me.knvapiField
            End Get
            Set
                Me.knvapiField = value
            End Set
        End Property
        
        ''' <summary>
        ''' This is hidden from the XML itself; the serializer pairs it with knvapi through the
        ''' Specified suffix.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property knvapiSpecified() As Boolean
            Get
                Return Me.knvapiFieldSpecified
            End Get
            Set
                Me.knvapiFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Defaults to False, so a new request omits knvapi until the caller sets knvapiSpecified,
        ''' even after assigning knvapi.
        ''' </summary>
        Private knvapiFieldSpecified As Boolean
    End Class
    
    ''' <summary>
    ''' Response data with quantities, a Meldenummer and order references. Types here set the
    ''' accepted ranges, and a value outside them fails deserialization of the whole response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.1434"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ws.pcbis.de/")>  _
    Public Class QuickOlaOUT
        
        Private wSVersionField As String
        
        Private bestellnummerField As Bestellnummertyp
        
        ''' <summary>
        ''' Quantities are unsigned, so a negative value in a response cannot be read. Nothing is
        ''' written as a nil element because no Specified flag exists for these.
        ''' </summary>
        Private bestellmengeField As System.Nullable(Of UInteger)
        
        ''' <summary>
        ''' Same unsigned rule as Bestellmenge: a negative quantity in a response fails
        ''' deserialization instead of arriving as Nothing.
        ''' </summary>
        Private lieferbaremengeField As System.Nullable(Of UInteger)
        
        ''' <summary>
        ''' Byte limits Meldenummer to 0 through 255, so a value of 256 or more in a response fails
        ''' deserialization.
        ''' </summary>
        Private meldenummerField As System.Nullable(Of Byte)
        
        ''' <summary>
        ''' Dates and timestamps stay strings, so no culture or format conversion happens on read.
        ''' </summary>
        Private erscheinungsterminField As String
        
        Private auftragsnummerField As String
        
        Private nummerInternField As String
        
        Private timestampInternField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property WSVersion() As String
            Get
                Return Me.wSVersionField
            End Get
            Set
                Me.wSVersionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Bestellnummer is nillable and has no Specified flag, so Nothing is sent as a nil element
        ''' rather than left out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Bestellnummer() As Bestellnummertyp
            Get
                Return Me.bestellnummerField
            End Get
            Set
                Me.bestellnummerField = value
            End Set
        End Property
        
        ''' <summary>
        ''' With no Specified flag, reading Nothing here means the element was either nil or absent.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Bestellmenge() As System.Nullable(Of UInteger)
            Get
                Return Me.bestellmengeField
            End Get
            Set
                Me.bestellmengeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Lieferbaremenge() As System.Nullable(Of UInteger)
            Get
                Return Me.lieferbaremengeField
            End Get
            Set
                Me.lieferbaremengeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Because the type is a nullable Byte, a nil Meldenummer reads as Nothing, while a present
        ''' value must fit 0 to 255.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Meldenummer() As System.Nullable(Of Byte)
            Get
                Return Me.meldenummerField
            End Get
            Set
                Me.meldenummerField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Meldenummer is written only when this is True, even though the element is also declared
        ''' nillable.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property MeldenummerSpecified() As Boolean
            Get
                Return Me.meldenummerFieldSpecified
            End Get
            Set
                Me.meldenummerFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Erscheinungstermin keeps whatever text arrives, so a caller comparing dates must parse
        ''' it with a format it knows.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Erscheinungstermin() As String
            Get
                Return Me.erscheinungsterminField
            End Get
            Set
                Me.erscheinungsterminField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Auftragsnummer and NummerIntern stay strings, so leading zeros in them survive the round
        ''' trip unchanged.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property Auftragsnummer() As String
            Get
                Return Me.auftragsnummerField
            End Get
            Set
                Me.auftragsnummerField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property NummerIntern() As String
            Get
                Return Me.nummerInternField
            End Get
            Set
                Me.nummerInternField = value
            End Set
        End Property
        
        ''' <summary>
        ''' TimestampIntern is text too, so sorting by it compares characters, not points in time.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true)>  _
        Public Property TimestampIntern() As String
            Get
                Return Me.timestampInternField
            End Get
            Set
                Me.timestampInternField = value
            End Set
        End Property
        
        ''' <summary>
        ''' False by default; on read the serializer sets it True when a Meldenummer element
        ''' arrives, so False after reading means none was present.
        ''' </summary>
        Private meldenummerFieldSpecified As Boolean
    End Class
End Namespace
