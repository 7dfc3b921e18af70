Imports System.IO
Imports Xunit

''' <summary>WIREService.exe under mono-service, and its steps behind the licence.</summary>
Public Class ServiceTests

    <Fact>
    Public Sub StartWritesVersionAndNightlyNextCheckAndStopIsLogged()
        ClearRegistry(WIREKey, "Software\Microsoft\SMS")
        Dim sTemp As String = NewFolder()
        Dim sLog As String = Path.Combine(sTemp, "WIREService.log")
        Dim oService As Process = StartService(sTemp)
        Try
            Assert.True(WaitFor(Function() File.Exists(sLog) AndAlso LogLines(sLog).Contains("Timer Set")))
            Assert.True(WaitFor(Function() ReadValue(WIREKey & "\Service", "NextCheck") IsNot Nothing))
        Finally
            StopService(oService, sTemp)
        End Try
        Dim oLines As List(Of String) = LogLines(sLog)
        Assert.Equal("WIRE Service", oLines(1))
        Assert.Contains("WIRE Service has started", oLines)
        Assert.Equal("WIRE Service has been stopped", oLines.Last)
        Assert.Equal("1.0.0.0", ReadValue(WIREKey & "\Service", "Version"))
        Dim dNext As Date = CDate(ReadValue(WIREKey & "\Service", "NextCheck"))
        Assert.True(dNext > Now AndAlso (dNext.Hour >= 23 OrElse dNext.Hour < 5), dNext.ToString)
    End Sub
End Class
