' Sets up a warranty-reporting product on a Configuration Manager site. It finds the site server,
' checks a license key online or offline, and gathers site, SQL and reporting-point settings over
' WMI and the registry. It then edits the inventory MOFs, hands the site server's hardware
' identifiers to WIREProcessor.exe, and publishes SSRS and Power BI reports. Main fixes the log
' path before anything logs, finds the site server and shows frmMain, and RunSetup runs the
' remaining steps in a fixed order. Module fields are the shared state: values collected early,
' such as gsDIR, gsSiteCode, msSQLConnectionString, gsSRSFolder and the report lists, are read by
' later steps. The flags gbError, gbCancel and mbCreated decide what runs and how the program
' closes.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Xml
Imports System.Web.Script.Serialization
Imports Ionic.Zip
Imports WIRE_Setup.ES_Info
Imports WIRE_Setup.ES_Telemetry
Imports WIRE_Setup.ReportService2010
Imports System.Configuration

Module SetupModule

#Region "Variables"

    ''' <summary>
    ''' Report server URIs read from the reporting point's WMI properties. CollectWMIInfo clears the
    ''' list before filling it, so collecting twice does not duplicate entries.
    ''' </summary>
    Public gsReportServerURI As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Report server web service URLs that both publishing passes loop over by index. Each entry
    ''' becomes moRS2010.Url, and for Power BI it is also cut down to a host name, so an entry needs
    ''' a scheme with "//" and a path after the host.
    ''' </summary>
    Public gsSRSConnect As List(Of String) = New List(Of String)
    ''' <summary>
    ''' SQL port as text. It stays "1433" unless the site's SQL role configuration reports another
    ''' value, and only a different value adds ",port" to the connection string.
    ''' </summary>
    Public gsPort As String = "1433"
    Public gbTelemetry As Boolean = True
    ''' <summary>
    ''' Sum of the company name's character codes. ChangeCompanyNametoNumber sets it and
    ''' ReadCompanyInfoFromKey compares against it, so they must run in that order.
    ''' </summary>
    Private miInputtedCompanyName As Integer
    ''' <summary>
    ''' Path of the last per-device text file written by QuerySQLForInfo. While it is empty,
    ''' SendToWIREProcessor starts nothing.
    ''' </summary>
    Private msTempFile As String
    ''' <summary>
    ''' Shared by GetSQLVersion and ExecuteSQLStmt. Each closes it if it is open and then reopens
    ''' it, which also discards any reader GetSQLVersion left on it.
    ''' </summary>
    Public moSQLConn As SqlConnection = Nothing
    Public moSQLcmd As SqlCommand = Nothing
    Public msSQLConnectionString As String
    Public msSQL As String
    Private msSQLVer As String
    ''' <summary>
    ''' These three paths are set together by EditConfigMOF and then read and changed by BackupMOF
    ''' and RenameMOF. BackupMOF can move msPathToEdit to a numbered backup name.
    ''' </summary>
    Private msPathEdited As String
    Private msPathToEdit As String
    Private msPath As String
    ''' <summary>
    ''' Result of the last view check. ExecuteSQLStmt writes it, CheckForSQLView loops on it, and
    ''' RunSetup reads the value left by its last CheckForSQLView call to decide whether to offer an
    ''' immediate service run.
    ''' </summary>
    Private mbCreated As Boolean
    ''' <summary>
    ''' Host name the Power BI steps work on. CreateBIReports sets it for each server before
    ''' PowerBIExists and UploadReport read it.
    ''' </summary>
    Private msCurrServer As String
    ''' <summary>
    ''' Set by SetRPCredentials and read by SetupReportServer and CreateSSRSReports to skip a server
    ''' that could not be reached.
    ''' </summary>
    Private mbConnectedToRP As Boolean = False
    ''' <summary>
    ''' Passed to AddLine as a log type. Its value equals CLogTypeError, so the line is logged with
    ''' error severity.
    ''' </summary>
    Private Const BOTHCLASSANDREPORT As Integer = 3
    Public Const REPORTFOLDER As String = "WIRE"
    ''' <summary>
    ''' One SOAP proxy for all report-server calls. The Url and Credentials that SetRPCredentials
    ''' sets stay in place, so later calls go to the server connected last.
    ''' </summary>
    Private moRS2010 As New ReportingService2010
    Private msTracking As TrackerData
    Private msTrackerWeb As Tracker_Service

    Public gsLogFileName As String
    ''' <summary>
    ''' Filled by ReadSSRSReports and published to every server by CreateSSRSReports. gLBIReports is
    ''' filled by ReadBIReports and published by CreatePowerBIReports.
    ''' </summary>
    Public gLListofReports As New List(Of Reports)
    Public gLBIReports As New List(Of BIReports)
    Public gsLicenseKey As String
    Public gsCompanyName As String
    Public gsSiteServer As String
    Public gsSMSServer As String
    Public gsSRSServer As String
    Public gsSRSFolder As String
    Public gsWIREFolderName As String
    Public gbCAS As Boolean
    Public gsSiteCode As String
    Public gsSQLServer As String
    Public gsSQLDB As String
    ''' <summary>
    ''' Install root that GetDirectoryPath derives from the startup folder. The MOF, Reports, bin
    ''' and Setup paths are all built under it, so it must be set before any of those steps run.
    ''' </summary>
    Public gsDIR As String
    Public gsSCCMVer As String
    Public gsLicenseFile As String

    ''' <summary>
    ''' Option flags set before RunSetup. Each one gates a single step there: client settings,
    ''' proxy, SSRS, Power BI, and the RBAC or NON RBAC report folder.
    ''' </summary>
    Public gbUpdateClientSettings As Boolean
    Public gbProxy As Boolean
    Public gbCreateSSRS As Boolean
    Public gbCreateBI As Boolean
    Public gbCreateRBA As Boolean
    Public gsProxyURL As String
    Public gsProxyUser As String
    Public gsProxyPassword As String
    Public gsVersion As String = My.Application.Info.Version.ToString

    ''' <summary>
    ''' Either flag changes the message CloseApplication logs. gbError also makes it send telemetry,
    ''' and its value is sent as the error field in the telemetry data.
    ''' </summary>
    Public gbError As Boolean = False
    Public gbCancel As Boolean = False

    ' Log line types: information, warning, error.
    Public Const CLogTypeInfo As Integer = 1
    Public Const CLogTypeWarning As Integer = 2
    Public Const CLogTypeError As Integer = 3

    ''' <summary>
    ''' Holds the packaged XML once ReadXMLFile has loaded it. Each XML reader reassigns m_nodelist
    ''' and m_node in turn.
    ''' </summary>
    Private m_xmld As XmlDocument = New XmlDocument
    Private m_nodelist As XmlNodeList
    Private m_node As XmlNode
#End Region

    ''' <summary>
    ''' This program's own exe configuration, opened when the module is first used. SaveToConfig
    ''' writes appSettings through it.
    ''' </summary>
    Public goConfig As System.Configuration.Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)

