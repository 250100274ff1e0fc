' Byte-valued device states; reading (&H30) and writing (&H50) each contain the active bit &H10.
Imports System.IO.Ports

Namespace QBox
Public Enum QDeviceState As Byte
    unknown = &H0
    notconnected = &H1
    connecting = &H2
    connected = &H4
    authenticated = &H8

    'Flags
    active = &H10
    reading = &H30
    writing = &H50

    deverror = &H81

End Enum
End Namespace
