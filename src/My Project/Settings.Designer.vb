'------------------------------------------------------------------------------
' The settings of Settings.settings, in the form the settings designer writes them.
'------------------------------------------------------------------------------

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' Mono saves a setting that still holds its default as an empty value, which a String
        ''' setting reads back as "". Assigning each value before the save writes it as it is.
        ''' </summary>
        Private Sub MySettings_SettingsSaving(sender As Object, e As Global.System.ComponentModel.CancelEventArgs) Handles MyBase.SettingsSaving
            For Each value As Global.System.Configuration.SettingsPropertyValue In PropertyValues
                value.PropertyValue = value.PropertyValue
            Next
        End Sub

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0")>
        Public Property location() As Global.System.Drawing.Point
            Get
                Return CType(Me("location"), Global.System.Drawing.Point)
            End Get
            Set(ByVal value As Global.System.Drawing.Point)
                Me("location") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("00:00:00")>
        Public Property lastSW() As Global.System.TimeSpan
            Get
                Return CType(Me("lastSW"), Global.System.TimeSpan)
            End Get
            Set(ByVal value As Global.System.TimeSpan)
                Me("lastSW") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("00:00:00")>
        Public Property lastCD() As Global.System.TimeSpan
            Get
                Return CType(Me("lastCD"), Global.System.TimeSpan)
            End Get
            Set(ByVal value As Global.System.TimeSpan)
                Me("lastCD") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property Hrs() As String
            Get
                Return CType(Me("Hrs"), String)
            End Get
            Set(ByVal value As String)
                Me("Hrs") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("30")>
        Public Property Mins() As String
            Get
                Return CType(Me("Mins"), String)
            End Get
            Set(ByVal value As String)
                Me("Mins") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property Secs() As String
            Get
                Return CType(Me("Secs"), String)
            End Get
            Set(ByVal value As String)
                Me("Secs") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property SWorCD() As Boolean
            Get
                Return CType(Me("SWorCD"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("SWorCD") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.StopwatchExt.My.MySettings
            Get
                Return Global.StopwatchExt.My.MySettings.Default
            End Get
        End Property
    End Module

End Namespace
