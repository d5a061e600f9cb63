Imports System.Threading

''' <summary>
''' Holds the shared wire constants and job types, plus a client and a server class that exchange
''' framed, '#'-separated job messages over TCP.
''' </summary>
Public Module RealtimeData
#Region " Declarations "
    Public Const TRENDSERVER_PORT As Integer = 9105
    Public Const SCANRATE_ANALOGUE As Single = 0.5 'seconds
    Public Const SCANRATE_DIGITAL As Single = 0.1 'seconds
    ''' <summary>
    ''' ReDim takes an upper bound, so the buffers sized with this constant hold BYTE_BUFFERSIZE + 1
    ''' bytes; the server reads at most BYTE_BUFFERSIZE bytes per Receive.
    ''' </summary>
    Public Const BYTE_BUFFERSIZE As Integer = 4096
    ''' <summary>
    ''' en-US formatting writes decimals with a dot whatever the machine culture is, so trend values
    ''' reach the client in one fixed format.
    ''' </summary>
    Public nfi As System.Globalization.NumberFormatInfo = New System.Globalization.CultureInfo("en-US", False).NumberFormat

    ''' <summary>
    ''' The numeric value of each member is what goes on the wire as the job type field. Source1 is
    ''' 1 and the rest count up to 9, and the server's Select Case matches on these same numbers.
    ''' </summary>
    Public Enum JobTypeNr
        Source1_LiveTrendValues = 1
        Source2_ReadPlcValues
        Source3_WritePlcValues
        Source4_ReadDongleInfo
        Source5_Ping
        Source6_Logout
        Source7_DeviceOnlineCheck
        Source8_ReadPlcVersionNr
        Source9_WakeUpDatalogger
    End Enum
#End Region

