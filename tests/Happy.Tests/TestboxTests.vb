Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit
Imports zalmeno.happy

''' <summary>
''' formContent with a test box stand-in: samples card_*.5ee in EBPATH\testbox (EBPATH set in the registry by the test),
''' results in EBPATH. Birke's sample may be replayed (serial ends 10002), Nuss's not.
''' </summary>
Public Class TestboxTests
    Implements IDisposable
    Private Const PORT As String = "/dev/ttyUSB22"
    ''' <summary>
    ''' The testbox folder is created inside eb, and both exist before the constructor writes the
    ''' sample files.
    ''' </summary>
    Private ReadOnly eb As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath, "happy-eb")).FullName
    Private ReadOnly tb As String = Directory.CreateDirectory(Path.Combine(eb, "testbox")).FullName
    Private ReadOnly key As RegistryKey = Registry.CurrentUser.CreateSubKey("SOFTWARE\BelneTia\General")
    ''' <summary>
    ''' kept holds the earlier EBPATH, or Nothing if there was none, so Dispose can restore it.
    ''' </summary>
    Private ReadOnly kept As Object = key.GetValue("EBPATH")
    Private box As StandInBox

    Sub New()
        key.SetValue("EBPATH", eb)
        ' Birke's serial "0010002" ends in 10002 and may be replayed. Nuss's "0012345" may not.
        Write5ee(Path.Combine(tb, "card_Birke.5ee"), "Birke", "0010002")
        Write5ec(Path.Combine(tb, "box_Birke.5ec"), "Birke", 1)
        Write5ee(Path.Combine(tb, "card_Nuss.5ee"), "Nuss", "0012345")
        ' The box has room for 3. The reset test reconnects with 1.
        box = Connect(PORT, "--type testbox --capacity 3")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Disconnect(box)
        ' A value that did not exist before is deleted, and any other is written back.
        If kept Is Nothing Then key.DeleteValue("EBPATH", False) Else key.SetValue("EBPATH", kept)
        Directory.Delete(eb, True)
    End Sub

    Private Shared Function Sorted(ByVal names As IEnumerable) As String()
        ' Only file names are kept, sorted ordinally, so upper-case names come before lower-case
        ' ones: "C.5ec" sorts before "box_C.5ec".
        Return names.Cast(Of String).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray
    End Function

    Private Function Results(Optional ByVal list As Object = Nothing) As String()
        ' With no panel this reads the files directly in eb (not the testbox folder below it).
        ' With a panel it reads the names listed in listTestResult.
        Return Sorted(If(list Is Nothing, Directory.GetFiles(eb), Field(list, "listTestResult").Items))
    End Function

    ''' <summary>A right click on name in panel's list: mouse down, then the selection.</summary>
    Private Shared Sub Pick(ByVal panel As Object, ByVal list As String, ByVal name As String)
        ' The mouse-down lands 2 pixels inside the item's rectangle. A name that is not listed
        ' gives index -1, and GetItemRectangle throws on it.
        Dim l As ListBox = Field(panel, list), r As Drawing.Rectangle = l.GetItemRectangle(l.Items.IndexOf(name))
        Fire(panel, list & "_MouseDown", l, New MouseEventArgs(MouseButtons.Right, 1, r.X + 2, r.Y + 2, 0))
        l.SelectedIndex = l.Items.IndexOf(name)
    End Sub

    Private Shared Sub Click(ByVal sel As Object, ByVal link As String)
        ' The test waits until Main.qBox.UnprocessedIssuedCmds reaches 0 before clicking.
        Pump(Function() Main.qBox.UnprocessedIssuedCmds = 0) ' a user's next click comes after the box answered
        Fire(sel, "linkTestButtons_LinkClicked", Field(sel, link), Nothing)
    End Sub

    <Fact>
    Sub Listed_sample_replays_until_Stop_OK_copies_it_to_the_results_other_serials_refused()
        Dim listed, shown As String(), states As New List(Of Boolean())
        Drive(Sub()
            Dim sel As Object = Page(Content(Main.ProgramFunctionType.testbox), "panelSelectTest"), list As ListBox = Field(sel, "listSelectSample")
            listed = Sorted(list.Items)
            ' Nuss is selected and started first and gets refused. Birke is then started, stopped,
            ' started again while still selected, and confirmed with OK.
            For Each sample As String In {"Nuss", "Birke", "linklblStop", "linklblStart", "linklblOK"}
                ' Entries starting with "link" are clicked as they are. A sample name selects that
                ' sample and clicks Start.
                Dim link As String = If(sample.StartsWith("link"), sample, "linklblStart")
                If list.Items.Contains(sample) Then list.SelectedIndex = list.Items.IndexOf(sample)
                Click(sel, link)
                ' After a permitted Start the test waits for OK to become enabled. In every other
                ' case it waits for the list to become enabled again.
                Pump(Function() If(link.EndsWith("Start") And sample <> "Nuss", Field(sel, "linklblOK").Enabled, list.Enabled))
                ' Each entry records the list, Start, Stop and OK enabled states, followed by
                ' tmrReplay's.
                states.Add({list.Enabled, Field(sel, "linklblStart").Enabled, Field(sel, "linklblStop").Enabled, Field(sel, "linklblOK").Enabled, Field(sel, "tmrReplay").Enabled})
            Next
            shown = Results(Page(sel.Parent.Parent, "panelTestResults"))
        End Sub)
        Assert.Equal({"Birke", "Nuss"}, listed)
        Assert.Equal({Res("ReplayQBoxFileNotPermitted")}, Said.ToArray)
        ' list, Start, Stop, OK enabled, Start blinking: after Nuss, Birke, Stop, Start, OK
        Dim idle As Boolean() = {True, True, False, False, False}, replaying As Boolean() = {False, False, True, True, True}
        ' The refused Nuss start leaves the page idle. Each Birke start replays, and both Stop and
        ' OK return it to idle.
        Assert.Equal({idle, replaying, idle, replaying, idle}, states)
        ' OK copies both of Birke's files from the testbox folder into eb.
        Assert.Equal({"box_Birke.5ec", "card_Birke.5ee"}, Results)
        ' The results list shows the name without its prefix and extension.
        Assert.Equal({"Birke"}, shown)
    End Sub

    <Fact>
    Sub Results_deleted_one_by_menu_or_key_all_by_prefix_and_added_by_drop_or_positive_without_overwriting()
        ' Of these files the results list shows only A, B and C. C.5ee, C.5ec and card_D.5ec carry
        ' no listed name.
        For Each n As String In {"card_A.5ee", "box_A.5ec", "card_B.5ee", "card_C.5ee", "box_C.5ec", "C.5ee", "C.5ec", "card_D.5ec"}
            File.WriteAllText(Path.Combine(eb, n), "")
        Next
        Dim after As New List(Of String())
        Drive(Sub()
            Dim f As formContent = Content(Main.ProgramFunctionType.testbox), res As Object = Page(f, "panelTestResults"), sel As Object = Page(f, "panelSelectTest")
            Pick(res, "listTestResult", "A")
            Fire(res, "cms_Opening", Nothing, New System.ComponentModel.CancelEventArgs)
            ' Deleting A from the context menu removes both card_A.5ee and box_A.5ec from eb.
            Field(res, "SampleResultsContextMenuStrip").Items(0).PerformClick()
            after.Add(Results)
            Dim list As ListBox = Field(res, "listTestResult")
            list.SelectedIndex = list.Items.IndexOf("B")
            Fire(res, "listTestResult_KeyDown", list, New KeyEventArgs(Keys.Delete))
            after.Add(Results(res))
            ' Delete-all is asked twice, with the answers No and then Yes. It removes the prefixed
            ' files card_B, card_C and box_C but keeps C.5ee, C.5ec and card_D.5ec.
            Fire(res, "linkDeleteResults_LinkClicked", Nothing, Nothing)
            Fire(res, "linkDeleteResults_LinkClicked", Nothing, Nothing)
            after.Add(Results)
            ' The existing card_Nuss.5ee holds "kept", which shows later whether adding Nuss
            ' overwrites it.
            File.WriteAllText(Path.Combine(eb, "card_Nuss.5ee"), "kept")
            ' The drag carries the text "Birke" and allows Copy and Move. Dropping it adds Birke's
            ' two files to eb.
            Dim drag As New DragEventArgs(New DataObject("Birke"), 0, 0, 0, DragDropEffects.Copy Or DragDropEffects.Move, DragDropEffects.None)
            Fire(res, "listTestResult_DragOver", Nothing, drag)
            Fire(res, "listTestResult_DragDrop", Nothing, drag)
            Pick(sel, "listSelectSample", "Nuss")
            Fire(sel, "cms_Opening", Nothing, New System.ComponentModel.CancelEventArgs)
            ' Nuss is added from the sample list's menu. Its card file already exists in eb and is
            ' left as it was, and no box_Nuss file appears.
            Field(sel, "SampleTestContextMenuStrip").Items(0).PerformClick()
            after.Add(Results(res))
        End Sub, DialogResult.No, DialogResult.Yes)
        Assert.Equal({"C.5ec", "C.5ee", "box_C.5ec", "card_B.5ee", "card_C.5ee", "card_D.5ec"}, after(0))
        Assert.Equal({"C"}, after(1))
        Assert.Equal({"C.5ec", "C.5ee", "card_D.5ec"}, after(2))
        ' Only the two delete-all questions were told. The menu and key deletes ask nothing.
        Assert.Equal(2, Said.Count)
        Assert.Equal({"Birke", "Nuss"}, after(3))
        Assert.Equal({"C.5ec", "C.5ee", "box_Birke.5ec", "card_Birke.5ee", "card_D.5ec", "card_Nuss.5ee"}, Results)
        Assert.Equal("kept", File.ReadAllText(Path.Combine(eb, "card_Nuss.5ee")))
    End Sub

    <Fact>
    Sub Reset_when_the_memory_is_used_up_by_Ctrl_X_or_Shift_double_click()
        Disconnect(box)
        ' With room for only 1, the first replay uses the memory up.
        box = Connect(PORT, "--type testbox --capacity 1")
        Dim results As New List(Of DialogResult)
        Drive(Sub()
            Dim f As formContent = Content(Main.ProgramFunctionType.testbox), sel As Object = Page(f, "panelSelectTest")
            Field(sel, "listSelectSample").SelectedIndex = 0
            ' Starting the replay uses the memory up. ResetTestbox is asked, and the answer OK
            ' ends the page with Abort.
            Click(sel, "linklblStart")
            Pump(Function() f.DialogResult <> DialogResult.None)
            results.Add(f.DialogResult)
            For n As Integer = 1 To 4
                f = Content(Main.ProgramFunctionType.testbox)
                ' Shift is held only for runs 3 and 4, which double-click the help picture. Runs 1
                ' and 2 press Ctrl+X instead.
                Hold(Keys.ShiftKey, n > 2)
                ' Ctrl+X asks ResetTestbox, answered Cancel then OK. Shift plus double-click asks
                ' ReallyDeleteBox, answered No then Yes. Only the OK and Yes answers end with
                ' Abort.
                If n > 2 Then Fire(f, "picHelp_DoubleClick", f, EventArgs.Empty) Else Fire(f, "formContent_KeyDown", f, New KeyEventArgs(Keys.Control Or Keys.X))
                Hold(Keys.ShiftKey, False)
                results.Add(f.DialogResult)
            Next
        End Sub, DialogResult.OK, DialogResult.Cancel, DialogResult.OK, DialogResult.No, DialogResult.Yes)
        Assert.Equal(0, Main.qBox.RemainingReplays)
        Assert.Equal({DialogResult.Abort, DialogResult.None, DialogResult.Abort, DialogResult.None, DialogResult.Abort}, results.ToArray)
        Assert.Equal({"ResetTestbox", "ResetTestbox", "ResetTestbox", "ReallyDeleteBox", "ReallyDeleteBox"}.Select(AddressOf Res).ToArray, Said.ToArray)
    End Sub

    <Fact>
    Sub Paths_from_the_registry_or_the_folders()
        ' The form is built only to call its path methods. It is never shown.
        Dim f As New formContent
        Assert.Equal(eb, Fire(f, "GetEBPATH"))
        ' ManageTBPATH gives the testbox folder under the path it is given, and "" once that
        ' folder is gone.
        Assert.Equal(tb, Fire(f, "ManageTBPATH", eb))
        Directory.Delete(tb, True)
        Assert.Equal("", Fire(f, "ManageTBPATH", eb))
        ' An EBPATH pointing to a folder that does not exist makes GetEBPATH return "".
        key.SetValue("EBPATH", Path.Combine(eb, "none"))
        Assert.Equal("", Fire(f, "GetEBPATH"))
    End Sub
End Class
