Option Strict On
Option Explicit On


Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.7.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), Global.System.Configuration.DefaultSettingValueAttribute("http://infoservice.example/ProductInfo/ESInfo.svc")> _
        Public ReadOnly Property WIRE_Setup_ES_Info_ESInfo() As String
            Get
                Return CType(Me("WIRE_Setup_ES_Info_ESInfo"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), Global.System.Configuration.DefaultSettingValueAttribute("http://infoservice.example/ProductInfo/ESInfo.svc")> _
        Public ReadOnly Property WIRE_Setup_ES_Info1_ESInfo() As String
            Get
                Return CType(Me("WIRE_Setup_ES_Info1_ESInfo"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), Global.System.Configuration.DefaultSettingValueAttribute("http://reportserver.example:80/ReportServer/ReportService2010.asmx")> _
        Public ReadOnly Property WIRE_Setup_ReportService2010_ReportingService2010() As String
            Get
                Return CType(Me("WIRE_Setup_ReportService2010_ReportingService2010"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), Global.System.Configuration.DefaultSettingValueAttribute("http://downloads.example/Tracker_Service.svc")> _
        Public ReadOnly Property WIRE_Setup_ES_Telemetry_Tracker_Service() As String
            Get
                Return CType(Me("WIRE_Setup_ES_Telemetry_Tracker_Service"), String)
            End Get
        End Property
    End Class
End Namespace
