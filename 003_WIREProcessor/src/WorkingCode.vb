Option Explicit On
Imports System
Imports System.IO
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic.FileIO
Imports System.Configuration
Imports System.Net
Public Module WorkingCode
    ' Program Info
    Public gsVersion As String = My.Application.Info.Version.ToString
    ''' <summary>
    ''' The program's config file is opened when the module is initialized, before Main runs its
    ''' first step.
    ''' </summary>
    Public goConfig As Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)

    ' Command Line Variables
    Private gsCommandLine As String
    Private gsTempFile As String
    Private gsSiteCode As String

    Public gsProcLog As String
    Public gsCurrentProcess As String
    Public gsProxyURL As String
    Public gsProxyUsername As String
    Public gsProxyPassword As String
    ''' <summary>The key ProxyPassword is encrypted with; setup encrypts it with the same key.</summary>
    Public Const ProxyPasswordKey As String = "<PROXY_PASSWORD_KEY>"
    'config variables
    Public gsWebService As String
    Public gsSecurity As String

    ''' <summary>
    ''' There are four client sets, one for each WebService and SecurityType pair. A run fills
    ''' only the set the config selects, and ProcessReturnedData must read that same set.
    ''' </summary>
    Public goWIREInput As New WIRE_http.WIREInputData
    Public goWIREOutput As New WIRE_http.WIREOutputData
    Public goWIREWeb As New WIRE_http.WIRE_Service

    Public goWIREInput_Secure As New WIRE_https.WIREInputData
    Public goWIREOutput_Secure As New WIRE_https.WIREOutputData
    Public goWIREWeb_Secure As New WIRE_https.WIRE_Service

    Public goWIROInput As New WIRO_http.WIREInputData
    Public goWIROOutput As New WIRO_http.WIREOutputData
    Public goWIROWeb As New WIRO_http.WIRE_Service

    Public goWIROInput_Secure As New WIRO_https.WIREInputData
    Public goWIROOutput_Secure As New WIRO_https.WIREOutputData
    Public goWIROWeb_Secure As New WIRO_https.WIRE_Service

    ''' <summary>
    ''' Structures are value types, so their fields are assigned directly on these module-level
    ''' variables.
    ''' </summary>
    Public goInput As WIREInput
    Public goOutput As WIREOutput

    '****************************GLOBAL STRUCTURES*************************************
    Public Structure WIREInput
        ''' <summary>
        ''' Field order here is not the temp file line order; that order is fixed in
        ''' ReadTempFile.
        ''' </summary>
        Public sCompany As String
        Public sLKey As String
        Public sBBSN As String
        Public sBIOSSN As String
        Public sESN As String
        Public sMan As String
        Public sModel As String
        Public sMSSysModel As String
        Public sSecondModel As String
        Public sBIOSDate As String
        Public sIMEI As String
        Public sDeviceType As String
        Public sResourceID As String
    End Structure
    Public Structure WIREOutput
        Public sMan As String
        Public sModel As String
        Public sDes As String
        Public sVPC As String
        Public sDSC As String
        Public sHWDeliv As String
        Public sHWEndDate As String
        Public sHWService As String
        Public sHWServiceLevel As String
        Public sHWStartDate As String
        Public sHWStatus As String
        Public sLine As String
        Public sSN As String
        Public sSWDeliv As String
        Public sSWEndDate As String
        Public sSWService As String
        Public sSWServiceLevel As String
        Public sSWStartDate As String
        Public sSWStatus As String
    End Structure

    Private Const ADDPROP_NONE = &H0
    Private Const ADDPROP_KEY = &H8
    Private Const ADDPROP_Name = &H40
    ''' <summary>
    ''' Steps must run in this order. GetCommandLines sets the log path that every later
    ''' AddProcLine needs, and ReadConfigSettings must finish before SendToWIRE picks a client
    ''' set. Exit codes are 0 for a DDR written, 1 for a temp file unreadable or too short, 2
    ''' for a failed DDR, 3 for a missing file or a failed WIRE call, and 4 for no temp file
    ''' path or a failed WIRO call.
    ''' </summary>
    Sub Main()
        'go find what flags were passed
        Call GetCommandLines()

        Call SetProxy()
        Call ReadConfigSettings()
        If gsTempFile <> "" Then
            'confirm the file exists
            If File.Exists(gsTempFile) Then
                Call ReadTempFile()
                '' connect to WIRE/WIRO
                'account for Proxy settings
                Call SendToWIRE()
                ''GoTo WIRE/WRIO
                Call ProcessReturnedData()
                Call CreateDDR()
                ''create a DDR file 
            Else
                Call AddProcLine("...File doesn't exist: " & gsTempFile, 2)
                Environment.Exit(3)
            End If
        Else
            Call AddProcLine("Command line does not contain file path: " & gsCommandLine, 3)
            Environment.Exit(4)
        End If
    End Sub

