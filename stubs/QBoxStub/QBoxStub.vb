' Stand-in for the QBox device: speaks QBox30's serial protocol on stdin/stdout (joined to a pty by socat).
Imports System.IO

''' <summary>
''' QBoxStub.exe [--state FILE] [--type medical|enduser|testbox|medicalPatient|pollen|N] [--name S]
'''   [--serial S] [--fw S] [--programs N] [--capacity N] [--stall N]
''' --state: the box's state is read from FILE when it exists (then the other options but --stall are
''' ignored) and written back after every change. --capacity: samples the memory holds; on a test
''' box each started replay uses one. --stall N: the box stops answering after N replies. Frames as
''' described at the top of zalmeno's QBox30.vb.
''' </summary>
Module QBoxStub
    Const HEADERLENGTH As Integer = 243, SAMPLELENGTH As Integer = 8963, TESTBOX As Byte = 3
    Dim latin1 As Text.Encoding = Text.Encoding.GetEncoding(28591)
    Dim type As Byte = 1, name As String = "QBox", serial As String = "10000001", fw As String = "3.0.0"
    Dim capacity As Integer = 100, replaysUsed As Integer
    Dim headers As New List(Of Byte())
    Dim programs As New List(Of List(Of Byte()))
    Dim stateFile As String, stall As Integer = -1
    Dim replaying As Boolean, busyUntil As Date

    Function Main(ByVal args() As String) As Integer
        Dim count As Integer = 5
        For i As Integer = 0 To args.Length - 2 Step 2
            Select Case args(i)
                Case "--state" : stateFile = args(i + 1)
                Case "--type" : type = functionTypeOf(args(i + 1))
                Case "--name" : name = args(i + 1)
                Case "--serial" : serial = args(i + 1)
                Case "--fw" : fw = args(i + 1)
                Case "--programs" : count = CInt(args(i + 1))
                Case "--capacity" : capacity = CInt(args(i + 1))
                Case "--stall" : stall = CInt(args(i + 1))
            End Select
        Next
        If stateFile IsNot Nothing AndAlso File.Exists(stateFile) Then
            load()
        Else
            For i As Integer = 1 To count
                headers.Add(New Byte(HEADERLENGTH - 1) {})
                programs.Add(New List(Of Byte()))
            Next
        End If

        Dim input As Stream = Console.OpenStandardInput(), output As Stream = Console.OpenStandardOutput()
        Dim head(3) As Byte, b(0) As Byte
        Do
            ' a frame starts with STX; anything else is skipped
            Do
                If input.Read(b, 0, 1) = 0 Then Return 0
            Loop Until b(0) = 2
            If Not readAll(input, head, 1, 3) Then Return 0
            Dim frame(head(2) + head(3) * 256 + 4) As Byte
            Array.Copy(head, frame, 4)
            frame(0) = 2
            If Not readAll(input, frame, 4, frame.Length - 4) Then Return 0
            If checksum(frame) <> frame(frame.Length - 1) Then Continue Do
            If stall = 0 Then Continue Do
            If stall > 0 Then stall -= 1
            Dim payload(frame.Length - 6) As Byte
            Array.Copy(frame, 4, payload, 0, payload.Length)
            Dim status As Byte = 0
            Dim reply() As Byte = answer(frame(1), payload, status)
            Dim r(reply.Length + 5) As Byte
            r(0) = 2 : r(1) = frame(1) : r(2) = status
            r(3) = CByte(reply.Length And 255) : r(4) = CByte(reply.Length >> 8)
            reply.CopyTo(r, 5)
            r(r.Length - 1) = checksum(r)
            output.Write(r, 0, r.Length)
            output.Flush()
        Loop
    End Function

    ''' <summary>Carries out one command; status 1 tells the driver it was refused.</summary>
    Function answer(ByVal code As Byte, ByVal p() As Byte, ByRef status As Byte) As Byte()
        Dim busy As Boolean = Date.Now < busyUntil
        If busy And code <> 1 And code <> 9 Then
            status = 1
            Return state()
        End If
        Select Case code
            Case 1 ' identify
                Return join(New Byte() {type, CByte(programs.Count), CByte(capacity And 255), CByte(capacity >> 8)}, _
                            padded(serial, 16), padded(fw, 16))
            Case 2 ' readName
                Return padded(name, 32)
            Case 3 ' writeName
                name = latin1.GetString(p).TrimEnd(Chr(0))
            Case 4 ' readProgram
                If p(0) >= programs.Count Then status = 1 : Exit Select
                Return join(headers(p(0)), New Byte() {CByte(programs(p(0)).Count And 255), CByte(programs(p(0)).Count >> 8)})
            Case 5 ' readSample
                Dim n As Integer = p(1) + p(2) * 256
                If p(0) >= programs.Count OrElse n >= programs(p(0)).Count Then status = 1 : Exit Select
                Return programs(p(0))(n)
            Case 6 ' writeProgram
                If p(0) >= programs.Count Then status = 1 : Exit Select
                headers(p(0)) = slice(p, 1)
                programs(p(0)).Clear()
            Case 7 ' writeSample
                If p(0) >= programs.Count OrElse remaining() = 0 Then status = 1 : Exit Select
                programs(p(0)).Add(slice(p, 1))
            Case 8 ' deleteAll
                For i As Integer = 0 To programs.Count - 1
                    headers(i) = New Byte(HEADERLENGTH - 1) {}
                    programs(i).Clear()
                Next
                replaysUsed = 0
                replaying = False
                busyUntil = Date.Now.AddMilliseconds(800)
            Case 9 ' status
            Case 10 ' startReplay
                If type <> TESTBOX OrElse remaining() = 0 Then
                    status = 1
                Else
                    replaysUsed += 1
                    replaying = True
                End If
            Case 11 ' stopReplay
                replaying = False
            Case Else
                status = 1
        End Select
        If code >= 8 Then
            If code <> 9 Then save()
            Return state()
        End If
        If code = 3 Or code = 6 Or code = 7 Then save()
        Return New Byte() {}
    End Function

    Function state() As Byte()
        Dim s As Byte = If(Date.Now < busyUntil, CByte(2), If(replaying, CByte(1), CByte(0)))
        Return New Byte() {s, CByte(remaining() And 255), CByte(remaining() >> 8)}
    End Function

    Function remaining() As Integer
        remaining = capacity - replaysUsed
        For Each l As List(Of Byte()) In programs
            remaining -= l.Count
        Next
    End Function

    Function functionTypeOf(ByVal s As String) As Byte
        Select Case s
            Case "medical" : Return 1
            Case "enduser" : Return 2
            Case "testbox" : Return 3
            Case "medicalPatient" : Return 4
            Case "pollen" : Return 5
            Case Else : Return CByte(s)
        End Select
    End Function

    Sub save()
        If stateFile Is Nothing Then Return
        Using w As New BinaryWriter(File.Create(stateFile))
            w.Write(type) : w.Write(name) : w.Write(serial) : w.Write(fw)
            w.Write(capacity) : w.Write(replaysUsed) : w.Write(programs.Count)
            For i As Integer = 0 To programs.Count - 1
                w.Write(headers(i))
                w.Write(programs(i).Count)
                For Each s As Byte() In programs(i)
                    w.Write(s)
                Next
            Next
        End Using
    End Sub

    Sub load()
        Using r As New BinaryReader(File.OpenRead(stateFile))
            type = r.ReadByte() : name = r.ReadString() : serial = r.ReadString() : fw = r.ReadString()
            capacity = r.ReadInt32() : replaysUsed = r.ReadInt32()
            For i As Integer = 1 To r.ReadInt32()
                headers.Add(r.ReadBytes(HEADERLENGTH))
                Dim l As New List(Of Byte())
                For n As Integer = 1 To r.ReadInt32()
                    l.Add(r.ReadBytes(SAMPLELENGTH))
                Next
                programs.Add(l)
            Next
        End Using
    End Sub

    Function readAll(ByVal s As Stream, ByVal b() As Byte, ByVal offset As Integer, ByVal count As Integer) As Boolean
        Do While count > 0
            Dim n As Integer = s.Read(b, offset, count)
            If n = 0 Then Return False
            offset += n : count -= n
        Loop
        Return True
    End Function

    Function checksum(ByVal b() As Byte) As Byte
        Dim x As Byte = 0
        For i As Integer = 1 To b.Length - 2
            x = x Xor b(i)
        Next
        Return x
    End Function

    Function padded(ByVal s As String, ByVal length As Integer) As Byte()
        Return latin1.GetBytes((s & New String(Chr(0), length)).Substring(0, length))
    End Function

    Function slice(ByVal b() As Byte, ByVal from As Integer) As Byte()
        Dim r(b.Length - from - 1) As Byte
        Array.Copy(b, from, r, 0, r.Length)
        Return r
    End Function

    Function join(ByVal ParamArray parts()() As Byte) As Byte()
        Dim r As New List(Of Byte)
        For Each p As Byte() In parts
            r.AddRange(p)
        Next
        Return r.ToArray
    End Function
End Module
