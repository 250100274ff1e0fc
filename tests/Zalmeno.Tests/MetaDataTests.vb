Imports Xunit
Imports zalmeno

''' <summary>Sample metadata to bytes and back.</summary>
Public Class MetaDataTests
    ''' <summary>
    ''' Round-trips sample metadata through toByteArray and the matching byte constructors, and
    ''' checks that a sample reports metadata changes. The byte layout is set by the arguments: a
    ''' date format, the widths of the two comments and the serial, a separator, the byte count for
    ''' the duration and, for signed metadata, hex or plain fingerprint encoding.
    ''' </summary>
    <Fact>
    Public Sub SampleMetaDataRoundTrip()
        Dim m As New sampleMetaData(New Date(2024, 5, 6, 7, 8, 0, DateTimeKind.Utc), "Birke", "Erle", "10002", 3600)
        Dim b As Byte() = m.toByteArray("dd.MM.yy HH:mm", 50, 50, 5, "/", 2)
        ' 14 date characters, 50 + 50 + 5 for the fields, 3 separators and 2 duration bytes: 124
        ' bytes.
        Assert.Equal(14 + 50 + 50 + 5 + 3 + 2, b.Length)
        Dim back As sampleMetaData = Nothing
        ' the bytes hold UTC, read back as UTC on a machine in any zone
        FileTests.InBerlin(Sub() back = New sampleMetaData(b, "dd.MM.yy HH:mm", 50, 50, 5, "/", 2))
        Assert.Equal(m.lastmod, back.lastmod)
        Assert.Equal("Birke", back.comment1.TrimEnd)
        Assert.Equal("Erle", back.comment2.TrimEnd)
        Assert.Equal("10002", back.serial)
        Assert.Equal(3600, back.duration)
    End Sub

    <Fact>
    Public Sub SampleTellsChangesOfTheMetadataItHolds()
        Dim first As New sampleMetaData, second As New sampleMetaData, changes As Integer
        Dim s As New sample(first, New Byte(8819) {})
        AddHandler s.MetaDataChanged, Sub() changes += 1
        first.comment1 = "Birke"
        Assert.Equal(1, changes)
        s.metaData = second
        second.comment1 = "Erle"
        first.comment1 = "Hasel"
        ' The total of 3 covers the swap to second and the two later edits together. The test
        ' checks only the sum.
        Assert.Equal(3, changes)
    End Sub

    <Fact>
    Public Sub SignedSampleMetaDataRoundTripWithHexFingerprint()
        Dim m As New signedSampleMetaData(Date.UtcNow, "Birke", "", "10002", 90, "ABCDEFGHIJKLMNOP")
        Dim b As Byte() = m.toByteArray("", 50, 50, 5, "", 2, hexOrPlain.hex)
        ' An empty format and separator add no bytes, so 50 + 50 + 5 = 105, plus 32 hex digits for
        ' the 16-character fingerprint and 2 duration bytes.
        Assert.Equal(105 + 32 + 2, b.Length)
        Dim back As New signedSampleMetaData(b, "", 50, 50, 5, "", 2, hexOrPlain.hex)
        Assert.Equal("ABCDEFGHIJKLMNOP", back.fingerprint)
        Assert.Equal("Birke", back.comment1.TrimEnd)
        Assert.Equal(90, back.duration)
    End Sub
End Class
