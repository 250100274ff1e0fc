Option Strict On
Imports System.IO
Imports System.Security.Cryptography
Imports zalmeno.util.otherUtils
Imports zalmeno.protection
Imports zalmeno.util

Public Class file5ee
    Const formatversion As String = "5ee/1.0.0"
    Const filelength As Integer = 9002
    Private _sample As sample

    Public Shared Function loadFromStream(ByVal s As Stream, ByVal validate As Boolean) As file5ee
        Dim f As file5ee = loadFromStream(s)

        If validate Then
            If Not f.verify Then f = Nothing
        End If

        Return f
    End Function

    Shared Function loadFromStream(ByVal s As Stream) As file5ee
        Dim buffer As Byte()
        Dim stringbuf As String
        Dim data As Byte() = New Byte() {}
        Dim comment1 As String = ""
        Dim comment2 As String = ""
        Dim serial As String = ""
        Dim fingerprint As String = ""
        Dim lastmod As Date
        Dim meta As sampleMetaData
        Dim f As file5ee

        If s.CanRead Then
            Try
                'format/version-indicator (25 characters)
                buffer = New Byte(24) {}
                s.Read(buffer, 0, 25)
                If System.Text.Encoding.Default.GetString(buffer).Trim <> formatversion.Trim Then
                    Throw New IOException("format or version wrong")
                End If
            Catch ex As IOException
                log.writeLine(Threading.Thread.CurrentThread.Name + ": " + ex.Message)
                Throw ex
            Catch ex As Exception
                log.writeLine(Threading.Thread.CurrentThread.Name + ": " + ex.Message)
            End Try

            Try
                'Date and Time of last change (16 characters)
                buffer = New Byte(15) {}
                s.Read(buffer, 0, 16)
                stringbuf = System.Text.Encoding.Default.GetString(buffer)
                lastmod = Date.ParseExact(stringbuf, "yyyyMMddTHHmmssZ", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AssumeUniversal).ToUniversalTime
            Catch ex As Exception
                log.writeLine(Threading.Thread.CurrentThread.Name + ": " + ex.Message)
            End Try

            Try
                'comments (2x 50 characters=100 characters)
                buffer = New Byte(99) {}
                s.Read(buffer, 0, 100)
                stringbuf = System.Text.Encoding.Default.GetString(buffer)
                comment1 = stringbuf.Substring(0, 50).Replace(Chr(160), Chr(32))
                comment2 = stringbuf.Substring(50, 50).Replace(Chr(160), Chr(32))
            Catch ex As Exception
                log.writeLine(Threading.Thread.CurrentThread.Name + ": " + ex.Message)
            End Try

            Try
                'serial-number-from-producer (25 characters)
                buffer = New Byte(24) {}
                s.Read(buffer, 0, 25)
                stringbuf = System.Text.Encoding.Default.GetString(buffer)
                serial = stringbuf.Trim
            Catch ex As Exception
                log.writeLine(Threading.Thread.CurrentThread.Name + ": " + ex.Message)
            End Try

            Try
                'fingerprint (16 characters)
                buffer = New Byte(15) {}
                s.Read(buffer, 0, 16)
                fingerprint = System.Text.Encoding.Default.GetString(buffer)
            Catch ex As Exception
                log.writeLine(Threading.Thread.CurrentThread.Name + ": " + ex.Message)
            End Try

            Try
                'the sampledata itself (8820 byte)
                data = New Byte(8819) {}
                s.Read(data, 0, 8820)
            Catch ex As Exception
                log.writeLine(Threading.Thread.CurrentThread.Name + ": " + ex.Message)
            End Try

            meta = New signedSampleMetaData(lastmod, comment1, comment2, serial, fingerprint)
            f = New file5ee(meta, data)


            Return f
        Else
            Return Nothing
        End If
    End Function

    Public Shared Function loadFromFile(ByVal f As FileInfo) As file5ee
        Return loadFromFile(f, False)
    End Function

    Public Shared Function loadFromFile(ByVal f As FileInfo, ByVal validate As Boolean) As file5ee
        Dim s As Stream
        Dim file As file5ee

        If f.Exists Then
            If f.Length = filelength Then
                s = f.Open(FileMode.Open, FileAccess.Read, FileShare.Read)
                Using s
                    file = loadFromStream(s, validate)
                End Using
            Else
                Throw New IOException("wrong file size")
            End If
            Return file
        Else
            Return Nothing
        End If
    End Function

    Protected Sub New(ByVal lastmod As Date, ByVal comment1 As String, ByVal comment2 As String, ByVal serial As String, ByVal data As Byte())
        Me._sample = New sample(New sampleMetaData(lastmod, comment1, comment2, serial), data)
        Me._sample.metaData = New signedSampleMetaData(Me._sample.metaData, "")
        generateFingerprint()
    End Sub

    Protected Sub New(ByVal meta As sampleMetaData, ByVal data As Byte())
        Me._sample = New sample(meta, data)
    End Sub

    Protected Sub New(ByVal sample As sample)
        _sample = sample
        If Not sample.metaData.GetType Is GetType(signedSampleMetaData) Then
            _sample.metaData = New signedSampleMetaData(_sample.metaData, "")
            generateFingerprint()
        End If
    End Sub

    Protected Function toByteArray() As Byte()
        Dim bytecontent As Byte() = New Byte(filelength - 1) {}
        Array.Copy(System.Text.Encoding.Default.GetBytes(formatversion.PadRight(25)), 0, bytecontent, 0, 25)
        Array.Copy(System.Text.Encoding.Default.GetBytes(_sample.metaData.lastmod.ToUniversalTime.ToString("yyyyMMddTHHmmssZ")), 0, bytecontent, 25, 16)
        Array.Copy(System.Text.Encoding.Default.GetBytes(_sample.metaData.comment1.PadRight(50) + _sample.metaData.comment2.PadRight(50)), 0, bytecontent, 41, 100)
        Array.Copy(System.Text.Encoding.Default.GetBytes(_sample.metaData.serial.PadRight(25)), 0, bytecontent, 141, 25)
        Array.Copy(_sample.sampleData.toByteArray, 0, bytecontent, 182, 8820)

        Array.Copy(System.Text.Encoding.ASCII.GetBytes(DirectCast(_sample.metaData, signedSampleMetaData).fingerprint), 0, bytecontent, 166, 16)

        Return bytecontent
    End Function

    ''' <summary>
    ''' current sample from file, can be replaced to create new file from scrap
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property sample() As sample
        Get
            Return _sample
        End Get
        Set(ByVal value As sample)
            _sample = value

            _sample.metaData = New signedSampleMetaData(_sample.metaData, "")
            generateFingerprint()
        End Set
    End Property

    ''' <summary>
    ''' verify that what's in meta is really produced from the sample data, e.g. not tampered with
    ''' </summary>
    ''' <returns>false if verification failed</returns>
    ''' <remarks>be sure to regenerate fingerprint after making changes to _sample</remarks>
    Protected Function verify() As Boolean
        Dim dup As file5ee
        Dim sm As signedSampleMetaData
        Dim storedFingerprint, computedFingerprint As String
        Dim blankFingerprint As String = New String(" "c, 16)

        If Me.sample Is Nothing Then
            Throw New InvalidOperationException("Missing sample data. Nothing can be verified.")
        End If

        sm = DirectCast(Me.sample.metaData, signedSampleMetaData)
        storedFingerprint = sm.fingerprint
        dup = New file5ee(New sample(New signedSampleMetaData(sm, blankFingerprint), Me.sample.sampleData.toByteArray))
        dup.generateFingerprint()
        computedFingerprint = DirectCast(dup.sample.metaData, signedSampleMetaData).fingerprint

        ' no fingerprint could be generated (e.g. no pianodisk present), so nothing is verified
        If computedFingerprint Is Nothing OrElse computedFingerprint = blankFingerprint Then
            Return False
        End If

        If computedFingerprint = storedFingerprint Then
            Return True
        Else
            Return False
        End If
    End Function

    ' file fingerprints (16 character) are created from all bytes in the file with fingerprint field beeing empty, then md5 hashtable is utilized by another digest algorythm on pianodisk to create the real binding fingerprint
    Protected Sub generateFingerprint()
        Dim content, dongledigest, fingerprint As Byte()
        Dim d As dongle_marx
        Dim md5gen As MD5 = MD5.Create

        ' check for pianodisk
        d = dongle_marx.getFirstDongle(False, False)
        If Not d Is Nothing Then
            DirectCast(_sample.metaData, signedSampleMetaData).fingerprint = New String(" "c, 16)

            content = Me.toByteArray
            fingerprint = md5gen.ComputeHash(content)
            dongledigest = System.Text.Encoding.ASCII.GetBytes("FINGERPRINT_SALT")
            fingerprint = d.encrypt(dongle_marx.marxalgorithms.MD5Fixed, dongle_marx.marxkeytypes.file5eeFingerprint, md5gen.ComputeHash(dongledigest), 0, fingerprint)
            DirectCast(_sample.metaData, signedSampleMetaData).fingerprint = System.Text.Encoding.ASCII.GetString(fingerprint).PadRight(16)
        End If
    End Sub
End Class

Public Class file5eb
    Const filelength As Integer = 8820
    Private _sample As sample

    Public Shared Function loadFromStream(ByVal s As Stream) As file5eb
        If s.CanRead Then
            Try
                Dim data(filelength - 1) As Byte
                s.Read(data, 0, filelength)
                Return New file5eb(data)
            Catch ex As IOException
                log.writeLine(Threading.Thread.CurrentThread.Name + ": " + ex.Message)
                Throw ex
            Catch ex As Exception
                log.writeLine(Threading.Thread.CurrentThread.Name + ": " + ex.Message)
            End Try
        End If
        Return Nothing
    End Function

    Public Shared Function loadFromFile(ByVal f As FileInfo) As file5eb
        If f.Exists Then
            If f.Length = filelength Then
                Dim file As file5eb
                Using s As Stream = f.Open(FileMode.Open, FileAccess.Read)
                    file = loadFromStream(s)
                End Using
                file.sample.metaData = New sampleMetaData(f.LastWriteTimeUtc, f.Name, "", "")
                Return file
            Else
                Throw New IOException("wrong file size")
            End If
        Else
            Return Nothing
        End If
    End Function

    Public Sub New(ByVal data As Byte())
        Me._sample = New sample(New sampleMetaData, data)
    End Sub


    Private Function toByteArray() As Byte()
        Return _sample.sampleData.toByteArray
    End Function

    Public Property sample() As sample
        Get
            Return _sample
        End Get
        Set(ByVal value As sample)
            _sample = value
        End Set
    End Property
End Class

''' <summary>
''' handles the dreadful 5ec
''' 
''' zwei Bytes pro Flugphase
''' Start: 4 Byte Timestamp im auf dem Dekoder ausgewählten Format
''' 10 Bytes Sensormodus
''' 48 bzw. 16 Bytes AD9-Puffer
''' 2 Byte CRC
''' 
''' Der AD9-Puffer wird im Wechsel beschrieben, einer für die positiven - der andere für die negativen Impulse. Erkennbar ist es am positiven / negativen Vorzeichen der letzten Strecke. Die Strecke wird aus der Flugzeit gerechnet. Eine abgesoffene Flugphase ist daran zu erkennen, daß die Flugzeit kürzer als der Sensorabstand wird. Derartig gemessene Flugphasen haben den Wert -1.
''' 4 Byte Timestamp
''' Ende der Flugphasen: | FF | FF | FF | FF |
''' Es wird geschrieben was geht. Byteorder des compiled code.
''' </summary>
''' <remarks>
''' nicht implementiert!
''' </remarks>
Public Class file5ec
    Private Const headersize As Integer = 142
    Private Const elementsize As Integer = 8962
    Private _filemeta As signedSampleMetaData
    Private _samples As sample()

    ''' <summary>
    ''' calls loadFromStream() and optionally verifies
    ''' </summary>
    ''' <param name="s"></param>
    ''' <param name="validate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function loadFromStream(ByVal s As Stream, ByVal validate As Boolean) As file5ec
        Dim f As file5ec = loadFromStream(s)

        If validate Then
            If Not f.verify Then f = Nothing
        End If

        Return f
    End Function

    ''' <summary>
    ''' loads and parses data from Stream.
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Does _not_ verify that file data matches given meta data that goes with it.
    ''' If the streams pointer is not at the beginning of the header data,
    ''' this leads to unpredictable results.
    ''' </remarks>
    Shared Function loadFromStream(ByVal s As Stream) As file5ec
        Dim filebuffer(), mbuf() As Byte
        Dim f As file5ec
        Dim m As sampleMetaData
        Dim mhex() As Byte
        Dim fp As String
        Dim samples As sample()
        Dim n As Integer
        Dim buf As Byte()
        Dim sh As sampleMetaData

        'read file-header and first sample to array-buffer
        If s.CanRead Then
            ReDim filebuffer(9103)
        Else
            Return Nothing
        End If
        If s.Read(filebuffer, 0, filebuffer.Length) < filebuffer.Length Then Throw New IO.EndOfStreamException("file5ec.loadFromStream unexpectedly reached end of stream on reading header data")

        'meta-header
        m = New sampleMetaData(filebuffer, "dd.MM.yy HH:mm", 50, 50, 5, "/", 0)

        'fingerprint
        ReDim mhex(31)
        Array.Copy(filebuffer, 122, mhex, 0, 16)
        Array.Copy(filebuffer, 264, mhex, 16, 16)
        fp = System.Text.Encoding.ASCII.GetString(otherUtils.hexStringToByteArray(System.Text.Encoding.ASCII.GetString(mhex)))
        mhex = Nothing

        'Duration of Flight
        mhex = New Byte() {filebuffer(140), filebuffer(141)}
        m.duration = CInt((mhex(1) * 256 + mhex(0)) / 10)

        'split file content to samples
        ReDim buf(elementsize - 1)
        Array.Copy(filebuffer, headersize, buf, 0, elementsize)
        Dim bytesRead As Integer
        Do
            ReDim mhex(elementsize - 1)
            bytesRead = s.Read(mhex, mhex.Length - elementsize, elementsize)
            If bytesRead > 0 And bytesRead < elementsize Then Throw New IO.EndOfStreamException("file5ec.loadFromStream unexpectedly reached end of stream on reading sample data")
            If bytesRead = elementsize Then
                mbuf = buf
                ReDim buf(mbuf.Length + mhex.Length - 1)
                Array.Copy(mbuf, buf, mbuf.Length)
                Array.Copy(mhex, 0, buf, mbuf.Length, mhex.Length)
            End If
        Loop While bytesRead > 0

        ReDim samples(buf.Length \ elementsize - 1)
        For n = 0 To samples.Length - 1
            'do the samples
            ReDim mbuf(140)
            Array.Copy(buf, n * elementsize, mbuf, 0, 140)
            sh = New signedSampleMetaData(New sampleMetaData(mbuf, "dd.MM.yy HH:mm", 50, 50, 5, "/", 0), "")
            ReDim mbuf(1)
            Array.Copy(buf, n * elementsize + 140, mbuf, 0, 2)
            Dim d As New sampleMetaData(mbuf, "", 0, 0, 0, "", 2)
            sh.duration = d.duration
            d = Nothing

            ReDim mbuf(8819)
            Array.Copy(buf, n * elementsize + headersize, mbuf, 0, 8820)

            samples(n) = New sample(sh, mbuf)
        Next n
        s.Close()

        m = New signedSampleMetaData(m, fp)
        f = New file5ec(DirectCast(m, signedSampleMetaData), samples)

        Return f
    End Function

    ''' <summary>
    ''' opens and reads data from File without verifying content
    ''' </summary>
    ''' <param name="f"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function loadFromFile(ByVal f As FileInfo) As file5ec
        Return loadFromFile(f, False)
    End Function

    ''' <summary>
    ''' opens and reads data from File and optionally verifies content
    ''' </summary>
    ''' <param name="f"></param>
    ''' <param name="validate">if true, verifies data</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function loadFromFile(ByVal f As FileInfo, ByVal validate As Boolean) As file5ec
        Dim s As Stream
        Dim file As file5ec

        If f.Exists Then
            If f.Length >= 9104 And ((f.Length - headersize) Mod elementsize) = 0 Then
                s = f.Open(FileMode.Open, FileAccess.Read)
                file = loadFromStream(s, validate)
            Else
                Throw New IO.IOException("wrong file size")
            End If

            Return file
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' create a file5ec which contains meta and samples
    ''' samples are list of sample, each sample containing acceleration data containing array of bytes
    ''' each sample vice versa also want's to have an sampleMetaData, e.g. a duration
    ''' </summary>
    ''' <param name="meta"></param>
    ''' <param name="data"></param>
    ''' <remarks></remarks>
    Protected Sub New(ByVal meta As signedSampleMetaData, ByVal data As sample())
        Me._filemeta = meta
        Me._samples = data
    End Sub

    ''' <summary>
    ''' verify that what's in meta is really produced from the sample data, e.g. not tampered with
    ''' </summary>
    ''' <returns>false if verification failed</returns>
    ''' <remarks></remarks>
    Protected Function verify() As Boolean
        Dim sm As signedSampleMetaData
        Dim vf As file5ec

        If _filemeta Is Nothing Or _samples Is Nothing Then
            Throw New InvalidOperationException("Missing meta data or sample data. Nothing can be verified.")
        End If

        sm = New signedSampleMetaData(_filemeta, "")
        sm.fingerprint = New String(" "c, 16)
        vf = New file5ec(sm, _samples)
        vf.generateFingerprint()

        'try again with doped serial number
        If vf.metaData.fingerprint <> metaData.fingerprint Then
            vf.metaData.serial = "1000" & "1"
            vf.generateFingerprint()

            If vf.metaData.fingerprint <> metaData.fingerprint Then
                vf.metaData.serial = "1000" & "2"
                vf.generateFingerprint()
                If vf.metaData.fingerprint <> metaData.fingerprint Then
                    Return False
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' get file metadata
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property metaData() As signedSampleMetaData
        Get
            Return _filemeta
        End Get
        Set(ByVal value As signedSampleMetaData)
            _filemeta = value
        End Set
    End Property

    ''' <summary>
    ''' gets or passes array of samples
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property samples() As sample()
        Get
            Return _samples
        End Get
        Set(ByVal value As sample())
            _samples = value
        End Set
    End Property

    Protected Sub generateFingerprint()
        Dim content As Byte()

        content = Me.toByteArray
    End Sub

    ''' <summary>
    ''' makes this whole mess bytearray,
    ''' maybe better would be its own binary-format-class
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function toByteArray() As Byte()
        Dim bytecontent As Byte()
        Dim buf As Byte()

        ReDim bytecontent(headersize + _samples.Length * elementsize - 1)
        buf = Me.metaData.toByteArray("dd.MM.yy HH:mm", 50, 50, 5, "/", 0)
        Array.Copy(buf, bytecontent, buf.Length)

        Throw New Exception("nicht implementiert!!")
    End Function
End Class
