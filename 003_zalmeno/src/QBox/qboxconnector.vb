' Finds a device by trying each serial port in turn. It opens a QBox30 and waits while the
' connecting flag is set, returns the first box that reports connected, closes the others, and
' returns Nothing when none connects.
Imports System.IO.Ports
Imports System.Threading

Namespace QBox
Public Class qboxconnector

    Function connectAvailable() As QBox30

        Dim cnt As Integer
        Dim box As QBox30
        Dim portNames, s As String

        portNames = ""
        For Each s In SerialPort.GetPortNames
            portNames = portNames & s & " "
        Next
        util.log.writeLine(Threading.Thread.CurrentThread.Name & ": connectAvailable() - " & portNames)

        For Each s In SerialPort.GetPortNames
            box = New QBox30
            box.open(s)
            cnt = 0
            ' Waits at most 250 × 10 ms, about 2.5 s, per port.
            Do While (box.connectionState And QDeviceState.connecting) = QDeviceState.connecting And cnt < 250
                System.Threading.Thread.Sleep(10)
                cnt += 1
            Loop

            If (box.connectionState And QDeviceState.connected) = QDeviceState.connected Then
                Return box
            Else
                box.close()
                box = Nothing
            End If
        Next s

        Return Nothing
    End Function
End Class

End Namespace