#Region "GetInfo"
    ''' <summary>
    ''' Order matters: AddLine writes to gsLogFileName, so the log path is found before anything is
    ''' logged. If no site server is found or entered, the program closes before the main dialog
    ''' opens.
    ''' </summary>
    Public Sub Main()

        GetLogFilePath()
        AddIntroToLogFile()
        VerifySiteServer()
        If gsSiteServer = "" Then
            CloseApplication()
            Exit Sub
        End If
        ' ShowDialog blocks here until frmMain closes.
        frmMain.ShowDialog()


    End Sub

    ''' <summary>
    ''' Runs these steps in order: client settings (only if chosen), the device handoff to
    ''' WIREProcessor, a wait for the inventory view before SSRS reports, Power BI and SSRS
    ''' publishing, telemetry, cleanup of extracted report files, and a wait for the warranty view.
    ''' If the client settings fail, CloseApplication ends the program. mbCreated, as left by the
    ''' last view check, decides whether to offer an immediate service run.
    ''' </summary>
    Public Sub RunSetup()
        frmMain.IncrementProgress("Running Setup")

        If gbUpdateClientSettings = True Then
            If UpdateClientSettings() = False Then
                AddLine("Unable to continue setup", BOTHCLASSANDREPORT)
                gbError = True
                CloseApplication()
            End If
        End If

        SendToWIREProcessor()
        If gbCreateSSRS Then
            ' The SSRS reports read this view, so the wait happens before publishing. It can block
            ' for several minutes.
            CheckForSQLView("v_GS_Ralrato_WIRE70")
        End If
        If gbCreateBI Then
            CreateBIReports()
        End If
        If gbCreateSSRS Then
            CreateSSRSReports()
        End If
        If gbTelemetry Then
            SendTelemetryData()
        End If
        ' Runs after both publishing steps because it deletes the extracted report files those
        ' steps read.
        DeleteWIRFiles()
        CheckForSQLView("v_R_Ralrato_Warranty")

        ' mbCreated comes from the warranty view check just above. Answering No in that check also
        ' leaves it True, so the prompt still appears.
        If mbCreated = True Then
            If MsgBox("Would you like to run WIRE now?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                UpdateServiceRegKey()
            End If
        End If
        AddLine("Completed", CLogTypeInfo)

        frmMain.IncrementProgress("Setup completed.")

        frmMain.LoadComplete()
    End Sub

    ''' <summary>
    ''' Logs why the program is closing and ends it. Application.Exit closes the forms and the End
    ''' statement then stops the process, so nothing after a call to this method runs. On the error
    ''' path, telemetry is sent before the message box appears.
    ''' </summary>
    Public Sub CloseApplication()
        If gbError Then
            AddLine("Application is closing as it has encountered an error.", CLogTypeWarning)
            If gbTelemetry Then
                SendTelemetryData()
            End If
            MsgBox("Application is closing as it has encountered an error. Please see the log file for details")
        ElseIf gbCancel Then
            AddLine("Setup was exited before completion by user.", CLogTypeInfo)
        Else
            AddLine("Setup complete.", CLogTypeInfo)
        End If
        AddLine("Time: " & Now.ToString, CLogTypeInfo)
        Application.Exit()
        End
    End Sub

#Region "License Key and Company Info"
    ''' <summary>
    ''' Asks the license web service to validate gsLicenseKey for gsCompanyName and product "WIR",
    ''' and returns the service's reply text. ReadLicenseFile treats "Valid" as success and any
    ''' other reply as a rejection. Any exception, including a timeout, becomes "NoWebAccess" so the
    ''' caller can fall back to the offline check.
    ''' </summary>
    Public Function CheckLKThruWeb() As String
        Dim sResponse As String
        Dim bind As ES_Info.BasicHttpsBinding_IESInfo
        Dim oInfo As ES_Info.CompanyInput

        ' SecurityProtocol is process-wide, so TLS 1.2 applies to every later HTTPS call in this
        ' program, including the report server calls.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        Try
            bind = New ES_Info.BasicHttpsBinding_IESInfo
            oInfo = New ES_Info.CompanyInput()
            bind.Timeout = 10000000
            oInfo.LK = gsLicenseKey
            oInfo.CompanyName = gsCompanyName
            oInfo.Product = "WIR"
            sResponse = bind.ValidLK(oInfo)
            AddLine("CheckLKThru: " & sResponse, CLogTypeInfo)
            CheckLKThruWeb = sResponse
        Catch ex As Exception
            AddLine("Error in CheckLK: " & ex.Message, CLogTypeError)
            CheckLKThruWeb = "NoWebAccess"
        End Try
    End Function

    ''' <summary>
    ''' Reads the company name and key from gsLicenseFile, checks them online and then offline, and
    ''' on success collects the site settings. The company name is the text after the first colon,
    ''' up to the character just before "LicenseKey". The key is the text after the first colon that
    ''' follows "LicenseKey". For "Company: Acme", a line break, then "LicenseKey: AB12", this gives
    ''' "Acme" and "AB12". Returns False when "LicenseKey" is absent or starts the file, because
    ''' IndexOf 0 fails the &gt; 0 test.
    ''' </summary>
    Public Function ReadLicenseFile() As Boolean
        Dim fileReader As String
        Dim iFinds As Integer
        Dim sResults As String
        Dim sLength As Integer

        ReadLicenseFile = False
        Try
            fileReader = My.Computer.FileSystem.ReadAllText(gsLicenseFile)

            iFinds = fileReader.IndexOf("LicenseKey")
            If iFinds > 0 Then
                sResults = fileReader.Substring(iFinds)
                sLength = sResults.IndexOf(":")
                gsLicenseKey = sResults.Substring(sLength + 1).Trim
                ' iFinds - 1 drops the one character just before "LicenseKey", normally the line
                ' feed. Any carriage return left over is removed by the Trim below.
                fileReader = fileReader.Substring(0, iFinds - 1)

                sLength = fileReader.IndexOf(":")
                fileReader = fileReader.Substring(sLength + 1)
                gsCompanyName = fileReader.Trim
                Dim sCheck As String = CheckLKThruWeb()
                ' Any exception in CheckLKThruWeb maps to "NoWebAccess", so any failure of the web
                ' call falls back to the offline key check. Like the online path, a valid key
                ' then collects the WMI and SQL settings with AssignVariables.
                If sCheck = "NoWebAccess" Then
                    If ParseInfoFromLicenseKey() Then
                        AddLine("...License Key read from .lic file is valid", CLogTypeInfo)
                        AssignVariables()
                        ReadLicenseFile = True
                    Else
                        AddLine("....License Key File is incorrect", CLogTypeError)
                        ReadLicenseFile = False
                    End If
                ElseIf sCheck = "Valid" Then
                    AddLine("...Ralrato Webservice returned that this LK is Valid", CLogTypeInfo)
                    AssignVariables()
                    ReadLicenseFile = True
                Else
                    AddLine("...Velvofen webservice returned: " & sCheck, CLogTypeWarning)
                    ReadLicenseFile = False
                End If
            End If
        Catch ex As Exception
            AddLine("...License Key File is incorrect", CLogTypeError)
            ReadLicenseFile = False
        End Try
    End Function

    ''' <summary>
    ''' Offline check: the key must encode the company-name checksum and a valid product letter.
    ''' After ErrorInKey's prompt the function returns False whatever the user answers. Only a
    ''' passing key and company name are saved to this program's config.
    ''' </summary>
    Public Function ParseInfoFromLicenseKey() As Boolean
        AddLine("Parsing License Key", CLogTypeInfo)
        ' Must come before ReadCompanyInfoFromKey, which compares against the sum this stores.
        ChangeCompanyNametoNumber()
        If ReadCompanyInfoFromKey() = False Then
            ErrorInKey(CompanyNameInputError)
            ParseInfoFromLicenseKey = False
            Exit Function
        End If
        If ReadProductCodeFromKey() = False Then
            ErrorInKey(ProductCodeError)
            ParseInfoFromLicenseKey = False
            Exit Function
        End If
        ParseInfoFromLicenseKey = True

        SaveToConfig("LicenseKey", gsLicenseKey)
        SaveToConfig("CompanyName", gsCompanyName)
    End Function

    Private Sub ChangeCompanyNametoNumber()
        ' Code will add all of the numbers of the Company Name, once the company name has been changed to uppercase.
        ' This code is also in CreateKey file
        Dim AddLetters, iLoop, FillerChar As Integer
        Dim Response As String

        ' Response holds the length as text, and the For loop converts it back to a number. Each
        ' character's code is added as it stands, so "AB" gives 65 + 66 = 131 and "ab" gives 97 +
        ' 98 = 195.
        Response = gsCompanyName.Length
        AddLetters = 0

        For iLoop = 1 To Response
            FillerChar = Asc(GetChar(gsCompanyName, iLoop))
            AddLetters = AddLetters + FillerChar
        Next iLoop

        miInputtedCompanyName = AddLetters

    End Sub

    ''' <summary>
    ''' Rebuilds the checksum from the key characters at zero-based positions 27, 26, 4 and 3,
    ''' joined in that order, and skips any that are not digits. If those positions hold '1', '3',
    ''' '1' and a letter, MatchNumber is "131", which matches the name "AB". A key shorter than 28
    ''' characters makes Substring throw, and this function does not catch it.
    ''' </summary>
    Private Function ReadCompanyInfoFromKey() As Boolean
        Dim MatchNumber As String
        Dim Zero As String

        MatchNumber = "" : Zero = ""

        ' Have added all the numbers of the Company name. Now take bits out of license key to add 2 and 3, which are the
        ' position of the first and second digits of the Add Company Name numbers.


        Zero = gsLicenseKey.Substring(27, 1)

        If IsNumeric(Zero) = True Then MatchNumber = Zero

        Zero = gsLicenseKey.Substring(26, 1)

        If IsNumeric(Zero) = True Then MatchNumber = MatchNumber & Zero

        Zero = gsLicenseKey.Substring(4, 1)

        If IsNumeric(Zero) = True Then MatchNumber = MatchNumber & Zero

        Zero = gsLicenseKey.Substring(3, 1)

        If IsNumeric(Zero) = True Then MatchNumber = MatchNumber & Zero

        ' If none of the four characters is a digit, MatchNumber stays empty, IsNumeric fails and
        ' the key is rejected.
        If IsNumeric(MatchNumber) = True Then
            If CInt(MatchNumber) = miInputtedCompanyName Then
                ReadCompanyInfoFromKey = True
            Else
                ReadCompanyInfoFromKey = False
            End If
            AddLine("ReadCompanyInfoFromKey is valid", CLogTypeInfo)
        Else
            ReadCompanyInfoFromKey = False
        End If

    End Function

    ''' <summary>
    ''' Message codes for ErrorInKey. A code with no Case there, such as InvalidVersion, shows no
    ''' box, leaves Response at its default and returns False.
    ''' </summary>
    Public Const CompanyNameInputError As Integer = 1
    Public Const ProductCodeError As Integer = 2
    Public Const IncorrectDate As Integer = 3
    Public Const InvalidKey As Integer = 4
    Public Const InvalidVersion As Integer = 6

    Private Function ErrorInKey(iMsg As Integer) As Boolean
        ' The License Key is invalid. Would you like to enter it again?
        Dim Response As MsgBoxResult
        Select Case iMsg
            Case CompanyNameInputError
                Response = MsgBox("The License Key entered does not match your inputted Company Name. Would you like to re-enter?", MsgBoxStyle.YesNo, "WIRE Reporting Setup")
            Case ProductCodeError
                Response = MsgBox("The License Key you entered is invalid for ER. Would you like to re-enter?", MsgBoxStyle.YesNo, "WIRE Reporting Setup")
            Case IncorrectDate
                Response = MsgBox("The License Key entered has an incorrect date. Would you like to re-enter?", MsgBoxStyle.YesNo, "WIRE Reporting Setup")
            Case InvalidKey
                Response = MsgBox("The License Key you entered is invalid. Would you like to re-enter?", MsgBoxStyle.YesNo, "WIRE Reporting Setup")
        End Select

        ' Only an explicit Yes returns True. No, or no box at all, returns False.
        If Response = MsgBoxResult.Yes Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' The zero-based character at position 14 must be "S" or "W". The comparison is
    ''' case-sensitive, and a key shorter than 15 characters throws.
    ''' </summary>
    Private Function ReadProductCodeFromKey() As Boolean
        'Reads gsLicenseKey for PC, and returns the product code
        Dim sNum As String
        sNum = gsLicenseKey.Substring(14, 1)
        If sNum = "S" OrElse sNum = "W" Then
            ReadProductCodeFromKey = True
            AddLine("ReadProductCodeFromKey is valid", CLogTypeInfo)
        Else
            ReadProductCodeFromKey = False
        End If

    End Function

#End Region

    ''' <summary>
    ''' Hands the proxy panel's values to WIREProcessor, which reads ProxyURL, ProxyUser and
    ''' ProxyPassword, encrypted with its own key, from its config in bin.
    ''' </summary>
    Public Sub SaveProxyToProcessorConfig()
        Try
            ' OpenExeConfiguration with an exe path opens that exe's .config file, not this
            ' program's.
            Dim oConfig As System.Configuration.Configuration = ConfigurationManager.OpenExeConfiguration(gsDIR & "\bin\WIREProcessor.exe")
            ' Item returns Nothing for a key that is not there, so all three settings must already
            ' exist in the processor's config. Otherwise the assignment throws, Save is never
            ' reached, and only the error is logged.
            oConfig.AppSettings.Settings.Item("ProxyURL").Value = gsProxyURL
            oConfig.AppSettings.Settings.Item("ProxyUser").Value = gsProxyUser
            oConfig.AppSettings.Settings.Item("ProxyPassword").Value = WIREProcessor.WorkingCode.EncryptString128Bit(gsProxyPassword, WIREProcessor.WorkingCode.ProxyPasswordKey)
            oConfig.Save(ConfigurationSaveMode.Modified)
            AddLine("...Proxy settings saved for WIREProcessor: " & gsProxyURL, CLogTypeInfo)
        Catch ex As Exception
            AddLine("Error in SaveProxyToProcessorConfig: " & ex.Message, CLogTypeError)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one appSetting in this program's config. Item(sName) is Nothing for an unknown name,
    ''' so the key must already exist; otherwise the error is only logged. RefreshSection makes
    ''' later ConfigurationManager.AppSettings reads return the new value instead of the cached one.
    ''' </summary>
    Public Sub SaveToConfig(ByVal sName As Object, ByRef sValue As Object)
        Try
            goConfig.AppSettings.Settings.Item(sName).Value = sValue
            goConfig.Save(ConfigurationSaveMode.Full)
            ConfigurationManager.RefreshSection("appSettings")
        Catch ex As Exception
            AddLine("Error in SaveToConfig: " & ex.Message, CLogTypeError)
        End Try
    End Sub
#End Region

#Region "Log File information"
    ''' <summary>
    ''' Puts the log in the client's "Local SMS Path" logs folder, reading the 32-bit registry view
    ''' before the 64-bit one. It falls back to the temp folder when neither key exists or the
    ''' folder cannot be written. AddLine writes to gsLogFileName, so it cannot log anything useful
    ''' before this runs.
    ''' </summary>
    Public Sub GetLogFilePath()
        Dim OurKey As Microsoft.Win32.RegistryKey

        OurKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry32)
        OurKey = OurKey.OpenSubKey("SOFTWARE\Microsoft\SMS\Client\Configuration\Client Properties")
        If OurKey IsNot Nothing Then
            ' The file name is appended directly, so the registry value is expected to end with a
            ' backslash.
            gsLogFileName = OurKey.GetValue("Local SMS Path") & "logs\WIRESetup.log"
            CheckForDirectoryAccess()
            Exit Sub
        End If

        OurKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)
        OurKey = OurKey.OpenSubKey("SOFTWARE\Microsoft\SMS\Client\Configuration\Client Properties")
        If OurKey IsNot Nothing Then
            gsLogFileName = OurKey.GetValue("Local SMS Path", "") & "logs\WIRESetup.log"
            CheckForDirectoryAccess()
            OurKey.Close()
        Else
            FindTempDirectory()
        End If
    End Sub

    ''' <summary>
    ''' Writes a banner with version, time, computer name and runtime version so each run can be
    ''' found in a shared log. Environment.Version is the .NET runtime version, not the OS version.
    ''' </summary>
    Public Sub AddIntroToLogFile()
        AddLine("::::::::::::::::::::::::::::::::::", CLogTypeInfo)
        AddLine("WIRE Setup", CLogTypeInfo)
        AddLine("Version: " & gsVersion, CLogTypeInfo)
        AddLine("Ralrato Inc.", CLogTypeInfo)
        AddLine(" ", CLogTypeInfo)
        AddLine("Date: " & Date.Now, CLogTypeInfo)
        AddLine(" ", CLogTypeInfo)
        AddLine("Computer Name: " & My.Computer.Name, CLogTypeInfo)
        AddLine("OS (Enviroment): " & Environment.Version.ToString, CLogTypeInfo)
        AddLine("::::::::::::::::::::::::::::::::::", CLogTypeInfo)
    End Sub

    ''' <summary>
    ''' Checks write access by opening the log for writing, creating it if needed, and closing it at
    ''' once. On failure the path switches to temp before the notice is written, so the notice goes
    ''' into the temp log.
    ''' </summary>
    Private Sub CheckForDirectoryAccess()
        Dim oFile As FileStream
        Try
            oFile = New FileStream(gsLogFileName, FileMode.OpenOrCreate, FileAccess.Write)
            oFile.Close()
        Catch ex As Exception
            FindTempDirectory()
            AddLine(" ", CLogTypeInfo)
            AddLine("Current User does not have permissions to Local SMS Path.", CLogTypeInfo)
        End Try
    End Sub

    ''' <summary>
    ''' Walks back from the end of the temp file name to the last directory separator ("\", or "/"
    ''' on Linux) and removes it and everything after. "C:\T\tmp1A.tmp" gives "C:\T", so the log
    ''' becomes "C:\T\WIRESetup.log".
    ''' GetTempFileName also creates that empty temp file.
    ''' </summary>
    Private Sub FindTempDirectory()
        Dim sNewFile As String
        Dim sLoc As String
        Dim value As String
        Dim iIndex, iLength As Integer
        value = ""

        sNewFile = My.Computer.FileSystem.GetTempFileName
        iIndex = sNewFile.Length
        iLength = 0

        ' The iIndex <> 1 bound stops the backward scan at the second character when the name
        ' holds no separator.
        Do While value <> Path.DirectorySeparatorChar And iIndex <> 1
            iIndex = iIndex - 1
            value = sNewFile.Substring(iIndex, 1)
            iLength = iLength + 1
        Loop

        sLoc = sNewFile.Remove(iIndex, iLength)

        gsLogFileName = sLoc & "\WIRESetup.log"
    End Sub

    ''' <summary>
    ''' Appends one line in the &lt;![LOG[...]LOG]!&gt; format used by Configuration Manager log
    ''' viewers. The file is opened and closed on every call, so lines already written stay on disk
    ''' if the program stops. Type is written as the severity: 1 info, 2 warning, 3 error. An
    ''' exception opening the file is not caught here and reaches the caller.
    ''' </summary>
    Public Sub AddLine(Line As String, Type As Int32)
        Dim oFile As FileStream
        Dim objFS As StreamWriter

        'Bunch of fun variables
        Dim tmpComponent, tmpThread, tmpFilePath As String
        Dim iLogSize As Int32

        'open file
        oFile = New FileStream(gsLogFileName, FileMode.OpenOrCreate, FileAccess.Write)
        objFS = New StreamWriter(oFile)
        ' Seeking to the end makes the write an append. OpenOrCreate alone starts at the beginning
        ' and would overwrite the oldest lines.
        objFS.BaseStream.Seek(0, SeekOrigin.End)
        tmpComponent = My.Application.Info.ProductName
        tmpThread = "0"
        tmpFilePath = My.Application.Info.DirectoryPath
        iLogSize = 2000000
        ' Hours, minutes and seconds are padded to two digits, so 9 becomes "09". The ".000+240"
        ' suffix is fixed, context is always empty, and thread is always "0". Chr(34) puts the
        ' double quotes around each attribute value.
        objFS.WriteLine("<![LOG[" & Line & "]LOG]!><time=" & Chr(34) & _
            Right(("0" & CStr(Hour(Now))), 2) & ":" & _
            Right(("0" & CStr(Minute(Now))), 2) & ":" & _
            Right(("0" & CStr(Second(Now))), 2) & ".000+240" & Chr(34) & " date=" & Chr(34) & _
            LogDate(CStr(Today)) & Chr(34) & " component=" & Chr(34) & tmpComponent & Chr(34) & " context=" & Chr(34) & Chr(34) & " type=" & _
            Chr(34) & CStr(Type) & Chr(34) & " thread=" & Chr(34) & tmpThread & Chr(34) & " file=" & Chr(34) & tmpFilePath & Chr(34) & ">")
        objFS.Close()

        'Take care of logfile rollover
        CheckLogfile(iLogSize)
    End Sub

    ''' <summary>
    ''' Rolls the log over by replacing the last character of its name with "_", so "WIRESetup.log"
    ''' becomes "WIRESetup.lo_". Any earlier rolled file is deleted first, so only one old log is
    ''' kept, and the next AddLine starts a new file.
    ''' </summary>
    Private Sub CheckLogfile(logsize As Int64)
        Dim oFile As FileInfo
        Dim strNewName As String = gsLogFileName

        oFile = New FileInfo(gsLogFileName)
        If oFile.Length > logsize Then
            ' Log has gotten too big. Time to roll it over.
            strNewName = strNewName.Remove(strNewName.Length - 1) & "_"
            ' Just in case there is already an existing file with this name, delete it now
            ' (Does nothing if it doesn't exist, apparently)
            oFile = New FileInfo(strNewName)
            oFile.Delete()
            ' Grab the LogFileWriter FileInfo and tell it to move the file to a different name.
            Dim fileN As New FileInfo(gsLogFileName)
            fileN.MoveTo(strNewName)
        End If
    End Sub

    ''' <summary>
    ''' Turns the date text back into a Date and writes month-day-year without zero padding. Both
    ''' conversions use the current culture, so the round trip gives back the same date.
    ''' </summary>
    Private Function LogDate(sDate As String) As String
        Dim sDay, sMonth, sYear As String
        sDay = Microsoft.VisualBasic.Day(CType(sDate, Date))
        sMonth = Month(CType(sDate, Date))
        sYear = Year(CType(sDate, Date))
        LogDate = sMonth & "-" & sDay & "-" & sYear

    End Function
#End Region

#Region "Directory Path and License Functions"
    ''' <summary>
    ''' A GetDirectoryPath failure is only logged, so the result depends on CollectWMIInfo alone.
    ''' </summary>
    Public Function AssignVariables() As Boolean
        GetDirectoryPath()
        If CollectWMIInfo() Then
            AssignVariables = True
        Else
            AssignVariables = False
        End If
    End Function

    ''' <summary>
    ''' gsDIR is the startup path up to the last "\Setup" ("/Setup" on Linux), so "D:\WIRE\Setup"
    ''' gives "D:\WIRE". The match is case-sensitive. Without it, Substring throws and gsDIR is left
    ''' unchanged.
    ''' </summary>
    Public Sub GetDirectoryPath()
        Try
            Dim sLoc As String
            Dim iFind As Integer

            sLoc = Application.StartupPath
            iFind = sLoc.LastIndexOf(Path.DirectorySeparatorChar & "Setup")
            gsDIR = sLoc.Substring(0, iFind)
            AddLine("...File Path: " & gsDIR, CLogTypeInfo)
        Catch ex As Exception
            AddLine("Error in GetDirectoryPath: " & ex.Message, CLogTypeError)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every subfolder of gsDIR\Reports with all its contents. These are the extracted RDL,
    ''' PBIX and XML folders that the report steps read. Unzip never overwrites existing files, so
    ''' removing them lets the next run extract fresh copies. The first error stops the rest of the
    ''' cleanup and is only logged.
    ''' </summary>
    Private Sub DeleteWIRFiles()
        Dim myFileInfo As FileInfo
        AddLine("Cleaning up Files", CLogTypeInfo)
        Try
            'Removing report folder just incase they are fiddling with multple versions of reports.
            For Each myFolder As String In Directory.GetDirectories(gsDIR + "\Reports")
                Directory.Delete(myFolder, True)
            Next

            ' Unzip renamed the package in Setup\Reports to WIRE.zip: it gets its name back there,
            ' so that the next run of setup finds it.
            Dim oDirInfo As New System.IO.DirectoryInfo(gsDIR + "\Setup\Reports")
            For Each myFileInfo In oDirInfo.GetFiles
                If myFileInfo.Extension = ".zip" Then
                    My.Computer.FileSystem.RenameFile(myFileInfo.FullName, "WIRE.eis")
                End If
            Next

            AddLine("Clean up successful", CLogTypeInfo)
        Catch ex As Exception
            AddLine("Error in DeleteWIREFiles: " & ex.Message, CLogTypeError)
        End Try
    End Sub

    ''' <summary>
    ''' Blocks the calling thread for 60 seconds. CheckForSQLView calls it between polls.
    ''' </summary>
    Public Sub RunTimerForOneMinute()
        AddLine("Waiting for SQL view to be created.", CLogTypeInfo)
        System.Threading.Thread.Sleep(60000) 'one minute
    End Sub

#End Region

#Region "Client Settings"

    ''' <summary>
    ''' And, unlike AndAlso, evaluates both calls, so the MOF import runs even when editing the
    ''' configuration MOF failed. The result is True only when both succeed.
    ''' </summary>
    Private Function UpdateClientSettings() As Boolean

        If EditConfigMOF() And UploadMOFEdit() Then
            UpdateClientSettings = True
        Else
            UpdateClientSettings = False
        End If
    End Function

    ''' <summary>
    ''' Imports gsDIR\MOF\WIRE.mof through the ImportInventoryReport WMI method of
    ''' SMS_InventoryReport on gsSMSServer for site gsSiteCode. ReadMOFEdits writes that file from
    ''' the smsdefMof edits, so it must run first. A non-zero StatusCode is logged as an error but
    ''' the function still returns True; only an exception returns False.
    ''' </summary>
    Private Function UploadMOFEdit() As Boolean
        Dim sPath As String
        sPath = gsDIR & "\MOF\WIRE.mof"

        Try
            AddLine("...Uploading Client Settings", CLogTypeInfo)
            frmMain.IncrementProgress("Uploading Client Settings")
            Dim sTmpPath As String
            Dim sMOF As String
            Dim oSMS_Mof_Import_Class As System.Management.ManagementClass
            Dim params As System.Management.ManagementBaseObject

            ' read MOF file in
            sTmpPath = "\\" & gsSMSServer & "\root\sms\site_" & gsSiteCode
            sMOF = My.Computer.FileSystem.ReadAllText(sPath)
            oSMS_Mof_Import_Class = New System.Management.ManagementClass(sTmpPath, "SMS_InventoryReport", Nothing)

            params = oSMS_Mof_Import_Class.GetMethodParameters("ImportInventoryReport")
            params("InventoryReportID") = "{00000000-0000-0000-0000-000000000001}"
            params("ImportType") = 3
            params("MofBuffer") = sMOF
            Dim oResults As System.Management.ManagementBaseObject
            oResults = oSMS_Mof_Import_Class.InvokeMethod("ImportInventoryReport", params, Nothing)

            If CUInt(oResults("StatusCode")) = 0 Then
                AddLine("..." & sPath & " MOF File was imported", CLogTypeInfo)
            Else
                AddLine("..." & sPath & " MOF file was not imported.", CLogTypeError)
            End If

            UploadMOFEdit = True
        Catch ex As Exception
            AddLine("Error in Importing: " & sPath & ". " & ex.Message, CLogTypeWarning)
            UploadMOFEdit = False
        End Try
    End Function

    ''' <summary>
    ''' Adds this product's section to the site's Configuration.mof in the hinv inbox. The original
    ''' is copied to a backup, WIRE_Config.mof is appended to that copy unless it already holds the
    ''' ES_WIRE marker, and RenameMOF then puts the copy in place as Configuration.mof. For an
    ''' install directory C:\SMS the three paths end in hinv\Configuration.mof,
    ''' hinv\ConfigurationBackup.mof and hinv\ConfigurationEdited.mof. A missing install directory
    ''' makes Replace throw, and the function returns False.
    ''' </summary>
    Private Function EditConfigMOF() As Boolean
        Dim sReadFromPath As String
        Dim sReadLine As String
        sReadFromPath = gsDIR & "\MOF\WIRE_Config.mof"


        AddLine("Updating Config MOF edit", CLogTypeInfo)


        Try
            ' These paths must be set before BackupMOF and RenameMOF, which read and change the
            ' module fields.
            ' The folder is found and named with this system's separator ("/" on Linux).
            msPath = GetConfigurationMOF().Replace("\", Path.DirectorySeparatorChar)
            msPathEdited = My.Computer.FileSystem.GetParentPath(msPath)
            msPath = msPathEdited & Path.DirectorySeparatorChar & "Configuration.mof"
            msPathToEdit = msPathEdited & Path.DirectorySeparatorChar & "ConfigurationBackup.mof"
            msPathEdited = msPathEdited & Path.DirectorySeparatorChar & "ConfigurationEdited.mof"

            If BackupMOF() Then
                frmMain.IncrementProgress("Editing Configuration.mof")

                If CheckMOFforEdit() Then
                Else
                    Dim streamReader As StreamReader = File.OpenText(sReadFromPath)
                    ' Opened in append mode, so the edit lines go after the original text already
                    ' copied there.
                    Dim streamWriter As New StreamWriter(msPathToEdit, True)

                    Do While streamReader.EndOfStream = False
                        'write original MOF contents to configurationResults.mof
                        sReadLine = streamReader.ReadLine
                        streamWriter.WriteLine(sReadLine)
                    Loop
                    streamReader.Close()
                    streamWriter.Close()

                    AddLine("..." & sReadFromPath & " updated in config mof", CLogTypeInfo)
                End If
                ' Runs whether or not an edit was appended, so on success Configuration.mof is
                ' replaced by the copy in both cases.
                RenameMOF()
                EditConfigMOF = True
            Else
                EditConfigMOF = False
            End If

        Catch ex As Exception
            AddLine("Error in EditConfigMOF: " & ex.Message, CLogTypeError)
            EditConfigMOF = False
        End Try


    End Function

    Private Sub RenameMOF()
        'Renaming original file in case they want to undo the change. No point in backing it up to a different file without adding to the end of another config.mof
        'will be referenced below
        'The edited file is put in the name of the original file so that it will be read by default
        Try
            ' RenameFile keeps the folder, so the edited copy becomes ConfigurationEdited.mof next
            ' to the original. If this fails, for example because that name is taken, the error is
            ' shown in a message box and the method carries on.
            My.Computer.FileSystem.RenameFile(msPathToEdit, "ConfigurationEdited.mof")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Dim blnFileRenamed As Boolean = False
        Dim i As Integer
        ' Tries ConfigurationBackup.mof first, then ConfigurationBackup1.mof to
        ' ConfigurationBackup10.mof, and keeps the first name the rename accepts.
        For i = 0 To 10
            If blnFileRenamed = True Then Exit For
            Try
                If i = 0 Then
                    My.Computer.FileSystem.RenameFile(msPath, "ConfigurationBackup.mof")
                Else
                    My.Computer.FileSystem.RenameFile(msPath, "ConfigurationBackup" & i.ToString & ".mof")
                End If
                blnFileRenamed = True
            Catch ex As Exception
                blnFileRenamed = False
            End Try
        Next
        If blnFileRenamed = False Then
            My.Computer.FileSystem.DeleteFile(msPathToEdit)
            My.Computer.FileSystem.RenameFile(msPath, "ConfigurationBackup.mof")
        End If

        ' Comes last because Configuration.mof is free for the edited file only after the original
        ' has been moved away. An exception here reaches the handler in EditConfigMOF.
        My.Computer.FileSystem.RenameFile(msPathEdited, "Configuration.mof")
    End Sub

    ''' <summary>
    ''' Builds the path from the site's "Installation Directory" value, reading the 32-bit registry
    ''' view and turning to the 64-bit view only when the key is absent there.
    ''' </summary>
    Private Function GetConfigurationMOF() As String
        'find path for configuration.mof on local site server
        AddLine("...Getting Configuration.mof Path", CLogTypeInfo)
        Try
            Dim sResults As String
            Dim OurKey As Microsoft.Win32.RegistryKey

            OurKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry32)
            OurKey = OurKey.OpenSubKey("SOFTWARE\Microsoft\SMS\Setup")
            If OurKey IsNot Nothing Then
                sResults = OurKey.GetValue("Installation Directory")
            Else
                OurKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)
                OurKey = OurKey.OpenSubKey("SOFTWARE\Microsoft\SMS\Setup")
                sResults = OurKey.GetValue("Installation Directory")
            End If
            ' When the directory value is empty, nothing is assigned and the function returns
            ' Nothing.
            If sResults <> "" Then
                AddLine("......ConfigurationMof found " & sResults & "\inboxes\clifiles.src\hinv\configuration.mof", CLogTypeInfo)
                GetConfigurationMOF = sResults & "\inboxes\clifiles.src\hinv\configuration.mof"
            End If
        Catch ex As Exception
            AddLine("Error in GetConfigurationMOF " & ex.Message, CLogTypeError)
            GetConfigurationMOF = ""
        End Try
    End Function

    ''' <summary>
    ''' Searches the backup copy for "ES_WIRE" anywhere in its text. If reading fails, the function
    ''' returns its default False, so the edit is appended.
    ''' </summary>
    Private Function CheckMOFforEdit() As Boolean
        Dim sMOF As String
        Try
            Dim TxtStream As StreamReader = File.OpenText(msPathToEdit)
            sMOF = TxtStream.ReadToEnd
            If InStr(sMOF, "ES_WIRE") <> 0 Then
                CheckMOFforEdit = True
                AddLine(".......Config MOF edit exists", CLogTypeInfo)
            Else
                CheckMOFforEdit = False
                AddLine(".......Config MOF edit does NOT exist", CLogTypeInfo)
            End If
            TxtStream.Close()
        Catch ex As Exception
            AddLine("Error handler triggered in CheckMOFforEdit " & ex.Message, CLogTypeError)
        End Try
    End Function

    ''' <summary>
    ''' Copies Configuration.mof to msPathToEdit. If ConfigurationBackup.mof already exists, the
    ''' first free name from ConfigurationBackup1.mof to ConfigurationBackup10.mof is used instead
    ''' and msPathToEdit is changed to it. If all ten are taken, ConfigurationBackup.mof is deleted
    ''' and reused. CopyFile does not overwrite, which is why the target is made free first.
    ''' </summary>
    Private Function BackupMOF() As Boolean
        'this will back up the mof using similar code found here http://vb.net-informations.com/communications/vb-next-gen-reading-text-file.htm



        Try
            AddLine("...Backing up configuration.mof", CLogTypeInfo)
            If My.Computer.FileSystem.FileExists(msPathToEdit) Then
                Dim blnFileRenamed As Boolean = False
                Dim i As Integer
                For i = 1 To 10 'limiting back-ups to 10
                    Dim strFolder As String
                    Dim strBackupName As String
                    strFolder = My.Computer.FileSystem.GetParentPath(msPathToEdit)
                    strBackupName = "ConfigurationBackup" & i.ToString & ".mof"
                    If My.Computer.FileSystem.FileExists(strFolder & Path.DirectorySeparatorChar & strBackupName) = False Then
                        msPathToEdit = strFolder & Path.DirectorySeparatorChar & strBackupName
                        blnFileRenamed = True
                        Exit For

                    End If
                Next
                If blnFileRenamed = False Then
                    My.Computer.FileSystem.DeleteFile(msPathToEdit)
                End If
            End If

            My.Computer.FileSystem.CopyFile(msPath, msPathToEdit)
            AddLine("......Backup of the Configuration MOF Is complete", CLogTypeInfo)
            BackupMOF = True

        Catch ex As Exception
            AddLine("Error handler triggered in BackupMOF " & ex.Message, CLogTypeError)
            BackupMOF = False
        End Try
    End Function

#End Region

#Region "Files and Reports"
    ''' <summary>
    ''' For each report server URL, cuts it down to a host in msCurrServer. If the Power BI Report
    ''' Server key exists on that host, it connects the SOAP proxy, makes sure the WIRE folder
    ''' exists, and uploads every Power BI report. msCurrServer is shared with PowerBIExists and
    ''' UploadReport, so it must be set for the current server before they run.
    ''' </summary>
    Private Sub CreateBIReports()
        AddLine("Upload Power BI Reports", CLogTypeInfo)
        Try
            frmMain.IncrementProgress("Upload Power BI reports")
            Dim x As Int32
            For x = 0 To gsSRSConnect.Count - 1
                msCurrServer = gsSRSConnect(x)
                GetDestinationServerName()
                'if PowerBI exists on each server, then upload the PBX files on those servers.
                If PowerBIExists() Then
                    ' A "/" left in msCurrServer means GetDestinationServerName could not cut the
                    ' URL down, so that server is skipped.
                    If msCurrServer.IndexOf("/") = -1 Then
                        SetupReportServer(x)
                        CreatePowerBIReports()
                    End If
                End If
            Next
        Catch ex As Exception
            AddLine("Error in CreateBIReports: " & ex.Message, CLogTypeError)
            gbError = False
        End Try
    End Sub

    ''' <summary>
    ''' Looks for the PBIRS key under Microsoft SQL Server, in the 32-bit view and then the 64-bit
    ''' view. It reads the local registry when msCurrServer matches this computer's name (trimmed,
    ''' case-insensitive) and the remote registry otherwise. The key is opened for writing, so
    ''' missing write rights throw and count as absent.
    ''' </summary>
    Private Function PowerBIExists() As Boolean
        Try
            If msCurrServer.Trim.ToUpper = My.Computer.Name.Trim.ToUpper Then
                Dim rk As Microsoft.Win32.RegistryKey
                rk = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry32)
                rk = rk.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\PBIRS", True)
                If rk IsNot Nothing Then
                    AddLine("......Power BI exists on: " & msCurrServer, CLogTypeInfo)
                    Return True
                End If
                rk = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)
                rk = rk.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\PBIRS", True)
                If rk IsNot Nothing Then
                    AddLine("......Power BI exists on: " & msCurrServer, CLogTypeInfo)
                    Return True
                End If
                AddLine("......Power BI does not exist on: " & msCurrServer, CLogTypeInfo)
                Return False
            End If
            Dim RK1 As Microsoft.Win32.RegistryKey
            ' OpenRemoteBaseKey needs network access to the other machine's registry. If it fails,
            ' the catch reports that Power BI is not there.
            RK1 = Microsoft.Win32.RegistryKey.OpenRemoteBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, msCurrServer, Microsoft.Win32.RegistryView.Registry32)
            RK1 = RK1.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\PBIRS", True)
            If RK1 IsNot Nothing Then
                AddLine("......Power BI exists on: " & msCurrServer, CLogTypeInfo)
                Return True
            End If
            RK1 = Microsoft.Win32.RegistryKey.OpenRemoteBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, msCurrServer, Microsoft.Win32.RegistryView.Registry64)
            RK1 = RK1.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\PBIRS", True)
            If RK1 IsNot Nothing Then
                AddLine("......Power BI exists on: " & msCurrServer, CLogTypeInfo)
                Return True
            End If
            AddLine("......Power BI does not exist on: " & msCurrServer, CLogTypeInfo)
            Return False
        Catch ex As Exception
            AddLine("Error in PowerBIExists: " & ex.Message, CLogTypeError)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' iArrayItem follows the For Each position so each report is read from gLBIReports by index. A
    ''' report with a folder goes into gsWIREFolderName/folder, which is created first; a report
    ''' without one goes into the WIRE folder itself. The first exception stops the remaining
    ''' uploads and sets gbError.
    ''' </summary>
    Private Sub CreatePowerBIReports()
        Dim iArrayItem As Integer = -1
        AddLine("Upload Power BI Reports", CLogTypeInfo)

        Try
            For Each aReport As BIReports In gLBIReports
                iArrayItem += 1
                If gLBIReports(iArrayItem).sFolder <> "" Then
                    CreateReportFolder(gsWIREFolderName & "/" & gLBIReports(iArrayItem).sFolder)
                End If
                frmMain.IncrementProgress("Uploading: " & gLBIReports(iArrayItem).sName)

                If gLBIReports(iArrayItem).sFolder <> "" Then
                    UploadReport(gLBIReports(iArrayItem).sName, gsWIREFolderName & "/" & gLBIReports(iArrayItem).sFolder)
                Else
                    UploadReport(gLBIReports(iArrayItem).sName, gsWIREFolderName)
                End If
            Next
        Catch ex As Exception
            AddLine("Error in Create Power BI Reports: " & ex.Message, CLogTypeError)
            gbError = True
        End Try

    End Sub

    Private Sub GetDestinationServerName()
        Try
            Dim iFind As Integer
            iFind = msCurrServer.IndexOf("//")
            msCurrServer = msCurrServer.Substring(iFind + 2)
            iFind = msCurrServer.IndexOf("/")
            msCurrServer = msCurrServer.Substring(0, iFind)
            AddLine("Destination Server: " & msCurrServer, CLogTypeInfo)
        Catch ex As Exception
            AddLine("Error in GetDestinationServerName:  " & ex.Message, CLogTypeError)
            gbError = True
        End Try
    End Sub

    ''' <summary>
    ''' Publishes sReportName.pbix through the report server's REST API v2.0 under
    ''' /ConfigMgr_&lt;site code&gt;, signing in as the current Windows user. The whole file is read
    ''' into memory and sent as Base64 inside a JSON body, which makes the request about a third
    ''' larger than the file. Errors are logged and the caller goes on to the next report.
    ''' </summary>
    Private Sub UploadReport(sReportName As String, sReportFolder As String)
        Try
            Dim sFile As String

            'set file
            sFile = gsDIR & "\Reports\Power BI\PBIX\" & sReportName & ".pbix"

            AddLine("....Uploading: " & sFile, CLogTypeInfo)
            frmMain.IncrementProgress("Creating: " & sReportName)
            'delete the report
            Dim httpReqDelete As HttpWebRequest
            ' Deletes any existing item first so the POST that follows doesn't collide with it. A
            ' failed delete, such as for an absent item, is ignored. sReportFolder starts with the
            ' WIRE folder.
            Try
                httpReqDelete = CType(HttpWebRequest.Create("http://" & msCurrServer & "/reports/api/v2.0/CatalogItems(Path='/ConfigMgr_" & gsSiteCode & "/" & sReportFolder & "/" & sReportName & "')"), HttpWebRequest)
                httpReqDelete.Method = "Delete"
                httpReqDelete.UseDefaultCredentials = True
                Dim response As HttpWebResponse = CType(httpReqDelete.GetResponse(), HttpWebResponse)
                ' Each answer is closed, or its connection stays taken and later calls to the server wait.
                response.Close()
            Catch ex As Exception

            End Try

            'upload the report here
            Dim httpReq As HttpWebRequest
            httpReq = CType(HttpWebRequest.Create("http://" & msCurrServer & "/reports/api/v2.0/PowerBIReports"), HttpWebRequest)
            httpReq.Method = "POST"
            httpReq.ContentType = "application/json"
            httpReq.CookieContainer = New CookieContainer
            httpReq.UseDefaultCredentials = True
            Dim arrBinaries As Byte() = File.ReadAllBytes(sFile)

            Using oStreamWriter As StreamWriter = New StreamWriter(httpReq.GetRequestStream)
                ' JavaScriptSerializer turns the anonymous object into a JSON object with Name,
                ' Content, Path and ContentType properties.
                Dim sRequest As String = New JavaScriptSerializer().Serialize(New With {.Name = sReportName & ".pbix", .Content = Convert.ToBase64String(arrBinaries), .Path = "/ConfigMgr_" & gsSiteCode & "/" & gsWIREFolderName, .ContentType = ""})

                oStreamWriter.Write(sRequest)
                oStreamWriter.Flush()
                oStreamWriter.Close()
            End Using
            ' GetResponse throws a WebException for error status codes, so only success codes
            ' reach this log line; failures go to the catch.
            Dim httpResponse As HttpWebResponse = CType(httpReq.GetResponse(), HttpWebResponse)
            AddLine("....Status Code: " & httpResponse.StatusCode.ToString, CLogTypeInfo)
            httpResponse.Close()

        Catch ex As Exception
            AddLine("....Error in UploadReport: " & ex.Message, CLogTypeError)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Writes one string value to the product's key under HKLM\Software, or to its Settings subkey
    ''' when bSettings is True, creating the key first. Writing under HKLM needs administrator
    ''' rights, and a refusal is logged rather than raised.
    ''' </summary>
    Public Sub AddToRegistry(ByVal sTitle As String, ByVal sValue As String, bSettings As Boolean)
        Try
            Dim rk As Microsoft.Win32.RegistryKey  'Key to open
            rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software", True) 'True=you want to write to the Registry
            If bSettings Then
                rk.CreateSubKey("Ralrato\Warranty Information Reporting Enterprise\Settings") 'Creates empty subkey if it doesnt exist
            Else
                rk.CreateSubKey("Ralrato\Warranty Information Reporting Enterprise") 'Creates empty subkey if it doesnt exist
            End If
            rk.Close()

            If bSettings Then
                rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Ralrato\Warranty Information Reporting Enterprise\Settings", True) 'This tells the key you want to write to.
            Else
                rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Ralrato\Warranty Information Reporting Enterprise", True) 'This tells the key you want to write to.
            End If
            rk.SetValue(sTitle, sValue)
            rk.Close()
            rk = Nothing
        Catch ex As Exception
            If ex.Message.Contains("Requested registry access Is Not allowed") Then
                AddLine("The user does Not have the required privleges.", CLogTypeError)
            Else
                AddLine("Error in Write Site Server info to the Registry " & ex.Message, CLogTypeError)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Works like AddToRegistry with bSettings True, but stores the array as a REG_MULTI_SZ value,
    ''' so the array must hold strings.
    ''' </summary>
    Public Sub AddArrayToRegistry(ByVal sTitle As String, ByVal sValue As Array)
        Try
            Dim rk As Microsoft.Win32.RegistryKey  'Key to open
            rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software", True) 'True=you want to write to the Registry
            rk.CreateSubKey("Ralrato\Warranty Information Reporting Enterprise\Settings") 'Creates empty subkey if it doesnt exist
            rk.Close()

            rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Ralrato\Warranty Information Reporting Enterprise\Settings", True) 'This tells the key you want to write to.
            rk.SetValue(sTitle, sValue, Microsoft.Win32.RegistryValueKind.MultiString)
            rk.Close()
        Catch ex As Exception
            If ex.Message.Contains("Requested registry access Is Not allowed") Then
                AddLine("The user does Not have the required privleges.", CLogTypeError)
            Else
                AddLine("Error in Write Site Server info to the Registry " & ex.Message, CLogTypeError)
            End If
        End Try
    End Sub

#Region "SiteServer Info"
    ''' <summary>
    ''' Reads the SMS Setup "Type" value, from the 32-bit view first and then the 64-bit view. A
    ''' value of 1 (logged as a site server) or 8 (logged as a CAS) makes this computer the site
    ''' server. Any other value, or a missing key, opens frmSiteServer so the user can enter one.
    ''' The result is stored as SiteServerName except on the exception path, and Main ends the
    ''' program if gsSiteServer is still empty.
    ''' </summary>
    Public Sub VerifySiteServer()
        AddLine("Collecting Site Server info", CLogTypeInfo)
        Try
            Dim iType As Integer
            Dim OurKey As Microsoft.Win32.RegistryKey

            OurKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry32)
            OurKey = OurKey.OpenSubKey("SOFTWARE\Microsoft\SMS\Setup")
            If OurKey IsNot Nothing Then
                iType = OurKey.GetValue("Type")
            Else
                OurKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)
                OurKey = OurKey.OpenSubKey("SOFTWARE\Microsoft\SMS\Setup")
                iType = OurKey.GetValue("Type")
            End If

            ' iType is an Integer, so VB converts it for the comparison with "1". A missing value
            ' gives 0 and leads to the dialog.
            If iType = "1" Then
                AddLine("...This Is a SMS Site Server", CLogTypeInfo)
                gsSiteServer = My.Computer.Name
            ElseIf iType = "8" Then
                AddLine("...This Is a CAS", CLogTypeInfo)
                gsSiteServer = My.Computer.Name

            Else
                frmSiteServer.ShowDialog()
            End If
            AddToRegistry("SiteServerName", gsSiteServer, True)
        Catch ex As Exception
            AddLine("Error in VerifySiteServer: " & ex.Message, CLogTypeError)
            AddLine("Not a SMS site Server", CLogTypeError)
            frmSiteServer.ShowDialog()
        End Try

    End Sub

