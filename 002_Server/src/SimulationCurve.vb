''' <summary>
''' Fills one device's row of frmMain.DLL_TAGS with simulated live readings and is meant to be
''' called repeatedly. Each call first applies any pending NewValue to CurrentValue. It then
''' overwrites selected tags with waves driven by the current second, fixed constants, defaults
''' replacing a -999 placeholder, or a queued frmRoasterCommands command. Finally it stamps
''' LastUpdate on every tag from 0 to 85.
''' </summary>
Module SimulationCurve
    ''' <summary>
    ''' DeviceID is 1-based, since row DeviceID - 1 is used throughout.
    ''' </summary>
    Public Sub SimulateOnlineValues(ByVal DeviceID As Int32)

        ' Maps seconds 0..59 onto 0..2π, so each wave completes one cycle per minute; at second 0
        ' Sin is 0 and Cos is 1.
        Dim seconds As Single = (Now.Second / 59) * 2 * Math.PI

        For TagID As Int32 = 0 To 85
            If Not IsNothing(frmMain.DLL_TAGS(DeviceID - 1, TagID).NewValue) Then
                ' A pending write is promoted and cleared so it applies only once, but tags with
                ' unconditional formulas below overwrite it in the same call.
                frmMain.DLL_TAGS(DeviceID - 1, TagID).CurrentValue = frmMain.DLL_TAGS(DeviceID - 1, TagID).NewValue
                frmMain.DLL_TAGS(DeviceID - 1, TagID).NewValue = vbNullString
            End If
            ' Cases are offset by one from TagID: Case 0 sets tag 1, and Case 71 sets tag 72.
            Select Case TagID - 1
                Case 0
                    ' Ranges from 100 to 140, giving 120 at second 0.
                    frmMain.DLL_TAGS(DeviceID - 1, TagID).CurrentValue = CStr((Math.Sin(seconds) * 20) + 120)
                Case 1
                    frmMain.DLL_TAGS(DeviceID - 1, TagID).CurrentValue = CStr((Math.Cos(seconds) * 20) + 70)
                Case 71
                    frmMain.DLL_TAGS(DeviceID - 1, TagID).CurrentValue = CStr((Math.Sin(seconds) * 10) + 30)
                Case 7
                    ' Scales a value of 15..25 by 49.6, giving 744 to 1240; at second 0 it is 25 *
                    ' 49.6 = 1240.
                    frmMain.DLL_TAGS(DeviceID - 1, TagID).CurrentValue = CStr(((Math.Cos(seconds) * 5) + 20) * 49.6)
                Case 5
                    ' Reads tag 61 (Case 60 below), which this loop reaches later, so the ±3
                    ' offset uses tag 61's value from before this call's pass over it.
                    frmMain.DLL_TAGS(DeviceID - 1, TagID).CurrentValue = CStr(CDbl(frmMain.DLL_TAGS(DeviceID - 1, 61).CurrentValue) + (Math.Cos(seconds) * 3))
                Case 2
                    frmMain.DLL_TAGS(DeviceID - 1, TagID).CurrentValue = CStr(Now.Second)
                Case 64
                    frmMain.DLL_TAGS(DeviceID - 1, TagID).CurrentValue = CStr(1)
                Case 70
                    frmMain.DLL_TAGS(DeviceID - 1, TagID).CurrentValue = CStr(250)
                Case 57
                    ' These cases only replace the -999 placeholder with a default, so any value
                    ' written through NewValue persists.
                    If frmMain.DLL_TAGS(DeviceID - 1, TagID).CurrentValue = -999 Then
                        frmMain.DLL_TAGS(DeviceID - 1, TagID).CurrentValue = CStr(180)
                    End If
                Case 60
                    If frmMain.DLL_TAGS(DeviceID - 1, TagID).CurrentValue = -999 Then
                        frmMain.DLL_TAGS(DeviceID - 1, TagID).CurrentValue = CStr(105)
                    End If
                Case 6
                    If frmMain.DLL_TAGS(DeviceID - 1, TagID).CurrentValue = -999 Then
                        frmMain.DLL_TAGS(DeviceID - 1, TagID).CurrentValue = CStr(0)
                    End If
                Case 63
                    If frmMain.DLL_TAGS(DeviceID - 1, TagID).CurrentValue = -999 Then
                        frmMain.DLL_TAGS(DeviceID - 1, TagID).CurrentValue = CStr(0)
                    End If
                Case 61
                    If frmMain.DLL_TAGS(DeviceID - 1, TagID).CurrentValue = -999 Then
                        frmMain.DLL_TAGS(DeviceID - 1, TagID).CurrentValue = CStr(54)
                    End If
                Case 77
                    frmMain.DLL_TAGS(DeviceID - 1, TagID).CurrentValue = CStr((Math.Cos(seconds) * 2) + 8)
                Case 56
                    frmMain.DLL_TAGS(DeviceID - 1, TagID).CurrentValue = CStr(540)
                Case 76
                    ' Clearing the flag publishes each queued command once, and the tag otherwise
                    ' keeps the last command sent.
                    If frmRoasterCommands.SendToClient Then
                        frmMain.DLL_TAGS(DeviceID - 1, TagID).CurrentValue = CStr(frmRoasterCommands.RoasterCommandAsInteger)
                        frmRoasterCommands.SendToClient = False
                    End If
            End Select
            ' Every tag is stamped, including those this call left unchanged.
            frmMain.DLL_TAGS(DeviceID - 1, TagID).LastUpdate = Now
        Next

    End Sub

End Module
