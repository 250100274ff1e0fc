Imports System.IO
Imports System.Threading

Namespace QBox
''' <summary>
''' Driver of the ZalmenoBox (QBox 3.0). One frame each way, numbers low byte first:
'''   command: STX(&amp;H02) code lenLo lenHi payload(len) chk
'''   reply:   STX(&amp;H02) code status lenLo lenHi payload(len) chk
''' chk is the Xor of all bytes after STX; the reply repeats the command's code; status 0 = done,
''' 1 = refused. Codes (QBoxCommands) with payload -> reply payload:
'''   identify -> type(1) programCount(1) capacity(2) serial(16) firmware(16)
'''   readName -> name(32); writeName name(32) -> nothing
'''   readProgram index(1) -> header(243) sampleCount(2)
'''   readSample index(1) number(2) -> sample(8963)
'''   writeProgram index(1) header(243) -> nothing (the box empties the program and keeps the header)
'''   writeSample index(1) sample(8963) -> nothing (appended; refused when the memory is full)
'''   deleteAll, status, startReplay sample(8963), stopReplay -> testbox state(1) remaining(2)
''' Texts are Chr(0)-padded Latin-1. header = comment1(40) comment2(40) meta(159) pauseDuration(4),
''' meta being signedSampleMetaData as bytes (METAFORMAT, 50, 50, 25, "", 4, plain); sample = its
''' sampleMetaData as bytes (METAFORMAT, 50, 50, 25, "", 4) followed by the 8820 sample bytes.
''' </summary>
Public Class QBox30
    Inherits cQBox

    Public Enum QBoxFunctionType As Byte
        medical = 1
        enduser = 2
        testbox = 3
        medicalPatient = 4
        pollen = 5
    End Enum
    ''' <summary>
    ''' Moves from none to identifying when identify is queued, to readingHeader once identify is
    ''' answered, and to HeaderReady when the queue next runs empty.
    ''' </summary>
    Public Enum syncState
        none = 0
        identifying = 1
        readingHeader = 2
        HeaderReady = 3
    End Enum
    ''' <summary>
    ''' Read from the first byte of every three-byte reply; busy makes testboxStatus poll again.
    ''' </summary>
    Public Enum enTestboxState As Byte
        idle = 0
        replaying = 1
        busy = 2
    End Enum
    ''' <summary>
    ''' The value is the code byte a frame carries, and the reply's code byte is read back as this
    ''' enum in processResponse.
    ''' </summary>
    Public Enum QBoxCommands As Byte
        identify = 1
        readName = 2
        writeName = 3
        readProgram = 4
        readSample = 5
        writeProgram = 6
        writeSample = 7
        deleteAll = 8
        status = 9
        startReplay = 10
        stopReplay = 11
    End Enum

    Public Const NAMELENGTH As Integer = 32
    Public Const COMMENTLENGTH As Integer = 40
    Public Const METAFORMAT As String = "yyyyMMddHHmmss"
    ''' <summary>
    ''' 40 + 40 comment bytes, 159 meta bytes and 4 pause bytes.
    ''' </summary>
    Public Const HEADERLENGTH As Integer = 243
    ''' <summary>
    ''' sampleMetaBytes sizes the metadata to 8963 - 8820 = 143 bytes, so a sample payload is 143 +
    ''' 8820 bytes.
    ''' </summary>
    Public Const SAMPLELENGTH As Integer = 8963
    ''' <summary>
    ''' Latin-1 maps each character to one byte, so the padded lengths in characters are also the
    ''' lengths in bytes on the wire.
    ''' </summary>
    Private Shared ReadOnly latin1 As Text.Encoding = Text.Encoding.GetEncoding(28591)

    Event SyncStateChanged As EventHandler
    Event HeaderReady As EventHandler
    Event WriteFinished As EventHandler
    Event TestboxStateChanged As EventHandler
    Event TestboxMemoryExhausted As EventHandler

    Private _name As String = ""
    Private nameChanged As Boolean
    Private _serial As String = ""
    Private _fw As String = ""
    Private _type As QBoxFunctionType
    Private _programCount, _capacity As Integer
    Private _sync As syncState
    Private _testbox As enTestboxState
    ''' <summary>
    ''' Stays -1 until a three-byte reply has been read, so testboxStatus can tell the first report
    ''' from a change.
    ''' </summary>
    Private _remaining As Integer = -1
    ''' <summary>
    ''' An empty set until identify gives the program count.
    ''' </summary>
    Private _data As New qbox3data(0)
    ''' <summary>
    ''' identifySent marks that identify was queued while connecting; finishPending asks the next
    ''' empty queue to raise WriteFinished.
    ''' </summary>
    Private identifySent, finishPending As Boolean
    ''' <summary>
    ''' Set by cmd_dequeued when the worker takes a command, and cleared when the queue runs empty.
    ''' </summary>
    Private inFlight As command
    ''' <summary>
    ''' Start of the current ticker interval in TickCount milliseconds.
    ''' </summary>
    Private tick As Integer = Environment.TickCount

    ''' <summary>Milliseconds between status commands while the queue is empty; 0 sends none.</summary>
    Public InittickerInterval As Integer
    Public InittickerDisabled As Boolean

    Protected Overrides Sub portsettings()
        MyBase.portsettings()
        ' The base settings are applied first, and only the speed is replaced.
        port.BaudRate = 115200
    End Sub

#Region " identity and state "
    ''' <summary>As the box holds it, padded with Chr(0); setting it marks it for writeChanges.</summary>
    Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            ' Both sides are compared padded, so "abc" and "abc" followed by Chr(0) count as
            ' equal, and text beyond NAMELENGTH is ignored, as it would be on the wire.
            If pad(value, NAMELENGTH) <> pad(_name, NAMELENGTH) Then nameChanged = True
            _name = value
        End Set
    End Property
    ReadOnly Property serialNumber() As String
        Get
            Return _serial
        End Get
    End Property
    ReadOnly Property fwversion() As String
        Get
            Return _fw
        End Get
    End Property
    ReadOnly Property functionType() As QBoxFunctionType
        Get
            Return _type
        End Get
    End Property
    ReadOnly Property ProgramCount() As Integer
        Get
            Return _programCount
        End Get
    End Property
    ReadOnly Property maxSampleCount() As Integer
        Get
            Return _capacity
        End Get
    End Property
    ReadOnly Property data() As qbox3data
        Get
            Return _data
        End Get
    End Property
    ReadOnly Property CurrentSyncState() As syncState
        Get
            Return _sync
        End Get
    End Property
    ReadOnly Property CurrentTestboxState() As enTestboxState
        Get
            Return _testbox
        End Get
    End Property
    ''' <summary>-1 until the box has told it.</summary>
    ReadOnly Property RemainingReplays() As Integer
        Get
            Return _remaining
        End Get
    End Property
    ''' <summary>Commands queued or being sent.</summary>
    ReadOnly Property UnprocessedIssuedCmds() As Integer
        Get
            ' The command the worker has taken is no longer in cmdqueue, so it is added back as
            ' one.
            Return cmdqueue.Count + If(inFlight Is Nothing, 0, 1)
        End Get
    End Property
    ''' <summary>True starts the ticker's interval anew.</summary>
    WriteOnly Property InittickerReset() As Boolean
        Set(ByVal value As Boolean)
            If value Then tick = Environment.TickCount
        End Set
    End Property
    Private ReadOnly Property isConnected() As Boolean
        Get
            ' connectionState is a bit set; only the connected bit is tested.
            Return (connectionState And QDeviceState.connected) = QDeviceState.connected
        End Get
    End Property
    Private Sub setSync(ByVal value As syncState)
        _sync = value
        RaiseEvent SyncStateChanged(Me, EventArgs.Empty)
    End Sub
#End Region

#Region " issuing commands "
    Private Function issue(ByVal code As QBoxCommands, ByVal payload() As Byte) As command
        ' The payload becomes the frame's data; Nothing becomes an empty array, so the frame has
        ' length 0.
        Dim cmd As New command(New frame(code, payload))
        ' The handler records the command when the worker takes it off the queue, which
        ' UnprocessedIssuedCmds counts.
        AddHandler cmd.dequeued, AddressOf cmd_dequeued
        enqueueCommand(cmd)
        Return cmd
    End Function
    Private Sub cmd_dequeued(ByVal sender As Object, ByVal e As EventArgs)
        inFlight = CType(sender, command)
    End Sub

    ''' <summary>
    ''' Writes the name if it changed and every changed program, then raises WriteFinished.
    ''' </summary>
    Sub writeChanges()
        ' Commands are only queued here; the box is written later by the worker.
        ResetProgress()
        If nameChanged Then
            ' The name is padded or cut to exactly 32 bytes.
            issue(QBoxCommands.writeName, latin1.GetBytes(pad(_name, NAMELENGTH)))
            nameChanged = False
        End If
        For i As Integer = 0 To _data.programCount - 1
            Dim p As qbox3program = _data.program(i)
            If p.changed Then
                ' writeProgram makes the box empty the program and keep the header, so the
                ' program's samples are appended again afterwards.
                issue(QBoxCommands.writeProgram, join(New Byte() {CByte(i)}, headerBytes(p)))
                For Each entry As DictionaryEntry In p.samples
                    ' SortedList enumerates in key order, so the samples reach the box in the
                    ' order of their numbers.
                    issue(QBoxCommands.writeSample, join(New Byte() {CByte(i)}, sampleBytes(CType(entry.Value, sample))))
                Next
                ' Cleared on queueing, not on reply, so a program refused by the box is not queued
                ' again by a later call.
                p.changed = False
            End If
        Next
        ' Set even when nothing changed, so WriteFinished still comes at the next empty queue.
        finishPending = True
    End Sub

    ''' <summary>
    ''' Empties the box; WriteFinished follows once it is no longer busy. flush drops the commands
    ''' still queued first. False when no box is connected.
    ''' </summary>
    Function issueDeleteAllCommand(ByVal flush As Boolean) As Boolean
        If Not isConnected Then Return False
        ' Dropped commands are never sent, so their changes stay unwritten.
        If flush Then clearQueue()
        ' Busy from the moment it is issued, so callers can wait for the box to leave Busy.
        If _testbox <> enTestboxState.busy Then _testbox = enTestboxState.busy : RaiseEvent TestboxStateChanged(Me, EventArgs.Empty)
        ' The box answers with state and remaining replays, which testboxStatus reads; busy
        ' replies keep it polling until the state changes.
        issue(QBoxCommands.deleteAll, Nothing)
        finishPending = True
        Return True
    End Function

    Function issueStartReplayCommand(ByVal f As file5ee) As Boolean
        ' The sample is sent with its own metadata.
        Return startReplay(sampleBytes(f.sample))
    End Function
    Function issueStartReplayCommand(ByVal samplebytes() As Byte) As Boolean
        ' Raw sample bytes get the metadata of a newly created sampleMetaData put in front, so the
        ' payload still has the 143 + 8820 layout.
        Return startReplay(join(sampleMetaBytes(New sampleMetaData), samplebytes))
    End Function
    Private Function startReplay(ByVal payload() As Byte) As Boolean
        If Not isConnected Then Return False
        issue(QBoxCommands.startReplay, payload)
        Return True
    End Function
    Function issueStopReplayCommand() As Boolean
        If Not isConnected Then Return False
        issue(QBoxCommands.stopReplay, Nothing)
        Return True
    End Function

    ''' <summary>
    ''' Writes each program's sample bytes, one sample after the other, to path &amp; its 1-based number.
    ''' </summary>
    Sub serializeQboxProgramSampledata(ByVal path As String)
        For i As Integer = 0 To _data.programCount - 1
            ' Program 1 goes to path & "1", program 2 to path & "2"; FileMode.Create replaces an
            ' existing file, and a program without samples gives an empty file.
            Using fs As New FileStream(path & (i + 1).ToString, FileMode.Create, FileAccess.Write)
                For Each entry As DictionaryEntry In _data.program(i).samples
                    ' Only the sample data is written, without metadata, so the file length is the
                    ' sum of the samples' data lengths.
                    Dim b() As Byte = CType(entry.Value, sample).sampleData.toByteArray
                    fs.Write(b, 0, b.Length)
                Next
            End Using
        Next
    End Sub
#End Region

#Region " cQBox "
    ''' <summary>
    ''' Called by the worker whenever the queue is empty: identifies the box after open (a box that
    ''' never answers ends notconnected), ends the header reading and a write, and runs the ticker.
    ''' </summary>
    Protected Overrides Sub enqueueNextCommand()
        inFlight = Nothing
        ' While connecting, the first empty queue sends identify; a second empty queue before
        ' readName has set connected means no usable identity came, so the worker is aborted.
        If (connectionState And QDeviceState.connecting) = QDeviceState.connecting Then
            If identifySent Then
                _connState = QDeviceState.notconnected
                abortWorker = True
                identifySent = False
            Else
                identifySent = True
                setSync(syncState.identifying)
                ' 1000 ms for this command only, so a missing box is given up quickly.
                issue(QBoxCommands.identify, Nothing).responseTimeout = 1000
            End If
            Return
        End If
        ' An empty queue after readingHeader means every read queued from identify and from the
        ' replies has been processed.
        If _sync = syncState.readingHeader Then
            setSync(syncState.HeaderReady)
            RaiseEvent HeaderReady(Me, EventArgs.Empty)
        End If
        If finishPending Then
            finishPending = False
            RaiseEvent WriteFinished(Me, EventArgs.Empty)
        End If
        ' With an interval of 500, a status goes out at the first empty queue at least 500 ms
        ' after the last status or reset.
        If Not InittickerDisabled AndAlso InittickerInterval > 0 AndAlso Environment.TickCount - tick >= InittickerInterval Then
            tick = Environment.TickCount
            issue(QBoxCommands.status, Nothing)
        End If
    End Sub

    Protected Overrides Function newResponseObj() As response
        Return New frameResponse
    End Function

    Protected Overrides Sub write(ByVal cmd As command)
        ' Bytes left in the input are discarded before the command is written, so the reply read
        ' next starts with this command's frame.
        port.DiscardInBuffer()
        MyBase.write(cmd)
    End Sub

    Protected Overrides Sub processResponse(ByVal cmdrsp As CommandResponsePair)
        ' The frame stores the command's code byte as command(0), the status byte as response(0),
        ' and the payloads as data.
        Dim code As QBoxCommands = CType(cmdrsp.command.command(0), QBoxCommands)
        Dim arg() As Byte = cmdrsp.command.data, r() As Byte = cmdrsp.response.data
        Dim refused As Boolean = cmdrsp.response.response(0) <> 0

        If refused Then util.log.writeLine(Thread.CurrentThread.Name & ": box refused " & code.ToString)
        ' Every three-byte reply is a testbox status, even when refused; a refused startReplay is
        ' passed on so that a refusal at 0 remaining raises TestboxMemoryExhausted.
        If r.Length = 3 Then testboxStatus(r, refused And code = QBoxCommands.startReplay)
        If refused Then Return

        Select Case code
            Case QBoxCommands.identify
                ' The reply bytes are type, programCount, capacity low and high, then serial at 4
                ' to 19 and firmware at 20 to 35.
                _type = CType(r(0), QBoxFunctionType)
                _programCount = r(1)
                ' Low byte first: r(2) = 16 and r(3) = 2 give 16 + 512 = 528.
                _capacity = r(2) + r(3) * 256
                _serial = latin1.GetString(r, 4, 16).TrimEnd(Chr(0))
                _fw = latin1.GetString(r, 20, 16).TrimEnd(Chr(0))
                ' Replaces the previous programs with empty ones sized to the box.
                _data = New qbox3data(_programCount)
                setSync(syncState.readingHeader)
                ' Status, name, then one header read per program are queued in this order; each
                ' header reply queues its own sample reads.
                issue(QBoxCommands.status, Nothing)
                issue(QBoxCommands.readName, Nothing)
                For i As Integer = 0 To _programCount - 1
                    issue(QBoxCommands.readProgram, New Byte() {CByte(i)})
                Next
            Case QBoxCommands.readName
                ' Kept with its Chr(0) padding, as the box holds it; nameChanged is cleared since
                ' this is the box's own value.
                _name = latin1.GetString(r)
                nameChanged = False
                ' Connected once identity and name are known: callers show the name right away. A
                ' later open identifies the box anew.
                _connState = QDeviceState.connected
                identifySent = False
            Case QBoxCommands.readProgram
                Dim p As New qbox3program
                p.comment1 = latin1.GetString(r, 0, COMMENTLENGTH)
                p.comment2 = latin1.GetString(r, COMMENTLENGTH, COMMENTLENGTH)
                ' The buffer is HEADERLENGTH long; only the bytes after the two comments are
                ' copied into it.
                Dim meta(HEADERLENGTH - 1) As Byte
                Array.Copy(r, COMMENTLENGTH * 2, meta, 0, HEADERLENGTH - COMMENTLENGTH * 2)
                p.metaData.fromByteArray(meta, METAFORMAT, 50, 50, 25, "", 4, hexOrPlain.plain)
                ' The last four header bytes, offsets 239 to 242, hold the pause.
                p.metaData.pauseDuration = BitConverter.ToInt32(r, HEADERLENGTH - 4)
                ' Set after the comments and metadata, whose setters mark the program as changed.
                p.changed = False
                ' arg(0) is the program index the readProgram command carried.
                _data.programs(arg(0)) = p
                ' The sample count follows the header low byte first; a count of 0 gives an empty
                ' loop and queues nothing.
                For n As Integer = 0 To r(HEADERLENGTH) + r(HEADERLENGTH + 1) * 256 - 1
                    ' The sample number is sent low byte first: n = 300 gives 44 and 1.
                    issue(QBoxCommands.readSample, New Byte() {arg(0), CByte(n And 255), CByte(n >> 8)})
                Next
            Case QBoxCommands.readSample
                Dim meta As New sampleMetaData
                ' fromByteArray returns the offset where the metadata ends; the remaining bytes
                ' are the sample data.
                Dim ptr As Integer = meta.fromByteArray(r, METAFORMAT, 50, 50, 25, "", 4)
                Dim b(r.Length - ptr - 1) As Byte
                Array.Copy(r, ptr, b, 0, b.Length)
                ' Keyed by the same number the command carried, so 44 and 1 give sample 300.
                _data.programs(arg(0)).samples(arg(1) + arg(2) * 256) = New sample(meta, b)
            Case QBoxCommands.deleteAll
                ' The box is empty, so the local programs are emptied too, with changed cleared.
                _data.clear()
        End Select
    End Sub

    ''' <summary>
    ''' Takes state and remaining replays from a reply; polls again while the box is busy.
    ''' </summary>
    Private Sub testboxStatus(ByVal r() As Byte, ByVal replayRefused As Boolean)
        Dim state As enTestboxState = CType(r(0), enTestboxState)
        ' Low byte first: bytes 10 and 0 give 10 replays left.
        Dim remaining As Integer = r(1) + r(2) * 256
        Dim wasRemaining As Integer = _remaining
        _remaining = remaining
        If state <> _testbox Then
            _testbox = state
            RaiseEvent TestboxStateChanged(Me, EventArgs.Empty)
        End If
        ' Raised when remaining drops to 0 from any other value, including -1 before the first
        ' report, or when a replay is refused at 0; a repeated 0 raises nothing.
        If remaining = 0 And (wasRemaining <> 0 Or replayRefused) Then RaiseEvent TestboxMemoryExhausted(Me, EventArgs.Empty)
        If state = enTestboxState.busy Then
            ' Waits 100 ms before queueing the next status, so a busy box is polled at most about
            ' ten times a second.
            Thread.Sleep(100)
            issue(QBoxCommands.status, Nothing)
        End If
    End Sub
