Imports Xunit
Imports zalmeno
Imports zalmeno.QBox

''' <summary>serialPortFinder and qboxconnector with and without the stand-in box.</summary>
Public Class PortTests
    ''' <summary>
    ''' Checks port discovery and box connection against a StandInBox on StandInBox.DefaultPort.
    ''' serialPortFinder reports each port through a callback that may run on other threads, hence
    ''' the ConcurrentBag and the wait. qboxconnector.connectAvailable returns a connected QBox30,
    ''' or Nothing when no box answers.
    ''' </summary>
    Private ReadOnly port As String = StandInBox.DefaultPort

    <Fact>
    Public Sub FinderReportsTheStandInPort()
        Using box As New StandInBox(port, "")
            Dim found As New Concurrent.ConcurrentBag(Of serialportInfo)
            Dim finder As New serialPortFinder
            finder.findPorts(Sub(info) found.Add(info))
            Assert.True(StandInBox.WaitFor(Function() found.Any(Function(i) i.portname = port And i.isAvailable), 5000))
        End Using
    End Sub

    <Fact>
    Public Sub ConnectorFindsTheStandInBox()
        Using box As New StandInBox(port, "--type enduser --serial 4711")
            Dim q As QBox30 = New qboxconnector().connectAvailable
            Assert.NotNull(q)
            Assert.Equal(port, q.portinfo.portname)
            Assert.Equal("4711", q.serialNumber)
            Assert.Equal(QBox30.QBoxFunctionType.enduser, q.functionType)
            ' The connection is closed before the box is disposed.
            q.close()
        End Using
    End Sub

    <Fact>
    Public Sub ConnectorFindsNoneWithoutABox()
        Assert.Null(New qboxconnector().connectAvailable)
    End Sub
End Class
