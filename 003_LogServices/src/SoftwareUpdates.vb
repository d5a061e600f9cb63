''' <summary>
''' Checks a drive for update.def on each call and offers to start HmiUpdater.exe once each time
''' that file appears, using HmiUpdateDetected to remember whether the previous call already saw it.
''' </summary>
Public Module SoftwareUpdates


    ''' <summary>
    ''' Starts True, so a file already present at the first check is not offered until it disappears
    ''' and comes back.
    ''' </summary>
    Dim HmiUpdateDetected As Boolean = True

    Public Sub Check_Hmi_Update(ByVal UsbDriveLetter As String)

        Dim UpdateFileName As String
        Dim UpdateFileNames As String

        UpdateFileName = UsbDriveLetter & "\update.def"

        UpdateFileNames = ""
        Try
            UpdateFileNames = Dir(UpdateFileName)
        Catch
            ' error reading usb drive, it most likely just disconnected
        End Try

        If (UpdateFileNames.Length > 0) Then
            If Not HmiUpdateDetected Then
                HmiUpdateDetected = True
                If MsgBox("Software update detected, would you like to install it?", MsgBoxStyle.YesNo Or MsgBoxStyle.Information) = MsgBoxResult.Yes Then
                    Process.Start("HmiUpdater.exe")
                Else
                    MsgBox("Update canceled", MsgBoxStyle.Exclamation)
                End If
            End If
        Else
            HmiUpdateDetected = False
        End If

    End Sub

End Module
