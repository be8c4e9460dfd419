Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.3.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://sapserver.example:8002/sap/bc/srt/rfc/sap/z_scn002/800/z_scn002/z_scn00"& _ 
            "2")>  _
        Public ReadOnly Property ScanGW_CognexService_Z_SCN002Service() As String
            Get
                Return CType(Me("ScanGW_CognexService_Z_SCN002Service"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://sapserver.example:8002/sap/bc/srt/rfc/sap/z_scan_tx/800/z_scan_tx/z_scan_"& _ 
            "tx")>  _
        Public ReadOnly Property ScanGW_TXService_Z_SCAN_TXService() As String
            Get
                Return CType(Me("ScanGW_TXService_Z_SCAN_TXService"),String)
            End Get
        End Property
    End Class
End Namespace

Namespace My
End Namespace
