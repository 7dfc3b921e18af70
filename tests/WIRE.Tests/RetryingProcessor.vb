Imports System.IO

''' <summary>
''' The entry point of this test assembly: with --test it runs one test in a process of its own
''' (Helpers.InOwnProcess). Copied in as WIREProcessor.exe by the service's requeue test, its first
''' run exits 255 after two seconds, as a processor that asks for its file to be tried again; every
''' later run hands its arguments to the real processor beside it (RealProcessor.exe) and returns
''' that exit code.
''' </summary>
Public Module RetryingProcessor
    Public Function Main(asArgs As String()) As Integer
        If asArgs.Length > 0 AndAlso asArgs(0) = "--test" Then Return RunTest(asArgs)
        ' The service names this program with backslashes (...\WIRE\bin\WIREProcessor.exe), which
        ' its own folder as Mono reports it leaves out, so the path is taken as given.
        Dim sSelf As String = Environment.GetCommandLineArgs()(0)
        Dim sMarker As String = sSelf.Replace("WIREProcessor.exe", "first-run")
        Try
            ' Only one run, of the slots started together, is the first.
            File.Open(sMarker, FileMode.CreateNew).Close()
            ' As long as a real run takes, so that the service has logged the start before the exit.
            Threading.Thread.Sleep(2000)
            Return 255
        Catch ex As IOException
        End Try
        Dim oInfo As New ProcessStartInfo("mono", ShellWords({sSelf.Replace("WIREProcessor.exe", "RealProcessor.exe")}.Concat(asArgs).ToArray))
        oInfo.UseShellExecute = False
        Using oProcess As Process = Process.Start(oInfo)
            oProcess.WaitForExit()
            Return oProcess.ExitCode
        End Using
    End Function
End Module
