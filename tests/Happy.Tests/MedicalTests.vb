Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports zalmeno.happy

''' <summary>
''' formContent's medical page, then formWait and formFinished as Main.start shows them, with a medical stand-in box (5 slots,
''' room for 8 samples, state kept in a file); behind the dongle check: the test sets the program type medical.
''' </summary>
Public Class MedicalTests
    Implements IDisposable
    ''' <summary>
    ''' Each test class connects on a port of its own: this one uses /dev/ttyUSB21, StartTests
    ''' /dev/ttyUSB20 and TestboxTests /dev/ttyUSB22.
    ''' </summary>
    Private Const PORT As String = "/dev/ttyUSB21"
    ''' <summary>
    ''' Field initializers run before the constructor body, so the folder exists before the state
    ''' file in it is deleted.
    ''' </summary>
    Private ReadOnly dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath, "happy-medical")).FullName
    Private ReadOnly state As String = Path.Combine(dir, "box.state")
    Private box As StandInBox

    Sub New()
        ' xUnit builds a new instance for every test, so each test starts from a box with no saved
        ' state. File.Delete does nothing when the file is missing.
        File.Delete(state)
        ' The box has 8 samples of room, which is the total the pie chart and the space checks
        ' below work from.
        box = Connect(PORT, "--type medical --name Praxis --capacity 8 --state " & state)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The box is disconnected before the folder holding its state file is deleted.
        Disconnect(box)
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Sub A_5ec_opened_into_slot_B_and_Next_leave_it_in_the_box()
        ' The file holds 4 samples and carries "Birke" as its comment, which is read back from the
        ' box at the end.
        Dim ec As String = Write5ec(Path.Combine(dir, "birke.5ec"), "Birke", 4)
        Dim results As New List(Of DialogResult), items As String() = Nothing, chart As Object = Nothing
        Drive(Sub()
            ' panelProgram1 is slot B, the second of the five slots, matching program(1) and chart
            ' entry 1.
            Dim f As formContent = Content(Main.ProgramFunctionType.medical), b As Object = Page(f, "panelProgram1")
            Fire(f, "linkOpenClicked", b, Nothing)
            ' The samples show up on the page only after the message loop has run, so the test
            ' waits for all 4.
            Pump(Function() b.SampleCount = 4)
            items = CType(b.ProgramContentLvi, ListView).Items.Cast(Of ListViewItem).Select(Function(i) i.Text.Trim).ToArray
            chart = Field(f, "pieMemory")
            ' Next ends the page with Yes, the first of the three expected results.
            Fire(f, "btnNext_Click", f, EventArgs.Empty)
            results.Add(f.DialogResult)
            ' Main.start after Yes: the wait screen, the write, Yes on WriteFinished
            For n As Integer = 1 To 2 ' the second time with nothing changed
                ' The wait screen is built before writeChanges is called and is shown only
                ' afterwards, the same order as after the page's Yes.
                Dim w As New formWait With {.mode = formWait.waitMode.write}
                Main.qBox.writeChanges()
                results.Add(w.ShowDialog)
            Next
        End Sub, ec)
        Assert.Equal({"Sample1", "Sample2", "Sample3", "Sample4"}, items)
        ' The six chart entries are the slots A to E followed by the free room: 4 samples in B and
        ' 8 - 4 = 4 free.
        Assert.Equal({0D, 4D, 0D, 0D, 0D, 4D}, chart.Values)
        Assert.Equal({"", "B", "", "", "", Res("free")}, chart.Texts)
        Assert.Equal({DialogResult.Yes, DialogResult.Yes, DialogResult.Yes}, results.ToArray)
        Disconnect(box) ' the stand-in box started again from its state
        ' The box is restarted from its state file alone, so what it reports shows what the
        ' earlier write kept.
        box = Connect(PORT, "--state " & state)
        Assert.Equal(4, Main.qBox.data.program(1).sampleCount)
        Assert.Equal("Birke", Main.qBox.data.program(1).metaData.comment1.Trim)
    End Sub

    <Fact>
    Sub Open_loads_5ee_and_5ec_files_where_they_fit_and_tells_what_it_refuses()
        ' four holds 4 samples, three holds 3, and one is a 5ee with serial "10001".
        Dim four As String = Write5ec(Path.Combine(dir, "four.5ec"), "Vier", 4), one As String = Write5ee(Path.Combine(dir, "one.5ee"), "Einzeln", "10001")
        Dim three As String = Write5ec(Path.Combine(dir, "three.5ec"), "Drei", 3)
        Dim broken As String = Path.Combine(dir, "broken.5ec"), txt As String = Path.Combine(dir, "x.txt")
        ' The broken file is 100 zero bytes with a .5ec name.
        File.WriteAllBytes(broken, New Byte(99) {})
        File.WriteAllText(txt, "")
        Dim counts As New List(Of Integer)
        Drive(Sub()
            Dim f As formContent = Content(Main.ProgramFunctionType.medical)
            ' Slots and the files given to Drive pair up in order. A takes 4, then C takes 1. B is
            ' refused because 8 - 5 = 3 free is less than 4. A reloads 4, counting its own 4 as
            ' free. The .txt leaves B empty and the broken file leaves A at 0. B takes 3, and A
            ' takes 4 from the 4 still free. D then finds 3 + 4 + 1 = 8 used.
            For Each n As Integer In {0, 2, 1, 0, 1, 0, 1, 0, 3}
                Fire(f, "linkOpenClicked", Page(f, "panelProgram" & n), Nothing)
                counts.Add(Main.qBox.data.program(n).sampleCount)
            Next
        End Sub, four, one, four, four, txt, broken, three, four, one)
        ' 4 in A and 1 in C leave room for 3: B refused; A again counts its own 4 as free; with the memory full (3 + 4 + 1)
        ' D opens no file
        Assert.Equal({4, 1, 0, 4, 0, 0, 3, 4, 0}, counts.ToArray)
        ' The messages follow the refusals in order: no room for B, the .txt, the broken file, and
        ' the full memory at D.
        Assert.Equal({Res("NotEnoughSpaceLeft").Replace("$free", "3").Replace("$length", "4"), Res("OpenQBoxFileInvalid"), Res("OpenQBoxFileError"), Res("msgerror_2027")}, Said.ToArray)
        Dim c As zalmeno.QBox.QBox30.qbox3program = Main.qBox.data.program(2)
        ' The 5ee loaded into C keeps its comment "Einzeln", with a pause of 3600 and a
        ' first-sample duration of 3600.
        Assert.Equal({"Einzeln", "3600", "3600"}, {c.metaData.comment1.Trim, c.metaData.pauseDuration.ToString, c.samples(0).metaData.duration.ToString})
    End Sub

    <Fact>
    Sub Slot_cleared_when_confirmed_comments_and_name_edited_into_the_box_data()
        Dim one As String = Write5ee(Path.Combine(dir, "one.5ee"), "Einzeln", "10001")
        Dim counts As New List(Of Integer)
        Drive(Sub()
            Dim f As formContent = Content(Main.ProgramFunctionType.medical), a As Object = Page(f, "panelProgram0")
            Fire(f, "linkOpenClicked", a, Nothing)
            For n As Integer = 1 To 2
                ' The two delete clicks get the answers No and Yes in turn, so the slot keeps its
                ' sample once and is then emptied.
                Fire(f, "linkDeleteClicked", a, Nothing)
                counts.Add(Main.qBox.data.program(0).sampleCount)
            Next
            ' The name box of slot B ends up in comment1 and the comment box in comment2. Both are
            ' padded with Chr(0), which is why they are trimmed before the comparison.
            Field(Page(f, "panelProgram1"), "txtName").Text = "Pollen"
            Field(Page(f, "panelProgram1"), "txtComment").Text = "Frühjahr"
            Field(f, "txtBoxName").Text = "Praxis Nord"
        End Sub, one, DialogResult.No, DialogResult.Yes)
        Assert.Equal({1, 0}, counts.ToArray)
        ' The question names the slot as the ProgramText resource followed by " A".
        Assert.Equal(Res("ReallyDeleteProgram").Replace("$name", Res("ProgramText") & " A"), Said(0))
        Assert.Equal({"Pollen", "Frühjahr"}, {Main.qBox.data.program(1).comment1.TrimEnd(Chr(0)), Main.qBox.data.program(1).comment2.TrimEnd(Chr(0))})
        Assert.Equal("Praxis Nord", Main.qBox.Name)
    End Sub

    <Fact>
    Sub Delete_all_asks_ends_the_page_with_Abort_and_the_wait_screen_waits_for_the_emptied_box()
        ' One sample of 8820 bytes is put into slot 0 so that the delete-all has something to
        ' remove.
        Main.qBox.data.add(0, New zalmeno.sample(New zalmeno.sampleMetaData, New Byte(8819) {}))
        Dim results As New List(Of DialogResult), texts As New List(Of String)
        Drive(Sub()
            Dim f As formContent = Content(Main.ProgramFunctionType.medical)
            For n As Integer = 1 To 2
                ' The first click is answered No and leaves DialogResult at None. The second is
                ' answered Yes and sets Abort.
                Fire(f, "linkDelAll_LinkClicked", Nothing, Nothing)
                results.Add(f.DialogResult)
            Next
            ' Main.start after Abort: delete all, the wait screen (a test box's: format)
            Main.qBox.issueDeleteAllCommand(False)
            Dim w As New formWait With {.mode = formWait.waitMode.deleteall}
            results.Add(w.ShowDialog)
            ' The format screen is only built, never shown, to read its title and its two labels.
            w = New formWait With {.mode = formWait.waitMode.format}
            texts.AddRange({w.Title, Field(w, "lblDelBox").Text, Field(w, "lblDelBox2").Text})
        End Sub, DialogResult.No, DialogResult.Yes)
        Assert.Equal({DialogResult.None, DialogResult.Abort, DialogResult.Yes}, results.ToArray)
        Assert.Equal({Res("ReallyDeleteBox"), Res("ReallyDeleteBox")}, Said.ToArray)
        Assert.Equal(0, Main.qBox.data.sampleCount)
        Assert.Equal({Res("ZalmenoBoxT"), Res("lblDelBoxT"), Res("lblDelBoxT2")}, texts.ToArray)
    End Sub

    <Fact>
    Sub Finished_screen_previews_prints_restarts_and_ends_and_has_an_enduser_layout()
        Dim sheet As String = Nothing, results As New List(Of DialogResult), layout As New List(Of Boolean)
        Drive(Sub()
            ' PanelEx1 is visible only in the medical layout. The enduser form built below hides
            ' it and shows linkEnd1 and linkRestart1 instead.
            Main.EnabledProgramType = Main.ProgramFunctionType.medical
            Dim f As New formFinished
            f.Show()
            layout.Add(Field(f, "PanelEx1").Visible)
            Fire(f, "linkPrintPreview_LinkClicked", Nothing, Nothing)
            ' The preview control sits two levels below panelConnecting, as the first child of its
            ' first child.
            sheet = CType(f.Controls.Find("panelConnecting", True)(0).Controls(0).Controls(0), PrintPreviewControl).Document.DocumentName
            Fire(f, "linkPrint_LinkClicked", Nothing, Nothing)
            For Each link As String In {"linkRestart", "linkEnd"}
                ' Restart ends the form with Retry and End ends it with Yes.
                Fire(f, link & "_LinkClicked", Nothing, Nothing)
                results.Add(f.DialogResult)
            Next
            f.Close()
            Main.EnabledProgramType = Main.ProgramFunctionType.enduser
            f = New formFinished
            f.Show()
            ' The last entry checks that the enduser form's URL equals the string108_UrlHappySite
            ' resource.
            layout.AddRange({Field(f, "PanelEx1").Visible, Field(f, "linkEnd1").Visible, Field(f, "linkRestart1").Visible, f.URL = Res("string108_UrlHappySite")})
            f.Close()
        End Sub)
        Assert.Equal(Res("InfoSheet"), sheet)
        Assert.Equal("PrintDialog", Said.Last) ' without printers Mono's preview first says "No printers are installed."
        Assert.Equal({DialogResult.Retry, DialogResult.Yes}, results.ToArray)
        Assert.Equal({True, False, True, True, True}, layout.ToArray)
    End Sub
End Class
