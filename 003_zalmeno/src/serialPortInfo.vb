' Describes one serial port, held either as a SerialPort object or as just its name, together with
' an availability flag that any caller may change.
Imports System.IO.Ports
Imports zalmeno.util

Public Structure serialportInfo
    Public Sub New(ByVal port As SerialPort)
        _port = port
    End Sub

    Public Sub New(ByVal port As SerialPort, ByVal available As Boolean)
        _port = port
        Me.isAvailable = available
    End Sub

    Public Sub New(ByVal portname As String)
        _portname = portname
    End Sub

    Public Sub New(ByVal portname As String, ByVal available As Boolean)
        _portname = portname
        Me.isAvailable = available
    End Sub

    Dim _port As SerialPort
    Dim _portname As String
    Dim _avail As Boolean

    ''' <summary>
    ''' Nothing on a default or reset instance; serialPortFinder checks this before reporting a
    ''' port.
    ''' </summary>
    Friend ReadOnly Property port() As SerialPort
        Get
            Return _port
        End Get
    End Property


    Public Property isAvailable() As Boolean
        Get
            Return _avail
        End Get
        Set(ByVal value As Boolean)
            _avail = value
        End Set
    End Property

    Public ReadOnly Property portname() As String
        Get
            ' A port object takes precedence, so a structure built from a name alone reports that
            ' name.
            If _port Is Nothing Then Return _portname
            Return _port.PortName
        End Get
    End Property

    Public ReadOnly Property baudrate() As Integer
        Get
            ' Without a port object the getter falls through and returns 0.
            If Not (_port Is Nothing) Then Return _port.BaudRate
        End Get
    End Property
End Structure
