Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ReportService2010
    
    ''' <summary>
    ''' Client for Reporting Services' ReportService2010 SOAP endpoint, with the operations setup
    ''' calls. Setup points Url at each reporting point's ReportService2010.asmx.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ReportingService2010Soap", [Namespace]:=ReportingService2010.ReportServerNamespace)>  _
    Public Class ReportingService2010
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Every SOAP action, request and response wrapper and data type below uses this namespace:
        ''' each action is it plus "/" and the operation name, such as
        ''' ".../ReportServer/ListChildren". The serializer binds response elements only in this
        ''' namespace, so it must equal what the endpoint writes or the answers come back empty.
        ''' </summary>
        Friend Const ReportServerNamespace As String = "http://schemas.microsoft.com/sqlserver/reporting/2010/03/01/ReportServer"
        
        ''' <summary>
        ''' The setting only gives a starting address. Invoke reads Url on each call, so a caller
        ''' can set Url to another server after construction and before any operation.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.WIRE_Setup_ReportService2010_ReportingService2010
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute(ReportServerNamespace & "/GetSystemPermissions", RequestNamespace:=ReportServerNamespace, ResponseNamespace:=ReportServerNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSystemPermissions() As <System.Xml.Serialization.XmlArrayAttribute("Permissions"), System.Xml.Serialization.XmlArrayItemAttribute("Operation")> String()
            ' The operation has no parameters, so the argument array is empty (upper bound -1).
            ' results(0) is the Permissions wrapper, read as one string per Operation element, as
            ' the return attributes declare.
            Dim results() As Object = Me.Invoke("GetSystemPermissions", New Object(-1) {})
            Return CType(results(0),String())
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute(ReportServerNamespace & "/ListChildren", RequestNamespace:=ReportServerNamespace, ResponseNamespace:=ReportServerNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ListChildren(ByVal ItemPath As String, ByVal Recursive As Boolean) As <System.Xml.Serialization.XmlArrayAttribute("CatalogItems")> CatalogItem()
            ' Invoke pairs the array with the method's parameters by position, so ItemPath must
            ' come before Recursive. With Recursive False only the folder's direct children are
            ' asked for.
            Dim results() As Object = Me.Invoke("ListChildren", New Object() {ItemPath, Recursive})
            Return CType(results(0),CatalogItem())
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute(ReportServerNamespace & "/CreateFolder", RequestNamespace:=ReportServerNamespace, ResponseNamespace:=ReportServerNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateFolder(ByVal Folder As String, ByVal Parent As String, ByVal Properties() As [Property]) As <System.Xml.Serialization.XmlElementAttribute("ItemInfo")> CatalogItem
            ' Folder is the new folder's own name and Parent the path it goes under. The server
            ' answers with the created folder as an ItemInfo element, which becomes results(0).
            Dim results() As Object = Me.Invoke("CreateFolder", New Object() {Folder, Parent, Properties})
            Return CType(results(0),CatalogItem)
        End Function
        
        ''' <summary>
        ''' Warnings is an out parameter: the server's warnings about the definition, or Nothing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute(ReportServerNamespace & "/CreateCatalogItem", RequestNamespace:=ReportServerNamespace, ResponseNamespace:=ReportServerNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateCatalogItem(ByVal ItemType As String, ByVal Name As String, ByVal Parent As String, ByVal Overwrite As Boolean, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Definition() As Byte, ByVal Properties() As [Property], <System.Runtime.InteropServices.Out()> ByRef Warnings() As Warning) As <System.Xml.Serialization.XmlElementAttribute("ItemInfo")> CatalogItem
            ' Warnings is not in the argument array because an out parameter is only received,
            ' never sent. Definition travels as base64 text, as its DataType attribute sets.
            Dim results() As Object = Me.Invoke("CreateCatalogItem", New Object() {ItemType, Name, Parent, Overwrite, Definition, Properties})
            ' For a wrapped call with an out parameter, results(0) holds the return value and
            ' results(1) holds the out value. That is why Warnings is read from index 1.
            Warnings = CType(results(1),Warning())
            Return CType(results(0),CatalogItem)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute(ReportServerNamespace & "/GetItemDataSources", RequestNamespace:=ReportServerNamespace, ResponseNamespace:=ReportServerNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetItemDataSources(ByVal ItemPath As String) As <System.Xml.Serialization.XmlArrayAttribute("DataSources")> DataSource()
            ' results(0) holds one DataSource for each DataSources item of the report at ItemPath.
            Dim results() As Object = Me.Invoke("GetItemDataSources", New Object() {ItemPath})
            Return CType(results(0),DataSource())
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute(ReportServerNamespace & "/SetItemDataSources", RequestNamespace:=ReportServerNamespace, ResponseNamespace:=ReportServerNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SetItemDataSources(ByVal ItemPath As String, ByVal DataSources() As DataSource)
            ' No value is returned. A SOAP fault from the server, for example for an unknown path
            ' or data source, comes out of Invoke as a SoapException.
            Me.Invoke("SetItemDataSources", New Object() {ItemPath, DataSources})
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute(ReportServerNamespace & "/SetProperties", RequestNamespace:=ReportServerNamespace, ResponseNamespace:=ReportServerNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SetProperties(ByVal ItemPath As String, ByVal Properties() As [Property])
            ' Each Property becomes a Name/Value pair set on the item at ItemPath. As with
            ' SetItemDataSources, a fault surfaces as a SoapException.
            Me.Invoke("SetProperties", New Object() {ItemPath, Properties})
        End Sub
    End Class
    
    ''' <summary>
    ''' Only four of the elements a catalog item can carry are declared. The serializer skips any
    ''' other element in a response, so those values are not available to callers.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:=ReportingService2010.ReportServerNamespace)>  _
    Public Class CatalogItem
        Public Property ID As String
        Public Property Name As String
        Public Property Path As String
        Public Property TypeName As String
    End Class
    
    ''' <summary>
    ''' The brackets are needed because Property is a Visual Basic keyword. Serialized, it is simply
    ''' a Property element with Name and Value.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:=ReportingService2010.ReportServerNamespace)>  _
    Public Class [Property]
        Public Property Name As String
        Public Property Value As String
    End Class
    
    ''' <summary>
    ''' Filled from the Warnings of a CreateCatalogItem response. Code and ObjectName tell which
    ''' warning and which data source it concerns.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:=ReportingService2010.ReportServerNamespace)>  _
    Public Class Warning
        Public Property Code As String
        Public Property Severity As String
        Public Property ObjectName As String
        Public Property ObjectType As String
        Public Property Message As String
    End Class
    
    ''' <summary>
    ''' A report's data source: its name in the report, and a reference to a shared data source.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:=ReportingService2010.ReportServerNamespace)>  _
    Public Class DataSource
        Public Property Name As String
        ''' <summary>
        ''' Only a DataSourceReference element is mapped to Item. Any other element in that place,
        ''' such as an InvalidDataSourceReference, is skipped by the serializer and leaves Item
        ''' Nothing, so callers must check for Nothing. On sending, a DataSourceReference in Item is
        ''' written as a DataSourceReference element holding its Reference.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("DataSourceReference", GetType(DataSourceReference))>  _
        Public Property Item As DataSourceDefinitionOrReference
    End Class
    
    ''' <summary>
    ''' An empty base type for Item. XmlInclude lets the serializer read and write the derived
    ''' DataSourceReference where this base type is declared.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DataSourceReference)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:=ReportingService2010.ReportServerNamespace)>  _
    Public Class DataSourceDefinitionOrReference
    End Class
    
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:=ReportingService2010.ReportServerNamespace)>  _
    Public Class DataSourceReference
        Inherits DataSourceDefinitionOrReference
        ''' <summary>
        ''' The full catalog path of the shared data source, such as "/Folder/Name", not just its
        ''' name.
        ''' </summary>
        Public Property Reference As String
    End Class
    
End Namespace
