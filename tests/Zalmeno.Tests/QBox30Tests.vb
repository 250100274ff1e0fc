Imports System.IO
Imports Xunit
Imports zalmeno
Imports zalmeno.QBox

''' <summary>QBox30 against the stand-in box on a pseudo-terminal.</summary>
Public Class QBox30Tests
    ''' <summary>
    ''' Tests QBox30 against a StandInBox whose command-line options set the box type, name, serial,
    ''' firmware, program count, sample capacity and a stall after a number of answers. connect
    ''' opens the port and waits for HeaderReady, which comes after the box's identity and programs
    ''' have been read. The other operations run in the background and are observed through
    ''' WriteFinished, ProgressChanged, TestboxStateChanged, TestboxMemoryExhausted and
    ''' ErrorOccured, or by polling with StandInBox.WaitFor. pattern gives each sample 8820 bytes
    ''' that differ by seed, so data read back can be matched to the sample that was written.
    ''' </summary>
    Private ReadOnly port As String = StandInBox.DefaultPort

    Private Function connect() As QBox30
        Dim q As New QBox30
        Dim ready As Boolean
        ' The flag is set on the thread that raises the event. WaitFor polls it.
        AddHandler q.HeaderReady, Sub(s, e) ready = True
        Assert.True(q.open(port))
        Assert.True(StandInBox.WaitFor(Function() ready, 10000), "no HeaderReady")
        Return q
    End Function

    Friend Shared Function pattern(ByVal seed As Integer) As Byte()
        Dim b(8819) As Byte
        For i As Integer = 0 To b.Length - 1
            ' Seed 5 at i = 40 gives (280 + 5) And 255 = 29. The And keeps every value within a
            ' byte, so CByte cannot overflow.
            b(i) = CByte((i * 7 + seed) And 255)
        Next
        Return b
    End Function

    <Fact>
    Public Sub ReadsIdentityAndPrograms()
        Using box As New StandInBox(port, "--type medical --name Praxis --serial 10002 --fw 3.1 --programs 5 --capacity 50")
            Dim q As QBox30 = connect()
            Assert.Equal(QDeviceState.connected, q.connectionState)
            Assert.Equal(QBox30.syncState.HeaderReady, q.CurrentSyncState)
            ' The name comes back padded with Chr(0), which is why it is trimmed.
            Assert.Equal("Praxis", q.Name.TrimEnd(Chr(0)))
            Assert.Equal("10002", q.serialNumber)
            Assert.Equal("3.1", q.fwversion)
            Assert.Equal(QBox30.QBoxFunctionType.medical, q.functionType)
            Assert.Equal(5, q.ProgramCount)
            Assert.Equal(50, q.maxSampleCount)
            Assert.Equal(5, q.data.programCount)
            Assert.Equal(0, q.data.sampleCount)
            ' Even a program without comments holds a comment2 of the full COMMENTLENGTH.
            Assert.Equal(QBox30.COMMENTLENGTH, q.data.program(4).comment2.Length)
            q.close()
            ' opened again, the same instance reads the box anew
            Assert.True(q.open(port))
            Assert.True(StandInBox.WaitFor(Function() q.connectionState = QDeviceState.connected, 10000))
            q.close()
        End Using
    End Sub

    <Fact>
    Public Sub WriteIsReadBack()
        Using box As New StandInBox(port, "--type medical --programs 3 --capacity 10")
            Dim q As QBox30 = connect()
            Dim finished, progressed As Boolean
            AddHandler q.WriteFinished, Sub(s, e) finished = True
            AddHandler q.ProgressChanged, Sub(s, e) progressed = True
            q.Name = "Neu"
            ' Index 1 is the second of the box's three programs.
            q.data.add(1, New sample(New sampleMetaData(Date.UtcNow, "Birke", "", "10002"), pattern(1)))
            q.data.add(1, New sample(New sampleMetaData(Date.UtcNow, "Erle", "", "10002"), pattern(2)))
            q.data.program(1).comment1 = "Allergie"
            q.data.program(1).metaData.pauseDuration = 30
            q.data.program(1).metaData.fingerprint = "0123456789ABCDEF"
            ' writeChanges returns at once. Completion is signalled by WriteFinished, and progress
            ' along the way by ProgressChanged.
            q.writeChanges()
            Assert.True(StandInBox.WaitFor(Function() finished, 10000), "no WriteFinished")
            Assert.True(progressed)
            q.close()

            ' A new connection re-reads everything from the box, so the values below come from the
            ' box and not from memory.
            q = connect()
            Assert.Equal("Neu", q.Name.TrimEnd(Chr(0)))
            Dim p As QBox30.qbox3program = q.data.program(1)
            Assert.Equal("Allergie", p.comment1.TrimEnd(Chr(0)))
            Assert.Equal(30, p.metaData.pauseDuration)
            Assert.Equal("0123456789ABCDEF", p.metaData.fingerprint)
            Assert.Equal(2, p.sampleCount)
            Assert.Equal(2, q.data.sampleCount)
            Assert.Equal("Erle", CType(p.samples(1), sample).metaData.comment1.Trim)
            Assert.Equal(pattern(2), CType(p.samples(1), sample).sampleData.toByteArray)

            Dim path As String = IO.Path.GetTempFileName
            ' One file is written per program, named path plus a one-based number, so program
            ' index 1 goes to path & "2" and holds both samples' data back to back.
            q.serializeQboxProgramSampledata(path)
            Dim both As New List(Of Byte)(pattern(1))
            both.AddRange(pattern(2))
            Assert.Equal(both.ToArray, File.ReadAllBytes(path & "2"))
            ' The box has three programs, so the suffixes are 1 to 3. path itself is the file
            ' GetTempFileName created.
            For n As Integer = 1 To 3
                File.Delete(path & n)
            Next
            File.Delete(path)
            q.close()
        End Using
    End Sub

    <Fact>
    Public Sub DeleteAllEmptiesTheBoxAndWaitsOutBusy()
        Using box As New StandInBox(port, "--type testbox --programs 2 --capacity 10")
            Dim q As QBox30 = connect()
            Dim finished As Boolean, states As New List(Of QBox30.enTestboxState)
            AddHandler q.WriteFinished, Sub(s, e) finished = True
            AddHandler q.TestboxStateChanged, Sub(s, e) states.Add(CType(s, QBox30).CurrentTestboxState)
            q.data.add(0, New sample(New sampleMetaData, pattern(3)))
            q.writeChanges()
            Assert.True(StandInBox.WaitFor(Function() finished, 10000))
            finished = False
            Assert.True(q.issueDeleteAllCommand(False))
            Assert.True(StandInBox.WaitFor(Function() finished, 10000), "no WriteFinished")
            ' The box reports busy before idle, and both changes are raised before WriteFinished.
            Assert.Equal(New QBox30.enTestboxState() {QBox30.enTestboxState.busy, QBox30.enTestboxState.idle}, states.ToArray)
            Assert.Equal(0, q.data.sampleCount)
            ' After the delete, the remaining replays are back at the capacity of 10.
            Assert.Equal(10, q.RemainingReplays)
            q.close()
            q = connect()
            ' A reconnect confirms the box itself is empty.
            Assert.Equal(0, q.data.sampleCount)
            q.close()
        End Using
    End Sub

    <Fact>
    Public Sub ReplayStartsAndStopsUntilTheMemoryIsUsedUp()
        Using box As New StandInBox(port, "--type testbox --programs 0 --capacity 1")
            Dim q As QBox30 = connect()
            Dim exhausted As Integer, states As New List(Of QBox30.enTestboxState)
            AddHandler q.TestboxStateChanged, Sub(s, e) states.Add(CType(s, QBox30).CurrentTestboxState)
            AddHandler q.TestboxMemoryExhausted, Sub(s, e) exhausted += 1
            ' A capacity of 1 allows a single replay.
            Assert.Equal(1, q.RemainingReplays)
            Assert.True(q.issueStartReplayCommand(pattern(4)))
            Assert.True(StandInBox.WaitFor(Function() q.CurrentTestboxState = QBox30.enTestboxState.replaying, 5000))
            Assert.Equal(0, q.RemainingReplays)
            ' Using the last replay raises TestboxMemoryExhausted while the replay is still
            ' running.
            Assert.Equal(1, exhausted)
            q.issueStopReplayCommand()
            ' Waiting for an empty command queue as well as idle ensures the stop has been
            ' processed before the next start is sent.
            Assert.True(StandInBox.WaitFor(Function() q.UnprocessedIssuedCmds = 0 And q.CurrentTestboxState = QBox30.enTestboxState.idle, 5000))
            ' a start with no memory left is refused and told again
            q.issueStartReplayCommand(pattern(4))
            Assert.True(StandInBox.WaitFor(Function() exhausted = 2, 5000))
            ' The refused start adds no state change, so only one replaying and one idle are
            ' recorded.
            Assert.Equal(New QBox30.enTestboxState() {QBox30.enTestboxState.replaying, QBox30.enTestboxState.idle}, states.ToArray)
            q.close()
        End Using
    End Sub

    <Fact>
    Public Sub StatusTickerPollsWhenTheQueueIsEmpty()
        Using box As New StandInBox(port, "--type testbox --programs 0 --capacity 5")
            Dim q As QBox30 = connect()
            Dim sent As Integer
            AddHandler q.ProgressChanged, Sub(s, e) sent += 1
            ' At 100 ms, four status polls fit easily within the 3-second wait. ProgressChanged
            ' counts each command sent.
            q.InittickerInterval = 100
            Assert.True(StandInBox.WaitFor(Function() sent >= 4, 3000))
            q.InittickerDisabled = True
            ' Polls already under way finish during this pause, before the count is reset.
            Threading.Thread.Sleep(200)
            sent = 0
            Threading.Thread.Sleep(400)
            Assert.Equal(0, sent)
            q.close()
        End Using
    End Sub

    <Fact>
    Public Sub PortThatNeverAnswersEndsNotConnected()
        Using box As New StandInBox(port, "--stall 0")
            Dim q As New QBox30
            Dim errors As New List(Of Exception)
            AddHandler q.ErrorOccured, Sub(s, e) errors.Add(e.Exception)
            Assert.True(q.open(port))
            ' connectionState is a set of flags. The test waits until the connecting bit is
            ' cleared.
            Assert.True(StandInBox.WaitFor(Function() (q.connectionState And QDeviceState.connecting) = 0, 2500))
            Assert.Equal(QDeviceState.notconnected, q.connectionState)
            ' The first reported error is the timeout on the first command that got no answer.
            Assert.IsType(Of TimeoutException)(errors(0))
            q.close()
        End Using
    End Sub

    <Fact>
    Public Sub ReplyThatTimesOutIsReportedAndRetried()
        ' answers identify, status, readName and one readProgram, then nothing more
        Using box As New StandInBox(port, "--type testbox --programs 1 --stall 4")
            Dim q As QBox30 = connect()
            Dim errors As New List(Of Exception)
            AddHandler q.ErrorOccured, Sub(s, e) errors.Add(e.Exception)
            q.issueStopReplayCommand()
            ' The stop command is the first to go unanswered after the four answers.
            Assert.True(StandInBox.WaitFor(Function() errors.Count = 1, 6000))
            Assert.IsType(Of TimeoutException)(errors(0))
            ' The timed-out command stays queued for a retry instead of being dropped.
            Assert.Equal(1, q.UnprocessedIssuedCmds)
            q.close()
        End Using
    End Sub
End Class
