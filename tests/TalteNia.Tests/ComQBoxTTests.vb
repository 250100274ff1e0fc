Imports System.IO
Imports Xunit
Imports talteNia

''' <summary>ComQBoxT, driven as its COM client does, against the stand-in box.</summary>
Public Class ComQBoxTTests
    Implements IDisposable
    ''' <summary>
    ''' Drives ComQBoxT through its COM-facing methods against a StandInBox on
    ''' StandInBox.DefaultPort: initconnection, the replay and delete commands, and the
    ''' ConnectionStateChanged event. xUnit makes a new instance for each test, so each test gets
    ''' its own ComQBoxT. The box is created inside the test, and Dispose closes the connection and
    ''' then the box. TESTBOX describes an empty testbox with 20 replays, which is the starting
    ''' count the replay tests check.
    ''' </summary>
    Private Const TESTBOX As String = "--type testbox --programs 0 --capacity 20"
    Private ReadOnly q As New ComQBoxT
    Private box As StandInBox

    Private Sub connect(ByVal args As String)
        box = New StandInBox(StandInBox.DefaultPort, args)
        ' Every test that uses connect assumes a box of the testbox type has been found before it
        ' goes on.
        Assert.Equal(ComQBoxT.enInitResponse.qboxFound, q.initconnection())
    End Sub

    Private Shared Function file5ee(ByVal name As String) As String
        Dim p As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name)
        Using f As FileStream = File.Create(p)
            ' The header is 25 + 16 + 100 + 41 = 182 bytes, and with the 8820 zero bytes the file
            ' is 9002 bytes, the 5ee size.
            f.Write(Text.Encoding.ASCII.GetBytes("5ee/1.0.0".PadRight(25) & "20240101T000000Z" & "Birke".PadRight(100) & "10002".PadRight(41)), 0, 182)
            f.Write(New Byte(8819) {}, 0, 8820)
        End Using
        Return p
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        q.closeconnection(True)
        ' box stays Nothing in a test that fails before creating one.
        If box IsNot Nothing Then box.Dispose()
    End Sub

    <Fact>
    Public Sub InitconnectionTellsFoundWrongTypeAndNotFound()
        ' No StandInBox exists yet, so nothing answers on the port.
        Assert.Equal(ComQBoxT.enInitResponse.qboxNotFound, q.initconnection())
        box = New StandInBox(StandInBox.DefaultPort, "--type medical")
        ' A medical box answers, but ComQBoxT reports the wrong type and leaves BoxConnected
        ' false.
        Assert.Equal(ComQBoxT.enInitResponse.qboxWrongType, q.initconnection())
        Assert.False(q.BoxConnected)
        box.Dispose()
        connect(TESTBOX & " --serial TB-4711 --fw 3.2.1")
        Assert.True(q.BoxConnected)
        Assert.Equal("TB-4711", q.SerialNumber)
        Assert.Equal("3.2.1", q.FWVersion)
        ' found again by the same instance: one ConnectionStateChanged for each change
        Dim changes As Integer
        AddHandler q.ConnectionStateChanged, Sub() changes += 1
        Assert.Equal(ComQBoxT.enInitResponse.qboxFound, q.initconnection())
        q.closeconnection(False)
        ' The handler is attached only after the first connect, so the single count covers both
        ' the repeated initconnection and the close.
        Assert.Equal(1, changes)
    End Sub

    <Fact>
    Public Sub ReplayStartsFromBytesOrFileAndStops()
        connect(TESTBOX)
        Assert.True(q.CmdStartReplay1(New Byte(8819) {}))
        Assert.Equal(ComQBoxT.enDeviceModeState.ReplayActive, q.DeviceModeState)
        ' Starting a replay uses up one of the 20 replays the box was given.
        Assert.Equal(19, q.RemainingReplays)
        Assert.True(q.CmdStopReplay())
        Assert.Equal(ComQBoxT.enDeviceModeState.Standby, q.DeviceModeState)
        Assert.True(q.CmdStartReplay2(file5ee("replay.5ee")))
        Assert.Equal(ComQBoxT.enDeviceModeState.ReplayActive, q.DeviceModeState)
    End Sub

    <Fact>
    Public Sub StartReplayRefusesWrongLengthOrFileType()
        connect(TESTBOX)
        ' 8819 bytes is one byte short of the 8820 a replay needs.
        Assert.False(q.CmdStartReplay1(New Byte(8818) {}))
        ' The same 9002-byte 5ee content written under a .5eb name is refused.
        Assert.False(q.CmdStartReplay2(file5ee("replay.5eb")))
        Assert.Equal(ComQBoxT.enDeviceModeState.Standby, q.DeviceModeState)
        ' Neither refused start changed the mode or used up a replay.
        Assert.Equal(20, q.RemainingReplays)
    End Sub

    <Fact>
    Public Sub DeleteAllWaitsOutBusy()
        connect(TESTBOX)
        Assert.True(q.CmdDeleteAll())
        Assert.Equal(ComQBoxT.enDeviceModeState.Standby, q.DeviceModeState)
    End Sub

    <Fact>
    Public Sub ConnectionStateChangedWhenTheBoxGoesAway()
        ' the box answers identify, status, readName and initconnection's stop, then no more
        connect(TESTBOX & " --stall 4")
        Dim changed As New Threading.ManualResetEvent(False)
        AddHandler q.ConnectionStateChanged, Sub() changed.Set()
        ' The stalled box no longer answers, so the stop command fails, and the lost connection is
        ' reported through the event.
        Assert.False(q.CmdStopReplay())
        Assert.True(changed.WaitOne(10000))
        Assert.False(q.BoxConnected)
    End Sub
End Class
