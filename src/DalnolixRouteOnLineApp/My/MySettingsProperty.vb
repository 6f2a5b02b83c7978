Namespace My

    ''' <summary>
    ''' My.Settings: the settings designer's accessor for the MySettings instance.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty

        ''' <summary>
        ''' F1 help on My.Settings resolves through this keyword.
        ''' </summary>
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.Dalnolix.Route.OnLine.App.My.MySettings
            Get
                ' Every read hands back MySettings.Default instead of creating an instance, so all
                ' callers share one settings object.
                Return Global.Dalnolix.Route.OnLine.App.My.MySettings.Default
            End Get
        End Property

    End Module

End Namespace
