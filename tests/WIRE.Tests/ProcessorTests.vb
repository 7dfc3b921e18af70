Imports System.IO
Imports System.Xml
Imports Xunit

''' <summary>
''' WIREProcessor.exe run as a process, as the service and the wizard start it, against the warranty
''' service stand-in that tests/run.sh starts on localhost:8085.
''' </summary>
Public Class ProcessorTests
    ''' <summary>
    ''' Everything a test writes goes under this folder: the bin copy, the device file, ddm.box and
    ''' the processor's WIREProc1.log.
    ''' </summary>
    Private ReadOnly msTemp As String = NewFolder()
    Private ReadOnly msDDMBox As String = Path.Combine(msTemp, "ddm.box")

    ''' <summary>
    ''' xUnit builds a new instance for each test case, so every test starts from cleared registry
    ''' keys. The SiteCode written here is the one ReadDDR expects back in the DDR's SiteCode
    ''' attribute.
    ''' </summary>
    Public Sub New()
        ClearRegistry(WIREKey, "Software\Microsoft\SMS")
        Directory.CreateDirectory(msDDMBox)
        SetValues(WIREKey & "\Settings", "SiteCode", "ABC", "DDMBox", msDDMBox)
    End Sub

    ''' <summary>
    ''' A copy of WIRE/bin in the test's folder, its config's appSettings and URL settings set as
    ''' given in name/value pairs.
    ''' </summary>
    Private Function Install(ParamArray asSettings As String()) As String
        Dim sBin As String = Path.Combine(msTemp, "bin")
        Directory.CreateDirectory(sBin)
        For Each sFile As String In {"WIREProcessor.exe", "WIREProcessor.exe.config", "Microsoft.ConfigurationManagement.Messaging.dll"}
            ' The overwrite flag lets a later Install in the same test replace the earlier copy
            ' instead of throwing.
            File.Copy(Path.Combine(BinDir, sFile), Path.Combine(sBin, sFile), True)
        Next
        Dim sConfig As String = Path.Combine(sBin, "WIREProcessor.exe.config")
        Dim oConfig As New XmlDocument
        oConfig.Load(sConfig)
        ' Settings come in name/value pairs, read at i and i + 1. An odd count makes asSettings(i
        ' + 1) throw IndexOutOfRangeException.
        For i As Integer = 0 To asSettings.Length - 1 Step 2
            Dim oNode As XmlNode = oConfig.SelectSingleNode("//add[@key='" & asSettings(i) & "']/@value")
            If oNode Is Nothing Then oNode = oConfig.SelectSingleNode("//setting[@name='" & asSettings(i) & "']/value")
            oNode.InnerText = asSettings(i + 1)
        Next
        oConfig.Save(sConfig)
        Return Path.Combine(sBin, "WIREProcessor.exe")
    End Function

    ''' <summary>A 13-line device file, as the service writes it.</summary>
    Private Function DeviceFile(sManufacturer As String, sBIOSSN As String, Optional iLines As Integer = 13) As String
        ' The file is named after the resource ID on its first line, 16777221, which
        ' DeviceBecomesDDRWithTheServiceRecord expects back as ResourceID.
        Dim sFile As String = Path.Combine(msTemp, "16777221.txt")
        ' The BIOS serial sits at index 4 and the manufacturer at index 6, and the other fields
        ' are fixed.
        Dim asLines As String() = {"16777221", "Contoso", "KEY", "", sBIOSSN, "", sManufacturer, "Model0", "", "SecondModel", "2019-01-01", "IMEI", "Computer"}
        ' With iLines = 12, Take drops the last line, "Computer". FailureGivesItsExitCode uses
        ' that file to get exit 1.
        File.WriteAllLines(sFile, asLines.Take(iLines))
        Return sFile
    End Function

    ''' <summary>The properties of the one DDR in ddm.box.</summary>
    Private Function ReadDDR() As Dictionary(Of String, String)
        Dim asFiles As String() = Directory.GetFiles(msDDMBox, "*.DDR")
        ' The test fails here if the processor wrote no DDR or more than one.
        Assert.Single(asFiles)
        Dim oDoc As New XmlDocument
        oDoc.Load(asFiles(0))
        Assert.Equal("ABC", oDoc.DocumentElement.GetAttribute("SiteCode"))
        ' ToDictionary throws on two Property elements with the same Name, so a duplicated
        ' property fails the test too.
        Return oDoc.SelectNodes("//Property").Cast(Of XmlElement).ToDictionary(Function(e) e.GetAttribute("Name"), Function(e) e.InnerText)
    End Function

    Private ReadOnly Property LogLines As List(Of String)
        Get
            ' The file is named for process 1, the number every test here passes with /PROC"1".
            Return Helpers.LogLines(Path.Combine(msTemp, "WIREProc1.log"))
        End Get
    End Property

    ''' <summary>
    ''' No switches: exit 4, logged as process 1 in the temp folder, also where the client's logs folder
    ''' can't be written (here it is missing).
    ''' </summary>
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub NoTempFileExitsFourAndLogsWhyInTheTempFolder(bClient As Boolean)
        If bClient Then SetValues("SOFTWARE\Microsoft\SMS\Client\Configuration\Client Properties", "Local SMS Path", Path.Combine(msTemp, "client") & "/")
        Assert.Equal(4, Run(Path.Combine(BinDir, "WIREProcessor.exe"), msTemp))
        Assert.Contains(LogLines, Function(s) s.StartsWith("Command line does not contain file path"))
        Assert.Equal(bClient, LogLines.Contains("Current User does not have permissions to Local SMS Path."))
    End Sub

    <Theory>
    <InlineData("WIRO", "https")>
    <InlineData("WIRO", "http")>
    <InlineData("WIRE", "https")>
    <InlineData("WIRE", "http")>
    Public Sub DeviceBecomesDDRWithTheServiceRecord(sWebService As String, sSecurity As String)
        Dim sFile As String = DeviceFile("LENOVO", "PF1ABCDE")
        ' Each switch carries its value in quotes right after the switch name, with no space, as
        ' in /TEMPFILE"…/16777221.txt".
        Assert.Equal(0, Run(Install("WebService", sWebService, "SecurityType", sSecurity), msTemp, "/TEMPFILE""" & sFile & """", "/PROC""1"""))
        ' The device file is gone after a successful run, so the processor removes what it has
        ' handled.
        Assert.False(File.Exists(sFile))
        Assert.Contains("Sending Data to " & sWebService & " " & sSecurity, LogLines)
        Dim oDDR As Dictionary(Of String, String) = ReadDDR()
        Assert.Equal("16777221", oDDR("ResourceID"))
        Assert.Equal("LENOVO", oDDR("Manufacturer"))
        Assert.Equal("ThinkPad T480", oDDR("Model"))
        Assert.Equal("2024-07-01", oDDR("HWStartDate"))
        Assert.Equal("2027-06-30", oDDR("HWEndDate"))
        Assert.Equal("PF1ABCDE", oDDR("SerialNumber"))
        ' Compare with the 100 given for a serial the service does not hold in the next test.
        Assert.Equal("2", oDDR("DataSourceCheck"))
    End Sub

    <Fact>
    Public Sub DeviceTheServiceDoesNotHoldGetsNoWarrantyAndACheckAbove99()
        Dim sFile As String = DeviceFile("HP", "5CG8123XYZ")
        ' The shipped config is run unchanged, so only the HP serial differs from the LENOVO case.
        Assert.Equal(0, Run(Path.Combine(BinDir, "WIREProcessor.exe"), msTemp, "/TEMPFILE""" & sFile & """", "/PROC""1"""))
        Dim oDDR As Dictionary(Of String, String) = ReadDDR()
        Assert.Equal("HP", oDDR("Manufacturer"))
        Assert.Equal("No Warranty", oDDR("HWStatus"))
        Assert.Equal("100", oDDR("DataSourceCheck"))
    End Sub

    <Theory>
    <InlineData("missing file", 3)>
    <InlineData("twelve lines", 1)>
    <InlineData("WIRE unreachable", 3)>
    <InlineData("WIRO unreachable", 4)>
    <InlineData("no ddm.box", 2)>
    <InlineData("no settings", 2)>
    Public Sub FailureGivesItsExitCode(sCase As String, iExit As Integer)
        ' Only the "twelve lines" case gets the short file. Every other case starts from a valid
        ' 13-line file and breaks one other thing.
        Dim sFile As String = DeviceFile("LENOVO", "PF1ABCDE", If(sCase = "twelve lines", 12, 13))
        Dim sExe As String = Path.Combine(BinDir, "WIREProcessor.exe")
        Select Case sCase
            Case "missing file"
                File.Delete(sFile)
            Case "WIRE unreachable"
                ' Port 1 on localhost is used so that the request fails while WebService is WIRE.
                ' The result is exit 3, where the WIRO URL case below gives 4.
                sExe = Install("WebService", "WIRE", "WIREProcessor_WIRE_https_WIRE_Service", "http://localhost:1/WIRE_Service.svc")
            Case "WIRO unreachable"
                ' Only the URL is changed, and WebService stays as the shipped config has it.
                sExe = Install("WIREProcessor_WIRO_httpss_WIRE_Service", "http://localhost:1/WIRE_Service.svc")
            Case "no ddm.box"
                Directory.Delete(msDDMBox)
            Case "no settings"
                ' Clearing the whole WIRE key removes the SiteCode and DDMBox the constructor
                ' wrote, which gives the same exit 2 as a missing ddm.box.
                ClearRegistry(WIREKey)
        End Select
        Assert.Equal(iExit, Run(sExe, msTemp, "/TEMPFILE""" & sFile & """", "/PROC""1"""))
    End Sub

    ''' <summary>
    ''' The http and the https clients go through tinyproxy (started by tests/run.sh on 127.0.0.1:8899,
    ''' basic authentication wireuser/wirepass) with the password the config holds encrypted. The
    ''' service is named by this computer's name, as a request to localhost never goes through a proxy.
    ''' </summary>
    <Theory>
    <InlineData("http", "wirepass", 0)>
    <InlineData("http", "wrongpass", 4)>
    <InlineData("https", "wrongpass", 4)>
    Public Sub ProxyCarriesTheDecryptedPassword(sSecurity As String, sPassword As String, iExit As Integer)
        ' The processor assembly is loaded into this test process only to reach WorkingCode's
        ' EncryptString128Bit and ProxyPasswordKey. That way the config holds the password
        ' encrypted exactly as the processor will decrypt it.
        Dim oWorkingCode As Type = Reflection.Assembly.LoadFrom(Path.Combine(BinDir, "WIREProcessor.exe")).GetType("WIREProcessor.WorkingCode")
        Dim sEncrypted As String = CStr(oWorkingCode.GetMethod("EncryptString128Bit").Invoke(Nothing, {sPassword, oWorkingCode.GetField("ProxyPasswordKey").GetValue(Nothing)}))
        Dim sService As String = "http://" & Environment.MachineName & ":8085/WIRO/WIRE_Service.svc"
        ' Both URL settings point at the same address, so the run goes through the proxy whichever
        ' SecurityType is chosen.
        Dim sExe As String = Install("SecurityType", sSecurity, "WIREProcessor_WIRO_https_WIRE_Service", sService, "WIREProcessor_WIRO_httpss_WIRE_Service", sService, "ProxyURL", "http://127.0.0.1:8899", "ProxyUser", "wireuser", "ProxyPassword", sEncrypted)
        Dim sFile As String = DeviceFile("LENOVO", "PF1ABCDE")
        Assert.Equal(iExit, Run(sExe, msTemp, "/TEMPFILE""" & sFile & """", "/PROC""1"""))
        ' The line is expected with the wrong password too, so decryption happens before the proxy
        ' refuses; those runs end with exit 4.
        Assert.Contains("...Proxy Password detected.", LogLines)
    End Sub
End Class