#Region " RemoteJob "
    ''' <summary>
    ''' One request/reply slot. StartJob sets IsPosted, the client's sender thread sets IsSent when
    ''' it batches the job, and assigning IncommingMessage clears both and sets IsDone.
    ''' DisposeRequest makes the sender drop the job from JobList.
    ''' </summary>
    Public Class RemoteJob
        Public JobResults() As String
        Public OutgoingMessage As String
        Public IsPosted As Boolean
        Public IsSent As Boolean
        Public IsDone As Boolean
        Public DisposeRequest As Boolean
        ''' <summary>
        ''' Stays -1 until StartJob runs, so no reply id (0 to 999) can match a job that was never
        ''' started.
        ''' </summary>
        Public JobIdentifier As Integer = -1
        Public PostedOn As Date
        Private JobTypePending As JobTypeNr

        Public Sub StartJob(ByVal Type As JobTypeNr, _
                            ByVal Resource As String, _
                            Optional ByVal ItemList() As String = Nothing, _
                            Optional ByVal ItemValues() As String = Nothing)
            Dim i As Integer

            ' A job that is still posted or in flight is not restarted and the call is silently
            ' ignored, so callers must wait for IsDone before reusing the job.
            If IsSent Or IsPosted Then Exit Sub

            'reset counter after 999
            UniqueIdentifier += 1
            ' The counter is shared by all jobs, so ids run 1 to 999 and then wrap: after 999 the
            ' next increment gives 1000, which is reset to 0.
            If UniqueIdentifier > 999 Then UniqueIdentifier = 0

            JobIdentifier = UniqueIdentifier
            OutgoingMessage = ""
            ' Builds "id#type#resource#items#". For example, id 7 with a ping and an empty
            ' resource gives "7#5##0;;;#".
            OutgoingMessage &= JobIdentifier.ToString & "#"
            OutgoingMessage &= CInt(Type).ToString & "#"
            OutgoingMessage &= Resource & "#"

            ' VB's And evaluates both sides, which is harmless here because both sides are only
            ' IsNothing tests.
            If Not IsNothing(ItemList) And IsNothing(ItemValues) Then
                'items have no values
                OutgoingMessage &= ItemList.Length.ToString & ";"
                For i = 0 To ItemList.Length - 1
                    ' Each item gets an empty value field, so the server's pair positions (2i+1
                    ' for the item, 2i+2 for the value) still line up. Items {"4","9"} give
                    ' "2;4;;9;;".
                    OutgoingMessage &= ItemList(i) & ";;"
                Next i
            ElseIf Not IsNothing(ItemList) And Not IsNothing(ItemValues) Then
                'items with values
                OutgoingMessage &= ItemList.Length.ToString & ";"
                For i = 0 To ItemList.Length - 1
                    ' ItemValues is indexed by ItemList's positions, so it must be at least as
                    ' long as ItemList.
                    OutgoingMessage &= ItemList(i) & ";" & ItemValues(i) & ";"
                Next i
            Else
                'no items, no values
                OutgoingMessage &= "0;;;"
            End If
            ' This closing '#' ends the items field, so the server reads it as the fourth
            ' '#'-field of this job.
            OutgoingMessage &= "#"
            'if something goes wrong in sending job
            'reset after a few seconds

            PostedOn = Now
            ' IsDone is cleared before IsPosted is set, so a waiter polling IsDone cannot see the
            ' previous reply's flag once the job is visible to the sender.
            IsDone = False
            ' Setting IsPosted last is the signal that the sender thread picks up on its next
            ' pass.
            IsPosted = True
        End Sub

        ''' <summary>
        ''' Takes the result field "count;r0;r1;...;" and splits it into JobResults. For example,
        ''' "2;12.5;7;" gives {"12.5","7"}. It then resets the flags so the job can be started
        ''' again.
        ''' </summary>
        Public WriteOnly Property IncommingMessage() As String
            Set(ByVal value As String)
                Dim i As Integer
                Dim e As Integer

                If value.Split(";").Length > 0 Then
                    ' The count is converted implicitly from text. A non-numeric count throws, and
                    ' inside the sender thread that lands in its Catch, which marks the client
                    ' disconnected.
                    e = value.Split(";")(0)
                    ' A count of 0 gives ReDim JobResults(-1), which is an empty array.
                    ReDim JobResults(e - 1)
                    For i = 0 To (e - 1)
                        JobResults(i) = value.Split(";")(1 + i)
                    Next
                End If
                IsPosted = False
                IsSent = False
                ' IsDone is set after IsPosted and IsSent are cleared, so a waiter that sees it
                ' can call StartJob again at once.
                IsDone = True
            End Set
        End Property

        ''' <summary>
        ''' Shared across every RemoteJob, so ids are unique only within one 1000-value cycle.
        ''' </summary>
        Public Shared UniqueIdentifier As Integer

    End Class
#End Region

#Region " Realtime Client "
    ''' <summary>
    ''' Connect opens the socket, posts a ping on LocalJob and starts Send_RT_ServerJob on its own
    ''' thread. Callers add RemoteJobs to JobList, and the thread sends every posted job in one
    ''' framed message per round trip and routes each reply to its job by id. LogOff sends a logout
    ''' and asks the thread to stop, and CloseSocket releases the socket.
    ''' </summary>
    Public Class clsRealtimeClient
        Private RTClient As New System.Net.Sockets.TcpClient
        ''' <summary>
        ''' The time of the last write. It bounds the wait for a reply and drives the idle ping.
        ''' Before the first write it holds the default Date, so the first idle check already counts
        ''' as overdue.
        ''' </summary>
        Private TransactionStart As Date
        Private mTimeout As Integer
        Private mSendInterval As Integer
        ''' <summary>
        ''' Callers add jobs and the sender thread reads the list on each pass. Jobs leave the list
        ''' only through DisposeRequest.
        ''' </summary>
        Public JobList As ArrayList
        Public IsConnected As Boolean
        Public IsBusy As Boolean
        Public ClientStopRequest As Boolean
        Public ClientHasStopped As Boolean
        ''' <summary>
        ''' The first entry of JobList. It carries the connect ping, the idle pings and the logout.
        ''' </summary>
        Private LocalJob As RemoteJob
        ''' <summary>
        ''' The err_ counters count replies rejected at each validation step, and the nfo_ counters
        ''' count activity. Only the sender thread increments them.
        ''' </summary>
        Public err_Repeated As Integer
        Public err_ChecksumNoMatch As Integer
        Public err_ChecksumNotNumeric As Integer
        Public err_MsgTooShort As Integer
        Public err_ErrorTextFound As Integer
        Public err_JobIdentNotNumeric As Integer
        Public nfo_PingCount As Integer
        Public nfo_JobsProcessed As Long
        Public nfo_MessagesSent As Long
        ''' <summary>
        ''' Idle seconds without a write before the sender posts a ping. This keeps the server's
        ''' 30-second inactivity limit from ending the session.
        ''' </summary>
        Private PING_INTERVAL As Integer = 5 'seconds

        Enum TransactionResult
            Success = 1
            Timeout
            [Exception]
        End Enum

        Public Sub New()
            JobList = New ArrayList
            'connect with a local job
            LocalJob = New RemoteJob
            JobList.Add(LocalJob)

            err_ChecksumNoMatch = 0
            err_ChecksumNotNumeric = 0
            err_Repeated = 0
            err_MsgTooShort = 0
            err_ErrorTextFound = 0
            err_JobIdentNotNumeric = 0
            nfo_PingCount = 0
            nfo_JobsProcessed = 0
            nfo_MessagesSent = 0
        End Sub

        ''' <summary>
        ''' Returns Success if the ping reply arrives within Timeout_ms + SendInterval_ms of posting
        ''' it, and Timeout (with a message box) otherwise. If connecting or starting the thread
        ''' throws, it returns Exception and sets ExceptionDetails to the message; ExceptionDetails
        ''' is left untouched in the other cases.
        ''' </summary>
        Public Function Connect(ByVal _
                            HostnameServer As String, _
                            ByVal SendInterval_ms As Integer, _
                            ByVal Timeout_ms As Integer, _
                            ByVal Attempts As Integer, _
                            ByVal PortNumber As Integer, _
                            ByRef ExceptionDetails As String) As clsRealtimeClient.TransactionResult

            Dim RTThread As ThreadStart
            Dim t_Thread As Thread
            Dim SendDuration As TimeSpan

            mTimeout = Timeout_ms
            mSendInterval = SendInterval_ms
            ' Set before connecting because the sender loop runs only while IsConnected is True;
            ' the Catch resets it on failure.
            IsConnected = True

            Try
                'start the protocol engine
                If IsNothing(RTClient) Then
                    ' CloseSocket sets RTClient to Nothing, so a later Connect needs a fresh
                    ' TcpClient here.
                    RTClient = New System.Net.Sockets.TcpClient
                End If
                RTClient.Connect(HostnameServer, PortNumber)
                ' A blocking Read that gets no data within mTimeout ms throws, and the sender's
                ' Catch then marks the client disconnected.
                RTClient.ReceiveTimeout = mTimeout

                'send a local job to test the connectivity, posted before the protocol thread
                'starts, which would otherwise post its own ping on the same job at the same time
                LocalJob.StartJob(JobTypeNr.Source5_Ping, "")

                RTThread = New ThreadStart(AddressOf Send_RT_ServerJob)
                t_Thread = New Thread(RTThread)
                t_Thread.Start()

                'do until job is done or cancelled
                Do
                    Thread.Sleep(10)
                    ' Polls every 10 ms. With Timeout 2000 and interval 100, it gives up about
                    ' 2100 ms after PostedOn.
                    SendDuration = Now.Subtract(LocalJob.PostedOn)
                Loop While SendDuration.TotalMilliseconds < (mTimeout + mSendInterval) And Not LocalJob.IsDone

                If LocalJob.IsDone Then
                    Connect = TransactionResult.Success
                Else
                    Connect = TransactionResult.Timeout
                    MsgBox(My.Resources.ERR_MAXNR_CLIENT, MsgBoxStyle.Exclamation)
                End If
            Catch ex As Exception
                IsConnected = False
                ExceptionDetails = ex.Message
                Connect = TransactionResult.Exception
            End Try
        End Function

        ''' <summary>
        ''' The sender thread's body. Each pass drops disposed jobs, re-arms jobs that were sent
        ''' more than 2 s ago, and collects posted, unsent jobs. With nothing to send it pings or
        ''' sleeps; otherwise it frames the batch, writes it, waits up to mTimeout for data, reads
        ''' the header and then the declared length, validates the reply and hands each result to
        ''' the job with the matching id.
        ''' </summary>
        Protected Sub Send_RT_ServerJob()
            Dim PlcMsgBuffer() As Byte
            Dim PlcRcvBuffer() As Byte
            Dim NumberOfBytesRecv As Integer
            Dim i As Integer
            Dim TotalBytesRecvd As Integer
            Dim JobCount As Integer
            Dim ReceivedAnswer As String
            Dim threadInstance As Thread
            Dim Message As String = ""
            Dim JobsToBeRemoved As New ArrayList
            Dim JobsToBeSent As New ArrayList

            ' Both buffers start at BYTE_BUFFERSIZE + 1 bytes; the receive buffer grows below if a
            ' reply declares more.
            ReDim PlcRcvBuffer(BYTE_BUFFERSIZE)
            ReDim PlcMsgBuffer(BYTE_BUFFERSIZE)
            'setup thread for the server job
            threadInstance = Thread.CurrentThread

            ' Ends when a stop is requested or a socket error clears IsConnected.
            Do While Not ClientStopRequest And IsConnected
