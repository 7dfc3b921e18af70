Imports System.IO
Imports Xunit

''' <summary>WIREProcessor.exe run as a process, as the service and the wizard start it.</summary>
Public Class ProcessorTests
    Private ReadOnly msExe As String = Path.Combine(BinDir, "WIREProcessor.exe")

    <Fact>
    Public Sub NoTempFileExitsFourAndLogsWhyInTheTempFolder()
        ClearRegistry("Software\Microsoft\SMS")
        Dim sTemp As String = NewFolder()
        Assert.Equal(4, Run(msExe, sTemp, "/PROC""1"""))
        Assert.Contains(LogLines(Path.Combine(sTemp, "WIREProc1.log")), Function(s) s.StartsWith("Command line does not contain file path"))
    End Sub
End Class
