' Stand-in for the Happy portal server: answers HappyPortalService's SOAP operations from the files in data\.
Imports System.IO
Imports System.Net
Imports System.Text

Module PortalStub
    ' The client sends and reads the body elements and list items (Reference.vb's classes) in A,
    ' and the fields of quinthappyservice.vb's classes in B.
    ReadOnly A As XNamespace = "http://soap.example/PortalSOAP/1.0#"
    ReadOnly B As XNamespace = "http://www.quinthappy.at/quinthappySOAP/1.0#"
    ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    ReadOnly Xsi As XNamespace = "http://www.w3.org/2001/XMLSchema-instance"
    Private dataPath As String

    ''' <summary>
    ''' PortalStub.exe port: serves http://127.0.0.1:port/ (any path) until it is killed.
    ''' </summary>
    Sub Main(ByVal args As String())
        dataPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & CInt(args(0)) & "/")
        listener.Start()
        Console.WriteLine("PortalStub listening on 127.0.0.1:" & args(0))
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Dim status As Integer = 200
            Dim body As XElement
            Try
                Dim request As XElement = XDocument.Load(ctx.Request.InputStream).Root.Element(Soap + "Body").Elements().First()
                body = Answer(request)
            Catch ex As Exception
                status = 500
                body = New XElement(Soap + "Fault", New XElement("faultcode", "soap:Server"), New XElement("faultstring", ex.Message))
            End Try
            Dim envelope As New XElement(Soap + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", Soap), New XAttribute(XNamespace.Xmlns + "xsi", Xsi), New XElement(Soap + "Body", body))
            Dim bytes As Byte() = Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?>" & envelope.ToString(SaveOptions.DisableFormatting))
            ctx.Response.StatusCode = status
            ctx.Response.ContentType = "text/xml; charset=utf-8"
            ctx.Response.ContentLength64 = bytes.Length
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ctx.Response.Close()
        Loop
    End Sub

    Private Function Answer(ByVal request As XElement) As XElement
        Dim fieldNs As XNamespace = If(request.Name = A + "EchoRequest", A, B)
        Dim field = Function(name As String) CStr(request.Element(fieldNs + name))
        Select Case request.Name.LocalName
            Case "EchoRequest"
                Return New XElement(A + "EchoResponse", New XElement(B + "Message", field("Message")))
            Case "GetLanguageRequest"
                Return New XElement(A + "GetLanguageResponse", From l In Table("languages") Select Item(A + "Language", "LangCode LangName", l))
            Case "GetCategoriesRequest"
                ' SortBy 0: by name; otherwise the portal's own order (Index).
                Dim cats = Table("categories")
                cats = If(field("SortBy") = "0", cats.OrderBy(Function(c) c(2)), cats.OrderBy(Function(c) CInt(c(4))))
                Return New XElement(A + "GetCategoriesResponse", From c In cats Select Item(A + "Category", "Catnr Type Name SortBy Index", c))
            Case "GetTherapiesRequest"
                ' The therapies listed in the category, each carrying the requested Catnr; Filter is part of the name.
                Dim catnr As String = field("Catnr"), filter As String = If(field("Filter"), "")
                Dim list = Table("therapies").Where(Function(t) t(1).Split(","c).Contains(catnr) AndAlso t(2).IndexOf(filter, StringComparison.OrdinalIgnoreCase) >= 0)
                If field("SortBy") = "0" Then list = list.OrderBy(Function(t) t(2))
                Return New XElement(A + "GetTherapiesResponse", From t In list Select Item(A + "Therapy", "Thpnr Catnr Name Link Lizenz Type Version LaunchDate RevisionDate ContentLen HitCounter", {t(0), catnr}.Concat(t.Skip(2)).ToArray()))
            Case "ValidateLoginRequest"
                ' A sign-in and subscription check: it always refuses. LoginStatus 1: user not valid
                ' (0 would be a valid login); SubscriptionStatus 2: no subscription found.
                Return New XElement(A + "ValidateLoginResponse", New XElement(B + "LoginStatus", "1"), New XElement(B + "SubscriptionStatus", "2"),
                                    New XElement(B + "SubscriptionValidTo", New XAttribute(Xsi + "nil", "true")), New XElement(B + "SubscriptionDaysLeft", "0"))
            Case "GetTherapyRequest"
                ' The program file; withheld (ContentLen 0) when it needs a licence, as no login is valid, or the box is locked.
                Dim t As String() = Table("therapies").First(Function(r) r(0) = field("Thpnr"))
                Dim response As New XElement(A + "GetTherapyResponse", New XElement(B + "Thpnr", t(0)), New XElement(B + "Name", t(2)), New XElement(B + "Type", t(5)))
                If t(4) = "0" AndAlso BoxStatus(field("QSerial")) = "0" Then
                    Dim content As Byte() = ProgramFile(t)
                    response.Add(New XElement(B + "ContentLen", content.Length), New XElement(B + "Content", Convert.ToBase64String(content)))
                Else
                    response.Add(New XElement(B + "ContentLen", "0"))
                End If
                Return response
            Case "QueryQBoxStatusRequest"
                Return New XElement(A + "QueryQBoxStatusResponse", New XElement(B + "Status", BoxStatus(field("QSerial"))))
        End Select
        Throw New NotSupportedException("unknown operation " & request.Name.ToString())
    End Function

    ''' <summary>
    ''' Device state by box serial: 0 free, 1 locked; a serial not in devices.txt is free.
    ''' </summary>
    Private Function BoxStatus(ByVal serial As String) As String
        Dim row As String() = Table("devices").FirstOrDefault(Function(d) d(0) = serial)
        Return If(row Is Nothing, "0", row(1))
    End Function

    ''' <summary>
    ''' The rows of data\name.txt: tab-separated, lines starting with # are comments.
    ''' </summary>
    Private Function Table(ByVal name As String) As IEnumerable(Of String())
        Return From l In File.ReadAllLines(Path.Combine(dataPath, name & ".txt"), Encoding.UTF8)
               Where l.Length > 0 AndAlso Not l.StartsWith("#") Select l.Split(ControlChars.Tab)
    End Function

    Private Function Item(ByVal name As XName, ByVal fields As String, ByVal values As String()) As XElement
        Return New XElement(name, fields.Split(" "c).Select(Function(f, i) New XElement(A + f, values(i))))
    End Function

    ''' <summary>
    ''' A program file as 003's file5ee/file5ec read it: 5ee = 25 format, 16 date, 2x50 comments,
    ''' 25 serial, 16 fingerprint, 8820 sample bytes (9002); 5ec = 142 header + n x (140 sample
    ''' header, 2 duration, 8820 sample bytes). Fingerprints stay blank: only the dongle makes them.
    ''' </summary>
    Private Function ProgramFile(ByVal t As String()) As Byte()
        Dim content(CInt(t(9)) - 1) As Byte
        Dim launch As Date = Date.Parse(t(7), Globalization.CultureInfo.InvariantCulture)
        If t(5) = "0" Then
            Put(content, 0, "5ee/1.0.0", 25)
            Put(content, 25, launch.ToString("yyyyMMddTHHmmssZ", Globalization.CultureInfo.InvariantCulture), 16)
            Put(content, 41, t(2), 50)
            Put(content, 91, "", 91)
            Samples(content, 182, CInt(t(0)))
        Else
            Dim n As Integer = (content.Length - 142) \ 8962
            Meta(content, 0, launch, t(2), "")
            Put(content, 122, String.Concat(Enumerable.Repeat("20", 8)), 16)
            BitConverter.GetBytes(CUShort(n * 600 * 10)).CopyTo(content, 140)
            For k As Integer = 0 To n - 1
                Dim at As Integer = 142 + k * 8962
                Meta(content, at, launch, t(2), (k + 1) & "/" & n)
                BitConverter.GetBytes(CUShort(600)).CopyTo(content, at + 140)
                Samples(content, at + 142, CInt(t(0)) + k)
            Next
            Put(content, 264, String.Concat(Enumerable.Repeat("20", 8)), 16)
        End If
        Return content
    End Function

    ''' <summary>
    ''' 5ec meta layout: "dd.MM.yy HH:mm" / comment1 (50) / comment2 (50) / serial (5).
    ''' </summary>
    Private Sub Meta(ByVal content As Byte(), ByVal at As Integer, ByVal lastmod As Date, ByVal comment1 As String, ByVal comment2 As String)
        Put(content, at, lastmod.ToString("dd.MM.yy HH:mm", Globalization.CultureInfo.InvariantCulture) & "/", 15)
        Put(content, at + 15, comment1, 50)
        Put(content, at + 65, "/", 1)
        Put(content, at + 66, comment2, 50)
        Put(content, at + 116, "/", 6)
    End Sub

    Private Sub Put(ByVal content As Byte(), ByVal at As Integer, ByVal text As String, ByVal width As Integer)
        Dim bytes As Byte() = Encoding.Default.GetBytes(text.PadRight(width))
        Array.Copy(bytes, 0, content, at, width)
    End Sub

    ''' <summary>
    ''' 4410 acceleration values (16 bit, low byte first): a sine wave whose pitch follows the number.
    ''' </summary>
    Private Sub Samples(ByVal content As Byte(), ByVal at As Integer, ByVal number As Integer)
        For i As Integer = 0 To 4409
            BitConverter.GetBytes(CShort(2000 * Math.Sin(2 * Math.PI * i * (number Mod 50 + 1) / 441))).CopyTo(content, at + 2 * i)
        Next
    End Sub
End Module
