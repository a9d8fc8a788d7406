Namespace My

    ''' <summary>
    ''' The add-in's user-scoped settings, kept by Save. The defaults point at the RS server
    ''' stand-in on this machine.
    ''' </summary>
    Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' Synchronized wraps the single shared instance so its values are locked against use from
        ''' several threads, and every My.Settings call in the add-in and the tests reaches this
        ''' same object.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("localhost")> _
        Public Property Connection() As String
            Get
                Return CType(Me("Connection"), String)
            End Get
            Set(ByVal value As String)
                Me("Connection") = value
            End Set
        End Property

        ''' <summary>
        ''' The default is stored as the text "8085" and converted to Integer when first read.
        ''' </summary>
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("8085")> _
        Public Property ChannelNo() As Integer
            Get
                Return CType(Me("ChannelNo"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ChannelNo") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("tcp")> _
        Public Property Protocol() As String
            Get
                Return CType(Me("Protocol"), String)
            End Get
            Set(ByVal value As String)
                Me("Protocol") = value
            End Set
        End Property

        ''' <summary>
        ''' Off by default, so new mail is ignored until turned on; ThisAddIn checks it on each
        ''' NewMail event, so a change applies from the next mail onwards.
        ''' </summary>
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("False")> _
        Public Property ProcessInbox() As Boolean
            Get
                Return CType(Me("ProcessInbox"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ProcessInbox") = value
            End Set
        End Property

        ''' <summary>
        ''' Save raises SettingsSaving before anything is written, so every value, including ones
        ''' never touched, is assigned before the write.
        ''' </summary>
        Private Sub MySettings_SettingsSaving(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            ' Mono saves a setting that still holds its default value as an empty one; once
            ' assigned, each is saved as it is.
            For Each value As Global.System.Configuration.SettingsPropertyValue In PropertyValues
                value.PropertyValue = value.PropertyValue
            Next
        End Sub
    End Class

    Friend Module MySettingsProperty
        ''' <summary>
        ''' Always returns the shared Default instance, so a value a test assigns through
        ''' My.Settings is the one the add-in's Startup and NewMail handler read.
        ''' </summary>
        Friend ReadOnly Property Settings() As Global.RSOutlook2007.My.MySettings
            Get
                Return Global.RSOutlook2007.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
