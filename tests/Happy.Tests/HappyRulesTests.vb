Imports System.Windows.Forms
Imports Xunit
Imports zalmeno.happy
Imports zalmeno.happy.MessageManager
Imports Kind = zalmeno.happy.TherapyData.ProgramContentType

''' <summary>
''' The rules the Happy jobs rest on: formContentHappy's slot list (BoxPrograms) and licence check, the category
''' and therapy lists, TherapyData's content lengths, MessageManager's texts.
''' </summary>
Public Class HappyRulesTests

    ''' <summary>formContentHappy's BoxPrograms (a private class) as it builds one: slots 1-3 locked, used: slots holding a program.</summary>
    Private Shared Function Slots(ByVal type As String, ByVal count As Integer, ByVal ParamArray used() As Integer) As Object
        ' ProgramItem is reached by reflection on formContentHappy, and each item is built with
        ' its 1-based slot number as the only constructor argument.
        Dim itemType As Type = GetType(formContentHappy).GetNestedType("ProgramItem", Reflection.BindingFlags.NonPublic)
        ' Array.CreateInstance gives an array whose element type is ProgramItem, not Object, and
        ' that array is the single argument BoxPrograms is built from.
        Dim items As Array = Array.CreateInstance(itemType, count)
        For n As Integer = 1 To count
            Dim item As Object = Activator.CreateInstance(itemType, n)
            ' Members are set through late binding on Object. Slots 1 to 3 stay disabled and every
            ' higher slot is enabled, so a 5-slot box has only slots 4 and 5 enabled.
            item.ProgramEnabled = n > 3
            ' A CurrentStatus of 1 marks the slot as holding a program. Numbers in used that lie
            ' outside 1..count match no slot and are ignored.
            If used.Contains(n) Then item.CurrentStatus = 1
            ' Slot n goes to index n - 1, keeping the array in slot order.
            items.SetValue(item, n - 1)
        Next
        ' Assigning to the function name sets the return value, so the later late-bound calls on
        ' Slots act on the new BoxPrograms.
        Slots = Activator.CreateInstance(GetType(formContentHappy).GetNestedType("BoxPrograms", Reflection.BindingFlags.NonPublic), New Object() {items})
        ' The enum type comes from the runtime type of the current BoxType value. Enum.Parse
        ' matches type against the member names, and a name with no such member throws
        ' ArgumentException.
        Slots.BoxType = [Enum].Parse(Slots.BoxType.GetType, type)
    End Function

    <Fact>
    Sub Slots_changed_by_updates_and_deletes()
        Dim box As Object = Slots("enduser", 5), got As New List(Of String)
        ' Statuses 0 and 2 go to slot 5 and status 1 to slot 4. After 0 nothing counts as changed.
        ' After 2, Changed and Changed(False) turn True but Changed(True) stays False. Only after
        ' 1 do all three read True.
        For Each status As Integer In {0, 2, 1}
            ' ProgramList is keyed by the slot number as a string.
            box.ProgramList(If(status = 1, "4", "5")).UpdateStatus = status
            got.Add(box.Changed & " " & box.Changed(True) & " " & box.Changed(False))
        Next
        ' Each string reads Changed, Changed(True) and Changed(False) in that order.
        Assert.Equal({"False False False", "True False True", "True True True"}, got)
    End Sub

    <Fact>
    Sub Recovery_required_while_a_fixed_slot_of_an_enduser_box_is_empty()
        ' Slots 1, 3 and 4 are filled, so locked slot 2 is empty and recovery is required. With 1,
        ' 2 and 3 filled it is not.
        Assert.True(Slots("enduser", 5, 1, 3, 4).RecoveryIsRequired)
        Assert.False(Slots("enduser", 5, 1, 2, 3).RecoveryIsRequired)
        ' A medical box never requires recovery here, even with all its slots empty.
        Assert.False(Slots("medical", 5).RecoveryIsRequired)
        ' A 2-slot enduser box with both slots empty does not require recovery either.
        Assert.False(Slots("enduser", 2).RecoveryIsRequired)
        Dim box As Object = Slots("enduser", 5)
        ' Setting status 1 on slot 4, which is not locked, leaves RecoveryDataIsSet False. The
        ' same status on locked slot 3 turns it True.
        box.ProgramList("4").UpdateStatus = 1
        Assert.False(box.RecoveryDataIsSet)
        box.ProgramList("3").UpdateStatus = 1
        Assert.True(box.RecoveryDataIsSet)
    End Sub

    <Fact>
    Sub Licence_needs_a_valid_login_for_obligatory_therapies_only()
        Dim allowed As New List(Of Boolean)
        ' Main.qBox is process-wide state, so it is cleared first to keep a box left over from an
        ' earlier test out of this check.
        Main.qBox = Nothing
        Drive(Sub()
                    ' not logged in, as the portal stand-in always answers
                    Using f As New formContentHappy
                        ' Free comes first and obligatory second, so allowed collects the two
                        ' answers in that order.
                        For Each licence As TherapyItem.LicenseType In {TherapyItem.LicenseType.free, TherapyItem.LicenseType.obligatory}
                            ' Fire calls LicenseValidForSelection by name, passing a TherapyItem
                            ' whose only set property is License.
                            allowed.Add(Fire(f, "LicenseValidForSelection", New TherapyItem(1) With {.License = licence}))
                        Next
                    End Using
                End Sub)
        ' Without a valid login a free therapy is allowed and an obligatory one is refused.
        Assert.Equal({True, False}, allowed)
    End Sub

    <Fact>
    Sub Categories_by_number_and_position_first_of_a_number_kept()
        ' Every item gets alphabetical sorting and 0 as its last argument. Only number, type and
        ' name differ between the items.
        Dim cat = Function(n As Integer, type As Integer, name As String) New CategoryItem(n, type, name, CategoryItem.SortByOrder.alphabetical, 0)
        ' Number 3 appears twice, and the first item, "Aktiv", is the one kept. Numbers 1 and 6
        ' both have type 0. Number 5 is the only item of type 3.
        Dim cats As New CategoryList({cat(3, 1, "Aktiv"), cat(1, 0, "Alle"), cat(3, 1, "doppelt"), cat(5, 3, "#Wieder"), cat(6, 0, "Alle 2")}, CategoryList.SortByOrder.defined)
        ' The count is 4 because the second 3 was dropped. Of the two type-0 items, number 1,
        ' which is listed first, becomes the default. Number 5 is the recovery category.
        Assert.Equal({4, 1, 5}, {cats.Count, cats.DefaultCategory.Number, cats.RecoveryCategory.Number})
        ' A String index looks up by category number, while an Integer index is a 1-based position
        ' in the given order. Position 2 is therefore "Alle".
        Assert.Equal({"Aktiv", "Alle"}, {cats("3").Name, cats(2).Name})
        ' Positions 0 and 5 fall outside 1..4, number 2 is not listed, and a list built from
        ' Nothing has no default.
        Assert.All({cats(0), cats(5), cats("2"), New CategoryList(Nothing, CategoryList.SortByOrder.defined).DefaultCategory}, AddressOf Assert.Null)
        ' recovery (as hit list, news, revisions) always in the portal's order
        Assert.Equal({CategoryItem.SortByOrder.defined, CategoryItem.SortByOrder.alphabetical}, {cats("5").SortBy, cats("3").SortBy})
        ' a selection is kept only for a listed number; each one is told
        Dim told As New List(Of CategoryItem), same As New CategoryItem(3)
        ' The handler records each item the event passes, including Nothing.
        AddHandler cats.SelectedCategoryChanged, Sub(s, c) told.Add(c)
        ' Setting a new item with the listed number 3 is accepted and reported. Number 9 is not
        ' listed, so Selected becomes Nothing and Nothing is reported.
        cats.Selected = same
        cats.Selected = New CategoryItem(9)
        Assert.Equal({same, Nothing}, told)
        Assert.Null(cats.Selected)
    End Sub

    <Fact>
    Sub Therapies_by_number_and_position_first_of_a_number_kept()
        ' Number 12 appears twice and "A" is kept. Only "A" has CatNumber 4.
        Dim list As New TherapyList({New TherapyItem(12) With {.Name = "A", .CatNumber = 4}, New TherapyItem(7) With {.Name = "B"}, New TherapyItem(12) With {.Name = "C"}})
        ' The list's CatNumber of 4 comes from its items. An empty list reports CatNumber 0, and a
        ' list built from Nothing has Count 0.
        Assert.Equal({2, 4, 0, 0}, {list.Count, list.CatNumber, New TherapyList({}).CatNumber, New TherapyList(Nothing).Count})
        ' Therapies use the same indexing as categories: "12" looks up a number and 2 a position.
        Assert.Equal({"A", "B"}, {list("12").Name, list(2).Name})
        ' Position 3 exceeds Count 2, and no therapy has number 3.
        Assert.All({list(3), list("3")}, AddressOf Assert.Null)
    End Sub

    <Fact>
    Sub Content_length_decides_format_validity_and_samples()
        Dim got As New List(Of String)
        ' The lengths are a 142-byte header plus 8962 bytes per sample for content5ec, and 9002
        ' bytes for one content5ee sample. 142 + 3 * 8962 = 27028 gives 3 samples. Adding 4000
        ' more bytes (31028) is invalid but still counts 3 samples. A content5ec marked 9002 bytes
        ' long is reported as content5ee.
        For Each c In {(Kind.content5ee, 9002), (Kind.content5ec, 142 + 8962), (Kind.content5ec, 142 + 3 * 8962), (Kind.content5ec, 142 + 3 * 8962 + 4000), (Kind.content5ec, 9002), (Kind.content5ec, 0)}
            ' New Byte(n - 1) {} holds exactly n bytes. The zero case stores Nothing rather than
            ' an empty array.
            Dim t As New TherapyData With {.ContentType = c.Item1, .Content = If(c.Item2 > 0, New Byte(c.Item2 - 1) {}, Nothing)}
            ' ContentType is read back after Content is set, which shows whether the length has
            ' overridden the type that was given.
            got.Add(t.ContentValid & " " & t.ContentType.ToString & " " & t.SampleCount)
        Next
        Assert.Equal({"True content5ee 1", "True content5ec 1", "True content5ec 3", "False content5ec 3", "True content5ee 1", "False content5ec 0"}, got)
        ' a listed therapy counts its samples from the expected length until its content is loaded
        Dim item As New TherapyItem(1) With {.ExpectedContentLength = 142 + 2 * 8962}
        got.Clear()
        For Each type As Kind In {Kind.contentUndefined, Kind.content5ee, Kind.content5ec}
            item.ContentType = type
            got.Add(item.SampleCount)
        Next
        ' Loaded content of 142 + 4 * 8962 = 35990 bytes takes over from the expected length and
        ' gives 4 samples.
        item.Content = New Byte(142 + 4 * 8962 - 1) {}
        got.Add(item.SampleCount)
        ' got is a list of strings, so each Integer SampleCount was converted to text when it was
        ' added.
        Assert.Equal({"2", "1", "2", "4"}, got)
    End Sub

    <Fact>
    Sub Message_texts_composed_from_their_parts()
        Dim m As New MessageManager
        ' Each pair is a code and the resource suffixes its text is built from. 2012 becomes the
        ' texts of msgerror_2011 and msgerror_2012. 3002 and 3011 share msgerror_service. 3014
        ' uses 3012's text.
        For Each c In {(2012, "2011 2012"), (2013, "2011 2013"), (2014, "2011 2014"), (2016, "2011 2016"), (2017, "2011 2017"), (2021, "2021 2007"),
                       (2027, "2027 2007"), (2026, "UnexpectedException 2026"), (3002, "service"), (3011, "service"), (3014, "3012"), (2015, "2015")}
            ' The parts are joined with vbNewLine and in the order listed, so "2021 2007" puts
            ' 2021's text first.
            Assert.Equal(String.Join(vbNewLine, c.Item2.Split(" "c).Select(Function(r) Res("msgerror_" & r))), m.GetMessage(c.Item1).Text)
        Next
        ' Code 2018, given only as a number through CType, gets an empty text from GetMessage.
        Assert.Equal("", m.GetMessage(CType(2018, MessageCode)).Text)
        Assert.Equal({MessageBoxIcon.Information, MessageBoxIcon.Exclamation}, {m.GetMessage(MessageCode.msgError2028).Icon, m.GetMessage(MessageCode.msgError2027).Icon})
    End Sub

    <Fact>
    Sub Message_shown_with_its_data_and_code_in_the_title()
        Dim m As New MessageManager, got As New List(Of String)
        ' a UI thread of its own closing each message box as soon as it waits for the user, keeping title and text
        Dim closer As EventHandler = Sub()
                                         ' MessageBox forms are found among the open forms by the
                                         ' type name MessageBoxForm. ToList copies the matches
                                         ' first, because closing a form changes
                                         ' Application.OpenForms while it is being enumerated.
                                         For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(b) b.Visible AndAlso b.GetType.Name = "MessageBoxForm").ToList
                                             ' msgbox_text is read with Field, which gets at the
                                             ' form's text by name.
                                             got.Add(f.Text & "|" & Field(f, "msgbox_text"))
                                             f.Close()
                                         Next
                                     End Sub
        ' The messages are shown on a thread of their own so that each modal box runs its own
        ' message loop. During that loop Application.Idle fires and closer can run.
        Dim ui As New Threading.Thread(Sub()
                                           AddHandler Application.Idle, closer
                                           ' With an empty title the application title is used.
                                           ' 102 appears after the code in the title, and "1" and
                                           ' "3" replace $1 and $2 in the text.
                                           m.ShowMessage(MessageCode.msgError2008, "", "1", "3", 102)
                                           ' msgUnexpected shows as code 1000. Its text is the
                                           ' unexpected-exception line followed by "Grund", and
                                           ' the fourth argument does not appear.
                                           m.ShowMessage(MessageCode.msgUnexpected, "Box", "Grund", "nicht gezeigt", 7)
                                           ' Without a trailing number the title shows "-0". The
                                           ' text is the Unhandled line followed by "a", two
                                           ' spaces and "b".
                                           m.ShowMessage(CType(2018, MessageCode), "Box", "a", "b")
                                           RemoveHandler Application.Idle, closer
                                       End Sub) With {.IsBackground = True}
        ' Windows Forms needs an STA thread for its message boxes, and IsBackground keeps a stuck
        ' thread from holding the test process open.
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.Start()
        ' Join returns False after 30 seconds, which fails the test instead of leaving it hanging.
        Assert.True(ui.Join(30000))
        Assert.Equal({Res("ApplicationTitle") & " [2008-102]|" & m.GetMessage(MessageCode.msgError2008).Text.Replace("$1", "1").Replace("$2", "3"),
                      "Box [1000-7]|" & Res("msgerror_UnexpectedException") & vbNewLine & "Grund",
                      "Box [2018-0]|" & Res("msgerror_Unhandled") & vbNewLine & "a  b"}, got)
    End Sub
End Class
