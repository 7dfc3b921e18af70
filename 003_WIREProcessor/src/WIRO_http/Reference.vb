' Calls one remote SOAP operation, which takes a record of device strings and returns a record of
' status, date, model and flag values. The constructor reads the endpoint address from application
' settings and decides whether to send default Windows credentials. The shadowed Url and
' UseDefaultCredentials properties share one flag, so a credential choice made automatically for a
' local address can be undone, while a choice the caller made is kept. GetWarrantyData blocks
' until the reply arrives. GetWarrantyDataAsync returns at once and reports through the
' GetWarrantyDataCompleted event, whose args rethrow any failure when Result is read. Both data
' classes are plain bags of properties that XmlSerializer fills.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WIRO_http
    
    ''' <summary>
    ''' One proxy instance can make many calls, because the only state it holds beyond the base
    ''' protocol is the cached completion delegate and the credential flag. The binding attribute
    ''' fixes the binding name and namespace that every request is sent under.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="BasicHttpBinding_IWIRE_Service", [Namespace]:="http://tempuri.org/")>  _
    Public Class WIRE_Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Left as Nothing until the first asynchronous call. That call creates it once, and later
        ''' calls reuse it.
        ''' </summary>
        Private GetWarrantyDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller has set UseDefaultCredentials, or when the constructor finds a
        ''' non-local address. The Url setter reverts credentials only while this is False.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' If the settings value is a relative or malformed address, the Uri parse in
        ''' IsLocalFileSystemWebService throws and construction fails.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' This assignment goes through the shadowing Url setter below. The base address is
            ' still unset at this point, so the setter leaves credentials alone, and the flag is
            ' decided only on the following lines.
            Me.Url = My.MySettings.Default.WIREProcessor_WIRO_https_WIRE_Service
            ' For a localhost address on a port of 1024 or above, default credentials are switched
            ' on automatically. The flag stays False so that moving to a remote address later
            ' switches them off again.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other address nothing is turned on, and the flag is set True so that the
                ' Url setter never changes credentials afterwards.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three tests must hold: the old base address is local, credentials were only
                ' set automatically, and the new value is not local. Example: the old address is
                ' localhost on port 8080, the flag is False, and the new value is a remote host,
                ' so credentials become False. The test runs before the assignment because it must
                ' look at the old address.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Any assignment, even one that repeats the current value, counts as explicit.
                ' After it, the Url setter no longer touches credentials.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised only from OnGetWarrantyDataOperationCompleted. If no handler is attached when a
        ''' call finishes, that call's outcome is dropped.
        ''' </summary>
        Public Event GetWarrantyDataCompleted As GetWarrantyDataCompletedEventHandler
        
        ''' <summary>
        ''' Invoke wraps WIREInfo as the single parameter of the request element and blocks until
        ''' the reply arrives. Because IsNullable is set, passing Nothing sends a nil element
        ''' instead of leaving the parameter out. A SOAP fault from the service comes back as an
        ''' exception from Invoke instead of a result.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IWIRE_Service/GetWarrantyData", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWarrantyData(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal WIREInfo As WIREInputData) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> WIREOutputData
            Dim results() As Object = Me.Invoke("GetWarrantyData", New Object() {WIREInfo})
            ' The first entry is the deserialized return element. It is Nothing when the service
            ' returns a nil element.
            Return CType(results(0),WIREOutputData)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState. Such a call cannot be singled out later through
        ''' CancelAsync.
        ''' </summary>
        Public Overloads Sub GetWarrantyDataAsync(ByVal WIREInfo As WIREInputData)
            Me.GetWarrantyDataAsync(WIREInfo, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState comes back unchanged in the completion args, so handlers can match each result
        ''' to the call that started it.
        ''' </summary>
        Public Overloads Sub GetWarrantyDataAsync(ByVal WIREInfo As WIREInputData, ByVal userState As Object)
            ' The delegate is created lazily here and then shared by every later asynchronous call
            ' on this instance.
            If (Me.GetWarrantyDataOperationCompleted Is Nothing) Then
                Me.GetWarrantyDataOperationCompleted = AddressOf Me.OnGetWarrantyDataOperationCompleted
            End If
            Me.InvokeAsync("GetWarrantyData", New Object() {WIREInfo}, Me.GetWarrantyDataOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' arg is the InvokeCompletedEventArgs built by the base protocol. Its Results may be empty
        ''' or Nothing when Error is set or the call was cancelled, which is why the new args defer
        ''' reading until their Result property is used.
        ''' </summary>
        Private Sub OnGetWarrantyDataOperationCompleted(ByVal arg As Object)
            ' GetWarrantyDataCompletedEvent is the backing delegate that Visual Basic declares for
            ' the event. It is Nothing when no handler is attached.
            If (Not (Me.GetWarrantyDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWarrantyDataCompleted(Me, New GetWarrantyDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class, which stops the pending call that was started with the same
        ''' userState. That call still completes, but its args report Cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or an empty string returns False before parsing, so the base Url starting
            ' out unset never reaches the Uri constructor.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' An address without an explicit port takes its scheme's default, for example 80 for
            ' http or 443 for https. Such an address therefore always fails the port test.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Sent as the request payload. Each property is written as an element in the data contract
    ''' namespace named here, and a property left as Nothing is written as a nil element, not left
    ''' out.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/WIRE_Service")>  _
    Public Class WIREInputData
        
        ''' <summary>
        ''' These fields only back the properties below. Nothing checks their format or length, so
        ''' whatever strings the caller sets are sent as they are.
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
    
    ''' <summary>
    ''' Filled by XmlSerializer from the reply. The string properties come back as Nothing when
    ''' their element is nil or absent. The two value-type properties cannot be Nothing, so each is
    ''' paired with a Specified flag.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/WIRE_Service")>  _
    Public Class WIREOutputData
        
        ''' <summary>
        ''' Stays False when the reply leaves out the element, so the value alone cannot tell an
        ''' absent element from a real False.
        ''' </summary>
        Private bVPCField As Boolean
        
        ''' <summary>
        ''' Set True by the serializer only when the bVPC element was present in the reply.
        ''' </summary>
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
        ''' Check bVPCSpecified before trusting this value. When this object is serialized, the
        ''' element is written only if that flag is True.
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
        ''' XmlIgnore keeps the flag from becoming an element of its own. XmlSerializer links it to
        ''' bVPC through the name pattern of the property name followed by Specified.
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
        ''' Reads 0 both when the reply sent 0 and when the element was absent. Only
        ''' iDataSourceCheckSpecified tells the two apart.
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
        ''' Ignored as an element for the same reason as bVPCSpecified. It is True only when
        ''' iDataSourceCheck appeared in the reply.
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
        ''' The date, status and service values in this class are kept as raw strings. No parsing
        ''' happens here, so any format checks belong to the code that reads them.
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
    
    ''' <summary>
    ''' Passed to GetWarrantyDataCompleted handlers. It pairs the raw results array with the error,
    ''' cancel and userState values that AsyncCompletedEventArgs provides.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetWarrantyDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The array that InvokeAsync produced. Entry 0 holds the return value, and only when the
        ''' call succeeded.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so instances are created only by the proxy's completion callback.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WIREOutputData
            Get
                ' Throws TargetInvocationException wrapping Error when the call failed, or
                ' InvalidOperationException when it was cancelled. As a result, results(0) is read
                ' only after a successful call, and handlers should check Error and Cancelled
                ' before reading Result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),WIREOutputData)
            End Get
        End Property
    End Class
End Namespace
