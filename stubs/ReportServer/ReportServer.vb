' Stand-in for the site's reporting point: Reporting Services' ReportService2010 SOAP endpoint and Power
' BI Report Server's REST API, which cannot be had here. It keeps a catalog of folders, reports, data
' sources and Power BI reports in memory, starting from the site's report folder with its shared data
' source, and shows it to GET /ReportServer/catalog.
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Web.Script.Serialization
Imports System.Xml

Module ReportServer
    Private Const ReportServerNamespace As String = "http://schemas.microsoft.com/sqlserver/reporting/2010/03/01/ReportServer"
    ''' <summary>The name Configuration Manager gives its shared data source in the site's report folder.</summary>
    Private Const SharedDataSource As String = "{5C6358F2-4BB6-4a1b-A16E-8D96795D8602}"

    Private Class CatalogItem
        Public TypeName As String
        Public Definition As Byte()
        Public ReadOnly Properties As New Dictionary(Of String, String)
        ''' <summary>A report's data sources, by name, and the shared data source each points at.</summary>
        Public ReadOnly DataSources As New Dictionary(Of String, String)
    End Class

    Private ReadOnly moCatalog As New SortedDictionary(Of String, CatalogItem)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>Arguments: the port (default 80), the site's report folder (default ConfigMgr_ABC).</summary>
    Sub Main(ByVal asArgs As String())
        Dim sPort As String = If(asArgs.Length > 0, asArgs(0), "80")
        Dim sSiteFolder As String = "/" & If(asArgs.Length > 1, asArgs(1), "ConfigMgr_ABC")
        moCatalog("/") = New CatalogItem With {.TypeName = "Folder"}
        moCatalog(sSiteFolder) = New CatalogItem With {.TypeName = "Folder"}
        moCatalog(sSiteFolder & "/" & SharedDataSource) = New CatalogItem With {.TypeName = "DataSource"}

        Dim oListener As New HttpListener
        oListener.Prefixes.Add("http://*:" & sPort & "/")
        oListener.Start()
        Console.WriteLine("Report server stand-in on port " & sPort & ", site folder " & sSiteFolder)
        Do
            Dim oContext As HttpListenerContext = oListener.GetContext()
            Dim sPath As String = oContext.Request.Url.AbsolutePath
            Try
                If oContext.Request.HttpMethod = "GET" AndAlso sPath.EndsWith("/catalog", StringComparison.OrdinalIgnoreCase) Then
                    WriteText(oContext, 200, String.Join(vbLf, moCatalog.Select(Function(p) Describe(p.Key, p.Value))) & vbLf)
                ElseIf sPath.StartsWith("/reports/api/v2.0/", StringComparison.OrdinalIgnoreCase) Then
                    PowerBI(oContext, Uri.UnescapeDataString(sPath.Substring("/reports/api/v2.0/".Length)))
                Else
                    Soap(oContext)
                End If
            Catch ex As Exception
                Console.WriteLine("Error: " & ex.Message)
                WriteFault(oContext, "rsInternalError", ex.Message)
            End Try
        Loop
    End Sub

    Private Function Describe(ByVal sPath As String, ByVal oItem As CatalogItem) As String
        Return oItem.TypeName & " " & sPath &
            String.Concat(oItem.Properties.Select(Function(p) " " & p.Key & "=" & p.Value)) &
            String.Concat(oItem.DataSources.Select(Function(d) " DataSource " & d.Key & "->" & d.Value)) &
            If(oItem.Definition Is Nothing, "", " (" & oItem.Definition.Length & " bytes)")
    End Function

    Private Sub WriteText(ByVal oContext As HttpListenerContext, ByVal iStatus As Integer, ByVal sText As String)
        Dim abText As Byte() = Text.Encoding.UTF8.GetBytes(sText)
        oContext.Response.StatusCode = iStatus
        oContext.Response.ContentType = "text/plain; charset=utf-8"
        ' A length, not chunks: an answer to DELETE (204) has no body at all.
        oContext.Response.ContentLength64 = abText.Length
        oContext.Response.OutputStream.Write(abText, 0, abText.Length)
        oContext.Response.Close()
    End Sub

    ''' <summary>
    ''' DELETE CatalogItems(Path='...') removes an item (404 when there is none); POST PowerBIReports
    ''' stores a .pbix, {Name, Content (Base64), Path of its folder}, 409 when it is there already.
    ''' </summary>
    Private Sub PowerBI(ByVal oContext As HttpListenerContext, ByVal sResource As String)
        Dim oDelete As Match = Regex.Match(sResource, "^CatalogItems\(Path='(.*)'\)$")
        If oContext.Request.HttpMethod.Equals("DELETE", StringComparison.OrdinalIgnoreCase) AndAlso oDelete.Success Then
            Dim bRemoved As Boolean = moCatalog.Remove(oDelete.Groups(1).Value)
            Console.WriteLine("DELETE " & oDelete.Groups(1).Value & If(bRemoved, "", ": not found"))
            WriteText(oContext, If(bRemoved, 204, 404), "")
        ElseIf oContext.Request.HttpMethod = "POST" AndAlso sResource.Equals("PowerBIReports", StringComparison.OrdinalIgnoreCase) Then
            Dim oReport As Dictionary(Of String, Object)
            Using oReader As New StreamReader(oContext.Request.InputStream)
                oReport = New JavaScriptSerializer With {.MaxJsonLength = Integer.MaxValue}.Deserialize(Of Dictionary(Of String, Object))(oReader.ReadToEnd)
            End Using
            Dim sFolder As String = CStr(oReport("Path"))
            Dim sItem As String = sFolder & "/" & Path.GetFileNameWithoutExtension(CStr(oReport("Name")))
            If Not IsFolder(sFolder) Then
                WriteText(oContext, 400, "The folder " & sFolder & " does not exist.")
            ElseIf moCatalog.ContainsKey(sItem) Then
                WriteText(oContext, 409, "An item " & sItem & " already exists.")
            Else
                moCatalog(sItem) = New CatalogItem With {.TypeName = "PowerBIReport", .Definition = Convert.FromBase64String(CStr(oReport("Content")))}
                Console.WriteLine("POST " & Describe(sItem, moCatalog(sItem)))
                WriteText(oContext, 201, "")
            End If
        Else
            WriteText(oContext, 404, "")
        End If
    End Sub

    Private Function IsFolder(ByVal sPath As String) As Boolean
        Return moCatalog.ContainsKey(sPath) AndAlso moCatalog(sPath).TypeName = "Folder"
    End Function

    Private Function Join(ByVal sParent As String, ByVal sName As String) As String
        Return If(sParent = "/", "", sParent) & "/" & sName
    End Function

    ''' <summary>The ReportService2010 operations setup calls.</summary>
    Private Sub Soap(ByVal oContext As HttpListenerContext)
        Dim oOperation As XmlElement = ReadOperation(oContext)
        Dim sPath As String = Child(oOperation, "ItemPath")
        Console.WriteLine(oOperation.LocalName & " " & sPath)
        Dim oAnswer As Action(Of XmlWriter) = Nothing
        Select Case oOperation.LocalName
            ' In this stub the answer is always the same three operations, whoever calls.
            ' Reporting Services instead answers with the system operations that the caller's
            ' roles grant.
            Case "GetSystemPermissions"
                oAnswer = Sub(w)
                              w.WriteStartElement("Permissions", ReportServerNamespace)
                              For Each sOperation As String In {"Read System Properties", "Read System Security Policies", "Update System Properties"}
                                  w.WriteElementString("Operation", ReportServerNamespace, sOperation)
                              Next
                              w.WriteEndElement()
                          End Sub
            Case "ListChildren"
                If Not IsFolder(sPath) Then
                    WriteFault(oContext, "rsItemNotFound", "The item '" & sPath & "' cannot be found.")
                    Exit Sub
                End If
                Dim bRecursive As Boolean = Child(oOperation, "Recursive") = "true"
                Dim oChildren As List(Of String) = moCatalog.Keys.Where(Function(k) k.StartsWith(Join(sPath, ""), StringComparison.OrdinalIgnoreCase) AndAlso k <> sPath AndAlso (bRecursive OrElse Not k.Substring(Join(sPath, "").Length).Contains("/"))).ToList
                oAnswer = Sub(w)
                              w.WriteStartElement("CatalogItems", ReportServerNamespace)
                              For Each sChild As String In oChildren
                                  WriteItem(w, "CatalogItem", sChild)
                              Next
                              w.WriteEndElement()
                          End Sub
            Case "CreateFolder", "CreateCatalogItem"
                Dim sParent As String = Child(oOperation, "Parent")
                Dim sItem As String = Join(sParent, Child(oOperation, If(oOperation.LocalName = "CreateFolder", "Folder", "Name")))
                If Not IsFolder(sParent) Then
                    WriteFault(oContext, "rsItemNotFound", "The item '" & sParent & "' cannot be found.")
                    Exit Sub
                ElseIf moCatalog.ContainsKey(sItem) AndAlso (oOperation.LocalName = "CreateFolder" OrElse Child(oOperation, "Overwrite") <> "true") Then
                    WriteFault(oContext, "rsItemAlreadyExists", "The item '" & sItem & "' already exists.")
                    Exit Sub
                End If
                If oOperation.LocalName = "CreateFolder" Then
                    moCatalog(sItem) = New CatalogItem With {.TypeName = "Folder"}
                    oAnswer = Sub(w) WriteItem(w, "ItemInfo", sItem)
                Else
                    Dim oReport As New CatalogItem With {.TypeName = Child(oOperation, "ItemType"), .Definition = Convert.FromBase64String(Child(oOperation, "Definition"))}
                    Dim oWarnings As New List(Of String())
                    ' A report's data sources, and a warning for each shared one that isn't published.
                    For Each oSource As XmlElement In ReportDataSources(oReport.Definition)
                        Dim sReference As String = Child(oSource, "DataSourceReference")
                        Dim sTarget As String = If(sReference.StartsWith("/"), sReference, Join(sParent, sReference))
                        oReport.DataSources(oSource.GetAttribute("Name")) = If(moCatalog.ContainsKey(sTarget), sTarget, "")
                        If Not moCatalog.ContainsKey(sTarget) Then oWarnings.Add({"rsDataSourceReferenceNotPublished", oSource.GetAttribute("Name"), "The report '" & sItem & "' refers to the shared data source '" & sTarget & "', which is not published on the report server."})
                    Next
                    moCatalog(sItem) = oReport
                    oAnswer = Sub(w)
                                  WriteItem(w, "ItemInfo", sItem)
                                  If oWarnings.Count = 0 Then Exit Sub
                                  w.WriteStartElement("Warnings", ReportServerNamespace)
                                  For Each asWarning As String() In oWarnings
                                      w.WriteStartElement("Warning", ReportServerNamespace)
                                      w.WriteElementString("Code", ReportServerNamespace, asWarning(0))
                                      w.WriteElementString("Severity", ReportServerNamespace, "Warning")
                                      w.WriteElementString("ObjectName", ReportServerNamespace, asWarning(1))
                                      w.WriteElementString("ObjectType", ReportServerNamespace, "DataSource")
                                      w.WriteElementString("Message", ReportServerNamespace, asWarning(2))
                                      w.WriteEndElement()
                                  Next
                                  w.WriteEndElement()
                              End Sub
                End If
            Case "GetItemDataSources", "SetItemDataSources", "SetProperties"
                If Not moCatalog.ContainsKey(sPath) Then
                    WriteFault(oContext, "rsItemNotFound", "The item '" & sPath & "' cannot be found.")
                    Exit Sub
                End If
                Dim oItem As CatalogItem = moCatalog(sPath)
                If oOperation.LocalName = "GetItemDataSources" Then
                    oAnswer = Sub(w)
                                  w.WriteStartElement("DataSources", ReportServerNamespace)
                                  For Each oSource In oItem.DataSources
                                      w.WriteStartElement("DataSource", ReportServerNamespace)
                                      w.WriteElementString("Name", ReportServerNamespace, oSource.Key)
                                      w.WriteStartElement(If(oSource.Value = "", "InvalidDataSourceReference", "DataSourceReference"), ReportServerNamespace)
                                      If oSource.Value <> "" Then w.WriteElementString("Reference", ReportServerNamespace, oSource.Value)
                                      w.WriteEndElement()
                                      w.WriteEndElement()
                                  Next
                                  w.WriteEndElement()
                              End Sub
                Else
                    For Each oEntry As XmlElement In oOperation.ChildNodes.OfType(Of XmlElement).Where(Function(e) e.LocalName <> "ItemPath").SelectMany(Function(e) e.ChildNodes.OfType(Of XmlElement))
                        If oOperation.LocalName = "SetProperties" Then
                            oItem.Properties(Child(oEntry, "Name")) = Child(oEntry, "Value")
                        ElseIf Not oItem.DataSources.ContainsKey(Child(oEntry, "Name")) OrElse Not moCatalog.ContainsKey(Child(oEntry, "DataSourceReference")) Then
                            WriteFault(oContext, "rsDataSourceNotFound", "The data source '" & Child(oEntry, "Name") & "' -> '" & Child(oEntry, "DataSourceReference") & "' cannot be set.")
                            Exit Sub
                        Else
                            oItem.DataSources(Child(oEntry, "Name")) = Child(oEntry, "DataSourceReference")
                        End If
                    Next
                End If
            ' In this stub only the operations above are answered. Every other ReportService2010
            ' operation, which Reporting Services does support, gets a fault here.
            Case Else
                WriteFault(oContext, "rsOperationNotSupported", "The operation " & oOperation.LocalName & " is not supported.")
                Exit Sub
        End Select
        WriteEnvelope(oContext, 200, Sub(w)
                                         w.WriteStartElement(oOperation.LocalName & "Response", ReportServerNamespace)
                                         If oAnswer IsNot Nothing Then oAnswer(w)
                                         w.WriteEndElement()
                                     End Sub)
    End Sub

    ''' <summary>The DataSource elements of a report definition (RDL).</summary>
    Private Function ReportDataSources(ByVal abDefinition As Byte()) As IEnumerable(Of XmlElement)
        Dim oReport As New XmlDocument
        oReport.Load(New MemoryStream(abDefinition))
        Return oReport.GetElementsByTagName("DataSource").OfType(Of XmlElement)()
    End Function

    Private Sub WriteItem(ByVal w As XmlWriter, ByVal sElement As String, ByVal sPath As String)
        w.WriteStartElement(sElement, ReportServerNamespace)
        ' In this stub the ID is digits taken from the hash of the lowercased path, so a path
        ' keeps one ID while the process runs. Reporting Services gives each item a GUID as its
        ' ID.
        w.WriteElementString("ID", ReportServerNamespace, Math.Abs(sPath.ToLowerInvariant.GetHashCode).ToString)
        w.WriteElementString("Name", ReportServerNamespace, sPath.Substring(sPath.LastIndexOf("/") + 1))
        w.WriteElementString("Path", ReportServerNamespace, sPath)
        w.WriteElementString("TypeName", ReportServerNamespace, moCatalog(sPath).TypeName)
        w.WriteEndElement()
    End Sub
End Module