#End Region

#Region "Add info to Registry"
    ''' <summary>
    ''' Stores the license key, company name, version and ring code in the product key, and the
    ''' install path in Settings. An existing RingCode is kept; a missing key or value, or an empty
    ''' value, becomes "Slow".
    ''' </summary>
    Public Sub WriteLKInfoToReg()
        Dim iLastSlash As Integer
        Dim sLoc As String
        Dim sring As String = "Slow"
        AddLine("Writing LK to the registry", CLogTypeInfo)
        Try
            Dim OurKey As Microsoft.Win32.RegistryKey
            OurKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Ralrato\Warranty Information Reporting Enterprise", True)
            sring = OurKey.GetValue("RingCode")
            OurKey.Close()

        Catch ex As Exception
            sring = "Slow"
        End Try
        ' VB treats Nothing as equal to "", so a missing RingCode value, which GetValue returns as
        ' Nothing, also becomes "Slow" here.
        If sring = "" Then sring = "Slow"

        Try

            AddToRegistry("LicenseKey", gsLicenseKey, False)
            AddToRegistry("CompanyName", gsCompanyName, False)
            AddToRegistry("Version", gsVersion, False)
            AddToRegistry("RingCode", sring, False)
            ' Stores the parent of gsDIR, so "D:\Apps\WIRE" gives "D:\Apps" (and "/opt/WIRE" "/opt").
            iLastSlash = gsDIR.LastIndexOf(Path.DirectorySeparatorChar)
            sLoc = gsDIR.Substring(0, iLastSlash)
            AddToRegistry("Path", sLoc, True)



            AddLine("...LicenseKey: " & gsLicenseFile, CLogTypeInfo)
            AddLine("...CompanyName: " & gsCompanyName, CLogTypeInfo)
            AddLine("...Version: " & gsVersion, CLogTypeInfo)
            AddLine("...RingCode: " & sring, CLogTypeInfo)
            AddLine("...Path: " & sLoc, CLogTypeInfo)
        Catch ex As Exception
            AddLine("Error in Write LK to the Registry: " & ex.Message, CLogTypeError)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the Service subkey's NextCheck to one minute from now. SetValue stores a Date as its
    ''' string form, so the text follows the current culture's format. If the Service key does not
    ''' exist, OpenSubKey returns Nothing and the resulting error is logged.
    ''' </summary>
    Private Sub UpdateServiceRegKey()
        Dim OurKey As Microsoft.Win32.RegistryKey
        AddLine("Setting Registry Key to run the Service now", CLogTypeInfo)

        Try

            OurKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Ralrato\Warranty Information Reporting Enterprise\Service", True)
            OurKey.SetValue("NextCheck", Now.AddMinutes(1))
        Catch ex As Exception
            AddLine("Error in Setting registry key to run the service now: " & ex.Message, CLogTypeError)
        End Try

    End Sub

