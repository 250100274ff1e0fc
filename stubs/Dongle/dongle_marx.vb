' Stand-in for the Marx hardware dongle (software protection): no dongle is ever found.
Namespace protection
Public Class dongle_marx
    Public Enum marxalgorithms
        MD5Fixed
    End Enum
    Public Enum marxkeytypes
        file5eeFingerprint
    End Enum

    Public Event LostProtection As EventHandler

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Looks for the first dongle. There is none here, whatever require and keepalive say.
    ''' </summary>
    Public Shared Function getFirstDongle(ByVal require As Boolean, ByVal keepalive As Boolean) As dongle_marx
        Return Nothing
    End Function

    Public Function readDongleData() As Boolean
        Return False
    End Function

    Public ReadOnly Property serial() As Integer
        Get
            Return 0
        End Get
    End Property

    Public Function encrypt(ByVal algorithm As marxalgorithms, ByVal keytype As marxkeytypes, ByVal key() As Byte, ByVal offset As Integer, ByVal data() As Byte) As Byte()
        Throw New InvalidOperationException("no dongle")
    End Function
End Class
End Namespace
