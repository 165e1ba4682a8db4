Namespace My

    ''' <summary>
    ''' The options that OptionsDialog shows, user-scoped, so Save keeps them across runs.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property MouseWheelZoom() As String
            Get
                Return CType(Me("MouseWheelZoom"), String)
            End Get
            Set(ByVal value As String)
                Me("MouseWheelZoom") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("5")> _
        Public Property MRUCount() As String
            Get
                Return CType(Me("MRUCount"), String)
            End Get
            Set(ByVal value As String)
                Me("MRUCount") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("2")> _
        Public Property LoupeMagnification() As Integer
            Get
                Return CType(Me("LoupeMagnification"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("LoupeMagnification") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property CheckForUpdates() As Boolean
            Get
                Return CType(Me("CheckForUpdates"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("CheckForUpdates") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property ReportMetrics() As Boolean
            Get
                Return CType(Me("ReportMetrics"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ReportMetrics") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.eComic2010.My.MySettings
            Get
                Return Global.eComic2010.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
