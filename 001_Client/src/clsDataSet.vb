Imports LogServices

''' <summary>
''' Cache of trend points for the registered pens over one time span, filled from the trenddata
''' table and handed out one pen at a time.
''' </summary>
Public Class clsDataSet
    ' keep a collection of datapoints for several trendpens and several periods in time
    Private arrDataPoints As ArrayList = New ArrayList()
    ' keeps a list of regisered trendpens, which should always be present as long as they are registered!!
    Private arrRegisteredPensList As ArrayList = New ArrayList()
    ''' <summary>
    ''' Pen IDs, as strings like the registered list, whose points are currently held in
    ''' arrDataPoints.
    ''' </summary>
    Private arrRetrievedPensList As ArrayList = New ArrayList()
    ' Variables that store the start and enddate of the current buffer
    Private BufferStart As LogServices.clsSortableTime = New clsSortableTime(#1/1/1980#, "")
    Private BufferEnd As LogServices.clsSortableTime = New clsSortableTime(#1/1/1980#, "")

    Function RegisterTrendpen(ByVal ID As Integer) As clsDataSet
        RegisterTrendpen = Nothing
        ' Returns Nothing for a duplicate or negative ID, and Me only when the pen was added.
        If Not arrRegisteredPensList.Contains(ID.ToString) And ID >= 0 Then
            arrRegisteredPensList.Add(ID.ToString)
            Return Me
        End If
    End Function

    Sub UnregisterTrendpen(ByVal ID As Integer)
        If arrRegisteredPensList.Contains(ID.ToString) Then
            arrRegisteredPensList.Remove(ID.ToString)
            arrRetrievedPensList.Remove(ID.ToString)
            ' We need to Remove ALL datapoints from all associated Trendpens!
            Dim DataPoint As clsTrendPen.clsTrendPoint
            ' Matches are collected first and removed afterwards, because the indexed loop's bound
            ' is fixed at its start and removing inside it would shift the remaining items.
            Dim arrRemovalList As ArrayList = New ArrayList
            For iCounter As Integer = 0 To arrDataPoints.Count - 1
                DataPoint = arrDataPoints(iCounter)
                If DataPoint.ID = ID Then
                    arrRemovalList.Add(DataPoint)
                End If
            Next
            ' Remove the items in the removal list
            For Each DataPoint In arrRemovalList
                arrDataPoints.Remove(DataPoint)
            Next
        End If
    End Sub

    <CLSCompliant(False)>
    Function AquireData(ByVal Pen_ID As Integer, ByVal Device_ID As Integer, ByVal iStart As clsSortableTime, ByVal iEnd As clsSortableTime, Optional ByVal ForceReadDatabase As Boolean = False) As ArrayList
        ' If ( not iStart is in the cached region OR iEnd not in the cached region ) then fill the cache;
        Dim ReadBufferNeeded As Boolean = Not BufferStart.DT = iStart.DT Or Not BufferEnd.DT = iEnd.DT
        ' Find out if any of the registered datasets is not registered in the current buffer.
        '  if yes, read the cache.
        Dim sPen_ID As String
        Dim UnreadPenFound As Boolean
        For Each sPen_ID In arrRegisteredPensList
            If Not arrRetrievedPensList.Contains(sPen_ID) Then
                UnreadPenFound = True
                Exit For
            End If
        Next
        Dim arrReturnValue As ArrayList = New ArrayList
        ' With no registered pens the ID filter would be empty, so an empty list is returned
        ' before any query is built.
        If arrRegisteredPensList.Count = 0 Then
            Return arrReturnValue
        End If
        If ReadBufferNeeded Or UnreadPenFound Or ForceReadDatabase Then
            ' fill the cache
            Dim sListOfRequestedPens As String = ""
            Dim FirstPostFoundYet As Boolean = False
            ' A new span or a forced read rebuilds the whole cache; otherwise only the missing
            ' pens are read and appended.
            If ReadBufferNeeded Or ForceReadDatabase Then
                arrDataPoints.Clear()
                arrRetrievedPensList.Clear()
                For Each sPen_ID In arrRegisteredPensList
                    arrRetrievedPensList.Add(sPen_ID)
                    If FirstPostFoundYet Then
                        sListOfRequestedPens &= " OR "
                    End If
                    sListOfRequestedPens &= "ID=" & sPen_ID
                    FirstPostFoundYet = True
                Next
            Else ' A few additional pens were requested, read those to add them to the buffer
                Dim arrPensToRead As ArrayList = New ArrayList
                For Each sPen_ID In arrRegisteredPensList
                    ' First find all additional pens
                    If Not arrRetrievedPensList.Contains(sPen_ID) Then
                        arrPensToRead.Add(sPen_ID)
                    End If
                Next
                ' Then Read all additional pends
                For Each sPen_ID In arrPensToRead
                    arrRetrievedPensList.Add(sPen_ID)
                    If FirstPostFoundYet Then
                        sListOfRequestedPens &= " OR "
                    End If
                    sListOfRequestedPens &= "ID=" & sPen_ID
                    FirstPostFoundYet = True
                Next
            End If

            ' The span is open at the start and closed at the end, so start 100 and end 200 keep
            ' time 200 but drop 100. Rows come back in time order.
            GlobalsCommon.DbCommand1.CommandText = "SELECT time,ID,value FROM trenddata WHERE (" & sListOfRequestedPens & ") AND device_id = " & Device_ID & " AND time > " & iStart.ToString & " AND time <= " & iEnd.ToString & " ORDER BY time"
            Try
                GlobalsCommon.DbReader1 = GlobalsCommon.DbCommand1.ExecuteReader
            Catch ex As Exception
                arrDataPoints.Clear()
                arrRetrievedPensList.Clear()
                GlobalsCommon.DbReader1.Close()
                Return arrReturnValue
            End Try

            Dim pnt As clsTrendPen.clsTrendPoint
            Do While GlobalsCommon.DbReader1.Read
                pnt = New clsTrendPen.clsTrendPoint
                pnt.Timestamp = New clsSortableTime(#1/1/1980#, GlobalsCommon.DbReader1.GetInt64(0)).DT
                pnt.ID = GlobalsCommon.DbReader1.GetInt32(1)
                pnt.Value = GlobalsCommon.DbReader1.GetDouble(2)
                arrDataPoints.Add(pnt)
            Loop
            GlobalsCommon.DbReader1.Close()
            ' Set the new buffer boundaries
            BufferStart.DT = iStart.DT
            BufferEnd.DT = iEnd.DT
        End If
        ' let the trendpen instance get the datapoints it's interested in:
        For Each pnt As clsTrendPen.clsTrendPoint In arrDataPoints
            ' Points of other pens stay cached for their own calls.
            If pnt.ID = Pen_ID Then
                arrReturnValue.Add(pnt)
            End If
        Next
        Return arrReturnValue
    End Function
End Class
