' Shared logging hub where addLogger chains sink delegates and, on the first one, installs an
' internal forwarder, so writeLine outputs nothing until a sink exists. Each message is prefixed
' with the caller's stack frame text and ends with a newline.
Namespace util
Public NotInheritable Class log
    Public Delegate Sub logger(ByVal msg As String)

    Private Shared _logger As logger
    Private Shared internalLogger As logger

    Public Shared Sub writeLine(ByVal message As String)
        'add information
        If Not (internalLogger Is Nothing) Then
            ' Frame 1 is the caller of writeLine, frame 2 when that is the overload below; its text
            ' prefixes the message.
            Dim sf As New System.Diagnostics.StackFrame(1, True)
            Dim m As System.Reflection.MethodBase = sf.GetMethod()
            ' When the caller is the overload below, step one frame further so the prefix names
            ' that overload's caller instead.
            If m.DeclaringType Is GetType(log) Then sf = New System.Diagnostics.StackFrame(2, True)

            Dim info As String = sf.ToString()

            info = info & "  "

            message = info & message & vbNewLine
            internalLogger.Invoke(message)
        End If
    End Sub

    Public Shared Sub writeLine(ByVal message As String, ByVal use As logger)
        Dim previous As logger
        ' The passed delegate replaces the chain for this one message, and the previous chain is
        ' put back afterwards.
        previous = _logger
        _logger = use
        writeLine(message)
        _logger = previous
    End Sub

    Public Shared Sub addLogger(ByVal add As logger)
        If (_logger Is Nothing) Then
            _logger = add
            internalLogger = New logger(AddressOf callLoggers)
        Else : _logger = CType([Delegate].Combine(_logger, add), logger)
        End If
    End Sub

    Public Shared Sub callLoggers(ByVal message As String)
        _logger(message)
    End Sub


End Class
End Namespace
