Imports System.Security.Cryptography
Imports System.Text
Imports zalmeno.util

''' <summary>
''' Holds a sample's modification time, two comments, a serial and a duration in seconds, and
''' converts them to and from one fixed-width byte layout: lastmod text, separator, comment1,
''' separator, comment2, separator, serial, then the duration as little-endian bytes. The widths and
''' separator are not stored in the bytes, so reader and writer must be given the same ones for the
''' fields to line up.
''' </summary>
Public Class sampleMetaData
    ''' <summary>
    ''' New() and fromByteArray store this as UTC; the lastmod setter stores whatever Date it is
    ''' given.
    ''' </summary>
    Protected _lastmod As Date
    Protected _comment1 As String
    Protected _comment2 As String
    Protected _serial As String
    ''' <summary>
    ''' Seconds; kept at zero or above because the duration setter clamps negative values to 0.
    ''' </summary>
    Protected _duration As Integer

    ''' <summary>
    ''' will be raised after every successful change of one of the properties
    ''' </summary>
    ''' <remarks>
    ''' while suppressChangedEvent is true, the event is not raised.
    ''' </remarks>
    Public Event Changed As System.EventHandler

    ''' <summary>
    ''' set to true to prevent Changed() to fire when modifying a metadata-object
    ''' </summary>
    ''' <remarks></remarks>
    Protected suppressChangedEvent As Boolean

    ''' <summary>
    ''' Every property setter calls this, so one Changed fires per assignment; fromByteArray raises
    ''' the suppress flag around its assignments, so filling from bytes raises no Changed at all,
    ''' not even one at the end.
    ''' </summary>
    Public Sub OnChanged()
        If Not suppressChangedEvent Then
            RaiseEvent Changed(Me, New EventArgs)
        End If
    End Sub

    Public Sub New()
        _lastmod = Now.ToUniversalTime
        _comment1 = ""
        _comment2 = ""
        _serial = ""
        _duration = 0 ' represents sample duration in seconds
    End Sub

    Public Sub New(ByVal lastmod As Date, ByVal comment1 As String, ByVal comment2 As String, ByVal serial As String)
        Me.New(lastmod, comment1, comment2, serial, 0)
    End Sub

    ''' <summary>
    ''' Assigns through the property setters, so a negative duration is stored as 0.
    ''' </summary>
    Public Sub New(ByVal lastmod As Date, ByVal comment1 As String, ByVal comment2 As String, ByVal serial As String, ByVal duration As Integer)
        Me.lastmod = lastmod
        Me.comment1 = comment1
        Me.comment2 = comment2
        Me.serial = serial
        Me.duration = duration
    End Sub

    ''' <summary>
    ''' Does not chain to New(), so a field whose parse is skipped or fails keeps its type default
    ''' (Nothing for the strings) instead of the empty string.
    ''' </summary>
    Public Sub New(ByVal ba As Byte(), ByVal lastmodFormat As String, ByVal comment1Length As Integer, ByVal comment2Length As Integer, ByVal serialLength As Integer, ByVal seperator As String, ByVal durationLength As Integer)
        fromByteArray(ba, lastmodFormat, comment1Length, comment2Length, serialLength, seperator, durationLength)
    End Sub

    ''' <summary>
    ''' Text form written by toByteArray; its length decides how many bytes lastmod takes in the
    ''' output.
    ''' </summary>
    Public ReadOnly Property lastmod(ByVal format As String) As String
        Get
            Return _lastmod.ToString(format)
        End Get
    End Property

    Public Property lastmod() As Date
        Get
            Return _lastmod
        End Get
        Set(ByVal value As Date)
            _lastmod = value
            OnChanged()
        End Set
    End Property

    ''' <summary>
    ''' Fixed-width form used by toByteArray: with length 5, "abc" gives "abc  " and "abcdefg" gives
    ''' "abcde". The serial overload below pads and cuts the same way.
    ''' </summary>
    Public ReadOnly Property comment1(ByVal length As Integer) As String
        Get
            If _comment1.Length > length Then
                Return _comment1.Substring(0, length)
            Else
                Return _comment1.PadRight(length)
            End If
        End Get
    End Property

    Public Property comment1() As String
        Get
            Return _comment1
        End Get
        Set(ByVal value As String)
            _comment1 = value
            OnChanged()
        End Set
    End Property

    Public ReadOnly Property comment2(ByVal length As Integer) As String
        Get
            If _comment2.Length > length Then
                Return _comment2.Substring(0, length)
            Else
                Return _comment2.PadRight(length)
            End If
        End Get
    End Property

    Public Property comment2() As String
        Get
            Return _comment2
        End Get
        Set(ByVal value As String)
            _comment2 = value
            OnChanged()
        End Set
    End Property

    Public ReadOnly Property serial(ByVal length As Integer) As String
        Get
            If _serial.Length > length Then
                Return _serial.Substring(0, length)
            Else
                Return _serial.PadRight(length)
            End If
        End Get
    End Property

    Public Property serial() As String
        Get
            Return _serial
        End Get
        Set(ByVal value As String)
            _serial = value
            OnChanged()
        End Set
    End Property

    Public Property duration() As Integer
        Get
            Return _duration
        End Get
        Set(ByVal value As Integer)
            ' For example, -5 is stored as 0, while 300 stays 300.
            If value >= 0 Then
                _duration = value
            Else
                _duration = 0
            End If
            OnChanged()
        End Set
    End Property

    ''' <summary>
    ''' to partly fill object from string in different formats
    ''' </summary>
    ''' <param name="from"></param>
    ''' <param name="lastmodFormat">date format of "lastmod" property; set to "" to ignore</param>
    ''' <param name="comment1Length">byte length of "comment1" property</param>
    ''' <param name="comment2Length">byte length of "comment2" property</param>
    ''' <param name="serialLength">byte length of "serial" property</param>
    ''' <param name="seperator">set to "" to ignore</param>
    ''' <param name="durationLength">set to 0 to disable duration in byte[]</param>
    ''' <returns>length in byte how many bytes where read</returns>
    ''' <remarks></remarks>
    Public Function fromByteArray(ByVal from As Byte(), ByVal lastmodFormat As String, _
    ByVal comment1Length As Integer, ByVal comment2Length As Integer, _
    ByVal serialLength As Integer, ByVal seperator As String, _
    ByVal durationLength As Integer) As Integer
        Dim ba As Byte()
        Dim ptr As Integer = 0
        Dim s As String
        Dim n As Integer

        ' Keeps each setter below from raising Changed while the fields are filled one after
        ' another.
        suppressChangedEvent = True

        Try
            'lastmod
            If lastmodFormat.Length > 0 Then
                ' The bytes read for lastmod equal the format string's character count, so the
                ' format must render to exactly that many characters, as "yyyyMMdd" gives 8
                ' digits.
                ReDim ba(lastmodFormat.Length - 1)
                Array.Copy(from, ptr, ba, 0, ba.Length)
                ptr = ptr + ba.Length
                s = System.Text.Encoding.Default.GetString(ba)
                ' AssumeUniversal reads the text as UTC, and ToUniversalTime keeps the stored
                ' value in UTC instead of local time.
                Me.lastmod = Date.ParseExact(s, lastmodFormat, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AssumeUniversal).ToUniversalTime
            End If
        Catch ex As Exception
            ' Each field has its own Try, so a failure is only logged and parsing goes on with the
            ' next field; if the copy throws, ptr is not moved past this field.
            util.log.writeLine(Threading.Thread.CurrentThread.Name + ": " + ex.Message)
        End Try
        ' The separator is skipped even when lastmod is ignored, matching toByteArray, which
        ' always writes three separators.
        ptr = ptr + seperator.Length

        Try
            'comment1, comment2
            ReDim ba(comment1Length + seperator.Length + comment2Length - 1)
            Array.Copy(from, ptr, ba, 0, ba.Length)
            ptr = ptr + ba.Length
            s = System.Text.Encoding.Default.GetString(ba)
            ' Character 160 is turned into a plain space; the comments keep their padding spaces,
            ' unlike the serial.
            Me.comment1 = s.Substring(0, comment1Length).Replace(Chr(160), Chr(32))
            Me.comment2 = s.Substring(comment1Length + seperator.Length, comment2Length).Replace(Chr(160), Chr(32))
        Catch ex As Exception
            util.log.writeLine(ex.Message)
        End Try
        ptr = ptr + seperator.Length

        Try
            'serial
            ReDim ba(serialLength - 1)
            Array.Copy(from, ptr, ba, 0, ba.Length)
            ptr = ptr + ba.Length
            s = System.Text.Encoding.Default.GetString(ba)
            ' Trimmed, so the padding that serial(length) adds on writing is removed on reading.
            Me.serial = s.Replace(Chr(160), Chr(32)).Trim
        Catch ex As Exception
            util.log.writeLine(Threading.Thread.CurrentThread.Name + ": " + ex.Message)
        End Try

        Try
            'duration
            If durationLength > 0 Then
                ' Little-endian: for two bytes 44 and 1 the loop adds 44*1 and then 1*256, giving
                ' 300. With four bytes and a high byte of 128 or more, CInt overflows, the catch
                ' logs it, and duration keeps the partial sum.
                Me.duration = 0
                For n = 0 To durationLength - 1
                    Me.duration = Me.duration + CInt(from(ptr + n) * 256 ^ n)
                Next n
                ptr += durationLength
            End If
        Catch ex As Exception
            util.log.writeLine(Threading.Thread.CurrentThread.Name + ": " + ex.Message)
        End Try

        suppressChangedEvent = False

        ' Offset just past the last field read; the subclass continues reading its fingerprint
        ' from here.
        Return ptr
    End Function

    ''' <summary>
    ''' to understand meta data in different sources
    ''' </summary>
    ''' <param name="lastmodFormat">date format of "lastmod" property; set to "" to ignore</param>
    ''' <param name="comment1Length">byte length of "comment1" property</param>
    ''' <param name="comment2Length">byte length of "comment2" property</param>
    ''' <param name="serialLength">byte length of "serial" property</param>
    ''' <param name="seperator">to seperate fields in ByteArray</param>
    ''' <param name="durationLength">set to 0 to disable duration in byte[]</param>
    ''' <returns></returns>
    Public Function toByteArray(ByVal lastmodFormat As String, _
    ByVal comment1Length As Integer, ByVal comment2Length As Integer, _
    ByVal serialLength As Integer, ByVal seperator As String, _
    ByVal durationLength As Integer) As Byte()
        Dim length As Integer
        Dim buf1 As Byte()
        Dim result As Byte()
        Dim ptr As Integer
        Dim n As Integer

        ' Limits durationLength to 0..4, the bytes an Integer has.
        If durationLength > 0 Then
            If durationLength > 4 Then
                durationLength = 4
            End If
        Else
            durationLength = 0
        End If

        ' Length is 0 here when lastmod is ignored. For "yyyyMMdd", widths 20, 20 and 10,
        ' separator "|" and duration 4, the total is 8+50+3+4 = 65 bytes.
        If lastmodFormat.Length > 0 Then length = Me.lastmod(lastmodFormat).Length
        length = length + (comment1Length + comment2Length + serialLength)
        length = length + (seperator.Length * 3)
        length = length + durationLength

        ReDim result(length - 1)
        ptr = 0

        If lastmodFormat.Length > 0 Then
            ' lastmod and the separators are encoded as ASCII, while the comments use
            ' Encoding.Default.
            buf1 = System.Text.Encoding.ASCII.GetBytes(Me.lastmod(lastmodFormat))
            Array.Copy(buf1, 0, result, ptr, buf1.Length)
            ptr = ptr + buf1.Length
        End If

        ' A separator is written after lastmod even when lastmod is left out, so the output then
        ' starts with a separator.
        buf1 = System.Text.Encoding.ASCII.GetBytes(seperator)
        Array.Copy(buf1, 0, result, ptr, buf1.Length)
        ptr = ptr + buf1.Length

        ' The array size assumes one byte per character, so the fixed width holds only when each
        ' character of the padded text encodes to a single byte.
        buf1 = System.Text.Encoding.Default.GetBytes(Me.comment1(comment1Length))
        Array.Copy(buf1, 0, result, ptr, buf1.Length)
        ptr = ptr + buf1.Length

        buf1 = System.Text.Encoding.ASCII.GetBytes(seperator)
        Array.Copy(buf1, 0, result, ptr, buf1.Length)
        ptr = ptr + buf1.Length

        buf1 = System.Text.Encoding.Default.GetBytes(Me.comment2(comment2Length))
        Array.Copy(buf1, 0, result, ptr, buf1.Length)
        ptr = ptr + buf1.Length

        buf1 = System.Text.Encoding.ASCII.GetBytes(seperator)
        Array.Copy(buf1, 0, result, ptr, buf1.Length)
        ptr = ptr + buf1.Length

        buf1 = System.Text.Encoding.ASCII.GetBytes(Me.serial(serialLength))
        Array.Copy(buf1, 0, result, ptr, buf1.Length)
        ptr = ptr + buf1.Length

        ' With durationLength 0 this creates an empty array, so nothing is copied.
        ReDim buf1(durationLength - 1)
        For n = 0 To durationLength - 1
            ' Least significant byte first: 300 becomes 44 then 1, and with four bytes 44, 1, 0,
            ' 0.
            buf1(n) = CByte((Me.duration >> (8 * n)) And &HFF)
        Next
        Array.Copy(buf1, 0, result, ptr, buf1.Length)
        ptr = ptr + buf1.Length

        Return result
    End Function
