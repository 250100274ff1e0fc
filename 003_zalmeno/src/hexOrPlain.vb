''' <summary>
''' Two-valued byte enum, hex or plain; neither member is zero.
''' </summary>
Public Enum hexOrPlain As Byte
    hex = 1
    plain = 2
End Enum
