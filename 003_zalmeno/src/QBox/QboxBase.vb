' Command and response objects both read and write through an ICmdRspDataContainer, which holds
' the command bytes, the payloads and the raw response. A command adds per-command send settings
' (retries, response and send timeouts) and dequeued/processed events that the cQBox worker
' raises. A response subclass fills its container by parsing raw bytes with fromByteArray.
' CommandResponsePair binds one of each and accepts a response only when its command bytes match
' the command's.
Option Strict On
Imports System.IO.Ports

Namespace QBox
Public Class command
    Public Const DEFAULT_RETRYCOUNT As Integer = 2 'send command max. 2 times
    Public Const DEFAULT_RESPONSETIMEOUT As Integer = 4000 'use max. 4000ms for command response
    Public Const DEFAULT_SENDTIMEOUT As Integer = 2000 'use max. 2000ms for send()

    Protected underlyingData As ICmdRspDataContainer

    Sub New(ByVal container As ICmdRspDataContainer)
        underlyingData = container
        ' The defaults give two send attempts, 4000 ms for each response read and 2000 ms per
        ' write. The worker decrements retryCount on each attempt, so the value is used up as the
        ' command is sent.
        _retryCount = DEFAULT_RETRYCOUNT
        _responseTimeout = DEFAULT_RESPONSETIMEOUT
        _sendTimeout = DEFAULT_SENDTIMEOUT
    End Sub
    Overridable Property command() As Byte()
        Get
            Return underlyingData.command
        End Get
        Set(ByVal value() As Byte)
            underlyingData.command = value
        End Set
    End Property
    Property data() As Byte()
        Get
            Return underlyingData.commandData
        End Get
        Set(ByVal value() As Byte)
            underlyingData.commandData = value
        End Set
    End Property

#Region " sending/receiving settings"
    Private _retryCount As Integer
    Property retryCount() As Integer
        Get
            Return _retryCount
        End Get
        Set(ByVal value As Integer)
            ' Negative values are silently ignored rather than rejected, unlike the timeouts
            ' below. A value of 0 means the worker dequeues the command but never sends it.
            If value >= 0 Then
                _retryCount = value
            End If
        End Set
    End Property
    Private _responseTimeout As Integer
    Property responseTimeout() As Integer
        Get
            Return _responseTimeout
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then
                Throw New ArgumentException("must not be negative value")
            Else
                _responseTimeout = value
            End If

        End Set
    End Property
    Private _sendTimeout As Integer
    Property sendTimeout() As Integer
        Get
            Return _sendTimeout
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then
                Throw New ArgumentException("must not be negative value")
            Else
                _sendTimeout = value
            End If

        End Set
    End Property
#End Region

#Region " cmd dequeued/processed events "
    Event dequeued As EventHandler
    ''' <summary>
    ''' Called by cQBox on its worker thread while it holds the queue's SyncRoot lock, so handlers
    ''' should return quickly.
    ''' </summary>
    Sub OnDequeue()
        RaiseEvent dequeued(Me, New System.EventArgs)
    End Sub
    Event processed As EventHandler
    ''' <summary>
    ''' Raised only after processResponse has succeeded for the received response, so it is not
    ''' raised when every attempt fails.
    ''' </summary>
    Sub OnProcessed()
        RaiseEvent processed(Me, New System.EventArgs)
    End Sub
#End Region

    Function toByteArray() As Byte()
        Return underlyingData.toByteArray()
    End Function
End Class

Public MustInherit Class response
    Protected underlyingData As ICmdRspDataContainer

    ''' <summary>
    ''' Implementations parse raw and return how many more bytes they need. cQBox.read grows its
    ''' buffer by that count and calls again until the result is 0 or less.
    ''' </summary>
    Public MustOverride Function fromByteArray(ByVal raw() As Byte) As Integer

    Sub New(ByVal container As ICmdRspDataContainer)
        underlyingData = container
    End Sub
    Sub New(ByVal container As ICmdRspDataContainer, ByVal rawData() As Byte)
        Me.New(container)
        ' Parses rawData at once, so the container is filled as soon as the object exists.
        fromByteArray(rawData)
    End Sub
    Sub New(ByVal container As ICmdRspDataContainer, ByVal r As response)
        Me.New(container)
        ' Adopts r's container, so both responses read the same data and the passed container is
        ' dropped.
        underlyingData = r.underlyingData
    End Sub
    ReadOnly Property response() As Byte()
        Get
            Return underlyingData.response
        End Get
    End Property
    ReadOnly Property data() As Byte()
        Get
            Return underlyingData.responseData
        End Get
    End Property
    ReadOnly Property command() As Byte()
        Get
            Return underlyingData.command
        End Get
    End Property
    ReadOnly Property rawData() As Byte()
        Get
            Return underlyingData.rawResponse
        End Get
    End Property
End Class


Public Class CommandResponsePair

    Private _cmd As command
    Private _rsp As response

    Sub New()

    End Sub
    Sub New(ByVal cmd As command)
        Me.New()
        _cmd = cmd
    End Sub

    Property command() As command
        Get
            Return _cmd
        End Get
        Set(ByVal value As command)
            _cmd = value
        End Set
    End Property

    Property response() As response
        Get
            Return _rsp
        End Get
        Set(ByVal value As response)
            ' Setting Nothing always passes, which lets the worker clear a failed response before
            ' retrying.
            If Me.isValidResponse(value) Then
                _rsp = value
            Else
                Throw New System.Exception("response not valid for this command")
            End If
        End Set
    End Property

    ReadOnly Property isValidResponse(ByVal rsp As response) As Boolean
        Get
            ' A missing command or response counts as valid. Otherwise the command bytes echoed in
            ' the response must equal the sent command's bytes, as judged by
            ' util.otherUtils.byteArrayCompare.
            If _cmd Is Nothing = True Or rsp Is Nothing = True Then
                Return True
            Else
                Return util.otherUtils.byteArrayCompare(_cmd.command, rsp.command)
            End If
        End Get
    End Property

    ReadOnly Property isValidResponse() As Boolean
        Get
            Return Me.isValidResponse(_rsp)
        End Get
    End Property

End Class
End Namespace