' Idle passes jump back here, so the Do While test is not re-evaluated on them; only the
' ClientStopRequest check below ends an idle wait.
ConsiderNextLoop:
                JobsToBeRemoved.Clear()
                JobsToBeSent.Clear()
                'make a todo list: (1) Remove those canceled (2) Hook up those new 
                For Each TheJob As RemoteJob In JobList
                    If TheJob.DisposeRequest Then
                        JobsToBeRemoved.Add(TheJob)
                    Else
                        Dim Was_SentButNotFinished As Boolean = TheJob.IsSent
                        Dim SentDuration As TimeSpan = Now.Subtract(TheJob.PostedOn)
                        ' A job sent but unanswered more than 2 s after PostedOn becomes unsent
                        ' and is batched again. PostedOn is not refreshed, so the job qualifies on
                        ' every later pass until a reply sets IsDone.
                        If Was_SentButNotFinished And SentDuration.TotalSeconds > 2 Then
                            'silent repeats
                            TheJob.IsSent = False
                            err_Repeated += 1
                        End If
                        If TheJob.IsPosted And Not TheJob.IsSent Then
                            'hook this one
                            JobsToBeSent.Add(TheJob)
                        End If
                    End If
                Next

                ' Removal happens after the enumeration because changing an ArrayList inside its
                ' For Each throws.
                For Each TheJob As RemoteJob In JobsToBeRemoved
                    JobList.Remove(TheJob)
                Next

                If JobsToBeSent.Count = 0 Then
                    Dim DurSinceLastMsg As TimeSpan = Now.Subtract(TransactionStart)
                    If DurSinceLastMsg.TotalSeconds > PING_INTERVAL Then 'check with CPU whether it is still there
                        ' StartJob ignores the call while LocalJob is still posted or sent, so at
                        ' most one ping is outstanding. The new ping is collected on the next
                        ' pass.
                        LocalJob.StartJob(JobTypeNr.Source5_Ping, "")
                        nfo_PingCount += 1
                    Else
                        Thread.Sleep(mSendInterval)
                    End If
                End If

                If (JobsToBeSent.Count = 0) And (Not ClientStopRequest) Then
                    'no work to do
                    GoTo ConsiderNextLoop
                ElseIf ClientStopRequest Then
                    GoTo CloseThisServerJob
                End If

                JobCount = JobsToBeSent.Count
                ' Body layout: the job count, '#', then each job's own "id#type#resource#items#"
                ' string.
                Message = JobCount.ToString & "#"
                For Each TheJob As RemoteJob In JobsToBeSent
                    Message &= TheJob.OutgoingMessage
                    nfo_JobsProcessed += 1
                    TheJob.IsSent = True
                Next

                nfo_MessagesSent += 1
                ' The nine-digit length counts the 10-character header itself. For example, body
                ' "1#7#5##0;;;#" (12 chars) becomes "000000022#1#7#5##0;;;#", which is 22 chars.
                Message = (Message.Length + 10).ToString("D09") & "#" & Message

                'send message
                IsBusy = True
                ' Code page 28591 encodes each character as one byte, so Message.Length is the
                ' number of bytes written below.
                PlcMsgBuffer = System.Text.Encoding.GetEncoding(28591).GetBytes(Message)
                Try
                    TransactionStart = Now
                    RTClient.GetStream.Write(PlcMsgBuffer, 0, Message.Length)

                    'wait for reply
                    Do While Not RTClient.GetStream.DataAvailable And Now < TransactionStart.AddMilliseconds(mTimeout)
                        ' Busy-waits with DoEvents until data arrives or mTimeout passes. If
                        ' nothing arrives, the batch stays marked as sent and is resent by the
                        ' 2-second rule.
                        Application.DoEvents()
                    Loop

                    If RTClient.GetStream.DataAvailable Then
                        'a reply may come in several parts: read its header, then as many bytes as it gives
                        NumberOfBytesRecv = 0
                        ' The first target is the 10-byte header. Once exactly 10 bytes are in,
                        ' the target becomes the declared total: "000000022#" means 12 more bytes
                        ' are read.
                        TotalBytesRecvd = 10
                        Do While NumberOfBytesRecv < TotalBytesRecvd
                            ' Grows the buffer when a reply declares more bytes than it can hold.
                            If TotalBytesRecvd > PlcRcvBuffer.Length Then ReDim Preserve PlcRcvBuffer(TotalBytesRecvd)
                            i = RTClient.GetStream.Read(PlcRcvBuffer, NumberOfBytesRecv, TotalBytesRecvd - NumberOfBytesRecv)
                            ' Read returns 0 when the peer has closed the connection; the partial
                            ' reply then fails the length check below.
                            If i = 0 Then Exit Do
                            NumberOfBytesRecv += i
                            ' Reads never ask for more than is missing, so the count lands exactly
                            ' on 10. Math.Max keeps the target at 10 when Val gives 0 for a
                            ' non-numeric header, which ends the loop.
                            If NumberOfBytesRecv = 10 Then TotalBytesRecvd = Math.Max(10, Val(System.Text.Encoding.GetEncoding(28591).GetString(PlcRcvBuffer, 0, 9)))
                        Loop
                        ReceivedAnswer = System.Text.Encoding.GetEncoding(28591).GetString(PlcRcvBuffer, 0, NumberOfBytesRecv)

                        'check for valid answer
                        If ReceivedAnswer.Length >= 10 Then
                            If IsNumeric(ReceivedAnswer.Substring(0, 9)) Then
                                TotalBytesRecvd = Val(ReceivedAnswer.Substring(0, 9))
                                ' Accepts the reply only if the declared length equals the bytes
                                ' actually read; otherwise it is counted as a mismatch.
                                If TotalBytesRecvd = NumberOfBytesRecv Then 'whole message has been received
                                    ReceivedAnswer = ReceivedAnswer.Substring(10, TotalBytesRecvd - 10)
                                    ' The server answers "error not recognized" when it cannot
                                    ' parse a request.
                                    If Not ReceivedAnswer.StartsWith("error") Then
                                        ' Reply layout: the count, then for each job three fields
                                        ' (id, echoed type, result) at positions 3i+1, 3i+2 and
                                        ' 3i+3.
                                        JobCount = ReceivedAnswer.Split("#")(0)
                                        For i = 0 To JobCount - 1
                                            Dim JobID, JobResult As String
                                            JobID = ""
                                            Message = ""
                                            JobResult = ""
                                            JobID = ReceivedAnswer.Split("#")(i * 3 + 1)
                                            Message = ReceivedAnswer.Split("#")(i * 3 + 2)
                                            JobResult = ReceivedAnswer.Split("#")(i * 3 + 3)
                                            If IsNumeric(JobID) Then
                                                For Each TheJob As RemoteJob In JobList
                                                    ' Ids are compared as numbers, and every job holding
                                                    ' this id receives the result.
                                                    If CDbl(JobID) = TheJob.JobIdentifier Then
                                                        ' Setting this finishes the job: JobResults is
                                                        ' filled and IsDone becomes True.
                                                        TheJob.IncommingMessage = JobResult
                                                    End If
                                                Next
                                            Else
                                                err_JobIdentNotNumeric += 1
                                            End If
                                        Next i
                                    Else
                                        err_ErrorTextFound += 1
                                    End If
                                Else
                                    err_ChecksumNoMatch += 1
                                End If
                            Else
                                err_ChecksumNotNumeric += 1
                            End If
                        Else
                            err_MsgTooShort += 1
                        End If
                    End If
                Catch ex As Exception
                    ' Any failure in this round trip, whether a write error, a read timeout or a
                    ' parse error, ends the session: the loop stops at its next test.
                    IsConnected = False
                    'by design no throw exception
                End Try
                IsBusy = False
                ' Paces the batches by the caller's send interval.
                Thread.Sleep(mSendInterval)
            Loop