#End Region

#Region "Reporting Server Info"
    ''' <summary>
    ''' Connects moRS2010 to gsSRSConnect(j) and makes sure the WIRE folder exists there. If the
    ''' connection fails, nothing more happens and callers see mbConnectedToRP as False. If the
    ''' folder cannot be created, Application.Exit is called.
    ''' </summary>
    Private Sub SetupReportServer(ByVal j As Integer)
        AddLine("Setting up Report Server", CLogTypeInfo)
        SetRPCredentials(j)
        If mbConnectedToRP Then
            If CreateReportFolder(gsWIREFolderName) Then
                AddLine("Successfully set up reports.", CLogTypeInfo)
            Else
                AddLine("Report Folder not set up", CLogTypeError)
                Application.Exit()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates sReportFolder under /gsSRSFolder unless ListChildren on the target path succeeds.
    ''' Any exception from ListChildren counts as the folder being absent, not only a missing
    ''' folder; if the create then fails, the function returns False. CreateSSRSReports changes
    ''' gsSRSFolder for a moment to reach a subfolder, so the parent comes from its current value.
    ''' </summary>
    Private Function CreateReportFolder(sReportFolder As String) As Boolean
        Dim bFolderExist As Boolean = False
        Try
            Try
                ' Recursive ListChildren serves only as an existence test; its result is thrown
                ' away.
                moRS2010.ListChildren("/" & gsSRSFolder & "/" & sReportFolder, True)
                bFolderExist = True
            Catch
                bFolderExist = False
            End Try
            If Not bFolderExist Then
                ' CreateFolder takes the new name and its parent path separately, so sReportFolder
                ' becomes a direct child of /gsSRSFolder.
                moRS2010.CreateFolder(sReportFolder, "/" & gsSRSFolder, Nothing)
                AddLine("Report Folder " & sReportFolder & "  created successfully.", CLogTypeInfo)
            Else
                AddLine("WIRE folder already exists.", CLogTypeInfo)
            End If
            Return True
        Catch ex As Exception
            AddLine("Error handle triggered in CreateSRSFolder: " & ex.Message, CLogTypeError)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Points the shared proxy at gsSRSConnect(j) with the current Windows credentials and calls
    ''' GetSystemPermissions as a light connection test. If that fails, it retries once with
    ''' "https:" replaced by "http:". mbConnectedToRP records the result for callers, and the proxy
    ''' keeps the last URL tried.
    ''' </summary>
    Private Sub SetRPCredentials(ByVal j As Integer)
        Dim bConnect As Boolean = False
        Dim sSRVPath As String
        AddLine("Setting up Reporting Point Credentials for: " & gsSRSConnect(j), CLogTypeInfo)

        bConnect = True ' assume connection is going to work

        Try
            moRS2010.Url = gsSRSConnect(j)
            moRS2010.Credentials = System.Net.CredentialCache.DefaultCredentials
            moRS2010.GetSystemPermissions()
        Catch ex As Exception
            AddLine("...Error when connecting to SRS URL: " & gsSRSConnect(j) & " " & ex.Message, CLogTypeError)
            bConnect = False
        End Try

        If bConnect Then
            ' we were able to connect 
            mbConnectedToRP = True
            Exit Sub
        End If

        Try
            sSRVPath = gsSRSConnect(j)
            ' Only the scheme changes; the host, port and path are kept.
            sSRVPath = sSRVPath.Replace("https:", "http:")

            AddLine("...Trying http: " & sSRVPath, CLogTypeInfo)
            moRS2010.Url = sSRVPath
            moRS2010.Credentials = System.Net.CredentialCache.DefaultCredentials
            moRS2010.GetSystemPermissions()
            bConnect = True
            mbConnectedToRP = True

        Catch ex As Exception
            AddLine("...Error when connecting to SRS URL: " & sSRVPath & " " & ex.Message, CLogTypeError)
        End Try

        If Not bConnect Then
            AddLine("Unable to connect to Reporting Point. REPORTS WILL NOT BE CREATED.", CLogTypeWarning)
            AddLine("If Unable to connect to Reporting Point Error message is displayed the error is likely to be related to Name resolution, Firewall issue or access rights. Please confirm that all items are working correctly from the site server. A quick test to confirm access is to use internet explorer and browse to http://<Your FQDN of you SSRS server>/ReportServer for example http://ssrs.vendor.example/Reportserver", CLogTypeWarning)
            MsgBox("Unable to connect to SSRS. REPORTS WILL NOT BE CREATED. Please see log file.")
            mbConnectedToRP = False
        End If

    End Sub

#End Region

#Region "Connect to SQL"

    Private Sub GetSQLVersion()
        Try
            AddLine("Starting GetSQLVersion", CLogTypeInfo)
            moSQLConn = New SqlConnection(msSQLConnectionString)
            Dim msVerSQL As String = "Select @@Version"

            If (moSQLConn.State = ConnectionState.Open) Then
                moSQLConn.Close()
            End If

            moSQLConn.ConnectionString = msSQLConnectionString
            moSQLConn.Open()

            moSQLcmd = New SqlCommand(msVerSQL, moSQLConn)
            Dim oVersionReader As SqlDataReader = moSQLcmd.ExecuteReader()

            Do While oVersionReader.Read()
                AddLine("SQL Version: " & oVersionReader(0).ToString(), CLogTypeInfo)
                msSQLVer = oVersionReader(0).ToString()
            Loop

        Catch ex As Exception
            AddLine("Error in GetSQLVersion: " & ex.Message, CLogTypeError)
        End Try
    End Sub

    ''' <summary>
    ''' Polls for sViewName until it exists, the user answers No, or five
    ''' attempts have run. Each wait triggers machine policy and hardware inventory and then sleeps
    ''' 60 seconds, so a full run blocks for about five minutes plus prompts.
    ''' </summary>
    Private Sub CheckForSQLView(sViewName As String)
        Dim sResponse As MsgBoxResult = MsgBoxResult.Yes
        Dim iOuter As Int32
        Try
            ' Reset on every call so the loop depends only on this view's own queries.
            mbCreated = False
            Do Until sResponse = MsgBoxResult.No Or mbCreated = True Or iOuter = 5
                msSQL = "Select * from " & sViewName
                ExecuteSQLStmt(sViewName)
                iOuter += 1 ' This seems to exit out of the loop after 5 times should the views fail to be created.
                If mbCreated = True Then
                    AddLine(sViewName & " View exists.", CLogTypeInfo)
                Else
                    AddLine(sViewName & " View does not exist.", CLogTypeInfo)
                    sResponse = MsgBox(sViewName & " view does not exist yet. Would you like to wait for the view to be created?", MsgBoxStyle.YesNo)
                    If sResponse = MsgBoxResult.No Then
                        MsgBox("Reports will not be created until the view exists. Please re-run this setup to create reports once the view exists.")
                        AddLine("Reports will not be created until the view exists. Please re-run this setup to create reports once the view exists.", CLogTypeWarning)
                        AddLine("User has decided not to wait for view to be created so has unselected the Create Reports checkbox.", CLogTypeWarning)
                        ' Setting mbCreated to True is what ends the loop when the user answers
                        ' No, and RunSetup later reads this same flag.
                        mbCreated = True
                    Else
                        RunSCCMAction("Request & Evaluate Machine Policy")
                        RunSCCMAction("Hardware Inventory Collection Cycle")
                        frmMain.IncrementProgress("Waiting for SQL View to create")
                        RunTimerForOneMinute()
                    End If
                End If
            Loop
        Catch ex As Exception
            AddLine("Error occurred in CheckForSQLView: " & ex.Message, CLogTypeError)
        End Try
    End Sub

    ''' <summary>
    ''' Runs msSQL, which the caller sets, on the shared connection and reports through mbCreated,
    ''' which is True unless a SqlException occurs. A SELECT against a missing view raises a
    ''' SqlException, so ExecuteNonQuery works as an existence test. Errors while opening the
    ''' connection are not caught here and reach the caller. sName is used only in the log.
    ''' </summary>
    Public Sub ExecuteSQLStmt(sName As String)
        mbCreated = True
        ' The close is needed because GetSQLVersion leaves this connection open with a reader
        ' still attached.
        If (moSQLConn.State = ConnectionState.Open) Then
            moSQLConn.Close()
        End If
        moSQLConn.ConnectionString = msSQLConnectionString
        moSQLConn.Open()
        moSQLcmd = New SqlCommand(msSQL, moSQLConn)
        Try
            moSQLcmd.ExecuteNonQuery()
        Catch dr As SqlException
            AddLine("Error handler triggered in ExecuteSQLStmt: " & dr.Message.ToString & sName, CLogTypeError)
            AddLine("Sql query: " & msSQL, CLogTypeInfo)
            mbCreated = False
        End Try
        moSQLcmd.Dispose()

    End Sub

