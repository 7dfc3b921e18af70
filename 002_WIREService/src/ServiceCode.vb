Imports System.Data.SqlClient
Imports System.IO
Imports System.Diagnostics
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class ServiceCode
    Inherits System.ServiceProcess.ServiceBase

    Private msLogFileName As String
    Private msVersion As String = My.Application.Info.Version.ToString
    Private msCurrentUser As String
    ''' <summary>
    ''' mbSetup is never read.
    ''' </summary>
    Private mbSetup As Boolean = True
    Private msLK As String
    Private msCompany As String
    Private msSiteServer As String
    Private msSQLServer As String
    Private msSQLDB As String
    Private moProcess1 As Process
    Private moProcess2 As Process
    Private moProcess3 As Process
    Private moProcess4 As Process
    Private moProcess5 As Process
    ''' <summary>
    ''' These are the busy flags for the five helper slots. A flag is set when its process starts
    ''' and cleared only when that slot finds the queue empty or its next helper fails to start.
    ''' </summary>
    Private mbProcess1 As Boolean = False
    Private mbProcess2 As Boolean = False
    Private mbProcess3 As Boolean = False
    Private mbProcess4 As Boolean = False
    Private mbProcess5 As Boolean = False
    ''' <summary>
    ''' msFile1 to msFile5 hold the file each slot is currently processing, used to requeue it on
    ''' exit code 255.
    ''' </summary>
    Private msFile1 As String
    Private msFile2 As String
    Private msFile3 As String
    Private msFile4 As String
    Private msFile5 As String
    Private msLog1 As String
    Private msLog2 As String
    Private msLog3 As String
    Private msLog4 As String
    Private msLog5 As String
    Private msSQLConnectionString As String
    Private msTempFile As String
    Private msTempDIR As String
    Private msDIR As String
    ''' <summary>
    ''' This is the queue of data files still to send. Slots take from index 0, and retries and
    ''' leftover files are added at the end.
    ''' </summary>
    Private msListofItems As New List(Of String)
    ''' <summary>
    ''' The current pass is either "WIRE" (no warranty row) or "100" (DataSourceCheck0 above 99).
    ''' </summary>
    Private msCurrentType As String
    Private components As System.ComponentModel.IContainer

    Public Sub New()


        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Protected Overrides Sub OnStart(ByVal args() As String)
        ' The log path must be set before anything else runs, because every AddLine call writes to
        ' msLogFileName.
        GetLogFilePath()
        AddIntroToLogFile()
        ' NextCheck has to be written before the first timer fires, because TimerCallback parses
        ' it on every tick.
        AddInfoToReg()
        AddLine("WIRE Service has started", 1)
        ScheduleService()
    End Sub
    Protected Overrides Sub OnStop()
        AddLine("WIRE Service has been stopped", 1)
    End Sub
    Public Declare Function GetUserName Lib "advapi32.dll" Alias "GetUserNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
    Sub GetLogFilePath()
        '=================================================================================================================
        ' Purpose:      Get path from registry to place log file
        '=================================================================================================================
        '-----------------------------------------------------------------------------------------------------------------
        '- Check if reading 32bit registry on 64bit OS for Local SMS Path
        '-----------------------------------------------------------------------------------------------------------------
        Dim key As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32)
        ' The 32-bit registry view is read first, and the 64-bit view only when the key is missing
        ' there.
        key = key.OpenSubKey("SOFTWARE\Microsoft\SMS\Client\Configuration\Client Properties")

        If Not key Is Nothing Then
            ' Local SMS Path is joined directly to "logs\", so it must end in a backslash for the
            ' files to land in the logs folder.
            msLogFileName = key.GetValue("Local SMS Path") & "logs\WIREService.log"
            msLog1 = key.GetValue("Local SMS Path") & "logs\WIREService1.log" 'From Configuration Manager client
            msLog2 = key.GetValue("Local SMS Path") & "logs\WIREService2.log" 'From Configuration Manager client
            msLog3 = key.GetValue("Local SMS Path") & "logs\WIREService3.log" 'From Configuration Manager client
            msLog4 = key.GetValue("Local SMS Path") & "logs\WIREService4.log" 'From Configuration Manager client
            msLog5 = key.GetValue("Local SMS Path") & "logs\WIREService5.log" 'From Configuration Manager client
            CheckForDirectoryAccess()

        Else
            '-----------------------------------------------------------------------------------------------------------------
            '- Check if reading 64bit registry on 64bit OS for Local SMS Path
            '-----------------------------------------------------------------------------------------------------------------
            key = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64)
            key = key.OpenSubKey("SOFTWARE\Microsoft\SMS\Client\Configuration\Client Properties")

            If Not key Is Nothing Then
                msLogFileName = key.GetValue("Local SMS Path", "") & "logs\WIREService.log" 'From Configuration Manager client
                msLog1 = key.GetValue("Local SMS Path") & "logs\WIREService1.log" 'From Configuration Manager client
                msLog2 = key.GetValue("Local SMS Path") & "logs\WIREService2.log" 'From Configuration Manager client
                msLog3 = key.GetValue("Local SMS Path") & "logs\WIREService3.log" 'From Configuration Manager client
                msLog4 = key.GetValue("Local SMS Path") & "logs\WIREService4.log" 'From Configuration Manager client
                msLog5 = key.GetValue("Local SMS Path") & "logs\WIREService5.log" 'From Configuration Manager client

                ' Write access is tested in both branches. If the test fails, the logs move to the
                ' temp folder.
                CheckForDirectoryAccess()

                key.Close()
            Else
                ' With no Configuration Manager client key in either view, logging falls back to
                ' the temp folder.
                FindTempDirectory()
            End If  'If Not key Is Nothing Then

        End If  'If Not key Is Nothing Then

    End Sub
    Sub AddIntroToLogFile()
        '=================================================================================================================
        ' Purpose:  Adds information regarding version, user and date to log file
        ' 			Also adds an "End Header" string to make parsing simpler
        '  
        ' 			Parameters
        ' 			None
        '=================================================================================================================
        AddLine("::::::::::::::::::::::::::::::::::", 1)
        AddLine("WIRE Service", 1)
        AddLine("Version: " & msVersion, 1)
        AddLine("Ralrato Inc.", 1)
        GetCurrentUser()
        AddLine("User: " & msCurrentUser, 1)
        AddLine(" ", 1)
        AddLine("Date: " & Date.Now, 1)
        AddLine(" ", 1)
        AddLine("OS (Enviroment): " & Environment.Version.ToString, 1)
        AddLine("::::::::::::::::::::::::::::::::::", 1)
    End Sub
    Sub GetCurrentUser()
        '=================================================================================================================
        ' Purpose:  Gets the user name of the current user logged into the computer and assigns it
        ' 			to the module level variable "mscurrentuser".
        '  
        ' 			Parameters
        ' 			None
        '=================================================================================================================

        Try

            ' The buffer is pre-sized to 50 characters. GetUserNameA writes a NUL-terminated name
            ' into it.
            msCurrentUser = New String(" "c, 50)
            Dim lpSize As Integer = 50
            GetUserName(msCurrentUser, lpSize)
            ' If no NUL is present, IndexOf returns -1 and Substring throws. The handler then logs
            ' the error, and msCurrentUser keeps the padded buffer.
            msCurrentUser = msCurrentUser.Substring(0, msCurrentUser.IndexOf(vbNullChar))

        Catch ex As Exception
            AddLine("Error Handler Triggered in GetCurrentUser", 3)
        End Try
    End Sub
    Private Sub CheckForDirectoryAccess()
        '=================================================================================================================
        ' Purpose:      Tries to open a log file to write to. Will trigger error handler if not permissions are present
        ' 			to write to the log file.
        '  
        ' 			Parameters
        '           None
        '=================================================================================================================
        Try
            Dim fs As New FileStream(msLogFileName, FileMode.OpenOrCreate, FileAccess.Write)
            fs.Close()
        Catch ex As Exception
            FindTempDirectory()
            AddLine(" ", 1)
            AddLine("Current User does not have permissions to Local SMS Path.", 1)
        End Try
    End Sub
    Private Sub FindTempDirectory()
        '=================================================================================================================
        ' Purpose:      If there are not permissions to write to the "Local SMS path"
        '''''''''''''''tries to write to the Temp folder.
        ' 			
        '  
        ' 			Parameters
        '           None
        '=================================================================================================================

        Dim sTempFileName As String
        Dim sTempLetter As String = ""
        Dim iCount, iMove As Integer

        sTempFileName = My.Computer.FileSystem.GetTempFileName

        iCount = sTempFileName.Length

        ' The loop walks back from the end until it reaches the last directory separator ("\"
        ' on Windows, "/" on Linux), or index 1 if there is none. iCount ends on that separator
        ' and iMove counts it plus everything after it. For "C:\Temp\tmp1A.tmp" (length 17)
        ' this gives iCount 7 and iMove 10, so Remove leaves "C:\Temp".
        While Not (sTempLetter = Path.DirectorySeparatorChar Or iCount = 1)
            iCount = iCount - 1
            sTempLetter = sTempFileName.Substring(iCount, 1)
            iMove = iMove + 1
        End While

        ' The folder returned by Remove has no trailing backslash, which is why each file name
        ' here starts with one.
        msLogFileName = sTempFileName.Remove(iCount, iMove) & "\WIREService.log"
        msLog1 = sTempFileName.Remove(iCount, iMove) & "\WIREService1.log" 'From TEMP
        msLog2 = sTempFileName.Remove(iCount, iMove) & "\WIREService2.log" 'From TEMP
        msLog3 = sTempFileName.Remove(iCount, iMove) & "\WIREService3.log" 'From TEMP
        msLog4 = sTempFileName.Remove(iCount, iMove) & "\WIREService4.log" 'From TEMP
        msLog5 = sTempFileName.Remove(iCount, iMove) & "\WIREService5.log" 'From TEMP

    End Sub
    ' The exit handlers, the timer and the service's stop log from different threads: one writes
    ' at a time, since a second open of the same log would throw.
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.Synchronized)>
    Sub AddLine(ByVal Line As String, ByVal Type As Integer)
        '=================================================================================================================
        ' Purpose:      Adds a line to the log file for errors, warnings or information
        ' 			Also checks the size of the log file prior to writing.
        '  
        ' 			Parameters
        '           Line     - Text info to be added
        '           Type     - 1 = Information | 2 = Warning | 3 = Erro
        '=================================================================================================================
        Dim fs As FileStream = New FileStream(msLogFileName, FileMode.OpenOrCreate, FileAccess.Write)
        Dim sw As StreamWriter = New StreamWriter(fs)
        ' FileMode.OpenOrCreate opens the file at offset 0. Seeking to the end is what makes each
        ' write append instead of overwriting earlier lines.
        sw.BaseStream.Seek(0, SeekOrigin.End)
        Dim sComponent As String = My.Application.Info.AssemblyName
        Dim sThread As String = "0"
        Dim sFilePath As String = My.Application.Info.DirectoryPath
        Dim lLogSize As Long = 2000000
        'Keep the size under 2MB
        sw.WriteLine("<![LOG[" & Line & "]LOG]!><time=""" & Right("0" & Hour(Now), 2) & ":" & Right("0" & Minute(Now), 2) & _
                       ":" & Right("0" & Second(Now), 2) & _
                       ".000+240"" date=""" & LogDate(Today) & _
                       """ component=""" & sComponent & _
                       """ context=""" & "" & _
                       """ type=""" & Type & _
                       """ thread=""" & sThread & _
                       """ file=""" & sFilePath & """>")
        sw.Close()
        ' The size is checked after writing. The file can therefore go past 2,000,000 bytes by one
        ' line before it is rotated.
        CheckLogfile(lLogSize)

    End Sub
    Private Sub CheckLogfile(ByVal logsize As Long, Optional ByVal sLogFile As String = Nothing)
        '=================================================================================================================
        ' Purpose:      Controls the size of the log file.
        ' 			Gathers the file information of the log file and compares it to the max allowable size. If the size
        ' 			has been exceeded, the files is renamed and a fresh log file created.
        '  
        ' 			Parameters
        '           logsize     - Maximum size (measured in bytes) of log file.
        '           sLogFile    - The log file, the service's own log when not given.
        '=================================================================================================================
        If sLogFile Is Nothing Then sLogFile = msLogFileName
        Dim sBackupLogFile As String = sLogFile
        Dim fLog As FileInfo = New FileInfo(sLogFile)
        If fLog.Length > logsize Then
            ' The backup name replaces the last character with "_", so WIREService.log becomes
            ' WIREService.lo_. Only one backup is kept.
            sBackupLogFile = sBackupLogFile.Remove(sBackupLogFile.Length - 1) & "_"
            Dim fbackup As New FileInfo(sBackupLogFile)
            ' The old backup is deleted first because FileInfo.MoveTo fails when the destination
            ' already exists.
            fbackup.Delete()

            'Rename original file
            Dim f As New FileInfo(sLogFile)
            f.MoveTo(sBackupLogFile)
        End If


    End Sub
    Private Function LogDate(ByVal sDate As String) As String
        '=================================================================================================================
        ' Purpose:      Returns the date in the format MM-DD-YYYY for use in log files.
        ' 			Parameters
        '           sDate     - Date
        ' Returns the date in the format MM-DD-YYYY
        '=================================================================================================================
        Dim Days, Months, Years As String
        ' Month and day are not zero-padded, so the output is month-day-year with one or two
        ' digits for month and day.
        Days = Microsoft.VisualBasic.Day(CDate(sDate))
        Months = Microsoft.VisualBasic.Month(CDate(sDate))
        Years = Microsoft.VisualBasic.Year(CDate(sDate))
        Return Months & "-" & Days & "-" & Years
    End Function
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.Synchronized)>
    Sub AddProcLine(ByVal Line As String, ByVal Type As Integer, ByVal sProcess As String)
        '=================================================================================================================
        ' Purpose:      Adds a line to the log file for errors, warnings or information
        ' 			Also checks the size of the log file.
        '  
        ' 			Parameters
        ' 			Line     - Text info to be added
        '           Type     - 1 = Information | 2 = Warning | 3 = Error
        '=================================================================================================================
        Dim fs As FileStream

        Select Case sProcess
            Case "1"
                fs = New FileStream(msLog1, FileMode.OpenOrCreate, FileAccess.Write)
            Case "2"
                fs = New FileStream(msLog2, FileMode.OpenOrCreate, FileAccess.Write)
            Case "3"
                fs = New FileStream(msLog3, FileMode.OpenOrCreate, FileAccess.Write)
            Case "4"
                fs = New FileStream(msLog4, FileMode.OpenOrCreate, FileAccess.Write)
            Case "5"
                fs = New FileStream(msLog5, FileMode.OpenOrCreate, FileAccess.Write)
        End Select

        Dim sw As StreamWriter = New StreamWriter(fs)
        sw.BaseStream.Seek(0, SeekOrigin.End)
        Dim sComponent As String = My.Application.Info.AssemblyName
        Dim sThread As String = System.Threading.Thread.CurrentThread.ToString()
        Dim sFilePath As String = My.Application.Info.DirectoryPath
        Dim lLogSize As Long = 2000000

        'Keep the size under 2MB
        sw.WriteLine("<![LOG[" & Line & "]LOG]!><time=""" & Right("0" & Hour(Now), 2) & ":" & Right("0" & Minute(Now), 2) & _
                       ":" & Right("0" & Second(Now), 2) & _
                       ".000+240"" date=""" & LogDate(Today) & _
                       """ component=""" & sComponent & _
                       """ context=""" & "" & _
                       """ type=""" & Type & _
                       """ thread=""" & sThread & _
                       """ file=""" & sFilePath & """>")
        sw.Close()
        CheckLogfile(lLogSize, fs.Name)

    End Sub
  Public Sub ScheduleService()
        '=================================================================================================================
        ' Purpose:      Sets the interval for the timer
        ' 			
        ' 		Parameters
        ' 			None
        '=================================================================================================================

        Dim oTimer As System.Timers.Timer
    Dim iInterval As Double = TimeSpan.FromMinutes(5).TotalMilliseconds


    Try
      ' Each call creates a new one-shot timer. With AutoReset False, it fires once 300,000 ms (5
      ' minutes) later, and the callback decides whether to arm another.
      oTimer = New System.Timers.Timer(iInterval)
      AddHandler oTimer.Elapsed, AddressOf TimerCallback
      AddLine("Timer Set", 1)
      oTimer.AutoReset = False
      oTimer.Enabled = True


    Catch ex As Exception
      AddLine("Error in ScheduleService: " & ex.Message, 3)
    End Try

  End Sub
  Private Sub TimerCallback()
        '=================================================================================================================
        ' Purpose:      When the timer expires, checks to see if the LK is valid.
        ' 			
        ' 		Parameters
        ' 			None
        '=================================================================================================================
        Dim sNextCheck As String = ""

        AddLine(":::::::::::::::::::::::::::::", 1)
        AddLine("Timer expired", 1)

        Try
      ' NextCheck is stored as text and parsed with CDate, so it is read with the current
      ' culture's date format. If the key is missing or the text is no date, the exception is caught
      ' and logged here, and another timer is armed.
      ' Keys are closed after use: Mono on Linux keeps an open key's values in memory and would not
      ' see what setup or an administrator writes while the service runs.
      Dim oKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Ralrato\Warranty Information Reporting Enterprise\Service", True)
      sNextCheck = oKey.GetValue("NextCheck")
      oKey.Close()

      ' Until NextCheck passes, each callback only arms another 5-minute one-shot timer.
      If Date.Now > CDate(sNextCheck) Then
                CheckForWarranty()
      Else
                ScheduleService()
            End If
    Catch ex As Exception
      AddLine("Error in TimerCallback: " & ex.Message, 3)
      ' The service goes on polling: the next tick reads NextCheck again.
      ScheduleService()
    End Try


  End Sub
  Private Sub AddInfoToReg()
        '=================================================================================================================
        ' Purpose:      Check to see if version number is part of the registry. If not, enter the information
        '
        ' 		Parameters
        ' 			None
        '=================================================================================================================

        Dim oRandom As New Random

        Try

            AddLine("AddInfoToRegKey", 1)

            Dim masterKey As RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software", True)
            masterKey.CreateSubKey("Ralrato\Warranty Information Reporting Enterprise\Service").Close()
            masterKey.Close()

            Dim oKey As RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Ralrato\Warranty Information Reporting Enterprise\Service", True)
            oKey.SetValue("Version", msVersion)

            'Set random time between 23:00 and 5:00 the next day
            Dim mdlastRunTime As New DateTime(Now.Year, Now.Month, Now.Day, 23, 0, 0)
            Dim mdFirstRunTime As New DateTime(Now.AddDays(1).Year, Now.AddDays(1).Month, Now.AddDays(1).Day, 5, 0, 0)
            Dim ts As TimeSpan = mdFirstRunTime - mdlastRunTime
            ' The window runs from 23:00 today to 05:00 tomorrow, which is 360 minutes.
            ' Random.Next excludes its upper bound, so the offset is 0 to 359 minutes and the
            ' start falls between 23:00 and 04:59. For example, an offset of 137 gives 01:17 the
            ' next morning.
            Dim rndTs As New TimeSpan(0, oRandom.Next(0, CInt(ts.TotalMinutes)), 0)
            Dim mdNextRunTime As DateTime = mdlastRunTime + rndTs

            ' This value is written on every service start, so a restart always picks a fresh
            ' night-time slot and overwrites any pending NextCheck. The random window is chosen
            ' only here; ResetNextCheck later moves the check 24 hours past the moment processing
            ' ends.
            oKey.SetValue("NextCheck", mdNextRunTime.ToString)
            oKey.Close()
        Catch ex As Exception
            AddLine("Error in AddInfoToReg: " & ex.Message, 3)
        End Try


    End Sub
    Private Sub ResetNextCheck()
        '=================================================================================================================
        ' Purpose:      Updates the NextCheck value in the registry for additional processing 24 later
        '
        ' 	Parameters
        ' 	None
        '=================================================================================================================
        Dim oKey As RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Ralrato\Warranty Information Reporting Enterprise\Service", True)
        ' RegistryKey.SetValue stores a Date as its ToString text. TimerCallback reads it back
        ' with CDate.
        oKey.SetValue("NextCheck", Now.AddHours(24))
        oKey.Close()

    End Sub
    Private Function ReadFromRegistry(ByVal sTitle As String, ByVal bSettings As Boolean) As String
        '=================================================================================================================
        ' Purpose:      Reads a single value from the local registry and returns it
        ' 			
        ' 		Parameters
        ' 			bSettings   - Boolean Variable if registry value is a part of the "Settings" sub key
        ' 			sTitle      - Sting for the registry value, not including the " (current user)" portion
        ' 		Returns:        - Result of the registry value as a string
        '=================================================================================================================
        Dim sResults As String

        Try
            Dim oKey As RegistryKey
            If bSettings = True Then
                oKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Ralrato\Warranty Information Reporting Enterprise\Settings", True)
            Else
                oKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Ralrato\Warranty Information Reporting Enterprise", True)
            End If

            ' A missing value returns Nothing. A missing key makes OpenSubKey return Nothing,
            ' which throws and yields "Not Found".
            sResults = oKey.GetValue(sTitle)
            oKey.Close()
        Catch ex As Exception
            sResults = "Not Found"
        End Try


        Return sResults
    End Function
    Private Function ReadCollectionsFromReg() As String
        '=================================================================================================================
        ' Purpose:      Reads the values stored in the registry under settings>collections. These are used to build
        '               the SQL query. Returns a list of all collections.
        ' 			
        ' 	Parameters
        ' 		None
        ' 	Returns:  List of all collections,  formatted as a string:
        '               '1111', '22222', '33333', 444444'
        '=================================================================================================================
        Dim sResults As String = ""

        Try

            Dim cCollections() As String
            Dim sCollections As String

            Dim oKey As RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Ralrato\Warranty Information Reporting Enterprise\Settings", True)
            cCollections = CType(oKey.GetValue("Collections"), String())
            oKey.Close()
            ' Collections is a multi-string value. Each ID is wrapped in single quotes, with any
            ' embedded quote doubled, so it stays a literal inside the IN list. For example,
            ' {"ABC00012","ABC00013"} becomes 'ABC00012','ABC00013'.
            sCollections = String.Join("','", cCollections.Select(Function(sCollection) sCollection.Replace("'", "''")))
            sCollections = "'" & sCollections & "'"
            AddLine("Collections Selected: " & sCollections, 1)

            sResults = sCollections

        Catch ex As Exception
            AddLine("Error in ReadCollectionsFromReg: " & ex.Message, 3)
            ' "Fail" is the sentinel GetSQLQuery checks for. A missing key or value ends up here
            ' through the exception handler.
            sResults = "Fail"
        End Try


        Return sResults
    End Function
    Private Sub CheckForWarranty()
        '=================================================================================================================
        ' Purpose:      Calls the Repository to find the warranty
        '
        ' 	Parameters
        ' 	None
        '=================================================================================================================
        AddLine("Starting Warranty Service collection", 1)
        PopulateVariables()
        'First, check for information from WIRE entries
        msCurrentType = "WIRE"
        If ValidLK() = True Then
            QuerySQLForNewInfo()
        Else
            AddLine("LK is invalid. Warranties will not be processed", 3)
            ResetNextCheck()
            ScheduleService()
        End If

    End Sub
    Private Sub PopulateVariables()
        '=================================================================================================================
        ' Purpose:      Fills all the Module Level variables
        '
        ' 	Parameters
        ' 	None
        '=================================================================================================================

        msSQLConnectionString = ReadFromRegistry("SQLConnection", True)
        Try
            Dim oConnBuilder As New SqlConnectionStringBuilder(msSQLConnectionString)
            ' Only the builder's copy is masked for the log. msSQLConnectionString keeps the real
            ' password.
            If oConnBuilder.Password <> "" Then oConnBuilder.Password = "*****"
            AddLine("...SQL Connection String: " & oConnBuilder.ConnectionString, 1)
        Catch ex As Exception
            AddLine("...SQL Connection String could not be parsed", 1)
        End Try

        ' If Path is missing, ReadFromRegistry returns "Not Found", and both folders are built
        ' from that text.
        msDIR = ReadFromRegistry("Path", True) & "\WIRE\bin\"
        msTempDIR = ReadFromRegistry("Path", True) & "\WIRE\Processing\"
        AddLine("...TempDIR: " & msTempDIR, 1)

        msCompany = ReadFromRegistry("CompanyName", False)
        AddLine("...Company: " & msCompany, 1)

        msLK = ReadFromRegistry("LicenseKey", False)
        ' The key is shown in the log only when it is empty or missing. Otherwise it is replaced
        ' with "(hidden)".
        AddLine("...LK: " & If(String.IsNullOrEmpty(msLK) OrElse msLK = "Not Found", msLK, "(hidden)"), 1)

    End Sub
    Private Function ValidLK() As Boolean
        '=================================================================================================================
        ' Purpose:      Checks the LK with Repository
        '
        ' 	Parameters
        ' 	None
        '=================================================================================================================

        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

        Dim sResults As String

        Try
            Dim oIESWebService As New ES_Info.BasicHttpsBinding_IESInfo
            Dim oCompanyInput As New ES_Info.CompanyInput

            ' Timeout is in milliseconds, so 10,000,000 is about 2.8 hours.
            oIESWebService.Timeout = 10000000
            oCompanyInput.LK = msLK
            oCompanyInput.CompanyName = msCompany
            oCompanyInput.Product = "WIRE"
            sResults = oIESWebService.ValidLK(oCompanyInput)

            AddLine("LK Check returned: " & sResults, 1)
            ' Only the exact reply "Valid" counts. Any other text, or any exception, is treated as
            ' invalid.
            If sResults = "Valid" Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            AddLine("Error in CheckLK: " & ex.Message, 3)
            Return False
        End Try

    End Function
  Private Function GetSQLQuery() As String
    '=================================================================================================================
    ' Purpose:      Returns the string that contains the SQL query based on the fields selected by the user
    '               and the collections selected by the user.
    '  
    '      Parameters
    '      None
    '      Returns
    '      String of the SQL query
    '=================================================================================================================

    Dim sSQLQuery As String = ""
    Dim sCollections As String

    sCollections = ReadCollectionsFromReg()

    ' The column aliases below must match the names QuerySQLForNewInfo reads. Any msCurrentType
    ' other than "WIRE" or "100" leaves the query empty.
    If sCollections <> "Fail" Then
      Select Case msCurrentType
        Case "WIRE"
          AddLine("Querying for computers without warranty", 1)
          ' Distinct collapses the repeated rows that the collection-membership join produces when
          ' a computer belongs to more than one chosen collection.
          sSQLQuery = sSQLQuery & "Select Distinct "
          sSQLQuery = sSQLQuery & "R.ResourceID as 'ResourceID', "
          sSQLQuery = sSQLQuery & "R.Netbios_Name0 as 'ComputerName', "
          sSQLQuery = sSQLQuery & "CS.Model0 as 'CS Model', "
          sSQLQuery = sSQLQuery & "CS.Manufacturer0 as 'CS Manufacturer', "
          sSQLQuery = sSQLQuery & "CSP.IdentifyingNumber0 as 'SN', "
          sSQLQuery = sSQLQuery & "WIRE7.SerialNumber0 as 'BBSN', "
          sSQLQuery = sSQLQuery & "Se.SerialNumber0 as 'ESN', "
          sSQLQuery = sSQLQuery & "BIOS.SerialNumber0 as 'BIOSSN', "
          sSQLQuery = sSQLQuery & "Case R.Client_Type0"
          sSQLQuery = sSQLQuery & " When 1 then 'Computer' "
          sSQLQuery = sSQLQuery & " Else 'Unknown' "
          sSQLQuery = sSQLQuery & "End As 'DeviceType', "
          sSQLQuery = sSQLQuery & "'IMEI' as 'IMEI', "
          sSQLQuery = sSQLQuery & "WIRE7.SKU0 as 'MSSYSModel', "
          sSQLQuery = sSQLQuery & "CSP.Name0 as 'SecondModel', "
          sSQLQuery = sSQLQuery & "BIOS.ReleaseDate0 as 'BIOSDate' "
          sSQLQuery = sSQLQuery & "from "
          sSQLQuery = sSQLQuery & " dbo.v_R_System_Valid R "
          sSQLQuery = sSQLQuery & "Left outer join dbo.v_GS_COMPUTER_SYSTEM CS on R.ResourceID = CS.ResourceID "
          sSQLQuery = sSQLQuery & "Left outer join dbo.v_GS_COMPUTER_SYSTEM_PRODUCT CSP on R.ResourceID = CSP.ResourceID "
          sSQLQuery = sSQLQuery & "Left outer join dbo.v_GS_SYSTEM_ENCLOSURE SE on R.ResourceID = SE.ResourceID "
          sSQLQuery = sSQLQuery & "Left outer join dbo.v_GS_PC_BIOS BIOS on R.ResourceID = BIOS.ResourceID "
          sSQLQuery = sSQLQuery & "Left outer join dbo.v_GS_Ralrato_WIRE70 WIRE7 on R.ResourceID = WIRE7.ResourceID "
          sSQLQuery = sSQLQuery & "join dbo.v_FullCollectionMembership FCM on R.ResourceID = FCM.ResourceID and FCM.CollectionID in (" & sCollections & ") "
          sSQLQuery = sSQLQuery & "Where "
          ' This pass selects only computers that have no row at all in the warranty view.
          sSQLQuery = sSQLQuery & "R.ResourceID Not in (Select ResourceID0 from v_R_Ralrato_Warranty WIRE)"

        Case "100"
          AddLine("Querying for computers with DSC greater than 99", 1)
          sSQLQuery = sSQLQuery & "Select Distinct "
          sSQLQuery = sSQLQuery & "R.ResourceID as 'ResourceID', "
          sSQLQuery = sSQLQuery & "R.Netbios_Name0 as 'ComputerName', "
          sSQLQuery = sSQLQuery & "CS.Model0 as 'CS Model', "
          sSQLQuery = sSQLQuery & "CS.Manufacturer0 as 'CS Manufacturer', "
          sSQLQuery = sSQLQuery & "CSP.IdentifyingNumber0 as 'SN', "
          sSQLQuery = sSQLQuery & "WIRE7.SerialNumber0 as 'BBSN', "
          sSQLQuery = sSQLQuery & "Se.SerialNumber0 as 'ESN', "
          sSQLQuery = sSQLQuery & "BIOS.SerialNumber0 as 'BIOSSN', "
          sSQLQuery = sSQLQuery & "Case R.Client_Type0"
          sSQLQuery = sSQLQuery & " When 1 then 'Computer' "
          sSQLQuery = sSQLQuery & " Else 'Unknown' "
          sSQLQuery = sSQLQuery & "End As 'DeviceType', "
          sSQLQuery = sSQLQuery & "'IMEI' as 'IMEI', "
          sSQLQuery = sSQLQuery & "WIRE7.SKU0 as 'MSSYSModel', "
          sSQLQuery = sSQLQuery & "CSP.Name0 as 'SecondModel', "
          sSQLQuery = sSQLQuery & "BIOS.ReleaseDate0 as 'BIOSDate' "
          sSQLQuery = sSQLQuery & "from "
          sSQLQuery = sSQLQuery & " dbo.v_R_System_Valid R "
          sSQLQuery = sSQLQuery & "Left outer join dbo.v_GS_COMPUTER_SYSTEM CS on R.ResourceID = CS.ResourceID "
          sSQLQuery = sSQLQuery & "Left outer join dbo.v_GS_COMPUTER_SYSTEM_PRODUCT CSP on R.ResourceID = CSP.ResourceID "
          sSQLQuery = sSQLQuery & "Left outer join dbo.v_GS_SYSTEM_ENCLOSURE SE on R.ResourceID = SE.ResourceID "
          sSQLQuery = sSQLQuery & "Left outer join dbo.v_GS_PC_BIOS BIOS on R.ResourceID = BIOS.ResourceID "
          sSQLQuery = sSQLQuery & "Left outer join dbo.v_GS_Ralrato_WIRE70 WIRE7 on R.ResourceID = WIRE7.ResourceID "
          ' This is an inner join, so this pass covers only computers that already have a warranty
          ' row.
          sSQLQuery = sSQLQuery & "join v_R_Ralrato_Warranty WIRE on R.ResourceID = WIRE.ResourceID "
          sSQLQuery = sSQLQuery & "join dbo.v_FullCollectionMembership FCM on R.ResourceID = FCM.ResourceID and FCM.CollectionID in (" & sCollections & ") "
          sSQLQuery = sSQLQuery & "Where "
          sSQLQuery = sSQLQuery & "WIRE.DataSourceCheck0 > 99"
      End Select

    Else
      AddLine("Error retrieving Collections from the registry. Will not continue ", 3)
      ' "False" is the sentinel string QuerySQLForNewInfo checks for before connecting.
      Return "False"
    End If
    Return sSQLQuery

  End Function
  Private Sub QuerySQLForNewInfo()
    '=================================================================================================================
    ' Purpose:      Checks if new information is in the database
    'Returns:
    '  
    '   Parameters
    '      None
    '=================================================================================================================

    Dim sQuery As String = ""
    Dim swCom As StreamWriter = Nothing

    'Get the query
    sQuery = GetSQLQuery()
    ' When the collections could not be read, the run counts as finished. NextCheck moves 24 hours
    ' ahead and polling resumes.
    If sQuery = "False" Then
      ResetNextCheck()
      ScheduleService()
      AddLine("Processing COMPLETE. Resetting timer", 1)
      Exit Sub
    End If

    Try
      Using sqlConnection As SqlConnection = New SqlConnection(msSQLConnectionString)
        sqlConnection.Open()
        Using com As SqlCommand = New SqlCommand(sQuery, sqlConnection)
          Using reader As SqlDataReader = com.ExecuteReader
            While (reader.Read())
              'If this is a notice to add a computer, write everything to tempfile. If it is just updating the FSO, only write the result column
              If reader("ResourceID") IsNot DBNull.Value Then
                ' There is one file per computer, named after its ResourceID, in the processing
                ' folder. It is opened for append, so a file left over from an earlier run gets a
                ' second record added to the end.
                msTempFile = msTempDIR & reader("ResourceID").ToString & ".txt"
                swCom = My.Computer.FileSystem.OpenTextFileWriter(msTempFile, True)

                'Start writing Headers
                swCom.WriteLine(reader("ResourceID"))   'ResourceID
                msListofItems.Add(msTempFile)
              End If

              ' The line order is the record layout the helper reads: ResourceID, company, LK,
              ' BBSN, BIOSSN, ESN, manufacturer, CS model, MSSYSModel, SecondModel, BIOS date,
              ' IMEI, device type. A NULL column is written as an empty line so later fields keep
              ' their positions.
              swCom.WriteLine(msCompany)              'Company Name
              swCom.WriteLine(msLK)                   'License Key  

              If reader("BBSN") IsNot DBNull.Value Then 'BBSN (M2)
                swCom.WriteLine(reader("BBSN"))
              Else
                swCom.WriteLine("")
              End If

              If reader("BIOSSN") IsNot DBNull.Value Then 'BIOSSN (WIM)
                swCom.WriteLine(reader("BIOSSN"))
              Else
                swCom.WriteLine("")
              End If

              If reader("ESN") IsNot DBNull.Value Then 'SN (Motorola)
                swCom.WriteLine(reader("ESN"))
              Else
                swCom.WriteLine("")
              End If

              If reader("CS Manufacturer") IsNot DBNull.Value Then 'CSManufacturer
                swCom.WriteLine(reader("CS Manufacturer"))
              Else
                swCom.WriteLine("")
              End If

              If reader("CS Model") IsNot DBNull.Value Then 'CSModel
                swCom.WriteLine(reader("CS Model"))
              Else
                swCom.WriteLine("")
              End If

              If reader("MSSYSModel") IsNot DBNull.Value Then 'Model
                swCom.WriteLine(reader("MSSYSModel"))
              Else
                swCom.WriteLine("")
              End If

              If reader("SecondModel") IsNot DBNull.Value Then 'SecondModel
                swCom.WriteLine(reader("SecondModel"))
              Else
                swCom.WriteLine("")
              End If

              If reader("BIOSDate") IsNot DBNull.Value Then 'BIOS Release Data
                swCom.WriteLine(reader("BIOSDate"))
              Else
                swCom.WriteLine("")
              End If

              ' IMEI is a string literal in the query, so this column is never NULL.
              If reader("IMEI") IsNot DBNull.Value Then 'IMEI Number
                swCom.WriteLine(reader("IMEI"))
              Else
                swCom.WriteLine("IMEI ")
              End If

              If reader("DeviceType") IsNot DBNull.Value Then 'Device Type
                swCom.WriteLine(reader("DeviceType"))
              Else
                swCom.WriteLine("")
              End If

              If reader("ComputerName") IsNot DBNull.Value Then
                AddLine("...Found: " + msTempFile + " " + reader("ComputerName"), 1)
              End If

              swCom.Close()

            End While
          End Using
        End Using


      End Using

      AddLine("...WIRE Info collected. Count is: " & msListofItems.Count.ToString, 1)

      ' When nothing new is found, CheckForReset still runs. It scans the processing folder for
      ' leftover files and then moves on to the next pass.
      If msListofItems.Count > 0 Then
        SendWarrantyInfo()
      Else
        CheckForReset()
      End If

    Catch ex As Exception
      AddLine("Error in querying for WIRE info: " & ex.Message, 3)
      ' After a query or file failure, this cycle is abandoned and the next attempt is pushed back
      ' 24 hours.
      ResetNextCheck()
      ScheduleService()
    End Try


  End Sub
  ' The send loop and the exit handlers, which run on pool threads, share the queue, msTempFile,
  ' msFileN and the busy flags: one of them runs at a time.
  <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.Synchronized)>
  Private Sub SendWarrantyInfo()
    '=================================================================================================================
    ' Purpose:      Launches the communication process
    ' 			
    ' 			Parameters
    '               None
    '=================================================================================================================

    AddLine("Sending Warranty", 1)
    Dim i As Integer

    Try
      ' Up to five helpers are started, each taking the head of the queue. If there are fewer
      ' files than five, the loop stops early and the remaining slots stay idle.
      For i = 1 To 5
        If msListofItems.Count > 0 Then
          msTempFile = msListofItems.Item(0)
          ' msFileN records the file each slot is working on, so the completion handler can
          ' requeue it after exit code 255.
          SendProcess(i)
          Select Case i
            Case 1
              msFile1 = msTempFile
            Case 2
              msFile2 = msTempFile
            Case 3
              msFile3 = msTempFile
            Case 4
              msFile4 = msTempFile
            Case 5
              msFile5 = msTempFile
          End Select
          msListofItems.Remove(msTempFile)
        Else
          Exit Sub
        End If

      Next
    Catch ex As Exception
      AddLine("Error in SendWarrantyInfo: " & ex.Message, 3)
    End Try

  End Sub
  Private Sub SendProcess(ByVal i As Integer)
    '=================================================================================================================
    ' Purpose:      Launches an instance of the Communication Process to run.
    ' 			
    ' 			Parameters
    ' 			i     - Int variable denoting which Communication Process
    '=================================================================================================================

    AddProcLine("...Processing: " & msTempFile & " with Process " & i.ToString, 1, i.ToString)
    Try
      Dim processInfo = New ProcessStartInfo()
      processInfo.WindowStyle = ProcessWindowStyle.Hidden
      processInfo.RedirectStandardInput = False
      processInfo.RedirectStandardOutput = True
      ' UseShellExecute must be False for output redirection, and EnableRaisingEvents must be True
      ' for the Exited handler to fire.
      processInfo.UseShellExecute = False

      ' The switches are joined directly to their quoted values with no space, for example
      ' /TEMPFILE"<path>" /PROC"3".
      processInfo.Arguments = "/TEMPFILE""" & msTempFile & """ /PROC""" & i.ToString & """"

      processInfo.FileName = msDIR & "WIREProcessor.exe"
      ' Mono on Linux splits Arguments as a shell does and would drop the double quotes, so there
      ' each switch goes in single quotes; and it finds the program's own DLLs and config only
      ' through a path with "/".
      If Environment.OSVersion.Platform = PlatformID.Unix Then
        processInfo.Arguments = "'/TEMPFILE""" & msTempFile & """' '/PROC""" & i.ToString & """'"
        processInfo.FileName = processInfo.FileName.Replace("\", "/")
      End If

      Select Case i
        Case 1
          If moProcess1 IsNot Nothing Then moProcess1.Dispose()
          moProcess1 = New Process()
          moProcess1.StartInfo = processInfo
          moProcess1.EnableRaisingEvents = True
          AddHandler moProcess1.Exited, AddressOf Process1Completed
          moProcess1.Start()
          ' The slot is marked busy only after Start succeeds. If Start throws, the catch marks it
          ' idle.
          mbProcess1 = True
          AddProcLine("Sending: " & msTempFile, 1, "1")
        Case 2
          If moProcess2 IsNot Nothing Then moProcess2.Dispose()
          moProcess2 = New Process()
          moProcess2.StartInfo = processInfo
          moProcess2.EnableRaisingEvents = True
          AddHandler moProcess2.Exited, AddressOf Process2Completed
          moProcess2.Start()
          mbProcess2 = True
          AddProcLine("Sending: " & msTempFile, 1, "2")
        Case 3
          If moProcess3 IsNot Nothing Then moProcess3.Dispose()
          moProcess3 = New Process()
          moProcess3.StartInfo = processInfo
          moProcess3.EnableRaisingEvents = True
          AddHandler moProcess3.Exited, AddressOf Process3Completed
          moProcess3.Start()
          mbProcess3 = True
          AddProcLine("Sending: " & msTempFile, 1, "3")
        Case 4
          If moProcess4 IsNot Nothing Then moProcess4.Dispose()
          moProcess4 = New Process()
          moProcess4.StartInfo = processInfo
          moProcess4.EnableRaisingEvents = True
          AddHandler moProcess4.Exited, AddressOf Process4Completed
          moProcess4.Start()
          mbProcess4 = True
          AddProcLine("Sending: " & msTempFile, 1, "4")
        Case 5
          If moProcess5 IsNot Nothing Then moProcess5.Dispose()
          moProcess5 = New Process()
          moProcess5.StartInfo = processInfo
          moProcess5.EnableRaisingEvents = True
          AddHandler moProcess5.Exited, AddressOf Process5Completed
          moProcess5.Start()
          mbProcess5 = True
          AddProcLine("Sending: " & msTempFile, 1, "5")
      End Select
    Catch ex As Exception
      AddLine("Error in SendProcess: " & ex.Message, 3)
      ' A helper that did not start raises no exit event, so its slot is idle again. When no slot
      ' is busy, the run is abandoned as after a failed query: the queue is emptied and the next
      ' attempt pushed back 24 hours. The files stay in the processing folder for the next run.
      Select Case i
        Case 1 : mbProcess1 = False
        Case 2 : mbProcess2 = False
        Case 3 : mbProcess3 = False
        Case 4 : mbProcess4 = False
        Case 5 : mbProcess5 = False
      End Select
      If Not (mbProcess1 Or mbProcess2 Or mbProcess3 Or mbProcess4 Or mbProcess5) Then
        msListofItems.Clear()
        ResetNextCheck()
        ScheduleService()
      End If
    End Try

  End Sub
  Private Sub CheckForReset()
    '=================================================================================================================
    ' Purpose:      Checks if all Processes are complete and resets the timer value
    ' 			
    ' 			Parameters
    '               None
    '=================================================================================================================

    If mbProcess1 = False And mbProcess2 = False And mbProcess3 = False And mbProcess4 = False And mbProcess5 = False Then
      ' Files still in the processing folder are queued and the slots are started again before
      ' moving on. This also covers a run where the query found nothing new but older files were
      ' left behind.
      If TempFilesStillExist() = True Then
        SendWarrantyInfo()
      Else
        ' Each cycle has two passes. It first handles computers with no warranty row ("WIRE"),
        ' then computers whose DataSourceCheck0 is above 99 ("100"). Only after the second pass is
        ' NextCheck moved and the timer rearmed.
        If msCurrentType = "WIRE" Then
          msCurrentType = "100"
          QuerySQLForNewInfo()
        Else
          ResetNextCheck()
          ScheduleService()
          AddLine("Processing COMPLETE. Resetting timer", 1)
        End If
      End If
    End If
  End Sub
  Private Function TempFilesStillExist() As Boolean
    '=================================================================================================================
    ' Purpose:      Checks if temp files are still in the directory
    '               If tempfiles are present, it will return "True". Otherwise, it will return false
    ' 			
    ' 			Parameters
    '               None
    '=================================================================================================================
    Dim files As String()

    files = Directory.GetFiles(msTempDIR)
    AddLine("Checking for missed files", 1)

    For Each foundFile As String In files
      ' Found files are added to whatever is already in msListofItems, and the list is not cleared
      ' first. The result is True whenever the list is non-empty.
      msListofItems.Add(foundFile)
      AddLine("...Found: " & foundFile, 1)
    Next

    If msListofItems.Count > 0 Then
      Return (True)
    Else
      AddLine("...There were no missed files", 1)
      Return (False)
    End If

  End Function

  <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.Synchronized)>
  Private Sub Process1Completed()
    '=================================================================================================================
    ' Purpose:      Checks if any other information needs to be communicated 
    ' 			
    ' 			Parameters
    '               None
    '=================================================================================================================

    If moProcess1.ExitCode.ToString <> "0" Then
      AddProcLine("...Process 1 completed with Exit Code " & moProcess1.ExitCode.ToString, 2, "1")
    Else
      AddProcLine("...Process 1 completed with Exit Code " & moProcess1.ExitCode.ToString, 1, "1")
    End If

    AddProcLine("...ListCount: " & msListofItems.Count.ToString, 1, "1")

    Try

      ' Exit code 255 from the helper sends its file to the end of the queue, so it is tried again
      ' after the files already waiting. Any other code, including other failures, drops the file
      ' from this run.
      If moProcess1.ExitCode.ToString = "255" Then
        msListofItems.Add(msFile1)
      End If

      ' While files are queued, this slot keeps running them one after another. It is marked idle
      ' only when the queue is empty, and then only the last slot to go idle gets past the
      ' all-idle check in CheckForReset.
      If msListofItems.Count > 0 Then
        msTempFile = msListofItems.Item(0)
        msListofItems.Remove(msTempFile)
        msFile1 = msTempFile
        SendProcess(1)
      Else
        mbProcess1 = False
        AddProcLine("Process 1 complete", 1, "1")
        CheckForReset()
      End If
    Catch ex As Exception
      AddProcLine("Error in Process1Completed: " & ex.Message, 3, "1")
    End Try

  End Sub
  <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.Synchronized)>
  Private Sub Process2Completed()
    '=================================================================================================================
    ' Purpose:      Checks if any other information needs to be communicated 
    ' 			
    ' 			Parameters
    '               None
    '=================================================================================================================

    If moProcess2.ExitCode.ToString <> "0" Then
      AddProcLine("...Process 2 completed with Exit Code " & moProcess2.ExitCode.ToString, 2, "2")
    Else
      AddProcLine("...Process 2 completed with Exit Code " & moProcess2.ExitCode.ToString, 1, "2")
    End If

    AddProcLine("...ListCount: " & msListofItems.Count.ToString, 1, "2")

    Try

      If moProcess2.ExitCode.ToString = "255" Then
        msListofItems.Add(msFile2)
      End If

      If msListofItems.Count > 0 Then
        msTempFile = msListofItems.Item(0)
        msListofItems.Remove(msTempFile)
        msFile2 = msTempFile
        SendProcess(2)
      Else
        mbProcess2 = False
        AddProcLine("Process 2 complete", 1, "2")
        CheckForReset()
      End If
    Catch ex As Exception
      AddProcLine("Error in Process2Completed: " & ex.Message, 3, "2")
    End Try


  End Sub
  <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.Synchronized)>
  Private Sub Process3Completed()
    '=================================================================================================================
    ' Purpose:      Checks the exit code of previously launch process and launches a followup process if needed
    '
    ' 			Parameters
    '               None
    '=================================================================================================================

    If moProcess3.ExitCode.ToString <> "0" Then
      AddProcLine("...Process 3 completed with Exit Code " & moProcess3.ExitCode.ToString, 2, "3")
    Else
      AddProcLine("...Process 3 completed with Exit Code " & moProcess3.ExitCode.ToString, 1, "3")
    End If

    AddProcLine("...ListCount: " & msListofItems.Count.ToString, 1, "3")

    Try

      If moProcess3.ExitCode.ToString = "255" Then
        msListofItems.Add(msFile3)
      End If

      If msListofItems.Count > 0 Then
        msTempFile = msListofItems.Item(0)
        msListofItems.Remove(msTempFile)
        msFile3 = msTempFile
        SendProcess(3)
      Else
        mbProcess3 = False
        AddProcLine("Process 3 complete", 1, "3")
        CheckForReset()
      End If
    Catch ex As Exception
      AddProcLine("Error in Process3Completed: " & ex.Message, 3, "3")
    End Try
  End Sub
  <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.Synchronized)>
  Private Sub Process4Completed()
    '=================================================================================================================
    ' Purpose:      Checks the exit code of previously launch process and launches a followup process if needed
    '
    ' 			Parameters
    '               None
    '=================================================================================================================

    If moProcess4.ExitCode.ToString <> "0" Then
      AddProcLine("...Process 4 completed with Exit Code " & moProcess4.ExitCode.ToString, 2, "4")
    Else
      AddProcLine("...Process 4 completed with Exit Code " & moProcess4.ExitCode.ToString, 1, "4")
    End If

    AddProcLine("...ListCount: " & msListofItems.Count.ToString, 1, "4")

    Try

      If moProcess4.ExitCode.ToString = "255" Then
        msListofItems.Add(msFile4)
      End If

      If msListofItems.Count > 0 Then
        msTempFile = msListofItems.Item(0)
        msListofItems.Remove(msTempFile)
        msFile4 = msTempFile
        SendProcess(4)
      Else
        mbProcess4 = False
        AddProcLine("Process 4 complete", 1, "4")
        CheckForReset()
      End If
    Catch ex As Exception
      AddProcLine("Error in Process4Completed: " & ex.Message, 3, "4")
    End Try

  End Sub
  <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.Synchronized)>
  Private Sub Process5Completed()
    '=================================================================================================================
    ' Purpose:      Checks the exit code of previously launch process and launches a followup process if needed
    '
    ' 			Parameters
    '               None
    '=================================================================================================================

    If moProcess5.ExitCode.ToString <> "0" Then
      AddProcLine("...Process 5 completed with Exit Code " & moProcess5.ExitCode.ToString, 2, "5")
    Else
      AddProcLine("...Process 5 completed with Exit Code " & moProcess5.ExitCode.ToString, 1, "5")
    End If

    AddProcLine("...ListCount: " & msListofItems.Count.ToString, 1, "5")

    Try

      If moProcess5.ExitCode.ToString = "255" Then
        msListofItems.Add(msFile5)
      End If

      If msListofItems.Count > 0 Then
        msTempFile = msListofItems.Item(0)
        msListofItems.Remove(msTempFile)
        msFile5 = msTempFile
        SendProcess(5)
      Else
        mbProcess5 = False
        AddProcLine("Process 5 complete", 1, "5")
        CheckForReset()
      End If
    Catch ex As Exception
      AddProcLine("Error in Process5Completed: " & ex.Message, 3, "5")
    End Try
  End Sub


  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

  ''' <summary>
  ''' The main entry point for the process
  ''' </summary>
  <MTAThread()> _
    <System.Diagnostics.DebuggerNonUserCode()> _
    Shared Sub Main()
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ' More than one user Service may run within the same process. To add
        ' another service to this process, change the following line to
        ' create a second service object. For example,
        '
        '   ServicesToRun = New System.ServiceProcess.ServiceBase () {New Service1, New MySecondUserService}
        '
        ServicesToRun = New System.ServiceProcess.ServiceBase() {New ServiceCode}

        ' ServiceBase.Run blocks until the service stops, and it dispatches OnStart and OnStop.
        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    'Required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Me.ServiceName = "Service1"
    End Sub

End Class
