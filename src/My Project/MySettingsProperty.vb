' Exposes the shared MySettings.Default instance as My.Settings, and HideModuleName lets callers
' omit the module name.
Namespace My
    <Global.Microsoft.VisualBasic.HideModuleName(), _
     Global.System.Diagnostics.DebuggerNonUserCode()> _
    Friend Module MySettingsProperty
        <Global.System.ComponentModel.Design.HelpKeyword("My.Settings")> _
        Friend ReadOnly Property Settings() As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module
End Namespace
