''' <summary>
''' Buffers trend points in memory and writes them to trenddata in batches, at most once per
''' WriteInterval seconds. DbConnection must be set before the first LogData call. Each call queues
''' a point; once the interval has passed, it either tries to reopen a closed connection, at most
''' every 5 seconds, or sends all queued points as one multi-statement command. CommitRequired is
''' set to tell the caller that rows were written, and TB shows the latest status or exception text.
''' </summary>
Public Class clsDataLogger
    Private LogBuffer As New ArrayList
    Private LogCmd As SQLite.SQLiteCommand
    Private NextDbAccess As DateTime
    Private NextOpenAttempt As Date
    Private WriteInterval As Single = 4
    Private WriteSuccessCount As Long
    Private WriteFailCount As Long


    Public Class clsTrendPoint
        <CLSCompliant(False)> Public Timestamp As LogServices.clsSortableTime ' date and time
        Public Device_ID As Integer ' device ID (1 ..x)
        Public ID As Integer = 1 ' Measurement ID (1=temperature, 2=pressure)
        Public Value As Single ' the value
    End Class

    Sub New()
        LogCmd = New System.Data.SQLite.SQLiteCommand
        LogCmd.CommandType = CommandType.Text
        ' The first write can happen no earlier than 4 seconds after construction.
        NextDbAccess = DateTime.Now.AddSeconds(WriteInterval)
    End Sub

    WriteOnly Property DbConnection() As SQLite.SQLiteConnection
        Set(ByVal Value As SQLite.SQLiteConnection)
            LogCmd.Connection = Value
        End Set
    End Property

    Sub LogData(ByVal Point As clsTrendPoint, ByVal TB As TextBox, ByRef CommitRequired As Boolean)
        ' When the buffer holds 10000 points, the new point is dropped, not an old one, and the
        ' loss is counted.
        If LogBuffer.Count < 10000 Then
            LogBuffer.Add(Point)
        Else
            WriteFailCount += 1
        End If

        ' if it is time and time elapsed, log all point accumulated
        If DateTime.Compare(DateTime.Now, NextDbAccess) > 0 And LogBuffer.Count > 0 Then


            ' A successful reopen writes nothing on this call. NextDbAccess is not advanced, so
            ' the next call writes the waiting points.
            If LogCmd.Connection.State <> ConnectionState.Open Then

                If DateTime.Compare(DateTime.Now, NextOpenAttempt) >= 0 Then
                    Try
                        LogCmd.Connection.Open()


                    Catch ex As Exception
                        TB.Text = ex.ToString
                        NextOpenAttempt = Now.AddSeconds(5)
                    End Try
                End If
            Else
                Try
                    Dim s As String = ""

                    ' Generate and write to the SQL command the insert data
                    While LogBuffer.Count > 0
                        ' Each point gets its own statement, so two points produce "INSERT
                        ' …(…);INSERT …(…);" in a single command.
                        s += "INSERT INTO trenddata(time,device_id,id,value) values "

                        Dim p As clsTrendPoint
                        p = LogBuffer(0)
                        ' Invariant culture with F2 always gives a '.' decimal separator and two
                        ' decimals, so 3.14159 becomes 3.14.
                        s += "(" + p.Timestamp.ToString + "," + p.Device_ID.ToString + "," + p.ID.ToString + "," + p.Value.ToString("F2", Globalization.CultureInfo.InvariantCulture) + ");"
                        ' Points leave the buffer before the command runs, so if the execute
                        ' fails, that batch is lost.
                        LogBuffer.Remove(p)
                    End While

                    LogCmd.CommandText = s
                    LogCmd.ExecuteNonQuery()

                    ' This is only ever set to True here; the caller must reset it after
                    ' committing.
                    CommitRequired = True

                    WriteSuccessCount += 1
                    TB.Text = "No Error(s)"

                Catch ex As Exception
                    TB.Text = ex.ToString
                End Try

                ' next time to touch the database.
                NextDbAccess = DateTime.Now.AddSeconds(WriteInterval)

            End If

        End If
    End Sub

End Class
