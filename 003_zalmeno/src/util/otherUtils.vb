' Static helpers that compare byte arrays, convert between bytes and hex text, and name flag
' combinations of enum values.
Namespace util
Public NotInheritable Class otherUtils

    Public Shared Function byteArrayCompare(ByVal a() As Byte, ByVal b() As Byte) As Boolean
        ' Nothing on either side, including both, counts as unequal.
        If ((a Is Nothing) Or (b Is Nothing)) Then Return False

        If (a.Length <> b.Length) Then Return False

        Dim i As Integer
        For i = 0 To a.Length - 1
            If Not (a(i) = b(i)) Then Return False
        Next i

        Return True
    End Function

    Public Shared Function byteArrayCompare(ByVal a() As Byte, ByVal b() As Byte, _
                                            ByVal startIndex As Long, _
                                            ByVal length As Long) As Boolean
        ' Both arrays are copied from the same startIndex for length bytes; for example,
        ' startIndex 2 and length 3 compare elements 2 to 4 of each.
        Dim ba(length - 1) As Byte
        Dim bb(length - 1) As Byte

        Array.Copy(a, startIndex, ba, 0, length)
        Array.Copy(b, startIndex, bb, 0, length)

        Return byteArrayCompare(ba, bb)

    End Function

    Public Shared Function enumToStringEx(ByVal val As [Enum]) As String
        Dim ret As String = ""

        Dim etype As Type = val.GetType()

        ' Undefined values are split into the nonzero members whose bits are all set; for example,
        ' QDeviceState &H31 gives "notconnected active reading", while writing fails because &H31
        ' And &H50 is &H10.
        If ([Enum].IsDefined(etype, val) = True) Then Return val.ToString

        Dim arr As Array = [Enum].GetValues(etype)
        Dim i As Long
        For i = 0 To arr.LongLength - 1
            If (Not (CInt(arr(i)) = 0) And _
               ((Convert.ToInt32(val) And CInt(arr(i))) = CInt(arr(i)))) Then
                ret = ret & [Enum].GetName(etype, arr(i)) & " "
            End If
        Next i

        Return Trim(ret)
    End Function

    Public Shared Function byteArrayToHexString(ByVal ba() As Byte) As String
        Dim s As String
        Dim ret As String = ""
        Dim i As Long
        If Not (ba Is Nothing) Then
            For i = 0 To ba.Length - 1
                s = Hex(ba.GetValue(i))
                ' Hex omits leading zeros, so single digits are padded; for example, {&H0A, &H1B}
                ' gives "0A1B".
                If s.Length < 2 Then
                    s = "0" & s
                End If
                ret = ret & s
            Next i
        End If
        Return ret
    End Function


    Public Shared Function hexStringToByteArray(ByVal h As String) As Byte()
        Dim ret(-1) As Byte
        Dim l As Integer
        Dim st As String

        If h.Length > 0 Then
            ' Each pair of characters becomes one byte and an odd trailing character is dropped;
            ' for example, "0A1" yields one byte.
            ReDim ret(h.Length \ 2 - 1)
            For l = 0 To h.Length - 2 Step 2
                st = h.Substring(l, 2)
                ret(l / 2) = Val("&H" & st)
            Next
        End If

        Return ret
    End Function

End Class
End Namespace