#End Region

#Region "Create Reports"
    ''' <summary>
    ''' Publishes every report in gLListofReports to each server in gsSRSConnect, skipping any
    ''' server that could not be reached. iArrayItem is reset for each server and follows the For
    ''' Each position. The first exception ends the whole pass and sets gbError.
    ''' </summary>
    Private Sub CreateSSRSReports()
        Dim sFolder As String
        Dim iArrayItem As Integer

        AddLine("Creating SSRS Reports", CLogTypeInfo)
        Try
            Dim iCnt As Int32
            ' Loops by index because SetupReportServer takes the position in gsSRSConnect.
            For iCnt = 0 To gsSRSConnect.Count - 1
                iArrayItem = -1
                SetupReportServer(iCnt)
                If mbConnectedToRP Then
                    For Each aReport As Reports In gLListofReports
                        iArrayItem += 1
                        'Code below will run multiple times based on how many reports there are. 
                        AddLine("...Creating: " & gLListofReports(iArrayItem).sName, CLogTypeInfo)
                        If gLListofReports(iArrayItem).sFolder <> "" Then
                            AddLine("...Folder: " & gLListofReports(iArrayItem).sFolder, CLogTypeInfo)
                            ' gsSRSFolder is set to "<base>/<WIRE folder>" only for this call, so
                            ' CreateReportFolder builds the subfolder inside the WIRE folder, and
                            ' is then restored. CreateReportFolder catches its own errors, so the
                            ' restore always runs. With base "ConfigMgr_ABC", WIRE folder "WIRE"
                            ' and folder "Hardware", it creates /ConfigMgr_ABC/WIRE/Hardware and
                            ' sFolder becomes "WIRE/Hardware".
                            sFolder = gsSRSFolder
                            gsSRSFolder = gsSRSFolder & "/" & gsWIREFolderName
                            CreateReportFolder(gLListofReports(iArrayItem).sFolder)
                            gsSRSFolder = sFolder
                            sFolder = gsWIREFolderName & "/" & gLListofReports(iArrayItem).sFolder
                        Else
                            sFolder = gsWIREFolderName
                        End If
                        frmMain.IncrementProgress("Creating: " & gLListofReports(iArrayItem).sName)
                        ' Calls the overload below with the report name and its folder path under
                        ' gsSRSFolder.
                        CreateSSRSReports(gLListofReports(iArrayItem).sName, sFolder)
                        If gLListofReports(iArrayItem).bHidden Then
                            AddLine("Hiding Report: " & gLListofReports(iArrayItem).sName, CLogTypeInfo)
                            ' sFolder already holds "WIRE/Hardware", so the path is
                            ' "/ConfigMgr_ABC/WIRE/Hardware/<name>". HideReport catches only
                            ' SoapException. Any other error reaches the catch below, which sets
                            ' gbError and stops the remaining reports.
                            HideReport("/" & gsSRSFolder & "/" & sFolder & "/" & gLListofReports(iArrayItem).sName)
                        End If
                    Next
                End If
            Next

        Catch ex As Exception
            AddLine("Error Integer CreateSSRSReports: " & ex.Message, CLogTypeError)
            gbError = True
        End Try

    End Sub

    ''' <summary>
    ''' Uploads one RDL file to /gsSRSFolder/sFolder, taking it from the RBAC folder or the NON RBAC
    ''' folder according to gbCreateRBA, and then points its data source at the shared one. Errors
    ''' are logged and the caller goes on to the next report.
    ''' </summary>
    Private Sub CreateSSRSReports(ByVal sRDLFile As String, ByVal sFolder As String)
        Dim stream As FileStream
        Dim byteFile() As Byte
        Dim Warnings() As Warning = Nothing

        Try
            Dim rdlFile As String
            Dim sWarnings As String
            Dim warning As Warning

            If gbCreateRBA = True Then
                rdlFile = gsDIR & "\Reports\RBAC\" & sRDLFile & ".rdl"
            Else
                rdlFile = gsDIR & "\Reports\NON RBAC\" & sRDLFile & ".rdl"
            End If

            ' Open a file stream on the RDL file 
            ' and then write its contents to an array.
            stream = File.OpenRead(rdlFile)
            ' An upper bound of Length - 1 gives an array of exactly Length bytes; an empty file
            ' gives an empty array.
            byteFile = New [Byte](stream.Length - 1) {}
            stream.Read(byteFile, 0, CType(stream.Length, Integer))
            stream.Close()

            ' Upload the RDL file.
            moRS2010.CreateCatalogItem("Report", Path.GetFileNameWithoutExtension(rdlFile), "/" & gsSRSFolder & "/" & sFolder, True, byteFile, Nothing, Warnings)
            ' Check for warnings. A warning does not halt report 
            ' upload, so the report appears on the report server.
            If Not Warnings Is Nothing Then
                sWarnings = "A warning condition was encountered setting up the report '" & rdlFile & "'." & vbCrLf
                For Each warning In Warnings
                    sWarnings = sWarnings & warning.Message & vbCrLf
                Next
                AddLine(sWarnings, CLogTypeWarning)
            Else
                AddLine("..." & sRDLFile & " SSRS Report has been created.", CLogTypeInfo)
            End If

            ' The data source is set only after the upload because the report must already exist
            ' on the server.
            SetReportDataSources("/" & gsSRSFolder & "/" & sFolder & "/" & sRDLFile)

        Catch ex As Exception
            AddLine("Error handle triggered in CreateSRSReport: " & ex.Message, CLogTypeError)
        End Try

    End Sub
    ''' <summary>
    ''' Replaces the report's data sources with one reference to a shared data source under
    ''' /gsSRSFolder. It reuses the name of the report's first data source, since SetItemDataSources
    ''' matches sources by name. A report with no data sources makes sources(0) throw, and the error
    ''' is logged.
    ''' </summary>
    Private Sub SetReportDataSources(sReportName As String)
        Dim sSrvPath As String
        Dim dataSources(0) As DataSource
        Try

            dataSources(0) = New DataSource

            Dim dataSrcReference As New DataSourceReference

            sSrvPath = "/" & gsSRSFolder & "/{5C6358F2-4BB6-4a1b-A16E-8D96795D8602}"
            dataSrcReference.Reference = sSrvPath

            dataSources(0).Item = dataSrcReference
            Dim sources As DataSource() = moRS2010.GetItemDataSources(sReportName)
            dataSources(0).Name = sources(0).Name
            moRS2010.SetItemDataSources(sReportName, dataSources)

        Catch ex As Exception
            AddLine("Error handle triggered in SetReportDataSource." & ex.Message, CLogTypeError)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the catalog item's Hidden property to True at sPath. Only SoapException is caught; any
    ''' other error goes to the caller.
    ''' </summary>
    Public Sub HideReport(ByVal sPath As String)
        moRS2010.Credentials = System.Net.CredentialCache.DefaultCredentials
        Dim props(0) As [Property]
        Dim hiddenProp As New [Property]()
        hiddenProp.Name = "Hidden"
        hiddenProp.Value = "True"
        props(0) = hiddenProp
        Try
            moRS2010.SetProperties(sPath, props)
            AddLine("...Hide report: " & sPath, CLogTypeInfo)

        Catch e As Web.Services.Protocols.SoapException
            AddLine("Error in Hide Report: " & e.Detail.OuterXml, CLogTypeError)
        End Try
    End Sub


