Option Strict On
Option Explicit On


Namespace My

    '''<summary>
    '''  The user settings: the two preview colours, which the colour buttons are bound to and save.
    '''</summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Red")> _
        Public Property PreviewColorSelectObject() As Global.System.Drawing.Color
            Get
                Return CType(Me("PreviewColorSelectObject"), Global.System.Drawing.Color)
            End Get
            Set(ByVal value As Global.System.Drawing.Color)
                Me("PreviewColorSelectObject") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Blue")> _
        Public Property PreviewColorClipboard() As Global.System.Drawing.Color
            Get
                Return CType(Me("PreviewColorClipboard"), Global.System.Drawing.Color)
            End Get
            Set(ByVal value As Global.System.Drawing.Color)
                Me("PreviewColorClipboard") = value
            End Set
        End Property

        ' Mono's settings provider writes a setting that still holds its default value as an empty
        ' value, which reads back as no colour; giving each value its own PropertyValue again has
        ' every setting saved with its value.
        Public Overrides Sub Save()
            For Each Value As Global.System.Configuration.SettingsPropertyValue In PropertyValues
                Value.PropertyValue = Value.PropertyValue
            Next
            MyBase.Save()
        End Sub
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.ObleRa.My.MySettings
            Get
                Return Global.ObleRa.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
