Namespace My

    ''' <summary>
    ''' HideModuleName lets code reach this property as My.Settings without naming the module.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.Save_as_EPUB.Settings
            Get
                ' Saving through this object runs the SettingsSaving handler in Settings, which
                ' reassigns every value first.
                Return Global.Save_as_EPUB.Settings.Default
            End Get
        End Property
    End Module
End Namespace