#End Region

#Region "Telemetry"
    Public Sub SendTelemetryData()
        Dim sResponse As String
        AddLine("Sending telemetry", CLogTypeInfo)

        msTracking = New TrackerData()

        Try
            msTracking.sCompany = gsCompanyName
            msTracking.sLK = gsLicenseKey
            msTracking.sVersion = gsVersion
            msTracking.sProduct = "WIRE Setup"
            msTracking.sSCCMVer = gsSCCMVer

            Dim iFind As Integer
            iFind = msSQLVer.IndexOf("-")
            msTracking.sSQLVer = msSQLVer.Substring(0, iFind + 1)
            msTracking.sOSVer = Environment.OSVersion.ToString
            ' RBA is reported as False only for the CM12 and CM07 labels; every other label is
            ' reported as True.
            If gsSCCMVer = "CM12" Or gsSCCMVer = "CM07" Then
                msTracking.sRBA = "False"
            Else
                msTracking.sRBA = "True"
            End If
            msTracking.sErrors = gbError.ToString
            Dim sResolve As String = System.Net.Dns.GetHostEntry("localhost").HostName
            If sResolve <> gsSRSServer Then
                msTracking.sRemoteSSRS = "True"
            Else
                msTracking.sRemoteSSRS = "False"
            End If
            If sResolve <> gsSQLServer Then
                msTracking.sRemoteSQL = "True"
            Else
                msTracking.sRemoteSQL = "False"
            End If

            msTrackerWeb = New Tracker_Service()
            sResponse = msTrackerWeb.AddSetupData(msTracking)
            AddLine("...Telemetry: " & sResponse, CLogTypeInfo)

        Catch ex As Exception
            AddLine("Telemetry_Data not collected: " & ex.Message, CLogTypeError)
        End Try
    End Sub
#End Region

#Region "Send Info to WIRE.exe"

    ''' <summary>
    ''' Writes the site server's device files first, then starts bin\WIREProcessor.exe hidden with
    ''' the last file's path and /PROC"1". It does not wait for the processor to finish.
    ''' </summary>
    Private Sub SendToWIREProcessor()
        QuerySQLForInfo()
        Try
            If msTempFile <> "" Then
                AddLine("Sending info to WIRE", CLogTypeInfo)
                Dim myProcess As New System.Diagnostics.Process()
                Dim myProcessStartInfo As New System.Diagnostics.ProcessStartInfo()
                myProcessStartInfo.WindowStyle = ProcessWindowStyle.Hidden
                myProcessStartInfo.RedirectStandardInput = False
                myProcessStartInfo.RedirectStandardOutput = True
                ' UseShellExecute must be False when output is redirected.
                myProcessStartInfo.UseShellExecute = False
                ' For a file D:\WIRE\bin\16777220.txt the arguments are
                ' /TEMPFILE"D:\WIRE\bin\16777220.txt" /PROC"1", with each quoted value attached to
                ' its switch.
                myProcessStartInfo.Arguments = "/TEMPFILE" & Chr(34) & msTempFile & Chr(34) & " /PROC" & Chr(34) & "1" & Chr(34)
                myProcessStartInfo.FileName = gsDIR & "/bin/WIREProcessor.exe"
                ' Mono on Linux splits Arguments as a shell does and would drop the double quotes,
                ' so there each switch goes in single quotes.
                If Environment.OSVersion.Platform = PlatformID.Unix Then myProcessStartInfo.Arguments = "'/TEMPFILE" & Chr(34) & msTempFile & Chr(34) & "' '/PROC" & Chr(34) & "1" & Chr(34) & "'"
                myProcess.StartInfo = myProcessStartInfo
                myProcess.Start()
                AddLine("...Info sent", CLogTypeInfo)
            End If
        Catch ex As Exception
            AddLine("Error in sending info to WIRE: " & ex.Message, CLogTypeError)
        End Try
    End Sub


    ''' <summary>
    ''' Queries the site database for the site server's own record and joins inventory views for
    ''' model, manufacturer, serial numbers and BIOS data. Each row is written as a block of lines
    ''' to bin\&lt;ResourceID&gt;.txt in a fixed order: ResourceID, company name, license key,
    ''' baseboard serial, BIOS serial, enclosure serial, manufacturer, model, MSSYSModel, second
    ''' model, BIOS date, IMEI and device type. A null column is written as an empty line. Any error
    ''' sets gbError and ends the program through CloseApplication.
    ''' </summary>
    Private Sub QuerySQLForInfo()
        Dim sSQLQuery As String
        Dim WIREFile As StreamWriter = Nothing
        sSQLQuery = ""
        frmMain.IncrementProgress("Collecting Site Server Warranty")
        AddLine("Collecting Site Server Info to send to WIRE for processing", CLogTypeInfo)
        Try
            'Initial query
            sSQLQuery = sSQLQuery & "Select "
            sSQLQuery = sSQLQuery & "R.ResourceID as 'ResourceID', "
            sSQLQuery = sSQLQuery & "R.Netbios_Name0 as 'ComputerName',  "
            sSQLQuery = sSQLQuery & "CS.Model0 as 'CS Model', "
            sSQLQuery = sSQLQuery & "CS.Manufacturer0 as 'CS Manufacturer', "
            sSQLQuery = sSQLQuery & "CSP.IdentifyingNumber0 as 'SN', "
            sSQLQuery = sSQLQuery & "BB.SerialNumber0 as 'BBSN', "
            sSQLQuery = sSQLQuery & "Se.SerialNumber0 as 'ESN', "
            sSQLQuery = sSQLQuery & "BIOS.SerialNumber0 as 'BIOSSN', "
            ' Client_Type0 of 1 is labelled "Computer" and any other value "Unknown".
            sSQLQuery = sSQLQuery & "case R.Client_Type0 "
            sSQLQuery = sSQLQuery & "When 1 then 'Computer' "
            sSQLQuery = sSQLQuery & "Else 'Unknown' "
            sSQLQuery = sSQLQuery & "end as 'DeviceType', "
            ' IMEI and MSSYSModel are constant text columns, never null, so the file gets these
            ' fixed words on their lines.
            sSQLQuery = sSQLQuery & "'IMEI' as 'IMEI', "
            sSQLQuery = sSQLQuery & "'MSSYSmodel' as 'MSSYSModel', "
            sSQLQuery = sSQLQuery & "CSP.Name0 as 'SecondModel', "
            sSQLQuery = sSQLQuery & "BIOS.ReleaseDate0 as 'BIOSDate' "
            sSQLQuery = sSQLQuery & "from "
            sSQLQuery = sSQLQuery & "dbo.v_R_System_Valid R "
            sSQLQuery = sSQLQuery & "left outer join dbo.v_GS_COMPUTER_SYSTEM CS on R.ResourceID = CS.ResourceID "
            sSQLQuery = sSQLQuery & "left outer join dbo.v_GS_COMPUTER_SYSTEM_PRODUCT CSP on R.ResourceID = CSP.ResourceID "
            sSQLQuery = sSQLQuery & "left outer join dbo.v_GS_BASEBOARD BB on R.ResourceID = BB.ResourceID "
            sSQLQuery = sSQLQuery & "left outer join dbo.v_GS_SYSTEM_ENCLOSURE SE on R.ResourceID = SE.ResourceID "
            sSQLQuery = sSQLQuery & "left outer join dbo.v_GS_PC_BIOS BIOS on R.ResourceID = BIOS.ResourceID "
            'Where statement to return one device for each machine.
            sSQLQuery = sSQLQuery & "Where "
            ' The server name is bound as the @SiteServer parameter, and If(gsSiteServer, "")
            ' sends an empty string when it is Nothing.
            sSQLQuery = sSQLQuery & "R.Netbios_Name0 = @SiteServer"

            'SQL information to read information
            Using oSQLConnection As New SqlConnection(msSQLConnectionString)
                oSQLConnection.Open()
                Using oSQLCommand As New SqlCommand(sSQLQuery, oSQLConnection)
                    oSQLCommand.Parameters.AddWithValue("@SiteServer", If(gsSiteServer, ""))
                    Using oSQLReader As SqlDataReader = oSQLCommand.ExecuteReader()
                        While (oSQLReader.Read())
                            If oSQLReader("ResourceID") IsNot DBNull.Value Then
                                'Adding line with output that needs to be put into a Temp File which will be processed.
                                'Temp File can have multiple lines inside it.
                                ' the <AT> sign is what is used to delimit between different fields.
                                msTempFile = gsDIR & "\bin\" & oSQLReader("ResourceID").ToString & ".txt"
                                ' The file is opened in append mode. If the joins return several
                                ' rows for one ResourceID, each row adds another block to the same
                                ' file, once the writer of the row before has closed it.
                                If WIREFile IsNot Nothing Then WIREFile.Close()
                                WIREFile = My.Computer.FileSystem.OpenTextFileWriter(msTempFile, True)
                                WIREFile.WriteLine(oSQLReader("ResourceID"))
                            End If
                            'Adding line with output that needs to be put into a Temp File which will be processed.
                            'Temp File can have multiple lines inside it.
                            'Each line is delimited with an <AT> sign.
                            'msTempFile is he loction where all of the files go.
                            WIREFile.WriteLine(gsCompanyName)
                            WIREFile.WriteLine(gsLicenseKey)
                            If oSQLReader("BBSN") IsNot DBNull.Value Then
                                WIREFile.WriteLine(oSQLReader("BBSN"))
                            Else
                                WIREFile.WriteLine("")
                            End If
                            If oSQLReader("BIOSSN") IsNot DBNull.Value Then
                                WIREFile.WriteLine(oSQLReader("BIOSSN"))
                            Else
                                WIREFile.WriteLine("")
                            End If
                            If oSQLReader("ESN") IsNot DBNull.Value Then
                                WIREFile.WriteLine(oSQLReader("ESN"))
                            Else
                                WIREFile.WriteLine("")
                            End If
                            If oSQLReader("CS Manufacturer") IsNot DBNull.Value Then
                                WIREFile.WriteLine(oSQLReader("CS Manufacturer"))
                            Else
                                WIREFile.WriteLine("")
                            End If
                            If oSQLReader("CS Model") IsNot DBNull.Value Then
                                WIREFile.WriteLine(oSQLReader("CS Model"))
                            Else
                                WIREFile.WriteLine("")
                            End If
                            If oSQLReader("MSSYSModel") IsNot DBNull.Value Then
                                WIREFile.WriteLine(oSQLReader("MSSYSModel"))
                            Else
                                WIREFile.WriteLine("")
                            End If
                            If oSQLReader("SecondModel") IsNot DBNull.Value Then
                                WIREFile.WriteLine(oSQLReader("SecondModel"))
                            Else
                                WIREFile.WriteLine("")
                            End If

                            If oSQLReader("BIOSDate") IsNot DBNull.Value Then
                                WIREFile.WriteLine(oSQLReader("BIOSDate"))
                            Else
                                WIREFile.WriteLine("")
                            End If
                            If oSQLReader("IMEI") IsNot DBNull.Value Then
                                WIREFile.WriteLine(oSQLReader("IMEI"))
                            Else
                                WIREFile.WriteLine("IMEI ")
                            End If
                            If oSQLReader("DeviceType") IsNot DBNull.Value Then
                                WIREFile.WriteLine(oSQLReader("DeviceType"))
                            Else
                                WIREFile.WriteLine("")
                            End If
                            If (oSQLReader("ComputerName") IsNot DBNull.Value) Then
                                AddLine("ComputerName: " + oSQLReader("ComputerName"), CLogTypeInfo)
                            End If
                        End While
                    End Using
                End Using
            End Using

            ' If the query returns no row, WIREFile is still Nothing and msTempFile stays unset, so
            ' no processor is started.
            If WIREFile IsNot Nothing Then WIREFile.Close()
            'Code above loops for every device there is should there be multiple devices on the same site. This will create one text file for every device.
            AddLine("...Info for site server collected.", CLogTypeInfo)
        Catch ex As Exception
            AddLine("Error in quering for Site Server WIRE info: " & ex.Message, CLogTypeError)
            gbError = True
            CloseApplication()
        End Try
    End Sub


#End Region