#End Region

#Region " bytes "
    Private Shared Function pad(ByVal s As String, ByVal length As Integer) As String
        ' Appends length Chr(0) characters and cuts: "ab" with 4 gives "ab" and two Chr(0);
        ' "abcdef" with 4 gives "abcd".
        Return (s & New String(Chr(0), length)).Substring(0, length)
    End Function
    Private Shared Function join(ByVal a() As Byte, ByVal b() As Byte) As Byte()
        Dim r(a.Length + b.Length - 1) As Byte
        a.CopyTo(r, 0)
        b.CopyTo(r, a.Length)
        Return r
    End Function
    Private Shared Function sized(ByVal b() As Byte, ByVal length As Integer) As Byte()
        ' ReDim Preserve cuts a longer array and fills a shorter one with zeros, so the result is
        ' always exactly length bytes.
        ReDim Preserve b(length - 1)
        Return b
    End Function
    Private Shared Function headerBytes(ByVal p As qbox3program) As Byte()
        ' The 40 + 40 comment bytes, the metadata sized to 243 - 80 - 4 = 159 bytes, then the four
        ' pause bytes give the 243-byte header.
        Return join(latin1.GetBytes(p.comment1 & p.comment2), _
            join(sized(p.metaData.toByteArray(METAFORMAT, 50, 50, 25, "", 4, hexOrPlain.plain), HEADERLENGTH - COMMENTLENGTH * 2 - 4), _
                 BitConverter.GetBytes(p.metaData.pauseDuration)))
    End Function
    Private Shared Function sampleMetaBytes(ByVal m As sampleMetaData) As Byte()
        ' Sized to 8963 - 8820 = 143 bytes whatever length toByteArray gives.
        Return sized(m.toByteArray(METAFORMAT, 50, 50, 25, "", 4), SAMPLELENGTH - 8820)
    End Function
    Private Shared Function sampleBytes(ByVal s As sample) As Byte()
        Return join(sampleMetaBytes(s.metaData), s.sampleData.toByteArray)
    End Function
