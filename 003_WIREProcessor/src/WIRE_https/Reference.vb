' A SOAP client calls a remote warranty lookup operation named GetWarrantyData, sending one
' WIREInputData record and receiving one WIREOutputData record. WIRE_Service builds on
' SoapHttpClientProtocol and offers the call two ways: a blocking call that returns the result,
' and an asynchronous call that later raises GetWarrantyDataCompleted with a
' GetWarrantyDataCompletedEventArgs. The service URL comes from application settings. The URL and
' credential properties share one flag that decides whether default Windows credentials are
' switched off when the client moves from a local endpoint to a remote one. The two data classes
' are plain property bags that XmlSerializer maps to and from the message elements.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WIRE_https
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="BasicHttpBinding_IWIRE_Service", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WIRE_Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Callback handed to InvokeAsync. It is created on the first asynchronous call and reused
        ''' after that, so every pending call reports back through the same completion method.
        ''' </summary>
        Private GetWarrantyDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller has chosen the credential setting, or when the starting URL was not
        ''' local. While it is false, the Url setter may switch default credentials off by itself.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Reads the endpoint from settings through the shadowed Url property. For a local endpoint
        ''' it turns on default credentials without marking them as chosen by the caller.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.WIREProcessor_WIRE_https_WIRE_Service
            ' Local here means host "localhost" on port 1024 or higher. For example, a settings
            ' value of localhost port 8080 takes this branch, while localhost on port 80 does not.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' When the starting URL is not local, the credential setting counts as fixed. A
                ' later Url change to a remote host then leaves UseDefaultCredentials alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that a change of endpoint can also reset the credential setting.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Checks the old URL in MyBase.Url, then the new value. Credentials are cleared
                ' only on a move from local to non-local, and only if nobody set them explicitly.
                ' For example, going from localhost port 8080 to a remote host clears them, while
                ' going between two local URLs keeps them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes to the base property, not the shadowed one, so
                    ' useDefaultCredentialsSetExplicitly stays false and later URL changes can
                    ' still apply the same rule.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so that any assignment made through this class is recorded as
        ''' an explicit choice.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' After this, the Url setter never changes the credential setting again.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised only through OnGetWarrantyDataOperationCompleted, once for each
        ''' GetWarrantyDataAsync call that completes, fails or is cancelled.
        ''' </summary>
        Public Event GetWarrantyDataCompleted As GetWarrantyDataCompletedEventHandler
        
        ''' <summary>
        ''' Document/literal, wrapped call: the input is serialized as one WIREInfo element inside
        ''' the request wrapper, and a Nothing input is sent as a nil element rather than left out.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWIRE_Service/GetWarrantyData", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWarrantyData(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal WIREInfo As WIREInputData) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> WIREOutputData
            ' Invoke serializes the argument array, posts the request and blocks until the reply
            ' is back. A SOAP fault or transport error surfaces here as an exception, not as a
            ' return value.
            Dim results() As Object = Me.Invoke("GetWarrantyData", New Object() {WIREInfo})
            ' The first element of the results array holds the operation's return value, which may
            ' be Nothing because the response element is nillable.
            Return CType(results(0),WIREOutputData)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as the user state. Callers that need to tell overlapping calls apart, or
        ''' cancel one of them, should use the overload that takes a state.
        ''' </summary>
        Public Overloads Sub GetWarrantyDataAsync(ByVal WIREInfo As WIREInputData)
            Me.GetWarrantyDataAsync(WIREInfo, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once, and the outcome arrives through GetWarrantyDataCompleted. The userState
        ''' is what CancelAsync later uses to find this call.
        ''' </summary>
        Public Overloads Sub GetWarrantyDataAsync(ByVal WIREInfo As WIREInputData, ByVal userState As Object)
            ' Lazy creation of the delegate means the same instance is passed to every InvokeAsync
            ' call made by this client.
            If (Me.GetWarrantyDataOperationCompleted Is Nothing) Then
                Me.GetWarrantyDataOperationCompleted = AddressOf Me.OnGetWarrantyDataOperationCompleted
            End If
            ' The base class runs the request and posts the completion to
            ' OnGetWarrantyDataOperationCompleted through the SendOrPostCallback.
            Me.InvokeAsync("GetWarrantyData", New Object() {WIREInfo}, Me.GetWarrantyDataOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns the base class's InvokeCompletedEventArgs into the typed event arguments, so
        ''' handlers can read a WIREOutputData result.
        ''' </summary>
        Private Sub OnGetWarrantyDataOperationCompleted(ByVal arg As Object)
            ' GetWarrantyDataCompletedEvent is the backing delegate Visual Basic creates for the
            ' event. If no handler is attached, the completion is dropped and the result is never
            ' read.
            If (Not (Me.GetWarrantyDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes along the raw results together with the error, cancellation flag and user
                ' state. Reading Result later rethrows a stored error instead of returning data.
                RaiseEvent GetWarrantyDataCompleted(Me, New GetWarrantyDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending asynchronous call registered with this userState. Its completion
        ''' event then reports Cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether a URL points at a local service on an unprivileged port. This is the
        ''' test that drives the credential rules in the constructor and the Url setter.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or an empty string counts as not local, so the Uri constructor below is
            ' skipped for those values.
            If (((url Is Nothing)  _
                        OrElse (url Is String.Empty)) = true) Then
                Return false
            End If
            ' Any non-empty value must be an absolute URI here, or the Uri constructor throws.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/WIRE_Service")>  _
    Partial Public Class WIREInputData
        
        ''' <summary>
        ''' Every field is a string that passes through unchanged. No format or range is checked
        ''' before it goes into the request.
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
        ''' IsNullable on each property makes a Nothing value go out as an explicit nil element
        ''' instead of being left out of the message.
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/WIRE_Service")>  _
    Partial Public Class WIREOutputData
        
        ''' <summary>
        ''' bVPCField and iDataSourceCheckField are value types, so each one has a companion
        ''' Specified flag that tells a real value apart from the default produced when the element
        ''' was missing.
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
        ''' When bVPCSpecified is false, a False here can simply mean the response had no bVPC
        ''' element.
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
        ''' This follows the XmlSerializer naming rule for Specified flags: it is set to true when
        ''' the element is present on read, and the element is written only when the flag is true.
        ''' XmlIgnore keeps the flag itself out of the XML.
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
        ''' A value of 0 is only meaningful when iDataSourceCheckSpecified is true. Otherwise 0 is
        ''' just the Integer default.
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
        ''' Works the same way as bVPCSpecified, for the iDataSourceCheck element.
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
        ''' All string results are nillable, so code that reads them must handle Nothing as well as
        ''' empty text.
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
        ''' The date fields come through as raw strings and are not parsed here, so any conversion
        ''' to a date, and its format, is left to the caller.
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetWarrantyDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the array delivered by the asynchronous call. Only its first element is read, as
        ''' the operation result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly, such as the completion method of WIRE_Service,
        ''' can create these arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Reading this property is the point where a failed or cancelled asynchronous call throws.
        ''' </summary>
        Public ReadOnly Property Result() As WIREOutputData
            Get
                ' Throws if the call was cancelled or ended with an error, wrapping the stored
                ' exception. Because of this, results(0) is only read after a successful
                ' completion.
                Me.RaiseExceptionIfNecessary
                ' Same unpacking as the blocking call: the first results element is the
                ' WIREOutputData reply, or Nothing when the reply element was nil.
                Return CType(Me.results(0),WIREOutputData)
            End Get
        End Property
    End Class
    
End Namespace
