Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' WIRESetup behind the licence, from a copy of the install layout, with the site and SQL Server
''' stand-ins: it begins at AssignVariables and the telemetry panel, as frmMain does after a valid
''' key, and goes through the panels and the install run as a user clicks them.
''' </summary>
Public Class InstallTests
    ''' <summary>
    ''' NewFolder returns the parent's folder through WIRE_TEST_FOLDER when the test runs in its own
    ''' process, so the parent and the child share msTemp and every path derived from it below.
    ''' </summary>
    Private ReadOnly msTemp As String = NewFolder()
    Private ReadOnly msSite As String = Path.Combine(msTemp, "site")
    ''' <summary>
    ''' InOwnInstall copies the install layout into sFolder/WIRE, so this is where the child process
    ''' runs setup from.
    ''' </summary>
    Private ReadOnly msInstall As String = Path.Combine(msTemp, "WIRE")
    ''' <summary>
    ''' Each read opens the Settings key anew and disposes it, so a value that setup wrote during
    ''' the test is what the assertions see.
    ''' </summary>
    Private ReadOnly Property Settings(sName As String) As Object
        Get
            Using oKey As RegistryKey = Registry.LocalMachine.OpenSubKey(WIREKey & "\Settings")
                Return oKey.GetValue(sName)
            End Using
        End Get
    End Property

    ''' <summary>
    ''' xUnit builds a new instance for each test, and RunTest builds another in the child process,
    ''' so these keys are cleared in both processes before a test body runs.
    ''' </summary>
    Public Sub New()
        ' ClearRegistry deletes each key's folder under MONO_REGISTRY_PATH and drops Mono's cached
        ' handlers for it, so values from an earlier test can't leak in.
        ClearRegistry(WIREKey, "Software\Microsoft\SMS", "Software\Microsoft\Microsoft SQL Server")
    End Sub

    ''' <summary>The site stand-in and the service's key; then the site server step.</summary>
    Private Sub PrepareSetup()
        SeedSite(msSite)
        ' NextCheck starts a day ahead, so the check that it lies within a minute of now can pass
        ' only if setup rewrote it.
        SetValues(WIREKey & "\Service", "Version", "1.0.0.0", "NextCheck", Now.AddDays(1).ToString)
        OnUi(Sub()
                 Setup("GetLogFilePath")
                 Setup("VerifySiteServer")
             End Sub)
    End Sub

    ''' <summary>
    ''' The folder is put in front of the parts to form one array for Path.Combine; for example,
    ''' ReadText("WIRE", "MOF", "WIRE.mof") reads msTemp/WIRE/MOF/WIRE.mof.
    ''' </summary>
    Private Function ReadText(ParamArray asPath As String()) As String
        Return File.ReadAllText(Path.Combine({msTemp}.Concat(asPath).ToArray))
    End Function

    <Fact>
    Public Sub ClickedThroughFromTheTelemetryPanelToComplete()
        ' In the parent this copies the install, runs the test in a child and returns True once
        ' the child passed; in the child it returns False and the body below runs.
        If InOwnInstall(Me, NameOf(ClickedThroughFromTheTelemetryPanelToComplete), msTemp) Then Return
        PrepareSetup()
        ' Open Log File goes to the desktop's default application for text, here one that keeps a copy.
        Dim sDesktop As String = Path.Combine(msTemp, "desktop")
        ' The desktop entry copies whatever file it is given to opened.log, so that file's
        ' existence later shows Open Log File launched the default text application.
        Directory.CreateDirectory(Path.Combine(sDesktop, "applications"))
        File.WriteAllText(Path.Combine(sDesktop, "applications", "keep.desktop"), "[Desktop Entry]" & vbLf & "Type=Application" & vbLf & "Name=Keep" & vbLf & "Exec=cp %f " & Path.Combine(msTemp, "opened.log") & vbLf & "MimeType=text/plain;text/x-log;" & vbLf)
        ' mimeapps.list maps both text types to that entry; XDG_DATA_HOME and XDG_CONFIG_HOME both
        ' point at sDesktop, which holds the applications folder and this list.
        File.WriteAllText(Path.Combine(sDesktop, "mimeapps.list"), "[Default Applications]" & vbLf & "text/plain=keep.desktop" & vbLf & "text/x-log=keep.desktop" & vbLf)
        ' The variables are set in this process, so any process it starts from here on inherits
        ' them.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", sDesktop)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sDesktop)

        ' These lists are filled inside the callback and checked only after OnUi returns.
        Dim oPanels As New List(Of String)
        Dim oCollections As New List(Of String)
        Dim oChecked As New List(Of String)
        Dim sDisclosure As String = Nothing
        Dim sLogLabel As String = Nothing
        Dim asRefusals As String() = Nothing
        OnUi(Sub() MainForm.ShowDialog(), Enumerable.Repeat(DialogResult.Yes, 20).ToArray,
             Sub(f)
                 ' What the licence step leaves behind a valid key.
                 SetSetup("gsLicenseKey", "TEST-LICENCE-KEY")
                 SetSetup("gsCompanyName", "Contoso")
                 ' AssignVariables must report success before the telemetry panel is loaded.
                 Assert.True(CBool(Setup("AssignVariables")))
                 CallForm(f, "LoadTelemetry")
                 ' After each step the visible panel is recorded; the whole sequence is compared
                 ' with the expected eleven names after the dialog closes.
                 oPanels.Add(VisiblePanel(f))
                 sDisclosure = Find(Of RichTextBox)(f, "rtbText").Text
                 Click(f, "cmdNextTele")
                 oPanels.Add(VisiblePanel(f))
                 ' Checking the proxy option is what puts pnlProxy into the expected path after
                 ' the report panel.
                 Find(Of CheckBox)(f, "chkProxy").Checked = True
                 Click(f, "cmdNextOptions")
                 oPanels.Add(VisiblePanel(f))
                 Dim oList As CheckedListBox = Find(Of CheckedListBox)(f, "lstCollect")
                 oCollections.AddRange(oList.Items.Cast(Of String))
                 oChecked.AddRange(oList.CheckedItems.Cast(Of String))
                 ' Each panel refuses what it must before it goes on.
                 oList.SetItemChecked(oList.Items.IndexOf("All Desktop and Server Clients"), False)
                 Click(f, "btnNextCollect")
                 oPanels.Add(VisiblePanel(f))
                 oList.SetItemChecked(oList.Items.IndexOf("All Desktop and Server Clients"), True)
                 Click(f, "btnNextCollect")
                 oPanels.Add(VisiblePanel(f))
                 Dim oServers As CheckedListBox = Find(Of CheckedListBox)(f, "lstSRSConnect")
                 oChecked.AddRange(oServers.CheckedItems.Cast(Of String))
                 oChecked.Add(Find(Of TextBox)(f, "txtSRSFolder").Text)
                 ' Unchecking the first report server makes Next refuse with the second message
                 ' and stay on pnlReport.
                 oServers.SetItemChecked(0, False)
                 Click(f, "cmdNextReport")
                 oPanels.Add(VisiblePanel(f))
                 oServers.SetItemChecked(0, True)
                 Click(f, "cmdNextReport")
                 oPanels.Add(VisiblePanel(f))
                 ' A URL without the http prefix gives the third refusal and keeps pnlProxy
                 ' showing.
                 Find(Of TextBox)(f, "txtProxyURL").Text = "proxy.contoso.example:8080"
                 Click(f, "cmdNextProxy")
                 oPanels.Add(VisiblePanel(f))
                 ' The messages are copied here so that later ones, such as the run-now question,
                 ' stay out of the three-refusal comparison.
                 asRefusals = Messages.ToArray
                 ' Back to the report panel and on again: its checked servers are taken afresh.
                 Click(f, "cmdBackProxy")
                 oPanels.Add(VisiblePanel(f))
                 Click(f, "cmdNextReport")
                 oPanels.Add(VisiblePanel(f))
                 ' Now valid values, so Next reaches pnlComplete; the user and password are
                 ' checked later in the processor's config.
                 Find(Of TextBox)(f, "txtProxyURL").Text = "http://proxy.contoso.example:8080"
                 Find(Of TextBox)(f, "txtProxyUser").Text = "CONTOSO\proxyuser"
                 Find(Of TextBox)(f, "txtProxyPassword").Text = "Proxy-Pass1"
                 Click(f, "cmdNextProxy")
                 oPanels.Add(VisiblePanel(f))
                 sLogLabel = Find(Of Label)(f, "lblLog").Text
                 ' Finish must sit inside the complete panel's client area, in the panel's own
                 ' coordinates.
                 Assert.True(Find(Of Panel)(f, "pnlComplete").ClientRectangle.Contains(Find(Of Button)(f, "cmdFinish").Bounds), "Finish lies outside the complete panel")
                 ' Open Log File is clicked before the form closes; the copy it makes is awaited
                 ' at the end.
                 Click(f, "cmdOpen")
                 f.Close()
             End Sub)

        ' The trace: telemetry, options, collection refused then passed, report refused then
        ' passed, proxy refused, back to report, proxy again, complete.
        Assert.Equal({"pnlTelemetry", "pnlOptions", "pnlCollection", "pnlCollection", "pnlReport", "pnlReport", "pnlProxy", "pnlProxy", "pnlReport", "pnlProxy", "pnlComplete"}, oPanels)
        Assert.Equal({"To continue, please select at least one collection", "At least one reporting point must be selected to continue.", "Please ensure the Proxy URL has the http prefix."}, asRefusals)
        ' The log path is read from setup after the dialog has closed, and its message texts are
        ' taken in order.
        Dim oLog As List(Of String) = LogLines(CStr(Setup("gsLogFileName")))

        ' W3: site details from the SCCM provider stand-in.
        Assert.Equal("ABC", Settings("SiteCode"))
        Assert.Equal("localhost", Settings("SQLServer"))
        Assert.Equal("CM_ABC", Settings("SQLDB"))
        ' The connection string is compared exactly, including the space before
        ' Trusted_Connection.
        Assert.Equal("Server=localhost,14334;Database=CM_ABC; Trusted_Connection=True;", Settings("SQLConnection"))
        ' The expected value joins the platform separator from Path.Combine with the backslashes
        ' setup appends, so it must match character for character.
        Assert.Equal(Path.Combine(msSite, "SMS") & "\inboxes\auth\ddm.box", Settings("DDMBox"))
        Assert.Contains(oLog, Function(s) s.StartsWith("SQL Version: WIRE SQL Server substitute 1.0 (SQLite "))
        Assert.Contains("Base folder: ConfigMgr_ABC", oLog)
        Assert.Contains("Report Server URI: http://" & Environment.MachineName & "/ReportServer", oLog)
        Assert.Contains("...SCCM Version: CM16", oLog)
        ' W4: the disclosure, and what Next writes.
        Assert.StartsWith("Telemetry disclosure", sDisclosure)
        Using oKey As RegistryKey = Registry.LocalMachine.OpenSubKey(WIREKey)
            ' The four values are read in the order of the names and compared pairwise.
            Assert.Equal({"TEST-LICENCE-KEY", "Contoso", "1.0.0.0", "Slow"}, {"LicenseKey", "CompanyName", "Version", "RingCode"}.Select(Function(n) oKey.GetValue(n)))
        End Using
        Assert.Equal(msTemp, Settings("Path"))
        ' W5: the report package.
        Assert.Equal({"7.0", "2026-08-01", "WIRE Developers"}, {"XML_Version", "XML_DateEdited", "XML_Editor"}.Select(Function(n) Settings(n)))
        Assert.Contains("ES_WIRE", ReadText("WIRE", "MOF", "WIRE_Config.mof"))
        Assert.Contains("SMS_Report(TRUE)", ReadText("WIRE", "MOF", "WIRE.mof"))
        Assert.Contains("...Reading: WIRE Warranty Details", oLog)
        ' W6, W7: collections and report servers.
        Assert.Equal({"All Desktop and Server Clients", "Lab Computers"}, oCollections)
        Assert.Equal({"All Desktop and Server Clients", "http://" & Environment.MachineName & "/ReportServer", "ConfigMgr_ABC/WIRE"}, oChecked)
        ' Of the two listed collections only one stays checked, and the setting holds a single ID
        ' as a string array.
        Assert.Equal({"SMSDM003"}, CType(Settings("Collections"), String()))
        ' W8: the proxy reaches the processor, whose own Decrypt gives back the password typed.
        Dim oConfig As New XmlDocument
        oConfig.Load(Path.Combine(msInstall, "bin", "WIREProcessor.exe.config"))
        Dim fSetting As Func(Of String, String) = Function(n) oConfig.SelectSingleNode("//appSettings/add[@key='" & n & "']/@value").Value
        Assert.Equal({"http://proxy.contoso.example:8080", "CONTOSO\proxyuser"}, {fSetting("ProxyURL"), fSetting("ProxyUser")})
        ' The processor assembly is loaded from the copied install, so its own key and Decrypt are
        ' the ones tested.
        Dim oWorkingCode As Type = Assembly.LoadFrom(Path.Combine(msInstall, "bin", "WIREProcessor.exe")).GetType("WIREProcessor.WorkingCode")
        ' Invoke with Nothing works only for a Shared method, so Decrypt and ProxyPasswordKey are
        ' read as Shared members; the decrypted value must equal the password typed earlier.
        Assert.Equal("Proxy-Pass1", oWorkingCode.GetMethod("Decrypt").Invoke(Nothing, {fSetting("ProxyPassword"), oWorkingCode.GetField("ProxyPasswordKey").GetValue(Nothing)}))
        ' W9: client settings, the site server's own DDR, clean-up and "run WIRE now?".
        Dim sHinv As String = Path.Combine(msSite, "SMS", "inboxes", "clifiles.src", "hinv")
        ' Sorting the names makes the comparison independent of the order GetFiles returns.
        Assert.Equal({"Configuration.mof", "ConfigurationBackup.mof"}, Directory.GetFiles(sHinv).Select(Function(s) Path.GetFileName(s)).OrderBy(Function(s) s))
        Assert.StartsWith("// Hardware inventory classes", ReadText("site", "SMS", "inboxes", "clifiles.src", "hinv", "Configuration.mof"))
        Assert.Contains("ES_WIRE", ReadText("site", "SMS", "inboxes", "clifiles.src", "hinv", "Configuration.mof"))
        ' The imported file's text must equal the WIRE.mof that setup wrote.
        Assert.Equal(ReadText("WIRE", "MOF", "WIRE.mof"), ReadText("site", "imported-00000000-0000-0000-0000-000000000001.mof"))
        Assert.Contains("Would you like to run WIRE now?", Messages)
        Using oKey As RegistryKey = Registry.LocalMachine.OpenSubKey(WIREKey & "\Service")
            Assert.InRange(CDate(oKey.GetValue("NextCheck")), Now.AddSeconds(-5), Now.AddMinutes(1))
        End Using
        ' WaitFor polls every 250 ms for up to 60 seconds and treats an IOException as not yet,
        ' since the DDR may arrive after setup returns.
        Assert.True(WaitFor(Function() Directory.GetFiles(Path.Combine(msSite, "SMS", "inboxes", "auth", "ddm.box")).Length = 1))
        ' Exactly one DDR lies in the box, and it must carry this ResourceID property, flags and
        ' length as written.
        Assert.Contains("<Property Name=""ResourceID"" Flags=""72"" Length=""400"">16777220</Property>", File.ReadAllText(Directory.GetFiles(Path.Combine(msSite, "SMS", "inboxes", "auth", "ddm.box"))(0)))
        Assert.True(File.Exists(Path.Combine(msInstall, "Setup", "Reports", "WIRE.eis")))
        ' The install's Reports folder must be left with no subdirectories.
        Assert.Empty(Directory.GetDirectories(Path.Combine(msInstall, "Reports")))
        ' W9: the reports on the report server stand-in, and the telemetry record.
        Dim asCatalog As String() = Catalog()
        ' This data source suffix is shared by both SSRS reports, whose lines must begin with it
        ' followed by " (".
        Dim sSource As String = " DataSource CMSQL->/ConfigMgr_ABC/{5C6358F2-4BB6-4a1b-A16E-8D96795D8602}"
        Assert.Contains("Folder /ConfigMgr_ABC/WIRE", asCatalog)
        Assert.Contains(asCatalog, Function(l) l.StartsWith("Report /ConfigMgr_ABC/WIRE/WIRE Warranty" & sSource & " ("))
        Assert.Contains(asCatalog, Function(l) l.StartsWith("Report /ConfigMgr_ABC/WIRE/Details/WIRE Warranty Details Hidden=True" & sSource & " ("))
        Assert.Contains("PowerBIReport /ConfigMgr_ABC/WIRE/WIRE Warranty Dashboard (271 bytes)", asCatalog)
        ' One "Creating" line means the report was created once in this run.
        Assert.Equal(1, oLog.Where(Function(s) s = "...Creating: WIRE Warranty").Count)
        ' The pattern is anchored at both ends, so the newest telemetry record must hold exactly
        ' these fields in this order; sOSVer only has to start with a non-space character.
        Assert.Matches("^sCompany=Contoso sErrors=False sLK=TEST-LICENCE-KEY sOSVer=\S.* sProduct=WIRE Setup sRBA=True sRemoteSQL=False sRemoteSSRS=True sSCCMVer=CM16 sSQLVer=WIRE SQL Server substitute 1.0 \(SQLite [0-9.]+\) - sVersion=1.0.0.0$", TelemetryRecords.Last)
        ' W10: the complete panel and Open Log File.
        Assert.Equal("Your Log file is located at: " & CStr(Setup("gsLogFileName")), sLogLabel)
        Assert.True(WaitFor(Function() File.Exists(Path.Combine(msTemp, "opened.log"))))
    End Sub

    ''' <summary>
    ''' The site server's own device file: a server with no inventory row yet is skipped, and one
    ''' whose joins give two rows (two enclosures) gets its file and a processor run, whose DDR comes.
    ''' </summary>
    <Fact>
    Public Sub SiteServerStepSkipsAServerWithoutInventoryAndTakesOneWithTwoEnclosures()
        ' This test runs from a copied install too, in its own process.
        If InOwnInstall(Me, NameOf(SiteServerStepSkipsAServerWithoutInventoryAndTakesOneWithTwoEnclosures), msTemp) Then Return
        PrepareSetup()
        Using oConnection As New SqlClient.SqlConnection("Server=localhost,14334;Database=CM_ABC; Trusted_Connection=True;")
            oConnection.Open()
            ' One valid system row and two enclosure rows for the same resource ID make the joins
            ' yield two rows for that server.
            Using oCommand As New SqlClient.SqlCommand("INSERT INTO v_R_System_Valid VALUES (@ResourceID, @Name, 1); INSERT INTO v_GS_SYSTEM_ENCLOSURE VALUES (@ResourceID, 'ENC-1'), (@ResourceID, 'ENC-2')", oConnection)
                oCommand.Parameters.AddWithValue("@ResourceID", 16777230)
                oCommand.Parameters.AddWithValue("@Name", "SRV-TWO-ENCLOSURES")
                oCommand.ExecuteNonQuery()
            End Using
        End Using
        OnUi(Sub()
                 SetSetup("gsLicenseKey", "TEST-LICENCE-KEY")
                 SetSetup("gsCompanyName", "Contoso")
                 Setup("AssignVariables")
                 ' The first name has no inventory row, so only the second should produce a device
                 ' file and a processor run.
                 For Each sServer As String In {"SRV-NO-INVENTORY", "SRV-TWO-ENCLOSURES"}
                     SetSetup("gsSiteServer", sServer)
                     Setup("SendToWIREProcessor")
                 Next
             End Sub)
        Dim oLog As List(Of String) = LogLines(CStr(Setup("gsLogFileName")))
        ' Two ComputerName lines, both for the second server, show one per joined row and none for
        ' the skipped server.
        Assert.Equal({"ComputerName: SRV-TWO-ENCLOSURES", "ComputerName: SRV-TWO-ENCLOSURES"}, oLog.Where(Function(s) s.StartsWith("ComputerName: ")))
        ' The two rows still give a single send.
        Assert.Equal(1, oLog.Where(Function(s) s = "...Info sent").Count)
        Assert.DoesNotContain(oLog, Function(s) s.StartsWith("Error"))
        Dim sBox As String = Path.Combine(msSite, "SMS", "inboxes", "auth", "ddm.box")
        ' The one DDR in the box must carry the inserted resource ID.
        Assert.True(WaitFor(Function() Directory.GetFiles(sBox).Length = 1 AndAlso File.ReadAllText(Directory.GetFiles(sBox)(0)).Contains(">16777230</Property>")))
    End Sub

    ''' <summary>The report server stand-in's catalog, an item a line.</summary>
    Private Function Catalog() As String()
        Using oClient As New Net.WebClient
            ' Lines are split on LF and empty entries dropped, so a trailing newline adds no item.
            Return oClient.DownloadString("http://" & Environment.MachineName & "/ReportServer/catalog").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function

    ''' <summary>The records the telemetry stand-in holds.</summary>
    Private Function TelemetryRecords() As String()
        Using oClient As New Net.WebClient
            ' Same split; the test reads the last line as the newest record.
            Return oClient.DownloadString("http://localhost:8086/").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function

    ''' <summary>
    ''' A second install run replaces the Power BI report and the SSRS reports, as the first left them.
    ''' </summary>
    <Fact>
    Public Sub SecondInstallRunReplacesTheReports()
        ' A copied install is needed because the report files are read from the install layout.
        If InOwnInstall(Me, NameOf(SecondInstallRunReplacesTheReports), msTemp) Then Return
        PrepareSetup()
        OnUi(Sub()
                 Setup("AssignVariables")
                 Setup("ReadXMLFile")
                 ' What the report panel leaves.
                 CType(Setup("gsSRSConnect"), List(Of String)).Add("http://" & Environment.MachineName & "/ReportServer/ReportService2010.asmx")
                 SetSetup("gsSRSFolder", "ConfigMgr_ABC")
                 SetSetup("gsWIREFolderName", "WIRE")
                 ' Both report steps run twice against the same server to check that the second
                 ' run replaces what the first created.
                 For iRun As Integer = 1 To 2
                     Setup("CreateBIReports")
                     Setup("CreateSSRSReports")
                 Next
             End Sub)
        Dim oLog As List(Of String) = LogLines(CStr(Setup("gsLogFileName")))
        ' "Created" twice and "Hide report" twice: one of each per run, with no error in either.
        Assert.Equal(2, oLog.Where(Function(s) s = "....Status Code: Created").Count)
        Assert.Equal(2, oLog.Where(Function(s) s.StartsWith("...Hide report: ")).Count)
        Assert.DoesNotContain(oLog, Function(s) s.Contains("Error"))
    End Sub

    ''' <summary>Telemetry: RBA is False only for CM12 and CM07; the SQL version up to its first "-".</summary>
    <Theory>
    <InlineData("CM12", "False")>
    <InlineData("CM16", "True")>
    Public Sub TelemetryRecordTellsRoleBasedAdministrationFromTheCMVersion(sVersion As String, sRBA As String)
        ' The two theory arguments go to the child as strings, and RunTest converts them back to
        ' each parameter's type.
        If InOwnProcess(Me, NameOf(TelemetryRecordTellsRoleBasedAdministrationFromTheCMVersion), msTemp, False, sVersion, sRBA) Then Return
        Setup("FindTempDirectory")
        SetSetup("gsSCCMVer", sVersion)
        ' The SQL version holds a "-", so the record must show the text up to it and the
        ' separator.
        SetSetup("msSQLVer", "Microsoft SQL Server 2019 (RTM) - 15.0.2000.5 (X64)")
        Setup("SendTelemetryData")
        Assert.Contains(" sRBA=" & sRBA & " ", TelemetryRecords.Last)
        Assert.Contains(" sSQLVer=Microsoft SQL Server 2019 (RTM) - ", TelemetryRecords.Last)
    End Sub

    ''' <summary>
    ''' A second run of setup finds its package again and appends the configuration MOF edit only
    ''' once, keeping each original as a backup; also when the first read the package twice (Back from
    ''' the collections panel, Next on the options panel).
    ''' </summary>
    <Fact>
    Public Sub SecondRunFindsThePackageAndAppendsTheEditOnce()
        ' The body runs in a copy of the install, where setup finds its package as when installed.
        If InOwnInstall(Me, NameOf(SecondRunFindsThePackageAndAppendsTheEditOnce), msTemp) Then Return
        PrepareSetup()
        OnUi(Sub()
                 ' ReadXMLFile runs once here and again in the first loop pass, reading the
                 ' package twice before the first client settings update.
                 Setup("AssignVariables")
                 Setup("ReadXMLFile")
                 For iRun As Integer = 1 To 2
                     Setup("ReadXMLFile")
                     ' Each pass must report success; each adds one backup, giving Backup and
                     ' Backup1 after two passes.
                     Assert.True(CBool(Setup("UpdateClientSettings")))
                     Setup("DeleteWIRFiles")
                 Next
             End Sub)
        Dim sHinv As String = Path.Combine(msSite, "SMS", "inboxes", "clifiles.src", "hinv")
        Assert.Equal({"Configuration.mof", "ConfigurationBackup.mof", "ConfigurationBackup1.mof"}, Directory.GetFiles(sHinv).Select(Function(s) Path.GetFileName(s)).OrderBy(Function(s) s))
        Dim sEdited As String = ReadText("site", "SMS", "inboxes", "clifiles.src", "hinv", "Configuration.mof")
        ' Splitting on the end marker gives one more part than it has occurrences; for example,
        ' text holding it once splits into two parts, giving 1.
        Assert.Equal(1, sEdited.Split({"// End of ES_WIRE"}, StringSplitOptions.None).Length - 1)
        Assert.DoesNotContain(LogLines(CStr(Setup("gsLogFileName"))), Function(s) s.StartsWith("Error in"))
    End Sub

    ''' <summary>Each of two configuration MOF edits and two smsdef MOF edits stands once in its file, also after a second read.</summary>
    <Fact>
    Public Sub EveryMOFEditOfThePackageIsWrittenOnce()
        ' This runs from the test assembly's folder, with no install copy, since only the MOF step
        ' is exercised.
        If InOwnProcess(Me, NameOf(EveryMOFEditOfThePackageIsWrittenOnce), msTemp, False) Then Return
        Setup("FindTempDirectory")
        ' gsDIR points at msTemp, so the MOF files are written to msTemp/MOF, created beforehand.
        SetSetup("gsDIR", msTemp)
        Directory.CreateDirectory(Path.Combine(msTemp, "MOF"))
        Dim oPackage As New XmlDocument
        ' Each section declares two edits in NumEdits and holds Mof1 and Mof2; the smsdef edits
        ' are nested one level deeper, in MOF_Edit.
        oPackage.LoadXml("<WIRE><ConfigurationMof><NumEdits>2</NumEdits><MOFVersion>1</MOFVersion><Mof1>// Edit A</Mof1><Mof2>// Edit B</Mof2></ConfigurationMof>" &
                         "<smsdefMof><NumEdits>2</NumEdits><Mof1><MOF_Edit>// Class A</MOF_Edit></Mof1><Mof2><MOF_Edit>// Class B</MOF_Edit></Mof2></smsdefMof></WIRE>")
        SetSetup("m_xmld", oPackage)
        ' Two reads in a row; the file must hold each edit once afterwards, not two copies.
        For iRun As Integer = 1 To 2
            Setup("ReadMOFEdits")
        Next
        ' ReadAllLines must give exactly the two edits, so the second read replaced the file
        ' instead of appending to it.
        Assert.Equal({"// Edit A", "// Edit B"}, File.ReadAllLines(Path.Combine(msTemp, "MOF", "WIRE_Config.mof")))
        Assert.Equal({"// Class A", "// Class B"}, File.ReadAllLines(Path.Combine(msTemp, "MOF", "WIRE.mof")))
    End Sub
End Class
