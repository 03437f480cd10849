Namespace My
    ''' <summary>
    ''' The project's settings class, which My.Settings returns; the program keeps its own settings
    ''' in MyApplicationSettings; this class holds the address of the version file that Check for
    ''' Updates reads (the program's .exe.config may point it elsewhere, e.g. at a file address).
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Public Shared ReadOnly Property [Default] As MySettings = CType(Synchronized(New MySettings()), MySettings)

        <Global.System.Configuration.ApplicationScopedSetting(),
         Global.System.Configuration.DefaultSettingValue("https://www.zallalor.com/common/versions/mathresourcestudio7pvw.txt")>
        Public ReadOnly Property UpdateAddress As String
            Get
                Return CStr(Me("UpdateAddress"))
            End Get
        End Property

    End Class
End Namespace
