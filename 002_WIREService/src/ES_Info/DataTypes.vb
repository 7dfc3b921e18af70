' Defines the request and reply shapes for a remote service, plus the typed pieces that deliver
' each asynchronous call's outcome to a handler. Five data classes (LicensingInfo, CompanyInput,
' ES_ReturnInfo, VersionInfo, ESOutput) are plain string or Boolean holders with no validation, so
' the XmlSerializer attributes alone decide their wire form. Each of the eight asynchronous
' operations has a matching completion-argument class and handler delegate. Code in the same
' assembly builds a completion-argument object from the raw result array and the call's error or
' cancel state, then passes it to a handler of the matching delegate. When the handler reads
' Result, any stored failure is rethrown first, and only then is the first array element cast to
' the typed value.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ES_Info
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/RalratoInfo")>  _
    Partial Public Class LicensingInfo
        
        ''' <summary>
        ''' Each backing field holds exactly what the serializer wrote or read, with no trimming,
        ''' parsing or checking, so ExpiryDate stays the raw received text and any date handling
        ''' belongs to the caller.
        ''' </summary>
        Private expiryDateField As String
        
        Private fullNamesField As String
        
        Private lkField As String
        
        Private lKTypeField As String
        
        Private optionsField As String
        
        Private productNameField As String
        
        ''' <summary>
        ''' IsNullable:=true makes the serializer write a Nothing value as an empty element marked
        ''' xsi:nil instead of leaving the element out, and read such an element back as Nothing;
        ''' every string property in these classes follows this rule.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ExpiryDate() As String
            Get
                Return Me.expiryDateField
            End Get
            Set
                Me.expiryDateField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property FullNames() As String
            Get
                Return Me.fullNamesField
            End Get
            Set
                Me.fullNamesField = value
            End Set
        End Property
        
        ''' <summary>
        ''' LK has the same type and element rules here as on CompanyInput, so a value read from one
        ''' can be assigned to the other as is.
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
        Public Property LKType() As String
            Get
                Return Me.lKTypeField
            End Get
            Set
                Me.lKTypeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Options() As String
            Get
                Return Me.optionsField
            End Get
            Set
                Me.optionsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ProductName() As String
            Get
                Return Me.productNameField
            End Get
            Set
                Me.productNameField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/RalratoInfo")>  _
    Partial Public Class CompanyInput
        
        ''' <summary>
        ''' All three values are sent as child elements in the type's XML namespace, so the
        ''' receiving side matches them by element name and namespace, not by field order.
        ''' </summary>
        Private companyNameField As String
        
        Private lkField As String
        
        Private productField As String
        
        ''' <summary>
        ''' The element name defaults to the property name, so renaming CompanyName, LK or Product
        ''' changes the XML it produces and the other side will no longer find the value.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CompanyName() As String
            Get
                Return Me.companyNameField
            End Get
            Set
                Me.companyNameField = value
            End Set
        End Property
        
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
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/RalratoInfo")>  _
    Partial Public Class ES_ReturnInfo
        
        ''' <summary>
        ''' ES_ReturnInfo is the Result type of both GetVersionTextCompletedEventArgs and
        ''' GetRenewalTextCompletedEventArgs, so any change to its members affects the handlers of
        ''' both calls.
        ''' </summary>
        Private descriptionField As String
        
        Private textField As String
        
        Private titleField As String
        
        Private uRLField As String
        
        ''' <summary>
        ''' A description, text, title or URL missing from the reply and one sent as nil both arrive
        ''' as Nothing, so callers must check every field before using it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Text() As String
            Get
                Return Me.textField
            End Get
            Set
                Me.textField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property URL() As String
            Get
                Return Me.uRLField
            End Get
            Set
                Me.uRLField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/RalratoInfo")>  _
    Partial Public Class VersionInfo
        
        ''' <summary>
        ''' VersionInfo keeps the same nil rules as the other string holders, and an empty string
        ''' and Nothing stay distinct on the wire: Nothing is sent as a nil element, while an empty
        ''' string is sent as an empty element without the nil marker.
        ''' </summary>
        Private productField As String
        
        Private ringCodeField As String
        
        Private versionField As String
        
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/RalratoInfo")>  _
    Partial Public Class ESOutput
        
        ''' <summary>
        ''' ESOutput is the typed Result of CheckInformationCompletedEventArgs; its two strings can
        ''' be nil, but its Boolean cannot.
        ''' </summary>
        Private lKExpiryField As String
        
        Private lKTypeField As String
        
        ''' <summary>
        ''' A Boolean cannot hold Nothing, so whether PopUpRequired was actually on the wire is
        ''' recorded separately in popUpRequiredFieldSpecified.
        ''' </summary>
        Private popUpRequiredField As Boolean
        
        Private popUpRequiredFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property LKExpiry() As String
            Get
                Return Me.lKExpiryField
            End Get
            Set
                Me.lKExpiryField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property LKType() As String
            Get
                Return Me.lKTypeField
            End Get
            Set
                Me.lKTypeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' There is no IsNullable attribute here because a value type cannot be nil, so the element
        ''' is either written with a value or left out, as decided by PopUpRequiredSpecified.
        ''' </summary>
        Public Property PopUpRequired() As Boolean
            Get
                Return Me.popUpRequiredField
            End Get
            Set
                Me.popUpRequiredField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlSerializer pairs a property named XSpecified with X. Example: when sending,
        ''' PopUpRequired = True with PopUpRequiredSpecified = False omits the element entirely, so
        ''' the other side sees its default. When reading, a reply without the element leaves both
        ''' values False, and Specified = False tells the caller that "not sent" is different from
        ''' "sent as False". XmlIgnore keeps the flag itself out of the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property PopUpRequiredSpecified() As Boolean
            Get
                Return Me.popUpRequiredFieldSpecified
            End Get
            Set
                Me.popUpRequiredFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CheckInformationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the operation's raw return values; Result reads only index 0, which carries the
        ''' call's single return value.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The constructor is Friend, so only code in this assembly can build these arguments. The
        ''' exception, cancelled flag and userState go to the base class, which exposes them as
        ''' Error, Cancelled and UserState for the handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base constructor must run first so that Error and Cancelled are already set by
            ' the time Result checks them.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' If results is Nothing or empty and the call neither failed nor was cancelled, reading
        ''' Result throws NullReferenceException or IndexOutOfRangeException rather than returning
        ''' Nothing.
        ''' </summary>
        Public ReadOnly Property Result() As ESOutput
            Get
                ' RaiseExceptionIfNecessary throws InvalidOperationException when Cancelled is
                ' True, and TargetInvocationException wrapping Error when Error is set. A handler
                ' therefore has to check Error and Cancelled before reading Result, or catch these
                ' exceptions.
                Me.RaiseExceptionIfNecessary
                ' CType leaves a Nothing element as Nothing, so a reply carrying no ESOutput
                ' reaches the handler as Nothing; an element of another type throws
                ' InvalidCastException.
                Return CType(Me.results(0),ESOutput)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetVersionTextCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The reply to the version-text call is read exactly like the renewal-text reply below;
        ''' only the event-argument type differs.
        ''' </summary>
        Public ReadOnly Property Result() As ES_ReturnInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' Reading Result again repeats both the failure check and the cast, so it can be
                ' read several times and returns the same object each time.
                Return CType(Me.results(0),ES_ReturnInfo)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetRenewalTextCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Handlers for the renewal-text call receive this type through
        ''' GetRenewalTextCompletedEventHandler, not the version-text one, even though both Result
        ''' values are ES_ReturnInfo.
        ''' </summary>
        Public ReadOnly Property Result() As ES_ReturnInfo
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ES_ReturnInfo)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ProductCheckCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The string reply may be Nothing, and the code assigns no meaning to any particular
        ''' string value, so interpreting it is left to the handler.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' With Option Strict Off, CType to String converts rather than only casts, so an
                ' element of another type, such as an Integer, would come back as its text instead
                ' of throwing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ValidLKCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Like ProductCheck, the reply is a single string with the same failure-first order; only
        ''' the delegate and argument types tell these calls apart.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetLicensingInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The result is an array of LicensingInfo, so a reply with no entries can arrive as an
        ''' empty array or as Nothing, and handlers must allow for both before indexing.
        ''' </summary>
        Public ReadOnly Property Result() As LicensingInfo()
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast succeeds only when index 0 holds an actual LicensingInfo array or
                ' Nothing; the array is handed over as stored, so changes a handler makes to its
                ' elements are seen by anyone else holding the same array.
                Return CType(Me.results(0),LicensingInfo())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ValidatingLKCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Its shape matches ValidLKCompletedEventArgs, but the two classes are separate types, so
        ''' a handler written for one cannot be attached to the other call.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ReturnLicensingInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' It has the same array result and caveats as GetLicensingInfoCompletedEventArgs: check
        ''' Error and Cancelled first, then allow for Nothing or an empty array.
        ''' </summary>
        Public ReadOnly Property Result() As LicensingInfo()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),LicensingInfo())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Each delegate fixes the argument type its handlers receive. The sender parameter is Object,
    ''' so a handler that needs the calling object must cast it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub CheckInformationCompletedEventHandler(ByVal sender As Object, ByVal e As CheckInformationCompletedEventArgs)
    
    ''' <summary>
    ''' A handler of this type receives GetLicensingInfoCompletedEventArgs; the ReturnLicensingInfo
    ''' delegate takes a different argument class even though both results are LicensingInfo arrays.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub GetLicensingInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetLicensingInfoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub GetRenewalTextCompletedEventHandler(ByVal sender As Object, ByVal e As GetRenewalTextCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub GetVersionTextCompletedEventHandler(ByVal sender As Object, ByVal e As GetVersionTextCompletedEventArgs)
    
    ''' <summary>
    ''' ProductCheck, ValidLK and ValidatingLK all return strings, so choosing the wrong delegate
    ''' fails at compile time only because each one names its own argument class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub ProductCheckCompletedEventHandler(ByVal sender As Object, ByVal e As ProductCheckCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub ReturnLicensingInfoCompletedEventHandler(ByVal sender As Object, ByVal e As ReturnLicensingInfoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub ValidLKCompletedEventHandler(ByVal sender As Object, ByVal e As ValidLKCompletedEventArgs)
    
    ''' <summary>
    ''' The last handler type pairs with ValidatingLKCompletedEventArgs; as with every pair in this
    ''' file, the argument class and its delegate must keep the same name stem so that each call has
    ''' a matching handler signature.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub ValidatingLKCompletedEventHandler(ByVal sender As Object, ByVal e As ValidatingLKCompletedEventArgs)
    
End Namespace
