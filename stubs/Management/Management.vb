' Stand-in for System.Management, whose Mono build throws NotImplementedException on every call, and
' for the SMS Provider of a Configuration Manager site, which belongs to a server that commands other
' machines. It holds the members WIRE's setup calls and answers from a data file of WMI instances: the
' setting WMIDataFile of the program's config names it (stubs/Site writes one for a site on this
' computer). ImportInventoryReport keeps the MOF it is given beside that file.
Imports System.Configuration
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml

''' <summary>An object's properties by name; an embedded object array for a property with objects.</summary>
Public Class ManagementBaseObject
    Protected ReadOnly moValues As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Friend Sub New()
    End Sub

    Friend Sub New(ByVal oElement As XmlElement)
        For Each oProperty As XmlElement In oElement.SelectNodes("property")
            If oProperty.SelectNodes("object").Count > 0 Then
                moValues(oProperty.GetAttribute("name")) = oProperty.SelectNodes("object").Cast(Of XmlElement).Select(Function(o) New ManagementBaseObject(o)).ToArray
            Else
                moValues(oProperty.GetAttribute("name")) = oProperty.InnerText
            End If
        Next
    End Sub

    Default Public Property Item(ByVal sName As String) As Object
        Get
            Dim oValue As Object = Nothing
            moValues.TryGetValue(sName, oValue)
            Return oValue
        End Get
        Set(ByVal value As Object)
            moValues(sName) = value
        End Set
    End Property

    Public ReadOnly Property Properties As PropertyDataCollection
        Get
            Return New PropertyDataCollection(Me)
        End Get
    End Property

    ''' <summary>The class path of an error object; these objects carry no path.</summary>
    Public ReadOnly Property ClassPath As ManagementPath
        Get
            Return New ManagementPath
        End Get
    End Property
End Class

Public Class ManagementObject
    Inherits ManagementBaseObject

    Friend Sub New(ByVal oElement As XmlElement)
        MyBase.New(oElement)
    End Sub
End Class

Public Class PropertyDataCollection
    Private ReadOnly moObject As ManagementBaseObject

    Friend Sub New(ByVal oObject As ManagementBaseObject)
        moObject = oObject
    End Sub

    Default Public ReadOnly Property Item(ByVal sName As String) As PropertyData
        Get
            Return New PropertyData With {.Value = moObject(sName)}
        End Get
    End Property
End Class

Public Class PropertyData
    Public Property Value As Object
End Class

Public Class ManagementPath
    Public Property NamespacePath As String = ""
End Class

Public Class ManagementObjectCollection
    Implements IEnumerable

    Private ReadOnly moObjects As List(Of ManagementObject)

    Friend Sub New(ByVal oObjects As List(Of ManagementObject))
        moObjects = oObjects
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return moObjects.Count
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return moObjects.GetEnumerator
    End Function
End Class

Public Class ManagementException
    Inherits Exception

    Public Sub New(ByVal sMessage As String)
        MyBase.New(sMessage)
    End Sub

    Public ReadOnly Property ErrorCode As Integer
        Get
            Return &H80041010
        End Get
    End Property

    Public ReadOnly Property ErrorInformation As ManagementBaseObject
        Get
            Return New ManagementBaseObject
        End Get
    End Property
End Class

''' <summary>The instances of the data file.</summary>
Friend Module Repository
    Friend ReadOnly Property DataFile As String
        Get
            ConfigurationManager.RefreshSection("appSettings")
            Return ConfigurationManager.AppSettings("WMIDataFile")
        End Get
    End Property

    ''' <summary>
    ''' The instances of sClass in the scope's namespace (\\server\namespace, any server), whose
    ''' properties equal the given values, without regard to case as WQL compares. A class with no
    ''' instance in the file is an invalid class.
    ''' </summary>
    Friend Function Instances(ByVal sScope As String, ByVal sClass As String, ByVal oConditions As Dictionary(Of String, String)) As ManagementObjectCollection
        Dim sNamespace As String = Regex.Replace(sScope, "^\\\\[^\\]+\\", "")
        Dim oData As New XmlDocument
        oData.Load(DataFile)
        Dim oAll As List(Of XmlElement) = oData.SelectNodes("/wmi/instance").Cast(Of XmlElement).Where(Function(e) String.Equals(e.GetAttribute("class"), sClass, StringComparison.OrdinalIgnoreCase) AndAlso String.Equals(e.GetAttribute("namespace"), sNamespace, StringComparison.OrdinalIgnoreCase)).ToList
        If oAll.Count = 0 Then Throw New ManagementException("Invalid class " & sClass & " in " & sScope)
        Return New ManagementObjectCollection(oAll.Select(Function(e) New ManagementObject(e)).Where(Function(o) oConditions.All(Function(c) String.Equals(Convert.ToString(o(c.Key)), c.Value, StringComparison.OrdinalIgnoreCase))).ToList)
    End Function
End Module

Public Class ManagementClass
    Private ReadOnly msScope As String
    Private ReadOnly msClass As String

    Public Sub New(ByVal sScope As String, ByVal sPath As String, ByVal oOptions As Object)
        msScope = sScope
        msClass = sPath
    End Sub

    Public Function GetInstances() As ManagementObjectCollection
        Return Instances(msScope, msClass, New Dictionary(Of String, String))
    End Function

    Public Function GetMethodParameters(ByVal sMethod As String) As ManagementBaseObject
        Return New ManagementBaseObject
    End Function

    ''' <summary>SMS_InventoryReport.ImportInventoryReport: the MOF is kept as imported-&lt;ID&gt;.mof.</summary>
    Public Function InvokeMethod(ByVal sMethod As String, ByVal oParameters As ManagementBaseObject, ByVal oOptions As Object) As ManagementBaseObject
        If msClass <> "SMS_InventoryReport" OrElse sMethod <> "ImportInventoryReport" Then Throw New ManagementException("Invalid method " & msClass & "." & sMethod)
        File.WriteAllText(Path.Combine(Path.GetDirectoryName(DataFile), "imported-" & CStr(oParameters("InventoryReportID")).Trim("{"c, "}"c) & ".mof"), CStr(oParameters("MofBuffer")))
        Dim oResults As New ManagementBaseObject
        oResults("StatusCode") = 0UI
        Return oResults
    End Function
End Class

''' <summary>Runs a WQL query of the form SELECT ... FROM Class [WHERE a = 'x' AND b = 'y' ...].</summary>
Public Class ManagementObjectSearcher
    Private ReadOnly msScope As String
    Private ReadOnly msQuery As String

    Public Sub New(ByVal sScope As String, ByVal sQuery As String)
        msScope = sScope
        msQuery = sQuery
    End Sub

    Public Function [Get]() As ManagementObjectCollection
        Dim oQuery As Match = Regex.Match(msQuery, "^\s*select\s+.+?\s+from\s+(\w+)(?:\s+where\s+(.+))?\s*$", RegexOptions.IgnoreCase)
        If Not oQuery.Success Then Throw New ManagementException("Invalid query " & msQuery)
        Dim oConditions As New Dictionary(Of String, String)
        If oQuery.Groups(2).Success Then
            For Each sCondition As String In Regex.Split(oQuery.Groups(2).Value, "\s+and\s+", RegexOptions.IgnoreCase)
                Dim oCondition As Match = Regex.Match(sCondition, "^\s*(\w+)\s*=\s*'?([^']*)'?\s*$")
                If Not oCondition.Success Then Throw New ManagementException("Invalid query " & msQuery)
                oConditions(oCondition.Groups(1).Value) = oCondition.Groups(2).Value
            Next
        End If
        Return Instances(msScope, oQuery.Groups(1).Value, oConditions)
    End Function
End Class
