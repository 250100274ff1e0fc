Imports Xunit
Imports zalmeno.QBox
Imports zalmeno.util

''' <summary>otherUtils' conversions and log's chain of loggers.</summary>
Public Class UtilTests
    <Fact>
    Public Sub Conversions()
        Assert.Equal("0AFF10", otherUtils.byteArrayToHexString(New Byte() {10, 255, 16}))
        Assert.Equal(New Byte() {10, 255, 16}, otherUtils.hexStringToByteArray("0AFF10"))
        ' An odd-length string keeps only whole pairs, so the trailing nibble is dropped.
        Assert.Equal(New Byte() {&HAB}, otherUtils.hexStringToByteArray("ABC"))
        ' The first bytes differ, so this holds only because the last two arguments keep index 0
        ' out of the comparison.
        Assert.True(otherUtils.byteArrayCompare(New Byte() {1, 2, 3}, New Byte() {9, 2, 3}, 1, 2))
        Assert.False(otherUtils.byteArrayCompare(New Byte() {1, 2}, New Byte() {1, 2, 3}))
        ' Two Nothing arrays count as unequal.
        Assert.False(otherUtils.byteArrayCompare(Nothing, Nothing))
        Assert.Equal("connected", otherUtils.enumToStringEx(QDeviceState.connected))
        ' &H31 is a combined flag value, written as its flag names joined by spaces.
        Assert.Equal("notconnected active reading", otherUtils.enumToStringEx(CType(&H31, QDeviceState)))
    End Sub

    <Fact>
    Public Sub LogReachesEveryLoggerInOrderOrOnlyTheOneGiven()
        Dim got As New List(Of String)
        ' The filter ignores other log output that reaches these shared loggers.
        log.addLogger(Sub(m) If m.Contains("zt-") Then got.Add("a:" & m))
        log.addLogger(Sub(m) If m.Contains("zt-") Then got.Add("b:" & m))
        log.writeLine("zt-1")
        Assert.Equal(2, got.Count)
        Assert.StartsWith("a:", got(0))
        ' writeLine adds vbNewLine to the message.
        Assert.EndsWith("zt-1" & vbNewLine, got(1))
        got.Clear()
        ' A logger passed here replaces the registered ones for this call.
        log.writeLine("zt-2", Sub(m) got.Add("only:" & m))
        Assert.Equal(1, got.Count)
        Assert.StartsWith("only:", got(0))
        log.writeLine("zt-3")
        ' The one-off entry plus both registered loggers make three.
        Assert.Equal(3, got.Count)
    End Sub
End Class
