Namespace My.Resources
    ''' <summary>
    ''' The strings of My Project\Strings.resx.
    ''' </summary>
    Friend Module Strings
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Client.Strings", GetType(Strings).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property STR_MORE_dotdot() As String
            Get
                Return ResourceManager.GetString("STR_MORE_dotdot")
            End Get
        End Property

        Friend ReadOnly Property STR_MINUTES() As String
            Get
                Return ResourceManager.GetString("STR_MINUTES")
            End Get
        End Property

        Friend ReadOnly Property STR_HOURS() As String
            Get
                Return ResourceManager.GetString("STR_HOURS")
            End Get
        End Property

        Friend ReadOnly Property INF_EXPORT_SUCCESS() As String
            Get
                Return ResourceManager.GetString("INF_EXPORT_SUCCESS")
            End Get
        End Property

        Friend ReadOnly Property INF_EXPORT_FAILED() As String
            Get
                Return ResourceManager.GetString("INF_EXPORT_FAILED")
            End Get
        End Property

        Friend ReadOnly Property STR_INVALID_PERIOD() As String
            Get
                Return ResourceManager.GetString("STR_INVALID_PERIOD")
            End Get
        End Property
    End Module
End Namespace