#Region "Create Log File"
    '***************************************************************************************
    '
    ' This part has all the functions that are used to find the necessary directories for
    ' the log. You will have to change the process number and log name in accordance with 
    ' your design.
    '
    ' The following calls are in the WorkingCode.vb
    '   GetLogFilePath()
    '   AddIntroToLogFile(sVersion)
    '   AddProcLine(," USERINPUT. NOTIFICATION",1)
    '
    ' This is the design used for the logs in WARM 3.0 and higher
    '  Process 0 - Background Install / WIRECore
    '  Process 1 - WIREProc1/
    '  Process 2 - WIREProc2/
    '  Process 3 - WIREProc3/
    '  Process 4 - WIREProc4/
    '  Process 5 - WIREProc5/
    '


    Sub GetLogFilePath()
        Dim BaseKey As RegistryKey

        ' Get the SMS Local Path
        BaseKey = Microsoft.Win32.RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32)
        ' The 32-bit registry view is tried first. When the key is found there, its path gets the
        ' same write-access test as in the 64-bit branch.
        BaseKey = BaseKey.OpenSubKey("SOFTWARE\Microsoft\SMS\Client\Configuration\Client Properties")
        If Not BaseKey Is Nothing Then
            ' Only /PROC values "1" to "5" set a log path. Any other value leaves gsProcLog
            ' unset.
            Select Case gsCurrentProcess
                Case "1"
                    ' "Local SMS Path" is joined directly to "logs\", so the stored value must
                    ' end with a backslash.
                    gsProcLog = BaseKey.GetValue("Local SMS Path") & "logs\WIREProc1.log"
                    Call CheckForDirectoryAccess()
                    Exit Sub
                Case "2"
                    gsProcLog = BaseKey.GetValue("Local SMS Path") & "logs\WIREProc2.log"
                    Call CheckForDirectoryAccess()
                    Exit Sub
                Case "3"
                    gsProcLog = BaseKey.GetValue("Local SMS Path") & "logs\WIREProc3.log"
                    Call CheckForDirectoryAccess()
                    Exit Sub
                Case "4"
                    gsProcLog = BaseKey.GetValue("Local SMS Path") & "logs\WIREProc4.log"
                    Call CheckForDirectoryAccess()
                    Exit Sub
                Case "5"
                    gsProcLog = BaseKey.GetValue("Local SMS Path") & "logs\WIREProc5.log"
                    Call CheckForDirectoryAccess()
                    Exit Sub
            End Select
            Exit Sub
        End If
        BaseKey = Microsoft.Win32.RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64)
        BaseKey = BaseKey.OpenSubKey("SOFTWARE\Microsoft\SMS\Client\Configuration\Client Properties")

        If Not BaseKey Is Nothing Then
            Select Case gsCurrentProcess
                Case "1"
                    gsProcLog = BaseKey.GetValue("Local SMS Path") & "logs\WIREProc1.log"
                Case "2"
                    gsProcLog = BaseKey.GetValue("Local SMS Path") & "logs\WIREProc2.log"
                Case "3"
                    gsProcLog = BaseKey.GetValue("Local SMS Path") & "logs\WIREProc3.log"
                Case "4"
                    gsProcLog = BaseKey.GetValue("Local SMS Path") & "logs\WIREProc4.log"
                Case "5"
                    gsProcLog = BaseKey.GetValue("Local SMS Path") & "logs\WIREProc5.log"
            End Select
            ' Falls back to the temp folder when the log cannot be opened for writing.
            Call CheckForDirectoryAccess()
            BaseKey.Close()
            Exit Sub
        End If
        ' The SMS Registry key was not present go find a temp folder on the system
        Call FindTempDirectory()
    End Sub

    Sub AddIntroToLogFile()
        Call AddProcLine("::::::::::::::::::::::::::::::::::", 1)
        Call AddProcLine("WIRE Setup", 1)
        Call AddProcLine("Version: " & gsVersion, 1)
        Call AddProcLine("Ralrato Inc.", 1)
        Call AddProcLine(" ", 1)
        Call AddProcLine("Date: " & Date.Now, 1)
        Call AddProcLine(" ", 1)
        Call AddProcLine("Computer Name: " & My.Computer.Name, 1)
        Call AddProcLine("OS (Enviroment): " & Environment.Version.ToString, 1)
        Call AddProcLine("::::::::::::::::::::::::::::::::::", 1)
    End Sub

    Private Sub CheckForDirectoryAccess()

        Try
            ' OpenOrCreate leaves an existing log intact, or creates an empty one that
            ' AddProcLine then appends to.
            Dim testLog As FileStream = New FileStream(gsProcLog, FileMode.OpenOrCreate, FileAccess.Write)
            testLog.Close()
        Catch ex As Exception
            ' FindTempDirectory runs before logging, so these lines go to the temp log rather
            ' than the path that could not be written.
            Call FindTempDirectory()
            Call AddProcLine(" ", 1)
            Call AddProcLine("Current User does not have permissions to Local SMS Path.", 1)
        End Try
    End Sub
    Private Sub FindTempDirectory()
        'Go find users temp folder and give the log under that folder
        Dim sFileNamePath As String
        Dim i As Integer
        Dim sSearch As String = ""
        ' GetTempFileName also creates an empty file in the temp folder. Only that file's
        ' folder is used here.
        sFileNamePath = My.Computer.FileSystem.GetTempFileName
        Dim iLength As Integer = sFileNamePath.Length

        ' Walks back from the end to the last directory separator ("\" on Windows, "/" on
        ' Linux). For "C:\Temp\tmp1A.tmp" (17 characters) the loop stops with iLength = 7 and
        ' i = 10, and Remove(7, 10) leaves "C:\Temp". That is why the log name is appended with
        ' its own backslash.
        Do Until sSearch = Path.DirectorySeparatorChar Or iLength = 1
            iLength -= 1
            sSearch = sFileNamePath.Substring(iLength, 1)
            i += 1
        Loop
        Select Case gsCurrentProcess
            Case "1"
                gsProcLog = sFileNamePath.Remove(iLength, i) & "\WIREProc1.log"
            Case "2"
                gsProcLog = sFileNamePath.Remove(iLength, i) & "\WIREProc2.log"
            Case "3"
                gsProcLog = sFileNamePath.Remove(iLength, i) & "\WIREProc3.log"
            Case "4"
                gsProcLog = sFileNamePath.Remove(iLength, i) & "\WIREProc4.log"
            Case "5"
                gsProcLog = sFileNamePath.Remove(iLength, i) & "\WIREProc5.log"
        End Select
    End Sub

    Sub AddProcLine(ByVal Line As String, ByVal Type As Integer)

        ' Needs gsProcLog to be set first by GetLogFilePath or FindTempDirectory. Each call
        ' opens and closes the file, so no handle stays open between lines.
        Dim stream As FileStream = New FileStream(gsProcLog, FileMode.OpenOrCreate, FileAccess.Write)
        Dim sw As StreamWriter = New StreamWriter(stream)
        Dim sApplication As String
        Dim sThread As String
        Dim sFile As String
        Dim iLogSize As Integer
        ' The stream is opened without truncation, so seeking to the end makes every call
        ' append.
        sw.BaseStream.Seek(0, SeekOrigin.End)

        sApplication = My.Application.Info.AssemblyName
        sThread = Threading.Thread.CurrentThread.ToString()
        sFile = My.Application.Info.DirectoryPath
        ' Size limit in bytes for CheckLogfile. Once the log passes about 2 MB it is rolled
        ' over.
        iLogSize = 2000000

        ' Writes one line in the Configuration Manager log format. Each time part is padded to
        ' two digits, so hour 7 gives "07". Callers here pass Type 1 for progress, 2 for
        ' warnings and 3 for errors.
        sw.WriteLine("<![LOG[" & Line & "]LOG]!>" & _
            "<time=""" & Right("0" & Hour(Now), 2) & ":" & Right("0" & Minute(Now), 2) & ":" & Right("0" & Second(Now), 2) & ".000+240"" " & _
            "date=""" & LogDate(Today) & """ " & _
            "component=""" & sApplication & """ " & _
            "context="""" " & _
            "type=""" & Type & """ " & _
            "thread=""" & sThread & """ " & _
            "file=""" & sFile & """>")

        sw.Close()
        Call CheckLogfile(iLogSize)
    End Sub

    Private Sub CheckLogfile(ByVal logsize As Long)
        Dim fi As FileInfo
        Dim di As FileInfo
        Dim sfilePath As String = gsProcLog
        fi = New FileInfo(sfilePath)
        ' Checked after every write, so the live log exceeds the limit by at most one line
        ' before it is rolled.
        If fi.Length > logsize Then
            'create new file
            sfilePath = sfilePath.Remove(sfilePath.Length - 1) & "_"
            Dim newfi As FileInfo = New FileInfo(sfilePath)
            ' The old rolled file is deleted first because FileInfo.MoveTo fails when the
            ' target already exists. Delete does nothing if the file is missing.
            newfi.Delete()
            di = New FileInfo(gsProcLog)
            di.MoveTo(sfilePath)
        End If
    End Sub

    Private Function LogDate(ByVal sDate As String) As String
        ' Today is turned into a string for the call and parsed back with CDate under the same
        ' culture. Month and day are not zero-padded, so month 3 and day 7 give "3-7-"
        ' followed by the year.
        Dim sDay As String = Day(CDate(sDate))
        Dim sMonth As String = Month(CDate(sDate))
        Dim sYear As String = Year(CDate(sDate))
        LogDate = sMonth & "-" & sDay & "-" & sYear
    End Function
#End Region

#Region "Read Info from FileMaker Database"
    Sub GetCommandLines()
        'gather all of the line attributes passed to the script and set the expected global variables
        'Use ReadCommandLine to read if a switch was provided 
        'Use ReadInfofromCommandLine function to get the information entered after the switch in the line
        Try
            ' Command() holds only the arguments after the program name.
            gsCommandLine = Command().ToString
            If ReadCommandLine("/TEMPFILE") = True Then
                ' The name is passed without the slash and in upper case. See
                ' ReadInfofromCommandLine for the quoting the value needs.
                gsTempFile = ReadInfofromCommandLine("TEMPFILE")
            End If
            ' /PROC must be read before GetLogFilePath, which picks the log file from
            ' gsCurrentProcess.
            If ReadCommandLine("/PROC") = True Then
                gsCurrentProcess = ReadInfofromCommandLine("PROC")
            End If
            Call GetLogFilePath()
            Call AddIntroToLogFile()

            Call AddProcLine("Command Line: " & gsCommandLine, 1)
            Call AddProcLine("...Tempfile: " & gsTempFile, 1)
            Call AddProcLine("...Process: " & gsCurrentProcess, 1)
        Catch ex As Exception
            gsCurrentProcess = "1"
            ' Without a /PROC value no log path was set, so it is looked up again for process 1.
            Call GetLogFilePath()
            Call AddProcLine("Error: " & ex.Message, 3)
        End Try
    End Sub

    '************************************************************************************************
    Function ReadCommandLine(ByVal sStringToBeSearched As String)
        'Receives a value to be searched for i.e /XYZ  and returns if the value was found within the Command line
        'Used for reading flags
        Try
            ' Case-insensitive substring test, so a flag is also found when its text appears
            ' inside a value. The result is returned as an Object holding True or False.
            If gsCommandLine.ToUpper.Contains(sStringToBeSearched) Then
                ReadCommandLine = True
            Else
                ReadCommandLine = False
            End If
        Catch ex As Exception
            'If an exception occurs return an empty string
            ReadCommandLine = ""
        End Try

    End Function

    ''' <summary>
    ''' Expects each value in double quotes right after the switch name, as in
    ''' /TEMPFILE"C:\Data\in.txt". Any character between the name and the opening quote, such as
    ''' a colon or a space, becomes part of the collected name, so the match fails and "" is
    ''' returned. sSwitch must be passed in upper case and without the slash, because only the
    ''' collected name is upper-cased. A '/' inside the value being read is kept, so a Linux path
    ''' such as /TEMPFILE"/tmp/in.txt" reads whole. A value with no closing quote gives "".
    ''' </summary>
    Function ReadInfofromCommandLine(ByVal sSwitch As String)
        'Used to retrieve information that was passed to the script along on the command line
        'This information is passed along after the switch i.e. /FILEPATH:--(Information we are looking for)--
        Dim sProgramLine As String = ""
        Dim i As Integer
        Dim sCurrentLetter = ""
        Dim sCurrentWord As String = ""
        Dim bSwitchFound As Boolean = False
        Dim bInfoFound As Boolean = False

        ' Stays False only if an exception occurs during the scan. A normal scan returns the
        ' value or "".
        ReadInfofromCommandLine = False
        Try
            sProgramLine = Command()

            'Loop for the length of the program line that is passed in
            For i = 0 To sProgramLine.Length - 1
                'put the current character in the sCurent variable
                sCurrentLetter = sProgramLine.Substring(i, 1)
                'If this is the beginning of the Switch Flag and set the search to true (not inside the value being read)
                If sCurrentLetter = "/" And bInfoFound = False Then
                    bSwitchFound = True
                    sCurrentWord = ""
                ElseIf sCurrentLetter = """" And bSwitchFound = True Then

                    'mark the search as false as we are passed the switch and into the attributes, 
                    'then if this is the switch we are after set record the information that follows
                    If sSwitch = sCurrentWord.ToUpper Then
                        bSwitchFound = False
                        bInfoFound = True
                        sCurrentWord = ""
                    Else
                        bSwitchFound = False
                        sCurrentWord = ""
                    End If
                ElseIf sCurrentLetter = """" And bInfoFound = True Then
                    'This is the end of the Switch and progress no farther
                    ReadInfofromCommandLine = sCurrentWord
                    Exit Function
                ElseIf bSwitchFound = True Or bInfoFound = True Then
                    sCurrentWord = sCurrentWord & sCurrentLetter
                End If
            Next
            ReadInfofromCommandLine = ""
        Catch ex As Exception
            Call AddProcLine("Error Handler Triggered in ReadInfoFromCommandLine", 3)
        End Try
    End Function

    Function Decrypt(ByVal vstrStringToBeDecrypted As String, _
             ByVal vstrDecryptionKey As String) As String

        Dim bytDataToBeDecrypted() As Byte
        ' Must match the IV in EncryptString128Bit byte for byte.
        Dim bytIV() As Byte = {121, 241, 10, 1, 132, 74, 11, 39, 255, 91, 45, 78, 14, 211, 22, 62}
        Dim objRijndaelManaged As RijndaelManaged = New RijndaelManaged
        Dim strReturnString As String = String.Empty
        Dim bytKey() As Byte
        Dim bytDecryptedString() As Byte
        Dim intLength As Integer
        Dim intRemaining As Integer
        Dim objMemoryStream As MemoryStream
        ' This runs outside the Try, so a missing or non-Base64 value throws to the caller.
        ' SetProxy catches it and skips its proxy summary lines.
        bytDataToBeDecrypted = Convert.FromBase64String(vstrStringToBeDecrypted)
        intLength = Len(vstrDecryptionKey)
        ' The key is cut or padded with "X" to exactly 32 characters, giving 32 ASCII bytes,
        ' so "abc" becomes "abc" followed by 29 X's. This rule and the IV must stay identical
        ' to EncryptString128Bit, or stored values will not decrypt.
        If intLength >= 32 Then
            vstrDecryptionKey = Left(vstrDecryptionKey, 32)
        Else
            intLength = Len(vstrDecryptionKey)
            intRemaining = 32 - intLength
            vstrDecryptionKey = vstrDecryptionKey & StrDup(intRemaining, "X")
        End If
        ' Characters outside ASCII become "?" bytes, so two keys that differ only in such
        ' characters give the same key bytes.
        bytKey = System.Text.Encoding.ASCII.GetBytes(vstrDecryptionKey.ToCharArray)
        ' ReDim n gives n + 1 bytes, one more than the ciphertext length. Decrypted text is
        ' never longer than the ciphertext, so the leftover bytes stay zero and
        ' StripNullCharacters removes them.
        ReDim bytDecryptedString(bytDataToBeDecrypted.Length)

        objMemoryStream = New MemoryStream(bytDataToBeDecrypted)

        ' Decryption errors are swallowed. Whatever was read before the failure is returned,
        ' and at worst the result is an empty string.
        Try
            Dim objCryptoStream As CryptoStream = _
                New CryptoStream(objMemoryStream, _
                    objRijndaelManaged.CreateDecryptor(bytKey, _
                    bytIV), CryptoStreamMode.Read)

            objCryptoStream.Read(bytDecryptedString, 0, _
                    bytDecryptedString.Length)

            objCryptoStream.FlushFinalBlock()
            objMemoryStream.Close()
            objCryptoStream.Close()

        Catch
        End Try

        strReturnString = _
            System.Text.Encoding.ASCII.GetString(bytDecryptedString)

        Return StripNullCharacters(strReturnString)

    End Function
    '*****************************************************************************
    '*               Encrypt a string using RijndaelManaged
    '*****************************************************************************
    Function EncryptString128Bit(ByVal vstrTextToBeEncrypted As String, _
            ByVal vstrEncryptionKey As String) As String

        Dim bytValue() As Byte
        Dim bytKey() As Byte
        Dim bytEncoded() As Byte
        ' Must match the IV in Decrypt byte for byte.
        Dim bytIV() As Byte = {121, 241, 10, 1, 132, 74, 11, 39, 255, 91, 45, 78, 14, 211, 22, 62}
        Dim intLength As Integer
        Dim intRemaining As Integer
        Dim objMemoryStream As New MemoryStream
        Dim objCryptoStream As CryptoStream
        Dim objRijndaelManaged As RijndaelManaged

        ' Nulls are stripped before encrypting because Decrypt strips them from its output, so
        ' what Decrypt returns matches the text that was actually encrypted.
        vstrTextToBeEncrypted = StripNullCharacters(vstrTextToBeEncrypted)

        bytValue = System.Text.Encoding.ASCII.GetBytes _
                    (vstrTextToBeEncrypted.ToCharArray)

        intLength = Len(vstrEncryptionKey)

        'Making sure the key's length is 32 by 
        'Padding on the right space in the key with the capital letter X
        If intLength >= 32 Then
            vstrEncryptionKey = Left(vstrEncryptionKey, 32)
        Else
            intLength = Len(vstrEncryptionKey)
            intRemaining = 32 - intLength
            vstrEncryptionKey = vstrEncryptionKey & StrDup(intRemaining, "X")
        End If

        bytKey = System.Text.Encoding.ASCII.GetBytes _
                    (vstrEncryptionKey.ToCharArray)

        objRijndaelManaged = New RijndaelManaged

        'Write Encrypted Data to the MemoryStream using CryptoStream
        Try
            objCryptoStream = _
                New CryptoStream(objMemoryStream, _
                    objRijndaelManaged.CreateEncryptor(bytKey, _
                    bytIV), CryptoStreamMode.Write)

            objCryptoStream.Write(bytValue, 0, bytValue.Length)

            objCryptoStream.FlushFinalBlock()

            bytEncoded = objMemoryStream.ToArray

            objMemoryStream.Close()
            objCryptoStream.Close()

        Catch
        End Try

        'Return encrypted string
        Return Convert.ToBase64String(bytEncoded)

    End Function
    '*****************************************************************************
    '*         Strip Null Characters from a String
    '*****************************************************************************
    Function StripNullCharacters(ByVal vstrStringWithNulls As String) As String

        Dim intPosition As Integer
        Dim strStringNoNulls As String
        intPosition = 1
        strStringNoNulls = vstrStringWithNulls

        Do While intPosition > 0
            intPosition = InStr(intPosition, vstrStringWithNulls, vbNullChar)

            If intPosition > 0 Then
                strStringNoNulls = strStringNoNulls.Substring(0, intPosition - 1) & strStringNoNulls.Substring(intPosition)
            End If

            If intPosition > strStringNoNulls.Length Then
                Exit Do
            End If

        Loop

        Return strStringNoNulls

    End Function
    Sub SetProxy()
        'if there is a proxy server being used then we need to account for this
        'check config file for a proxy url

        Try
            ' Runs after GetCommandLines, so the log path is already set. A missing setting
            ' leaves its variable Nothing, which compares equal to "" below.
            Call ReadFromConfig("ProxyURL", gsProxyURL)
            Call ReadFromConfig("ProxyUser", gsProxyUsername)
            Call ReadFromConfig("ProxyPassword", gsProxyPassword)
            ' Must use the same key that was passed to EncryptString128Bit when the config
            ' value was produced. The password is only reported as present or absent and is
            ' never written to the log.
            gsProxyPassword = Decrypt(gsProxyPassword, ProxyPasswordKey)

            If gsProxyURL <> "" Then
                Call AddProcLine("Proxy information detected.", 1)
                Call AddProcLine("...ProxyUser: " & gsProxyUsername, 1)
                Call AddProcLine("...ProxyURL: " & gsProxyURL, 1)
                If gsProxyPassword <> "" Then
                    Call AddProcLine("...Proxy Password detected.", 1)
                Else
                    Call AddProcLine("...Proxy Password NOT detected", 1)
                End If
            Else
                Call AddProcLine("Proxy information was not detected.", 1)
            End If
        Catch ex As Exception
            Call AddProcLine("Error in SetProxy: " & ex.Message, 3)
        End Try
    End Sub
    Sub ReadFromConfig(ByVal sName, ByRef sValue)
        Try
            'This was changed to Try here since WARM 2.3 has misspelled attributes
            sValue = goConfig.AppSettings.Settings.Item(sName).Value  'Add any configuration items here to set variables
        Catch ex As Exception
            Call AddProcLine("Error Handler Triggered in ReadFromConfig: " & ex.Message, 3)
        End Try
    End Sub
    'Read the config file for the Warranty Web Service that is being pulled from
    Private Sub ReadConfigSettings()
        ' An unset String global is Nothing, which VB treats as equal to "", so the config is
        ' read on the first call.
        If gsWebService = "" Then
            Call AddProcLine("Retrieving WebService from config file", 1)
            Call ReadFromConfig("WebService", gsWebService)
            If gsWebService = "" Then
                ' The defaults are WebService "WIRO" and SecurityType "https". Comparisons
                ' elsewhere are case-sensitive: only "WIRE" picks WIRE and only "http" picks
                ' the plain clients. Like the send step, ProcessReturnedData takes any value
                ' other than "WIRE" as WIRO.
                gsWebService = "WIRO"
            End If
        End If
        If gsSecurity = "" Then
            'Read from the config file which security certification we connect to WIRE/WIRO
            Call AddProcLine("Retrieving Security connection from config file", 1)
            Call ReadFromConfig("SecurityType", gsSecurity)
            If gsSecurity = "" Then
                gsSecurity = "https"
            End If
        End If
        Call AddProcLine("...WebService: " & gsWebService, 1)
        Call AddProcLine("...Security: " & gsSecurity, 1)
    End Sub
#End Region

#Region "Read Temp File"
    Private Sub ReadTempFile()
        'open the temp file 
        'read the text lines
        Dim vData As New List(Of String)
        Call AddProcLine("Reading Temp File", 1)
        Try
            Using sr As New StreamReader(gsTempFile)
                Do
                    ' Loop Until tests after the body, so an empty file still adds one Nothing
                    ' entry and then fails the line count below.
                    vData.Add(sr.ReadLine)
                Loop Until sr.EndOfStream
            End Using
        Catch ex As Exception
            Call AddProcLine("...Error in ReadTempFile: " & ex.Message, 3)
        End Try

        'remove the temp file
        Call AddProcLine("Removing Temp File", 1)
        ' The file is deleted before its contents are checked, even when reading failed, so a
        ' failed run cannot be repeated with the same file.
        Try
            File.Delete(gsTempFile)
            Call AddProcLine("...Successfully deleted: " & gsTempFile, 1)
        Catch ex As Exception
            Call AddProcLine("...Error in deleting file: " & gsTempFile & ": " & ex.Message, 3)
        End Try

        'set the variables 
        Try
            ' The temp file must have at least 13 lines in this order, and any line after the
            ' thirteenth is ignored. If there are fewer lines, or the file could not be read,
            ' an index here throws and the program exits with code 1.
            goInput.sResourceID = vData(0)
            goInput.sCompany = vData(1)
            goInput.sLKey = vData(2)
            goInput.sBBSN = vData(3)
            goInput.sBIOSSN = vData(4)
            goInput.sESN = vData(5)
            goInput.sMan = vData(6)
            goInput.sModel = vData(7)
            goInput.sMSSysModel = vData(8)
            goInput.sSecondModel = vData(9)
            goInput.sBIOSDate = vData(10)
            goInput.sIMEI = vData(11)
            goInput.sDeviceType = vData(12)
            Call AddProcLine("...ResourceID: " & goInput.sResourceID, 1)
            Call AddProcLine("...Company: " & goInput.sCompany, 1)
            Call AddProcLine("...LK: " & goInput.sLKey, 1)
            Call AddProcLine("...BBSN " & goInput.sBBSN, 1)
            Call AddProcLine("...BIOSSN: " & goInput.sBIOSSN, 1)
            Call AddProcLine("...ESN: " & goInput.sESN, 1)
            Call AddProcLine("...Man: " & goInput.sMan, 1)
            Call AddProcLine("...Model: " & goInput.sModel, 1)
            Call AddProcLine("...MsSysModel: " & goInput.sMSSysModel, 1)
            Call AddProcLine("...2nd Model: " & goInput.sSecondModel, 1)
            Call AddProcLine("...BIOS Date: " & goInput.sBIOSDate, 1)
            Call AddProcLine("...IMEI: " & goInput.sIMEI, 1)
            Call AddProcLine("...DeviceType: " & goInput.sDeviceType, 1)
        Catch ex As Exception
            Call AddProcLine("...Error in ReadTempFile: " & ex.Message, 3)
            Call AddProcLine("Program ending as TempFile info is required.", 3)
            Environment.Exit(1)
        End Try
    End Sub
#End Region

#Region "Send Data to WIRE"
    Private Sub SendToWIRE()
        'Connect to WIRE / wIRO
        Call AddProcLine("Sending data to WIRE", 1)
        'Setting Security Protocall of PSC
        Call AddProcLine("Forcing Security Protocol TLS 1.2", 1)
        ' Assigning replaces the process-wide protocol set instead of adding to it, so every
        ' later request from this process offers only TLS 1.2. It must run before the first
        ' request.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        ' Without a site code no request is sent, but Main still runs ProcessReturnedData and
        ' CreateDDR on the output objects created at startup.
        If GetSiteCode() = True Then
            If gsWebService = "WIRE" Then
                Call GoToWIRE()
            Else
                Call GoToWIRO()
            End If
        End If

    End Sub
#Region "GetSiteCode"
    Private Function GetSiteCode() As Boolean
        Call AddProcLine("Reading Site Code from Registry", 1)
        Try
            ' OpenSubKey returns Nothing for a missing key, and the GetValue call then throws,
            ' which gives False. The key is opened for writing, so an account with only read
            ' access also gets False. A key that lacks the SiteCode value returns True with an
            ' empty site code.
            gsSiteCode = Registry.LocalMachine.OpenSubKey("Software\Ralrato\Warranty Information Reporting Enterprise\Settings", True).GetValue("SiteCode")
            Call AddProcLine("...SiteCode found: " & gsSiteCode, 1)
            Return True
        Catch ex As Exception
            Call AddProcLine("...SiteCode not found: ", 3)
            Return False
        End Try
    End Function
#End Region

    Private Sub GoToWIRE()
        'This information is the same between WIRE and WIRO.
        'go to the WS_WebService.asmx file and download the connected service reference
        Try
            'Decide whether to use a secure WS call or http call
            If gsSecurity = "http" Then
                Call AddProcLine("Sending Data to WIRE http", 1)

                goWIREInput.Company = goInput.sCompany
                goWIREInput.DeviceType = goInput.sDeviceType
                goWIREInput.LKey = goInput.sLKey
                goWIREInput.sBBSN = goInput.sBBSN
                goWIREInput.sBIOSDate = goInput.sBIOSDate
                goWIREInput.sBIOSSN = goInput.sBIOSSN
                goWIREInput.sESN = goInput.sESN
                goWIREInput.sIMEI = goInput.sIMEI
                goWIREInput.sManufacturer = goInput.sMan
                goWIREInput.sModel = goInput.sModel
                goWIREInput.sMSSysModel = goInput.sMSSysModel
                goWIREInput.sSecondModel = goInput.sSecondModel
                ' AddProxyInfo only has to run before GetWarrantyData. In GoToWIRO it runs
                ' before the input is filled, which has the same effect.
                Call AddProxyInfo()
                goWIREOutput = goWIREWeb.GetWarrantyData(goWIREInput)
                Call AddProcLine("...Data returned from WIRE", 1)
            Else

                Call AddProcLine("Sending Data to WIRE https", 1)
                goWIREInput_Secure.Company = goInput.sCompany
                goWIREInput_Secure.DeviceType = goInput.sDeviceType
                goWIREInput_Secure.LKey = goInput.sLKey
                goWIREInput_Secure.sBBSN = goInput.sBBSN
                goWIREInput_Secure.sBIOSDate = goInput.sBIOSDate
                goWIREInput_Secure.sBIOSSN = goInput.sBIOSSN
                goWIREInput_Secure.sESN = goInput.sESN
                goWIREInput_Secure.sIMEI = goInput.sIMEI
                goWIREInput_Secure.sManufacturer = goInput.sMan
                goWIREInput_Secure.sModel = goInput.sModel
                goWIREInput_Secure.sMSSysModel = goInput.sMSSysModel
                goWIREInput_Secure.sSecondModel = goInput.sSecondModel
                Call AddProxyInfo()
                goWIREOutput_Secure = goWIREWeb_Secure.GetWarrantyData(goWIREInput_Secure)
                Call AddProcLine("...Data returned from WIRE", 1)
            End If
        Catch ex As Exception
            Call AddProcLine("Error in GoToWIRE: " & ex.Message, 3)
            ' Shares exit code 3 with a missing temp file.
            Environment.Exit(3)
        End Try
    End Sub
    Private Sub GoToWIRO()
        'This information is the same between WIRE and WIR
        Try
            'Decide whether to use a secure WS call or http call
            If gsSecurity = "http" Then
                Call AddProcLine("Sending Data to WIRO http", 1)
                Call AddProxyInfo()
                goWIROInput.Company = goInput.sCompany
                goWIROInput.DeviceType = goInput.sDeviceType
                goWIROInput.LKey = goInput.sLKey
                goWIROInput.sBBSN = goInput.sBBSN
                goWIROInput.sBIOSDate = goInput.sBIOSDate
                goWIROInput.sBIOSSN = goInput.sBIOSSN
                goWIROInput.sESN = goInput.sESN
                goWIROInput.sIMEI = goInput.sIMEI
                goWIROInput.sManufacturer = goInput.sMan
                goWIROInput.sModel = goInput.sModel
                goWIROInput.sMSSysModel = goInput.sMSSysModel
                goWIROInput.sSecondModel = goInput.sSecondModel

                goWIROOutput = goWIROWeb.GetWarrantyData(goWIROInput)
                Call AddProcLine("...Data returned from WIRO", 1)
            Else
                Call AddProcLine("Sending Data to WIRO https", 1)
                Call AddProxyInfo()
                goWIROInput_Secure.Company = goInput.sCompany
                goWIROInput_Secure.DeviceType = goInput.sDeviceType
                goWIROInput_Secure.LKey = goInput.sLKey
                goWIROInput_Secure.sBBSN = goInput.sBBSN
                goWIROInput_Secure.sBIOSDate = goInput.sBIOSDate
                goWIROInput_Secure.sBIOSSN = goInput.sBIOSSN
                goWIROInput_Secure.sESN = goInput.sESN
                goWIROInput_Secure.sIMEI = goInput.sIMEI
                goWIROInput_Secure.sManufacturer = goInput.sMan
                goWIROInput_Secure.sModel = goInput.sModel
                goWIROInput_Secure.sMSSysModel = goInput.sMSSysModel
                goWIROInput_Secure.sSecondModel = goInput.sSecondModel

                goWIROOutput_Secure = goWIROWeb_Secure.GetWarrantyData(goWIROInput_Secure)
                Call AddProcLine("...Data returned from WIRO", 1)
            End If
        Catch ex As Exception
            Call AddProcLine("Error in GoToWIRO: " & ex.Message, 3)
            Environment.Exit(4)
        End Try
    End Sub
    ''' <summary>
    ''' Must branch on the same gsWebService and gsSecurity values as the send step, since only
    ''' the client set used there holds returned data. Results that are not strings are
    ''' converted to String by VB's implicit conversion on assignment.
    ''' </summary>
    Private Sub ProcessReturnedData()

        'Save data to what is used in command line to create DDR file
        Select Case gsWebService
            Case "WIRE"
                If gsSecurity = "http" Then
                    goOutput.sDes = goWIREOutput.sDescription
                    goOutput.sDSC = goWIREOutput.iDataSourceCheck
                    goOutput.sHWDeliv = goWIREOutput.sHWDeliverables
                    goOutput.sHWEndDate = goWIREOutput.sHWEndDate
                    goOutput.sHWService = goWIREOutput.sHWService
                    goOutput.sHWServiceLevel = goWIREOutput.sHWServiceLevel
                    goOutput.sHWStartDate = goWIREOutput.sHWStartDate
                    goOutput.sHWStatus = goWIREOutput.sHWStatus
                    goOutput.sLine = goWIREOutput.sLine
                    goOutput.sMan = goWIREOutput.sManufacturer
                    goOutput.sModel = goWIREOutput.sModel
                    goOutput.sSN = goWIREOutput.sSerialNumber
                    goOutput.sSWDeliv = goWIREOutput.sSWDeliverables
                    goOutput.sSWEndDate = goWIREOutput.sSWEndDate
                    goOutput.sSWService = goWIREOutput.sSWService
                    goOutput.sSWServiceLevel = goWIREOutput.sSWServiceLevel
                    goOutput.sSWStartDate = goWIREOutput.sSWStartDate
                    goOutput.sSWStatus = goWIREOutput.sSWStatus
                    goOutput.sVPC = goWIREOutput.bVPC
                Else
                    goOutput.sDes = goWIREOutput_Secure.sDescription
                    goOutput.sDSC = goWIREOutput_Secure.iDataSourceCheck
                    goOutput.sHWDeliv = goWIREOutput_Secure.sHWDeliverables
                    goOutput.sHWEndDate = goWIREOutput_Secure.sHWEndDate
                    goOutput.sHWService = goWIREOutput_Secure.sHWService
                    goOutput.sHWServiceLevel = goWIREOutput_Secure.sHWServiceLevel
                    goOutput.sHWStartDate = goWIREOutput_Secure.sHWStartDate
                    goOutput.sHWStatus = goWIREOutput_Secure.sHWStatus
                    goOutput.sLine = goWIREOutput_Secure.sLine
                    goOutput.sMan = goWIREOutput_Secure.sManufacturer
                    goOutput.sModel = goWIREOutput_Secure.sModel
                    goOutput.sSN = goWIREOutput_Secure.sSerialNumber
                    goOutput.sSWDeliv = goWIREOutput_Secure.sSWDeliverables
                    goOutput.sSWEndDate = goWIREOutput_Secure.sSWEndDate
                    goOutput.sSWService = goWIREOutput_Secure.sSWService
                    goOutput.sSWServiceLevel = goWIREOutput_Secure.sSWServiceLevel
                    goOutput.sSWStartDate = goWIREOutput_Secure.sSWStartDate
                    goOutput.sSWStatus = goWIREOutput_Secure.sSWStatus
                    goOutput.sVPC = goWIREOutput_Secure.bVPC
                End If
            Case Else
                If gsSecurity = "http" Then
                    goOutput.sDes = goWIROOutput.sDescription
                    goOutput.sDSC = goWIROOutput.iDataSourceCheck
                    goOutput.sHWDeliv = goWIROOutput.sHWDeliverables
                    goOutput.sHWEndDate = goWIROOutput.sHWEndDate
                    goOutput.sHWService = goWIROOutput.sHWService
                    goOutput.sHWServiceLevel = goWIROOutput.sHWServiceLevel
                    goOutput.sHWStartDate = goWIROOutput.sHWStartDate
                    goOutput.sHWStatus = goWIROOutput.sHWStatus
                    goOutput.sLine = goWIROOutput.sLine
                    goOutput.sMan = goWIROOutput.sManufacturer
                    goOutput.sModel = goWIROOutput.sModel
                    goOutput.sSN = goWIROOutput.sSerialNumber
                    goOutput.sSWDeliv = goWIROOutput.sSWDeliverables
                    goOutput.sSWEndDate = goWIROOutput.sSWEndDate
                    goOutput.sSWService = goWIROOutput.sSWService
                    goOutput.sSWServiceLevel = goWIROOutput.sSWServiceLevel
                    goOutput.sSWStartDate = goWIROOutput.sSWStartDate
                    goOutput.sSWStatus = goWIROOutput.sSWStatus
                    goOutput.sVPC = goWIROOutput.bVPC
                Else
                    goOutput.sDes = goWIROOutput_Secure.sDescription
                    goOutput.sDSC = goWIROOutput_Secure.iDataSourceCheck
                    goOutput.sHWDeliv = goWIROOutput_Secure.sHWDeliverables
                    goOutput.sHWEndDate = goWIROOutput_Secure.sHWEndDate
                    goOutput.sHWService = goWIROOutput_Secure.sHWService
                    goOutput.sHWServiceLevel = goWIROOutput_Secure.sHWServiceLevel
                    goOutput.sHWStartDate = goWIROOutput_Secure.sHWStartDate
                    goOutput.sHWStatus = goWIROOutput_Secure.sHWStatus
                    goOutput.sLine = goWIROOutput_Secure.sLine
                    goOutput.sMan = goWIROOutput_Secure.sManufacturer
                    goOutput.sModel = goWIROOutput_Secure.sModel
                    goOutput.sSN = goWIROOutput_Secure.sSerialNumber
                    goOutput.sSWDeliv = goWIROOutput_Secure.sSWDeliverables
                    goOutput.sSWEndDate = goWIROOutput_Secure.sSWEndDate
                    goOutput.sSWService = goWIROOutput_Secure.sSWService
                    goOutput.sSWServiceLevel = goWIROOutput_Secure.sSWServiceLevel
                    goOutput.sSWStartDate = goWIROOutput_Secure.sSWStartDate
                    goOutput.sSWStatus = goWIROOutput_Secure.sSWStatus
                    goOutput.sVPC = goWIROOutput_Secure.bVPC
                End If
        End Select
        ' Keeps the Manufacturer property non-empty in the DDR.
        If String.IsNullOrEmpty(goOutput.sMan) Then
            goOutput.sMan = "n/a"
        End If

    End Sub
    ''' <summary>
    ''' Credentials are set on the plain http clients goWIREWeb and goWIROWeb only; the secure
    ''' clients keep their defaults. With no proxy URL the service uses the current account's
    ''' credentials. With a proxy URL the credentials go on the proxy instead, which both the
    ''' plain and the secure client of the service use.
    ''' </summary>
    Private Sub AddProxyInfo()
        'Read the config file for proxy information
        'sets the proxy if it finds the settings
        Call AddProcLine("Adding in Proxy Info", 1)
        Dim ProxyObject As IWebProxy
        If gsWebService = "WIRE" Then
            If gsProxyURL = "" Then
                goWIREWeb.UseDefaultCredentials = True
                Exit Sub
            End If
            goWIREWeb.UseDefaultCredentials = False
            ProxyObject = New WebProxy(gsProxyURL)
            ProxyObject.Credentials = New NetworkCredential(gsProxyUsername, gsProxyPassword)
            goWIREWeb.Proxy = ProxyObject
            goWIREWeb_Secure.Proxy = ProxyObject
        Else
            If gsProxyURL = "" Then
                goWIROWeb.UseDefaultCredentials = True
                Exit Sub
            End If
            goWIROWeb.UseDefaultCredentials = False
            ProxyObject = New WebProxy(gsProxyURL)
            ProxyObject.Credentials = New NetworkCredential(gsProxyUsername, gsProxyPassword)
            goWIROWeb.Proxy = ProxyObject
            goWIROWeb_Secure.Proxy = ProxyObject
        End If

    End Sub
#End Region

#Region "Create DDR"

    ''' <summary>
    ''' GetDDRLocation returns "NF" when the settings key cannot be opened. In that case no DDR
    ''' is written and the program exits with code 2, as for a failed DDR.
    ''' </summary>
    Private Sub CreateDDR()
        Dim sDDMLocation As String
        sDDMLocation = GetDDRLocation()
        If sDDMLocation <> "NF" Then
            Dim ddrMessage As Microsoft.ConfigurationManagement.Messaging.Messages.Server.DiscoveryDataRecordFile = New Microsoft.ConfigurationManagement.Messaging.Messages.Server.DiscoveryDataRecordFile("Ralrato Warranty")
            Call AddProcLine("Creating DDR for: " & goInput.sResourceID, 1)
            Try
                ddrMessage.SiteCode = gsSiteCode
                ddrMessage.Architecture = "Ralrato Warranty"

                ' ResourceID is the only property flagged as both key and name, so it
                ' identifies which resource the warranty properties attach to.
                ddrMessage.AddStringProperty("ResourceID", Microsoft.ConfigurationManagement.Messaging.Messages.Server.DdmDiscoveryFlags.Key Or Microsoft.ConfigurationManagement.Messaging.Messages.Server.DdmDiscoveryFlags.Name, 400, goInput.sResourceID)
                ddrMessage.AddStringProperty("Manufacturer", Microsoft.ConfigurationManagement.Messaging.Messages.Server.DdmDiscoveryFlags.None, 100, goOutput.sMan)
                ddrMessage.AddStringProperty("Model", Microsoft.ConfigurationManagement.Messaging.Messages.Server.DdmDiscoveryFlags.None, 100, goOutput.sModel)
                ddrMessage.AddStringProperty("Description", Microsoft.ConfigurationManagement.Messaging.Messages.Server.DdmDiscoveryFlags.None, 200, goOutput.sDes)
                ddrMessage.AddStringProperty("VPC", Microsoft.ConfigurationManagement.Messaging.Messages.Server.DdmDiscoveryFlags.None, 10, goOutput.sVPC)
                ddrMessage.AddStringProperty("DataSourceCheck", Microsoft.ConfigurationManagement.Messaging.Messages.Server.DdmDiscoveryFlags.None, 10, goOutput.sDSC)
                ddrMessage.AddStringProperty("HWDeliverables", Microsoft.ConfigurationManagement.Messaging.Messages.Server.DdmDiscoveryFlags.None, 400, goOutput.sHWDeliv)
                ddrMessage.AddStringProperty("HWEndDate", Microsoft.ConfigurationManagement.Messaging.Messages.Server.DdmDiscoveryFlags.None, 50, goOutput.sHWEndDate)
                ddrMessage.AddStringProperty("HWService", Microsoft.ConfigurationManagement.Messaging.Messages.Server.DdmDiscoveryFlags.None, 200, goOutput.sHWService)
                ddrMessage.AddStringProperty("HWServiceLevel", Microsoft.ConfigurationManagement.Messaging.Messages.Server.DdmDiscoveryFlags.None, 400, goOutput.sHWServiceLevel)
                ddrMessage.AddStringProperty("HWStartDate", Microsoft.ConfigurationManagement.Messaging.Messages.Server.DdmDiscoveryFlags.None, 50, goOutput.sHWStartDate)
                ddrMessage.AddStringProperty("HWStatus", Microsoft.ConfigurationManagement.Messaging.Messages.Server.DdmDiscoveryFlags.None, 50, goOutput.sHWStatus)
                ddrMessage.AddStringProperty("Line", Microsoft.ConfigurationManagement.Messaging.Messages.Server.DdmDiscoveryFlags.None, 100, goOutput.sLine)
                ddrMessage.AddStringProperty("SerialNumber", Microsoft.ConfigurationManagement.Messaging.Messages.Server.DdmDiscoveryFlags.None, 100, goOutput.sSN)

                ' Retries once after 3 seconds. A second failure reaches the outer handler and
                ' exits with code 2.
                Try
                    ddrMessage.SerializeToFile(sDDMLocation)
                Catch ex As Exception
                    Call AddProcLine("...Can't serialize DDR - waiting for 3s", 2)
                    Threading.Thread.Sleep(3000)
                    ddrMessage.SerializeToFile(sDDMLocation)
                End Try
                Call AddProcLine("...DDR Serialized successfully", 1)
                'Set successful return code
                Environment.Exit(0)
            Catch ex As Exception
                Call AddProcLine("...Error in CreateDDR: " & ex.Message, 3)
                'Set un-Successful return code
                Environment.Exit(2)
            End Try
        Else
            Environment.Exit(2)
        End If

    End Sub
    ''' <summary>
    ''' Returns "NF" when the key is missing or cannot be opened for writing. A key without the
    ''' DDMBox value returns Nothing instead.
    ''' </summary>
    Private Function GetDDRLocation()
        Try
            Dim sReturnedValue As String = Registry.LocalMachine.OpenSubKey("Software\Ralrato\Warranty Information Reporting Enterprise\Settings", True).GetValue("DDMBox")
            Call AddProcLine("...DDM.box location: " & sReturnedValue, 1)
            Return sReturnedValue
        Catch ex As Exception
            Call AddProcLine("Error in getting the DDM.box location: " & ex.Message, 3)
            Return "NF"
        End Try
    End Function

#End Region

End Module
