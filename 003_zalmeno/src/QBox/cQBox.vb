' Abstract base for a serial-port device driver: open() configures the port and starts a worker
' thread that takes commands from a synchronized queue, sends each one, reads its response and
' hands the pair to the subclass. Subclasses supply three hooks: the next commands when the queue
' runs dry, an empty response object that tells read how many bytes it still lacks, and the
' handling of a completed pair. Connection state is a set of flags changed through the _connState
' property, which raises ConnectionStateChanged only on real changes, and progress counters
' compare processed commands with queued ones. close() signals and waits for the worker before
' closing the port.
Option Strict On
Imports System.IO.Ports
Imports System.IO
Imports System.Threading

Namespace QBox
Public MustInherit Class cQBox

#Region " events connection state changes / progress changes"

    'Raised when connection state/mode changes.
    Event ConnectionStateChanged As EventHandler
    Protected Sub OnConnectionStateChanged()
        RaiseEvent ConnectionStateChanged(Me, New System.EventArgs)
    End Sub

    'Raised when progress changed or progressMax changed
    Event ProgressChanged As EventHandler
    Protected Sub OnProgressChanged()
        RaiseEvent ProgressChanged(Me, New System.EventArgs)
    End Sub

    Class ExceptionEventArgs
        Inherits EventArgs
        Private _ex As Exception
        Sub New(ByVal ex As Exception)
            _ex = ex
        End Sub
        ReadOnly Property Exception() As Exception
            Get
                Return _ex
            End Get
        End Property
    End Class
    Event ErrorOccured As EventHandler(Of ExceptionEventArgs)

    Protected Sub OnErrorOccured(ByVal ex As Exception)
        RaiseEvent ErrorOccured(Me, New ExceptionEventArgs(ex))
    End Sub

#End Region


    Sub New()
        port = New SerialPort
        ' The queue is synchronized because callers enqueue from other threads while the worker
        ' dequeues.
        _connState = QDeviceState.notconnected
        cmdqueue = Queue.Synchronized(New Queue)
    End Sub

    Protected port As SerialPort

#Region " connection state management 1/2"

    ReadOnly Property connectionState() As QDeviceState
        Get
            Return _connState
        End Get
    End Property
    ReadOnly Property portinfo() As serialportInfo
        Get
            Return New serialportInfo(Me.port)
        End Get
    End Property

    Private connState As QDeviceState
    ''' <summary>
    ''' QDeviceState is used as bit flags: writing and reading are Or'ed onto the base state and
    ''' cleared with And Not, so readers test a flag with And, as qboxconnector does.
    ''' </summary>
    Protected Property _connState() As QDeviceState
        Get
            Return connState
        End Get
        Set(ByVal value As QDeviceState)
            ' Only an actual change raises the event, so setting the same value repeatedly stays
            ' silent.
            If connState <> value Then
                connState = value
                OnConnectionStateChanged()
            End If
        End Set
    End Property

#End Region

#Region " progress monitoring "

    Private _progress As Integer
    ''' <summary>
    ''' Returns the current number of processed commands. progress = 0 indicates no command in queue or no command processed (but in progress). progress = progressmax indicates all commands in queue processed.
    ''' </summary>
    ReadOnly Property progress() As Integer
        Get
            Return _progress
        End Get
    End Property
    Protected Property __progress() As Integer
        Get
            Return _progress
        End Get
        Set(ByVal value As Integer)
            ' Keeps progressMax at least equal to progress: for example, progress 3 with a max of
            ' 2 lifts the max to 3, so progress never reports above the maximum. One event covers
            ' both changes.
            _progress = value
            If _progress > _progressMax Then
                _progressMax = _progress
            End If
            OnProgressChanged()
        End Set
    End Property

    Private _progressMax As Integer
    ''' <summary>
    ''' Returns number of commands pending for processing and all commands processed up to current time since ResetProgress() was called.
    ''' </summary>
    ReadOnly Property progressMax() As Integer
        Get
            Return _progressMax
        End Get
    End Property
    Protected Property __progressMax() As Integer
        Get
            Return _progressMax
        End Get
        Set(ByVal value As Integer)
            _progressMax = value
            OnProgressChanged()
        End Set
    End Property
    Protected Sub ResetProgress()
        ' _progress is set through the field to avoid a second event; setting __progressMax then
        ' raises a single ProgressChanged for both.
        _progress = 0 : __progressMax = 0
    End Sub

