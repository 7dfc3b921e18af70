' Client proxy for a SOAP web service with eight operations. It extends the framework's
' SoapHttpClientProtocol, so serialization, HTTP transport and fault handling all come from the
' base class. Each operation has three parts: a blocking call that sends the request through
' Invoke and casts the first result, an async overload pair that starts InvokeAsync with a
' callback field, and a private completion handler that raises a typed Completed event. The Url
' and UseDefaultCredentials properties shadow the base ones and share one flag. Together they
' switch default credentials on for a local endpoint and back off when the proxy is pointed
' somewhere else, unless a caller set credentials itself.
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
    ''' DebuggerStepThrough makes the debugger step over these members instead of into them.
    ''' WebServiceBinding names the binding that the SOAP method attributes below belong to.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="BasicHttpBinding_IESInfo", [Namespace]:="http://tempuri.org/")>  _
    Public Class BasicHttpBinding_IESInfo
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each of these callback fields stays Nothing until its operation is first called
        ''' asynchronously, and is then reused for every later async call of that operation.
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
        ''' False only when the constructor found a local endpoint and turned default credentials on
        ''' itself. Any assignment through the shadowing UseDefaultCredentials property sets it to
        ''' True.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' Assigning through Me.Url runs the shadowing setter rather than the base property. At
            ' this point the flag is still False, so the setter's outcome depends only on the
            ' previous and new URLs.
            Me.Url = My.MySettings.Default.WIRE_Service_ES_Info_ESInfo
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowing property, which sets the flag to True. The next
                ' line must run after it to put the flag back to False, or later Url changes would
                ' never turn these credentials off.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' Marks the credential choice as explicit, so the Url setter never changes
                ' UseDefaultCredentials for a proxy that started with a non-local endpoint.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Declared Shadows, not Overrides, so this logic runs only when Url is used through a
        ''' BasicHttpBinding_IESInfo reference. Code holding the object as SoapHttpClientProtocol
        ''' reaches the base property directly and skips it.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the flag stays False and a later switch
                    ' back and forth is still handled the same way.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any caller assignment here, even of the current value, marks credentials as explicit and
        ''' stops the Url setter from changing them afterwards.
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
        ''' These events are raised by the private completion handlers below. If nothing is
        ''' subscribed, the completed result of an async call is silently dropped.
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
        ''' Document/literal with wrapped parameters. The request body is one element named after
        ''' the operation, in the request namespace, holding one child element per parameter. The
        ''' SOAP action string must match the service's exactly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IESInfo/CheckInformation", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckInformation(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal oESInfo As ESInput) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ESOutput
            ' Invoke blocks until the response arrives, or throws, for example a SoapException
            ' when the service returns a fault. The return value is the first entry of the result
            ' array.
            Dim results() As Object = Me.Invoke("CheckInformation", New Object() {oESInfo})
            ' Because the return element is nillable, a nil response yields Nothing here rather
            ' than an exception.
            Return CType(results(0),ESOutput)
        End Function
        
        Public Overloads Sub CheckInformationAsync(ByVal oESInfo As ESInput)
            ' Passes Nothing as userState. The InvokeAsync call in the overload below hands
            ' userState back unchanged in the completion arguments, and CancelAsync takes the same
            ' kind of value.
            Me.CheckInformationAsync(oESInfo, Nothing)
        End Sub
        
        Public Overloads Sub CheckInformationAsync(ByVal oESInfo As ESInput, ByVal userState As Object)
            ' Created lazily on the first async call and kept, so repeated calls do not allocate a
            ' new delegate each time.
            If (Me.CheckInformationOperationCompleted Is Nothing) Then
                Me.CheckInformationOperationCompleted = AddressOf Me.OnCheckInformationOperationCompleted
            End If
            ' Returns at once. The base class runs the callback when the call finishes, posting it
            ' through the synchronization context captured when the call started, so a UI caller
            ' gets the event on its own thread.
            Me.InvokeAsync("CheckInformation", New Object() {oESInfo}, Me.CheckInformationOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckInformationOperationCompleted(ByVal arg As Object)
            ' CheckInformationCompletedEvent is the hidden backing field Visual Basic creates for
            ' the event. It is Nothing while no handler is attached, and the event args are built
            ' only when one is.
            If (Not (Me.CheckInformationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A failure is not thrown here. It travels in the Error property of the event
                ' args, so handlers have to check Error and Cancelled before using the result.
                RaiseEvent CheckInformationCompleted(Me, New CheckInformationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same blocking, async and completion pattern as CheckInformation, but the input type is
        ''' VersionInfo instead of CompanyInput.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IESInfo/GetVersionText", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVersionText(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal oCompanyInput As VersionInfo) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ES_ReturnInfo
            Dim results() As Object = Me.Invoke("GetVersionText", New Object() {oCompanyInput})
            ' Returns the same ES_ReturnInfo type as GetRenewalText, so callers can read both
            ' texts the same way.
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
        ''' The rest of the operations use this same three-part pattern, each with its own callback
        ''' field and event.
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
        ''' Returns a plain String, so the response element carries the text directly and a nil
        ''' element gives Nothing.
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
        ''' ValidLK and ValidatingLK below take the same input and return String, but they are
        ''' separate SOAP actions on the service.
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
        ''' The result is an array. XmlArray names the wrapping element, and XmlArrayItem places
        ''' each item element in a different namespace from the request namespace. Items in any
        ''' other namespace would not be read into the array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IESInfo/GetLicensingInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLicensingInfo(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal oCompanyInput As CompanyInput) As <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true), System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/RalratoInfo")> LicensingInfo()
            Dim results() As Object = Me.Invoke("GetLicensingInfo", New Object() {oCompanyInput})
            ' A nil array element gives Nothing, which callers must tell apart from an empty
            ' array.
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
        
        Private Sub OnGetLicensingInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLicensingInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLicensingInfoCompleted(Me, New GetLicensingInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same shape as ValidLK, with its own SOAP action, callback field and Completed event.
        ''' </summary>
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
        ''' This is the only operation whose input is a bare string rather than an input object. It
        ''' returns the same LicensingInfo array shape as GetLicensingInfo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IESInfo/ReturnLicensingInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReturnLicensingInfo(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal sID As String) As <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true), System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/RalratoInfo")> LicensingInfo()
            Dim results() As Object = Me.Invoke("ReturnLicensingInfo", New Object() {sID})
            Return CType(results(0),LicensingInfo())
        End Function
        
        Public Overloads Sub ReturnLicensingInfoAsync(ByVal sID As String)
            Me.ReturnLicensingInfoAsync(sID, Nothing)
        End Sub
        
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
        ''' Shadows the base method only to expose it on this type. Cancellation matches a pending
        ''' async call by the userState it was started with.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether a URL counts as a local development endpoint. The constructor and the
        ''' Url setter use the answer to decide whether default credentials should be switched on or
        ''' off.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' "Is" compares references, so this catches Nothing and the String.Empty instance
            ' itself. Any other empty string goes on to the Uri constructor.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' The Uri constructor throws UriFormatException for a relative or malformed string.
            ' Such a URL therefore makes the constructor or the Url setter throw instead of
            ' returning False.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Anything that is not localhost on a port of 1024 or higher counts as remote.
            Return false
        End Function
    End Class
    
End Namespace
