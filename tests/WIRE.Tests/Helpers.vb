Imports System.IO
Imports System.Xml
Imports Microsoft.Win32
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the install layout the build leaves, a run of one of the programs as a
''' user starts it, and the registry (MONO_REGISTRY_PATH, set by tests/run.sh) as the programs leave it.
''' </summary>
Public Module Helpers
    Public Const WIREKey As String = "Software\Ralrato\Warranty Information Reporting Enterprise"

    Public ReadOnly Property RepoRoot As String
        Get
            If Environment.GetEnvironmentVariable("WIRE_REPO") IsNot Nothing Then Return Environment.GetEnvironmentVariable("WIRE_REPO")
            Dim sDir As String = Path.GetDirectoryName(New Uri(GetType(Helpers).Assembly.CodeBase).LocalPath)
            Do Until Directory.Exists(Path.Combine(sDir, "stubs"))
                sDir = Path.GetDirectoryName(sDir.TrimEnd("/"c))
            Loop
            Return sDir
        End Get
    End Property

    Public ReadOnly Property BinDir As String
        Get
            Return Path.Combine(RepoRoot, "WIRE", "bin")
        End Get
    End Property

    ''' <summary>A new empty folder for one test; in a test's own process, the folder of its caller.</summary>
    Public Function NewFolder() As String
        If Environment.GetEnvironmentVariable("WIRE_TEST_FOLDER") IsNot Nothing Then Return Environment.GetEnvironmentVariable("WIRE_TEST_FOLDER")
        Dim sDir As String = Path.Combine(Path.GetTempPath, "wiretest-" & Guid.NewGuid.ToString("N").Substring(0, 8))
        Directory.CreateDirectory(sDir)
        Return sDir
    End Function

    ''' <summary>
    ''' Runs a program as a user does from a shell, each argument kept whole, with MONO_IOMAP=all and
    ''' TMPDIR set to sTemp. Returns the exit code.
    ''' </summary>
    Public Function Run(sExe As String, sTemp As String, ParamArray asArgs As String()) As Integer
        Dim oInfo As New ProcessStartInfo(If(sExe.EndsWith(".exe"), "mono", sExe))
        Dim asAll As New List(Of String)(asArgs)
        If sExe.EndsWith(".exe") Then asAll.Insert(0, sExe)
        oInfo.Arguments = ShellWords(asAll.ToArray)
        oInfo.UseShellExecute = False
        oInfo.EnvironmentVariables("MONO_IOMAP") = "all"
        oInfo.EnvironmentVariables("TMPDIR") = sTemp
        Using oProcess As Process = Process.Start(oInfo)
            If Not oProcess.WaitForExit(120000) Then oProcess.Kill()
            Return oProcess.ExitCode
        End Using
    End Function

    ''' <summary>
    ''' Runs a test again in a process of its own (this assembly, on the same display), where WinForms
    ''' runs as in the wizard: True here once that run has passed, and False in that process, where
    ''' the test goes on. Both share the test's folder. Where bEndsSetup, setup ends that process
    ''' (its End) before the test can finish there.
    ''' </summary>
    Public Function InOwnProcess(oTest As Object, sMethod As String, sFolder As String, bEndsSetup As Boolean, ParamArray aoArgs As Object()) As Boolean
        If Environment.GetEnvironmentVariable("WIRE_TEST_FOLDER") IsNot Nothing Then Return False
        Return RunInOwnProcess(New Uri(oTest.GetType.Assembly.CodeBase).LocalPath, oTest, sMethod, sFolder, bEndsSetup, aoArgs)
    End Function

    ''' <summary>
    ''' As InOwnProcess, from a copy of the install layout in sFolder/WIRE with this assembly beside
    ''' WIRESetup.exe in Setup, where setup finds its install folder as when installed.
    ''' </summary>
    Public Function InOwnInstall(oTest As Object, sMethod As String, sFolder As String) As Boolean
        If Environment.GetEnvironmentVariable("WIRE_TEST_FOLDER") IsNot Nothing Then Return False
        Dim sInstall As String = Path.Combine(sFolder, "WIRE")
        For Each sFile As String In Directory.GetFiles(Path.Combine(RepoRoot, "WIRE"), "*", SearchOption.AllDirectories)
            Dim sCopy As String = Path.Combine(sInstall, sFile.Substring(Path.Combine(RepoRoot, "WIRE").Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(sCopy))
            File.Copy(sFile, sCopy)
        Next
        For Each sDir As String In Directory.GetDirectories(Path.Combine(RepoRoot, "WIRE"))
            Directory.CreateDirectory(Path.Combine(sInstall, Path.GetFileName(sDir)))
        Next
        Dim sTests As String = Path.GetDirectoryName(New Uri(oTest.GetType.Assembly.CodeBase).LocalPath)
        For Each sFile As String In Directory.GetFiles(sTests)
            File.Copy(sFile, Path.Combine(sInstall, "Setup", Path.GetFileName(sFile)), True)
        Next
        Return RunInOwnProcess(Path.Combine(sInstall, "Setup", Path.GetFileName(New Uri(oTest.GetType.Assembly.CodeBase).LocalPath)), oTest, sMethod, sFolder, False, {})
    End Function

    Private Const PassedMark As String = "WIRE test passed in its own process"

    Private Function RunInOwnProcess(sExe As String, oTest As Object, sMethod As String, sFolder As String, bEndsSetup As Boolean, aoArgs As Object()) As Boolean
        Dim asArgs As String() = {sExe, "--test", oTest.GetType.FullName, sMethod}.Concat(aoArgs.Select(Function(o) If(o Is Nothing, "<null>", o.ToString))).ToArray
        Dim oInfo As New ProcessStartInfo("mono", ShellWords(asArgs))
        oInfo.UseShellExecute = False
        oInfo.RedirectStandardOutput = True
        oInfo.RedirectStandardError = True
        oInfo.EnvironmentVariables("WIRE_TEST_FOLDER") = sFolder
        oInfo.EnvironmentVariables("TMPDIR") = sFolder
        oInfo.EnvironmentVariables("WIRE_REPO") = RepoRoot
        Using oProcess As Process = Process.Start(oInfo)
            Dim oError As Threading.Tasks.Task(Of String) = oProcess.StandardError.ReadToEndAsync
            Dim sOutput As String = oProcess.StandardOutput.ReadToEnd
            If Not oProcess.WaitForExit(600000) Then oProcess.Kill()
            Assert.True(oProcess.ExitCode = 0 AndAlso (bEndsSetup Xor sOutput.Contains(PassedMark)), sOutput & oError.Result)
        End Using
        Return True
    End Function

    ''' <summary>In a test's own process: runs the test named by the arguments; 0 when it passed.</summary>
    Public Function RunTest(asArgs As String()) As Integer
        Dim oType As Type = GetType(Helpers).Assembly.GetType(asArgs(1))
        Dim oMethod As Reflection.MethodInfo = oType.GetMethod(asArgs(2))
        Dim aoArgs As Object() = oMethod.GetParameters.Select(Function(p, i) If(asArgs(3 + i) = "<null>", Nothing, Convert.ChangeType(asArgs(3 + i), p.ParameterType))).ToArray
        Try
            oMethod.Invoke(Activator.CreateInstance(oType), aoArgs)
            Console.WriteLine(PassedMark)
            Return 0
        Catch ex As Reflection.TargetInvocationException
            Console.Error.WriteLine(ex.InnerException.ToString)
            Return 1
        End Try
    End Function

    ''' <summary>Waits up to iSeconds for a condition to hold.</summary>
    Public Function WaitFor(fCondition As Func(Of Boolean), Optional iSeconds As Integer = 60) As Boolean
        Dim dEnd As Date = Now.AddSeconds(iSeconds)
        Do Until Now > dEnd
            Try
                If fCondition() Then Return True
            Catch ex As IOException
            End Try
            Threading.Thread.Sleep(250)
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Starts WIREService.exe under mono-service as the README does, in the foreground so that the
    ''' test holds the process; its PID is in sTemp/service.lock.
    ''' </summary>
    Public Function StartService(sTemp As String) As Process
        Dim oInfo As New ProcessStartInfo("mono-service", ShellWords("--no-daemon", "-l:" & Path.Combine(sTemp, "service.lock"), Path.Combine(BinDir, "WIREService.exe")))
        oInfo.UseShellExecute = False
        oInfo.EnvironmentVariables("MONO_IOMAP") = "all"
        oInfo.EnvironmentVariables("TMPDIR") = sTemp
        Return Process.Start(oInfo)
    End Function

    ''' <summary>Stops the service as the README does: SIGTERM to the PID in its lock file.</summary>
    Public Sub StopService(oService As Process, sTemp As String)
        Run("kill", sTemp, File.ReadAllText(Path.Combine(sTemp, "service.lock")).Trim)
        If Not oService.WaitForExit(30000) Then oService.Kill()
    End Sub

    ''' <summary>
    ''' Arguments for ProcessStartInfo, each kept whole: Mono splits them as a shell does, so each
    ''' goes in single quotes.
    ''' </summary>
    Public Function ShellWords(ParamArray asWords As String()) As String
        Return String.Join(" ", asWords.Select(Function(s) "'" & s.Replace("'", "'\''") & "'"))
    End Function

    ''' <summary>The message texts of a CM-format log, in order.</summary>
    Public Function LogLines(sLog As String) As List(Of String)
        Return Text.RegularExpressions.Regex.Matches(File.ReadAllText(sLog), "<!\[LOG\[(.*?)\]LOG\]!>", Text.RegularExpressions.RegexOptions.Singleline).Cast(Of Text.RegularExpressions.Match).Select(Function(m) m.Groups(1).Value).ToList
    End Function

    ''' <summary>Writes values under HKLM\sKey and saves them at once for the programs to read.</summary>
    Public Sub SetValues(sKey As String, ParamArray aoPairs As Object())
        Using oKey As RegistryKey = Registry.LocalMachine.CreateSubKey(sKey)
            For i As Integer = 0 To aoPairs.Length - 1 Step 2
                oKey.SetValue(CStr(aoPairs(i)), aoPairs(i + 1))
            Next
            oKey.Flush()
        End Using
    End Sub

    ''' <summary>
    ''' A value as another process left it: read from the registry's values.xml, since this process
    ''' keeps its own copy of keys it has opened.
    ''' </summary>
    Public Function ReadValue(sKey As String, sName As String) As String
        Dim sFile As String = Path.Combine(Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH"), "LocalMachine", sKey.Replace("\", "/").ToLower, "values.xml")
        If Not File.Exists(sFile) Then Return Nothing
        Dim oDoc As New XmlDocument
        oDoc.Load(sFile)
        Dim oNode As XmlNode = oDoc.SelectSingleNode("/values/value[@name='" & sName & "']")
        Return If(oNode Is Nothing, Nothing, oNode.InnerText)
    End Function

    ''' <summary>
    ''' Removes what a test left in the registry under HKLM\Software, and what this process keeps in
    ''' memory of those keys (Mono keeps every key it opened, subkeys of a deleted key too).
    ''' </summary>
    Public Sub ClearRegistry(ParamArray asKeys As String())
        Dim oHandlers As Type = GetType(Registry).Assembly.GetType("Microsoft.Win32.KeyHandler")
        Dim oByDir As Hashtable = CType(oHandlers.GetField("dir_to_handler", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), Hashtable)
        Dim oByKey As Hashtable = CType(oHandlers.GetField("key_to_handler", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), Hashtable)
        For Each sKey As String In asKeys
            Dim sDir As String = Path.Combine(Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH"), "LocalMachine", sKey.Replace("\", "/").ToLower)
            SyncLock oHandlers
                For Each sCached As String In oByDir.Keys.Cast(Of String).Where(Function(d) d.StartsWith(sDir, StringComparison.OrdinalIgnoreCase)).ToList
                    Dim oHandler As Object = oByDir(sCached)
                    oByDir.Remove(sCached)
                    For Each oKey As Object In oByKey.Keys.Cast(Of Object).Where(Function(k) oByKey(k) Is oHandler).ToList
                        oByKey.Remove(oKey)
                    Next
                Next
            End SyncLock
            If Directory.Exists(sDir) Then Directory.Delete(sDir, True)
        Next
    End Sub
End Module