#End Region

#Region " connect/disconnect "

    ''' <summary>
    ''' Sets 19200 baud, 8 data bits, no parity, one stop bit, no handshake and 2 s timeouts. The
    ''' read and write methods later overwrite the timeouts with each command's values.
    ''' </summary>
    Protected Overridable Sub portsettings()
        With port
            .BaudRate = 19200
            .DataBits = 8
            .DtrEnable = False
            .RtsEnable = False
            .Handshake = Handshake.None
            .Parity = Parity.None
            .ReadTimeout = 2000
            .StopBits = StopBits.One
            .WriteTimeout = 2000

        End With
    End Sub

    ''' <summary>
    ''' Requires an initialized, closed port and a non-empty name, and throws otherwise.
    ''' </summary>
    Function open(ByVal portname As String) As Boolean

        If port Is Nothing Then
            Throw New InvalidOperationException("serialport has to be initialized prior to calling open().")
        Else
            If port.IsOpen Then
                Throw New InvalidOperationException("Port already opened")
            End If
            If portname.Length = 0 Then
                Throw New ArgumentException("portname is missing")
            End If
            port.PortName = portname
        End If

        portsettings()

        Try

            port.Open()
            ' The state becomes connecting only after Open succeeds. This class never sets
            ' connected itself.
            _connState = QDeviceState.connecting

            ' abortWorker must be cleared before the thread starts; otherwise a flag left by an
            ' earlier close() would end the new loop after its first pass.
            abortWorker = False
            worker = New Thread(AddressOf Me.workloop)
            worker.Name = Me.GetType.Name & " worker " & port.PortName
            worker.Start()
            Return True

        Catch ex As Exception
            ' On any failure the port is closed and the function falls through without a Return,
            ' so it yields False.
            util.log.writeLine(Threading.Thread.CurrentThread.Name & ": port.Open(" & portname & ") failed - " & ex.GetType.ToString & ": " & ex.Message)
            Me.close()
        End Try

    End Function
    Function close() As Boolean
        ' The state is dropped first, so observers see notconnected before the port closes.
        _connState = QDeviceState.notconnected

        ' With no port the function falls through and returns False.
        If Not (port Is Nothing) Then

            Try
                util.log.writeLine(Threading.Thread.CurrentThread.Name & ": close()")
                If Not (worker Is Nothing) Then
                    ' The worker checks abortWorker only between commands, so Join waits up to
                    ' 1000 ms for a command in progress to finish. After that the port is closed
                    ' anyway.
                    abortWorker = True
                    worker.Join(1000)
                    worker = Nothing
                End If

                port.Close()

                Return True
            Catch ex As Exception
                util.log.writeLine(Threading.Thread.CurrentThread.Name & ": close() exception: " & ex.Message)
                Return False
            End Try

        End If
    End Function

#End Region

#Region " command queue "

    'Override this method to enqueue new commands whereever the queue gets empty.
    Protected MustOverride Sub enqueueNextCommand()
    'Must be overridden to return a new Response object
    Protected MustOverride Function newResponseObj() As response
    'Process command response
    Protected MustOverride Sub processResponse(ByVal cmdrsp As CommandResponsePair)


    Protected cmdqueue As Queue

    Sub enqueueCommand(ByVal cmd As command)
        ' Each command is wrapped in a fresh pair and counted in progressMax, so progress over
        ' progressMax reflects the queued work.
        If cmd Is Nothing Then Throw New ArgumentException("cmd must be an object with baseclass command")
        If cmdqueue Is Nothing Then
            cmdqueue = Queue.Synchronized(New Queue)
        End If
        Me.cmdqueue.Enqueue(New CommandResponsePair(cmd))
        Me.__progressMax += 1
    End Sub
    Sub clearQueue()
        ' Clears pending commands and zeroes both counters. A command the worker has already
        ' dequeued still runs and lifts progressMax through __progress.
        Me.cmdqueue.Clear()
        Me.ResetProgress()
    End Sub

    ''' <summary>
    ''' OnDequeue fires before the command is sent. Count and Dequeue run under the queue's lock, so
    ''' a clearQueue on another thread cannot empty the queue between them.
    ''' </summary>
    Private Function dequeueCommandResponsePair() As CommandResponsePair
        SyncLock cmdqueue.SyncRoot
            If cmdqueue.Count > 0 Then
                Dim cmdrsp As CommandResponsePair
                cmdrsp = DirectCast(cmdqueue.Dequeue, CommandResponsePair)
                cmdrsp.command.OnDequeue()
                Return cmdrsp
            Else
                Return Nothing
            End If
        End SyncLock

    End Function

#End Region

#Region " worker thread - encapsulating the receive logic "
    Protected worker As Thread
    Protected abortWorker As Boolean
    Protected Sub workloop()
        ' The loop runs only on an open port; open() starts it right after port.Open().
        If port.IsOpen = False Then Exit Sub
        Dim cmdrsp As CommandResponsePair

        Do While True
            cmdrsp = Nothing

            ' When the queue is empty, the subclass gets a chance to refill it before dequeuing,
            ' so commands can be generated continuously.
            If Me.cmdqueue.Count = 0 Then
                Me.enqueueNextCommand()
            End If
            cmdrsp = dequeueCommandResponsePair()
            If Not (cmdrsp Is Nothing) Then

                ' The command is counted when it is dequeued, not when a response arrives, so a
                ' command that fails all its attempts still counts.
                Me.__progress += 1

                ' Each pass is one attempt. retryCount is decremented in the Finally of the send,
                ' so with the default of 2 a command is sent at most twice. A failed send or
                ' receive leaves response as Nothing, so the loop tries again.
                Do While cmdrsp.response Is Nothing And cmdrsp.command.retryCount > 0

                    Try

                        Try
                            write(cmdrsp.command)
                        Catch ex As Exception
                            util.log.writeLine(Threading.Thread.CurrentThread.Name & ": exception on send: " & ex.Message)
                            Throw ex
                        Finally
                            cmdrsp.command.retryCount -= 1
                        End Try

                        Try
                            ' Assigning the response runs CommandResponsePair's check, so a reply
                            ' to a different command throws here and is treated like a receive
                            ' failure.
                            cmdrsp.response = read(cmdrsp.command)
                            processResponse(cmdrsp)
                            cmdrsp.command.OnProcessed()
                        Catch ex As Exception
                            util.log.writeLine(Threading.Thread.CurrentThread.Name & ": exception on receive: " & ex.Message)
                            cmdrsp.response = Nothing
                            Throw ex
                        End Try

                    Catch ex As UnauthorizedAccessException
                        ' UnauthorizedAccessException is taken as the port becoming unavailable
                        ' and closes the connection. Other errors are reported through
                        ' ErrorOccured and retried after 100 ms while attempts remain.
                        _connState = QDeviceState.notconnected
                        close()
                    Catch ex As ThreadAbortException
                        Exit Sub
                    Catch ex As Exception
                        OnErrorOccured(ex)
                        Thread.Sleep(100)
                    End Try
                Loop

            End If


            ' The abort flag is checked only after a whole command, including its retries, is
            ' done.
            If abortWorker Then Exit Do

            ' Pauses 1 ms while work is queued and 10 ms when idle, so the loop does not spin.
            If Me.cmdqueue.Count > 0 Then
                Thread.Sleep(1)
            Else
                Thread.Sleep(10)
            End If


        Loop


    End Sub
#End Region

#Region " send command bytes "
    ''' <summary>
    ''' Sends the serialized command using that command's own send timeout.
    ''' </summary>
    Protected Overridable Sub write(ByVal cmd As command)
        write(cmd.toByteArray, cmd.sendTimeout)
    End Sub

    Protected Sub write(ByVal bytes() As Byte, ByVal timeout As Integer)
        ' Set with Or and cleared with And Not, also after a failed write, which leaves the flag off
        ' even when close() reset the state meanwhile.
        _connState = _connState Or QDeviceState.writing

        Try
            Dim offset As Integer = 0, size As Integer
            port.WriteTimeout = timeout
            size = bytes.Length
            ' Writes in chunks of at most 1024 bytes: for example, 2500 bytes go out as 1024, 1024
            ' and 452, and an empty array writes nothing.
            Do While size > 0
                If size > 1024 Then size = 1024
                port.Write(bytes, offset, size)
                offset += size
                size = bytes.Length - offset
            Loop
        Catch ex As Exception
            util.log.writeLine("port.Write() Exception: " & ex.Message)
            Throw ex
        Finally
            _connState = _connState And Not QDeviceState.writing
        End Try
    End Sub
