Namespace My
    ''' <summary>
    ''' The user settings (My.Settings), kept in the user's user.config.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)
        Private Shared addedHandler As Boolean

        Private Shared Sub AutoSaveSettings(ByVal sender As Object, ByVal e As Global.System.EventArgs)
            If My.Application.SaveMySettingsOnExit Then My.Settings.Save()
        End Sub

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                SyncLock defaultInstance
                    If Not addedHandler Then
                        AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                        addedHandler = True
                    End If
                End SyncLock
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property DefaultDrumPressure() As Integer
            Get
                Return CType(Me("DefaultDrumPressure"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("DefaultDrumPressure") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property DefaultDrumSpeed() As Integer
            Get
                Return CType(Me("DefaultDrumSpeed"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("DefaultDrumSpeed") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property TimeAxisMode_Relative() As Boolean
            Get
                Return CType(Me("TimeAxisMode_Relative"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("TimeAxisMode_Relative") = value
            End Set
        End Property
    End Class

    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.Client.My.MySettings
            Get
                Return Global.Client.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
