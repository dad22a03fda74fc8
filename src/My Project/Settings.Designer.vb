Imports System.Configuration

Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <UserScopedSetting(), DefaultSettingValue("Control")> _
        Public Property BackColor() As Color
            Get
                Return CType(Me("BackColor"), Color)
            End Get
            Set(ByVal value As Color)
                Me("BackColor") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("Orange")> _
        Public Property Style() As Color
            Get
                Return CType(Me("Style"), Color)
            End Get
            Set(ByVal value As Color)
                Me("Style") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("<ArrayOfString />")> _
        Public Property pendingDownloadjobs() As Specialized.StringCollection
            Get
                Return CType(Me("pendingDownloadjobs"), Specialized.StringCollection)
            End Get
            Set(ByVal value As Specialized.StringCollection)
                Me("pendingDownloadjobs") = value
            End Set
        End Property
    End Class

    <HideModuleName()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module
End Namespace
