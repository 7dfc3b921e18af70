' SOAP client for the GetWarrantyData operation, posting a WIREInputData request to the address in
' the WIREProcessor_WIRO_httpss_WIRE_Service setting and returning the decoded WIREOutputData.
' WIRE_Service exposes a synchronous call and an event-based asynchronous call that share the base
' SoapHttpClientProtocol's XmlSerializer plumbing. The asynchronous path caches one completion
' delegate and raises GetWarrantyDataCompleted with arguments that rethrow errors when Result is
' read. A private flag ties the shadowed Url and UseDefaultCredentials together, so credentials
' enabled automatically for a localhost service are dropped when the address moves off that host,
' unless the caller set them.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WIRO_https
    
    ''' <summary>
    ''' The base class handles HTTP transport, timeouts, proxies and credentials. This class adds
    ''' only the operation itself and the credential bookkeeping linked to Url.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="BasicHttpBinding_IWIRE_Service", [Namespace]:="http://tempuri.org/")>  _
    Public Class WIRE_Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Stays Nothing until the first asynchronous call, then holds the single delegate that
        ''' every later InvokeAsync reuses.
        ''' </summary>
        Private GetWarrantyDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' While False, a credential setting made automatically by the constructor may still be
        ''' reverted by the Url setter. Any explicit assignment, or a non-local starting address,
        ''' sets it to True.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' The address comes from application settings and passes through the shadowed Url
            ' setter. Because MyBase.Url is still Nothing there, the local test returns False and
            ' no credential change happens.
            Me.Url = My.MySettings.Default.WIREProcessor_WIRO_httpss_WIRE_Service
            ' Default credentials are enabled only for a localhost address on port 1024 or higher.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' The assignment above went through the shadowed property and set the flag to
                ' True. Clearing it here afterwards marks the choice as automatic; swapping these
                ' two lines would lock the setting in.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local starting address is treated as an explicit setting, so Url changes
                ' leave credentials untouched.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Because this is Shadows, only callers typed as WIRE_Service get the credential
        ''' adjustment. Assignments through a base-class reference bypass it.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' The first test reads the address being replaced. For example, moving from
                ' localhost port 5000 to an external host turns default credentials off, while
                ' moving between two localhost ports at or above 1024 leaves them on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Goes to the base property directly, so the flag stays False and the change
                    ' still counts as automatic.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Stored only after the check, which needs the previous address.
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Setting this, even to its current value, records an explicit choice.
                MyBase.UseDefaultCredentials = value
                ' After this, the Url setter no longer alters credentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Fires once for each finished asynchronous call, whether it succeeded, failed or was
        ''' cancelled. The outcome is carried in the arguments rather than thrown.
        ''' </summary>
        Public Event GetWarrantyDataCompleted As GetWarrantyDataCompletedEventHandler
        
        ''' <summary>
        ''' Document/literal wrapped style: the request wraps WIREInfo in an element named after the
        ''' operation, and the reply's single child is mapped back to WIREOutputData.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWIRE_Service/GetWarrantyData", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWarrantyData(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal WIREInfo As WIREInputData) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> WIREOutputData
            ' Blocks the calling thread for the whole round trip. Service faults raise
            ' SoapException and network failures raise WebException. A Nothing argument is sent as
            ' a nil element.
            Dim results() As Object = Me.Invoke("GetWarrantyData", New Object() {WIREInfo})
            ' The reply's only value is at index 0; a nil element comes back as Nothing.
            Return CType(results(0),WIREOutputData)
        End Function
        
        Public Overloads Sub GetWarrantyDataAsync(ByVal WIREInfo As WIREInputData)
            ' Passing Nothing as userState means CancelAsync cannot target this call individually.
            Me.GetWarrantyDataAsync(WIREInfo, Nothing)
        End Sub
        
        Public Overloads Sub GetWarrantyDataAsync(ByVal WIREInfo As WIREInputData, ByVal userState As Object)
            ' Only the first asynchronous call allocates the delegate; later calls reuse it.
            If (Me.GetWarrantyDataOperationCompleted Is Nothing) Then
                Me.GetWarrantyDataOperationCompleted = AddressOf Me.OnGetWarrantyDataOperationCompleted
            End If
            ' Returns immediately. Completion is marshalled to the synchronization context
            ' captured at the start, so handlers attached on a UI thread run there.
            Me.InvokeAsync("GetWarrantyData", New Object() {WIREInfo}, Me.GetWarrantyDataOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the untyped completion object into the typed event arguments and raises the
        ''' event.
        ''' </summary>
        Private Sub OnGetWarrantyDataOperationCompleted(ByVal arg As Object)
            ' GetWarrantyDataCompletedEvent is the compiler-named backing field of the event.
            ' Nothing means no handler is attached, so no arguments are built.
            If (Not (Me.GetWarrantyDataCompletedEvent) Is Nothing) Then
                ' The base class delivers an InvokeCompletedEventArgs to this callback, so the
                ' cast holds.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState pass through as received. If Error is
                ' set, reading Result later throws.
                RaiseEvent GetWarrantyDataCompleted(Me, New GetWarrantyDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Stops the pending call whose userState matches. The completion event still fires, with
        ''' Cancelled True.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' An address counts as local only when its host is the text localhost, ignoring case, and
        ''' its port is at least 1024.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing, or the String.Empty instance, is rejected before a Uri is built.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Relative or malformed text throws UriFormatException here, which propagates out of
            ' the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' For example, an https address to localhost without a port gets 443 and returns
            ' False, while one with port 44300 returns True. A numeric loopback address never
            ' matches, because only the host name text is compared.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Request record. XmlSerializer writes each public property as an element named after it, in
    ''' declaration order and in the namespace set here, so renaming or reordering properties
    ''' changes the request the service sees.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/WIRE_Service")>  _
    Public Class WIREInputData
        
        ''' <summary>
        ''' Plain storage with no validation; whatever the caller assigns is sent unchanged.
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
        ''' Because of IsNullable, a property left at Nothing is sent as a nil element rather than
        ''' omitted. The same applies to each string property that follows.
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
        ''' The properties are in ordinal alphabetical order, with the capitalised names first and
        ''' then the ones starting with a lowercase s. New properties should keep that order.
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
    ''' Reply record populated by XmlSerializer. Elements absent from the response leave strings at
    ''' Nothing and numbers and booleans at their defaults.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/WIRE_Service")>  _
    Public Class WIREOutputData
        
        ''' <summary>
        ''' bVPC and iDataSourceCheck cannot be Nothing, so each has a paired Specified field
        ''' telling whether the element was present.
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
        ''' A missing element and an explicit False both read False here; only bVPCSpecified tells
        ''' them apart.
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
        ''' Not an XML element itself. XmlSerializer sets it to True when bVPC is read, and when
        ''' writing it emits bVPC only while the flag is True.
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
        ''' For example, an absent element gives 0 with iDataSourceCheckSpecified False, and an
        ''' element holding 0 gives 0 with it True.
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
        ''' Presence flag for iDataSourceCheck, handled by XmlSerializer the same way as
        ''' bVPCSpecified.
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
        ''' The string properties from here on are nullable, so a nil element arrives as Nothing and
        ''' callers must allow for it.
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
        ''' Dates arrive as unparsed strings; any conversion is left to the caller.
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
        ''' Final element; as in the request, property order follows ordinal alphabetical order of
        ''' the names.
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
    ''' Typed arguments for GetWarrantyDataCompleted. The base AsyncCompletedEventArgs stores Error,
    ''' Cancelled and UserState.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetWarrantyDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Return values passed on from the proxy callback; only the first entry is used.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so these arguments can only be built inside this assembly, by the proxy's
        ''' completion callback.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WIREOutputData
            Get
                ' Throws TargetInvocationException wrapping Error if the call failed, or
                ' InvalidOperationException if it was cancelled. Checking Error and Cancelled
                ' first avoids the exception.
                Me.RaiseExceptionIfNecessary
                ' Only a successful call gets here. Entry 0 is the decoded reply, or Nothing when
                ' the response element was nil.
                Return CType(Me.results(0),WIREOutputData)
            End Get
        End Property
    End Class
    
End Namespace
