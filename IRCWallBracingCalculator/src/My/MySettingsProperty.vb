' Exposes the settings singleton as My.Settings: the module name is hidden, and the read-only
' Settings property returns MySettings.Default on every call.
Option Strict On
Option Explicit On


Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.IRCWallBracingCalculator.My.MySettings
            Get
                Return Global.IRCWallBracingCalculator.My.MySettings.Default
            End Get
        End Property
    End Module

End Namespace
