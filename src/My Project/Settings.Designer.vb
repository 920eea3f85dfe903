' Written by hand in the form the settings designer generates (dotnet build does not run the
' generator). Keep it in step with Settings.settings.

Option Strict On
Option Explicit On


Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property EEPROMFX3() As String
            Get
                Return CType(Me("EEPROMFX3"),String)
            End Get
            Set
                Me("EEPROMFX3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property EEPROMFPGA() As String
            Get
                Return CType(Me("EEPROMFPGA"),String)
            End Get
            Set
                Me("EEPROMFPGA") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property EEPROMEDID() As String
            Get
                Return CType(Me("EEPROMEDID"),String)
            End Get
            Set
                Me("EEPROMEDID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property FX3FirmwareRAM() As String
            Get
                Return CType(Me("FX3FirmwareRAM"),String)
            End Get
            Set
                Me("FX3FirmwareRAM") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property FX3FirmwareEEPROM() As String
            Get
                Return CType(Me("FX3FirmwareEEPROM"),String)
            End Get
            Set
                Me("FX3FirmwareEEPROM") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property EEPROM4K2USB3Bin() As String
            Get
                Return CType(Me("EEPROM4K2USB3Bin"),String)
            End Get
            Set
                Me("EEPROM4K2USB3Bin") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property EEPROMDVIUSBBin() As String
            Get
                Return CType(Me("EEPROMDVIUSBBin"),String)
            End Get
            Set
                Me("EEPROMDVIUSBBin") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property EEPROMVGA2USB3Bin() As String
            Get
                Return CType(Me("EEPROMVGA2USB3Bin"),String)
            End Get
            Set
                Me("EEPROMVGA2USB3Bin") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property EEPROMSDI2USB3Bin() As String
            Get
                Return CType(Me("EEPROMSDI2USB3Bin"),String)
            End Get
            Set
                Me("EEPROMSDI2USB3Bin") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property EEPROMShare1Bin() As String
            Get
                Return CType(Me("EEPROMShare1Bin"),String)
            End Get
            Set
                Me("EEPROMShare1Bin") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property EEPROMShare2Bin() As String
            Get
                Return CType(Me("EEPROMShare2Bin"),String)
            End Get
            Set
                Me("EEPROMShare2Bin") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property EEPROMShare2UBin() As String
            Get
                Return CType(Me("EEPROMShare2UBin"),String)
            End Get
            Set
                Me("EEPROMShare2UBin") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property EEPROMCAM300Bin() As String
            Get
                Return CType(Me("EEPROMCAM300Bin"),String)
            End Get
            Set
                Me("EEPROMCAM300Bin") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")>  _
        Public Property ServerIP() As String
            Get
                Return CType(Me("ServerIP"),String)
            End Get
            Set
                Me("ServerIP") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.USB3Debugger.My.MySettings
            Get
                Return Global.USB3Debugger.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