End Class

''' <summary>
''' sample meta-data with fingerprint-field,
''' e.g. only used in final sample file (5ec),
''' but not in temporary files (5eb) or possibly others 
''' sample-code-file (5?t), but sample with gain correction (5ge)
''' </summary>
''' <remarks></remarks>
Public Class signedSampleMetaData : Inherits sampleMetaData
    ''' <summary>
    ''' Empty unless set, so the plain form is 16 spaces.
    ''' </summary>
    Private _fingerprint As String = ""

    ''' <summary>
    ''' Copies the values of another metadata object; the two objects share no Changed subscribers.
    ''' </summary>
    Public Sub New(ByVal metaData As sampleMetaData, ByVal fingerprint As String)
        Me.New(metaData.lastmod, metaData.comment1, metaData.comment2, metaData.serial, metaData.duration, fingerprint)
    End Sub

    Public Sub New(ByVal lastmod As Date, ByVal comment1 As String, ByVal comment2 As String, ByVal serial As String, ByVal fingerprint As String)
        MyBase.New(lastmod, comment1, comment2, serial)
        _fingerprint = fingerprint
    End Sub

    ''' <summary>
    ''' The four-value base constructor sets duration 0, so it is assigned afterwards through the
    ''' setter, which clamps negatives.
    ''' </summary>
    Public Sub New(ByVal lastmod As Date, ByVal comment1 As String, ByVal comment2 As String, ByVal serial As String, ByVal duration As Integer, ByVal fingerprint As String)
        Me.New(lastmod, comment1, comment2, serial, fingerprint)
        Me.duration = duration
    End Sub

    ''' <summary>
    ''' Runs the parameterless base constructor first, so fields not filled from the bytes keep the
    ''' defaults from New().
    ''' </summary>
    Public Sub New(ByVal ba As Byte(), ByVal lastmodFormat As String, ByVal comment1Length As Integer, ByVal comment2Length As Integer, ByVal serialLength As Integer, ByVal seperator As String, ByVal durationLength As Integer, ByVal fingerprintFormat As hexOrPlain)
        fromByteArray(ba, lastmodFormat, comment1Length, comment2Length, serialLength, seperator, durationLength, fingerprintFormat)
    End Sub

    Public Property fingerprint() As String
        Get
            Return _fingerprint
        End Get
        Set(ByVal value As String)
            _fingerprint = value
            OnChanged()
        End Set
    End Property

    ''' <summary>
    ''' Fixed width expected by fromByteArray: hex is padded to 32 characters and plain to 16. A
    ''' longer fingerprint is not cut, so the output grows by its extra characters.
    ''' </summary>
    Public ReadOnly Property fingerprint(ByVal format As hexOrPlain) As String
        Get
            Dim result As String
            If format = hexOrPlain.hex Then
                result = otherUtils.byteArrayToHexString(System.Text.Encoding.ASCII.GetBytes(Me.fingerprint)).PadRight(32)
            Else
                result = Me.fingerprint.PadRight(16)
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Output layout is the base layout without duration, then the fingerprint text in ASCII, then
    ''' the duration bytes.
    ''' </summary>
    Public Overloads Function toByteArray(ByVal lastmodFormat As String, _
    ByVal comment1Length As Integer, ByVal comment2Length As Integer, _
    ByVal serialLength As Integer, ByVal seperator As String, _
    ByVal durationLength As Integer, ByVal fingerprintFormat As hexOrPlain) _
    As Byte()
        Dim ba1 As Byte()
        Dim fp As String
        Dim ba As Byte()

        ' Base output with durationLength 0, so the fingerprint can sit between the serial and the
        ' duration; the three separators are still written.
        ba1 = MyBase.toByteArray(lastmodFormat, comment1Length, comment2Length, serialLength, seperator, 0)
        fp = Me.fingerprint(fingerprintFormat)
        ' Sized with the durationLength as passed, while the base call below limits it to 4 bytes.
        ReDim ba(ba1.Length + fp.Length + durationLength - 1)
        Array.Copy(ba1, 0, ba, 0, ba1.Length)
        Array.Copy(System.Text.Encoding.ASCII.GetBytes(fp), 0, ba, ba1.Length, fp.Length)
        ' With an empty format, zero widths and an empty separator, the base returns only the
        ' duration bytes.
        ba1 = MyBase.toByteArray("", 0, 0, 0, "", durationLength)
        ' Placed at the very end of the array, right after the fingerprint when durationLength is
        ' 0 to 4.
        Array.Copy(ba1, 0, ba, ba.Length - ba1.Length, ba1.Length)

        Return ba
    End Function

    ''' <summary>
    ''' fill meta-data from byte[], format in ascii
    ''' </summary>
    ''' <param name="from"></param>
    ''' <param name="lastmodFormat"></param>
    ''' <param name="comment1Length"></param>
    ''' <param name="comment2Length"></param>
    ''' <param name="serialLength"></param>
    ''' <param name="seperator"></param>
    ''' <param name="durationLength"></param>
    ''' <param name="fingerprintFormat">format of the fingerprint in byte[], hex or plain</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function fromByteArray(ByVal from As Byte(), ByVal lastmodFormat As String, _
    ByVal comment1Length As Integer, ByVal comment2Length As Integer, _
    ByVal serialLength As Integer, ByVal seperator As String, _
    ByVal durationLength As Integer, ByVal fingerprintFormat As hexOrPlain) As Integer
        Dim ptr As Integer
        Dim ba As Byte()
        Dim n As Integer

        ' Reads up to and including the serial; duration is read here after the fingerprint, so
        ' the base is told 0.
        ptr = MyBase.fromByteArray(from, lastmodFormat, comment1Length, comment2Length, serialLength, seperator, 0)

        ' Plain takes 16 bytes as they stand; hex takes 32 characters that are turned back into
        ' bytes before decoding as ASCII.
        If fingerprintFormat = hexOrPlain.plain Then
            ReDim ba(15)
            Array.Copy(from, ptr, ba, 0, 16)
            ptr += 16
        Else
            ReDim ba(31)
            Array.Copy(from, ptr, ba, 0, 32)
            ba = otherUtils.hexStringToByteArray(System.Text.Encoding.ASCII.GetString(ba))
            ptr += 32
        End If
        ' Set through the field, so reading the fingerprint raises no Changed.
        _fingerprint = System.Text.Encoding.ASCII.GetString(ba)
        ' Set only after the fingerprint is read: a short array or bad hex there throws without
        ' leaving Changed suppressed.
        suppressChangedEvent = True

        Try
            If durationLength > 0 Then
                Me.duration = 0
                ' Runs from the highest byte down, but each byte is still multiplied by 256^n, so
                ' the sum matches the little-endian order that toByteArray writes.
                For n = durationLength - 1 To 0 Step -1
                    Me.duration = Me.duration + CInt(from(ptr + n) * 256 ^ n)
                Next
                ptr = ptr + durationLength
            End If
        Catch ex As Exception
            util.log.writeLine(Threading.Thread.CurrentThread.Name + ": " + ex.Message)
        End Try

        suppressChangedEvent = False

        ' Offset just past the duration, or past the fingerprint when durationLength is 0.
        Return ptr
    End Function
End Class
