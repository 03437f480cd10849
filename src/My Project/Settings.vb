Namespace My
    ''' <summary>
    ''' The project's settings class, which My.Settings returns; the program keeps its own settings
    ''' in MyApplicationSettings, so it holds none.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Public Shared ReadOnly Property [Default] As MySettings = CType(Synchronized(New MySettings()), MySettings)

    End Class
End Namespace
