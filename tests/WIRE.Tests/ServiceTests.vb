Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' WIREService.exe under mono-service, and its steps as the timer runs them, in this process: behind
''' the licence they start at QuerySQLForNewInfo after PopulateVariables, as CheckForWarranty does
''' after a valid key, against the SQL Server stand-in (tests/run.sh starts it on localhost,14334),
''' the real processor and the warranty stand-in.
''' </summary>
Public Class ServiceTests
    Private ReadOnly msTemp As String = NewFolder()
    Private ReadOnly msProcessing As String = Path.Combine(msTemp, "WIRE", "Processing")
    Private ReadOnly msDDMBox As String = Path.Combine(msTemp, "ddm.box")
    ''' <summary>
    ''' ServiceCode is loaded once per test instance. Its instance is made only by PrepareSite, so
    ''' CallService must not be used before PrepareSite.
    ''' </summary>
    Private ReadOnly moType As Type = Assembly.LoadFrom(Path.Combine(BinDir, "WIREService.exe")).GetType("WIRE_Service.ServiceCode")
    Private moService As Object

    <Fact>
    Public Sub StartWritesVersionAndNightlyNextCheckAndStopIsLogged()
        ClearRegistry(WIREKey, "Software\Microsoft\SMS")
        Dim sLog As String = Path.Combine(msTemp, "WIREService.log")
        ' The service runs as a separate process, so only its log file and registry values can be
        ' observed.
        Dim oService As Process = StartService(msTemp)
        Try
            Assert.True(WaitFor(Function() File.Exists(sLog) AndAlso LogLines(sLog).Contains("Timer Set")))
            Assert.True(WaitFor(Function() ReadValue(WIREKey & "\Service", "NextCheck") IsNot Nothing))
        Finally
            ' The Finally block stops the service even when a wait above fails, so no service
            ' process outlives the test.
            StopService(oService, msTemp)
        End Try
        Dim oLines As List(Of String) = LogLines(sLog)
        Assert.Equal("WIRE Service", oLines(1))
        Assert.Contains("WIRE Service has started", oLines)
        Assert.Equal("WIRE Service has been stopped", oLines.Last)
        Assert.Equal("1.0.0.0", ReadValue(WIREKey & "\Service", "Version"))
        Dim dNext As Date = CDate(ReadValue(WIREKey & "\Service", "NextCheck"))
        ' The next check must lie ahead and between 23:00 and 04:59, which is the nightly window
        ' the service picks on start.
        Assert.True(dNext > Now AndAlso (dNext.Hour >= 23 OrElse dNext.Hour < 5), dNext.ToString)
    End Sub

    ''' <summary>
    ''' A site as the wizard and the service's start leave it, installed in the test's folder:
    ''' registry settings, WIRE\bin, an empty Processing folder and ddm.box; logs under the client's
    ''' Local SMS Path.
    ''' </summary>
    Private Sub PrepareSite(ParamArray asCollections As String())
        ClearRegistry(WIREKey, "Software\Microsoft\SMS")
        Directory.CreateDirectory(Path.Combine(msTemp, "logs"))
        ' The trailing slash is kept as the client writes it. Logs then land in msTemp/logs,
        ' created just above, which ServiceLog reads.
        SetValues("SOFTWARE\Microsoft\SMS\Client\Configuration\Client Properties", "Local SMS Path", msTemp & "/")
        Directory.CreateDirectory(Path.Combine(msTemp, "WIRE", "bin"))
        ' Every file of BinDir is copied. ExitCode255QueuesTheFileAgain relies on this, since it
        ' renames the processor and its config afterwards.
        For Each sFile As String In Directory.GetFiles(BinDir)
            File.Copy(sFile, Path.Combine(msTemp, "WIRE", "bin", Path.GetFileName(sFile)))
        Next
        Directory.CreateDirectory(msProcessing)
        Directory.CreateDirectory(msDDMBox)
        SetValues(WIREKey, "CompanyName", "Contoso", "LicenseKey", "KEY")
        ' NextCheck one minute in the past makes a check due at the next tick.
        SetValues(WIREKey & "\Service", "Version", "1.0.0.0", "NextCheck", Now.AddMinutes(-1).ToString)
        ' Path is the folder under which WIRE/bin and WIRE/Processing were made. The connection
        ' string names the SQL Server on localhost port 14334.
        SetValues(WIREKey & "\Settings", "Path", msTemp, "SQLConnection", "Server=localhost,14334;Database=CM_ABC; Trusted_Connection=True;", "SiteCode", "ABC", "DDMBox", msDDMBox)
        ' Collections is written only when collections are given.
        ' NoCollectionsEndsTheRunWithNextCheckMoved relies on its absence.
        If asCollections.Length > 0 Then SetValues(WIREKey & "\Settings", "Collections", asCollections)
        moService = Activator.CreateInstance(moType)
        ' GetLogFilePath runs first so that every later step logs under msTemp/logs.
        CallService("GetLogFilePath")
    End Sub

    Private Function CallService(sMethod As String) As Object
        ' The method is found by name among public and non-public instance methods and invoked
        ' with no arguments. It must therefore take no parameters, and an overloaded name would
        ' make GetMethod throw.
        Return moType.GetMethod(sMethod, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(moService, Nothing)
    End Function

    ''' <summary>What CheckForWarranty does after a valid key.</summary>
    Private Sub RunBehindTheLicence()
        ' PopulateVariables reads the registry settings that QuerySQLForNewInfo uses, so it must
        ' run first.
        CallService("PopulateVariables")
        moType.GetField("msCurrentType", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(moService, "WIRE")
        CallService("QuerySQLForNewInfo")
    End Sub

    Private Function ServiceLog(Optional sName As String = "WIREService") As List(Of String)
        Return LogLines(Path.Combine(msTemp, "logs", sName & ".log"))
    End Function

    Private Function ResourceIDsInDDMBox() As List(Of String)
        ' Each file is reduced to its ResourceID. The IDs are sorted so the assertions do not
        ' depend on the order the processors finish in.
        Return Directory.GetFiles(msDDMBox).Select(Function(f)
                                                        Dim oDoc As New XmlDocument
                                                        oDoc.Load(f)
                                                        Return oDoc.SelectSingleNode("//Property[@Name='ResourceID']").InnerText
                                                    End Function).OrderBy(Function(s) s).ToList
    End Function

    ''' <summary>NextCheck as this process left it, checked to be about a day on.</summary>
    Private Sub AssertNextCheckADayOn()
        Using oKey As RegistryKey = Registry.LocalMachine.OpenSubKey(WIREKey & "\Service")
            Dim dNext As Date = CDate(oKey.GetValue("NextCheck"))
            ' The window runs from 23.9 to 24 hours ahead, six minutes wide. The upper bound is
            ' taken after the service wrote the value, so a value written a moment ago still falls
            ' inside it.
            Assert.InRange(dNext, Now.AddHours(23.9), Now.AddHours(24))
        End Using
    End Sub

    <Theory>
    <InlineData(-5, "LK is invalid. Warranties will not be processed")>
    <InlineData(60, "Timer expired")>
    <InlineData(Nothing, "Error in TimerCallback: Object reference not set to an instance of an object")>
    Public Sub TickChecksTheLicenceOnlyAfterNextCheck(iMinutes As Integer?, sBeforeTimer As String)
        PrepareSite("SMSDM003")
        ' At -5 a check is due and the licence "KEY" is refused. At 60 nothing is due yet. Nothing
        ' removes the Service key, so NextCheck cannot be read and TimerCallback logs the error
        ' instead.
        If iMinutes.HasValue Then SetValues(WIREKey & "\Service", "NextCheck", Now.AddMinutes(iMinutes.Value).ToString) Else ClearRegistry(WIREKey & "\Service")
        CallService("TimerCallback")
        ' Each way the timer is armed again, after the refusal and a NextCheck that can't be read too.
        Assert.Equal({sBeforeTimer, "Timer Set"}, ServiceLog.Skip(ServiceLog.Count - 2))
        ' For the Nothing case, iMinutes < 0 is Nothing, which If treats as False, so only the -5
        ' case checks NextCheck.
        If iMinutes < 0 Then AssertNextCheckADayOn()
    End Sub

    <Fact>
    Public Sub BothPassesAndALeftoverFileGiveOneDDRPerComputer()
        PrepareSite("SMSDM003")
        ' A file left in Processing from an earlier run is picked up in the same run as the
        ' collection's computers.
        File.WriteAllLines(Path.Combine(msProcessing, "16777225.txt"), {"16777225", "Contoso", "KEY", "", "MXL9876ABC", "MXL9876ABC", "HP", "HP ProDesk 600 G4", "", "HP ProDesk 600 G4", "2019-04-02", "IMEI", "Computer"})
        RunBehindTheLicence()
        Assert.True(WaitFor(Function() ServiceLog.Contains("Processing COMPLETE. Resetting timer"), 180))
        ' 16777220 to 16777223 come from the collection and 16777225 from the leftover file, one
        ' DDR each.
        Assert.Equal({"16777220", "16777221", "16777222", "16777223", "16777225"}, ResourceIDsInDDMBox)
        Assert.Empty(Directory.GetFileSystemEntries(msProcessing))
        Assert.Contains(ServiceLog, Function(s) s.StartsWith("...Found: ") AndAlso s.EndsWith("16777225.txt"))
        ' Each slot logs to its own WIREService<n>.log. Slots 1 and 3 are checked to have run the
        ' processor with exit 0.
        Assert.Contains("...Process 1 completed with Exit Code 0", ServiceLog("WIREService1"))
        Assert.Contains("...Process 3 completed with Exit Code 0", ServiceLog("WIREService3"))
        AssertNextCheckADayOn()
    End Sub

    <Fact>
    Public Sub ExitCode255QueuesTheFileAgain()
        PrepareSite("ABC00012")
        Dim sBin As String = Path.Combine(msTemp, "WIRE", "bin")
        ' The real processor and its config are kept under RealProcessor names. This test
        ' assembly, copied in as WIREProcessor.exe, answers the first run with 255 and hands later
        ' runs to the renamed one.
        File.Move(Path.Combine(sBin, "WIREProcessor.exe"), Path.Combine(sBin, "RealProcessor.exe"))
        File.Move(Path.Combine(sBin, "WIREProcessor.exe.config"), Path.Combine(sBin, "RealProcessor.exe.config"))
        File.Copy(Assembly.GetExecutingAssembly.Location, Path.Combine(sBin, "WIREProcessor.exe"))
        RunBehindTheLicence()
        Assert.True(WaitFor(Function() ServiceLog.Contains("Processing COMPLETE. Resetting timer"), 180))
        Dim asSlots As String() = {ServiceLog("WIREService1"), ServiceLog("WIREService2")}.SelectMany(Function(l) l).ToArray
        ' Exactly one run, across both slots, ends with 255. Both computers still get a DDR, so
        ' the file was queued again and processed.
        Assert.Single(asSlots, Function(s) s.EndsWith("completed with Exit Code 255"))
        Assert.Equal({"16777222", "16777225"}, ResourceIDsInDDMBox)
    End Sub

    ''' <summary>No helper starts without the processor: the run ends with NextCheck moved and the timer armed.</summary>
    <Fact>
    Public Sub MissingProcessorEndsTheRunWithNextCheckMoved()
        PrepareSite("ABC00012")
        ' With the processor gone, SendProcess fails before any processor starts.
        File.Delete(Path.Combine(msTemp, "WIRE", "bin", "WIREProcessor.exe"))
        RunBehindTheLicence()
        Assert.Contains(ServiceLog, Function(s) s.StartsWith("Error in SendProcess: "))
        Assert.Equal("Timer Set", ServiceLog.Last)
        AssertNextCheckADayOn()
    End Sub

    <Fact>
    Public Sub NoCollectionsEndsTheRunWithNextCheckMoved()
        PrepareSite()
        RunBehindTheLicence()
        Assert.Contains("Error retrieving Collections from the registry. Will not continue ", ServiceLog)
        ' The run stops after the Collections error yet still logs completion last, and NextCheck
        ' is still moved a day on.
        Assert.Equal("Processing COMPLETE. Resetting timer", ServiceLog.Last)
        AssertNextCheckADayOn()
    End Sub
End Class