#End Region

#Region " program data "
    ''' <summary>
    ''' The programs of the box. Assigning Nothing to a program empties it.
    ''' </summary>
    Public Class qbox3data
        Event ProgramChanged()
        Friend programs() As qbox3program

        Sub New(ByVal count As Integer)
            ' count 0 gives ReDim programs(-1), an empty array, so programCount is 0.
            ReDim programs(count - 1)
            clear()
        End Sub
        ''' <summary>Empties every program, as the box does on delete all.</summary>
        Friend Sub clear()
            For i As Integer = 0 To programs.Length - 1
                programs(i) = New qbox3program
                ' The constructor's comment setters mark the program as changed, so fresh empty
                ' programs are reset here and are not written back.
                programs(i).changed = False
            Next
            RaiseEvent ProgramChanged()
        End Sub
        Property program(ByVal index As Integer) As qbox3program
            Get
                Return programs(index)
            End Get
            Set(ByVal value As qbox3program)
                ' Nothing becomes an empty program; the program assigned is always marked changed.
                If value Is Nothing Then value = New qbox3program
                value.changed = True
                programs(index) = value
                RaiseEvent ProgramChanged()
            End Set
        End Property
        Sub add(ByVal index As Integer, ByVal s As sample)
            ' The key is the current count, so with samples 0, 1 and 2 the new one becomes 3;
            ' SortedList.Add throws when that key already exists.
            programs(index).samples.Add(programs(index).samples.Count, s)
            programs(index).changed = True
            RaiseEvent ProgramChanged()
        End Sub
        ReadOnly Property programCount() As Integer
            Get
                Return programs.Length
            End Get
        End Property
        ''' <summary>Samples of all programs.</summary>
        ReadOnly Property sampleCount() As Integer
            Get
                ' The property name serves as the return variable and adds up each program's
                ' sampleCount.
                sampleCount = 0
                For Each p As qbox3program In programs
                    sampleCount += p.sampleCount
                Next
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One program: comments padded with Chr(0) to COMMENTLENGTH, samples keyed by their number.
    ''' </summary>
    Public Class qbox3program
        Private _c1, _c2 As String
        ''' <summary>
        ''' WithEvents lets meta_Changed mark the program as changed whenever the metadata raises
        ''' Changed.
        ''' </summary>
        Private WithEvents _meta As New qbox3programMetaData
        ''' <summary>
        ''' Keys are sample numbers, so enumeration follows their order.
        ''' </summary>
        Private _samples As New SortedList
        Friend changed As Boolean

        Sub New()
            comment1 = ""
            comment2 = ""
        End Sub
        Property comment1() As String
            Get
                Return _c1
            End Get
            Set(ByVal value As String)
                _c1 = pad(value, COMMENTLENGTH)
                changed = True
            End Set
        End Property
        Property comment2() As String
            Get
                Return _c2
            End Get
            Set(ByVal value As String)
                _c2 = pad(value, COMMENTLENGTH)
                changed = True
            End Set
        End Property
        ReadOnly Property metaData() As qbox3programMetaData
            Get
                Return _meta
            End Get
        End Property
        ReadOnly Property samples() As SortedList
            Get
                Return _samples
            End Get
        End Property
        ReadOnly Property sampleCount() As Integer
            Get
                Return _samples.Count
            End Get
        End Property
        Private Sub meta_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles _meta.Changed
            changed = True
        End Sub
    End Class

    Public Class qbox3programMetaData
        Inherits signedSampleMetaData
        Private _pause As Integer

        Sub New()
            ' The base gets the current UTC time and empty strings.
            MyBase.New(Now.ToUniversalTime, "", "", "", "")
        End Sub
        ''' <summary>Seconds.</summary>
        Property pauseDuration() As Integer
            Get
                Return _pause
            End Get
            Set(ByVal value As Integer)
                _pause = value
                OnChanged()
            End Set
        End Property
    End Class
