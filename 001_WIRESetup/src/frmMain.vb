' Runs a setup wizard in one fixed-size form, showing one panel at a time: license, telemetry,
' options, collections, report targets, proxy, progress and completion. Each Load routine or Next
' handler collects input into shared global settings (the gs/gb/ms variables), then moves to the
' next panel through DisplayPanel. The license key comes from the registry (checked through a web
' call, or offline when there is no web access) or from a .lic file. Collections come from a SQL
' query, and their chosen IDs are saved to the registry. Which of the report and proxy panels
' appear depends on the option checkboxes, and setup itself starts only when the progress panel
' loads.
Imports System.Management
Imports Ionic.Zip
Imports Microsoft.Win32


Public Class frmMain

    ''' <summary>
    ''' Next value given to the progress bar; it starts at 0, and nothing in this form resets it.
    ''' </summary>
    Private miProgressValue As Integer
    ''' <summary>
    ''' Maps each collection name shown in lstCollect to its collectionID, so that checked names can
    ''' be turned back into IDs when Next is clicked.
    ''' </summary>
    Private moCollections As New Dictionary(Of String, String)

    ''' <summary>
    ''' Fixes the form size, since every panel is placed at a fixed 600x400 spot. Then it either
    ''' offers the stored key or falls back to the license panel.
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Height = 430
        Me.Width = 640
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
        DisplayPanel("pnlLoad")

        If LicenseKeyFound() Then
            If MsgBox("A valid License Key was found for this product. Would you like to use it?", MsgBoxStyle.YesNo, "Ralrato Licensing") = MsgBoxResult.Yes Then
                ' Telemetry is shown only if AssignVariables succeeds; otherwise the form stays on
                ' the load panel.
                If AssignVariables() Then
                    LoadTelemetry()
                End If
            Else
                LoadLicense()
            End If
        Else
            LoadLicense()
        End If
    End Sub

    ''' <summary>
    ''' Walks every control in tab order, including controls nested in other containers, and shows
    ''' only the panel whose Name equals sPnl, placed at (3,12). Every other Panel is hidden, so a
    ''' name that matches nothing leaves no panel visible.
    ''' </summary>
    Public Sub DisplayPanel(sPnl As String)
        Dim oPanel As Control = Me.GetNextControl(Me, True)
        Do While oPanel IsNot Nothing
            If TypeOf (oPanel) Is Panel Then
                If oPanel.Name = sPnl Then
                    oPanel.Left = 3
                    oPanel.Top = 12
                    oPanel.Height = 400
                    oPanel.Width = 600
                    oPanel.Visible = True
                Else
                    oPanel.Visible = False
                End If
            End If
            oPanel = Me.GetNextControl(oPanel, True)
        Loop
    End Sub

    ''' <summary>
    ''' Returns True only when the web check answers "Valid", or when it reports "NoWebAccess" and
    ''' the stored key parses offline. Any other answer gives False.
    ''' </summary>
    Private Function LicenseKeyFound() As Boolean
        '//Checks the registry location and puts the license key in a variable named "LicenseKey"
        AddLine("Checking for existing License Key", CLogTypeInfo)
        Try
            Dim regKey As Microsoft.Win32.RegistryKey
            Dim sVal As String

            ' The key is opened writable. If it is absent, OpenSubKey returns Nothing and the
            ' GetValue call throws, which lands in the Catch below and returns False.
            regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Ralrato\Warranty Information Reporting Enterprise", True)
            gsLicenseKey = regKey.GetValue("LicenseKey")
            gsCompanyName = regKey.GetValue("CompanyName")

            regKey.Close()

            ' The registry values are read before the web check runs.
            sVal = CheckLKThruWeb()

            Select Case sVal
                Case "NoWebAccess"
                    'Unable to reach the licensing webservice.
                    If ParseInfoFromLicenseKey() Then
                        AddLine("...License Key read from registry is valid", CLogTypeInfo)
                        AddLine("...CompanyName: " & gsCompanyName, CLogTypeInfo)
                        Return True
                    Else
                        AddLine("...License Key in registry is invalid.", CLogTypeError)
                        Return False
                    End If
                Case "Valid"
                    AddLine("...Ralrato Webservice returned that this LK is Valid", CLogTypeInfo)
                    Return True
                Case Else
                    'Either the LK is invalid or the account has run out of adds.
                    AddLine("...Velvofen webservice returned: " & sVal, CLogTypeWarning)
                    'by everything to else, this includes if LK is no longer valid
                    Return False
            End Select


        Catch ex As Exception
            AddLine("...There are no entries in the registry for WIRE Setup", CLogTypeInfo)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Places the picture at the client width minus 1.5 picture widths, which leaves half a picture
    ''' width as a right margin. For example, a client width of 624 and a picture width of 64 give
    ''' Left = 528. The other panels use the same rule.
    ''' </summary>
    Private Sub LoadLicense()
        DisplayPanel("pnlLic")
        picLic.Top = 4
        picLic.Left = Me.ClientSize.Width - picLic.Width * 1.5

    End Sub

    ''' <summary>
    ''' Sets the cancel flag before closing. Failure paths set gbError instead.
    ''' </summary>
    Private Sub cmdCancelLic_Click(sender As Object, e As EventArgs) Handles cmdCancelLic.Click
        gbCancel = True
        CloseApplication()
    End Sub

    ''' <summary>
    ''' Next is enabled only once a file picked in the dialog is confirmed to exist.
    ''' </summary>
    Private Sub cmdBrowseLic_Click(sender As Object, e As EventArgs) Handles cmdBrowseLic.Click
        Dim oDialog As New OpenFileDialog
        Dim sFile As String
        oDialog.Title = "Select the Warranty Information Reporting.lic file the contains the License Key."
        oDialog.FileName = "Warranty Information Reporting.lic"
        oDialog.Filter = "(*.lic)|*.lic"
        If oDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            sFile = oDialog.FileName
            If My.Computer.FileSystem.FileExists(sFile) Then
                txtKey.Text = sFile
                cmdNextLic.Enabled = True

            End If
        End If
    End Sub

    Private Sub cmdNextLic_Click(sender As Object, e As EventArgs) Handles cmdNextLic.Click
        ' InStr returns the 1-based position, and any nonzero value counts as True. "C:\A.LIC"
        ' gives 5, so any path containing ".lic" in any case passes.
        If InStr(txtKey.Text.ToUpper, ".LIC") Then
            If MsgBox("Are you sure you would like to import this file?", MsgBoxStyle.YesNo, "Warranty Information Reporting Enterprise") = MsgBoxResult.Yes Then
                gsLicenseFile = txtKey.Text
                Me.Cursor = Cursors.WaitCursor
                ' On failure, choosing Yes leaves the user on the license panel to pick another
                ' file.
                If ReadLicenseFile() Then
                    LoadTelemetry()
                Else
                    Me.Cursor = Cursors.Default
                    If MsgBox("License Key in License file is invalid. Would you like to enter another License Key?", MsgBoxStyle.YesNo, "Warranty Information Reporting Enterprise") = MsgBoxResult.No Then
                        gbError = True
                        CloseApplication()
                    End If
                End If
            End If
        Else
            Me.Cursor = Cursors.Default
            ' Answering No here closes the application without setting gbCancel or gbError.
            If MsgBox("Invalid License File.  Would you like to enter another License Key?", MsgBoxStyle.YesNo, "Warranty Information Reporting Enterprise") = MsgBoxResult.No Then
                CloseApplication()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A missing or unreadable disclosure file is only logged. The telemetry panel is shown either
    ''' way.
    ''' </summary>
    Private Sub LoadTelemetry()
        DisplayPanel("pnlTelemetry")
        Try
            rtbText.LoadFile(gsDIR & "\TelemetryDisclosure.rtf")
            Me.Cursor = Cursors.Default
            AddLine("Loaded Telemetry", CLogTypeInfo)
        Catch ex As Exception
            AddLine("Error in loading telemetry: " & ex.Message, CLogTypeError)
        End Try


    End Sub

    ''' <summary>
    ''' Exits directly, without setting gbCancel or going through CloseApplication.
    ''' </summary>
    Private Sub cmdCancelTele_Click(sender As Object, e As EventArgs) Handles cmdCancelTele.Click
        Application.Exit()
    End Sub

    Private Sub cmdBackTele_Click(sender As Object, e As EventArgs) Handles cmdBackTele.Click
        DisplayPanel("pnlLic")
    End Sub

    ''' <summary>
    ''' License info is written to the registry each time this Next is clicked, including after
    ''' coming back from the options panel.
    ''' </summary>
    Private Sub cmdNextTele_Click(sender As Object, e As EventArgs) Handles cmdNextTele.Click
        If chkTelemetry.Checked Then
            gbTelemetry = True
        Else
            gbTelemetry = False
        End If
        WriteLKInfoToReg()
        LoadOptions()


    End Sub

    Private Sub LoadOptions()
        DisplayPanel("pnlOptions")
        picOptions.Top = 4
        picOptions.Left = Me.ClientSize.Width - picOptions.Width * 1.5
    End Sub

    Private Sub cmdBackOptions_Click(sender As Object, e As EventArgs) Handles cmdBackOptions.Click
        DisplayPanel("pnlTelemetry")
    End Sub

    Private Sub cmdCancelOptions_Click(sender As Object, e As EventArgs) Handles cmdCancelOptions.Click
        gbCancel = True
        CloseApplication()
    End Sub

    ''' <summary>
    ''' Copies each option checkbox into its global flag and logs it. Report creation under RBAC is
    ''' the inverse of chkNoRBAC.
    ''' </summary>
    Private Sub cmdNextOptions_Click(sender As Object, e As EventArgs) Handles cmdNextOptions.Click
        gbUpdateClientSettings = chkClientSettings.Checked
        AddLine("...Update Client Settings: " & gbUpdateClientSettings.ToString, CLogTypeInfo)
        gbCreateBI = chkCreateBI.Checked
        AddLine("...Create BI Reports: " & gbCreateBI.ToString, CLogTypeInfo)
        gbCreateSSRS = chkCreateSSRS.Checked
        AddLine("...Create SSRS Reports: " & gbCreateSSRS.ToString, CLogTypeInfo)
        gbCreateRBA = Not chkNoRBAC.Checked
        AddLine("...Create RBAC Reports: " & gbCreateRBA.ToString, CLogTypeInfo)
        gbProxy = chkProxy.Checked
        AddLine("...Proxy Required: " & gbProxy.ToString, CLogTypeInfo)

        ' ReadXMLFile runs before LoadCollections, which opens msSQLConnectionString.
        ReadXMLFile()

        LoadCollections()
    End Sub

    ''' <summary>
    ''' Both the dictionary and the list are cleared first, so returning here through Back
    ''' re-queries without duplicating entries. A re-query also resets the checks to just the
    ''' default collection.
    ''' </summary>
    Private Sub LoadCollections()
        'POPULATE COLLECTIONS
        msSQL = "Select Coll.name, Coll.collectionID from dbo.v_Collection Coll Where Coll.CollectionType =2 Order by Coll.name"
        Dim iIndex As Integer
        Try
            moCollections.Clear()
            lstCollect.Items.Clear()
            Using oCon As New System.Data.SqlClient.SqlConnection(msSQLConnectionString)
                oCon.Open()
                Using oCmd As New System.Data.SqlClient.SqlCommand(msSQL, oCon)
                    Using oReader As System.Data.SqlClient.SqlDataReader = oCmd.ExecuteReader

                        While oReader.Read

                            If oReader.Item("name") IsNot DBNull.Value Then
                                ' A duplicate name makes Dictionary.Add throw, which goes to the
                                ' Catch and ends setup with gbError.
                                moCollections.Add(oReader.Item("name"), oReader.Item("collectionID"))
                                lstCollect.Items.Add(oReader.Item("name"))

                            End If
                        End While
                    End Using
                End Using
            End Using
            ' The named collection is pre-checked only if the query returned it.
            iIndex = lstCollect.Items.IndexOf("All Desktop and Server Clients")
            If iIndex > -1 Then
                lstCollect.SetItemChecked(iIndex, True)
            End If

            DisplayPanel("pnlCollection")
            picCollection.Top = 4
            picCollection.Left = Me.ClientSize.Width - picCollection.Width * 1.5

        Catch ex As Exception
            AddLine("Error in querying Collections: " & ex.Message, CLogTypeError)
            MsgBox("Error in querying Collections. See log file for details. Setup will not continue")
            gbError = True
            CloseApplication()
        End Try


    End Sub


    Private Sub btnBackCollect_Click(sender As Object, e As EventArgs) Handles btnBackCollect.Click
        LoadOptions()
    End Sub

    Private Sub btnCancelCollect_Click(sender As Object, e As EventArgs) Handles btnCancelCollect.Click
        gbCancel = True
        CloseApplication()
    End Sub

    ''' <summary>
    ''' Turns the checked names back into collection IDs through moCollections and saves them as an
    ''' array under "Collections". It then chooses the next panel: report info if BI or SSRS reports
    ''' are wanted, else proxy if one is required, else progress.
    ''' </summary>
    Private Sub btnNextCollect_Click(sender As Object, e As EventArgs) Handles btnNextCollect.Click
        'Put selected collectionIDs into the registry 
        Dim asCollect As New List(Of String)
        Dim sCollectID As String = ""

        Try
            AddLine("Collections selected: ", CLogTypeInfo)
            For Each sCheckItem In lstCollect.CheckedItems

                ' Every list item was added together with its dictionary key, so the lookup finds
                ' an ID for each checked name.
                moCollections.TryGetValue(sCheckItem, sCollectID)
                asCollect.Add(sCollectID)
                AddLine("..." + sCheckItem, CLogTypeInfo)

            Next
            ' With nothing checked, OK stays on this panel and Cancel ends setup.
            If asCollect.Count = 0 Then
                If MsgBox("To continue, please select at least one collection", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                    AddLine("The user cancelled out of the setup. ", CLogTypeWarning)
                    gbCancel = True
                    CloseApplication()
                End If
                Exit Sub
            End If

            Dim sCollections As String() = asCollect.ToArray()
            AddArrayToRegistry("Collections", sCollections)
            If gbCreateBI Or gbCreateSSRS Then
                'If SSRS reports are created then load SSRS Info. If CreateBI Reports is selected then create BI reports
                LoadReportInfo()
            ElseIf gbProxy Then
                'If SSRS reports are NOT created then load Proxy Info
                LoadProxy()
            Else
                'Neither BI or SSRS reports are created, and therefore, no need for SRSConnnect info
                LoadProgress()
            End If

        Catch ex As Exception
            AddLine("Error in btnNextCollect: " & ex.Message, CLogTypeError)
            MsgBox("Error in Collections. See log file for details. Setup will not continue")
            gbError = True
            CloseApplication()
        End Try

    End Sub
    ''' <summary>
    ''' Fills the report target list from gsReportServerURI with every entry checked. The folder box
    ''' is preset to the current folder plus "/WIRE", which RemoveFolder later splits off again.
    ''' </summary>
    Private Sub LoadReportInfo()
        'SRS URL is already determined.
        'A Report DataSource is possible if the report database is installed on a 2nd server AND SSRS is installed on the primary server
        'Remote database/SSRS installed on 2nd server is only possible on CB and R2 and you have less than 150 Endpoints AND ANY configmgr SQL point that has a SQL PORT defined
        'So if you have a ConfigMgr SQL point database setu up on one of the CAS servers or Primary sites but you install Reporting Database on a different remote 2nd database, the report databasesource should be able to be ChangeD to DBA_Active=1 for the remote server
        Try
            lstSRSConnect.Items.Clear()

            For Each sRSURI As String In gsReportServerURI
                lstSRSConnect.Items.Add(sRSURI)
            Next
            For iIndex = 0 To lstSRSConnect.Items.Count - 1
                lstSRSConnect.SetItemChecked(iIndex, True)
            Next

            txtSRSFolder.Text = gsSRSFolder & "/WIRE"
            txtPort.Text = gsPort

        Catch ex As Exception
            AddLine("Error in LoadReportInfo: " & ex.Message, CLogTypeError)
        End Try
        ' The panel is shown even if filling it failed.
        DisplayPanel("pnlReport")
        picReport.Top = 4
        picReport.Left = Me.ClientSize.Width - picReport.Width * 1.5
    End Sub
    Private Sub cmdCancelReport_Click(sender As Object, e As EventArgs) Handles cmdCancelReport.Click
        gbCancel = True
        CloseApplication()
    End Sub


    Private Sub cmdBackReport_Click(sender As Object, e As EventArgs) Handles cmdBackReport.Click
        LoadCollections()
    End Sub

    ''' <summary>
    ''' Each checked target X becomes X/ReportService2010.asmx in gsSRSConnect. The log line reads
    ''' back the entry just added at the same index.
    ''' </summary>
    Private Sub cmdNextReport_Click(sender As Object, e As EventArgs) Handles cmdNextReport.Click
        Dim iIndex As Integer
        Dim bAtLeastOne As Boolean = False
        Try
            ' The checked targets are taken afresh each time Next is clicked.
            gsSRSConnect.Clear()
            For iIndex = 0 To lstSRSConnect.CheckedItems.Count - 1
                gsSRSConnect.Add(lstSRSConnect.CheckedItems(iIndex) + "/ReportService2010.asmx")
                AddLine("SRS Connect: " & gsSRSConnect.Item(iIndex), CLogTypeInfo)
                bAtLeastOne = True
            Next

            If Not bAtLeastOne Then
                MsgBox("At least one reporting point must be selected to continue.")
                Exit Sub
            End If

            ' The folder text is saved before RemoveFolder splits it into parent folder and folder
            ' name.
            gsSRSFolder = txtSRSFolder.Text
            gsPort = txtPort.Text

            'Removes Folder
            RemoveFolder()

            If gbProxy Then
                LoadProxy()
            Else
                LoadProgress()
            End If

        Catch ex As Exception
            AddLine("Error in cmdNextReport: " & ex.Message, CLogTypeError)
        End Try

    End Sub

    ''' <summary>
    ''' Splits gsSRSFolder at its last "/". For example, "/Finance/WIRE" gives gsSRSFolder
    ''' "/Finance" and gsWIREFolderName "WIRE". With no "/", pos is -1 and Substring throws, which
    ''' sets gbError.
    ''' </summary>
    Private Sub RemoveFolder()
        'If there is a folder at the end of the Report URI, remove it
        Try
            Dim sURL As String = gsSRSFolder


            Dim pos As Integer = sURL.LastIndexOf("/")
            gsSRSFolder = sURL.Substring(0, pos)
            gsWIREFolderName = sURL.Substring(pos + 1)

        Catch ex As Exception
            AddLine("Error in Remove Folder: " & ex.Message, CLogTypeError)
            gbError = True
        End Try
    End Sub

    Private Sub LoadProxy()
        DisplayPanel("pnlProxy")
        picProxy.Top = 4
        picProxy.Left = Me.ClientSize.Width - picProxy.Width * 1.5
    End Sub

    Private Sub cmdCancelProxy_Click(sender As Object, e As EventArgs) Handles cmdCancelProxy.Click
        gbCancel = True
        CloseApplication()
    End Sub

    ''' <summary>
    ''' Goes straight back to the report panel without reloading it.
    ''' </summary>
    Private Sub cmdBackProxy_Click(sender As Object, e As EventArgs) Handles cmdBackProxy.Click
        DisplayPanel("pnlReport")
    End Sub

    Private Sub cmdNextProxy_Click(sender As Object, e As EventArgs) Handles cmdNextProxy.Click
        ' An empty URL is accepted. Otherwise the check is case-sensitive, so "https..." passes
        ' and "HTTP..." does not.
        If txtProxyURL.Text <> "" AndAlso Not txtProxyURL.Text.StartsWith("http", StringComparison.Ordinal) Then
            MsgBox("Please ensure the Proxy URL has the http prefix.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Warranty Information Reporting Setup")
            Exit Sub
        End If

        gsProxyURL = txtProxyURL.Text
        gsProxyUser = txtProxyUser.Text
        gsProxyPassword = txtProxyPassword.Text
        ' The proxy settings are saved before setup runs.
        SaveProxyToProcessorConfig()
        LoadProgress()

    End Sub

    ''' <summary>
    ''' Allows 30 progress steps per report target, so 2 targets give a maximum of 60. If no target
    ''' was chosen, the maximum is 0.
    ''' </summary>
    Private Sub LoadProgress()
        prgBar.Maximum = 30 * gsSRSConnect.Count
        lnkLog.Text = gsLogFileName
        lnkLog.Refresh()
        DisplayPanel("pnlProgress")
        picProgress.Top = 4
        picProgress.Left = Me.ClientSize.Width - picProgress.Width * 1.5

        ' Setup starts as soon as the progress panel is shown.
        RunSetup()
    End Sub

    Private Sub cmdCancelProgress_Click(sender As Object, e As EventArgs) Handles cmdCancelProgress.Click
        gbCancel = True
        CloseApplication()
    End Sub

    ''' <summary>
    ''' Sets the bar to the current counter, then advances the counter. With a maximum of 60, the
    ''' 62nd call sets 61, which is out of range, and that exception is swallowed along with any
    ''' other.
    ''' </summary>
    Public Sub IncrementProgress(sText As String)
        Try
            prgBar.Value = miProgressValue
            miProgressValue += 1
            txtReportProgress.Text = sText
            ' Refresh repaints the form and the text right away, so each step is visible as soon
            ' as it is reported.
            Me.Refresh()
            txtReportProgress.Refresh()
        Catch ex As Exception
            'Errors out if Testing
        End Try
    End Sub

    Private Sub lnkLog_Click(sender As Object, e As EventArgs) Handles lnkLog.Click
        'Open Log File

        System.Diagnostics.Process.Start(lnkLog.Text)

    End Sub

    ''' <summary>
    ''' Shows the completion panel with the log path, then warns about a manual step when more than
    ''' one report server URI exists.
    ''' </summary>
    Public Sub LoadComplete()
        lblLog.Text = "Your Log file is located at: " & gsLogFileName
        DisplayPanel("pnlComplete")
        picComplete.Top = 4
        picComplete.Left = Me.ClientSize.Width - picComplete.Width * 1.5
        Try
            ' iCount is Count − 1, so the warning shows for two or more report server URIs.
            Dim iCount = gsReportServerURI.Count - 1
            If iCount > 0 Then
                'If there is more than 1 reporting point, then MSFT requires a manual step to edit the sSQLCommand file (I think because of the dbname) 

                MsgBox("A remote reporting point has been detected. A manual step is required to ensure that the Computer Details report works correctly. Please refer to the documentation for more details.", MsgBoxStyle.SystemModal, "Warning")

            End If
        Catch ex As Exception
            'Nothing selected. Don't do anything
        End Try

    End Sub

    ''' <summary>
    ''' Finish closes without setting gbCancel or gbError.
    ''' </summary>
    Private Sub cmdFinish_Click(sender As Object, e As EventArgs) Handles cmdFinish.Click
        CloseApplication()
    End Sub


    Private Sub cmdOpen_Click(sender As Object, e As EventArgs) Handles cmdOpen.Click
        ' On Linux the desktop's xdg-open opens it (Mono starts only programs), by its path with "/".
        If Environment.OSVersion.Platform = PlatformID.Unix Then System.Diagnostics.Process.Start("xdg-open", "'" & gsLogFileName.Replace("\", "/") & "'") Else System.Diagnostics.Process.Start(gsLogFileName)
    End Sub


End Class
