Imports System.IO.Ports
Imports System.Threading

Namespace QBox
Public Class qboxconnector

    ''' <summary>
    ''' Tries each serial port in turn and returns the first QBox30 that reaches the connected
    ''' state, or Nothing if none does.
    ''' </summary>
    Function connectAvailable() As QBox30

        Dim cnt As Integer
        Dim port As QBox30
        Dim ss, s As String

        ss = ""
        For Each s In SerialPort.GetPortNames
            ss = ss & s & " "
        Next
        util.log.writeLine(Threading.Thread.CurrentThread.Name & ": connectAvailable() - " & ss)

        For Each s In SerialPort.GetPortNames
            port = New QBox30
            port.open(s)
            cnt = 0
            ' Waits up to 250 x 10 ms, about 2.5 s per port, while the connecting flag stays set.
            Do While (port.connectionState And QDeviceState.connecting) = QDeviceState.connecting And cnt < 250
                System.Threading.Thread.Sleep(10)
                cnt += 1
            Loop

            If (port.connectionState And QDeviceState.connected) = QDeviceState.connected Then
                Return port
            Else
                port.close()
                port = Nothing
            End If
        Next s

        Return Nothing
    End Function
End Class

End Namespace
