''' <summary>
''' Does a COM client's part for ComQBoxT: creates it by its name and drives a test box with a .5ee file.
''' </summary>
Module Program

    ''' <summary>
    ''' Exit codes: 2 when the argument count is not one, 1 when no box is connected, and 0 once the
    ''' whole command sequence has run.
    ''' </summary>
    Function Main(ByVal args() As String) As Integer
        If args.Length <> 1 Then
            Console.WriteLine("usage: ComClient.exe file.5ee")
            Return 2
        End If

        Dim box As Object = CreateObject("talteNia.ComQBoxT")
        Dim found As Object = box.initconnection()
        Console.WriteLine("initconnection: " & found.ToString)
        ' initconnection first closes any open connection silently, so the box is reached only
        ' when the result's text is "qboxFound"; "qboxNotFound" and "undefined" both end with exit
        ' code 1.
        If found.ToString <> "qboxFound" Then Return 1

        Console.WriteLine("FWVersion: " & box.FWVersion)
        Console.WriteLine("SerialNumber: " & box.SerialNumber)
        Console.WriteLine("BoxConnected: " & box.BoxConnected)
        Console.WriteLine("DeviceModeState: " & box.DeviceModeState.ToString)
        Console.WriteLine("CmdStartReplay2: " & box.CmdStartReplay2(args(0)))
        Console.WriteLine("DeviceModeState: " & box.DeviceModeState.ToString)
        Console.WriteLine("RemainingReplays: " & box.RemainingReplays)
        Console.WriteLine("CmdStopReplay: " & box.CmdStopReplay())
        Console.WriteLine("DeviceModeState: " & box.DeviceModeState.ToString)
        Console.WriteLine("CmdDeleteAll: " & box.CmdDeleteAll())
        ' Passing False raises BoxConnectionStateChanged after a clean close.
        box.closeconnection(False)
        Console.WriteLine("closeconnection: done")
        Return 0
    End Function

End Module
