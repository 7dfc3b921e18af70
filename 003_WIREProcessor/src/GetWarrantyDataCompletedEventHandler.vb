' Declares, once in each of four service namespaces, the callback type invoked when an
' asynchronous GetWarrantyData call completes, handing the handler the sender and that namespace's
' results object.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WIRE_http
    
    ''' <summary>
    ''' The unqualified GetWarrantyDataCompletedEventArgs resolves to the class in this same
    ''' namespace, so the four delegates are distinct types.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub GetWarrantyDataCompletedEventHandler(ByVal sender As Object, ByVal e As GetWarrantyDataCompletedEventArgs)
    
End Namespace

Namespace WIRE_https
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub GetWarrantyDataCompletedEventHandler(ByVal sender As Object, ByVal e As GetWarrantyDataCompletedEventArgs)
    
End Namespace

Namespace WIRO_http
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub GetWarrantyDataCompletedEventHandler(ByVal sender As Object, ByVal e As GetWarrantyDataCompletedEventArgs)
    
End Namespace

Namespace WIRO_https
    
    ''' <summary>
    ''' A handler typed for one namespace's event args cannot be attached to another namespace's
    ''' completion event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")>  _
    Public Delegate Sub GetWarrantyDataCompletedEventHandler(ByVal sender As Object, ByVal e As GetWarrantyDataCompletedEventArgs)
    
End Namespace