CloseThisServerJob:
            ' Set before the thread aborts itself, so pollers can tell that the loop has ended.
            ClientHasStopped = True
            threadInstance.Abort()
        End Sub

        ''' <summary>
        ''' Releases the socket; Connect builds a new TcpClient next time because it checks for
        ''' Nothing.
        ''' </summary>
        Public Sub CloseSocket()
            If Not IsNothing(RTClient) Then RTClient.Close()
            RTClient = Nothing
        End Sub

        ''' <summary>
        ''' Posts a logout on LocalJob and waits up to 1000 ms for a reply. Success clears
        ''' IsConnected; either way the sender thread is then asked to stop.
        ''' </summary>
        Public Function LogOff() As TransactionResult
            'send a logout job
            LocalJob.StartJob(JobTypeNr.Source6_Logout, "")
            Dim SendDuration As TimeSpan
            'do until job is done or cancelled
            Do
                ' DoEvents keeps the calling UI responsive while it polls.
                Application.DoEvents()
                SendDuration = Now.Subtract(LocalJob.PostedOn)
            Loop While SendDuration.TotalMilliseconds < 1000 And Not LocalJob.IsDone
            If LocalJob.IsDone Then
                IsConnected = False
                LogOff = TransactionResult.Success
            Else
                LogOff = TransactionResult.Timeout
            End If
            Thread.Sleep(100)

            ' The sender loop sees this at its next check and exits whether or not the logout was
            ' answered.
            ClientStopRequest = True
        End Function

    End Class