#End Region

#Region " receive command response bytes "
    ''' <summary>
    ''' Reads exactly bytecount bytes, issuing repeated Read calls because SerialPort.Read may
    ''' return fewer bytes than requested.
    ''' </summary>
    Protected Function read(ByVal bytecount As Integer, ByVal timeout As Integer) As Byte()
        _connState = _connState Or QDeviceState.reading

        Dim rsp(bytecount - 1) As Byte, readcount, readsize, bytesread As Integer
        Dim starttick As Long

        starttick = Environment.TickCount
        port.ReadTimeout = timeout
        readsize = 1024
        bytesread = 0
        If bytecount < 1024 Then readsize = bytecount

        Try
            Do
                If port.IsOpen Then
                    ' The offset works out to bytesread, because rsp.Length equals bytecount.
                    readcount = port.Read(rsp, rsp.Length - bytecount + bytesread, readsize)
                Else
                    ' A closed port returns Nothing instead of throwing.
                    Return Nothing
                End If

                bytesread += readcount
                ' readsize stays 1024 while 1024 or more bytes remain, then shrinks to the
                ' remainder and reaches 0 when done. For example, 1500 bytes are read as 1024 and
                ' then 476 if each Read returns its full request.
                If bytecount - bytesread < 1024 Then
                    readsize = bytecount - bytesread
                End If
                ' ReadTimeout limits each single Read call. This check also limits the total time
                ' of all reads to the same timeout, ending with a TimeoutException.
                If Environment.TickCount - starttick > timeout Then Throw New TimeoutException("manual timeout")

            Loop While readsize > 0
        Finally
            ' Cleared also when the read times out, fails or finds the port closed.
            _connState = _connState And Not QDeviceState.reading
        End Try

        Return rsp

    End Function

    Protected Overridable Function read(ByVal answerToCmd As command) As response
        Dim rsp(-1) As Byte, received(-1) As Byte, missing As Integer
        Dim fromdatacontainer As response

        Try
            fromdatacontainer = newResponseObj()
            rsp = New Byte(-1) {}   'buffer to store response data

            Do
                'determine how many more bytes are necessary to construct the expected response
                missing = fromdatacontainer.fromByteArray(rsp)
                If missing > 0 Then
                    ReDim Preserve rsp(rsp.Length + missing - 1)                            ' increase size of rsp() to fit bytes-to-read
                    received = read(missing, answerToCmd.responseTimeout)         ' allocate buffer for data and read content
                    ' New bytes are appended at the end of the enlarged buffer, after the bytes
                    ' already parsed.
                    Array.Copy(received, 0, rsp, rsp.Length - missing, missing)
                End If

            Loop While missing > 0
            'all expected data has been received
            Return fromdatacontainer
        Catch ex As IO.IOException
            Throw ex
        End Try

    End Function
#End Region

End Class
End Namespace
