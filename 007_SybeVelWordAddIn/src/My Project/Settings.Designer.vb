' My.Settings: the three delays (milliseconds) the add-in waits while it types into Word's Save-As
' dialog, as the settings designer writes them.
Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("500")> _
        Public Property lDelayBeforeSendFirstKeys() As Integer
            Get
                Return CType(Me("lDelayBeforeSendFirstKeys"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("lDelayBeforeSendFirstKeys") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("200")> _
        Public Property lDelayBeforeSendNextText() As Integer
            Get
                Return CType(Me("lDelayBeforeSendNextText"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("lDelayBeforeSendNextText") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("20")> _
        Public Property lDelayBetweenChars() As Integer
            Get
                Return CType(Me("lDelayBetweenChars"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("lDelayBetweenChars") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.SybeVel.Word.AddIn.My.MySettings
            Get
                Return Global.SybeVel.Word.AddIn.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