#End Region

#Region " Realtime Server "
    ''' <summary>
    ''' The constructor starts the listener and the DetectClients thread. DetectClients starts one
    ''' ProcessRequest thread per pending connection up to MaxNrOfClients, and each of those accepts
    ''' its own socket, answers framed requests through Execute_RT_ServerJob and decrements
    ''' ClientCount on exit. Terminate sets StopListening; DetectClients then waits for ClientCount
    ''' to reach zero, stops the listener and raises Terminated.
    ''' </summary>
    Public Class clsRealtimeServer
        'listen to incomming connections
        Private TcpListener As System.Net.Sockets.TcpListener
        'for the server threads:
        Private StopListening As Boolean
        ''' <summary>
        ''' Counts replies across all client threads and is reported through the Message event.
        ''' </summary>
        Private ReplyCounter As Integer
        Private ThisThread As System.Threading.Thread
        ''' <summary>
        ''' Becomes True only after every client thread has ended and the listener has stopped.
        ''' </summary>
        Public ServerIdle As Boolean
        ''' <summary>
        ''' Changed through Interlocked: incremented by DetectClients and decremented by each
        ''' ProcessRequest thread on exit.
        ''' </summary>
        Public ClientCount As Integer
        Private MaxNrOfClients As Integer
        Public Event Message(ByVal value As String)
        Public Event LoginLogoff(ByVal ClientCount As Integer)
        Public Event Terminated()
        Public Event WakeupDatalogger()
        'keep access to PLC
        Private DLL_TAG_LIST(,) As Common.MPT
        ''' <summary>
        ''' Returned for job type 4; it reads "??" until the host sets it.
        ''' </summary>
        Public Dongle_ID As String

        Public Sub New(ByVal MaxClient As Integer, ByVal PortNumber As Integer)
            'try to start single listener
            MaxNrOfClients = MaxClient

            ' IPAddress.Any listens on all local interfaces.
            TcpListener = New System.Net.Sockets.TcpListener(System.Net.IPAddress.Any, PortNumber)
            TcpListener.Start()
            Dim ThreadStart As System.Threading.ThreadStart
            ThreadStart = AddressOf DetectClients
            ThisThread = New System.Threading.Thread(ThreadStart)
            ThisThread.Start()
            DLL_TAG_LIST = Nothing
            Dongle_ID = "??"
        End Sub

        Public Sub Terminate()
            StopListening = True
        End Sub

        ''' <summary>
        ''' Stores a reference to the caller's array, so reads see its current elements and writes
        ''' change them in place.
        ''' </summary>
        Public Sub Register_DLL_TAGS_Source(ByRef DllTags(,) As Common.MPT)
            DLL_TAG_LIST = DllTags
        End Sub

        ''' <summary>
        ''' Polls Pending every 100 ms instead of blocking on Accept, so that StopListening is
        ''' noticed.
        ''' </summary>
        Protected Sub DetectClients()
            Dim RemoteSocket As System.Net.Sockets.Socket
            Dim ThreadStart As System.Threading.ThreadStart
            RaiseEvent Message("Waiting for client")
            Dim threadInstance As System.Threading.Thread
            threadInstance = System.Threading.Thread.CurrentThread
            Do Until StopListening
                If TcpListener.Pending Then
                    'listen to client requests => plc scanner
                    If ClientCount < MaxNrOfClients Then
                        'there are spots left next client can be served
                        ThreadStart = AddressOf ProcessRequest
                        ' The new thread calls AcceptSocket itself; this thread only counts the
                        ' client and raises LoginLogoff.
                        ThisThread = New System.Threading.Thread(ThreadStart)
                        ThisThread.Start()
                        Interlocked.Increment(ClientCount)
                        RaiseEvent LoginLogoff(ClientCount)
                    Else
                        ' When all slots are taken, the connection is accepted and closed at once,
                        ' so the client gets no reply.
                        RemoteSocket = TcpListener.AcceptSocket()
                        RemoteSocket.Shutdown(Net.Sockets.SocketShutdown.Both)
                        RemoteSocket.Close()
                    End If
                End If
                Thread.Sleep(100)
            Loop

            'wait until last client thread also dies
            Do While ClientCount > 0
                Thread.Sleep(100)
            Loop
            TcpListener.Stop()
            ServerIdle = True
            RaiseEvent Terminated()
        End Sub

        ''' <summary>
        ''' Parses "count#id#type#resource#items#..." with four fields per job and builds
        ''' "count#id#type#result#..." with three fields per job. Logout is set for job type 6. Any
        ''' parse error throws to ProcessRequest, which then answers "error not recognized".
        ''' </summary>
        Private Function Execute_RT_ServerJob(ByVal Cmd As String, _
                                              ByRef Logout As Boolean) As String
            Dim NumberOfJobs As Integer

            ' An empty count field leaves NumberOfJobs at 0, and the answer is just "0#".
            If (Cmd.Split("#")(0)).Length > 0 Then
                NumberOfJobs = CInt(Cmd.Split("#")(0))
            End If

            Dim JobAnswer As String = NumberOfJobs & "#"

            For JobIterator As Integer = 0 To NumberOfJobs - 1
                Dim JobIdentifier As String = ""
                Dim JobType As String = ""
                Dim ResourceName As String = ""
                Dim NumberOfitems As String = ""
                Dim RequestItems As String = ""

                ' Job i's fields sit at positions 4i+1 to 4i+4; a missing field throws.
                JobIdentifier = Cmd.Split("#")(JobIterator * 4 + 1)
                JobType = Cmd.Split("#")(JobIterator * 4 + 2)
                ResourceName = Cmd.Split("#")(JobIterator * 4 + 3)
                RequestItems = Cmd.Split("#")(JobIterator * 4 + 4)

                Dim DeviceRow As Integer
                Dim iItem As Integer
                Dim DeviceID As Integer
                ' Resource names with this prefix carry a number before the first '.', e.g.
                ' "Coffee3.x" gives DeviceID 3 and DeviceRow 2. Other names leave DeviceRow as it
                ' was, which is 0 on the first job.
                If ResourceName.StartsWith("Coffee") Then
                    DeviceID = CInt(ResourceName.Split(".")(0).Replace("Coffee", ""))
                    DeviceRow = DeviceID - 1
                End If

                'header echo
                JobAnswer &= JobIdentifier & "#" & JobType & "#"
                Dim ListWithResults, ItemListToDo, ItemValueList As String
                Select Case CInt(JobType)
                    ' Items arrive as "n;id;;id;;" with each id at 2i+1. A found trend returns
                    ' "actual|maxdev|setpoint|ratio|units|", and an unknown id returns "-1".
                    Case JobTypeNr.Source1_LiveTrendValues
                        Dim NrOfTrenders, TrenderID As Integer
                        Dim TrenderValues As String
                        NrOfTrenders = RequestItems.Split(";")(0)
                        ListWithResults = NrOfTrenders.ToString & ";"
                        For iItem = 0 To NrOfTrenders - 1
                            TrenderID = RequestItems.Split(";")(iItem * 2 + 1)
                            TrenderValues = ""
                            For Each _MyTrend As Trender In Trender.colTrenders
                                If _MyTrend.Id = TrenderID Then
                                    ' "F2" with nfi turns 12.5 into "12.50" with a dot; the ratio
                                    ' uses six decimals.
                                    TrenderValues = _MyTrend.Actual.ToString("F2", nfi)
                                    TrenderValues &= "|" & _MyTrend.MaxDev.ToString("F2", nfi)
                                    TrenderValues &= "|" & _MyTrend.Setpoint.ToString("F2", nfi)
                                    TrenderValues &= "|" & _MyTrend.eng_ratio.ToString("F6", nfi)
                                    TrenderValues &= "|" & _MyTrend.eng_units
                                    TrenderValues &= "|"
                                    Exit For
                                End If
                            Next
                            If TrenderValues.Length > 0 Then
                                ListWithResults &= TrenderValues & ";"
                            Else
                                ListWithResults &= "-1;"
                            End If
                        Next
                        JobAnswer &= ListWithResults & "#"

                    ' Each id reads CurrentValue at (DeviceRow, id). The bounds check starts ids
                    ' at 1, an id outside the table gives "-1;", and a missing table gives
                    ' "dll_not_registered;".
                    Case JobTypeNr.Source2_ReadPlcValues
                        Dim NrOfSigDO As Integer
                        Dim SigDOID, SigDOValue As String
                        Dim Ready_To_Read As Boolean
                        NrOfSigDO = RequestItems.Split(";")(0)
                        ListWithResults = NrOfSigDO.ToString & ";"
                        For iItem = 0 To NrOfSigDO - 1
                            'iitem is nr of job/ has to be corresponding with client
                            SigDOID = RequestItems.Split(";")(iItem * 2 + 1)
                            SigDOValue = "-1;"
                            Ready_To_Read = False
                            If Not IsNothing(DLL_TAG_LIST) Then
                                ' VB's And does not short-circuit, so CDbl(SigDOID) runs even when
                                ' the row is out of range; a non-numeric id throws and the whole
                                ' request fails.
                                If DeviceRow >= 0 And DeviceRow <= DLL_TAG_LIST.GetUpperBound(0) And CDbl(SigDOID) >= 1 And CDbl(SigDOID) <= DLL_TAG_LIST.GetUpperBound(1) Then SigDOValue = DLL_TAG_LIST(DeviceRow, CInt(SigDOID)).CurrentValue & ";"
                                Ready_To_Read = True
                            End If
                            If Not Ready_To_Read Then SigDOValue = "dll_not_registered;"
                            ListWithResults &= SigDOValue
                        Next
                        JobAnswer &= ListWithResults & "#"
                    Case JobTypeNr.Source3_WritePlcValues
                        'set
                        Dim value, item As String
                        ' Items arrive as "n;item;value;..." pairs, with item at 2i+1 and value at
                        ' 2i+2.
                        Dim NrOfSigAO As Integer = CInt(RequestItems.Split(";")(0))
                        Dim Answer As String = ""
                        ListWithResults = NrOfSigAO.ToString & ";"
                        For iItem = 0 To NrOfSigAO - 1
                            Answer = "dll_set_not_found;"
                            item = RequestItems.Split(";")(iItem * 2 + 1)
                            value = RequestItems.Split(";")(iItem * 2 + 2)
                            Dim Ready_To_Write As Boolean = False
                            If Not IsNothing(DLL_TAG_LIST) Then
                                If DeviceRow >= DLL_TAG_LIST.GetLowerBound(0) And DeviceRow <= DLL_TAG_LIST.GetUpperBound(0) And CDbl(item) >= DLL_TAG_LIST.GetLowerBound(1) And CDbl(item) <= DLL_TAG_LIST.GetUpperBound(1) Then
                                    ' Only NewValue is set here; the reply holds one entry per
                                    ' pair.
                                    DLL_TAG_LIST(DeviceRow, CInt(item)).NewValue = value
                                    Ready_To_Write = True
                                End If
                            End If
                            If Not Ready_To_Write Then Answer = "dll_not_registered;"
                            ListWithResults &= Answer
                        Next
                        JobAnswer &= ListWithResults & "#"

                    Case JobTypeNr.Source4_ReadDongleInfo
                        ItemListToDo = "1;" & Dongle_ID & ";"
                        JobAnswer &= ItemListToDo & "#"

                    Case JobTypeNr.Source5_Ping
                        ItemListToDo = "0;;"
                        JobAnswer &= ItemListToDo & "#"

                    Case JobTypeNr.Source6_Logout
                        ' The ByRef flag makes ProcessRequest end the session after this reply is
                        ' sent.
                        Logout = True
                        ItemListToDo = "0;;"
                        JobAnswer &= ItemListToDo & "#"

                    Case JobTypeNr.Source7_DeviceOnlineCheck
                        ItemListToDo = "1;0;"
                        'perform a read 
                        If Not IsNothing(DLL_TAG_LIST) Then
                            If DeviceRow >= 0 And DeviceRow <= DLL_TAG_LIST.GetUpperBound(0) Then
                                ' Answers "1;1;" when column 3 of the device row was updated less
                                ' than 3 s ago, and "1;0;" otherwise or when no table is
                                ' registered.
                                Dim LastWrite As TimeSpan = Now.Subtract(DLL_TAG_LIST(DeviceRow, 3).LastUpdate)
                                If LastWrite.TotalSeconds < 3 Then
                                    ItemListToDo = "1;1;"
                                End If
                            End If
                        End If

                        JobAnswer &= ItemListToDo & "#"

                    Case JobTypeNr.Source8_ReadPlcVersionNr
                        ItemListToDo = "1;0;"
                        Dim CurrentValue As String
                        If Not IsNothing(DLL_TAG_LIST) Then
                            If DeviceRow >= 0 And DeviceRow <= DLL_TAG_LIST.GetUpperBound(0) Then
                                ' Reads column 57 of the device row; without a table or a valid
                                ' row the answer stays "1;0;".
                                CurrentValue = DLL_TAG_LIST(DeviceRow, 57).CurrentValue
                                ItemListToDo = "1;" & CurrentValue & ";"
                            End If
                        End If

                        JobAnswer &= ItemListToDo & "#"

                    Case JobTypeNr.Source9_WakeUpDatalogger
                        ' The handler runs on this client's thread before the reply is sent.
                        RaiseEvent WakeupDatalogger()
                        ItemListToDo = "1;;"
                        JobAnswer &= ItemListToDo & "#"
                End Select
            Next JobIterator

            Return JobAnswer

        End Function

        ''' <summary>
        ''' Accepts a socket (blocking) and then polls for data every 10 ms. Each request must
        ''' arrive in one Receive of at most BYTE_BUFFERSIZE bytes with a matching length header;
        ''' otherwise the reply is "error not recognized". The session ends on logout, stop,
        ''' disconnection or 30 s without a request.
        ''' </summary>
        Protected Sub ProcessRequest()
            Dim PlcMsgBuffer() As Byte
            Dim PlcRcvBuffer() As Byte
            Dim NumberOfBytesRecv As Integer
            Dim TotalBytesRecvd As Integer
            Dim Message As String
            Dim ReceivedAnswer As String
            Dim Logout As Boolean
            Dim LastActivity As Date = Now()
            Dim threadInstance As Threading.Thread
            Dim DataAvailable As Boolean

            ReDim PlcRcvBuffer(BYTE_BUFFERSIZE)
            ReDim PlcMsgBuffer(BYTE_BUFFERSIZE)

            threadInstance = System.Threading.Thread.CurrentThread
            Dim NewSocket As System.Net.Sockets.Socket = TcpListener.AcceptSocket

            Do While Not StopListening And Not Logout
                DataAvailable = False
                Do While Not DataAvailable And Not Logout And Not StopListening
                    If NewSocket.Available > 0 Then
                        ' A request split across reads or longer than the buffer fails the length
                        ' check below.
                        NumberOfBytesRecv = NewSocket.Receive(PlcRcvBuffer, BYTE_BUFFERSIZE, Net.Sockets.SocketFlags.None)
                        DataAvailable = True
                        Exit Do
                    End If

                    If Not NewSocket.Connected Then Logout = True
                    ' 30 s without a request ends the session; the client's 5-second idle pings
                    ' keep a live connection under this limit.
                    If LastActivity.AddSeconds(30) < Now Then Logout = True
                    Thread.Sleep(10)
                Loop

                If DataAvailable And Not StopListening Then
                    LastActivity = Now
                    'if incomming item set the values
                    ReceivedAnswer = System.Text.Encoding.GetEncoding(28591).GetString(PlcRcvBuffer, 0, NumberOfBytesRecv)
                    ' This default reply goes back for any request that is not accepted below.
                    Message = "error not recognized"
                    If ReceivedAnswer.Length >= 10 Then
                        If IsNumeric(ReceivedAnswer.Substring(0, 9)) Then
                            TotalBytesRecvd = Val(ReceivedAnswer.Substring(0, 9))
                            If TotalBytesRecvd = NumberOfBytesRecv Then 'whole message has been received
                                ReceivedAnswer = ReceivedAnswer.Substring(10, TotalBytesRecvd - 10)
                                Try
                                    Message = Execute_RT_ServerJob(ReceivedAnswer, Logout)
                                Catch ex As Exception
                                    'a malformed request stays not recognized
                                End Try
                            End If
                        End If
                    End If

                    TotalBytesRecvd = Message.Length + 10
                    ' Uses the same framing as the client: a nine-digit total length including the
                    ' 10-character header, then '#'.
                    Message = TotalBytesRecvd.ToString("D09") & "#" & Message
                    PlcMsgBuffer = System.Text.Encoding.GetEncoding(28591).GetBytes(Message)
                    ' One byte per character, so Message.Length is the byte count.
                    NewSocket.Send(PlcMsgBuffer, Message.Length, Net.Sockets.SocketFlags.None)
                    ReplyCounter += 1
                    RaiseEvent Message("Replies:" & ReplyCounter.ToString)
                End If
            Loop

            ' ClientCount is decremented before the socket closes; DetectClients waits on this
            ' count during shutdown.
            Interlocked.Decrement(ClientCount)
            RaiseEvent LoginLogoff(ClientCount)
            NewSocket.Shutdown(Net.Sockets.SocketShutdown.Both)
            NewSocket.Close()
            ' The thread ends itself here after its cleanup.
            threadInstance.Abort()
        End Sub

    End Class
#End Region

End Module
