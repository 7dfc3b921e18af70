' Stand-in for the vendor's WIRE and WIRO warranty services, which cannot be had here. It answers the
' SOAP operation GetWarrantyData of WIREProcessor's four client sets on any path, over plain http on
' localhost, and looks each device up in warranty.csv by manufacturer and serial number.
Imports System.IO
Imports System.Net
Imports System.Xml
Imports Microsoft.VisualBasic.FileIO

Module WarrantyService
    Private Const ServiceNamespace As String = "http://tempuri.org/"
    Private Const DataNamespace As String = "http://schemas.datacontract.org/2004/07/WIRE_Service"

    ''' <summary>WIREOutputData's elements, in the order the client's serializer reads them.</summary>
    Private ReadOnly masOutputFields As String() = {"bVPC", "iDataSourceCheck", "sDescription", "sHWDeliverables", "sHWEndDate", "sHWService", "sHWServiceLevel", "sHWStartDate", "sHWStatus", "sLine", "sManufacturer", "sModel", "sSWDeliverables", "sSWEndDate", "sSWService", "sSWServiceLevel", "sSWStartDate", "sSWStatus", "sSecondModel", "sSerialNumber", "sStatus"}

    Private moRecords As New List(Of Dictionary(Of String, String))

    ''' <summary>
    ''' Arguments: the port (default 8085), the data file. It answers on localhost and on this
    ''' computer's name, which a client reaches through a proxy (localhost never goes through one);
    ''' Mono's listener takes a request for the name only under the wildcard host.
    ''' </summary>
    Sub Main(ByVal asArgs As String())
        Dim sPort As String = If(asArgs.Length > 0, asArgs(0), "8085")
        Dim sData As String = If(asArgs.Length > 1, asArgs(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "warranty.csv"))
        Using oParser As New TextFieldParser(sData)
            oParser.SetDelimiters(",")
            Dim asHeader As String() = oParser.ReadFields()
            Do Until oParser.EndOfData
                Dim asFields As String() = oParser.ReadFields()
                Dim oRecord As New Dictionary(Of String, String)
                For i As Integer = 0 To asHeader.Length - 1
                    oRecord(asHeader(i)) = asFields(i)
                Next
                moRecords.Add(oRecord)
            Loop
        End Using

        Dim oListener As New HttpListener
        oListener.Prefixes.Add("http://*:" & sPort & "/")
        oListener.Start()
        Console.WriteLine("Warranty service stand-in on port " & sPort & " with " & moRecords.Count & " records from " & sData)
        Do
            Dim oContext As HttpListenerContext = oListener.GetContext()
            Try
                Answer(oContext)
            Catch ex As Exception
                WriteFault(oContext, "Client", ex.Message)
            End Try
        Loop
    End Sub

    Private Sub Answer(ByVal oContext As HttpListenerContext)
        Dim oOperation As XmlElement = ReadOperation(oContext)
        Dim oInfo As XmlElement = oOperation.ChildNodes.OfType(Of XmlElement).FirstOrDefault(Function(e) e.LocalName = "WIREInfo")
        If oOperation.LocalName <> "GetWarrantyData" OrElse oInfo Is Nothing Then Throw New ArgumentException("The request holds no GetWarrantyData/WIREInfo")
        Dim fInput As Func(Of String, String) = Function(sName) Child(oInfo, sName).Trim

        Dim asSerials As String() = {fInput("sBIOSSN"), fInput("sESN"), fInput("sBBSN")}
        Dim oFound As Dictionary(Of String, String) = moRecords.FirstOrDefault(Function(r) String.Equals(r("sManufacturer"), fInput("sManufacturer"), StringComparison.OrdinalIgnoreCase) AndAlso asSerials.Contains(r("sSerialNumber"), StringComparer.OrdinalIgnoreCase))
        Dim oAnswer As New Dictionary(Of String, String)
        If oFound IsNot Nothing Then
            For Each oPair In oFound
                oAnswer(oPair.Key) = oPair.Value
            Next
            oAnswer("sStatus") = "Found"
        Else
            ' A device this service doesn't hold: no warranty, and a data source check that asks for
            ' the device to be looked up again.
            oAnswer("bVPC") = "false"
            oAnswer("iDataSourceCheck") = "100"
            oAnswer("sManufacturer") = fInput("sManufacturer")
            oAnswer("sModel") = fInput("sModel")
            oAnswer("sSerialNumber") = asSerials.FirstOrDefault(Function(s) s <> "")
            oAnswer("sHWStatus") = "No Warranty"
            oAnswer("sStatus") = "Not Found"
        End If
        oAnswer("sSecondModel") = fInput("sSecondModel")
        Console.WriteLine(oContext.Request.Url.AbsolutePath & ": " & fInput("sManufacturer") & " " & String.Join("/", asSerials) & " -> " & oAnswer("sStatus"))

        WriteEnvelope(oContext, 200, Sub(w)
                                         w.WriteStartElement("GetWarrantyDataResponse", ServiceNamespace)
                                         w.WriteStartElement("GetWarrantyDataResult", ServiceNamespace)
                                         For Each sField As String In masOutputFields
                                             Dim sValue As String = Nothing
                                             If oAnswer.TryGetValue(sField, sValue) AndAlso sValue <> "" Then
                                                 w.WriteElementString(sField, DataNamespace, sValue)
                                             End If
                                         Next
                                         w.WriteEndElement()
                                         w.WriteEndElement()
                                     End Sub)
    End Sub
End Module
