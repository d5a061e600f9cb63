Namespace My.Resources
    ''' <summary>
    ''' The strings of My Project\Resources.resx.
    ''' </summary>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Server.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property MSG_NEW_VALUE() As String
            Get
                Return ResourceManager.GetString("MSG_NEW_VALUE")
            End Get
        End Property
    End Module
End Namespace
