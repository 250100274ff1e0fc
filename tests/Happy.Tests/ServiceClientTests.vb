Imports Xunit
Imports zalmeno.happy
Imports zalmeno.happy.ServiceClient

''' <summary>
''' zalmeno.happy.ServiceClient against the portal stand-in, made as the program makes it (Url from settings).
''' </summary>
Public Class ServiceClientTests
    Implements IClassFixture(Of PortalFixture)

    ''' <summary>
    ''' With IClassFixture, xUnit builds one PortalFixture and shares it among all tests of this
    ''' class.
    ''' </summary>
    Private ReadOnly portal As PortalFixture
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets a fresh ServiceClient taking
    ''' its Url from the settings.
    ''' </summary>
    Private ReadOnly client As New ServiceClient()

    Public Sub New(ByVal portal As PortalFixture)
        Me.portal = portal
    End Sub

    <Fact>
    Sub Connection_answers_and_tells_the_status()
        Dim told As New List(Of Boolean)
        AddHandler client.ServiceAvailable_StatusChanged, Sub(available) told.Add(available)
        ' Connecting twice succeeds both times, but the event fires only once, on the first change
        ' to available.
        Assert.Equal(ClientConnectionState.ServiceConnected, client.InitServiceConnection(True))
        Assert.Equal(ClientConnectionState.ServiceConnected, client.InitServiceConnection(False))
        Assert.Equal({True}, told)
    End Sub

    <Fact>
    Sub Cultures_are_counted()
        client.InitServiceCulture()
        ' The portal offers two cultures.
        Assert.Equal(2, client.CultureCount)
    End Sub

    <Fact>
    Sub Device_state_free_and_locked()
        ' Serial 10001 is free and 10666 is locked. The later tests use these same two serials.
        Assert.Equal(DeviceStates.free, client.RequestDeviceState("10001"))
        Assert.Equal(DeviceStates.locked, client.RequestDeviceState("10666"))
    End Sub

    <Fact>
    Sub Categories_in_defined_order_with_complete_and_recovery()
        Dim cats As New CategoryList(client.RequestCategories("", CategoryList.SortByOrder.defined), CategoryList.SortByOrder.defined)
        ' Positions follow the portal's defined order, in which number 5 comes last, after 6 and
        ' 7.
        Assert.Equal({1, 2, 3, 4, 6, 7, 5}, Enumerable.Range(1, cats.Count).Select(Function(i) cats(i).Number))
        Assert.Equal(1, cats.DefaultCategory.Number)
        Assert.Equal("#Wiederherstellung", cats.RecoveryCategory.Name)
        Assert.Equal(CategoryItem.SortByOrder.defined, cats("3").SortBy)
    End Sub

    <Fact>
    Sub Therapies_of_a_category_by_name_with_licence_and_size()
        ' Category 2's therapies are requested in alphabetical order, so the names come back
        ' sorted.
        Dim list As New TherapyList(client.RequestTherapies("", 2, CategoryItem.SortByOrder.alphabetical))
        Assert.Equal({"Abendklang", "Morgenruhe", "Stille", "Tiefe Entspannung"}, Enumerable.Range(1, list.Count).Select(Function(i) list(i).Name))
        Assert.Equal(2, list.CatNumber)
        Assert.Equal(TherapyItem.LicenseType.obligatory, list("103").License)
        Assert.Equal(TherapyItem.LicenseType.free, list("101").License)
        Assert.Equal(TherapyData.ProgramContentType.content5ee, list("101").ContentType)
        ' SampleCount here comes from the listing, before any content has been loaded.
        Assert.Equal(3, list("102").SampleCount)
    End Sub

    <Fact>
    Sub Program_data_given_free_withheld_otherwise()
        ' Therapy 102 is free and the box is free, so the content comes back as a valid 5ec with 3
        ' samples.
        Dim data As TherapyData = client.RequestTherapyData("", "", 102, "10001")
        Assert.True(data.ContentValid)
        Assert.Equal(TherapyData.ProgramContentType.content5ec, data.ContentType)
        Assert.Equal(3, data.SampleCount)
        ' a therapy that needs a licence, and a locked box
        Assert.Equal(0, client.RequestTherapyData("", "", 103, "10001").ContentLength)
        Assert.Equal(0, client.RequestTherapyData("", "", 101, "10666").ContentLength)
        ' an unknown program: the portal answers a fault
        Assert.Null(client.RequestTherapyData("", "", 999, "10001"))
        Assert.True(client.LastRequestFailed)
    End Sub

    <Fact>
    Sub Login_is_refused()
        ' A refused login is still a successful request: LastRequestFailed stays False and the
        ' refusal shows only in the UserLogin.
        Dim login As UserLogin = client.RequestLoginStatus("anna", "geheim", 1)
        Assert.False(client.LastRequestFailed)
        Assert.False(login.ValidLogin)
        Assert.Equal(UserLogin.LogStates.user_invalid, login.LoginState)
        Assert.Equal(UserLogin.SubscriptionStates.notfound, login.SubscriptionState)
    End Sub

    <Fact>
    Sub Portal_down_fails_every_request()
        Dim url As String = portal.Url
        ' Binding to port 0 lets the system pick a free port. The listener is stopped again, so
        ' nothing answers on that port.
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        portal.Url = New UriBuilder(url) With {.Port = CType(free.LocalEndpoint, Net.IPEndPoint).Port}.ToString()
        free.Stop()
        Try
            ' The client is created after the Url is changed, so it connects to the port with no
            ' listener.
            Dim down As New ServiceClient()
            Dim told As New List(Of Boolean)
            AddHandler down.ServiceAvailable_StatusChanged, Sub(available) told.Add(available)
            Assert.Equal(ClientConnectionState.ServiceNotAvailable, down.InitServiceConnection(True))
            ' The event fires once, with False.
            Assert.Equal({False}, told)
            Assert.True(down.LastRequestFailed)
            ' With the portal down the device state is unknown and the category list is Nothing.
            Assert.Equal(DeviceStates.unknown, down.RequestDeviceState("10001"))
            Assert.Null(down.RequestCategories("", CategoryList.SortByOrder.defined))
            Assert.True(down.LastRequestFailed)
        Finally
            ' The fixture is shared by the whole class, so its Url is restored even when an
            ' assertion fails.
            portal.Url = url
        End Try
    End Sub
End Class
