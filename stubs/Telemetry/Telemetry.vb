' Stand-in for the vendor's telemetry service, which cannot be had here. It answers the SOAP operation
' AddSetupData of WIRESetup's Tracker_Service client on any path, keeps each record it receives, and
' shows them all to a GET, one record a line.
Imports System.Net
Imports System.Xml

Module Telemetry
    Private ReadOnly moRecords As New List(Of String)

    ''' <summary>Argument: the port (default 8086), on localhost.</summary>
    Sub Main(ByVal asArgs As String())
        Dim sPort As String = If(asArgs.Length > 0, asArgs(0), "8086")
        Dim oListener As New HttpListener
        oListener.Prefixes.Add("http://localhost:" & sPort & "/")
        oListener.Start()
        Console.WriteLine("Telemetry stand-in on http://localhost:" & sPort & "/")
        Do
            Dim oContext As HttpListenerContext = oListener.GetContext()
            Try
                If oContext.Request.HttpMethod = "GET" Then
                    Dim abText As Byte() = Text.Encoding.UTF8.GetBytes(String.Join(vbLf, moRecords) & vbLf)
                    oContext.Response.ContentType = "text/plain; charset=utf-8"
                    oContext.Response.OutputStream.Write(abText, 0, abText.Length)
                    oContext.Response.Close()
                    Continue Do
                End If
                Dim oOperation As XmlElement = ReadOperation(oContext)
                Dim oData As XmlElement = oOperation.ChildNodes.OfType(Of XmlElement).FirstOrDefault
                If oOperation.LocalName <> "AddSetupData" OrElse oData Is Nothing Then Throw New ArgumentException("The request holds no AddSetupData record")
                ' The record as name=value pairs, in the order the client sent them.
                moRecords.Add(String.Join(" ", oData.ChildNodes.OfType(Of XmlElement).Select(Function(e) e.LocalName & "=" & e.InnerText)))
                Console.WriteLine("Record " & moRecords.Count & ": " & moRecords.Last)
                WriteEnvelope(oContext, 200, Sub(w)
                                                 w.WriteStartElement("AddSetupDataResponse", oOperation.NamespaceURI)
                                                 w.WriteElementString("AddSetupDataResult", oOperation.NamespaceURI, "Recorded: " & moRecords.Count & " records")
                                                 w.WriteEndElement()
                                             End Sub)
            Catch ex As Exception
                WriteFault(oContext, "Client", ex.Message)
            End Try
        Loop
    End Sub
End Module
