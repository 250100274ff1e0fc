Imports System.IO
Imports System.Threading
Imports Xunit
Imports zalmeno.web.happySoapService

''' <summary>
''' Each portal operation through HappyPortalService, constructed as a caller does (Url from settings).
''' </summary>
Public Class PortalServiceTests
    Implements IClassFixture(Of PortalFixture)

    ''' <summary>
    ''' Calls each portal operation on the server that PortalFixture starts, which is shared by the
    ''' whole class through IClassFixture. The sync calls, the Async call with its Completed event,
    ''' and the Begin/End pair each go through one HappyPortalService made with the default
    ''' constructor, so the Url comes from the applied settings. The expected values are the
    ''' server's fixed answers. The content lengths follow the file layouts that FileTests loads:
    ''' 9002 bytes for a 5ee file, and 142 plus 8962 per sample for a 5ec file.
    ''' </summary>
    Private ReadOnly portal As New HappyPortalService()

    <Fact>
    Sub Echo_returns_the_message()
        Assert.Equal("Hallo Box", portal.EchoRequest(New EchoRequest With {.Message = "Hallo Box"}).Message)
    End Sub

    <Fact>
    Sub GetCategories_in_defined_order_with_complete_first_and_recovery()
        Dim cats As Categories() = portal.GetCategoriesRequest(New GetCategoriesRequest With {.QAV = "1", .Username = "", .LangCode = "de", .SortBy = "1"})
        ' Category "5" comes last even though it is numbered before 6 and 7, so SortBy "1" keeps
        ' the portal's defined order rather than sorting by number.
        Assert.Equal({"1", "2", "3", "4", "6", "7", "5"}, cats.Select(Function(c) c.Catnr))
        ' Type "0" marks only the first entry, "Alle Programme", and type "3" marks the trailing
        ' category 5.
        Assert.Equal({"0", "1", "1", "2", "4", "5", "3"}, cats.Select(Function(c) c.Type))
        Assert.Equal("Alle Programme", cats(0).Name)
    End Sub

    <Fact>
    Sub GetTherapies_of_a_category_sorted_by_name()
        Dim list As Therapies() = portal.GetTherapiesRequest(New GetTherapiesRequest With {.QAV = "1", .Username = "", .LangCode = "de", .Catnr = "2", .Filter = "", .SortBy = "0"})
        ' SortBy "0" gives alphabetical order by Name within the requested Catnr.
        Assert.Equal({"Abendklang", "Morgenruhe", "Stille", "Tiefe Entspannung"}, list.Select(Function(t) t.Name))
        Assert.All(list, Sub(t) Assert.Equal("2", t.Catnr))
        ' All three fields stay strings. A ContentLen of 18066 equals 142 + 2 * 8962, the size of
        ' a 5ec file with two samples.
        Assert.Equal({"1", "18066", "1"}, {list(0).Lizenz, list(0).ContentLen, list(0).Type})
        Assert.Equal(New Date(2009, 3, 10), list(0).LaunchDate.Value)
    End Sub

    <Fact>
    Sub ValidateLogin_refuses()
        Dim answer = portal.ValidateLoginRequest(New ValidateLoginRequest With {.QAV = "1", .Username = "anna", .Authnr = "geheim", .Typ = "1"})
        Assert.Equal("1", answer.LoginStatus)
        ' A refused login carries no expiry, so SubscriptionValidTo stays Nothing.
        Assert.Null(answer.SubscriptionValidTo)
    End Sub

    <Fact>
    Sub GetTherapy_answers_the_program_file()
        Dim answer = portal.GetTherapyRequest(New GetTherapyRequest With {.QAV = "1", .Username = "", .Authnr = "", .Thpnr = "101", .QSerial = "10001", .LangCode = "de"})
        Assert.Equal({"Morgenruhe", "0", "9002"}, {answer.Name, answer.Type, answer.ContentLen})
        ' The 9002 bytes are a 182-byte 5ee header followed by 8820 sample bytes, and the file
        ' opens with the text 5ee/1.0.0.
        Assert.Equal(9002, answer.Content.Length)
        Assert.Equal("5ee/1.0.0", Text.Encoding.ASCII.GetString(answer.Content, 0, 9))
    End Sub

    <Fact>
    Sub QueryQBoxStatus_locked_box_and_unknown_box()
        Assert.Equal("1", portal.QueryQBoxStatusRequest(New QueryQBoxStatusRequest With {.QAV = "1", .QSerial = "10666"}).Status)
        ' Serial 10666 reports the locked status "1", and serial 55555, which the server does not
        ' know, reports "0".
        Assert.Equal("0", portal.QueryQBoxStatusRequest(New QueryQBoxStatusRequest With {.QAV = "1", .QSerial = "55555"}).Status)
    End Sub

    <Fact>
    Sub GetLanguage_lists_the_languages()
        Dim langs As Languagies() = portal.GetLanguageRequest(New GetLanguageRequest With {.QAV = "1"})
        Assert.Equal({"de:Deutsch", "en:English"}, langs.Select(Function(l) l.LangCode & ":" & l.LangName))
    End Sub

    <Fact>
    Sub Async_call_raises_Completed_with_result_and_user_state()
        Dim done As New ManualResetEventSlim()
        Dim args As GetCategoriesRequestCompletedEventArgs = Nothing
        AddHandler portal.GetCategoriesRequestCompleted, Sub(sender, e)
                                                             args = e
                                                             done.Set()
                                                         End Sub
        ' The second argument is the user state and comes back unchanged as args.UserState, which
        ' lets a caller tell concurrent calls apart.
        portal.GetCategoriesRequestAsync(New GetCategoriesRequest With {.QAV = "1", .SortBy = "1"}, "call 1")
        ' The handler may run on another thread, so the test waits on the event instead of reading
        ' args straight away.
        Assert.True(done.Wait(30000))
        Assert.Null(args.Error)
        Assert.Equal("call 1", args.UserState)
        Assert.Equal(7, args.Result.Length)
    End Sub

    <Fact>
    Sub Begin_End_pair_returns_a_5ec_program_file()
        ' No callback and no state are passed. EndGetTherapyRequest blocks until the answer
        ' arrives.
        Dim pending As IAsyncResult = portal.BeginGetTherapyRequest(New GetTherapyRequest With {.QAV = "1", .Thpnr = "102", .QSerial = "10001"}, Nothing, Nothing)
        Dim answer = portal.EndGetTherapyRequest(pending)
        Assert.Equal("27028", answer.ContentLen)
        ' 27028 = 142 + 3 * 8962: a 5ec header plus three elements, each a 142-byte metadata block
        ' followed by 8820 sample bytes.
        Assert.Equal(142 + 3 * 8962, answer.Content.Length)
    End Sub
End Class
