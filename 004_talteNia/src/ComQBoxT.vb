' Exposes a test-type box to COM clients as a class with a fixed COM identity, adding replay and
' delete commands on top of the connection handling it inherits from QBoxCtrl. Each command sends
' a request through the protected qbox object, then polls in 10 ms steps until the box's command
' queue drains and its state reaches the expected value. It reports success only if both
' conditions hold at the end. The ticker interval and enable flags on qbox are changed around each
' command and restored afterwards. Base connection events and unhandled application exceptions are
' both passed on as ConnectionStateChanged, and every member checks qbox for Nothing, so commands
' do nothing until initconnection has opened a box.
#Region "Imports"
Imports zalmeno
Imports zalmeno.QBox.QBox30
#End Region

<Microsoft.VisualBasic.ComClass(ComQBoxT.ClassId, ComQBoxT.InterfaceId, ComQBoxT.EventsId)> _
Public NotInheritable Class ComQBoxT
    Inherits QBoxCtrl

#Region "GUID"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class. 
    Public Const ClassId As String = "62ad96c0-588b-4dea-8d68-7571a681e991"
    Public Const InterfaceId As String = "0047ec5e-8e3f-4596-be16-a2dd230ed6ed"
    Public Const EventsId As String = "8839b941-8814-41a3-b712-371a87a6262e"
#End Region

#Region "Enums"
    ''' <summary>
    ''' Byte-sized values returned by DeviceModeState; with no box connected the property reports
    ''' Standby.
    ''' </summary>
    Public Enum enDeviceModeState As Byte
        Standby = 0
        ReplayActive = 1
        Busy = 2
    End Enum
#End Region

#Region "Events"
    ''' <summary>
    ''' Raised when the base class signals a connection change, and after an unhandled application
    ''' exception closes the connection.
    ''' </summary>
    Public Event ConnectionStateChanged()
#End Region

