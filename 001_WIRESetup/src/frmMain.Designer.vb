<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.pnlLoad = New System.Windows.Forms.Panel()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.pnlLic = New System.Windows.Forms.Panel()
        Me.picLic = New System.Windows.Forms.PictureBox()
        Me.cmdCancelLic = New System.Windows.Forms.Button()
        Me.cmdBrowseLic = New System.Windows.Forms.Button()
        Me.txtKey = New System.Windows.Forms.TextBox()
        Me.lblCompany = New System.Windows.Forms.Label()
        Me.cmdNextLic = New System.Windows.Forms.Button()
        Me.pnlTelemetry = New System.Windows.Forms.Panel()
        Me.chkTelemetry = New System.Windows.Forms.CheckBox()
        Me.cmdCancelTele = New System.Windows.Forms.Button()
        Me.cmdNextTele = New System.Windows.Forms.Button()
        Me.cmdBackTele = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.rtbText = New System.Windows.Forms.RichTextBox()
        Me.pnlOptions = New System.Windows.Forms.Panel()
        Me.chkCreateBI = New System.Windows.Forms.CheckBox()
        Me.chkNoRBAC = New System.Windows.Forms.CheckBox()
        Me.chkProxy = New System.Windows.Forms.CheckBox()
        Me.picOptions = New System.Windows.Forms.PictureBox()
        Me.chkCreateSSRS = New System.Windows.Forms.CheckBox()
        Me.chkClientSettings = New System.Windows.Forms.CheckBox()
        Me.cmdCancelOptions = New System.Windows.Forms.Button()
        Me.cmdNextOptions = New System.Windows.Forms.Button()
        Me.cmdBackOptions = New System.Windows.Forms.Button()
        Me.pnlReport = New System.Windows.Forms.Panel()
        Me.lstSRSConnect = New System.Windows.Forms.CheckedListBox()
        Me.txtSRSFolder = New System.Windows.Forms.TextBox()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.picReport = New System.Windows.Forms.PictureBox()
        Me.cmdCancelReport = New System.Windows.Forms.Button()
        Me.cmdNextReport = New System.Windows.Forms.Button()
        Me.cmdBackReport = New System.Windows.Forms.Button()
        Me.pnlProxy = New System.Windows.Forms.Panel()
        Me.txtProxyUser = New System.Windows.Forms.TextBox()
        Me.txtProxyPassword = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblProxyPassword = New System.Windows.Forms.Label()
        Me.lblProxyUserName = New System.Windows.Forms.Label()
        Me.lblProxyURL = New System.Windows.Forms.Label()
        Me.txtProxyURL = New System.Windows.Forms.TextBox()
        Me.cmdCancelProxy = New System.Windows.Forms.Button()
        Me.cmdNextProxy = New System.Windows.Forms.Button()
        Me.cmdBackProxy = New System.Windows.Forms.Button()
        Me.picProxy = New System.Windows.Forms.PictureBox()
        Me.pnlProgress = New System.Windows.Forms.Panel()
        Me.lnkLog = New System.Windows.Forms.LinkLabel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtReportProgress = New System.Windows.Forms.TextBox()
        Me.picProgress = New System.Windows.Forms.PictureBox()
        Me.cmdCancelProgress = New System.Windows.Forms.Button()
        Me.prgBar = New System.Windows.Forms.ProgressBar()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.pnlComplete = New System.Windows.Forms.Panel()
        Me.lblLog = New System.Windows.Forms.Label()
        Me.picComplete = New System.Windows.Forms.PictureBox()
        Me.cmdOpen = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmdFinish = New System.Windows.Forms.Button()
        Me.pnlCollection = New System.Windows.Forms.Panel()
        Me.lstCollect = New System.Windows.Forms.CheckedListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.picCollection = New System.Windows.Forms.PictureBox()
        Me.btnCancelCollect = New System.Windows.Forms.Button()
        Me.btnNextCollect = New System.Windows.Forms.Button()
        Me.btnBackCollect = New System.Windows.Forms.Button()
        Me.pnlLoad.SuspendLayout()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLic.SuspendLayout()
        CType(Me.picLic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTelemetry.SuspendLayout()
        Me.pnlOptions.SuspendLayout()
        CType(Me.picOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlReport.SuspendLayout()
        CType(Me.picReport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlProxy.SuspendLayout()
        CType(Me.picProxy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlProgress.SuspendLayout()
        CType(Me.picProgress, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlComplete.SuspendLayout()
        CType(Me.picComplete, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCollection.SuspendLayout()
        CType(Me.picCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlLoad
        '
        Me.pnlLoad.BackgroundImage = CType(resources.GetObject("pnlLoad.BackgroundImage"), System.Drawing.Image)
        Me.pnlLoad.Controls.Add(Me.PictureBox7)
        Me.pnlLoad.Location = New System.Drawing.Point(12, 429)
        Me.pnlLoad.Name = "pnlLoad"
        Me.pnlLoad.Size = New System.Drawing.Size(50, 50)
        Me.pnlLoad.TabIndex = 99
        '
        'PictureBox7
        '
        Me.PictureBox7.Image = CType(resources.GetObject("PictureBox7.Image"), System.Drawing.Image)
        Me.PictureBox7.Location = New System.Drawing.Point(36, 116)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(509, 144)
        Me.PictureBox7.TabIndex = 1
        Me.PictureBox7.TabStop = False
        '
        'pnlLic
        '
        Me.pnlLic.Controls.Add(Me.picLic)
        Me.pnlLic.Controls.Add(Me.cmdCancelLic)
        Me.pnlLic.Controls.Add(Me.cmdBrowseLic)
        Me.pnlLic.Controls.Add(Me.txtKey)
        Me.pnlLic.Controls.Add(Me.lblCompany)
        Me.pnlLic.Controls.Add(Me.cmdNextLic)
        Me.pnlLic.Location = New System.Drawing.Point(86, 432)
        Me.pnlLic.Name = "pnlLic"
        Me.pnlLic.Size = New System.Drawing.Size(50, 50)
        Me.pnlLic.TabIndex = 100
        Me.pnlLic.Visible = False
        '
        'picLic
        '
        Me.picLic.Image = CType(resources.GetObject("picLic.Image"), System.Drawing.Image)
        Me.picLic.Location = New System.Drawing.Point(474, 16)
        Me.picLic.Name = "picLic"
        Me.picLic.Size = New System.Drawing.Size(58, 49)
        Me.picLic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picLic.TabIndex = 97
        Me.picLic.TabStop = False
        '
        'cmdCancelLic
        '
        Me.cmdCancelLic.BackColor = System.Drawing.Color.White
        Me.cmdCancelLic.Location = New System.Drawing.Point(489, 280)
        Me.cmdCancelLic.Name = "cmdCancelLic"
        Me.cmdCancelLic.Size = New System.Drawing.Size(57, 22)
        Me.cmdCancelLic.TabIndex = 96
        Me.cmdCancelLic.Text = "Cancel"
        Me.cmdCancelLic.UseVisualStyleBackColor = False
        '
        'cmdBrowseLic
        '
        Me.cmdBrowseLic.BackColor = System.Drawing.Color.White
        Me.cmdBrowseLic.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseLic.Location = New System.Drawing.Point(248, 244)
        Me.cmdBrowseLic.Name = "cmdBrowseLic"
        Me.cmdBrowseLic.Size = New System.Drawing.Size(83, 21)
        Me.cmdBrowseLic.TabIndex = 95
        Me.cmdBrowseLic.Text = "Browse"
        Me.cmdBrowseLic.UseVisualStyleBackColor = False
        '
        'txtKey
        '
        Me.txtKey.Enabled = False
        Me.txtKey.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtKey.Location = New System.Drawing.Point(74, 156)
        Me.txtKey.Multiline = True
        Me.txtKey.Name = "txtKey"
        Me.txtKey.Size = New System.Drawing.Size(421, 50)
        Me.txtKey.TabIndex = 94
        '
        'lblCompany
        '
        Me.lblCompany.AutoSize = True
        Me.lblCompany.Font = New System.Drawing.Font("Times New Roman", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompany.Location = New System.Drawing.Point(207, 106)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.Size = New System.Drawing.Size(174, 17)
        Me.lblCompany.TabIndex = 93
        Me.lblCompany.Text = "Import License Key File:"
        '
        'cmdNextLic
        '
        Me.cmdNextLic.BackColor = System.Drawing.Color.White
        Me.cmdNextLic.Enabled = False
        Me.cmdNextLic.Location = New System.Drawing.Point(426, 280)
        Me.cmdNextLic.Name = "cmdNextLic"
        Me.cmdNextLic.Size = New System.Drawing.Size(57, 22)
        Me.cmdNextLic.TabIndex = 92
        Me.cmdNextLic.Text = "Next"
        Me.cmdNextLic.UseVisualStyleBackColor = False
        '
        'pnlTelemetry
        '
        Me.pnlTelemetry.Controls.Add(Me.chkTelemetry)
        Me.pnlTelemetry.Controls.Add(Me.cmdCancelTele)
        Me.pnlTelemetry.Controls.Add(Me.cmdNextTele)
        Me.pnlTelemetry.Controls.Add(Me.cmdBackTele)
        Me.pnlTelemetry.Controls.Add(Me.Label8)
        Me.pnlTelemetry.Controls.Add(Me.rtbText)
        Me.pnlTelemetry.Location = New System.Drawing.Point(161, 429)
        Me.pnlTelemetry.Name = "pnlTelemetry"
        Me.pnlTelemetry.Size = New System.Drawing.Size(50, 50)
        Me.pnlTelemetry.TabIndex = 101
        Me.pnlTelemetry.Visible = False
        '
        'chkTelemetry
        '
        Me.chkTelemetry.AutoSize = True
        Me.chkTelemetry.Checked = True
        Me.chkTelemetry.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTelemetry.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTelemetry.Location = New System.Drawing.Point(21, 317)
        Me.chkTelemetry.Name = "chkTelemetry"
        Me.chkTelemetry.Size = New System.Drawing.Size(124, 17)
        Me.chkTelemetry.TabIndex = 152
        Me.chkTelemetry.Text = "Allow Telemetry data"
        Me.chkTelemetry.UseVisualStyleBackColor = True
        '
        'cmdCancelTele
        '
        Me.cmdCancelTele.BackColor = System.Drawing.Color.White
        Me.cmdCancelTele.Location = New System.Drawing.Point(501, 317)
        Me.cmdCancelTele.Name = "cmdCancelTele"
        Me.cmdCancelTele.Size = New System.Drawing.Size(57, 22)
        Me.cmdCancelTele.TabIndex = 151
        Me.cmdCancelTele.Text = "Cancel"
        Me.cmdCancelTele.UseVisualStyleBackColor = False
        '
        'cmdNextTele
        '
        Me.cmdNextTele.BackColor = System.Drawing.Color.White
        Me.cmdNextTele.Location = New System.Drawing.Point(438, 317)
        Me.cmdNextTele.Name = "cmdNextTele"
        Me.cmdNextTele.Size = New System.Drawing.Size(57, 22)
        Me.cmdNextTele.TabIndex = 150
        Me.cmdNextTele.Text = "Next"
        Me.cmdNextTele.UseVisualStyleBackColor = False
        '
        'cmdBackTele
        '
        Me.cmdBackTele.BackColor = System.Drawing.Color.White
        Me.cmdBackTele.Location = New System.Drawing.Point(375, 317)
        Me.cmdBackTele.Name = "cmdBackTele"
        Me.cmdBackTele.Size = New System.Drawing.Size(57, 22)
        Me.cmdBackTele.TabIndex = 149
        Me.cmdBackTele.Text = "Back"
        Me.cmdBackTele.UseVisualStyleBackColor = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(19, 20)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(153, 13)
        Me.Label8.TabIndex = 148
        Me.Label8.Text = "Diagnostic and Telemetry Data"
        '
        'rtbText
        '
        Me.rtbText.Location = New System.Drawing.Point(19, 46)
        Me.rtbText.Name = "rtbText"
        Me.rtbText.Size = New System.Drawing.Size(539, 265)
        Me.rtbText.TabIndex = 147
        Me.rtbText.Text = ""
        '
        'pnlOptions
        '
        Me.pnlOptions.Controls.Add(Me.chkCreateBI)
        Me.pnlOptions.Controls.Add(Me.chkNoRBAC)
        Me.pnlOptions.Controls.Add(Me.chkProxy)
        Me.pnlOptions.Controls.Add(Me.picOptions)
        Me.pnlOptions.Controls.Add(Me.chkCreateSSRS)
        Me.pnlOptions.Controls.Add(Me.chkClientSettings)
        Me.pnlOptions.Controls.Add(Me.cmdCancelOptions)
        Me.pnlOptions.Controls.Add(Me.cmdNextOptions)
        Me.pnlOptions.Controls.Add(Me.cmdBackOptions)
        Me.pnlOptions.Location = New System.Drawing.Point(230, 431)
        Me.pnlOptions.Name = "pnlOptions"
        Me.pnlOptions.Size = New System.Drawing.Size(50, 50)
        Me.pnlOptions.TabIndex = 102
        '
        'chkCreateBI
        '
        Me.chkCreateBI.AutoSize = True
        Me.chkCreateBI.BackColor = System.Drawing.Color.Transparent
        Me.chkCreateBI.Checked = True
        Me.chkCreateBI.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCreateBI.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCreateBI.Location = New System.Drawing.Point(21, 207)
        Me.chkCreateBI.Name = "chkCreateBI"
        Me.chkCreateBI.Size = New System.Drawing.Size(198, 23)
        Me.chkCreateBI.TabIndex = 127
        Me.chkCreateBI.Text = "Create Power BI Reports"
        Me.chkCreateBI.UseVisualStyleBackColor = False
        '
        'chkNoRBAC
        '
        Me.chkNoRBAC.AutoSize = True
        Me.chkNoRBAC.Checked = True
        Me.chkNoRBAC.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNoRBAC.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNoRBAC.Location = New System.Drawing.Point(48, 153)
        Me.chkNoRBAC.Name = "chkNoRBAC"
        Me.chkNoRBAC.Size = New System.Drawing.Size(264, 18)
        Me.chkNoRBAC.TabIndex = 126
        Me.chkNoRBAC.Text = "Do not create RBA Reports (CM12R2/CMCB only)"
        Me.chkNoRBAC.UseVisualStyleBackColor = True
        '
        'chkProxy
        '
        Me.chkProxy.AutoSize = True
        Me.chkProxy.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkProxy.Location = New System.Drawing.Point(21, 260)
        Me.chkProxy.Name = "chkProxy"
        Me.chkProxy.Size = New System.Drawing.Size(133, 23)
        Me.chkProxy.TabIndex = 125
        Me.chkProxy.Text = "Proxy Required"
        Me.chkProxy.UseVisualStyleBackColor = True
        '
        'picOptions
        '
        Me.picOptions.Image = CType(resources.GetObject("picOptions.Image"), System.Drawing.Image)
        Me.picOptions.Location = New System.Drawing.Point(498, 3)
        Me.picOptions.Name = "picOptions"
        Me.picOptions.Size = New System.Drawing.Size(58, 49)
        Me.picOptions.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picOptions.TabIndex = 122
        Me.picOptions.TabStop = False
        '
        'chkCreateSSRS
        '
        Me.chkCreateSSRS.AutoSize = True
        Me.chkCreateSSRS.BackColor = System.Drawing.Color.Transparent
        Me.chkCreateSSRS.Checked = True
        Me.chkCreateSSRS.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCreateSSRS.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCreateSSRS.Location = New System.Drawing.Point(21, 127)
        Me.chkCreateSSRS.Name = "chkCreateSSRS"
        Me.chkCreateSSRS.Size = New System.Drawing.Size(409, 23)
        Me.chkCreateSSRS.TabIndex = 121
        Me.chkCreateSSRS.Text = "Create Reports (SQL Server Reporting Services - SSRS)"
        Me.chkCreateSSRS.UseVisualStyleBackColor = False
        '
        'chkClientSettings
        '
        Me.chkClientSettings.AutoSize = True
        Me.chkClientSettings.Checked = True
        Me.chkClientSettings.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkClientSettings.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkClientSettings.Location = New System.Drawing.Point(21, 64)
        Me.chkClientSettings.Name = "chkClientSettings"
        Me.chkClientSettings.Size = New System.Drawing.Size(178, 23)
        Me.chkClientSettings.TabIndex = 120
        Me.chkClientSettings.Text = "Update Client Settings"
        Me.chkClientSettings.UseVisualStyleBackColor = True
        '
        'cmdCancelOptions
        '
        Me.cmdCancelOptions.BackColor = System.Drawing.Color.White
        Me.cmdCancelOptions.Location = New System.Drawing.Point(532, 305)
        Me.cmdCancelOptions.Name = "cmdCancelOptions"
        Me.cmdCancelOptions.Size = New System.Drawing.Size(57, 22)
        Me.cmdCancelOptions.TabIndex = 116
        Me.cmdCancelOptions.Text = "Cancel"
        Me.cmdCancelOptions.UseVisualStyleBackColor = False
        '
        'cmdNextOptions
        '
        Me.cmdNextOptions.BackColor = System.Drawing.Color.White
        Me.cmdNextOptions.Location = New System.Drawing.Point(469, 305)
        Me.cmdNextOptions.Name = "cmdNextOptions"
        Me.cmdNextOptions.Size = New System.Drawing.Size(57, 22)
        Me.cmdNextOptions.TabIndex = 115
        Me.cmdNextOptions.Text = "Next"
        Me.cmdNextOptions.UseVisualStyleBackColor = False
        '
        'cmdBackOptions
        '
        Me.cmdBackOptions.BackColor = System.Drawing.Color.White
        Me.cmdBackOptions.Location = New System.Drawing.Point(406, 305)
        Me.cmdBackOptions.Name = "cmdBackOptions"
        Me.cmdBackOptions.Size = New System.Drawing.Size(57, 22)
        Me.cmdBackOptions.TabIndex = 114
        Me.cmdBackOptions.Text = "Back"
        Me.cmdBackOptions.UseVisualStyleBackColor = False
        '
        'pnlReport
        '
        Me.pnlReport.Controls.Add(Me.lstSRSConnect)
        Me.pnlReport.Controls.Add(Me.txtSRSFolder)
        Me.pnlReport.Controls.Add(Me.txtPort)
        Me.pnlReport.Controls.Add(Me.Label3)
        Me.pnlReport.Controls.Add(Me.Label1)
        Me.pnlReport.Controls.Add(Me.Label4)
        Me.pnlReport.Controls.Add(Me.picReport)
        Me.pnlReport.Controls.Add(Me.cmdCancelReport)
        Me.pnlReport.Controls.Add(Me.cmdNextReport)
        Me.pnlReport.Controls.Add(Me.cmdBackReport)
        Me.pnlReport.Location = New System.Drawing.Point(367, 428)
        Me.pnlReport.Name = "pnlReport"
        Me.pnlReport.Size = New System.Drawing.Size(50, 50)
        Me.pnlReport.TabIndex = 103
        '
        'lstSRSConnect
        '
        Me.lstSRSConnect.FormattingEnabled = True
        Me.lstSRSConnect.Location = New System.Drawing.Point(8, 69)
        Me.lstSRSConnect.Name = "lstSRSConnect"
        Me.lstSRSConnect.Size = New System.Drawing.Size(492, 79)
        Me.lstSRSConnect.TabIndex = 150
        '
        'txtSRSFolder
        '
        Me.txtSRSFolder.Location = New System.Drawing.Point(8, 208)
        Me.txtSRSFolder.Name = "txtSRSFolder"
        Me.txtSRSFolder.Size = New System.Drawing.Size(496, 20)
        Me.txtSRSFolder.TabIndex = 149
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(9, 274)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(95, 20)
        Me.txtPort.TabIndex = 148
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(6, 256)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 15)
        Me.Label3.TabIndex = 147
        Me.Label3.Text = "SQL Port:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 190)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 15)
        Me.Label1.TabIndex = 146
        Me.Label1.Text = "Report Folder:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(9, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(211, 15)
        Me.Label4.TabIndex = 144
        Me.Label4.Text = "Reporting Services Connection String:"
        '
        'picReport
        '
        Me.picReport.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.picReport.Image = CType(resources.GetObject("picReport.Image"), System.Drawing.Image)
        Me.picReport.Location = New System.Drawing.Point(498, 3)
        Me.picReport.Name = "picReport"
        Me.picReport.Size = New System.Drawing.Size(58, 49)
        Me.picReport.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picReport.TabIndex = 143
        Me.picReport.TabStop = False
        '
        'cmdCancelReport
        '
        Me.cmdCancelReport.BackColor = System.Drawing.Color.White
        Me.cmdCancelReport.Location = New System.Drawing.Point(532, 305)
        Me.cmdCancelReport.Name = "cmdCancelReport"
        Me.cmdCancelReport.Size = New System.Drawing.Size(57, 22)
        Me.cmdCancelReport.TabIndex = 142
        Me.cmdCancelReport.Text = "Cancel"
        Me.cmdCancelReport.UseVisualStyleBackColor = False
        '
        'cmdNextReport
        '
        Me.cmdNextReport.BackColor = System.Drawing.Color.White
        Me.cmdNextReport.Location = New System.Drawing.Point(469, 305)
        Me.cmdNextReport.Name = "cmdNextReport"
        Me.cmdNextReport.Size = New System.Drawing.Size(57, 22)
        Me.cmdNextReport.TabIndex = 141
        Me.cmdNextReport.Text = "Next"
        Me.cmdNextReport.UseVisualStyleBackColor = False
        '
        'cmdBackReport
        '
        Me.cmdBackReport.BackColor = System.Drawing.Color.White
        Me.cmdBackReport.Location = New System.Drawing.Point(406, 305)
        Me.cmdBackReport.Name = "cmdBackReport"
        Me.cmdBackReport.Size = New System.Drawing.Size(57, 22)
        Me.cmdBackReport.TabIndex = 140
        Me.cmdBackReport.Text = "Back"
        Me.cmdBackReport.UseVisualStyleBackColor = False
        '
        'pnlProxy
        '
        Me.pnlProxy.Controls.Add(Me.txtProxyUser)
        Me.pnlProxy.Controls.Add(Me.txtProxyPassword)
        Me.pnlProxy.Controls.Add(Me.Label7)
        Me.pnlProxy.Controls.Add(Me.lblProxyPassword)
        Me.pnlProxy.Controls.Add(Me.lblProxyUserName)
        Me.pnlProxy.Controls.Add(Me.lblProxyURL)
        Me.pnlProxy.Controls.Add(Me.txtProxyURL)
        Me.pnlProxy.Controls.Add(Me.cmdCancelProxy)
        Me.pnlProxy.Controls.Add(Me.cmdNextProxy)
        Me.pnlProxy.Controls.Add(Me.cmdBackProxy)
        Me.pnlProxy.Controls.Add(Me.picProxy)
        Me.pnlProxy.Location = New System.Drawing.Point(439, 429)
        Me.pnlProxy.Name = "pnlProxy"
        Me.pnlProxy.Size = New System.Drawing.Size(50, 50)
        Me.pnlProxy.TabIndex = 104
        '
        'txtProxyUser
        '
        Me.txtProxyUser.Location = New System.Drawing.Point(158, 151)
        Me.txtProxyUser.Name = "txtProxyUser"
        Me.txtProxyUser.Size = New System.Drawing.Size(420, 20)
        Me.txtProxyUser.TabIndex = 150
        '
        'txtProxyPassword
        '
        Me.txtProxyPassword.Location = New System.Drawing.Point(158, 222)
        Me.txtProxyPassword.Name = "txtProxyPassword"
        Me.txtProxyPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtProxyPassword.Size = New System.Drawing.Size(420, 20)
        Me.txtProxyPassword.TabIndex = 151
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(14, 21)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(202, 20)
        Me.Label7.TabIndex = 149
        Me.Label7.Text = "PROXY INFORMATION:"
        '
        'lblProxyPassword
        '
        Me.lblProxyPassword.AutoSize = True
        Me.lblProxyPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProxyPassword.Location = New System.Drawing.Point(15, 222)
        Me.lblProxyPassword.Name = "lblProxyPassword"
        Me.lblProxyPassword.Size = New System.Drawing.Size(123, 16)
        Me.lblProxyPassword.TabIndex = 148
        Me.lblProxyPassword.Text = "Proxy Password:"
        '
        'lblProxyUserName
        '
        Me.lblProxyUserName.AutoSize = True
        Me.lblProxyUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProxyUserName.Location = New System.Drawing.Point(15, 151)
        Me.lblProxyUserName.Name = "lblProxyUserName"
        Me.lblProxyUserName.Size = New System.Drawing.Size(126, 16)
        Me.lblProxyUserName.TabIndex = 147
        Me.lblProxyUserName.Text = "Proxy Username:"
        '
        'lblProxyURL
        '
        Me.lblProxyURL.AutoSize = True
        Me.lblProxyURL.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProxyURL.Location = New System.Drawing.Point(15, 67)
        Me.lblProxyURL.Name = "lblProxyURL"
        Me.lblProxyURL.Size = New System.Drawing.Size(89, 16)
        Me.lblProxyURL.TabIndex = 146
        Me.lblProxyURL.Text = "Proxy URL: "
        '
        'txtProxyURL
        '
        Me.txtProxyURL.Location = New System.Drawing.Point(18, 97)
        Me.txtProxyURL.Name = "txtProxyURL"
        Me.txtProxyURL.Size = New System.Drawing.Size(560, 20)
        Me.txtProxyURL.TabIndex = 145
        '
        'cmdCancelProxy
        '
        Me.cmdCancelProxy.BackColor = System.Drawing.Color.White
        Me.cmdCancelProxy.Location = New System.Drawing.Point(532, 305)
        Me.cmdCancelProxy.Name = "cmdCancelProxy"
        Me.cmdCancelProxy.Size = New System.Drawing.Size(57, 22)
        Me.cmdCancelProxy.TabIndex = 144
        Me.cmdCancelProxy.Text = "Cancel"
        Me.cmdCancelProxy.UseVisualStyleBackColor = False
        '
        'cmdNextProxy
        '
        Me.cmdNextProxy.BackColor = System.Drawing.Color.White
        Me.cmdNextProxy.Location = New System.Drawing.Point(469, 305)
        Me.cmdNextProxy.Name = "cmdNextProxy"
        Me.cmdNextProxy.Size = New System.Drawing.Size(57, 22)
        Me.cmdNextProxy.TabIndex = 143
        Me.cmdNextProxy.Text = "Next"
        Me.cmdNextProxy.UseVisualStyleBackColor = False
        '
        'cmdBackProxy
        '
        Me.cmdBackProxy.BackColor = System.Drawing.Color.White
        Me.cmdBackProxy.Location = New System.Drawing.Point(406, 305)
        Me.cmdBackProxy.Name = "cmdBackProxy"
        Me.cmdBackProxy.Size = New System.Drawing.Size(57, 22)
        Me.cmdBackProxy.TabIndex = 142
        Me.cmdBackProxy.Text = "Back"
        Me.cmdBackProxy.UseVisualStyleBackColor = False
        '
        'picProxy
        '
        Me.picProxy.Image = CType(resources.GetObject("picProxy.Image"), System.Drawing.Image)
        Me.picProxy.Location = New System.Drawing.Point(498, 3)
        Me.picProxy.Name = "picProxy"
        Me.picProxy.Size = New System.Drawing.Size(58, 49)
        Me.picProxy.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picProxy.TabIndex = 141
        Me.picProxy.TabStop = False
        '
        'pnlProgress
        '
        Me.pnlProgress.Controls.Add(Me.lnkLog)
        Me.pnlProgress.Controls.Add(Me.Label9)
        Me.pnlProgress.Controls.Add(Me.txtReportProgress)
        Me.pnlProgress.Controls.Add(Me.picProgress)
        Me.pnlProgress.Controls.Add(Me.cmdCancelProgress)
        Me.pnlProgress.Controls.Add(Me.prgBar)
        Me.pnlProgress.Controls.Add(Me.lblDescription)
        Me.pnlProgress.Location = New System.Drawing.Point(21, 23)
        Me.pnlProgress.Name = "pnlProgress"
        Me.pnlProgress.Size = New System.Drawing.Size(600, 400)
        Me.pnlProgress.TabIndex = 105
        '
        'lnkLog
        '
        Me.lnkLog.AutoSize = True
        Me.lnkLog.Location = New System.Drawing.Point(164, 276)
        Me.lnkLog.Name = "lnkLog"
        Me.lnkLog.Size = New System.Drawing.Size(0, 13)
        Me.lnkLog.TabIndex = 72
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(33, 276)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(125, 13)
        Me.Label9.TabIndex = 71
        Me.Label9.Text = "Your log file is located at:"
        '
        'txtReportProgress
        '
        Me.txtReportProgress.Enabled = False
        Me.txtReportProgress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReportProgress.Location = New System.Drawing.Point(125, 204)
        Me.txtReportProgress.Name = "txtReportProgress"
        Me.txtReportProgress.Size = New System.Drawing.Size(344, 22)
        Me.txtReportProgress.TabIndex = 70
        Me.txtReportProgress.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'picProgress
        '
        Me.picProgress.Image = CType(resources.GetObject("picProgress.Image"), System.Drawing.Image)
        Me.picProgress.Location = New System.Drawing.Point(498, 3)
        Me.picProgress.Name = "picProgress"
        Me.picProgress.Size = New System.Drawing.Size(58, 49)
        Me.picProgress.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picProgress.TabIndex = 62
        Me.picProgress.TabStop = False
        '
        'cmdCancelProgress
        '
        Me.cmdCancelProgress.BackColor = System.Drawing.Color.White
        Me.cmdCancelProgress.Location = New System.Drawing.Point(532, 305)
        Me.cmdCancelProgress.Name = "cmdCancelProgress"
        Me.cmdCancelProgress.Size = New System.Drawing.Size(57, 22)
        Me.cmdCancelProgress.TabIndex = 61
        Me.cmdCancelProgress.Text = "Cancel"
        Me.cmdCancelProgress.UseVisualStyleBackColor = False
        '
        'prgBar
        '
        Me.prgBar.Location = New System.Drawing.Point(87, 153)
        Me.prgBar.Maximum = 20
        Me.prgBar.Name = "prgBar"
        Me.prgBar.Size = New System.Drawing.Size(415, 31)
        Me.prgBar.Step = 1
        Me.prgBar.TabIndex = 60
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(32, 59)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(294, 16)
        Me.lblDescription.TabIndex = 59
        Me.lblDescription.Text = "Please wait. This may take a few minutes."
        '
        'pnlComplete
        '
        Me.pnlComplete.Controls.Add(Me.lblLog)
        Me.pnlComplete.Controls.Add(Me.picComplete)
        Me.pnlComplete.Controls.Add(Me.cmdOpen)
        Me.pnlComplete.Controls.Add(Me.Label5)
        Me.pnlComplete.Controls.Add(Me.Label6)
        Me.pnlComplete.Controls.Add(Me.cmdFinish)
        Me.pnlComplete.Location = New System.Drawing.Point(560, 432)
        Me.pnlComplete.Name = "pnlComplete"
        Me.pnlComplete.Size = New System.Drawing.Size(50, 50)
        Me.pnlComplete.TabIndex = 106
        '
        'lblLog
        '
        Me.lblLog.AutoSize = True
        Me.lblLog.Location = New System.Drawing.Point(37, 129)
        Me.lblLog.Name = "lblLog"
        Me.lblLog.Size = New System.Drawing.Size(0, 13)
        Me.lblLog.TabIndex = 64
        '
        'picComplete
        '
        Me.picComplete.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.picComplete.Image = CType(resources.GetObject("picComplete.Image"), System.Drawing.Image)
        Me.picComplete.Location = New System.Drawing.Point(498, 3)
        Me.picComplete.Name = "picComplete"
        Me.picComplete.Size = New System.Drawing.Size(58, 49)
        Me.picComplete.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picComplete.TabIndex = 63
        Me.picComplete.TabStop = False
        '
        'cmdOpen
        '
        Me.cmdOpen.BackColor = System.Drawing.Color.White
        Me.cmdOpen.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpen.Location = New System.Drawing.Point(46, 181)
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.Size = New System.Drawing.Size(171, 21)
        Me.cmdOpen.TabIndex = 62
        Me.cmdOpen.Tag = "Open Log File"
        Me.cmdOpen.Text = "Open Log File"
        Me.cmdOpen.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(37, 85)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(229, 15)
        Me.Label5.TabIndex = 61
        Me.Label5.Text = "Setup has finished updating your system."
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(36, 44)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(119, 19)
        Me.Label6.TabIndex = 60
        Me.Label6.Text = "Setup Complete."
        '
        'cmdFinish
        '
        Me.cmdFinish.BackColor = System.Drawing.Color.White
        Me.cmdFinish.Location = New System.Drawing.Point(532, 305)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.Size = New System.Drawing.Size(57, 22)
        Me.cmdFinish.TabIndex = 59
        Me.cmdFinish.Text = "Finish"
        Me.cmdFinish.UseVisualStyleBackColor = False
        '
        'pnlCollection
        '
        Me.pnlCollection.Controls.Add(Me.lstCollect)
        Me.pnlCollection.Controls.Add(Me.Label2)
        Me.pnlCollection.Controls.Add(Me.picCollection)
        Me.pnlCollection.Controls.Add(Me.btnCancelCollect)
        Me.pnlCollection.Controls.Add(Me.btnNextCollect)
        Me.pnlCollection.Controls.Add(Me.btnBackCollect)
        Me.pnlCollection.Location = New System.Drawing.Point(296, 428)
        Me.pnlCollection.Name = "pnlCollection"
        Me.pnlCollection.Size = New System.Drawing.Size(50, 50)
        Me.pnlCollection.TabIndex = 107
        '
        'lstCollect
        '
        Me.lstCollect.FormattingEnabled = True
        Me.lstCollect.Location = New System.Drawing.Point(14, 53)
        Me.lstCollect.Name = "lstCollect"
        Me.lstCollect.Size = New System.Drawing.Size(463, 244)
        Me.lstCollect.Sorted = True
        Me.lstCollect.TabIndex = 128
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(159, 13)
        Me.Label2.TabIndex = 127
        Me.Label2.Text = "Select Collections to be queried:"
        '
        'picCollection
        '
        Me.picCollection.Image = CType(resources.GetObject("picCollection.Image"), System.Drawing.Image)
        Me.picCollection.Location = New System.Drawing.Point(510, 21)
        Me.picCollection.Name = "picCollection"
        Me.picCollection.Size = New System.Drawing.Size(58, 49)
        Me.picCollection.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picCollection.TabIndex = 126
        Me.picCollection.TabStop = False
        '
        'btnCancelCollect
        '
        Me.btnCancelCollect.BackColor = System.Drawing.Color.White
        Me.btnCancelCollect.Location = New System.Drawing.Point(508, 321)
        Me.btnCancelCollect.Name = "btnCancelCollect"
        Me.btnCancelCollect.Size = New System.Drawing.Size(57, 22)
        Me.btnCancelCollect.TabIndex = 125
        Me.btnCancelCollect.Text = "Cancel"
        Me.btnCancelCollect.UseVisualStyleBackColor = False
        '
        'btnNextCollect
        '
        Me.btnNextCollect.BackColor = System.Drawing.Color.White
        Me.btnNextCollect.Location = New System.Drawing.Point(445, 321)
        Me.btnNextCollect.Name = "btnNextCollect"
        Me.btnNextCollect.Size = New System.Drawing.Size(57, 22)
        Me.btnNextCollect.TabIndex = 124
        Me.btnNextCollect.Text = "Next"
        Me.btnNextCollect.UseVisualStyleBackColor = False
        '
        'btnBackCollect
        '
        Me.btnBackCollect.BackColor = System.Drawing.Color.White
        Me.btnBackCollect.Location = New System.Drawing.Point(382, 321)
        Me.btnBackCollect.Name = "btnBackCollect"
        Me.btnBackCollect.Size = New System.Drawing.Size(57, 22)
        Me.btnBackCollect.TabIndex = 123
        Me.btnBackCollect.Text = "Back"
        Me.btnBackCollect.UseVisualStyleBackColor = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 491)
        Me.Controls.Add(Me.pnlCollection)
        Me.Controls.Add(Me.pnlComplete)
        Me.Controls.Add(Me.pnlProgress)
        Me.Controls.Add(Me.pnlProxy)
        Me.Controls.Add(Me.pnlReport)
        Me.Controls.Add(Me.pnlOptions)
        Me.Controls.Add(Me.pnlTelemetry)
        Me.Controls.Add(Me.pnlLic)
        Me.Controls.Add(Me.pnlLoad)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "WIRE Setup"
        Me.pnlLoad.ResumeLayout(False)
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLic.ResumeLayout(False)
        Me.pnlLic.PerformLayout()
        CType(Me.picLic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTelemetry.ResumeLayout(False)
        Me.pnlTelemetry.PerformLayout()
        Me.pnlOptions.ResumeLayout(False)
        Me.pnlOptions.PerformLayout()
        CType(Me.picOptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlReport.ResumeLayout(False)
        Me.pnlReport.PerformLayout()
        CType(Me.picReport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlProxy.ResumeLayout(False)
        Me.pnlProxy.PerformLayout()
        CType(Me.picProxy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlProgress.ResumeLayout(False)
        Me.pnlProgress.PerformLayout()
        CType(Me.picProgress, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlComplete.ResumeLayout(False)
        Me.pnlComplete.PerformLayout()
        CType(Me.picComplete, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCollection.ResumeLayout(False)
        Me.pnlCollection.PerformLayout()
        CType(Me.picCollection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlLoad As System.Windows.Forms.Panel
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents pnlLic As System.Windows.Forms.Panel
    Friend WithEvents picLic As System.Windows.Forms.PictureBox
    Friend WithEvents cmdCancelLic As System.Windows.Forms.Button
    Friend WithEvents cmdBrowseLic As System.Windows.Forms.Button
    Friend WithEvents txtKey As System.Windows.Forms.TextBox
    Friend WithEvents lblCompany As System.Windows.Forms.Label
    Friend WithEvents cmdNextLic As System.Windows.Forms.Button
    Friend WithEvents pnlTelemetry As System.Windows.Forms.Panel
    Friend WithEvents chkTelemetry As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCancelTele As System.Windows.Forms.Button
    Friend WithEvents cmdNextTele As System.Windows.Forms.Button
    Friend WithEvents cmdBackTele As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents rtbText As System.Windows.Forms.RichTextBox
    Friend WithEvents pnlOptions As System.Windows.Forms.Panel
    Friend WithEvents chkCreateBI As System.Windows.Forms.CheckBox
    Friend WithEvents chkNoRBAC As System.Windows.Forms.CheckBox
    Friend WithEvents chkProxy As System.Windows.Forms.CheckBox
    Friend WithEvents picOptions As System.Windows.Forms.PictureBox
    Friend WithEvents chkCreateSSRS As System.Windows.Forms.CheckBox
    Friend WithEvents chkClientSettings As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCancelOptions As System.Windows.Forms.Button
    Friend WithEvents cmdNextOptions As System.Windows.Forms.Button
    Friend WithEvents cmdBackOptions As System.Windows.Forms.Button
    Friend WithEvents pnlReport As System.Windows.Forms.Panel
    Friend WithEvents lstSRSConnect As System.Windows.Forms.CheckedListBox
    Friend WithEvents txtSRSFolder As System.Windows.Forms.TextBox
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents picReport As System.Windows.Forms.PictureBox
    Friend WithEvents cmdCancelReport As System.Windows.Forms.Button
    Friend WithEvents cmdNextReport As System.Windows.Forms.Button
    Friend WithEvents cmdBackReport As System.Windows.Forms.Button
    Friend WithEvents pnlProxy As System.Windows.Forms.Panel
    Friend WithEvents txtProxyUser As System.Windows.Forms.TextBox
    Friend WithEvents txtProxyPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblProxyPassword As System.Windows.Forms.Label
    Friend WithEvents lblProxyUserName As System.Windows.Forms.Label
    Friend WithEvents lblProxyURL As System.Windows.Forms.Label
    Friend WithEvents txtProxyURL As System.Windows.Forms.TextBox
    Friend WithEvents cmdCancelProxy As System.Windows.Forms.Button
    Friend WithEvents cmdNextProxy As System.Windows.Forms.Button
    Friend WithEvents cmdBackProxy As System.Windows.Forms.Button
    Friend WithEvents picProxy As System.Windows.Forms.PictureBox
    Friend WithEvents pnlProgress As System.Windows.Forms.Panel
    Friend WithEvents picProgress As System.Windows.Forms.PictureBox
    Friend WithEvents cmdCancelProgress As System.Windows.Forms.Button
    Friend WithEvents prgBar As System.Windows.Forms.ProgressBar
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtReportProgress As System.Windows.Forms.TextBox
    Friend WithEvents lnkLog As System.Windows.Forms.LinkLabel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents pnlComplete As System.Windows.Forms.Panel
    Friend WithEvents lblLog As System.Windows.Forms.Label
    Friend WithEvents picComplete As System.Windows.Forms.PictureBox
    Friend WithEvents cmdOpen As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmdFinish As System.Windows.Forms.Button
    Friend WithEvents pnlCollection As System.Windows.Forms.Panel
    Friend WithEvents picCollection As System.Windows.Forms.PictureBox
    Friend WithEvents btnCancelCollect As System.Windows.Forms.Button
    Friend WithEvents btnNextCollect As System.Windows.Forms.Button
    Friend WithEvents btnBackCollect As System.Windows.Forms.Button
    Friend WithEvents lstCollect As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
