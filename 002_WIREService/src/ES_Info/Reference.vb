' Acts as a SOAP client for a remote information service by inheriting SoapHttpClientProtocol and
' exposing eight operations. Each operation has a blocking form, which calls Invoke and casts the
' first result, and asynchronous overloads, which call InvokeAsync with a cached completion
' callback. That callback raises the matching Completed event with the results, error,
' cancellation flag and user state. The Url and UseDefaultCredentials properties share a private
' flag, so default credentials switched on automatically for a local endpoint are switched off
' again when the URL moves elsewhere, unless the caller chose them. ESInput is a serializable data
' class that carries the CheckInformation request body.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ES_Info
    
    ''' <summary>
    ''' The binding attribute ties every SoapDocumentMethod below to one named binding, and
    ''' DebuggerStepThrough makes the debugger step over these members instead of into them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="BasicHttpsBinding_IESInfo", [Namespace]:="http://tempuri.org/")>  _
    Public Class BasicHttpsBinding_IESInfo
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion delegates like this one start as Nothing and are created on the first
        ''' asynchronous call of their operation, then reused, so each proxy allocates at most one
        ''' delegate per operation.
        ''' </summary>
        Private CheckInformationOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetVersionTextOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetRenewalTextOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ProductCheckOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidLKOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetLicensingInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ValidatingLKOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReturnLicensingInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True when the credentials choice came from a caller through UseDefaultCredentials, or
        ''' when the constructor found a non-local address; while true, the Url setter never touches
        ''' UseDefaultCredentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Assigning Me.Url here goes through the shadowing setter below, not straight to the base
        ''' property, so the credentials check runs even for the initial address.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = "https://licensing.example/RalratoInfo/ESInfo.svc"
            ' The fixed address is not host localhost with a port of 1024 or above, so
            ' IsLocalFileSystemWebService returns false and the Else branch marks the credentials
            ' setting as explicit.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Setting the shadowing property marks the flag true, so the reset on the
                ' following line must come after it; reversing the two would leave a local
                ' endpoint flagged as explicitly configured.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows is not an override, so code holding this proxy as a SoapHttpClientProtocol
        ''' reaches the base Url directly and skips the credentials logic in this setter.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are dropped only when all three hold: the current address is
                ' local, no caller set credentials, and the new address is not local. For example,
                ' moving from host localhost on port 8080 to any other host turns them off, while
                ' moving between two local addresses keeps them. Because AndAlso short-circuits,
                ' the new value is parsed only when the first two conditions pass.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes through MyBase so the explicit flag stays false, and a later move
                    ' back to a local address still behaves as not configured by a caller.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The base URL changes only after the check, because the check has to read the old
                ' address from MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment through this property, even one that repeats the current value, marks the
        ''' setting explicit and turns off the automatic reset in the Url setter for the rest of the
        ''' proxy's life.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each event fires from its On...OperationCompleted handler only if at least one handler
        ''' is attached. With no handlers, the results, including any error, are dropped without
        ''' notice.
        ''' </summary>
        Public Event CheckInformationCompleted As CheckInformationCompletedEventHandler
        
        Public Event GetVersionTextCompleted As GetVersionTextCompletedEventHandler
        
        Public Event GetRenewalTextCompleted As GetRenewalTextCompletedEventHandler
        
        Public Event ProductCheckCompleted As ProductCheckCompletedEventHandler
        
        Public Event ValidLKCompleted As ValidLKCompletedEventHandler
        
        Public Event GetLicensingInfoCompleted As GetLicensingInfoCompletedEventHandler
        
        Public Event ValidatingLKCompleted As ValidatingLKCompletedEventHandler
        
        Public Event ReturnLicensingInfoCompleted As ReturnLicensingInfoCompletedEventHandler
        
        ''' <summary>
        ''' Document/literal with wrapped parameters puts the argument inside an element named after
        ''' the operation, and the first string is the SOAP action header. IsNullable makes a
        ''' Nothing argument go out as a nil element rather than being left out.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IESInfo/CheckInformation", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckInformation(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal oESInfo As ESInput) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ESOutput
            ' Invoke serializes the argument, sends the request and blocks until the reply is
            ' deserialized. A SOAP fault comes back as a thrown SoapException, not as a result.
            Dim results() As Object = Me.Invoke("CheckInformation", New Object() {oESInfo})
            ' The operation has no out parameters, so the return value is the only entry in
            ' results. A nil response element yields Nothing here rather than an exception.
            Return CType(results(0),ESOutput)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as the user state, so a call made this way cannot be told apart from
        ''' other such calls in the completion event or singled out for CancelAsync.
        ''' </summary>
        Public Overloads Sub CheckInformationAsync(ByVal oESInfo As ESInput)
            Me.CheckInformationAsync(oESInfo, Nothing)
        End Sub
        
        Public Overloads Sub CheckInformationAsync(ByVal oESInfo As ESInput, ByVal userState As Object)
            ' The nil check keeps one delegate per proxy. Every asynchronous CheckInformation
            ' call, whatever its user state, completes through the same handler.
            If (Me.CheckInformationOperationCompleted Is Nothing) Then
                Me.CheckInformationOperationCompleted = AddressOf Me.OnCheckInformationOperationCompleted
            End If
            ' InvokeAsync returns at once and later runs the callback with an
            ' InvokeCompletedEventArgs. The callback is a SendOrPostCallback, so it is delivered
            ' through the synchronization context captured when the call started.
            Me.InvokeAsync("CheckInformation", New Object() {oESInfo}, Me.CheckInformationOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckInformationOperationCompleted(ByVal arg As Object)
            ' CheckInformationCompletedEvent is the hidden delegate field Visual Basic creates for
            ' the event, so reading it tests whether any handler is attached without raising the
            ' event.
            If (Not (Me.CheckInformationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The whole Results array, the Error, the Cancelled flag and the caller's
                ' UserState are handed to the event arguments unchanged. A handler should check
                ' Error before reading the result, because a failed call arrives through this same
                ' path.
                RaiseEvent CheckInformationCompleted(Me, New CheckInformationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same wrapped document/literal pattern as CheckInformation, but the request is a
        ''' VersionInfo and the reply is an ES_ReturnInfo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IESInfo/GetVersionText", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVersionText(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal oCompanyInput As VersionInfo) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ES_ReturnInfo
            ' The argument array has one element in the order of the service's parameter list.
            ' Adding or reordering parameters means changing this array and the asynchronous
            ' version together.
            Dim results() As Object = Me.Invoke("GetVersionText", New Object() {oCompanyInput})
            Return CType(results(0),ES_ReturnInfo)
        End Function
        
        Public Overloads Sub GetVersionTextAsync(ByVal oCompanyInput As VersionInfo)
            Me.GetVersionTextAsync(oCompanyInput, Nothing)
        End Sub
        
        Public Overloads Sub GetVersionTextAsync(ByVal oCompanyInput As VersionInfo, ByVal userState As Object)
            If (Me.GetVersionTextOperationCompleted Is Nothing) Then
                Me.GetVersionTextOperationCompleted = AddressOf Me.OnGetVersionTextOperationCompleted
            End If
            Me.InvokeAsync("GetVersionText", New Object() {oCompanyInput}, Me.GetVersionTextOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetVersionTextOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetVersionTextCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetVersionTextCompleted(Me, New GetVersionTextCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' GetRenewalText takes a CompanyInput but returns the same ES_ReturnInfo type as
        ''' GetVersionText, so the two replies are read the same way.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IESInfo/GetRenewalText", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRenewalText(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal oCompanyInput As CompanyInput) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ES_ReturnInfo
            Dim results() As Object = Me.Invoke("GetRenewalText", New Object() {oCompanyInput})
            Return CType(results(0),ES_ReturnInfo)
        End Function
        
        Public Overloads Sub GetRenewalTextAsync(ByVal oCompanyInput As CompanyInput)
            Me.GetRenewalTextAsync(oCompanyInput, Nothing)
        End Sub
        
        Public Overloads Sub GetRenewalTextAsync(ByVal oCompanyInput As CompanyInput, ByVal userState As Object)
            If (Me.GetRenewalTextOperationCompleted Is Nothing) Then
                Me.GetRenewalTextOperationCompleted = AddressOf Me.OnGetRenewalTextOperationCompleted
            End If
            Me.InvokeAsync("GetRenewalText", New Object() {oCompanyInput}, Me.GetRenewalTextOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetRenewalTextOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetRenewalTextCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetRenewalTextCompleted(Me, New GetRenewalTextCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ProductCheck, ValidLK and ValidatingLK all return a plain string. A nil reply element
        ''' becomes Nothing, so callers comparing the result must handle Nothing as well as empty
        ''' text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IESInfo/ProductCheck", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProductCheck(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal oCompanyInput As CompanyInput) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> String
            Dim results() As Object = Me.Invoke("ProductCheck", New Object() {oCompanyInput})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ProductCheckAsync(ByVal oCompanyInput As CompanyInput)
            Me.ProductCheckAsync(oCompanyInput, Nothing)
        End Sub
        
        Public Overloads Sub ProductCheckAsync(ByVal oCompanyInput As CompanyInput, ByVal userState As Object)
            If (Me.ProductCheckOperationCompleted Is Nothing) Then
                Me.ProductCheckOperationCompleted = AddressOf Me.OnProductCheckOperationCompleted
            End If
            Me.InvokeAsync("ProductCheck", New Object() {oCompanyInput}, Me.ProductCheckOperationCompleted, userState)
        End Sub
        
        Private Sub OnProductCheckOperationCompleted(ByVal arg As Object)
            If (Not (Me.ProductCheckCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ProductCheckCompleted(Me, New ProductCheckCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ValidLK and ValidatingLK take identical input and return the same type. Only the
        ''' operation name and SOAP action string below tell them apart on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IESInfo/ValidLK", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidLK(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal oCompanyInput As CompanyInput) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> String
            Dim results() As Object = Me.Invoke("ValidLK", New Object() {oCompanyInput})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ValidLKAsync(ByVal oCompanyInput As CompanyInput)
            Me.ValidLKAsync(oCompanyInput, Nothing)
        End Sub
        
        Public Overloads Sub ValidLKAsync(ByVal oCompanyInput As CompanyInput, ByVal userState As Object)
            If (Me.ValidLKOperationCompleted Is Nothing) Then
                Me.ValidLKOperationCompleted = AddressOf Me.OnValidLKOperationCompleted
            End If
            Me.InvokeAsync("ValidLK", New Object() {oCompanyInput}, Me.ValidLKOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidLKOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidLKCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidLKCompleted(Me, New ValidLKCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The reply is an XML array whose items belong to the data-contract namespace named in
        ''' XmlArrayItem. A nil array comes back as Nothing, while an empty array element comes back
        ''' as a zero-length array, so callers must handle both before indexing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IESInfo/GetLicensingInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLicensingInfo(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal oCompanyInput As CompanyInput) As <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true), System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/RalratoInfo")> LicensingInfo()
            Dim results() As Object = Me.Invoke("GetLicensingInfo", New Object() {oCompanyInput})
            ' CType casts the deserialized array directly. The item type and namespace in the
            ' attributes above must match the service, or deserialization fails inside Invoke
            ' before this line runs.
            Return CType(results(0),LicensingInfo())
        End Function
        
        Public Overloads Sub GetLicensingInfoAsync(ByVal oCompanyInput As CompanyInput)
            Me.GetLicensingInfoAsync(oCompanyInput, Nothing)
        End Sub
        
        Public Overloads Sub GetLicensingInfoAsync(ByVal oCompanyInput As CompanyInput, ByVal userState As Object)
            If (Me.GetLicensingInfoOperationCompleted Is Nothing) Then
                Me.GetLicensingInfoOperationCompleted = AddressOf Me.OnGetLicensingInfoOperationCompleted
            End If
            Me.InvokeAsync("GetLicensingInfo", New Object() {oCompanyInput}, Me.GetLicensingInfoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per completed asynchronous call. As with the other operations, the Completed
        ''' event is raised only if a handler is attached when the call finishes, not when it
        ''' started.
        ''' </summary>
        Private Sub OnGetLicensingInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLicensingInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLicensingInfoCompleted(Me, New GetLicensingInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IESInfo/ValidatingLK", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidatingLK(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal oCompanyInput As CompanyInput) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> String
            Dim results() As Object = Me.Invoke("ValidatingLK", New Object() {oCompanyInput})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ValidatingLKAsync(ByVal oCompanyInput As CompanyInput)
            Me.ValidatingLKAsync(oCompanyInput, Nothing)
        End Sub
        
        Public Overloads Sub ValidatingLKAsync(ByVal oCompanyInput As CompanyInput, ByVal userState As Object)
            If (Me.ValidatingLKOperationCompleted Is Nothing) Then
                Me.ValidatingLKOperationCompleted = AddressOf Me.OnValidatingLKOperationCompleted
            End If
            Me.InvokeAsync("ValidatingLK", New Object() {oCompanyInput}, Me.ValidatingLKOperationCompleted, userState)
        End Sub
        
        Private Sub OnValidatingLKOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidatingLKCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidatingLKCompleted(Me, New ValidatingLKCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The only operation whose request is a bare string rather than a data object. IsNullable
        ''' lets Nothing go out as a nil element. The reply has the same array shape as
        ''' GetLicensingInfo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IESInfo/ReturnLicensingInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReturnLicensingInfo(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal sID As String) As <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true), System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/RalratoInfo")> LicensingInfo()
            Dim results() As Object = Me.Invoke("ReturnLicensingInfo", New Object() {sID})
            Return CType(results(0),LicensingInfo())
        End Function
        
        Public Overloads Sub ReturnLicensingInfoAsync(ByVal sID As String)
            Me.ReturnLicensingInfoAsync(sID, Nothing)
        End Sub
        
        ''' <summary>
        ''' All asynchronous overloads share the same pattern, so a change to how completion is
        ''' reported has to be repeated in each of the eight operations.
        ''' </summary>
        Public Overloads Sub ReturnLicensingInfoAsync(ByVal sID As String, ByVal userState As Object)
            If (Me.ReturnLicensingInfoOperationCompleted Is Nothing) Then
                Me.ReturnLicensingInfoOperationCompleted = AddressOf Me.OnReturnLicensingInfoOperationCompleted
            End If
            Me.InvokeAsync("ReturnLicensingInfo", New Object() {sID}, Me.ReturnLicensingInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnReturnLicensingInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ReturnLicensingInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ReturnLicensingInfoCompleted(Me, New ReturnLicensingInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class, which cancels the pending call started with this same
        ''' userState object. The call's completion handler still runs, reporting Cancelled, so
        ''' handlers should check that flag.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Treats an address as local only when its host is localhost, compared without regard to
        ''' case, and its port is 1024 or higher. For example, localhost on port 8080 gives true,
        ''' while localhost on port 80 or a numeric loopback address gives false, because the host
        ''' is compared as text.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' A missing address counts as not local, which lets the Url setter's check run
                ' before any address has been assigned.
                Return false
            End If
            ' The Uri constructor throws for relative or malformed text. Because the setter calls
            ' this method before storing the value, such an exception leaves the old URL in place.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Serializable and XML-typed in the data-contract namespace, so its public properties become
    ''' child elements of the CheckInformation request. A renamed property changes the element name
    ''' the service receives.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/RalratoInfo")>  _
    Public Class ESInput
        
        ''' <summary>
        ''' Backing fields hold exactly what callers assign. No property trims, validates or
        ''' defaults its value, so whatever is set is what is serialized.
        ''' </summary>
        Private cMConsoleIDField As String
        
        Private companyNameField As String
        
        Private lkField As String
        
        Private productField As String
        
        Private ringCodeField As String
        
        Private versionField As String
        
        ''' <summary>
        ''' IsNullable on every property means an unset value goes out as a nil element instead of
        ''' being omitted. The service therefore always receives all six elements, in the order the
        ''' properties are declared here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CMConsoleID() As String
            Get
                Return Me.cMConsoleIDField
            End Get
            Set
                Me.cMConsoleIDField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CompanyName() As String
            Get
                Return Me.companyNameField
            End Get
            Set
                Me.companyNameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' LK is sent as given, with no format check in this class. Any rules on its content are
        ''' enforced, if at all, by the service.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property LK() As String
            Get
                Return Me.lkField
            End Get
            Set
                Me.lkField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Product() As String
            Get
                Return Me.productField
            End Get
            Set
                Me.productField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property RingCode() As String
            Get
                Return Me.ringCodeField
            End Get
            Set
                Me.ringCodeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Version is free text in this class, not a parsed version number, so comparisons or
        ''' formatting are left to the caller or the service.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
    End Class
    
End Namespace
