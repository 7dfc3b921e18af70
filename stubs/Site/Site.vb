' Seeds the stand-in for a Configuration Manager site whose site server is this computer: the
' registry values a site server and its client hold, the site's folders, and the SMS Provider's data
' file that stubs/Management answers from.
Imports System.IO
Imports Microsoft.Win32

Module Site
    ''' <summary>Arguments: the site's folder (default /var/lib/wire-site), the SQL Server stand-in's port (default 14333).</summary>
    Sub Main(ByVal asArgs As String())
        Dim sRoot As String = If(asArgs.Length > 0, asArgs(0), "/var/lib/wire-site")
        Dim sPort As String = If(asArgs.Length > 1, asArgs(1), "14333")
        Dim sInstall As String = Path.Combine(sRoot, "SMS")

        Directory.CreateDirectory(Path.Combine(sRoot, "logs"))
        Directory.CreateDirectory(Path.Combine(sInstall, "inboxes", "auth", "ddm.box"))
        Directory.CreateDirectory(Path.Combine(sInstall, "inboxes", "clifiles.src", "hinv"))
        ' Named as setup names it: Windows ignores the case of a name, Linux does not.
        File.WriteAllText(Path.Combine(sInstall, "inboxes", "clifiles.src", "hinv", "Configuration.mof"), "// Hardware inventory classes the clients report." & vbLf)

        ' The site server: Setup Type 1, its installation folder and its inboxes.
        SetValues("SOFTWARE\Microsoft\SMS\Setup", "Type", 1, "Installation Directory", sInstall)
        SetValues("SOFTWARE\Microsoft\SMS\Inbox Source\Inbox Instances\1", "Inbox Name", "Discovery Data Manager (Trusted)", "Relative Path", "inboxes\auth\ddm.box")
        SetValues("SOFTWARE\Microsoft\SMS\Inbox Source\Inbox Instances\2", "Inbox Name", "Inventory Data Loader", "Relative Path", "inboxes\auth\dataldr.box")
        ' Its client, whose folder holds the logs ("Local SMS Path" ends with a separator).
        SetValues("SOFTWARE\Microsoft\SMS\Client\Configuration\Client Properties", "Local SMS Path", sRoot & "/")
        ' Power BI Report Server on this computer.
        SetValues("SOFTWARE\Microsoft\Microsoft SQL Server\PBIRS", "Version", "15.0")

        Dim sData As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "wmi.xml"))
        File.WriteAllText(Path.Combine(sRoot, "wmi.xml"), sData.Replace("$(ComputerName)", Environment.MachineName).Replace("$(SqlPort)", sPort))
        Console.WriteLine("Site ABC seeded in " & sRoot & " for " & Environment.MachineName & ", SQL Server on localhost," & sPort)
    End Sub

    Private Sub SetValues(ByVal sKey As String, ParamArray aoPairs As Object())
        Using oKey As RegistryKey = Registry.LocalMachine.CreateSubKey(sKey)
            For i As Integer = 0 To aoPairs.Length - 1 Step 2
                oKey.SetValue(CStr(aoPairs(i)), aoPairs(i + 1))
            Next
            oKey.Flush()
        End Using
    End Sub
End Module