#End Region

#Region " frames "
    Private Class frame
        Implements ICmdRspDataContainer
        Private Const STX As Byte = 2
        Private _cmd(), _cmddata(), _rsp(), _rspdata(), _raw() As Byte

        Sub New()
        End Sub
        Sub New(ByVal code As QBoxCommands, ByVal payload() As Byte)
            _cmd = New Byte() {code}
            ' Nothing becomes an empty array, so toByteArray can always read its length.
            _cmddata = If(payload, New Byte() {})
        End Sub
        Property command() As Byte() Implements ICmdRspDataContainer.command
            Get
                Return _cmd
            End Get
            Set(ByVal value As Byte())
                _cmd = value
            End Set
        End Property
        Property commandData() As Byte() Implements ICmdRspDataContainer.commandData
            Get
                Return _cmddata
            End Get
            Set(ByVal value As Byte())
                _cmddata = value
            End Set
        End Property
        ''' <summary>The reply's status byte.</summary>
        Property response() As Byte() Implements ICmdRspDataContainer.response
            Get
                Return _rsp
            End Get
            Set(ByVal value As Byte())
                _rsp = value
            End Set
        End Property
        Property responseData() As Byte() Implements ICmdRspDataContainer.responseData
            Get
                Return _rspdata
            End Get
            Set(ByVal value As Byte())
                _rspdata = value
            End Set
        End Property
        ReadOnly Property rawResponse() As Byte() Implements ICmdRspDataContainer.rawResponse
            Get
                Return _raw
            End Get
        End Property

        Function toByteArray() As Byte() Implements ICmdRspDataContainer.toByteArray
            ' Payload length plus five: STX, code, two length bytes and the checksum.
            Dim b(_cmddata.Length + 4) As Byte
            b(0) = STX
            b(1) = _cmd(0)
            b(2) = CByte(_cmddata.Length And 255)
            b(3) = CByte(_cmddata.Length >> 8)
            _cmddata.CopyTo(b, 4)
            ' The last byte is still 0 while checksum runs and is outside its range; identify with
            ' no payload gives 2, 1, 0, 0, 1.
            b(b.Length - 1) = checksum(b)
            Return b
        End Function

        ''' <summary>Takes the reply read so far; returns how many bytes are still missing.</summary>
        Function fromByteArray(ByVal b() As Byte) As Integer Implements ICmdRspDataContainer.fromByteArray
            ' Five bytes (STX, code, status and the two length bytes) are needed before the total
            ' length is known.
            If b.Length < 5 Then Return 5 - b.Length
            If b(0) <> STX Then Throw New IOException("reply does not start with STX")
            ' Payload length plus six: a status reply with 3 payload bytes is 9 bytes, so after 7
            ' bytes 2 are still missing.
            Dim n As Integer = b(3) + b(4) * 256 + 6
            If b.Length < n Then Return n - b.Length
            If checksum(b) <> b(n - 1) Then Throw New IOException("reply checksum wrong")
            _raw = b
            _cmd = New Byte() {b(1)}
            _rsp = New Byte() {b(2)}
            ' n - 6 payload bytes, starting after the five header bytes.
            ReDim _rspdata(n - 7)
            Array.Copy(b, 5, _rspdata, 0, n - 6)
            Return 0
        End Function

        Private Shared Function checksum(ByVal b() As Byte) As Byte
            Dim x As Byte = 0
            ' Skips STX at index 0 and the checksum byte at the end.
            For i As Integer = 1 To b.Length - 2
                x = x Xor b(i)
            Next
            Return x
        End Function
    End Class

    Private Class frameResponse
        Inherits response
        Sub New()
            ' Each reply is parsed into a new frame, whose fromByteArray does the work.
            MyBase.New(New frame)
        End Sub
        Public Overrides Function fromByteArray(ByVal raw() As Byte) As Integer
            Return underlyingData.fromByteArray(raw)
        End Function
    End Class
#End Region

End Class
End Namespace
