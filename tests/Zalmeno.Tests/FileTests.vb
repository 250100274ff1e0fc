Imports System.IO
Imports System.Text
Imports Xunit
Imports zalmeno

''' <summary>Loading the sample files 5ee, 5eb and 5ec that the test writes.</summary>
Public Class FileTests
    ''' <summary>
    ''' Writes sample 5ee, 5eb and 5ec files into the temp directory from fixed-width ASCII fields
    ''' and QBox30Tests.pattern data, then loads them with each type's loadFromFile. write
    ''' concatenates byte arrays into one file, and ascii pads a field to its width. InBerlin moves
    ''' the process time zone so the tests can check that file times are read as UTC. Each format is
    ''' checked for a good load and for refusing a size that is one byte off: 9002 bytes for 5ee,
    ''' 8820 for 5eb, and for 5ec a 142-byte header plus 8962 bytes per sample. MetaDataTests also
    ''' uses InBerlin.
    ''' </summary>
    Private Shared Function ascii(ByVal s As String, ByVal length As Integer) As Byte()
        Return Encoding.ASCII.GetBytes(s.PadRight(length))
    End Function

    Private Shared Function write(ByVal name As String, ByVal ParamArray parts()() As Byte) As FileInfo
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath, name)
        Using fs As New FileStream(path, FileMode.Create)
            For Each p As Byte() In parts
                fs.Write(p, 0, p.Length)
            Next
        End Using
        Return New FileInfo(path)
    End Function

    ''' <summary>Runs body on a machine whose time zone is Europe/Berlin (UTC+1 in winter).</summary>
    Friend Shared Sub InBerlin(ByVal body As Action)
        Dim tz As String = Environment.GetEnvironmentVariable("TZ")
        Environment.SetEnvironmentVariable("TZ", "Europe/Berlin")
        ' Clearing the cache makes TimeZoneInfo.Local pick up the new TZ value. Without it the
        ' previous zone would still be used.
        TimeZoneInfo.ClearCachedData()
        Try
            body()
        Finally
            ' The old TZ value, even Nothing, is put back in Finally, so a failing body cannot
            ' leave other tests in Berlin time.
            Environment.SetEnvironmentVariable("TZ", tz)
            TimeZoneInfo.ClearCachedData()
        End Try
    End Sub

    <Fact>
    Public Sub File5eeLoadsAndRefusesAWrongSize()
        Dim data As Byte() = QBox30Tests.pattern(5)
        ' 25 + 16 + 50 + 50 + 25 + 16 = 182 header bytes plus 8820 data bytes = 9002, the 5ee
        ' size.
        Dim f As FileInfo = write("zt_card.5ee", ascii("5ee/1.0.0", 25), ascii("20240102T030405Z", 16), _
            ascii("Birke", 50), ascii("Pollen", 50), ascii("10002", 25), ascii("FINGERPRINT16chr", 16), data)
        Dim ee As file5ee = file5ee.loadFromFile(f)
        Assert.Equal("Birke", ee.sample.metaData.comment1.Trim)
        Assert.Equal("Pollen", ee.sample.metaData.comment2.Trim)
        Assert.Equal("10002", ee.sample.metaData.serial)
        Assert.Equal("FINGERPRINT16chr", CType(ee.sample.metaData, signedSampleMetaData).fingerprint)
        Assert.Equal(data, ee.sample.sampleData.toByteArray)
        ' the file's time is UTC on a machine in any zone, and the file is closed after loading
        InBerlin(Sub() Assert.Equal(New Date(2024, 1, 2, 3, 4, 5), file5ee.loadFromFile(f).sample.metaData.lastmod))
        ' Opening with FileShare.None fails while any other handle is open, so this line proves
        ' that loadFromFile released the file.
        File.Open(f.FullName, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Dispose()
        ' without a dongle nothing can be verified
        Assert.Null(file5ee.loadFromFile(f, True))
        ' 9001 bytes, one short of 9002.
        f = write("zt_short.5ee", New Byte(9000) {})
        Assert.Throws(Of IOException)(Function() file5ee.loadFromFile(f))
        f.Delete()
    End Sub

    <Fact>
    Public Sub File5ebLoadsAndRefusesAWrongSize()
        Dim data As Byte() = QBox30Tests.pattern(6)
        Dim f As FileInfo = write("zt_raw.5eb", data)
        Dim eb As file5eb = file5eb.loadFromFile(f)
        ' A 5eb file has no header, so comment1 is taken from the file name.
        Assert.Equal("zt_raw.5eb", eb.sample.metaData.comment1)
        Assert.Equal(data, eb.sample.sampleData.toByteArray)
        File.ReadAllBytes(f.FullName)
        ' 8820 + 1 = 8821 bytes, one over the raw sample size.
        f = write("zt_long.5eb", data, New Byte() {0})
        Assert.Throws(Of IOException)(Function() file5eb.loadFromFile(f))
        f.Delete()
    End Sub

    <Fact>
    Public Sub File5ecLoadsEverySampleAndRefusesAWrongSize()
        ' header: date, 2 comments and serial with "/" between, 16 hex digits of the fingerprint
        ' (the other 16 sit at the same place in the first sample), the flight duration in 1/10 s
        Dim head As Byte() = Encoding.ASCII.GetBytes("01.02.24 10:20/" & "Box".PadRight(50) & "/" & "Praxis".PadRight(50) & "/10002")
        ' Sixteen ASCII characters become 32 hex digits. The first 16 go into the file header and
        ' the last 16 go into the first sample.
        Dim fp As String = Util.otherUtils.byteArrayToHexString(Encoding.ASCII.GetBytes("ABCDEFGHIJKLMNOP"))
        Dim elements As New List(Of Byte())
        For n As Integer = 1 To 2
            ' Each element's text part is 14 + 1 + 50 + 1 + 50 + 6 = 122 bytes. Adding 16
            ' fingerprint bytes, 2 zero bytes and 2 duration bytes makes 142, and with the pattern
            ' data an element is 8962 bytes.
            Dim el As New List(Of Byte)(Encoding.ASCII.GetBytes("03.04.24 11:22/" & ("Sample" & n).PadRight(50) & "/" & "".PadRight(50) & "/10002"))
            el.AddRange(Encoding.ASCII.GetBytes(If(n = 1, fp.Substring(16), "".PadRight(16))))
            el.AddRange(New Byte(1) {})
            el.AddRange(New Byte() {CByte(n * 60), 0})
            el.AddRange(QBox30Tests.pattern(n))
            elements.Add(el.ToArray)
        Next
        ' The header is 122 text bytes, 16 fingerprint bytes and 4 duration bytes, 142 in all. The
        ' value 100 in tenths of a second is read back as a duration of 10.
        Dim f As FileInfo = write("zt_prog.5ec", head, ascii(fp.Substring(0, 16), 16), New Byte() {0, 0, 100, 0}, elements(0), elements(1))
        Dim ec As file5ec = file5ec.loadFromFile(f)
        Assert.Equal("Box", ec.metaData.comment1.Trim)
        Assert.Equal("ABCDEFGHIJKLMNOP", ec.metaData.fingerprint)
        Assert.Equal(10, ec.metaData.duration)
        Assert.Equal(2, ec.samples.Length)
        Assert.Equal("Sample2", ec.samples(1).metaData.comment1.Trim)
        ' The second element's duration byte is 2 * 60 = 120.
        Assert.Equal(120, ec.samples(1).metaData.duration)
        Assert.Equal(QBox30Tests.pattern(2), ec.samples(1).sampleData.toByteArray)
        ' 122 + 8983 = 9105 bytes, which is 142 + 8962 + 1, so the file does not end on an element
        ' boundary.
        f = write("zt_cut.5ec", head, New Byte(142 - head.Length + 8962) {})
        Assert.Throws(Of IOException)(Function() file5ec.loadFromFile(f))
        f.Delete()
        ' The earlier tests write these three files and leave them in place, so they are removed
        ' here.
        File.Delete(Path.Combine(Path.GetTempPath, "zt_prog.5ec"))
        File.Delete(Path.Combine(Path.GetTempPath, "zt_card.5ee"))
        File.Delete(Path.Combine(Path.GetTempPath, "zt_raw.5eb"))
    End Sub
End Class
