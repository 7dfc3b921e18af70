Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' WIRESetup under Xvfb, each test in a process of its own, through SetupModule and frmMain as the
''' wizard calls them: the site server step and the licence step, which stays in force.
''' </summary>
Public Class SetupTests
    Private ReadOnly msTemp As String = NewFolder()
    Private ReadOnly msSite As String = Path.Combine(msTemp, "site")

    Public Sub New()
        ' The SQL Server key is cleared too, so each test starts with nothing left from an earlier
        ' one.
        ClearRegistry(WIREKey, "Software\Microsoft\SMS", "Software\Microsoft\Microsoft SQL Server")
    End Sub

    Private ReadOnly Property SetupLog As List(Of String)
        Get
            ' The path comes from SetupModule's gsLogFileName, so it is only meaningful after
            ' GetLogFilePath or Main has run in this process.
            Return LogLines(CStr(Setup("gsLogFileName")))
        End Get
    End Property

    <Fact>
    Public Sub SiteStandInMakesThisComputerTheSiteServer()
        ' When InOwnProcess returns True, the body has already run in a child process and this
        ' call only returns. The lines below run in the child.
        If InOwnProcess(Me, NameOf(SiteStandInMakesThisComputerTheSiteServer), msTemp, False) Then Return
        ' SeedSite seeds the site under msSite and points the config's WMIDataFile at its wmi.xml.
        SeedSite(msSite)
        OnUi(Sub()
                 Setup("GetLogFilePath")
                 Setup("VerifySiteServer")
             End Sub)
        ' Backslashes are turned into slashes before comparing with a path built by Path.Combine.
        Assert.Equal(Path.Combine(msSite, "logs", "WIRESetup.log"), CStr(Setup("gsLogFileName")).Replace("\", "/"))
        Assert.Equal(Environment.MachineName, Setup("gsSiteServer"))
        Assert.Contains("...This Is a SMS Site Server", SetupLog)
        Using oKey As RegistryKey = Registry.LocalMachine.OpenSubKey(WIREKey & "\Settings")
            Assert.Equal(Environment.MachineName, oKey.GetValue("SiteServerName"))
        End Using
    End Sub

    ''' <summary>
    ''' Not a site server: setup asks, refuses an empty name, and goes on with a name given by OK
    ''' to its licence panel; Cancel ends setup.
    ''' </summary>
    <Theory>
    <InlineData("btnOK")>
    <InlineData("btnCancel")>
    Public Sub SiteServerDialogRefusesAnEmptyName(sButton As String)
        ' The True branch runs after the child and checks the log it left directly in msTemp,
        ' since no site was seeded. Only the Cancel case logs "Setup complete.".
        If InOwnProcess(Me, NameOf(SiteServerDialogRefusesAnEmptyName), msTemp, sButton = "btnCancel", sButton) Then
            Dim oLog As List(Of String) = LogLines(Path.Combine(msTemp, "WIRESetup.log"))
            Assert.Contains("Not a SMS site Server", oLog)
            Assert.Equal(sButton = "btnCancel", oLog.Contains("Setup complete."))
            Return
        End If
        Dim sPanel As String = Nothing
        ' The first dialog is the site server prompt. OK is clicked with the name still empty,
        ' which gives the one message box asserted below, and then CM01 is entered before the
        ' chosen button. On OK, frmMain follows, and its visible panel is recorded before it is
        ' closed.
        OnUi(Sub() Setup("Main"), oOnDialog:=Sub(f)
                                                 If f.Name = "frmMain" Then
                                                     sPanel = VisiblePanel(f)
                                                     f.Close()
                                                     Return
                                                 End If
                                                 Click(f, "btnOK")
                                                 Find(Of TextBox)(f, "txtSiteServer").Text = "CM01"
                                                 Click(f, sButton)
                                             End Sub)
        Assert.Equal({"Please enter your Site Server name"}, Messages)
        Assert.Equal("CM01", Setup("gsSiteServer"))
        Assert.Equal("pnlLic", sPanel)
    End Sub

    ''' <summary>
    ''' Setup as started, to its licence panel, where a made-up .lic is refused (licensing
    ''' unreachable, the key's own check fails) and a file that isn't a .lic is refused too; the
    ''' licence panel stays and nothing is saved.
    ''' </summary>
    <Fact>
    Public Sub MadeUpLicenceFileIsRefusedAndTheLicencePanelStays()
        If InOwnProcess(Me, NameOf(MadeUpLicenceFileIsRefusedAndTheLicencePanelStays), msTemp, False) Then Return
        SeedSite(msSite)
        Dim sLicence As String = Path.Combine(msTemp, "Warranty Information Reporting.lic")
        File.WriteAllText(sLicence, "Company: Contoso" & vbCrLf & "LicenseKey: ABCD-EFGH-IJKL-MNOP-QRST-UVWX-YZ12" & vbCrLf)
        Dim asPanels As New List(Of String)
        ' The answers are used in turn: Yes to import, No to re-entering after the company
        ' mismatch, and Yes to each of the two invalid-licence questions.
        OnUi(Sub() Setup("Main"), {DialogResult.Yes, DialogResult.No, DialogResult.Yes, DialogResult.Yes},
             Sub(f)
                 asPanels.Add(VisiblePanel(f))
                 Find(Of TextBox)(f, "txtKey").Text = sLicence
                 ' The button is enabled by hand, because PerformClick raises no click on a
                 ' disabled button.
                 Find(Of Button)(f, "cmdNextLic").Enabled = True
                 Click(f, "cmdNextLic")
                 asPanels.Add(VisiblePanel(f))
                 ' A .txt path is refused as not a licence file, which gives the fourth message.
                 Find(Of TextBox)(f, "txtKey").Text = "licence.txt"
                 Click(f, "cmdNextLic")
                 asPanels.Add(VisiblePanel(f))
                 f.Close()
             End Sub)
        Assert.Equal({"pnlLic", "pnlLic", "pnlLic"}, asPanels)
        Assert.Equal({"Are you sure you would like to import this file?",
                      "The License Key entered does not match your inputted Company Name. Would you like to re-enter?",
                      "License Key in License file is invalid. Would you like to enter another License Key?",
                      "Invalid License File.  Would you like to enter another License Key?"}, Messages)
        Assert.Contains(SetupLog, Function(s) s.StartsWith("Error in CheckLK: "))
        Assert.Contains("....License Key File is incorrect", SetupLog)
        ' The null-conditional returns Nothing when the WIRE key was never created, so a missing
        ' key and a missing value both pass.
        Assert.Null(Registry.LocalMachine.OpenSubKey(WIREKey)?.GetValue("LicenseKey"))
    End Sub

    <Fact>
    Public Sub MadeUpKeyInTheRegistryIsRefused()
        If InOwnProcess(Me, NameOf(MadeUpKeyInTheRegistryIsRefused), msTemp, False) Then Return
        SeedSite(msSite)
        ' A key in the registry is checked by Main before any licence file is offered. Answering
        ' No to re-entering leaves the wizard on pnlLic.
        SetValues(WIREKey, "LicenseKey", "ABCD-EFGH-IJKL-MNOP-QRST-UVWX-YZ12", "CompanyName", "Contoso")
        Dim sPanel As String = Nothing
        OnUi(Sub() Setup("Main"), {DialogResult.No}, Sub(f)
                                                        sPanel = VisiblePanel(f)
                                                        f.Close()
                                                    End Sub)
        Assert.Equal("pnlLic", sPanel)
        Assert.Equal({"The License Key entered does not match your inputted Company Name. Would you like to re-enter?"}, Messages)
        Assert.Contains("...License Key in registry is invalid.", SetupLog)
    End Sub
End Class
