Imports zalmeno.util
Imports System.IO.Ports
Imports System.Threading

''' <summary> Utility class to obtain accessible serial ports </summary>
Public Class serialPortFinder

    Public Sub New()

    End Sub

    ''' <summary> Event to be fired for each serial port found </summary>
    Public WriteOnly Property NotifyOnPortFound() As delegatePortFound
        Set(ByVal Value As delegatePortFound)
            _delegatePortFound = Value
        End Set
    End Property

    Dim _delegatePortFound As delegatePortFound
    ''' <summary> Routine that accepts serialportInfo as its parameter </summary>
    Public Delegate Sub delegatePortFound(ByVal portinfo As serialportInfo)

    ''' <summary>Asynchronously enumerate available serial ports </summary>
    Public Sub findPorts()
        ' Throws before any thread starts if no callback is set.
        If Not (_delegatePortFound Is Nothing) Then
            ' Returns at once; results arrive later on other threads.
            Dim t As Threading.Thread = New Thread(AddressOf queueWorker)
            t.Name = "serialPortFinde.queueWorker"
            ' A background thread does not keep the process alive if the scan is unfinished.
            t.IsBackground = True
            t.Start()

        Else : Throw New InvalidOperationException( _
                 "NotifyOnPortFound delegate not set")
        End If
    End Sub

    ''' <param name="notify">
    '''     Address of routine that accepts serialportInfo as its parameter
    ''' </param>
    ''' <remarks> Enumerates the available serial ports </remarks>
    Public Sub findPorts(ByVal notify As delegatePortFound)
        Me.NotifyOnPortFound = notify
        Me.findPorts()
    End Sub

    Public Sub findPorts(ByVal notify As delegatePortFound, _
                         ByVal start As Integer, ByVal count As Integer)

        Try
            Me.NotifyOnPortFound = notify
            Me.findPorts()
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

    ''' <summary> probe all ports available exactly once </summary>
    Private Sub queueWorker()
        Dim ports() As String = SerialPort.GetPortNames()
        Dim j As Integer
        For j = 0 To ports.Length - 1
            ' Each port is probed in its own pool item, so callbacks can arrive in any order and
            ' at the same time.
            ThreadPool.QueueUserWorkItem(AddressOf probePort_worker, ports(j))
        Next
    End Sub

    Private Sub probePort_worker(ByVal port As Object)
        Dim portInfo As New serialportInfo(New SerialPort)

        Try
            portInfo.port.PortName = CStr(port)
            portInfo.port.Open()
            ' A port open elsewhere makes Open throw UnauthorizedAccessException and is reported
            ' as unavailable.
            If Not (portInfo.port.IsOpen = False) Then
                portInfo.isAvailable = True
                portInfo.port.Close()
            End If

        Catch ex1 As UnauthorizedAccessException
            portInfo.isAvailable = False
        Catch ex As IO.IOException
            ' A port that has vanished or fails to open is dropped: resetting the structure clears
            ' port, so it is not reported.
            portInfo = Nothing
        End Try

        ' The callback runs on another thread, so Windows Forms handlers must marshal to the UI
        ' thread.
        If Not (portInfo.port Is Nothing) Then _delegatePortFound.BeginInvoke(portInfo, Nothing, Nothing)

    End Sub

End Class