#Region "Class Members"
    ''' <summary>
    ''' When True, successful stop and start commands play a console tone.
    ''' </summary>
    Private _outputbeep As Boolean
#End Region

#Region "Constructor"
    Public Sub New()
        ' Hooks the process-wide unhandled exception event so that a crash anywhere in the app
        ' domain closes the box connection.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf app_Exception
    End Sub
#End Region

#Region "Properties"

    ''' <summary>
    ''' True only while a box is open and reports the testbox function type; initconnection closes
    ''' any other type, so in practice this tracks whether a connection exists.
    ''' </summary>
    Public ReadOnly Property BoxConnected() As Boolean
        Get
            Dim connected As Boolean = False
            If Not qbox Is Nothing Then
                If qbox.functionType = QBoxFunctionType.testbox Then connected = True
            End If
            Return connected
        End Get
    End Property

    ''' <summary>
    ''' Converts the box's current testbox state to enDeviceModeState.
    ''' </summary>
    Public ReadOnly Property DeviceModeState() As enDeviceModeState
        Get
            If Not qbox Is Nothing Then
                Return qbox.CurrentTestboxState
            Else
                Return enDeviceModeState.Standby
            End If
        End Get
    End Property

    ''' <summary>
    ''' True when the box has one or more issued commands not yet processed; with no box the getter
    ''' falls through and yields the Boolean default, False.
    ''' </summary>
    Public ReadOnly Property UnprocessedIssuedCmds() As Boolean
        Get
            If Not qbox Is Nothing Then
                If qbox.UnprocessedIssuedCmds > 0 Then Return True Else Return False
            End If
        End Get
    End Property

    Public WriteOnly Property InittickerDisabled() As Boolean
        Set(ByVal value As Boolean)
            If Not qbox Is Nothing Then qbox.InittickerDisabled = value
        End Set
    End Property

    ''' <summary>
    ''' Returns -1 with no box, which callers can tell apart from a count the box reports.
    ''' </summary>
    Public ReadOnly Property RemainingReplays() As Integer
        Get
            If Not qbox Is Nothing Then Return qbox.RemainingReplays
            Return -1
        End Get
    End Property

    Public ReadOnly Property FWVersion() As String
        Get
            If Not qbox Is Nothing Then Return qbox.fwversion
            Return ""
        End Get
    End Property

    Public ReadOnly Property SerialNumber() As String
        Get
            If Not qbox Is Nothing Then Return qbox.serialNumber
            Return ""
        End Get
    End Property

    Public Property OutputBeep() As Boolean
        Get
            Return _outputbeep
        End Get
        Set(ByVal value As Boolean)
            _outputbeep = value
        End Set
    End Property
#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Waits up to 250 polls of 10 ms, about 2.5 seconds, for the box's unprocessed command count
    ''' to reach zero, keeping the ticker disabled for that time and then resetting and re-enabling
    ''' it. Returns True only if the queue drained; on timeout, or with no box, it returns the
    ''' Boolean default, False.
    ''' </summary>
    Private Function processqueuedcommands() As Boolean
        If qbox Is Nothing Then Exit Function
        qbox.InittickerDisabled = True
        Dim maxloop As Long = 0
        While qbox.UnprocessedIssuedCmds > 0 And maxloop < 250
            Threading.Thread.Sleep(10)
            maxloop += 1
        End While
        qbox.InittickerReset = True
        qbox.InittickerDisabled = False
        If qbox.UnprocessedIssuedCmds = 0 Then Return True
    End Function
#End Region

#Region "Public Functions"
    ''' <summary>
    ''' Accepts only a box of the testbox type; any other type found is closed without an event and
    ''' reported as qboxWrongType. Both qboxNotFound and the base's undefined result come back as
    ''' qboxNotFound.
    ''' </summary>
    Public Overrides Function initconnection() As enInitResponse
        If MyBase.initconnection() = enInitResponse.qboxFound Then
            If qbox.functionType <> QBoxFunctionType.testbox Then
                closeconnection(True)
                Return enInitResponse.qboxWrongType
            End If
            qbox.InittickerInterval = 5000
            ' Removing the handler before adding it stops a repeated initconnection from
            ' subscribing twice, which would raise ConnectionStateChanged twice per change.
            RemoveHandler MyBase.BoxConnectionStateChanged, AddressOf QBoxTest_ConnectionStateChanged
            AddHandler MyBase.BoxConnectionStateChanged, AddressOf QBoxTest_ConnectionStateChanged
            ' Stops any replay still running so a new connection starts from idle; the result is
            ' ignored.
            CmdStopReplay()
            Return enInitResponse.qboxFound
        Else
            closeconnection(True)
            Return enInitResponse.qboxNotFound
        End If
    End Function

    Public Overrides Sub closeconnection(ByVal suspendEvent As Boolean)
        MyBase.closeconnection(suspendEvent)
    End Sub

    Private Sub QBoxTest_ConnectionStateChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent ConnectionStateChanged()
    End Sub


    ''' <summary>
    ''' Returns True only when the stop command is accepted, the queue drains and the state reaches
    ''' idle within a second polling window of up to 2.5 seconds, so the call can block for about 5
    ''' seconds in total. Any exception closes the connection without an event and returns False.
    ''' </summary>
    Public Function CmdStopReplay() As Boolean
        Try
            CmdStopReplay = False
            If Not qbox Is Nothing Then
                qbox.InittickerReset = True
                qbox.InittickerInterval = 5000
                If qbox.issueStopReplayCommand Then
                    processqueuedcommands()
                    Dim maxloop As Long = 0
                    While qbox.CurrentTestboxState <> enTestboxState.idle And maxloop < 250
                        Threading.Thread.Sleep(10)
                        maxloop += 1
                    End While
                    qbox.InittickerReset = True
                    If qbox.UnprocessedIssuedCmds = 0 And qbox.CurrentTestboxState = enTestboxState.idle Then
                        CmdStopReplay = True
                        ' Beeps at 220 Hz for 400 ms.
                        If _outputbeep Then Console.Beep(220, 400)
                    End If
                End If
            End If
        Catch ex As Exception
            closeconnection(True)
            CmdStopReplay = False
        End Try
    End Function

    ''' <summary>
    ''' Accepts only a buffer of exactly 8820 bytes; anything else, including Nothing, returns
    ''' False. The caller's array is copied rather than passed on, and it is not modified despite
    ''' ByRef.
    ''' </summary>
    Public Function CmdStartReplay1(ByRef samplebytes() As Byte) As Boolean
        CmdStartReplay1 = False
        If Not qbox Is Nothing Then
            Dim newBytes() As Byte
            Try
                If Not samplebytes Is Nothing AndAlso samplebytes.Length = 8820 Then
                    newBytes = New Byte(8819) {}
                    Array.Copy(samplebytes, 0, newBytes, 0, 8820)
                    qbox.InittickerReset = True
                    ' The 10000 interval applies while the start request is pending; the early
                    ' failure path below sets it back to 5000.
                    qbox.InittickerInterval = 10000
                    CmdStartReplay1 = qbox.issueStartReplayCommand(newBytes)
                End If
                If CmdStartReplay1 = False Then
                    qbox.InittickerReset = True
                    qbox.InittickerInterval = 5000
                    Exit Function
                End If
                ' The issue result is cleared so that the function reports True only once the
                ' queue drains and the box is seen replaying.
                CmdStartReplay1 = False
                processqueuedcommands()
                Dim maxloop As Long = 0
                While qbox.CurrentTestboxState <> enTestboxState.replaying And maxloop < 250
                    Threading.Thread.Sleep(10)
                    maxloop += 1
                End While
                qbox.InittickerReset = True
                If qbox.UnprocessedIssuedCmds = 0 And qbox.CurrentTestboxState = enTestboxState.replaying Then
                    CmdStartReplay1 = True
                    ' Beeps at 392 Hz for 200 ms.
                    If _outputbeep Then Console.Beep(392, 200)
                End If
            Catch ex As Exception
                closeconnection(True)
                CmdStartReplay1 = False
            Finally
                newBytes = Nothing
            End Try
        End If
    End Function

    ''' <summary>
    ''' Starts a replay from a .5ee file instead of raw bytes. The extension test is case-sensitive
    ''' and matches only .5ee and .5EE, so a name ending in .5Ee is refused, and so is a file that
    ''' does not exist.
    ''' </summary>
    Public Function CmdStartReplay2(ByVal sz5eeFilePath As String) As Boolean
        CmdStartReplay2 = False
        If Not qbox Is Nothing AndAlso (sz5eeFilePath.EndsWith(".5ee") Or _
        sz5eeFilePath.EndsWith(".5EE")) AndAlso IO.File.Exists(sz5eeFilePath) Then
            Dim qb5ee As file5ee
            Try
                qb5ee = file5ee.loadFromFile(New IO.FileInfo(sz5eeFilePath), False)
                If Not qb5ee Is Nothing Then
                    qbox.InittickerReset = True
                    qbox.InittickerInterval = 10000
                    CmdStartReplay2 = qbox.issueStartReplayCommand(qb5ee)
                End If
                If CmdStartReplay2 = False Then
                    qbox.InittickerReset = True
                    qbox.InittickerInterval = 5000
                    ' Unlike CmdStartReplay1, a failed start here also sends a stop command, and
                    ' the result of that command is not checked.
                    qbox.issueStopReplayCommand()
                    Exit Function
                End If
                CmdStartReplay2 = False
                processqueuedcommands()
                Dim maxloop As Long = 0
                While qbox.CurrentTestboxState <> enTestboxState.replaying And maxloop < 250
                    Threading.Thread.Sleep(10)
                    maxloop += 1
                End While
                qbox.InittickerReset = True
                If qbox.UnprocessedIssuedCmds = 0 And qbox.CurrentTestboxState = enTestboxState.replaying Then
                    CmdStartReplay2 = True
                    If _outputbeep Then Console.Beep(392, 200)
                End If
            Catch ex As Exception
                closeconnection(True)
                CmdStartReplay2 = False
            Finally
                qb5ee = Nothing
            End Try
        End If
    End Function

    ''' <summary>
    ''' The ticker stays disabled while the base delete runs and while the box reports busy, for up
    ''' to 1600 polls of 10 ms, about 16 seconds. True means the box is no longer busy at the end,
    ''' which also holds if it never became busy.
    ''' </summary>
    Public Overrides Function CmdDeleteAll() As Boolean
        Try
            CmdDeleteAll = False
            If Not qbox Is Nothing Then
                qbox.InittickerDisabled = True
                If MyBase.CmdDeleteAll() Then
                    Dim maxloop As Long = 0
                    While qbox.CurrentTestboxState = enTestboxState.busy And maxloop < 1600
                        Threading.Thread.Sleep(10)
                        maxloop += 1
                    End While
                    qbox.InittickerReset = True
                    qbox.InittickerDisabled = False
                    If qbox.CurrentTestboxState <> enTestboxState.busy Then CmdDeleteAll = True
                Else
                    qbox.InittickerDisabled = False
                End If
            End If
        Catch ex As Exception
            closeconnection(True)
            CmdDeleteAll = False
        End Try
    End Function

#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Closes the connection with the base event suppressed and raises ConnectionStateChanged
    ''' directly, which happens even if no box was open.
    ''' </summary>
    Private Sub app_Exception(ByVal sender As Object, ByVal e As System.UnhandledExceptionEventArgs)
        util.log.writeLine("main.app_Exception, " & e.ExceptionObject.ToString)
        closeconnection(True)
        RaiseEvent ConnectionStateChanged()
    End Sub
#End Region

End Class
