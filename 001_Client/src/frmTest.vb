Public Class frmTEST
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Not IsNothing(RealtimeClient) Then
            Dim txt As String = ""
            txt &= "err_Repeated :           " & RealtimeClient.err_Repeated & vbCrLf
            txt &= "err_MsgTooShort :        " & RealtimeClient.err_MsgTooShort & vbCrLf
            txt &= "err_JobIdentNotNumeric : " & RealtimeClient.err_JobIdentNotNumeric & vbCrLf
            txt &= "err_ErrorTextFound :     " & RealtimeClient.err_ErrorTextFound & vbCrLf
            txt &= "err_ChecksumNotNumeric : " & RealtimeClient.err_ChecksumNotNumeric & vbCrLf
            txt &= "err_ChecksumNoMatch :    " & RealtimeClient.err_ChecksumNoMatch & vbCrLf
            txt &= "nfo_PingCount :          " & RealtimeClient.nfo_PingCount & vbCrLf
            txt &= "nfo_JobsProcessed :      " & RealtimeClient.nfo_JobsProcessed & vbCrLf
            txt &= "nfo_MessagesSent :       " & RealtimeClient.nfo_MessagesSent & vbCrLf
            txt &= "Last exception :         " & LastExceptionDetails & vbCrLf
            txt &= "Exceeded Timers :        " & ExceededTimerinterrupts.ToString() & vbCrLf
            TextBox1.Text = txt
        End If


    End Sub

    Private Sub frmTEST_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

    End Sub

    Private Sub frmTEST_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

    End Sub

    Private Sub frmTEST_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        Timer1.Enabled = Me.Visible 'Start/ stop timer for processing incoming comm.port. data.
    End Sub

#Region "webcam"
    Private Const WM_CAP_DRIVER_CONNECT As Integer = &H400 + 10
    Private Const WM_CAP_DRIVER_DISCONNECT As Integer = &H400 + 11
    Private Const WM_CAP_SET_PREVIEW As Integer = &H400 + 50
    Private Const WM_CAP_SET_PREVIEWRATE As Integer = &H400 + 52
    Private Const WM_CAP_SET_SCALE As Integer = &H400 + 53
    Private Const WS_VISIBLE As Integer = &H10000000
    Private Const WS_CHILD As Integer = &H40000000
    Private Const HWND_BOTTOM As Integer = 1
    Private Const SWP_NOMOVE As Integer = &H2
    Private Const SWP_NOZORDER As Integer = &H4

    Private hHwnd As Integer 'handle of the preview window
    Private iDevice As Integer = 0 'index of the capture device

    Private Declare Function capGetDriverDescriptionA Lib "avicap32.dll" (ByVal wDriver As Integer, ByVal lpszName As String, ByVal cbName As Integer, ByVal lpszVer As String, ByVal cbVer As Integer) As Boolean
    Private Declare Function capCreateCaptureWindowA Lib "avicap32.dll" (ByVal lpszWindowName As String, ByVal dwStyle As Integer, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Short, ByVal hWndParent As Integer, ByVal nID As Integer) As Integer
    Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Private Declare Function SetWindowPos Lib "user32.dll" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    Private Declare Function DestroyWindow Lib "user32.dll" (ByVal hWnd As Integer) As Boolean

    Private Sub LoadDeviceList()
        On Error Resume Next
        Dim bytReturn As Boolean
        Dim strName As String = Space(100)
        Dim strVer As String = Space(100)
        Dim lngCounter As Integer

        lngCounter = 0
        ListView1.Clear()
        Do
            bytReturn = capGetDriverDescriptionA _
                                (lngCounter, strName, 100, strVer, 100)

            If bytReturn Then
                ListView1.Items.Add(strName.Trim)
            End If

            lngCounter = lngCounter + 1
            System.Windows.Forms.Application.DoEvents()
        Loop Until bytReturn = False

    End Sub


    Private Sub OpenPreviewWindow()
        On Error Resume Next
        Dim iHeight As Integer
        Dim iWidth As Integer

        iHeight = pView.Height
        iWidth = pView.Width

        'open preview window in picturebox
        hHwnd = capCreateCaptureWindowA(iDevice,
                      WS_VISIBLE Or WS_CHILD,
                      0, 0, 640, CShort(480), pView.Handle.ToInt32, 0)

        'connect to device
        If SendMessage(hHwnd, WM_CAP_DRIVER_CONNECT,
                                     iDevice, 0) Then
            'set the preview scale
            SendMessage(hHwnd, WM_CAP_SET_SCALE, True, 0)
            'set the preview rate (ms)
            SendMessage(hHwnd, WM_CAP_SET_PREVIEWRATE, 66, 0)
            'start previewing the image
            SendMessage(hHwnd, WM_CAP_SET_PREVIEW, True, 0)
            'resize window to fit in picturebox
            SetWindowPos(hHwnd, HWND_BOTTOM, 0, 0,
            pView.Width, pView.Height, SWP_NOMOVE Or SWP_NOZORDER)
        Else
            'error connecting to device close window
            DestroyWindow(hHwnd)
        End If

    End Sub

    Private Sub ClosePreviewWindow()
        On Error Resume Next
        'disconnect from device
        SendMessage(hHwnd, WM_CAP_DRIVER_DISCONNECT, iDevice, 0)

        'close window
        DestroyWindow(hHwnd)

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        LoadDeviceList()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        OpenPreviewWindow()

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        ClosePreviewWindow()

    End Sub

#End Region


End Class
