Namespace My

    ''' <summary>
    ''' The library's settings, from Settings.settings: the address of the note types service.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost:8085/OutlookNoteTypes.asmx")> _
        Public ReadOnly Property PelneRen_OutlookNoteTypes2010_OutlookNoteTypes() As String
            Get
                Return CType(Me("PelneRen_OutlookNoteTypes2010_OutlookNoteTypes"), String)
            End Get
        End Property
    End Class
End Namespace
