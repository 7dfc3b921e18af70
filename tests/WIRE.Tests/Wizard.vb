Imports System.Collections.Concurrent
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Runs WIRESetup's own code in this process as the wizard runs it: on one UI thread (under Xvfb),
''' with every message box answered as a user would and its text kept, and a test's hand on each
''' dialog the code shows.
''' </summary>
Public Module Wizard
    Public ReadOnly SetupAssembly As Assembly = Assembly.LoadFrom(Path.Combine(If(File.Exists(Path.Combine(TestFolder, "WIRESetup.exe")), TestFolder, Path.Combine(RepoRoot, "WIRE", "Setup")), "WIRESetup.exe"))
    Private ReadOnly moModule As Type = SetupAssembly.GetType("WIRE_Setup.SetupModule")
    ''' <summary>Where this assembly runs from: beside WIRESetup.exe in a test's install copy.</summary>
    Private ReadOnly Property TestFolder As String
        Get
            Return Path.GetDirectoryName(New Uri(GetType(Wizard).Assembly.CodeBase).LocalPath)
        End Get
    End Property

    Private Const AnyMember As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.Instance

    ''' <summary>The texts of the message boxes shown, in order.</summary>
    Public ReadOnly Messages As New List(Of String)
    Private moAnswers As New Queue(Of DialogResult)
    Private moOnDialog As Action(Of Form)
    Private moDialogError As Exception
    Private ReadOnly moHandled As New HashSet(Of Form)
    Private ReadOnly moWork As New BlockingCollection(Of Action)
    Private moThread As Thread

    ''' <summary>
    ''' Runs oAction on the UI thread and waits for it. Message boxes get aeAnswers in turn, then OK;
    ''' any other dialog, once shown, is handed to oOnDialog.
    ''' </summary>
    Public Sub OnUi(oAction As Action, Optional aeAnswers As DialogResult() = Nothing, Optional oOnDialog As Action(Of Form) = Nothing)
        If moThread Is Nothing Then
            moThread = New Thread(Sub()
                                      Dim oTimer As New Windows.Forms.Timer With {.Interval = 100}
                                      AddHandler oTimer.Tick, AddressOf Respond
                                      oTimer.Start()
                                      For Each oWork As Action In moWork.GetConsumingEnumerable()
                                          oWork()
                                      Next
                                  End Sub)
            moThread.SetApartmentState(ApartmentState.STA)
            moThread.IsBackground = True
            moThread.Start()
        End If
        Messages.Clear()
        moAnswers = New Queue(Of DialogResult)(If(aeAnswers, {}))
        moOnDialog = oOnDialog
        moDialogError = Nothing
        Dim oError As Exception = Nothing
        Using oDone As New ManualResetEventSlim
            moWork.Add(Sub()
                           Try
                               oAction()
                           Catch ex As TargetInvocationException
                               oError = ex.InnerException
                           Catch ex As Exception
                               oError = ex
                           End Try
                           oDone.Set()
                       End Sub)
            If Not oDone.Wait(TimeSpan.FromMinutes(5)) Then Throw New TimeoutException("The wizard did not finish: " & String.Join(" | ", Messages))
        End Using
        oError = If(oError, moDialogError)
        If oError IsNot Nothing Then Throw New Exception(oError.ToString)
    End Sub

    Private Sub Respond(sender As Object, e As EventArgs)
        moHandled.RemoveWhere(Function(f) Not f.Visible)
        Dim oForms As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList
        ' While a message box is up, the form below it may still be loading.
        If oForms.Any(Function(f) f.GetType.Name = "MessageBoxForm") Then oForms = oForms.Where(Function(f) f.GetType.Name = "MessageBoxForm").ToList
        For Each oForm As Form In oForms
            If Not oForm.Visible OrElse Not oForm.Modal OrElse moHandled.Contains(oForm) Then Continue For
            moHandled.Add(oForm)
            If oForm.GetType.Name = "MessageBoxForm" Then
                Messages.Add(CStr(oForm.GetType.GetField("msgbox_text", AnyMember).GetValue(oForm)))
                oForm.DialogResult = If(moAnswers.Count > 0, moAnswers.Dequeue, DialogResult.OK)
            ElseIf moOnDialog IsNot Nothing Then
                ' After this tick: the timer does not tick while its own handler runs.
                Dim oOnDialog As Action(Of Form) = moOnDialog
                oForm.BeginInvoke(Sub()
                                      Try
                                          oOnDialog(oForm)
                                      Catch ex As Exception
                                          ' The test's hand failed: the dialog is closed so that the test ends.
                                          moDialogError = ex
                                          oForm.Close()
                                      End Try
                                  End Sub)
            End If
        Next
    End Sub

    ''' <summary>A member of SetupModule: a variable's value, or what a procedure returns.</summary>
    Public Function Setup(sName As String, ParamArray aoArgs As Object()) As Object
        Dim oField As FieldInfo = moModule.GetField(sName, AnyMember)
        If oField IsNot Nothing Then Return oField.GetValue(Nothing)
        Return moModule.GetMethods(AnyMember).Single(Function(m) m.Name = sName AndAlso m.GetParameters.Length = aoArgs.Length).Invoke(Nothing, aoArgs)
    End Function

    Public Sub SetSetup(sName As String, oValue As Object)
        moModule.GetField(sName, AnyMember).SetValue(Nothing, oValue)
    End Sub

    ''' <summary>A control of a form, by name.</summary>
    Public Function Find(Of T As Control)(oForm As Form, sName As String) As T
        Return CType(oForm.Controls.Find(sName, True).Single, T)
    End Function

    Public Sub Click(oForm As Form, sButton As String)
        Find(Of Button)(oForm, sButton).PerformClick()
    End Sub

    ''' <summary>Calls a form's own procedure, such as a button's handler or a panel loader.</summary>
    Public Function CallForm(oForm As Form, sName As String, ParamArray aoArgs As Object()) As Object
        Return oForm.GetType.GetMethod(sName, AnyMember).Invoke(oForm, aoArgs)
    End Function

    ''' <summary>The visible panel of frmMain.</summary>
    Public Function VisiblePanel(oForm As Form) As String
        Return oForm.Controls.OfType(Of Panel).Where(Function(p) p.Visible).Select(Function(p) p.Name).FirstOrDefault
    End Function

    ''' <summary>The wizard's default instance of frmMain, as SetupModule reaches it.</summary>
    Public ReadOnly Property MainForm As Form
        Get
            Dim oForms As Object = SetupAssembly.GetType("WIRE_Setup.My.MyProject").GetProperty("Forms", AnyMember).GetValue(Nothing)
            Return CType(oForms.GetType.GetProperty("frmMain", AnyMember).GetValue(oForms), Form)
        End Get
    End Property

    ''' <summary>
    ''' Seeds the site stand-in in sRoot, as stubs/Site does, with the SQL Server stand-in of the
    ''' tests on port 14334, and points the SMS Provider stand-in at its data file.
    ''' </summary>
    Public Sub SeedSite(sRoot As String)
        Assert.Equal(0, Run(Path.Combine(RepoRoot, "stubs", "Site", "bin", "Debug", "net48", "Site.exe"), sRoot, sRoot, "14334"))
        Dim oConfig As Configuration.Configuration = Configuration.ConfigurationManager.OpenExeConfiguration(Configuration.ConfigurationUserLevel.None)
        oConfig.AppSettings.Settings.Remove("WMIDataFile")
        oConfig.AppSettings.Settings.Add("WMIDataFile", Path.Combine(sRoot, "wmi.xml"))
        oConfig.Save()
    End Sub
End Module
