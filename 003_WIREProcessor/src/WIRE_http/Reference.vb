' Client proxy for one SOAP operation, GetWarrantyData, which sends a WIREInputData record to the
' address held in application settings and returns a WIREOutputData record. WIRE_Service offers a
' blocking call and an event-based asynchronous call. Both go through the base
' SoapHttpClientProtocol, which serializes the request with XmlSerializer and parses the reply.
' The asynchronous path keeps one reusable callback and reports through GetWarrantyDataCompleted,
' whose arguments rethrow any failure when Result is read. Url and UseDefaultCredentials are
' shadowed so that default credentials switched on automatically for a localhost service are
' switched off again when the address moves elsewhere, unless the caller chose them.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WIRE_http
    
    ''' <summary>
    ''' Inherits the HTTP transport, timeout, proxy and credential handling of
    ''' SoapHttpClientProtocol, and adds only the one operation and the credential bookkeeping tied
    ''' to Url.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="BasicHttpBinding_IWIRE_Service", [Namespace]:="http://tempuri.org/")>  _
    Public Class WIRE_Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created on the first asynchronous call and reused for all later ones, so every
        ''' InvokeAsync reports back through OnGetWarrantyDataOperationCompleted.
        ''' </summary>
        Private GetWarrantyDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Becomes True once the caller, or the constructor for a non-local address, has settled
        ''' the credential setting. While it is False, the Url setter may clear default credentials
        ''' that the constructor turned on by itself.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' Assigning through Me.Url runs the shadowed setter. At that point MyBase.Url is still
            ' Nothing, so the local check returns False and the credentials stay as they are.
            Me.Url = My.MySettings.Default.WIREProcessor_WIRE_http_WIRE_Service
            ' An address with host localhost on a port of 1024 or more gets default credentials
            ' automatically.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' This must come after the line above. Assigning Me.UseDefaultCredentials sets the
                ' flag to True, and resetting it here keeps the setting counted as automatic, so a
                ' later Url change can undo it.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' The address is not local, so the setting is marked explicit and later Url
                ' changes never alter it.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' This is Shadows, not Overrides, so the logic runs only through a WIRE_Service reference.
        ''' Code holding the object as SoapHttpClientProtocol sets the base Url directly and skips
        ''' the credential check.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current address is local, credentials were
                ' turned on automatically, and the new address is not local. For example, moving
                ' from localhost port 8080 to a remote host clears default credentials, while
                ' moving to localhost port 9000 keeps them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the explicit flag stays False.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The address is stored last, because the check above must read the old one
                ' through MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Any assignment, even of the current value, makes the setting the caller's choice
                ' from then on.
                MyBase.UseDefaultCredentials = value
                ' Once this is True, the Url setter no longer touches credentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised once for each finished asynchronous call, including failed and cancelled ones.
        ''' Handlers read the outcome from the event arguments instead of catching an exception.
        ''' </summary>
        Public Event GetWarrantyDataCompleted As GetWarrantyDataCompletedEventHandler
        
        ''' <summary>
        ''' Sends a document/literal wrapped request. The argument becomes a WIREInfo child of a
        ''' wrapper element named after the operation, and the SOAP action header names the
        ''' operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWIRE_Service/GetWarrantyData", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWarrantyData(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal WIREInfo As WIREInputData) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> WIREOutputData
            ' Invoke blocks until the reply arrives. A fault from the service surfaces as
            ' SoapException and a transport failure as WebException, so nothing is returned in
            ' those cases. A Nothing argument goes out as a nil element because of IsNullable.
            Dim results() As Object = Me.Invoke("GetWarrantyData", New Object() {WIREInfo})
            ' The single return value is at index 0. A nil response element gives Nothing here.
            Return CType(results(0),WIREOutputData)
        End Function
        
        Public Overloads Sub GetWarrantyDataAsync(ByVal WIREInfo As WIREInputData)
            ' Without a userState, this call cannot be singled out later by CancelAsync.
            Me.GetWarrantyDataAsync(WIREInfo, Nothing)
        End Sub
        
        Public Overloads Sub GetWarrantyDataAsync(ByVal WIREInfo As WIREInputData, ByVal userState As Object)
            ' The delegate is created lazily, so after the first call the same instance is passed
            ' every time.
            If (Me.GetWarrantyDataOperationCompleted Is Nothing) Then
                Me.GetWarrantyDataOperationCompleted = AddressOf Me.OnGetWarrantyDataOperationCompleted
            End If
            ' Returns at once. The base class posts the callback through the synchronization
            ' context current when the call began, so on a UI thread the handlers run on that
            ' thread.
            Me.InvokeAsync("GetWarrantyData", New Object() {WIREInfo}, Me.GetWarrantyDataOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns the base class's generic completion arguments into the typed
        ''' GetWarrantyDataCompletedEventArgs.
        ''' </summary>
        Private Sub OnGetWarrantyDataOperationCompleted(ByVal arg As Object)
            ' GetWarrantyDataCompletedEvent is the hidden delegate field Visual Basic creates for
            ' the event. Checking it skips building arguments when no handler is attached.
            If (Not (Me.GetWarrantyDataCompletedEvent) Is Nothing) Then
                ' The base class hands this callback an InvokeCompletedEventArgs, so the cast
                ' holds.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed on unchanged. When Error is
                ' set, reading Result on the new object throws instead of returning data.
                RaiseEvent GetWarrantyDataCompleted(Me, New GetWarrantyDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending call started with the same userState. Its completion handler still
        ''' runs, with Cancelled set to True.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an address counts as a local service. It qualifies only when the host is
        ''' named localhost, compared without case, and the port is 1024 or more.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing, or the shared String.Empty instance, returns False before any parsing.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed address makes the Uri constructor throw UriFormatException,
            ' so a bad setting fails in the constructor or in the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' For example, an http address with host LocalHost and port 8080 gives True. The same
            ' host without a port uses 80 for http or 443 for https and gives False. The numeric
            ' loopback address gives False on any port, because only the host name text is
            ' compared.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Request record. XmlSerializer writes each public property as an element named exactly like
    ''' the property, in declaration order, under the namespace given here. Renaming or reordering
    ''' properties therefore changes the message the service receives.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/WIRE_Service")>  _
    Public Class WIREInputData
        
        ''' <summary>
        ''' These are plain backing fields. No validation or trimming happens anywhere in the class,
        ''' so values go out as set.
        ''' </summary>
        Private companyField As String
        
        Private deviceTypeField As String
        
        Private lKeyField As String
        
        Private wIR_VersionField As String
        
        Private sBBSNField As String
        
        Private sBIOSDateField As String
        
        Private sBIOSSNField As String
        
        Private sESNField As String
        
        Private sFlagsField As String
        
        Private sIMEIField As String
        
        Private sMSSysModelField As String
        
        Private sManufacturerField As String
        
        Private sModelField As String
        
        Private sSecondModelField As String
        
        Private sSerialNumberField As String
        
        ''' <summary>
        ''' IsNullable makes a property left at Nothing appear as an element marked nil instead of
        ''' being omitted. The same holds for every string property below.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Company() As String
            Get
                Return Me.companyField
            End Get
            Set
                Me.companyField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DeviceType() As String
            Get
                Return Me.deviceTypeField
            End Get
            Set
                Me.deviceTypeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property LKey() As String
            Get
                Return Me.lKeyField
            End Get
            Set
                Me.lKeyField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property WIR_Version() As String
            Get
                Return Me.wIR_VersionField
            End Get
            Set
                Me.wIR_VersionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The declaration order is ordinal alphabetical, with the capitalised names first and then
        ''' the names starting with a lowercase s. Keep that order when adding a property.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sBBSN() As String
            Get
                Return Me.sBBSNField
            End Get
            Set
                Me.sBBSNField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sBIOSDate() As String
            Get
                Return Me.sBIOSDateField
            End Get
            Set
                Me.sBIOSDateField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sBIOSSN() As String
            Get
                Return Me.sBIOSSNField
            End Get
            Set
                Me.sBIOSSNField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sESN() As String
            Get
                Return Me.sESNField
            End Get
            Set
                Me.sESNField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sFlags() As String
            Get
                Return Me.sFlagsField
            End Get
            Set
                Me.sFlagsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sIMEI() As String
            Get
                Return Me.sIMEIField
            End Get
            Set
                Me.sIMEIField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sMSSysModel() As String
            Get
                Return Me.sMSSysModelField
            End Get
            Set
                Me.sMSSysModelField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sManufacturer() As String
            Get
                Return Me.sManufacturerField
            End Get
            Set
                Me.sManufacturerField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sModel() As String
            Get
                Return Me.sModelField
            End Get
            Set
                Me.sModelField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sSecondModel() As String
            Get
                Return Me.sSecondModelField
            End Get
            Set
                Me.sSecondModelField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sSerialNumber() As String
            Get
                Return Me.sSerialNumberField
            End Get
            Set
                Me.sSerialNumberField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Reply record filled by XmlSerializer from the response body. Elements missing from the reply
    ''' leave strings as Nothing and value types at their defaults.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/WIRE_Service")>  _
    Public Class WIREOutputData
        
        ''' <summary>
        ''' bVPC and iDataSourceCheck are value types, so each has a companion Specified flag
        ''' recording whether its element was actually present.
        ''' </summary>
        Private bVPCField As Boolean
        
        Private bVPCFieldSpecified As Boolean
        
        Private iDataSourceCheckField As Integer
        
        Private iDataSourceCheckFieldSpecified As Boolean
        
        Private sDescriptionField As String
        
        Private sHWDeliverablesField As String
        
        Private sHWEndDateField As String
        
        Private sHWServiceField As String
        
        Private sHWServiceLevelField As String
        
        Private sHWStartDateField As String
        
        Private sHWStatusField As String
        
        Private sLineField As String
        
        Private sManufacturerField As String
        
        Private sModelField As String
        
        Private sSWDeliverablesField As String
        
        Private sSWEndDateField As String
        
        Private sSWServiceField As String
        
        Private sSWServiceLevelField As String
        
        Private sSWStartDateField As String
        
        Private sSWStatusField As String
        
        Private sSecondModelField As String
        
        Private sSerialNumberField As String
        
        Private sStatusField As String
        
        ''' <summary>
        ''' Without the Specified flag, a missing element leaves this False, which looks the same as
        ''' a real False; check bVPCSpecified before trusting it.
        ''' </summary>
        Public Property bVPC() As Boolean
            Get
                Return Me.bVPCField
            End Get
            Set
                Me.bVPCField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps this flag out of the XML. XmlSerializer recognises the
        ''' name-plus-Specified pattern: it sets the flag to True when the element is read, and when
        ''' serializing it writes bVPC only if the flag is True.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property bVPCSpecified() As Boolean
            Get
                Return Me.bVPCFieldSpecified
            End Get
            Set
                Me.bVPCFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' For example, a reply without this element yields 0 with iDataSourceCheckSpecified False,
        ''' while an element containing 0 yields 0 with the flag True.
        ''' </summary>
        Public Property iDataSourceCheck() As Integer
            Get
                Return Me.iDataSourceCheckField
            End Get
            Set
                Me.iDataSourceCheckField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same Specified pattern as bVPCSpecified, applied to iDataSourceCheck.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property iDataSourceCheckSpecified() As Boolean
            Get
                Return Me.iDataSourceCheckFieldSpecified
            End Get
            Set
                Me.iDataSourceCheckFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Every string property from here on is nullable, so a nil element in the reply arrives as
        ''' Nothing. Callers should test for Nothing before using the value.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sDescription() As String
            Get
                Return Me.sDescriptionField
            End Get
            Set
                Me.sDescriptionField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sHWDeliverables() As String
            Get
                Return Me.sHWDeliverablesField
            End Get
            Set
                Me.sHWDeliverablesField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Dates travel as plain strings; no parsing or format check happens here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sHWEndDate() As String
            Get
                Return Me.sHWEndDateField
            End Get
            Set
                Me.sHWEndDateField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sHWService() As String
            Get
                Return Me.sHWServiceField
            End Get
            Set
                Me.sHWServiceField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sHWServiceLevel() As String
            Get
                Return Me.sHWServiceLevelField
            End Get
            Set
                Me.sHWServiceLevelField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sHWStartDate() As String
            Get
                Return Me.sHWStartDateField
            End Get
            Set
                Me.sHWStartDateField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sHWStatus() As String
            Get
                Return Me.sHWStatusField
            End Get
            Set
                Me.sHWStatusField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sLine() As String
            Get
                Return Me.sLineField
            End Get
            Set
                Me.sLineField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sManufacturer() As String
            Get
                Return Me.sManufacturerField
            End Get
            Set
                Me.sManufacturerField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sModel() As String
            Get
                Return Me.sModelField
            End Get
            Set
                Me.sModelField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sSWDeliverables() As String
            Get
                Return Me.sSWDeliverablesField
            End Get
            Set
                Me.sSWDeliverablesField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sSWEndDate() As String
            Get
                Return Me.sSWEndDateField
            End Get
            Set
                Me.sSWEndDateField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sSWService() As String
            Get
                Return Me.sSWServiceField
            End Get
            Set
                Me.sSWServiceField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sSWServiceLevel() As String
            Get
                Return Me.sSWServiceLevelField
            End Get
            Set
                Me.sSWServiceLevelField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sSWStartDate() As String
            Get
                Return Me.sSWStartDateField
            End Get
            Set
                Me.sSWStartDateField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sSWStatus() As String
            Get
                Return Me.sSWStatusField
            End Get
            Set
                Me.sSWStatusField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sSecondModel() As String
            Get
                Return Me.sSecondModelField
            End Get
            Set
                Me.sSecondModelField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sSerialNumber() As String
            Get
                Return Me.sSerialNumberField
            End Get
            Set
                Me.sSerialNumberField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Last element in the sequence. As in the request record, properties follow the ordinal
        ''' alphabetical order of their names.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sStatus() As String
            Get
                Return Me.sStatusField
            End Get
            Set
                Me.sStatusField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Event arguments for GetWarrantyDataCompleted. The AsyncCompletedEventArgs base holds the
    ''' error, the cancellation flag and the user state.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetWarrantyDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The raw return values handed over by the proxy; only index 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly, such as the proxy's completion callback, creates
        ''' these arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WIREOutputData
            Get
                ' Throws before any data is touched: a TargetInvocationException wrapping Error
                ' when the call failed, or InvalidOperationException when it was cancelled.
                ' Handlers should test Error and Cancelled first.
                Me.RaiseExceptionIfNecessary
                ' Reached only for a successful call. Index 0 is the reply's WIREOutputData, which
                ' is Nothing if the response element was nil.
                Return CType(Me.results(0),WIREOutputData)
            End Get
        End Property
    End Class
    
End Namespace
