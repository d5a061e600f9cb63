Namespace My.Resources
    ''' <summary>
    ''' The images of My Project\Resources.resx (files in Resources\).
    ''' </summary>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Client.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property arrow_dn() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("arrow_dn"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property arrow_up() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("arrow_up"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Bean_10x11() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Bean_10x11"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Discharge() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Discharge"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DrumSpeed() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DrumSpeed"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Giesenlogo_Transp_300x100_opacity_13() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Giesenlogo_Transp_300x100_opacity_13"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_air_25x25() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_air_25x25"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_arrow_down_45() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_arrow_down_45"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_arrow_up_45() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_arrow_up_45"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_backward() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_backward"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_backward_1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_backward_1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_bean_25x25() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_bean_25x25"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_burner_45() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_burner_45"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_cancel() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_cancel"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_cross() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_cross"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_cursor() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_cursor"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_edit_45x45() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_edit_45x45"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_events() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_events"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_fanspeed_45() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_fanspeed_45"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_finish_25x25() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_finish_25x25"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_folder_search_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_folder_search_32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_forward() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_forward"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_forward_1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_forward_1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_keyboard() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_keyboard"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_list_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_list_32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_ror() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_ror"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_tempature_45() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_tempature_45"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_tempature_45_set() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_tempature_45_set"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_time() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_time"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_zoom_in_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_zoom_in_32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_zoom_out_32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_zoom_out_32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Intake() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Intake"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Meltavik_Logo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Meltavik_Logo"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Stopwatch_25x26() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Stopwatch_25x26"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Zoom_In_Opage() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Zoom_In_Opage"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
