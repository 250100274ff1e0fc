' Handles the events of a form where a user signs in to a remote service, picks therapies from a
' list and assigns them to the program slots of a connected box, then writes those changes into
' the box data. TryUserLogin produces a UserLogin that replaces cUserLogin, and UpdateLoginPanel
' redraws the login controls from it; LicenseValidForSelection reads that same object whenever a
' therapy is chosen. Choosing a therapy by Enter or double-click checks free sample memory through
' calcFreeBoxMemory and only marks the selected slot in cBoxPrograms for update.
' lnkUpdateQBox_Click later downloads each marked therapy's content, decodes it into samples in
' qBox.data and sets DialogResult to Yes. The handlers share cUserLogin, cBoxPrograms, cTherapies,
' qBox and the drag fields set by the list's mouse events.
Imports System.IO
Imports zalmeno.happy.ServiceClient
Imports zalmeno.QBox
Imports zalmeno.QBox.QBox30
Imports zalmeno.QBox.QBox30.QBoxCommands

Imports zalmeno
Imports System.Security.Cryptography


Partial Public Class formContentHappy
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a UserLogin from the typed name and authentication and asks the service for its
    ''' status only when LoginDataSet is true. The caller always gets an object back: the service's
    ''' answer, or a fresh local one when the service returns Nothing or the data was not set.
    ''' ShowMsg only decides whether failure messages appear; the returned object is the same either
    ''' way.
    ''' </summary>
    Private Function TryUserLogin(ByVal UserName As String, ByVal UserAuth As String, ByVal ShowMsg As Boolean) As UserLogin

        Dim lv_UserLogin As New UserLogin(UserName, UserAuth)
        If lv_UserLogin.LoginDataSet Then
            ' The link stays disabled when this method returns; UpdateLoginPanel, called right
            ' after by the click handler, re-enables it in the logged-out layout.
            lnkLogin.Enabled = False
            ' StatusPanel(True) and StatusPanel(False) bracket the blocking service request.
            StatusPanel(True)
            lv_UserLogin = qhappyClient.RequestLoginStatus(lv_UserLogin.UserName, lv_UserLogin.UserAuthentication, 1)
            StatusPanel(False)
            If lv_UserLogin Is Nothing Then
                If ShowMsg Then
                    msgHandler.ShowMessage(MessageManager.MessageCode.msgError2011, , , , 100)
                End If
                ' Replacing Nothing with an object built from the same inputs lets
                ' UpdateLoginPanel read cUserLogin.ValidLogin without a Nothing check.
                lv_UserLogin = New UserLogin(UserName, UserAuth)

            Else
                If ShowMsg Then
                    ' Only the states listed here produce a message; any other LoginState, and a
                    ' valid login whose SubscriptionState is none of locked, notfound or expired,
                    ' returns with no message.
                    Select Case lv_UserLogin.LoginState
                        Case UserLogin.LogStates.password_unknown
                            'Unknown User Password
                            msgHandler.ShowMessage(MessageManager.MessageCode.msgError2016, , , , 100)
                        Case UserLogin.LogStates.user_deleted
                            'User Is Deleted
                            msgHandler.ShowMessage(MessageManager.MessageCode.msgError2017, , , , 100)
                        Case UserLogin.LogStates.valid
                            Select Case lv_UserLogin.SubscriptionState
                                Case zalmeno.happy.ServiceClient.UserLogin.SubscriptionStates.locked
                                    'User locked
                                    msgHandler.ShowMessage(MessageManager.MessageCode.msgError2013, , , , 100)
                                Case zalmeno.happy.ServiceClient.UserLogin.SubscriptionStates.notfound
                                    'Subscription Error
                                    msgHandler.ShowMessage(MessageManager.MessageCode.msgError2014, , , , 100)
                                Case zalmeno.happy.ServiceClient.UserLogin.SubscriptionStates.expired
                                    'Subscription expired
                                    msgHandler.ShowMessage(MessageManager.MessageCode.msgError2015, , , , 100)
                            End Select
                        Case UserLogin.LogStates.user_invalid
                            'User Name is invalid or cant be found
                            msgHandler.ShowMessage(MessageManager.MessageCode.msgError2012, , , , 100)
                    End Select


                End If
            End If
        Else
            ' LoginDataSet was false, so no request was sent and the unsent object built above is
            ' returned.
            If ShowMsg Then
                msgHandler.ShowMessage(MessageManager.MessageCode.msgError2019, , , , 100)
            End If

        End If

        Return lv_UserLogin

    End Function

    ''' <summary>
    ''' Switches between two layouts according to cUserLogin.ValidLogin, so it must run after every
    ''' assignment to cUserLogin. Logged in shows the user name, subscription end date and a logout
    ''' link; logged out shows the entry fields, prefilled from cUserLogin.
    ''' </summary>
    Private Sub UpdateLoginPanel()


        If cUserLogin.ValidLogin Then

            txtUser.Visible = False
            lblAuth.Visible = False
            txtAuth.Visible = False
            lnkLogin.Visible = False
            lblUser.Text = My.Resources.lblUser + " " + cUserLogin.UserName
            lblUser.Visible = True
            ' Places the subscription label 6 pixels below lblUser, so it follows lblUser's actual
            ' height.
            lblSubscriptionState.Location = New Point(lblUser.Location.X, lblUser.Location.Y + lblUser.Height + 6)
            lblSubscriptionState.Text = My.Resources.LicenseLimit + " " + cUserLogin.SubscriptionValidTo.ToShortDateString()
            ' Zero or negative days left turn the label red, otherwise green; the tooltip text is
            ' built the same way in both branches. For example SubscriptionDaysLeft = 0 gives a
            ' red label whose tooltip ends in "0".
            If cUserLogin.SubscriptionDaysLeft <= 0 Then
                lblSubscriptionState.ForeColor = Drawing.Color.Red
                ToolTipInfos.SetToolTip(lblSubscriptionState, My.Resources.LicenseDaysOpen + " " + cUserLogin.SubscriptionDaysLeft.ToString())
            Else
                ToolTipInfos.SetToolTip(lblSubscriptionState, My.Resources.LicenseDaysOpen + " " + cUserLogin.SubscriptionDaysLeft.ToString())
                lblSubscriptionState.ForeColor = Color.Green
            End If
            lblSubscriptionState.Visible = True
            ' The logout link takes the position of the login link, which is hidden in this
            ' layout.
            lnkLogout.Location = lnkLogin.Location
            panelLogin.Enabled = True
            lnkLogout.Visible = True
            lnkLogout.Enabled = True

        Else

            lblSubscriptionState.Visible = False
            ' Clearing the tooltip keeps the previous account's days-left text from appearing on
            ' the hidden label.
            ToolTipInfos.SetToolTip(lblSubscriptionState, "")
            lnkLogout.Visible = False
            lblUser.Text = My.Resources.lblUser
            lblUser.Visible = True
            ' Refilling the fields from cUserLogin means that after a logout the previous name and
            ' authentication are shown again and can be resent with one click.
            txtUser.Text = cUserLogin.UserName
            txtUser.Visible = True
            txtAuth.Text = cUserLogin.UserAuthentication
            lblAuth.Visible = True
            txtAuth.Visible = True
            lnkLogin.Visible = True
            lnkLogin.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' The result of TryUserLogin replaces cUserLogin in every case, so a failed attempt also
    ''' discards any earlier login state.
    ''' </summary>
    Private Sub lnkLogin_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkLogin.LinkClicked

        Cursor = Cursors.WaitCursor
        lnkLogin.Enabled = False
        cUserLogin = TryUserLogin(txtUser.Text, txtAuth.Text, True)
        UpdateLoginPanel()
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Logout makes no service call: cUserLogin is replaced by an object built locally from the
    ''' same name and authentication, and UpdateLoginPanel shows whichever layout that object's
    ''' ValidLogin selects.
    ''' </summary>
    Private Sub lnkLogout_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkLogout.LinkClicked
        lnkLogout.Enabled = False
        cUserLogin = New UserLogin(cUserLogin.UserName, cUserLogin.UserAuthentication)
        UpdateLoginPanel()
    End Sub

    ''' <summary>
    ''' Toggles the account panel on each click.
    ''' </summary>
    Private Sub lnkAccount_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkAccount.LinkClicked
        If panelLogin.Visible Then
            panelLogin.Visible = False

        Else
            panelLogin.Visible = True

        End If
    End Sub

    ''' <summary>
    ''' Toggles the settings panel on each click.
    ''' </summary>
    Private Sub lnkSettings_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkSettings.LinkClicked
        If panelTabSettings.Visible Then
            panelTabSettings.Visible = False
        Else
            panelTabSettings.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Enter on the therapy list assigns the selected therapy to the currently selected box
    ''' program. cTherapies is indexed from 1, so list item 0 maps to therapy 1, item 4 to therapy
    ''' 5.
    ''' </summary>
    Private Sub lvwTherapies_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lvwTherapies.KeyPress

        If e.KeyChar = Microsoft.VisualBasic.ControlChars.Cr Then
            If lvwTherapies.SelectedItems.Count > 0 AndAlso Not cTherapies Is Nothing Then
                Dim therapyNumber As Integer = lvwTherapies.SelectedItems.Item(0).Index + 1
                Dim lv_TherapyItem As TherapyItem = cTherapies(therapyNumber)
                If Not lv_TherapyItem Is Nothing And Not cBoxPrograms.SelectedProgram Is Nothing Then

                    ' The license check runs before the memory check, so an obligatory therapy
                    ' without a valid login stops here and leaves the slot unchanged.
                    If Not LicenseValidForSelection(lv_TherapyItem) Then
                        msgHandler.ShowMessage(MessageManager.MessageCode.msgError2005, , , , 104)
                        Exit Sub
                    End If

                    ' Passing the selected slot's number excludes that slot from the sum, so its
                    ' current or planned contents do not count against the new therapy. With
                    ' maxSampleCount 1000 and the other slots needing 600, FreeMem is 400: a
                    ' 450-sample therapy is refused, a 400-sample one is accepted because the test
                    ' is strictly less-than.
                    Dim FreeMem As Integer = calcFreeBoxMemory(cBoxPrograms.SelectedProgram.ProgramNumber)
                    If FreeMem < lv_TherapyItem.SampleCount Then
                        msgHandler.ShowMessage(MessageManager.MessageCode.msgError2008, , FreeMem.ToString, lv_TherapyItem.SampleCount.ToString, 104)
                    Else
                        ' Only marks the slot; nothing reaches qBox.data until lnkUpdateQBox_Click
                        ' runs. ProgramComment2 is cleared so no text from the slot's previous
                        ' program stays with the new one.
                        With cBoxPrograms.SelectedProgram
                            .UpdateTherapy = lv_TherapyItem
                            .ProgramComment1 = lv_TherapyItem.Name
                            .ProgramComment2 = ""
                            .UpdateStatus = ProgramItem.UpdateProgramStatus.update
                        End With
                    End If
                End If
            End If
            ' Enter is consumed whether or not a therapy was assigned.
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' A drag starts only while the left button is held and the pointer has left the rectangle
    ''' recorded in MouseDown; an empty rectangle, set by MouseUp or by pressing on empty space,
    ''' suppresses it.
    ''' </summary>
    Private Sub lvwTherapies_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwTherapies.MouseMove

        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            If _dragBoxFromMouseDown <> Rectangle.Empty And Not _dragBoxFromMouseDown.Contains(e.X, e.Y) Then
                Try
                    If lvwTherapies.SelectedIndices.Count > 0 And Not _ItemUnderMouseToDrag Is Nothing Then
                        ' Forces the selection to the item under the mouse, so the selected item
                        ' and the dragged item match.
                        If lvwTherapies.SelectedIndices.Item(0) <> _ItemUnderMouseToDrag.Index Then
                            lvwTherapies.SelectedIndices.Clear()
                            lvwTherapies.SelectedIndices.Add(_ItemUnderMouseToDrag.Index)
                        End If
                    End If
                    ' The ListViewItem itself is the drag payload, offered as Copy; any exception
                    ' from the drag is swallowed.
                    lvwTherapies.DoDragDrop(_ItemUnderMouseToDrag, DragDropEffects.Copy)
                Catch ex As Exception

                End Try

            End If
        End If

    End Sub

    Private Sub lvwTherapies_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwTherapies.MouseDown

        ' Records the item under the pointer and a rectangle of SystemInformation.DragSize centred
        ' on it. If DragSize were 4 by 4, a press at (100, 50) gives a rectangle from (98, 48);
        ' Rectangle.Contains excludes the right edge, so moving to x = 102 starts the drag.
        _ItemUnderMouseToDrag = lvwTherapies.GetItemAt(e.X, e.Y)
        If Not _ItemUnderMouseToDrag Is Nothing Then
            Dim dragSize As Size = SystemInformation.DragSize
            _dragBoxFromMouseDown = New Rectangle(New Point(e.X - (dragSize.Width \ 2), e.Y - (dragSize.Height \ 2)), dragSize)
        Else
            _dragBoxFromMouseDown = Rectangle.Empty
        End If

    End Sub

    Private Sub lvwTherapies_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwTherapies.MouseUp

        ' Clearing the rectangle on release keeps a later move with the button down from starting
        ' a drag from an old press.
        _dragBoxFromMouseDown = Rectangle.Empty

    End Sub

    Private Sub lvwTherapies_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwTherapies.MouseClick

    End Sub

    ''' <summary>
    ''' Left double-click follows the same path as Enter: license check, memory check that excludes
    ''' the selected slot, then marking the slot for update.
    ''' </summary>
    Private Sub lvwTherapies_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwTherapies.MouseDoubleClick

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Not lvwTherapies.SelectedItems.Item(0) Is Nothing And Not cTherapies Is Nothing Then
                Dim therapyNumber As Integer = lvwTherapies.SelectedItems.Item(0).Index + 1
                Dim lv_TherapyItem As TherapyItem = cTherapies(therapyNumber)
                If Not lv_TherapyItem Is Nothing And Not cBoxPrograms.SelectedProgram Is Nothing Then

                    If Not LicenseValidForSelection(lv_TherapyItem) Then
                        msgHandler.ShowMessage(MessageManager.MessageCode.msgError2005, , , , 102)
                        Exit Sub
                    End If

                    Dim FreeMem As Integer = calcFreeBoxMemory(cBoxPrograms.SelectedProgram.ProgramNumber)
                    If FreeMem < lv_TherapyItem.SampleCount Then
                        msgHandler.ShowMessage(MessageManager.MessageCode.msgError2008, , FreeMem.ToString, lv_TherapyItem.SampleCount.ToString, 103)
                    Else

                        With cBoxPrograms.SelectedProgram
                            .UpdateTherapy = lv_TherapyItem
                            .ProgramComment1 = lv_TherapyItem.Name
                            .ProgramComment2 = ""
                            .UpdateStatus = ProgramItem.UpdateProgramStatus.update
                        End With
                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Only the obligatory license type needs a valid login; every other license type returns True
    ''' regardless of login state.
    ''' </summary>
    Private Function LicenseValidForSelection(ByVal lv_TherapyItem As TherapyItem) As Boolean

        If lv_TherapyItem.License = TherapyItem.LicenseType.obligatory Then
            If cUserLogin.ValidLogin Then
                Return True
            End If
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Redraws the form for service availability. Online shows the therapy library and locks the
    ''' proxy settings; offline still shows the library when cCategories was already loaded,
    ''' otherwise shows the no-therapies panel, and unlocks the proxy group so the connection can be
    ''' changed. The login block appears only when _loginRequired is set.
    ''' </summary>
    Private Sub ServiceClient_AvailableStatusChanged(ByVal available As Boolean)

        If available Then
            picServerStatus.Image = My.Resources.Web
            ' Tag holds "1" for online and "0" for offline, alongside the image.
            picServerStatus.Tag = "1"
            TabPageConnection.ImageKey = "Web.ico"
            panelNoTherapies.Visible = False
            SplitContainerTherapies.Visible = True
            panelLibaryTop.Enabled = True
            groupProxy.Enabled = False
        Else
            picServerStatus.Image = My.Resources.NoWeb
            picServerStatus.Tag = "0"
            TabPageConnection.ImageKey = "Attention.ico"
            If cCategories Is Nothing Then
                SplitContainerTherapies.Visible = False
                panelLibaryTop.Enabled = False
                panelNoTherapies.Visible = True
            Else
                SplitContainerTherapies.Visible = True
                panelLibaryTop.Enabled = True
                panelNoTherapies.Visible = False
            End If
            groupProxy.Enabled = True
        End If

        If _loginRequired Then
            panelSpace.Visible = True
            panelExLogin.Visible = True
            lnkHelpAccount.Visible = False
            UpdateLoginPanel()
            ' When logged out the login panel follows availability; when logged in it keeps the
            ' Enabled = True that UpdateLoginPanel just set.
            If Not cUserLogin.ValidLogin Then
                If Not available Then
                    panelLogin.Enabled = False
                Else
                    panelLogin.Enabled = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enables the controls as soon as the text differs from qBox.Name. The text is not trimmed
    ''' here, unlike in lnkUpdateQBox_Click, so trailing spaces alone count as a change.
    ''' </summary>
    Private Sub txtBoxName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBoxName.TextChanged

        If txtBoxName.Text.CompareTo(qBox.Name) <> 0 Then
            ControlEnable()
        End If

    End Sub

    ''' <summary>
    ''' Applies every pending slot change to qBox.data, shared by the text link and the image link.
    ''' Pre-checks run first (service connection, total memory, licenses), then each slot is
    ''' deleted, downloaded and decoded, or left alone. Success is reported through DialogResult =
    ''' Yes; failure restores the busy UI.
    ''' </summary>
    Private Sub lnkUpdateQBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkUpdateQBox.Click, _
                                              lnkImgUpdateQBox.Click

        Dim lv_programData As signedSampleMetaData = Nothing
        Dim RequestError As Boolean = False
        Dim cProgramData5ec As file5ec
        Dim cProgramData5ee As file5ee

        logger.Debug("Try box update")

        ' The box name is updated only when the trimmed text differs.
        If txtBoxName.Text.Trim.CompareTo(qBox.Name) <> 0 Then
            qBox.Name = txtBoxName.Text.Trim
        End If

        ' The write loop runs whenever Changed holds, but the connection, memory and license
        ' pre-checks run only when Changed(True) also holds.
        If cBoxPrograms.Changed Then
            If cBoxPrograms.Changed(True) Then
                ' Leaving here re-enables panelUpdateQbox but skips the final branch, so
                ' StatusPanel and the cursor are not touched.
                If qhappyClient.InitServiceConnection(True) <> zalmeno.happy.ServiceClient.ClientConnectionState.ServiceConnected Then
                    msgHandler.ShowMessage(MessageManager.MessageCode.msgError2007, , , , 100)
                    RequestError = True
                    panelUpdateQbox.Enabled = True
                    logger.Debug("Cancel box update: service connection error")
                    Exit Sub
                End If

                ' Slots are numbered from 1, so 0 excludes no slot and the result covers the whole
                ' planned layout. Keeping 600 samples and updating with 500 against a
                ' maxSampleCount of 1000 gives -100 and cancels; exactly 0 passes.
                Dim FreeMem As Integer = calcFreeBoxMemory(0)
                If FreeMem < 0 Then
                    msgHandler.ShowMessage(MessageManager.MessageCode.msgError2027, , , , 100)
                    RequestError = True
                    logger.Debug("Cancel box update: not enough box memory available")
                    Exit Sub
                End If

                ' Without a valid login, any slot marked for update with an obligatory therapy
                ' cancels the whole update before any download. ProgramList is keyed by the slot
                ' number as a string.
                If Not cUserLogin.ValidLogin Then
                    For i As Integer = 1 To cBoxPrograms.ProgramCount
                        If cBoxPrograms.ProgramList(i.ToString).UpdateStatus = ProgramItem.UpdateProgramStatus.update Then
                            Dim pItem As ProgramItem = cBoxPrograms.ProgramList(i.ToString)
                            If Not pItem.UpdateTherapy Is Nothing Then
                                If pItem.UpdateTherapy.License = TherapyItem.LicenseType.obligatory Then
                                    msgHandler.ShowMessage(MessageManager.MessageCode.msgError2006, , , , 100)
                                    RequestError = True
                                    logger.Debug("Cancel box update: valid login required")
                                    Exit Sub
                                End If
                            End If
                        End If
                    Next
                End If

            End If

            ' Busy UI. It is restored by the exception path and the RequestError branch; on
            ' success DialogResult is set instead.
            StatusPanel(True)
            Cursor = Cursors.WaitCursor
            panelUpdateQbox.Enabled = False
            Dim BoxProgramIndex As Integer
            For i As Integer = 1 To cBoxPrograms.ProgramCount
                Dim cProgramm As ProgramItem = cBoxPrograms.ProgramList(i.ToString)
                ' ProgramNumber is 1-based while qBox.data.program is indexed from 0.
                BoxProgramIndex = cProgramm.ProgramNumber - 1
                lv_programData = Nothing
                If cProgramm.UpdateStatus = ProgramItem.UpdateProgramStatus.delete Then
                    qBox.data.program(BoxProgramIndex) = Nothing
                ElseIf cProgramm.UpdateStatus = ProgramItem.UpdateProgramStatus.update Then

                    If Not cProgramm.UpdateTherapy Is Nothing Then
                        ' Content is downloaded only now, per marked slot, with the user's
                        ' credentials, the therapy number and the box serial number; only Content
                        ' is copied into the existing TherapyItem.
                        cProgramm.UpdateTherapy.Content = qhappyClient.RequestTherapyData(cUserLogin.UserName, cUserLogin.UserAuthentication, cProgramm.UpdateTherapy.Number, qBox.serialNumber).Content
                        ' An empty or invalid download stops the loop with RequestError set, so
                        ' DialogResult is not set. Slots processed earlier in this loop stay
                        ' changed in qBox.data.
                        If cProgramm.UpdateTherapy.ContentLength > 0 And cProgramm.UpdateTherapy.ContentValid Then
                            ' The stream is sized to the content, filled, then rewound so the
                            ' loader reads from the first byte.
                            Dim s As New MemoryStream(cProgramm.UpdateTherapy.ContentLength)


                            Try

                                s.Write(cProgramm.UpdateTherapy.Content, 0, cProgramm.UpdateTherapy.ContentLength)
                                s.Seek(0, SeekOrigin.Begin)
                                ' Two content types are decoded; for any other ContentType nothing
                                ' is written and lv_programData stays Nothing, so the slot keeps
                                ' its old data.
                                If cProgramm.UpdateTherapy.ContentType = TherapyData.ProgramContentType.content5ec Then
                                    cProgramData5ec = file5ec.loadFromStream(s, False)
                                    If Not cProgramData5ec Is Nothing Then
                                        ' The slot is cleared only after a successful load, so add
                                        ' starts from an empty program; a failed load leaves the
                                        ' old program in place.
                                        qBox.data.program(BoxProgramIndex) = Nothing
                                        lv_programData = cProgramData5ec.metaData
                                        ' A 5ec container holds several samples, each appended to
                                        ' the same slot.
                                        For Each sampleObj As sample In cProgramData5ec.samples
                                            qBox.data.add(BoxProgramIndex, sampleObj)
                                        Next
                                    Else
                                        ' A failed decode shows a message but does not set
                                        ' RequestError, so the loop goes on with the next slot.
                                        msgHandler.ShowMessage(MessageManager.MessageCode.msgError2009, , cProgramm.UpdateTherapy.Number.ToString, cProgramm.ProgramNumber.ToString, 101)
                                        logger.Error("Program sample data invalid - Program ID:" & cProgramm.UpdateTherapy.Number.ToString)
                                    End If
                                ElseIf cProgramm.UpdateTherapy.ContentType = TherapyData.ProgramContentType.content5ee Then
                                    cProgramData5ee = file5ee.loadFromStream(s, False)
                                    If Not cProgramData5ee Is Nothing Then
                                        qBox.data.program(BoxProgramIndex) = Nothing
                                        lv_programData = cProgramData5ee.sample.metaData
                                        ' A 5ee container holds one sample; an empty or whitespace
                                        ' comment1 is filled with the therapy name.
                                        If cProgramData5ee.sample.metaData.comment1.TrimEnd.Length <= 0 Then
                                            cProgramData5ee.sample.metaData.comment1 = cProgramm.UpdateTherapy.Name
                                        End If
                                        ' Every 5ee sample gets the duration 3600 before it is
                                        ' added to the slot.
                                        cProgramData5ee.sample.metaData.duration = 3600
                                        qBox.data.add(BoxProgramIndex, cProgramData5ee.sample)
                                    Else
                                        msgHandler.ShowMessage(MessageManager.MessageCode.msgError2009, , cProgramm.UpdateTherapy.Number.ToString, cProgramm.ProgramNumber.ToString, 102)
                                        logger.Error("Error prcessing program sample data - Program ID:" & cProgramm.UpdateTherapy.Number.ToString)
                                    End If
                                End If

                            Catch ex As Exception

                                ' Any exception clears the slot and the downloaded content. An
                                ' EndOfStreamException is reported as bad data and the loop
                                ' continues; every other exception restores the UI and is
                                ' rethrown, ending the handler.
                                qBox.data.program(BoxProgramIndex) = Nothing
                                lv_programData = Nothing
                                cProgramm.UpdateTherapy.Content = Nothing
                                logger.ErrorException("Exception on processing program sample data", ex)
                                If TypeOf (ex) Is EndOfStreamException Then
                                    msgHandler.ShowMessage(MessageManager.MessageCode.msgError2009, , cProgramm.UpdateTherapy.Number.ToString, cProgramm.ProgramNumber.ToString, 103)
                                Else
                                    StatusPanel(False)
                                    Cursor = Cursors.Default
                                    ControlEnable()
                                    Throw
                                End If


                            Finally
                                ' Disposing here and clearing both decoded objects means the next
                                ' slot never sees a previous slot's file.
                                s.Dispose()
                                s = Nothing
                                cProgramData5ec = Nothing
                                cProgramData5ee = Nothing
                            End Try

                            ' Metadata is copied only after a successful decode. comment1 always
                            ' becomes the therapy name, replacing whatever the file carried, and
                            ' the file's duration goes into the slot's pauseDuration.
                            If Not lv_programData Is Nothing Then
                                lv_programData.comment1 = cProgramm.UpdateTherapy.Name
                                qBox.data.program(BoxProgramIndex).metaData.comment1 = lv_programData.comment1
                                qBox.data.program(BoxProgramIndex).metaData.comment2 = lv_programData.comment2
                                qBox.data.program(BoxProgramIndex).metaData.fingerprint = lv_programData.fingerprint
                                qBox.data.program(BoxProgramIndex).metaData.lastmod = lv_programData.lastmod
                                qBox.data.program(BoxProgramIndex).metaData.serial = lv_programData.serial
                                qBox.data.program(BoxProgramIndex).metaData.pauseDuration = lv_programData.duration
                                ' The slot's names, as LoadExistingBoxData reads them back.
                                qBox.data.program(BoxProgramIndex).comment1 = cProgramm.ProgramComment1
                                qBox.data.program(BoxProgramIndex).comment2 = cProgramm.ProgramComment2
                                logger.Debug("Set box update program #" & cProgramm.ProgramNumber.ToString & " - " & cProgramm.UpdateTherapy.Name & ": OK")
                            End If
                        Else
                            ' Clearing Content drops the rejected download before the loop stops.
                            cProgramm.UpdateTherapy.Content = Nothing
                            msgHandler.ShowMessage(MessageManager.MessageCode.msgError2021, , , , 100)
                            RequestError = True
                            logger.Debug("Cancel box update: load program sample data failed")
                            Exit For
                        End If
                    Else
                        ' A slot marked for update with no therapy is reported but does not set
                        ' RequestError; the loop continues.
                        msgHandler.ShowMessage(MessageManager.MessageCode.msgError2026, , cProgramm.ProgramNumber.ToString, , 100)
                        logger.Debug("Internal application error: cannot update box program '" & cProgramm.ProgramNumber.ToString & "' because update object item is not defined")
                    End If
                End If

            Next

        End If
        ' DialogResult becomes Yes whenever RequestError is false: also when nothing had changed,
        ' and when a slot failed to decode or hit an EndOfStreamException.
        If Not RequestError Then
            logger.Debug("Do box update")
            Me.DialogResult = DialogResult.Yes
        Else
            StatusPanel(False)
            Cursor = Cursors.Default
            ControlEnable()
        End If

    End Sub

    ''' <summary>
    ''' The proxy box can stay checked only when both URL and port are non-blank after trimming.
    ''' Unchecking it here raises this handler again, which then does nothing.
    ''' </summary>
    Private Sub chkUseProxy_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseProxy.CheckedChanged

        If chkUseProxy.Checked Then
            If txtProxyURL.Text.Trim.Length = 0 Or txtProxyPort.Text.Trim.Length = 0 Then
                msgHandler.ShowMessage(MessageManager.MessageCode.msgError2010, , , , 100)
                chkUseProxy.Checked = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the resource URL with the shell's default handler; any failure is shown as an
    ''' unexpected-error message.
    ''' </summary>
    Private Sub lnkHelpAccount_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkHelpAccount.LinkClicked
        Try
            Process.Start(My.Resources.string108_UrlHappySite)
        Catch ex As Exception
            msgHandler.ShowMessage(MessageManager.MessageCode.msgUnexpected, , ex.Message, , 102)
            Exit Sub
        End Try
    End Sub

    Private Sub lnkHelp_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkHelp.LinkClicked

        If PanelHelp.Visible Then
            PanelHelp.Visible = False
        Else
            PanelHelp.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Alt-click (without Shift) on the label or image shows a status dialog with serial number,
    ''' firmware version, box type and each slot's existing comments; Shift-click does nothing. The
    ''' slot lines come from the current contents (ExistingComment), not from pending updates.
    ''' </summary>
    Private Sub lblZalmenoBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblZalmenoBox.Click, _
                                            picRecovery.Click

        If (System.Windows.Forms.Control.ModifierKeys And Keys.Shift) Then
        ElseIf (System.Windows.Forms.Control.ModifierKeys And Keys.Alt) Then
            Dim msgTxt As String
            msgTxt = "Box Status:" & vbCrLf
            msgTxt += "Seriennummer: " & qBox.serialNumber & vbCrLf
            Dim fwversion As String = qBox.fwversion
            ' The firmware line is left out when the box reports no version.
            If fwversion.Length > 0 Then
                msgTxt += "Firmware Version: " & fwversion & vbCrLf
            End If
            ' fwversion is reused here to build the type line.
            fwversion = "Type: "
            Select Case qBox.functionType
                Case QBoxFunctionType.enduser
                    fwversion += "Enduser Box (Happy Box)"
                Case QBoxFunctionType.medical
                    fwversion += "Medical Box (ZalmenoBox 3)"
                Case QBoxFunctionType.pollen
                    fwversion += "Pollenbox)"
                Case QBoxFunctionType.testbox
                    fwversion += "ZalmenoBox T"
                ' A raw value of the enum with no named case above gets its own label.
                Case CType(254, QBoxFunctionType)
                    fwversion += "ZalmenoBox S"
                Case Else
                    fwversion += "<unbekannt> (" & qBox.functionType.ToString & ")"
            End Select
            msgTxt += fwversion & vbCrLf
            fwversion = ""

            msgTxt += "Programme:" & vbCrLf
            Dim pItem As ProgramItem
            For i As Integer = 1 To cBoxPrograms.ProgramCount
                msgTxt += "Programmplatz " & i.ToString & ": "
                pItem = cBoxPrograms.ProgramList(i.ToString)
                ' A slot shows its existing comments only when its CurrentStatus is used; every
                ' other slot shows the empty-slot text.
                If pItem.CurrentStatus = ProgramItem.CurrentProgramStatus.used Then
                    msgTxt += pItem.ExistingComment1 + " [" + pItem.ExistingComment2 + "]" & vbCrLf
                Else
                    msgTxt += "<leer>" & vbCrLf
                End If
            Next
            MessageBox.Show(msgTxt, "Zalmeno Box", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If

    End Sub

    ''' <summary>
    ''' Centres the form on the primary screen: (screen size - form size) / 2. A 1920-pixel screen
    ''' and an 800-pixel form give 560; 1921 gives 560.5, which CInt rounds to the even 560. Full
    ''' screen bounds are used, not the working area, and any exception leaves the location as it
    ''' was.
    ''' </summary>
    Private Sub centerWindow()

        Dim iScreen_Width As Integer
        Dim iScreen_Height As Integer
        Dim iForm_Left As Integer
        Dim iForm_Top As Integer
        Try
            iScreen_Width = Screen.PrimaryScreen.Bounds.Width
            iScreen_Height = Screen.PrimaryScreen.Bounds.Height
            iForm_Left = iScreen_Width - Width
            iForm_Top = iScreen_Height - Height
            iForm_Left = CInt(iForm_Left / 2)
            iForm_Top = CInt(iForm_Top / 2)
            Location = New Point(iForm_Left, iForm_Top)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns maxSampleCount minus the samples the box would hold after the pending update,
    ''' skipping slot excludeProgramm; 0 skips none. Keep slots count their current samples, update
    ''' slots their therapy's SampleCount, and deleted or other slots count nothing. The result can
    ''' be negative, which the callers treat as not enough memory.
    ''' </summary>
    Private Function calcFreeBoxMemory(ByVal excludeProgramm As Integer) As Integer

        Dim MemoryNeeded As Integer = 0
        calcFreeBoxMemory = 0

        For i As Integer = 1 To cBoxPrograms.ProgramCount
            If i <> excludeProgramm Then
                Dim cProgramItem As ProgramItem = cBoxPrograms.ProgramList(i.ToString)

                If Not cProgramItem Is Nothing Then
                    If cProgramItem.UpdateStatus = ProgramItem.UpdateProgramStatus.keep Then
                        ' For kept slots the current sample count is read from qBox.data at
                        ' ProgramNumber - 1.
                        MemoryNeeded += qBox.data.program(cProgramItem.ProgramNumber - 1).sampleCount
                    ElseIf cProgramItem.UpdateStatus = ProgramItem.UpdateProgramStatus.update Then
                        ' An update slot with no therapy assigned adds nothing.
                        If Not cProgramItem.UpdateTherapy Is Nothing Then
                            MemoryNeeded += cProgramItem.UpdateTherapy.SampleCount
                        End If
                    End If
                End If
            End If
        Next

        calcFreeBoxMemory = qBox.maxSampleCount - MemoryNeeded

    End Function

    ''' <summary>
    ''' Opens the same resource URL as lnkHelpAccount; failures are shown as an unexpected-error
    ''' message.
    ''' </summary>
    Private Sub linkZalmenoHappySite_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles linkZalmenoHappySite.LinkClicked

        Try
            Process.Start(My.Resources.string108_UrlHappySite)
        Catch ex As Exception
            msgHandler.ShowMessage(MessageManager.MessageCode.msgUnexpected, , ex.Message, , 103)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' When the active control is not exactly a TextBox, each Case maps two character codes to
    ''' slots 1 to 5 and selects that slot. GetType().Equals checks the exact type, so controls
    ''' derived from TextBox still get the shortcut.
    ''' </summary>
    Private Sub formContentHappy_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        Dim programNumber As Integer = 0

        If Not Me.ActiveControl.GetType().Equals(GetType(TextBox)) Then

            Select Case e.KeyChar
                Case Chr(49), Chr(97)
                    programNumber = 1
                Case Chr(50), Chr(98)
                    programNumber = 2
                Case Chr(51), Chr(99)
                    programNumber = 3
                Case Chr(52), Chr(100)
                    programNumber = 4
                Case Chr(53), Chr(101)
                    programNumber = 5
            End Select
            ' Only a mapped key is consumed; any other key passes on unchanged.
            If programNumber > 0 Then
                cBoxPrograms.SelectProgram(programNumber)
                e.Handled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets or clears settings_resetrequired as the box is checked or unchecked; the message
    ''' appears only when checking. The setting is not saved here.
    ''' </summary>
    Private Sub chkResetSettings_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkResetSettings.CheckedChanged

        If chkResetSettings.Checked Then
            msgHandler.ShowMessage(MessageManager.MessageCode.msgError2028, , , , 101)
            My.MySettings.Default.settings_resetrequired = True
        Else
            My.MySettings.Default.settings_resetrequired = False
        End If

    End Sub

    Private Sub linkMyBoxHelp_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles linkMyBoxHelp.LinkClicked
        Try
            Process.Start(My.Resources.string107_UrlMyBoxHelp1)
        Catch ex As Exception
            msgHandler.ShowMessage(MessageManager.MessageCode.msgUnexpected, , ex.Message, , 104)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Shift plus double-click while the box name field holds exactly "5e" shows PanelEx5e, sets
    ''' _loginRequired and reruns the availability handler with True, whatever the real service
    ''' state, so the login block appears.
    ''' </summary>
    Private Sub picHappyLogo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles picHappyLogo.DoubleClick
        If (System.Windows.Forms.Control.ModifierKeys And Keys.Shift) Then
            If txtBoxName.Text.CompareTo("5e") = 0 Then
                PanelEx5e.Visible = True
                _loginRequired = True
                ServiceClient_AvailableStatusChanged(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggles Panel5e on each click.
    ''' </summary>
    Private Sub link5elnk5e_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles link5elnk5e.LinkClicked
        If Panel5e.Visible Then
            Panel5e.Visible = False
        Else
            Panel5e.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Shows formMyBoxDebug without waiting for it to close.
    ''' </summary>
    Private Sub cmdShowDebug_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdShowDebug.Click
        formMyBoxDebug.Show()
    End Sub

#Region "Klasse PanelImageQBox"
    Partial Private Class PanelImageQBox
        Inherits Panel

        Protected imageQBox As PictureBox
        ''' <summary>
        ''' In Visual Basic the bound 4 gives five elements, indexes 0 to 4.
        ''' </summary>
        Protected optProgram(4) As RadioButton
        Protected lnkProgram(4) As LinkLabel
        Private _ProgramCount As Integer
        Private _selectedProgramIndex As Integer = -1

        Public Event ProgramSelectionChanged As ProgramSelectionChangedEventHandler

        ''' <summary>
        ''' The control arrays stay at five elements whatever ProgramCount is.
        ''' </summary>
        Public Sub New(ByVal QBoxType As BoxPrograms.SupportedBoxTypes, ByVal ProgramCount As Integer)

            _ProgramCount = ProgramCount
            CreateBoxUI(QBoxType)

        End Sub

        ''' <summary>
        ''' Setting ProgramCount only changes the stored field; it does not rebuild the box controls
        ''' made in the constructor.
        ''' </summary>
        Public Property ProgramCount() As Integer
            Get
                Return _ProgramCount
            End Get
            Set(ByVal value As Integer)
                _ProgramCount = value
            End Set
        End Property

    End Class

#End Region

End Class
