Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ES_Telemetry
    
    ''' <summary>
    ''' Client for the telemetry service that records each setup run. The endpoint comes from the
    ''' application settings.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="BasicHttpBinding_ITracker_Service", [Namespace]:="http://tempuri.org/")>  _
    Public Class Tracker_Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.WIRE_Setup_ES_Telemetry_Tracker_Service
        End Sub
        
        ''' <summary>
        ''' Wrapped literal style, as the other service clients: the record goes inside an
        ''' AddSetupData element and the service answers with a text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ITracker_Service/AddSetupData", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddSetupData(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal oTrackerData As TrackerData) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> String
            Dim results() As Object = Me.Invoke("AddSetupData", New Object() {oTrackerData})
            Return CType(results(0),String)
        End Function
    End Class
    
    ''' <summary>
    ''' One setup run as SendTelemetryData describes it. The members are in ordinal name order, which
    ''' is the order the serializer writes them.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/Tracker_Service")>  _
    Public Class TrackerData
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> Public Property sCompany As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> Public Property sErrors As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> Public Property sLK As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> Public Property sOSVer As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> Public Property sProduct As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> Public Property sRBA As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> Public Property sRemoteSQL As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> Public Property sRemoteSSRS As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> Public Property sSCCMVer As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> Public Property sSQLVer As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> Public Property sVersion As String
    End Class
    
End Namespace
