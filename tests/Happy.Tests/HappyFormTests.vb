Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports zalmeno.happy
Imports zalmeno.happy.MessageManager

''' <summary>
''' The Happy jobs: Main.start with a stand-in enduser box (5 slots, 1-3 fixed) and the portal stand-in; formContent
''' connects, closes with OK and formContentHappy follows, its handlers driven as a user's clicks and keys would.
''' </summary>
Public Class HappyFormTests
    Implements IClassFixture(Of PortalFixture), IDisposable
    Private Const PORT As String = "/dev/ttyUSB21"
    ''' <summary>
    ''' Shared by every test of the class, so a test that changes its Url must restore it.
    ''' </summary>
    Private ReadOnly portal As PortalFixture
    ''' <summary>
    ''' State shared between Start and the Drive handler: shown keeps script to one run, usageShown
    ''' counts usage dialogs, and seen keeps wait and finish screen names in the order they
    ''' appeared.
    ''' </summary>
    Private box As StandInBox, script As Action(Of Ui), shown As Boolean, usageShown As Integer, seen As New List(Of String)

    Public Sub New(ByVal portal As PortalFixture)
        Me.portal = portal
        ' Reset per test so that sizes, proxy and usage settings saved by an earlier test do not
        ' reach this one.
        Settings().Reset()
    End Sub

    ''' <summary>A shown formContentHappy as the tests drive it.</summary>
    Private Class Ui
        Public ReadOnly Form As formContentHappy

        Sub New(ByVal f As formContentHappy)
            Form = f
        End Sub

        ''' <summary>
        ''' Searches child controls recursively and takes the first match; an unknown name throws
        ''' instead of returning Nothing.
        ''' </summary>
        Function C(ByVal name As String) As Object
            Return Form.Controls.Find(name, True)(0)
        End Function

        Function Slot(ByVal n As Integer) As Object
            ' Slots are keyed by their number as text, such as "4".
            Return Field(Form, "cBoxPrograms").ProgramList(CStr(n))
        End Function

        Function Selected() As Integer
            Return Field(Form, "cBoxPrograms").SelectedProgram.ProgramNumber
        End Function

        Sub Key(ByVal c As Char)
            Fire(Form, "OnKeyPress", New KeyPressEventArgs(c))
        End Sub

        Sub Click(ByVal link As Object)
            ' Accepts either a control name, looked up with C, or the link control itself.
            Fire(If(TypeOf link Is String, C(link), link), "OnLinkClicked", New LinkLabelLinkClickedEventArgs(Nothing))
        End Sub

        ''' <summary>"ZalmenoBox aktualisieren": the form closes with Yes, Main.start writes the box.</summary>
        Sub UpdateBox()
            Fire(C("lnkUpdateQBox"), "OnClick", EventArgs.Empty)
        End Sub

        ''' <summary>Gives the selected slot the therapy: by menu, double-click, Enter or drag onto the slot.</summary>
        Sub Assign(ByVal way As String, ByVal name As String)
            Dim lvw As ListView = C("lvwTherapies")
            lvw.SelectedItems.Clear()
            ' First throws when no listed therapy has that text, which fails the test early.
            Dim item As ListViewItem = lvw.Items.Cast(Of ListViewItem).First(Function(i) i.Text = name)
            item.Selected = True
            Select Case way
                Case "menu" : lvw.ContextMenuStrip.Items(0).PerformClick()
                Case "double-click" : Fire(lvw, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
                Case "Enter" : Fire(lvw, "OnKeyPress", New KeyPressEventArgs(ControlChars.Cr))
                Case "drag"
                    ' Pressed three pixels inside the item so the form records it as the item to
                    ' drag, which the next assertion checks.
                    Fire(lvw, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, item.Bounds.X + 3, item.Bounds.Y + 3, 0))
                    Assert.Same(item, Field(Form, "_ItemUnderMouseToDrag"))
                    ' The drop target is the therapy label on the panel of the currently selected
                    ' slot.
                    Dim target As Object = Field(C("panelProgram" & Selected()), "lblTherapyName")
                    Dim e As New DragEventArgs(New DataObject(item), 1, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
                    Fire(target, "OnDragOver", e)
                    Fire(target, "OnDragDrop", e)
            End Select
        End Sub
    End Class

    Private Shared Function Text(ByVal code As MessageCode, Optional ByVal data1 As String = "", Optional ByVal data2 As String = "") As String
        ' Fills the message's $1 and $2 placeholders; Text(msgError2008, "1", "3") gives that
        ' message with 1 and 3 filled in.
        Return Main.msgHandler.GetMessage(code).Text.Replace("$1", data1).Replace("$2", data2)
    End Function

    ''' <summary>002's My.Settings (a Friend class).</summary>
    Private Shared Function Settings() As Configuration.ApplicationSettingsBase
        ' Reached by reflection because the settings class is Friend to the application assembly.
        Return Type.GetType("zalmeno.happy.My.MySettings, zalmenohappy").GetProperty("Default").GetValue(Nothing)
    End Function

    ''' <summary>Main.start with a stand-in enduser box (boxArgs: more of its options); returns the wait and finish screens seen.</summary>
    Private Function Start(ByVal boxArgs As String, ByVal script As Action(Of Ui), Optional ByVal usage As Boolean = False) As List(Of String)
        Dispose()
        box = New StandInBox(PORT, "--type enduser " & boxArgs)
        Settings()("message_usagerate") = usage
        Settings().Save()
        ' Reset for each run so the previous run's script cannot fire again and seen holds only
        ' this run's screens.
        Me.script = script
        shown = False
        usageShown = 0
        seen.Clear()
        ' also when idle: the wait screen may close within a tick
        AddHandler Application.Idle, AddressOf Drive
        Try
            ' Main.start is private and shared, so it is invoked by reflection on FormDriver's STA
            ' thread. While it runs, a 100 ms timer and the Idle handler both call Drive, and
            ' FormDriver's own timer answers message boxes into Said, which is cleared at each
            ' Start.
            FormDriver.Drive(Sub()
                        Using t As New Timer With {.Interval = 100, .Enabled = True}
                            AddHandler t.Tick, AddressOf Drive
                            GetType(Main).GetMethod("start", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Nothing)
                        End Using
                    End Sub)
        Finally
            ' Removed in Finally so that a failing run leaves no handler behind to drive the forms
            ' of later tests.
            RemoveHandler Application.Idle, AddressOf Drive
        End Try
        ' The next Start clears this same list object, so callers must compare it before starting
        ' again.
        Return seen
    End Function

    ''' <summary>
    ''' While Main.start runs: the script on formContentHappy once shown (its Shown handler ends giving the status
    ''' picture a tooltip), then closed unless updating; wait and finish screens noted, the finish screen ended, the
    ''' usage info dialog (MessageBoxEx) closed with its checkbox ticked.
    ''' </summary>
    Private Sub Drive(ByVal sender As Object, ByVal e As EventArgs)
        ' Copied to a list because closing or ending forms inside the loop changes OpenForms.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            ' The tooltip check waits until the Shown handler has finished; shown limits the
            ' script to a single run even though Drive fires repeatedly.
            If TypeOf f Is formContentHappy AndAlso Not shown AndAlso CStr(Field(f, "ToolTipInfos").GetToolTip(Field(f, "picServerStatus"))) <> "" Then
                shown = True
                script(New Ui(f))
                ' A script ending in UpdateBox leaves a DialogResult set, so only forms still at
                ' None are closed here.
                If f.DialogResult = DialogResult.None Then f.Close()
            ElseIf (TypeOf f Is formWait Or TypeOf f Is formFinished) AndAlso Not seen.Contains(f.Name) Then
                seen.Add(f.Name)
                ' The finish screen is ended through its first end link.
                If TypeOf f Is formFinished Then Fire(Field(f, "linkEnd1"), "OnLinkClicked", New LinkLabelLinkClickedEventArgs(Nothing))
            ElseIf TypeOf f Is MessageBoxEx Then
                usageShown += 1
                ' Ticked before OK; afterwards the test asserts that the saved usage flag is
                ' False.
                Field(f, "chkShow").Checked = True
                Field(f, "OK_Button").PerformClick()
            End If
        Next
    End Sub

    ''' <summary>Name and slot names of the stand-in box kept in the state file, as QBox30 reads them.</summary>
    Private Function BoxContent(ByVal state As String) As String()
        Dispose()
        box = Connect(PORT, "--state " & state)
        ' Gives six strings: the box name, then for slots 0 to 4 the first comment, or an empty
        ' string when the slot has no samples, each with trailing NUL characters removed.
        Return {Main.qBox.Name}.Concat(Enumerable.Range(0, 5).Select(Function(i) If(Main.qBox.data.program(i).sampleCount > 0, Main.qBox.data.program(i).comment1, ""))).Select(Function(s) s.TrimEnd(ChrW(0))).ToArray
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If box IsNot Nothing Then Disconnect(box)
        box = Nothing
        Main.qhappyClient = Nothing
    End Sub

    <Fact>
    Sub Box_data_with_fixed_slots_locked_and_recovery_required()
        Dim got As New List(Of Object)
        ' Slots 1 to 3 are the fixed ones, so their panels are disabled while slots 4 and 5 stay
        ' enabled.
        Start("--name Anna --serial 10001", Sub(f) got.AddRange({f.C("txtBoxName").Text, f.C("lblBoxSerial").Text, f.C("picRecovery").Visible,
                                                                 String.Join(" ", Enumerable.Range(1, 5).Select(Function(n) f.C("panelProgram" & n).Enabled))}))
        Assert.Equal({"Anna", Res("Serialnumber") & " 10001", True, "False False False True True"}, got)
        ' The recovery-required message is the only text shown during this start.
        Assert.Equal({Text(MessageCode.msgError2001)}, Said)
    End Sub

    <Fact>
    Sub Portal_categories_therapies_and_status()
        Dim root As TreeNode = Nothing, got As New List(Of String)
        Start("", Sub(f)
                      Dim lvw As ListView = f.C("lvwTherapies"), status As Object = f.C("picServerStatus")
                      root = f.C("trvCategories").Nodes(0)
                      ' Records the list size, the status Tag with whether its tooltip spans
                      ' several lines, and the client's culture count, all before any filter.
                      got.AddRange({CStr(lvw.Items.Count), CStr(status.Tag & " " & Field(f.Form, "ToolTipInfos").GetToolTip(status).Contains(vbNewLine)), CStr(Main.qhappyClient.CultureCount)})
                      ' Selecting the first category refilters the list, so the items read next
                      ' belong only to that category.
                      root.TreeView.SelectedNode = root.Nodes(0)
                      got.AddRange(lvw.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & i.ImageIndex))
                  End Sub)
        Assert.Equal("Alle Programme", root.Text)
        Assert.Equal({"Entspannung", "Aktivierung", "Hitliste", "Neuheiten", "Ueberarbeitungen"}, root.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        ' all 7 programs, online with the tooltip, 2 cultures; then "Entspannung", the licensed one with picture 1
        Assert.Equal({"7", "1 True", "2", "Abendklang1", "Morgenruhe0", "Stille0", "Tiefe Entspannung0"}, got)
    End Sub

    <Fact>
    Sub Locked_box_is_told_and_nothing_loaded()
        ' Starts at -1 so that a script that never ran fails the assertion instead of passing with
        ' 0.
        Dim nodes As Integer = -1
        Start("--serial 10666", Sub(f) nodes = f.C("trvCategories").Nodes.Count)
        Assert.Equal(0, nodes)
        Assert.Contains(Text(MessageCode.msgError2002), Said)
    End Sub

    <Fact>
    Sub Portal_down_gives_the_offline_layout()
        Dim url As String = portal.Url, layout As String = ""
        ' The fixture's Url is swapped only for this start and put back in Finally, since other
        ' tests share it.
        portal.Url = "http://127.0.0.1:9/"
        Try
            Start("", Sub(f) layout = String.Join(" ", f.C("picServerStatus").Tag, f.C("panelNoTherapies").Visible, f.C("SplitContainerTherapies").Visible, f.C("groupProxy").Enabled))
        Finally
            portal.Url = url
        End Try
        ' Status Tag 0, the no-therapies panel shown and the therapy splitter hidden, while the
        ' proxy group stays enabled.
        Assert.Equal("0 True False True", layout)
    End Sub

    <Fact>
    Sub Therapy_assigned_by_menu_double_click_Enter_and_drag()
        Dim ways() As String = {"menu", "double-click", "Enter", "drag"}, names() As String = {"Morgenruhe", "Stille", "Frischer Start", "Tiefe Entspannung"}
        Dim got As New List(Of String)
        Start("", Sub(f)
                      ' Enter with no therapy selected assigns nothing
                      Dim lvw As ListView = f.C("lvwTherapies")
                      lvw.SelectedItems.Clear()
                      Fire(lvw, "OnKeyPress", New KeyPressEventArgs(ControlChars.Cr))
                      got.Add(CStr(f.Slot(4).UpdateTherapy Is Nothing))
                      For i As Integer = 0 To 3
                          ' Key 4 or 5 selects the slot before each way: i = 0 and 2 use slot 4,
                          ' and i = 1 and 3 use slot 5, so Enter replaces the menu's choice on
                          ' slot 4.
                          f.Key(If(i Mod 2 = 0, "4"c, "5"c))
                          f.Assign(ways(i), names(i))
                          ' Mod binds tighter than +, so this is 4 + (i Mod 2), the slot just
                          ' selected.
                          Dim slot As Object = f.Slot(4 + i Mod 2)
                          got.Add(slot.UpdateTherapy.Name & " " & slot.UpdateStatus.ToString & " " & f.C("panelProgram" & slot.ProgramNumber).ProgramComment1)
                      Next
                  End Sub)
        Assert.Equal({"True"}.Concat(names.Select(Function(n) n & " update " & n)), got)
    End Sub

    <Fact>
    Sub Shown_without_a_box_closes_with_Cancel()
        Dim result As DialogResult
        FormDriver.Drive(Sub()
                             Using f As New formContentHappy
                                 result = f.ShowDialog()
                             End Using
                         End Sub)
        Assert.Equal(DialogResult.Cancel, result)
    End Sub

    <Fact>
    Sub Licence_and_memory_checked_each_way()
        Dim kept As Boolean
        ' recovery plans 1 + 3 + 1 samples for slots 1-3: 1 of 6 left, "Tiefe Entspannung" needs 3
        Start("--capacity 6", Sub(f)
                                  ' Each of the four ways is tried twice: Abendklang is refused
                                  ' with msgError2005, and Tiefe Entspannung with msgError2008
                                  ' filled with 1 and 3.
                                  For Each way As String In {"menu", "double-click", "Enter", "drag"}
                                      f.Assign(way, "Abendklang")
                                      f.Assign(way, "Tiefe Entspannung")
                                  Next
                                  kept = f.Slot(4).UpdateTherapy Is Nothing
                              End Sub)
        Assert.True(kept)
        Dim refused As String() = {Text(MessageCode.msgError2005), Text(MessageCode.msgError2008, "1", "3")}
        ' Said holds the recovery notice followed by the refused pair repeated four times, one
        ' pair per way.
        Assert.Equal({Text(MessageCode.msgError2001)}.Concat(Enumerable.Repeat(refused, 4).SelectMany(Function(r) r)), Said)
    End Sub

    <Fact>
    Sub Slot_deleted_and_reset()
        Dim got As New List(Of String)
        Start("", Sub(f)
                      For Each link As String In {"linkDelete", "linkReset"}
                          f.Assign("menu", "Stille")
                          ' Delete and reset are tried on the same slot, each after Stille is
                          ' assigned again through the menu.
                          f.Click(Field(f.C("panelProgram4"), link))
                          got.Add(f.Slot(4).UpdateStatus.ToString & " " & (f.Slot(4).UpdateTherapy Is Nothing) & " " & f.C("panelProgram4").ProgramComment1 & f.C("panelProgram4").DeleteEnabled)
                      Next
                  End Sub)
        ' Each entry joins the status keep, True for no update therapy, and the empty first
        ' comment followed directly by DeleteEnabled False.
        Assert.Equal({"keep True False", "keep True False"}, got)
    End Sub

    <Fact>
    Sub Slot_selected_with_keys_and_from_the_box_picture()
        Dim got As New List(Of Integer)
        Start("", Sub(f)
                      got.Add(f.Selected)
                      ' Trace: slot 4 is selected at first; key 5 selects 5, a leaves it at 5, 4
                      ' selects 4 and e gives 5; then the picture's link 4 gives 4 and its last
                      ' radio button gives 5.
                      For Each k As Char In "5a4e"
                          f.Key(k)
                          got.Add(f.Selected)
                      Next
                      Dim picture As Control = f.C("panelQBox")
                      f.Click(picture.Controls.OfType(Of LinkLabel).First(Function(l) l.Text = "4"))
                      got.Add(f.Selected)
                      picture.Controls.OfType(Of RadioButton)().Last.Checked = True
                      got.Add(f.Selected)
                  End Sub)
        Assert.Equal({4, 5, 5, 4, 5, 4, 5}, got)
    End Sub

    <Fact>
    Sub Login_refused_logout_and_panels_toggled()
        Dim got As New List(Of Object)
        Start("", Sub(f)
                      got.Add(f.C("panelExLogin").Visible)
                      f.C("txtUser").Text = "anna"
                      f.C("txtAuth").Text = "geheim"
                      ' The login is refused: lnkLogin stays enabled, lnkLogout stays hidden, and
                      ' msgError2012 is the last text told.
                      f.Click("lnkLogin")
                      got.AddRange({f.C("lnkLogin").Enabled, f.C("lnkLogout").Visible})
                      f.Click("lnkLogout")
                      got.Add(f.C("txtUser").Text & " " & f.C("txtAuth").Text)
                      For Each link As String In {"lnkAccount", "lnkSettings", "lnkHelp"}
                          f.Click(link)
                      Next
                      ' After the account, settings and help links are clicked in turn, none of
                      ' the three panels is visible.
                      got.AddRange({f.C("panelLogin").Visible, f.C("panelTabSettings").Visible, f.C("PanelHelp").Visible})
                  End Sub)
        ' the login panel shows, as listed programs need a licence
        Assert.Equal({True, True, False, "anna geheim", False, False, False}, got)
        Assert.Equal(Text(MessageCode.msgError2012), Said.Last)
    End Sub

    <Fact>
    Sub Proxy_needs_address_and_port_and_serves_the_next_connection()
        Dim got As New List(Of Object)
        Start("", Sub(f)
                      Dim use As CheckBox = f.C("chkUseProxy")
                      ' Checked while address and port are empty, the box is unticked again and
                      ' msgError2010 is told, which gives the first False.
                      use.Checked = True
                      got.Add(use.Checked)
                      f.C("txtProxyURL").Text = "proxy.local"
                      f.C("txtProxyPort").Text = "3128"
                      use.Checked = True
                      ' The update button passes the proxy to the service client, joining address
                      ' and port as proxy.local:3128.
                      Fire(f.C("btnUpdConnection"), "OnClick", EventArgs.Empty)
                      got.AddRange({use.Checked, Main.qhappyClient.UseProxySettings, Main.qhappyClient.ProxyUrl})
                  End Sub)
        Assert.Equal({False, True, True, "proxy.local:3128"}, got)
        Assert.Equal({Text(MessageCode.msgError2001), Text(MessageCode.msgError2010)}, Said)
    End Sub

    <Fact>
    Sub Layout_kept_and_settings_reset_at_the_next_start()
        Dim got As New List(Of String), told As String()
        Dim look As Action(Of Ui) = Sub(f) got.Add(String.Join(" ", f.Form.Size, f.Form.Location, f.C("SplitContainerTherapies").SplitterDistance, f.C("PanelHelp").Visible, f.C("txtProxyURL").Text))
        Start("", Sub(f)
                      ' The first run changes size, place, splitter, help panel and proxy address;
                      ' the second run reads them back as got(0).
                      f.Form.Size = New Drawing.Size(1000, 720)
                      f.Form.Location = New Drawing.Point(20, 30)
                      f.C("SplitContainerTherapies").SplitterDistance = 300
                      f.Click("lnkHelp")
                      f.C("txtProxyURL").Text = "proxy.local"
                  End Sub)
        Start("", Sub(f)
                      look(f)
                      ' Ticking reset in the second run gives msgError2028 and the default layout
                      ' at the third start: 900 by 650, splitter 250, help panel shown and an
                      ' empty proxy address.
                      f.C("chkResetSettings").Checked = True
                  End Sub)
        ' Copied now because the next Start clears Said through FormDriver.Drive.
        told = Said.ToArray
        Start("", look)
        Assert.Equal("{Width=1000, Height=720} {X=20,Y=30} 300 False proxy.local", got(0))
        Assert.Matches("^{Width=900, Height=650} {X=\d+,Y=\d+} 250 True $", got(1))
        Assert.Contains(Text(MessageCode.msgError2028), told)
    End Sub

    <Fact>
    Sub Update_writes_the_box_after_the_wait_and_finish_screens()
        Dim state As String = Path.Combine(Path.GetTempPath, "happy-update-" & Guid.NewGuid.ToString("N")), free As New List(Of Integer), loaded As String = ""
        Try
            ' an empty box: recovery fills slots 1-3 ("*" marks it), a therapy dragged onto slot 4
            Assert.Equal({"formWait", "formFinished"}, Start("--state " & state, Sub(f)
                                                                                     f.Assign("drag", "Stille")
                                                                                     f.UpdateBox()
                                                                                 End Sub))
            Assert.Equal({"QBox", "Morgenruhe*", "Tiefe Entspannung*", "Frischer Start*", "Stille", ""}, BoxContent(state))
            ' next start: slot 4 deleted (freeing its sample of the box's 100), the box renamed, recovery from the box menu
            Start("--state " & state, Sub(f)
                                          ' Read before any change: slot 4 as the last run wrote
                                          ' it, and slot 1's existing comment with its recovery
                                          ' mark.
                                          loaded = f.Slot(4).ProgramComment1 & "|" & f.Slot(1).ExistingComment1
                                          ' Free memory is taken before and after deleting slot 4,
                                          ' giving 94, then 95.
                                          free.Add(Fire(f.Form, "calcFreeBoxMemory", 0))
                                          f.Click(Field(f.C("panelProgram4"), "linkDelete"))
                                          free.Add(Fire(f.Form, "calcFreeBoxMemory", 0))
                                          f.C("txtBoxName").Text = "Anna"
                                          ' The box picture's first menu item starts recovery;
                                          ' msgError2022 is the only text told during this run.
                                          f.C("panelQBox").ContextMenuStrip.Items(0).PerformClick()
                                          f.UpdateBox()
                                      End Sub)
            Assert.Equal("Stille|Morgenruhe*", loaded)
            Assert.Equal({94, 95}, free)
            Assert.Equal({Text(MessageCode.msgError2022)}, Said)
            ' The renamed box keeps the recovered slots 1 to 3 and now has slots 4 and 5 empty.
            Assert.Equal({"Anna", "Morgenruhe*", "Tiefe Entspannung*", "Frischer Start*", "", ""}, BoxContent(state))
        Finally
            File.Delete(state)
        End Try
    End Sub

    <Fact>
    Sub Info_site_help_links_usage_info_and_box_info()
        Start("", Sub(f)
                      f.Assign("menu", "Morgenruhe")
                      CType(f.C("lvwTherapies"), ListView).ContextMenuStrip.Items(1).PerformClick()
                      For Each link As String In {"linkZalmenoHappySite", "linkMyBoxHelp", "lnkHelpAccount"}
                          f.Click(link)
                      Next
                      ' Alt is held around the click on the box label, which shows the box info as
                      ' the last text told.
                      Hold(Keys.Menu, True)
                      Fire(f.C("lblZalmenoBox"), "OnClick", EventArgs.Empty)
                      Hold(Keys.Menu, False)
                  End Sub, usage:=True)
        ' the usage info dialog, shown until its checkbox is ticked
        Assert.Equal(1, usageShown)
        Assert.False(Settings()("message_usagerate"))
        ' Mono 6.8's Process.Start(url) never reaches xdg-open ("Cannot find the specified file"): the info site
        ' ignores it, each help link tells it
        Assert.Equal(3, Said.Where(Function(m) m.StartsWith(Text(MessageCode.msgUnexpected))).Count)
        ' The box info lists the serial number, one more line, the type, and then exactly five
        ' slot lines.
        Assert.Matches("Seriennummer: 10000001\r?\n.*\r?\nType: Enduser Box \(Happy Box\)\r?\nProgramme:\r?\n(Programmplatz \d: .*\r?\n){5}", Said.Last)
    End Sub
End Class
