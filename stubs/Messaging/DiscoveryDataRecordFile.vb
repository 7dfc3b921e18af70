' Stand-in for Configuration Manager's DiscoveryDataRecordFile (Microsoft.ConfigurationManagement.Messaging),
' which NuGet does not serve. It holds only what WIREProcessor calls, and writes the record as a plain
' XML file into the ddm.box folder it is given, for the site (or a test) to read.
Imports System.IO
Imports System.Xml

Namespace Messages.Server

    ''' <summary>
    ''' Flag values of a discovery property, as WIREProcessor's ADDPROP_ constants give them.
    ''' </summary>
    <Flags()>
    Public Enum DdmDiscoveryFlags
        None = &H0
        Key = &H8
        Name = &H40
    End Enum

    Public Class DiscoveryDataRecordFile
        Private ReadOnly msAgentName As String
        Private ReadOnly moProperties As New List(Of String())

        Public Property SiteCode As String
        Public Property Architecture As String

        Public Sub New(ByVal sAgentName As String)
            msAgentName = sAgentName
        End Sub

        Public Sub AddStringProperty(ByVal sName As String, ByVal eFlags As DdmDiscoveryFlags, ByVal iLength As Integer, ByVal sValue As String)
            moProperties.Add(New String() {sName, CInt(eFlags).ToString, iLength.ToString, If(sValue, "")})
        End Sub

        ''' <summary>
        ''' Writes a new file with a unique name ending in .DDR into sFolder. A missing or read-only
        ''' folder throws, as the real serializer does.
        ''' </summary>
        Public Sub SerializeToFile(ByVal sFolder As String)
            Dim sFile As String = Path.Combine(sFolder, Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper & ".DDR")
            Using oStream As New FileStream(sFile, FileMode.CreateNew, FileAccess.Write)
                Using oWriter As XmlWriter = XmlWriter.Create(oStream, New XmlWriterSettings With {.Indent = True})
                    oWriter.WriteStartElement("DiscoveryDataRecord")
                    oWriter.WriteAttributeString("AgentName", msAgentName)
                    oWriter.WriteAttributeString("SiteCode", SiteCode)
                    oWriter.WriteAttributeString("Architecture", Architecture)
                    For Each asProperty As String() In moProperties
                        oWriter.WriteStartElement("Property")
                        oWriter.WriteAttributeString("Name", asProperty(0))
                        oWriter.WriteAttributeString("Flags", asProperty(1))
                        oWriter.WriteAttributeString("Length", asProperty(2))
                        oWriter.WriteString(asProperty(3))
                        oWriter.WriteEndElement()
                    Next
                    oWriter.WriteEndElement()
                End Using
            End Using
        End Sub
    End Class

End Namespace
