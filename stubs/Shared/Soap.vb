' The SOAP 1.1 envelope of the service stand-ins (warranty, report server, telemetry): reading a
' request's operation element and writing an answer or a fault.
Imports System.Net
Imports System.Xml

Module Soap
    Public Const SoapNamespace As String = "http://schemas.xmlsoap.org/soap/envelope/"

    ''' <summary>The operation element inside the request's Body.</summary>
    Public Function ReadOperation(ByVal oContext As HttpListenerContext) As XmlElement
        Dim oRequest As New XmlDocument
        oRequest.Load(oContext.Request.InputStream)
        Dim oNames As New XmlNamespaceManager(oRequest.NameTable)
        oNames.AddNamespace("soap", SoapNamespace)
        Dim oOperation As XmlElement = CType(oRequest.SelectSingleNode("/soap:Envelope/soap:Body/*", oNames), XmlElement)
        If oOperation Is Nothing Then Throw New ArgumentException("The request holds no SOAP body")
        Return oOperation
    End Function

    ''' <summary>The text of a child element of the operation, by local name; "" when it is absent.</summary>
    Public Function Child(ByVal oElement As XmlElement, ByVal sName As String) As String
        Dim oChild As XmlNode = oElement.ChildNodes.Cast(Of XmlNode).FirstOrDefault(Function(n) n.LocalName = sName)
        Return If(oChild Is Nothing, "", oChild.InnerText)
    End Function

    Public Sub WriteEnvelope(ByVal oContext As HttpListenerContext, ByVal iStatus As Integer, ByVal oBody As Action(Of XmlWriter))
        oContext.Response.StatusCode = iStatus
        oContext.Response.ContentType = "text/xml; charset=utf-8"
        Using oWriter As XmlWriter = XmlWriter.Create(oContext.Response.OutputStream, New XmlWriterSettings With {.Encoding = New Text.UTF8Encoding(False)})
            oWriter.WriteStartElement("soap", "Envelope", SoapNamespace)
            oWriter.WriteStartElement("soap", "Body", SoapNamespace)
            oBody(oWriter)
            oWriter.WriteEndElement()
            oWriter.WriteEndElement()
        End Using
        oContext.Response.Close()
    End Sub

    ''' <summary>A fault, which the client throws as a SoapException; its detail holds an error code.</summary>
    Public Sub WriteFault(ByVal oContext As HttpListenerContext, ByVal sCode As String, ByVal sMessage As String)
        Console.WriteLine("Fault " & sCode & ": " & sMessage)
        WriteEnvelope(oContext, 500, Sub(w)
                                         w.WriteStartElement("soap", "Fault", SoapNamespace)
                                         w.WriteElementString("faultcode", "soap:Server")
                                         w.WriteElementString("faultstring", sMessage)
                                         w.WriteStartElement("detail")
                                         w.WriteElementString("ErrorCode", sCode)
                                         w.WriteElementString("Message", sMessage)
                                         w.WriteEndElement()
                                         w.WriteEndElement()
                                     End Sub)
    End Sub
End Module
