Imports LogServices.Common

''' <summary>
''' Keeps one clsSingleEvent per eventdef row. It turns tag value changes into eventlog rows and
''' EventDetected events.
''' </summary>
Public Class clsEventlogger
    ' --------------------------------- ---------------------------------------------
    ' - This class is used to monitor Events and log them to database
    ' -
    ' - Routine must be called not to miss status change on the bucket bin tag
    ' --------------------------------- ---------------------------------------------

    Public Class clsSingleEvent
        ' Class carrying data about a single tag

        Public ID As Integer            ' ID of the event item
        Public Device_ID As Integer     ' Device ID
        Public mpt_tag_id As Integer    ' pointer to a device tag defined in mpt_tags, provide the value which must be matched to trigger the event
        Public Description As String    ' description

        <CLSCompliant(False)> Public Type As LogServices.DatabaseDefs.EventTypes  ' what kind of event is it

        Public CurrentValue As TargetValue = TargetValue.Unknown
        Public NewValue As TargetValue = TargetValue.Unknown

    End Class

    '' List holds data about tags 
    Public EventList As ArrayList

    Public Enum TargetValue
        Unknown
        Value_Off
        Value_On
    End Enum

    Public Event EventDetected(ByVal ID As Integer, ByVal Value As Boolean)

    Public Device_ID As Integer   ' This is the ID identifying the particular order

    Public DeviceArrIndex As Integer

    <CLSCompliant(False)> Public ConnectionType As tConnectionType
    <CLSCompliant(False)> Public CpuType As tCpuType


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Methods
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Sub New()
        EventList = New ArrayList

    End Sub

    '' Initialize class and the list
    Sub Initialize(ByVal OpcResource As String)

        ' Reloading resets every event to Unknown, so the first scan afterwards treats each
        ' readable tag as changed.
        EventList.Clear()

        GlobalsCommon.DbCommand1.CommandText = "SELECT event_id,mpt_tag_id,event_desc,event_type FROM eventdef"
        Dim DbReader1 As System.Data.SQLite.SQLiteDataReader
        DbReader1 = GlobalsCommon.DbCommand1.ExecuteReader


        While DbReader1.Read
            Dim x As New clsSingleEvent

            x.ID = DbReader1.GetInt32(0)
            x.mpt_tag_id = DbReader1.GetInt32(1)
            x.Description = DbReader1.GetString(2)
            x.Type = DbReader1.GetInt32(3)

            ' Every event gets this logger's Device_ID at load time. Set Device_ID before calling
            ' Initialize.
            x.Device_ID = Device_ID ' Me.Device_ID
            EventList.Add(x)    '' Add struct to the array
        End While

        DbReader1.Close()



    End Sub

    ' -------------------------------------------------------
    ' Method checks all Events in the system
    ' Call must be routine on regular basis
    ' -------------------------------------------------------
    Sub ScanEvents(ByVal Simulation As Boolean)
        For Each x As clsSingleEvent In EventList
            Dim LogIt As Boolean = False     ' whether to log the data

            If Not Simulation Then

                Dim Value As String = ""
                Dim Target As TargetValue


                ' Device IDs start at 1 and the tag table rows start at 0. For example, device 3
                ' reads row 2.
                DeviceArrIndex = Me.Device_ID - 1

                ' Exit Sub, not a skip: one failed check stops the scan for all remaining events
                ' in this pass.
                If IsNothing(frmMain.DLL_TAGS) Then Exit Sub
                If DeviceArrIndex < 0 Or DeviceArrIndex > frmMain.DLL_TAGS.GetUpperBound(0) Then Exit Sub
                ' Tag IDs start at 1, so column 0 is never read.
                If x.mpt_tag_id < 1 Or x.mpt_tag_id > frmMain.DLL_TAGS.GetUpperBound(1) Then Exit Sub  ' tag ID out of range

                Value = frmMain.DLL_TAGS(DeviceArrIndex, x.mpt_tag_id).CurrentValue

                ' determine whether the value is true/false
                Select Case Value.ToLower
                    Case "false"
                        Target = TargetValue.Value_Off
                    Case "true"
                        Target = TargetValue.Value_On
                    Case "0"
                        Target = TargetValue.Value_Off
                    Case "1"
                        Target = TargetValue.Value_On
                    ' Any other text, including an empty string, counts as Unknown.
                    Case Else
                        Target = TargetValue.Unknown
                End Select


                ' In simulation the tag table is not read, and NewValue keeps whatever was
                ' assigned to it from outside.
                If x.CurrentValue <> Target Then
                    x.NewValue = Target
                End If

            End If

            ' in run mode, we have stable tags, so we can safely look at current value of these tags.
            ' Next step is to find out event type and log the event
            Select Case x.Type
                Case LogServices.DatabaseDefs.EventTypes.etBitOn
                    ' Logs only a change into On. Changes from Unknown to On count, but changes to
                    ' Off or Unknown are not logged.
                    If x.NewValue = TargetValue.Value_On And x.CurrentValue <> TargetValue.Value_On Then LogIt = True
                ' Counter events are never logged or raised.
                Case LogServices.DatabaseDefs.EventTypes.etCounter
                Case Else
                    ' Any change is logged, including changes to or from Unknown.
                    If x.NewValue <> x.CurrentValue Then LogIt = True
            End Select

            Dim Onvalue As Integer ' the value to store
            ' Unknown is stored as 0, the same as Off.
            If x.NewValue = TargetValue.Value_On Then Onvalue = 1 Else Onvalue = 0

            ' Log to the database
            If LogIt Then
                Dim ts As New LogServices.clsSortableTime(Now, "")
                GlobalsCommon.DbCommand1.CommandText = "INSERT INTO eventlog (device_id,event_id,event_timestamp,signal_level) VALUES(" & x.Device_ID.ToString & "," & x.ID.ToString & "," & ts.ToString & "," & Onvalue.ToString & ")"
                GlobalsCommon.DbCommand1.ExecuteNonQuery()


                RaiseEvent EventDetected(x.ID, Onvalue <> 0)

            End If

            ' actual_value is written on every change, even when nothing is logged, for example
            ' for counters and falling edges.
            If x.NewValue <> x.CurrentValue Then
                GlobalsCommon.DbCommand1.CommandText = "UPDATE eventdef SET actual_value = " & Onvalue & " WHERE event_id = " & x.ID
                GlobalsCommon.DbCommand1.ExecuteNonQuery()
            End If

            ' If a database write above throws, this line is not reached, so the change is
            ' detected again on the next scan.
            x.CurrentValue = x.NewValue

        Next

    End Sub

End Class