#Region "WMI"

    ''' <summary>
    ''' Gathers what later steps need, in order: site code and provider machine, SQL server and
    ''' database, SQL port, connection string and SQL version, reporting point folder and URIs, the
    ''' DDM.box inbox path, and the Configuration Manager version label. Each group has its own Try,
    ''' and a failure returns False at once, leaving the later values unset. Most results are also
    ''' saved in the Settings registry key.
    ''' </summary>
    Private Function CollectWMIInfo() As Boolean
        'Writing some WQL queries to find out WMI info
        Dim sScope As String
        Dim sConfigPath As String
        Dim sQuery As String
        Dim sSQLInfo() As String
        Dim BuildNumber As String
        Dim iPos As Integer
        Dim iBuild As Integer
        AddLine("Collecting WMI Info", CLogTypeInfo)

        'Getting Site Code
        Try
            sScope = "\\" & gsSiteServer & "\root\sms"
            Dim oSMS_ProviderLocation As New System.Management.ManagementClass(sScope, "SMS_ProviderLocation", Nothing)
            ' Only the first provider location instance is used.
            For Each oSMS_ProviderLocationObject As System.Management.ManagementObject In oSMS_ProviderLocation.GetInstances
                gsSiteCode = oSMS_ProviderLocationObject("SiteCode")
                gsSMSServer = oSMS_ProviderLocationObject("Machine")
                Exit For
            Next
            oSMS_ProviderLocation = Nothing
            AddLine("...SiteCode:  " & gsSiteCode, CLogTypeInfo)
            AddLine("...SMSServer: " & gsSMSServer, CLogTypeInfo)
            AddToRegistry("SiteCode", gsSiteCode, True)
        Catch ex As Exception
            AddLine("ERROR in CollectWMIInfo - SMS_ProviderLocation: " & ex.Message, CLogTypeError)

            Return False
        End Try

        Try
            'Getting the SQL and DB server
            sScope = "\\" & gsSMSServer & "\root\sms\site_" & gsSiteCode
            sQuery = "Select SiteSystem, SiteObject from SMS_SiteSystemSummarizer where role = 'SMS SQL Server' and objecttype = '1' and sitecode = '" & gsSiteCode & "'"
            Dim oSMS_SiteSystemSummarizer As New System.Management.ManagementObjectSearcher(sScope, sQuery)
            Dim SMS_SiteSystemSummarizerCollection As System.Management.ManagementObjectCollection
            SMS_SiteSystemSummarizerCollection = oSMS_SiteSystemSummarizer.Get
            If Not SMS_SiteSystemSummarizerCollection Is Nothing Then
                ' If several rows match, the last SiteObject is kept.
                For Each SMS_SiteSystemSummarizerobject As System.Management.ManagementObject In SMS_SiteSystemSummarizerCollection
                    sConfigPath = SMS_SiteSystemSummarizerobject.Item("SiteObject")
                    AddLine("...SiteObject: " & sConfigPath, CLogTypeInfo)
                Next
            End If
            ' SiteObject is read as "\\<server>\<database>...": the text after "\\" is split on
            ' "\", so "\\SQL01\CM_ABC" gives server "SQL01" and database "CM_ABC". With no
            ' matching row, sConfigPath is Nothing and this call throws, which returns False.
            iPos = sConfigPath.IndexOf("\\")
            sConfigPath = sConfigPath.Substring(iPos + 2)
            sSQLInfo = sConfigPath.Split("\")
            gsSQLServer = sSQLInfo(0)
            gsSQLDB = sSQLInfo(1)
            SMS_SiteSystemSummarizerCollection = Nothing
            AddLine("...SQL Server: " & gsSQLServer, CLogTypeInfo)
            AddLine("...SQL DB: " & gsSQLDB, CLogTypeInfo)
            AddToRegistry("SQLServer", gsSQLServer, True)
            AddToRegistry("SQLDB", gsSQLDB, True)
        Catch ex As Exception
            AddLine("ERROR in CollectWMIInfo - SMS_SiteSystemSummarizer: " & ex.Message, CLogTypeError)
            Return False
        End Try


        Try
            'Get Port that SQL is working on.
            'Query to extract the Port information from SQL 
            'If not 1433 I need to change my initial connectionstring, msSQLConnectionstring to include the port between the DB server followed by a comma and then the port
            sQuery = "Select * from SMS_CMSiteConfiguration where RoleID = '3'  and sitecode = '" & gsSiteCode & "'"
            Dim oSMS_CMSiteConfiguration As New System.Management.ManagementObjectSearcher(sScope, sQuery)
            Dim SMS_CMSiteConfigurationCollection As System.Management.ManagementObjectCollection
            SMS_CMSiteConfigurationCollection = oSMS_CMSiteConfiguration.Get
            If Not SMS_CMSiteConfigurationCollection Is Nothing Then
                For Each SMS_CMSiteConfigurationobject As System.Management.ManagementObject In SMS_CMSiteConfigurationCollection
                    ' The SQL role's Configuration value is used as the port; if several rows
                    ' match, the last one wins.
                    gsPort = SMS_CMSiteConfigurationobject.Item("Configuration")
                    AddLine("...Port: " & gsPort, CLogTypeInfo)
                Next
            End If
        Catch ex As Exception
            AddLine("ERROR in CollectWMIInfo - SMS_CMSiteConfiguration: " & ex.Message, CLogTypeError)
            Return False
        End Try

        ' Check to confirm if Port is other than 1433
        If gsPort <> "1433" Then
            ' Port "1500" gives "Server=SQL01,1500;Database=CM_ABC; Trusted_Connection=True;",
            ' which uses Windows authentication.
            msSQLConnectionString = "Server=" & gsSQLServer & "," & gsPort & ";Database=" & gsSQLDB & "; Trusted_Connection=True;"
        Else
            msSQLConnectionString = "Server=" & gsSQLServer & ";Database=" & gsSQLDB & "; Trusted_Connection=True;"
        End If

        'Adding SQLConnection to the Registry to take care of other queries in WIREProcessor
        AddToRegistry("SQLConnection", msSQLConnectionString, True)
        GetSQLVersion()

        'Getting SSRS folder, path and url
        'Query to pull back the values associated with the reportingservicepoint server role
        Try
            Dim Props As System.Management.ManagementBaseObject()
            Dim i As Int32
            sConfigPath = ""
            sQuery = "Select Props from SMS_SCI_SysResUse where sitecode='" & gsSiteCode & "' and rolename='SMS SRS Reporting Point'"
            Dim oSMS_SCI_SysResUse As New System.Management.ManagementObjectSearcher(sScope, sQuery)
            Dim SMS_SCI_SysResUseCollection As System.Management.ManagementObjectCollection
            SMS_SCI_SysResUseCollection = oSMS_SCI_SysResUse.Get
            gsReportServerURI.Clear()
            If Not SMS_SCI_SysResUseCollection Is Nothing Then
                For Each SMS_SCI_SysResUseobject As System.Management.ManagementObject In SMS_SCI_SysResUseCollection
                    Props = SMS_SCI_SysResUseobject("Props")
                    For i = 0 To Props.Count - 1

                        ' Property names are compared in upper case. The folder and URIs come from
                        ' Value2 and the server name from Value1.
                        If UCase(Props(i).Properties("PropertyName").Value) = "REPORT FOLDER" Or
                                UCase(Props(i).Properties("PropertyName").Value) = "ROOTFOLDER" Then
                            gsSRSFolder = Props(i).Properties("Value2").Value
                        End If
                        If UCase(Props(i).Properties("PropertyName").Value) = "SERVER REMOTE NAME" Then
                            gsSRSServer = Props(i).Properties("Value1").Value
                        End If
                        If UCase(Props(i).Properties("PropertyName").Value) = "REPORTSERVERURI" Then
                            gsReportServerURI.Add(Props(i).Properties("Value2").Value)
                            AddLine("Report Server URI: " + Props(i).Properties("Value2").Value, CLogTypeInfo)

                        End If
                    Next
                Next
            End If
            AddLine("SSRS Server: " & gsSRSServer, CLogTypeInfo)
            AddLine("Base folder: " & gsSRSFolder, CLogTypeInfo)
        Catch ex As Exception
            AddLine("ERROR in CollectWMIInfo - SMS_SCI_SysResUse: " & ex.Message, CLogTypeError)
            Return False
        End Try

        'Getting Installation Directory for DDM.box
        Try
            Dim INSRegKey As Microsoft.Win32.RegistryKey
            Dim InboxKey As Microsoft.Win32.RegistryKey
            ' Compared case-sensitively with this computer's name, so a difference in case takes
            ' the remote WMI branch.
            If gsSiteServer = My.Computer.Name Then
                'Getting the install Directory Property from the registry
                INSRegKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry32)
                INSRegKey = INSRegKey.OpenSubKey("SOFTWARE\Microsoft\SMS\Setup")
                If INSRegKey IsNot Nothing Then
                    sConfigPath = INSRegKey.GetValue("Installation Directory")
                Else
                    INSRegKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)
                    INSRegKey = INSRegKey.OpenSubKey("SOFTWARE\Microsoft\SMS\Setup")
                    sConfigPath = INSRegKey.GetValue("Installation Directory")
                End If
                AddLine("...Installation DIR: " & sConfigPath, CLogTypeInfo)
                INSRegKey.Close()

                INSRegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\SMS\Inbox Source\Inbox Instances")
                For Each sKeyName As String In INSRegKey.GetSubKeyNames
                InboxKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\SMS\Inbox Source\Inbox Instances\" & sKeyName)
                For Each sValueName As String In InboxKey.GetValueNames
                    ' Checks the instance's "Inbox Name" and leaves the inner loop at the first
                    ' match, after adding its relative path to the install directory.
                    If InboxKey.GetValue("Inbox Name") = "Discovery Data Manager (Trusted)" Then
                        AddLine("...Relative Path: " + InboxKey.GetValue("Relative Path"), CLogTypeInfo)
                        sConfigPath = sConfigPath + "\" + InboxKey.GetValue("Relative Path")
                        Exit For
                    End If
                Next
                Next
            Else
                'Getting the install Directory Property from a WMI query as it was pulled from there from the Site Server
                ' This is the WMI query when running WMIC
                'WMIC /NAMESPACE:\\<SiteServerName>\ROOT\SMS\Site_<SiteCode> Path SMS_SCI_SysResUse Get NetworkOSPath
                sQuery = "SELECT NetworkOSPath FROM SMS_SCI_SysResUse Where Rolename = 'SMS Site Server' and SiteCode ='" & gsSiteCode & "'"
                Dim oSMS_SCI_SysResUse As New System.Management.ManagementObjectSearcher(sScope, sQuery)
                Dim SMS_SCI_SysResUseCollection As System.Management.ManagementObjectCollection
                SMS_SCI_SysResUseCollection = oSMS_SCI_SysResUse.Get
                If Not SMS_SCI_SysResUseCollection Is Nothing Then
                    For Each SMS_SCI_SysResUseobject As System.Management.ManagementObject In SMS_SCI_SysResUseCollection
                        sConfigPath = SMS_SCI_SysResUseobject.Item("NetworkOSPath")
                        AddLine("...NetworkOSPath: " & sConfigPath, CLogTypeInfo)
                    Next
                End If
                ' Remote form: "<NetworkOSPath>\<site code>\inboxes\auth\ddm.box".
                sConfigPath = sConfigPath & "\" & gsSiteCode & "\inboxes\auth\ddm.box"
            End If
            AddLine("...DDM.box location: " & sConfigPath, CLogTypeInfo)
            AddToRegistry("DDMBox", sConfigPath, True)
        Catch ex As Exception
            AddLine("ERROR in CollectWMIInfo - DDM.box: " & ex.Message, CLogTypeError)
            Return False
        End Try

        'Getting the version and build number of ConfigMgr
        Try
            'Query to find out the version and build number of the site server
            sConfigPath = ""
            sQuery = "Select Version, BuildNumber from sms_site"
            Dim oSMS_Site As New System.Management.ManagementObjectSearcher(sScope, sQuery)
            Dim SMS_SiteCollection As System.Management.ManagementObjectCollection
            SMS_SiteCollection = oSMS_Site.Get
            If Not SMS_SiteCollection Is Nothing Then
                For Each SMS_Siteobject As System.Management.ManagementObject In SMS_SiteCollection
                    sConfigPath = SMS_Siteobject.Item("Version")
                    BuildNumber = SMS_Siteobject.Item("BuildNumber")
                Next
            End If

            ' Enhanced query to include version info
            If sConfigPath = "" Then
                ' Fallback for when sms_site returned no Version; BuildNumber is not read again
                ' here.
                sQuery = "Select version from sms_siteandsubsites"
                Dim oSMS_SiteAndSubSites As New System.Management.ManagementObjectSearcher(sScope, sQuery)
                SMS_SiteCollection = oSMS_SiteAndSubSites.Get
                If Not SMS_SiteCollection Is Nothing Then
                    For Each SMS_Siteobject As System.Management.ManagementObject In SMS_SiteCollection
                        sConfigPath = SMS_Siteobject.Item("Version")
                    Next
                End If

            End If
            AddLine("...CM Version: " & sConfigPath, CLogTypeInfo)
            AddLine("...BuildNumber: " & BuildNumber, CLogTypeInfo)
            ' A missing or non-numeric build leaves iBuild at 0, which gives CM12R2 when the class
            ' exists and CM12 when it does not.
            If IsNumeric(BuildNumber) Then iBuild = CInt(BuildNumber)

            ' The label depends on the build and on whether SMS_FeatureExtension can be
            ' enumerated. With the class, build 8740 gives CM16 and 8000 gives CM12R2; without it,
            ' 7958 gives CM12R2 and 7711 gives CM12. ReadSSRSReports compares report entries
            ' against this label.
            If WMIClassExists("SMS_FeatureExtension", sScope) Then
                If iBuild > 8324 Then
                    gsSCCMVer = "CM16"
                Else
                    gsSCCMVer = "CM12R2"
                End If
            Else
                If iBuild > 7804 Then
                    gsSCCMVer = "CM12R2"
                Else
                    gsSCCMVer = "CM12"
                End If
            End If
            AddLine("...SCCM Version: " & gsSCCMVer, CLogTypeInfo)
            Return True
        Catch ex As Exception
            AddLine("ERROR in CollectWMIInfo - SCCM Version: " & ex.Message, CLogTypeError)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reading Count forces the instance query to run. Any exception, whether for a missing class
    ''' or an access failure, returns False. No return type is declared, so the result is an Object
    ''' holding a Boolean.
    ''' </summary>
    Private Function WMIClassExists(ByVal sName As String, ByVal sScope As String)
        Try
            Dim cls As New System.Management.ManagementClass(sScope, sName, Nothing)
            Dim collectionFromClass As System.Management.ManagementObjectCollection = cls.GetInstances
            Dim iCount As Integer = collectionFromClass.Count
            WMIClassExists = True
        Catch ex As Exception
            WMIClassExists = False
        End Try

    End Function
    ''' <summary>
    ''' Triggers a client schedule on gsSMSServer through late-bound WMI, calling TriggerSchedule on
    ''' SMS_Client in root\ccm. Only the two names in the Select Case get schedule IDs; any other
    ''' name sends an empty ID. The progress text is the same for both actions.
    ''' </summary>
    Private Sub RunSCCMAction(sAction As String)
        Dim sClientActionID As String = ""

        AddLine("Starting the process of: " & sAction, CLogTypeInfo)
        Try
            Select Case sAction
                Case "Hardware Inventory Collection Cycle"
                    sClientActionID = "{00000000-0000-0000-0000-000000000001}"
                Case "Request & Evaluate Machine Policy"
                    sClientActionID = "{00000000-0000-0000-0000-000000000022}"
                Case Else
            End Select

            Dim objWMI As Object
            Dim inParams As Object
            ' GetObject returns a late-bound COM object, so the member names below are checked
            ' only at run time.
            objWMI = GetObject("winmgmts://" & gsSMSServer & "/root/ccm")
            inParams = objWMI.Get("SMS_Client").Methods_("TriggerSchedule").InParameters.SpawnInstance_
            inParams.sScheduleID = sClientActionID
            objWMI.execMethod("SMS_Client", "TriggerSchedule", inParams)

            AddLine("Completed the process of: " & sAction, CLogTypeInfo)
            frmMain.IncrementProgress("Processing MOF edits")
            objWMI = Nothing
            inParams = Nothing

        Catch ex As System.Management.ManagementException
            AddLine(ex.Message & " : " & ex.ErrorCode & " : " & ex.ErrorInformation.ClassPath.NamespacePath.ToString, CLogTypeError)
        Catch ex As Exception
            AddLine("Error occurred in RunSCCMAction: " & ex.Message, CLogTypeError)
        End Try
    End Sub


#End Region

#Region "XML"
    ''' <summary>
    ''' Unzip runs first because WIRE.xml is one of the files it extracts. A load failure is logged
    ''' and the readers still run against the unloaded document. ReadSSRSReports filters on
    ''' gsSCCMVer and gbCreateRBA, so both must be set before this call.
    ''' </summary>
    Public Sub ReadXMLFile()
        Dim msDIRXML As String
        Unzip()
        msDIRXML = gsDIR + "\Reports\XML\WIRE.xml"

        Try
            m_xmld.Load(msDIRXML)
        Catch ex As Exception
            AddLine("Error in ReadXMLFile: " & ex.Message, CLogTypeError)
        End Try

        ReadVersion()
        ReadSSRSReports()
        ReadBIReports()
        ReadMOFEdits()

    End Sub

    ''' <summary>
    ''' Writes the packaged MOF edits to disk. For WIRE/ConfigurationMof, the text of Mof1 to MofN
    ''' goes to MOF\WIRE_Config.mof. For smsdefMof, the MOF_Edit children of Mof1 to MofN go to
    ''' MOF\WIRE.mof. Only the first node of each section supplies NumEdits. The append flag is i
    ''' &gt; 1, so Mof1 starts a new file and later ones are added after it: NumEdits "2" gives
    ''' Mof1's text followed by Mof2's.
    ''' </summary>
    Private Sub ReadMOFEdits()
        Dim iNumEdits As Integer
        Dim sNumEdits As String = ""
        Dim i As Integer
        Dim sMOFVersion As String = ""

        'Reading Configuration MOF

        Try
            m_nodelist = m_xmld.SelectNodes("/WIRE/ConfigurationMof")

            ' Looping between each of the WIRE/ConfigurationMof node
            For Each m_node In m_nodelist

                ' Item returns Nothing when NumEdits is missing, so .InnerText throws and the
                ' catch logs that there was no edit.
                sNumEdits = m_node.Item("NumEdits").InnerText
                Try
                    sMOFVersion = m_node.Item("MOFVersion").InnerText
                Catch ex As Exception
                    'Do nothing if it is missing from the XML file..but it shouldn't be.
                End Try
                ' Receives "" when MOFVersion is missing from the XML.
                CheckForOtherEdits(sMOFVersion)
                AddLine("...Number of Config Mof edits: " & sNumEdits, CLogTypeInfo)

                Exit For
            Next m_node

            If sNumEdits <> "" Then
                AddLine("Writing Config Mof", CLogTypeInfo)
                iNumEdits = CInt(sNumEdits)
                ' For each edit
                For i = 1 To iNumEdits
                    Dim sFilePath As String = gsDIR + "\MOF\WIRE_Config.mof"
                    ' Get each of the MOF_Edits
                    m_nodelist = m_xmld.SelectNodes("/WIRE/ConfigurationMof/Mof" + i.ToString)

                    ' Looping between each of the WIRE/ConfigurationMof/MOF_Edit nodes
                    For Each m_node In m_nodelist
                        sNumEdits = m_node.InnerText
                        Dim objWriter As New System.IO.StreamWriter(sFilePath, i > 1)
                        objWriter.WriteLine(sNumEdits)
                        objWriter.Close()
                    Next
                Next
                AddLine("...Config edit written successfully", CLogTypeInfo)
            End If
        Catch ex As Exception
            AddLine("There was no Configuration MOF edit", CLogTypeInfo)

            'Do nothing if it is missing from the XML file..but it shouldn't be.
        End Try

        Dim strFilePath As String
        sNumEdits = ""


        'Read SMSDef MOF
        Try
            m_nodelist = m_xmld.SelectNodes("/WIRE/smsdefMof")

            ' Looping between each of the WIRE/smsdefMof node
            For Each m_node In m_nodelist

                sNumEdits = m_node.Item("NumEdits").InnerText
                AddLine("Number of SMSDef edits: " & sNumEdits, CLogTypeInfo)

                Exit For
            Next m_node

            If sNumEdits <> "" Then
                AddLine("...Writing SMSDef Mof", CLogTypeInfo)
                iNumEdits = CInt(sNumEdits)
                ' For each edit
                For i = 1 To iNumEdits
                    ' Get each of the MOF_Edits
                    strFilePath = gsDIR + "\MOF\WIRE.mof"
                    m_nodelist = m_xmld.SelectNodes("/WIRE/smsdefMof/Mof" + i.ToString)

                    ' Looping between each of the WIRE/smsdefMof/Mof nodes
                    For Each m_node In m_nodelist

                        ' Looping between each of the WIRE/smsdefMof MOF_Edit nodes
                        m_nodelist = m_xmld.SelectNodes("/WIRE/smsdefMof/Mof" + i.ToString + "/MOF_Edit")

                        For Each oEdit As Object In m_nodelist
                            sNumEdits = oEdit.InnerText
                            Dim objWriter2 As New System.IO.StreamWriter(strFilePath, i > 1)
                            objWriter2.WriteLine(sNumEdits)
                            objWriter2.Close()
                        Next
                    Next
                Next
                AddLine("...SMSDef MOF edit written successfully", CLogTypeInfo)
            End If
        Catch ex As Exception
            AddLine("There was no smsdef MOF edit: " & ex.Message, CLogTypeInfo)
            'Do nothing if it is missing from the XML file..but it shouldn't be.
        End Try
    End Sub

    ''' <summary>
    ''' Compares the packaged MOF version with the one recorded under Settings\ConfigMOF. A newer
    ''' package only raises a warning that the MOF must be updated by hand; the recorded version is
    ''' left unchanged. When the key is missing, OpenSubKey returns Nothing, GetValue throws, and
    ''' the catch creates the key and records sVersion, which is how a first install gets its
    ''' version.
    ''' </summary>
    Private Sub CheckForOtherEdits(sVersion As String)
        AddLine("Checking for existing config MOF edits", CLogTypeInfo)
        Try
            Dim sExistingVersion As String
            Dim OurRegistry As Microsoft.Win32.RegistryKey
            OurRegistry = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Ralrato\Warranty Information Reporting Enterprise\Settings\ConfigMOF", True)
            sExistingVersion = OurRegistry.GetValue("MOFVersion")
            ' IsNumeric guards both values, so a non-numeric stored or packaged version skips the
            ' comparison.
            If IsNumeric(sExistingVersion) And IsNumeric(sVersion) Then
                If CInt(sVersion) > CInt(sExistingVersion) Then
                    MsgBox("There is an older version of the Configuration MOF edit for WIRE. You will need to manually update the Configuration MOF. You can review the log file for details. Please contact support@vendor.example for assistance.")
                    AddLine("There is an older version of the Configuration MOF edit for WIRE. Currently installed version: " & sExistingVersion & " and the version being installed is version: " & sVersion, CLogTypeWarning)
                    AddLine("Once the Configuration MOF has been updated, the registry key: HKLM\Software\Ralrato\WIRE\ConfigMOF\MOFVersion will need to be updated to " & sVersion, CLogTypeWarning)

                End If
            End If
            OurRegistry.Close()
        Catch ex As Exception
            AddLine("MOF Version " & sVersion & " is being added to the registry", CLogTypeInfo)
            Try
                Dim rk As Microsoft.Win32.RegistryKey  'Key to open
                rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software", True) 'True=you want to write to the Registry
                rk.CreateSubKey("Ralrato\Warranty Information Reporting Enterprise\Settings\ConfigMOF") 'Creates empty subkey if it doesnt exist
                rk.Close()


                My.Computer.Registry.LocalMachine.OpenSubKey("Software\Ralrato\Warranty Information Reporting Enterprise\Settings\ConfigMOF", True).SetValue("MOFVersion", sVersion)
            Catch ex11 As Exception
                AddLine("Error in adding MOFVersion Info: " & ex11.Message, CLogTypeError)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Adds to gLListofReports each report whose RDL_Version1 fits this site. Without RBA, "BOTH"
    ''' and "CM12" are taken for any site version. With RBA, "BOTH" is taken only on CM12. Any other
    ''' value must equal gsSCCMVer exactly, case included, so with RBA on CM16 a "CM16" report is
    ''' taken and a "BOTH" one is not. The first malformed node ends the reading.
    ''' </summary>
    Private Sub ReadSSRSReports()
        Dim sNumber As String
        Dim bCreate As Boolean
        Dim oReport As Reports

        AddLine("Reading SSRS Reports", CLogTypeInfo)
        Try
            m_nodelist = m_xmld.SelectNodes("/WIRE/SSRS_Reports/Report")

            For Each m_node In m_nodelist
                ' RDL_Version1 is required; a report without it throws, and the reports after it
                ' are not read.
                sNumber = m_node.Item("RDL_Version1").InnerText
                bCreate = False
                If (sNumber.ToUpper = "BOTH" Or sNumber.ToUpper = "CM12") And gbCreateRBA = False Then
                    bCreate = True
                ElseIf sNumber.ToUpper = "BOTH" Then
                    If gsSCCMVer = "CM12" Then
                        bCreate = True
                    Else
                        bCreate = False
                    End If
                Else
                    If gsSCCMVer = sNumber Then bCreate = True
                End If
                If bCreate Then
                    oReport = New Reports
                    oReport.sName = m_node.Item("Name").InnerText
                    AddLine("...Reading: " & oReport.sName, CLogTypeInfo)
                    ' Hidden must be text that converts to a Boolean, such as "True" or "False",
                    ' or the conversion throws.
                    oReport.bHidden = m_node.Item("Hidden").InnerText
                    oReport.sFolder = m_node.Item("Folder").InnerText

                    ' ?. yields Nothing when there is no Link element, and IsNumeric(Nothing) is
                    ' False, so iLink stays 0.
                    sNumber = m_node.Item("Link")?.InnerText

                    If IsNumeric(sNumber) Then oReport.iLink = CInt(sNumber)

                    gLListofReports.Add(oReport)
                End If
            Next m_node

            AddLine("...Successfully read SSRS Reports", CLogTypeInfo)
        Catch ex As Exception
            AddLine("Error in ReadSSRSReports: " & ex.Message, CLogTypeError)
        End Try
    End Sub

    ''' <summary>
    ''' Loads every Power BI report entry without filtering. BI_Version must be numeric, or CInt
    ''' throws and the remaining entries are skipped.
    ''' </summary>
    Private Sub ReadBIReports()
        Try
            Dim BIReport As BIReports

            AddLine("Reading Power BI Reports", CLogTypeInfo)
            m_nodelist = m_xmld.SelectNodes("/WIRE/BI_Reports/Report")

            For Each m_node In m_nodelist
                BIReport = New BIReports
                BIReport.sName = m_node.Item("Name").InnerText
                AddLine("...Reading: " & BIReport.sName, CLogTypeInfo)
                BIReport.iVersion = CInt(m_node.Item("BI_Version").InnerText)
                BIReport.sFolder = m_node.Item("Folder").InnerText
                gLBIReports.Add(BIReport)
            Next m_node

            AddLine("...Successfully read BI Reports", CLogTypeInfo)
        Catch ex As Exception
            AddLine("Error in ReadBIReports: " & ex.Message, CLogTypeError)
        End Try
    End Sub

    ''' <summary>
    ''' Records the XML package's Major.Minor version, last edit date and editor in the Settings
    ''' key; Major 7 and Minor 2 give "7.2".
    ''' </summary>
    Private Sub ReadVersion()
        Dim sInfo As String
        Try
            m_nodelist = m_xmld.SelectNodes("/WIRE/Info/Version")

            For Each m_node In m_nodelist
                sInfo = m_node.Item("Major").InnerText
                sInfo = sInfo + "." + m_node.Item("Minor").InnerText
                AddLine("...XML File Version: " & sInfo, CLogTypeInfo)
                AddToRegistry("XML_Version", sInfo, True)
                sInfo = m_node.Item("Date").InnerText
                AddLine("...XML File Last Date Edited: " & sInfo, CLogTypeInfo)
                AddToRegistry("XML_DateEdited", sInfo, True)
                sInfo = m_node.Item("Editor").InnerText
                AddLine("...XML File Last Editor: " & sInfo, CLogTypeInfo)
                AddToRegistry("XML_Editor", sInfo, True)
            Next m_node

        Catch ex As Exception
            AddLine("Error in ReadVersion (XML): " & ex.Message, CLogTypeWarning)
        End Try
    End Sub

    ''' <summary>
    ''' Renames the shipped .eis package in Setup\Reports to WIRE.zip and extracts it into gsDIR
    ''' with the archive password. DoNotOverwrite keeps files already on disk, which is why
    ''' DeleteWIRFiles removes the extracted folders after each run. oFileInfo is read once before
    ''' any rename, so both loops see the original listing.
    ''' </summary>
    Private Sub Unzip()
        'msDIR is where we are putting the files
        Dim msDIR As String
        Dim sInfo As System.IO.FileInfo
        Dim oDirInfo As New System.IO.DirectoryInfo(gsDIR + "\Setup\Reports")
        Dim oFileInfo() As System.IO.FileInfo = oDirInfo.GetFiles

        AddLine("Unzipping", CLogTypeInfo)
        Try
            'Delete WIRE.zip if it already exists...to take care of multiple sessions of setup.
            ' Only a package (.eis) takes its place: a second read in the same session keeps it.
            For Each sInfo In oFileInfo
                If sInfo.Name = "WIRE.zip" AndAlso oFileInfo.Any(Function(oFile) oFile.Extension = ".eis") Then
                    My.Computer.FileSystem.DeleteFile(sInfo.FullName)
                    AddLine("WIRE.zip file already existed and has been deleted", CLogTypeInfo)
                End If
            Next

            For Each sInfo In oFileInfo
                If sInfo.Extension = ".eis" Then My.Computer.FileSystem.RenameFile(sInfo.FullName, "WIRE.zip")
            Next
            AddLine("File renamed successfully", CLogTypeInfo)
            msDIR = gsDIR
            Using zip1 As ZipFile = New ZipFile(gsDIR & "\Setup\Reports\WIRE.zip")
                zip1.Password = "<ZIP_PASSWORD>"
                ' The archive's folder structure is recreated below gsDIR, which is where the
                ' later Reports\... paths look for the RDL, PBIX and XML files.
                zip1.ExtractAll(msDIR, ExtractExistingFileAction.DoNotOverwrite)
            End Using
            AddLine("File: " & gsDIR & "\Setup\Reports\WIRE.zip", CLogTypeInfo)
            AddLine("Unzipping successful", CLogTypeInfo)
        Catch ex As Exception
            AddLine("Error in Unzip: " & ex.Message, CLogTypeError)
        End Try
    End Sub

#End Region

#Region "Variable sizes"
    ''' <summary>
    ''' One SSRS report entry from the XML: its name, a subfolder under the WIRE folder (empty for
    ''' the WIRE folder itself), whether to hide it after upload, and the optional numeric Link.
    ''' </summary>
    Public Structure Reports
        Public sName As String
        Public bSRS As Boolean
        Public sFolder As String
        Public bHidden As Boolean
        Public iLink As Int32
    End Structure

    ''' <summary>
    ''' One Power BI report entry: the .pbix name without its extension, the subfolder under the
    ''' WIRE folder, and BI_Version.
    ''' </summary>
    Public Structure BIReports
        Public sName As String
        Public sFolder As String
        Public iVersion As Int32
    End Structure


#End Region

End Module
