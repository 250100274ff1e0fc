' Connects the form to a remote service, then turns the service's categories and therapies into a
' category tree and therapy list, and maps them onto the box's numbered program slots.
' InitHappyService is the entry point: it sets up the proxy and connection, fills cCategories, and
' through the tree selection fills cTherapies. CategoryList_SelectionChanged, ShowCategoryList and
' ShowTherapyList do the list work. The slot side shares cBoxPrograms: CreateBoxProgramControls
' builds one PanelProgram per slot beside a PanelImageQBox image. The panel, image and list event
' handlers edit ProgramItem fields, and UpdateProgramPanels redraws the panels from those fields.
Imports NLog
Imports zalmeno.happy.ServiceClient
Imports PieChart

Imports zalmeno.QBox.QBox30


Partial Public Class formContentHappy
    Inherits System.Windows.Forms.Form


#Region "Private Member"

    '** nlog

    '** Happy Service result data

    '** MyBox Programm-Array

    '** ContextMenu operartion with mouse right

    '** Service Login
#End Region

#Region "Controls"
#End Region

#Region "PRIVATE Methods"
    ''' ---------------------------------------------------------------------------------
    ''' <summary>
    '''     initializes the service connection and loads the service data for the
    '''     provided box device
    ''' </summary>
    ''' ---------------------------------------------------------------------------------
    Private Function InitHappyService(ByVal deviceserial As String) As Boolean
        ' Stays False unless a path below sets it to True. A locked device, a failed connection, a
        ' ServiceRequestException or an empty category list all return False.
        Dim _result As Boolean

        Try
            '** Set waitcursor until all requests are ready
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' Read by CategoryList_SelectionChanged to hold back its own error message while this
            ' method runs, because a failed program request here is raised as a
            ' ServiceRequestException instead.
            _initInProcess = True

            StatusPanel(True)

            ' Lets the status overlay paint before the service calls below block the UI thread.
            Application.DoEvents()

            ' Both panels stay disabled during the requests, and the Finally block re-enables them
            ' on every exit path.
            panelTools.Enabled = False
            panelMainContainer.Enabled = False

            If chkUseProxy.Checked = True Then
                ' The proxy address is built from the trimmed URL text and trimmed port text
                ' joined by a colon. The credentials are taken as typed, after trimming.
                Main.qhappyClient.ProxyUrl = txtProxyURL.Text.Trim & ":" & txtProxyPort.Text.Trim
                Main.qhappyClient.ProxyUser = txtProxyUser.Text.Trim
                Main.qhappyClient.ProxyPassword = txtProxyPW.Text.Trim
                Main.qhappyClient.UseProxySettings = True
            Else
                Main.qhappyClient.UseProxySettings = False
            End If


            ' Any state other than ServiceConnected skips all loading and only logs the fault, so
            ' the method returns False without a message to the user.
            If Main.qhappyClient.InitServiceConnection(True) = ClientConnectionState.ServiceConnected Then
                logger.Debug("InitServiceConnection OK")

                ' Cultures are fetched only once per client. A later call finds a CultureCount
                ' above zero and skips the request.
                If Main.qhappyClient.CultureCount <= 0 Then
                    Main.qhappyClient.InitServiceCulture()
                    If Main.qhappyClient.LastRequestFailed = True Then
                        Throw New ServiceRequestException("Request Exception - Cultures init")
                    End If
                End If

                '** check the current device state on the webservice
                If Main.qhappyClient.RequestDeviceState(deviceserial) = DeviceStates.locked Then
                    Me.cBoxPrograms.BoxLocked = True
                    logger.Debug("Box device locked (" & deviceserial & ")")
                    Main.msgHandler.ShowMessage(MessageManager.MessageCode.msgError2002, , , , 100, "")
                Else
                    ' Reaching this check means the state was not locked. A failed state request
                    ' may also land here, so LastRequestFailed separates a real unlocked state
                    ' from a failed call.
                    If Main.qhappyClient.LastRequestFailed = True Then
                        Throw New ServiceRequestException("Request Exception - Device state check")
                    End If

                    ' Categories are requested again unless they are in memory and the therapy
                    ' list already belongs to the selected category. In that case a reconnect
                    ' keeps the current tree and list.
                    Dim _reqCategories As Boolean = True
                    '** Skip category request when Categories are already in Memory
                    If Not cCategories Is Nothing _
                        AndAlso Not cCategories.Selected Is Nothing _
                        AndAlso Not cTherapies Is Nothing Then
                        ' Example: if category 7 is selected and cTherapies was loaded for
                        ' category 7, the request is skipped and _result is set to True below.
                        If cTherapies.CatNumber = cCategories.Selected.Number Then _
                        _reqCategories = False
                    End If

                    If _reqCategories = True Then
                        '** reset MyBox Content
                        trvCategories.Nodes.Clear()
                        lvwTherapies.Clear()
                        lvwTherapies.Columns.Clear()
                        trvCategories.Enabled = False
                        cCategories = New CategoryList(Main.qhappyClient.RequestCategories(cUserLogin.UserName, CategoryList.SortByOrder.defined), CategoryList.SortByOrder.defined)

                        If Main.qhappyClient.LastRequestFailed = True Then
                            Throw New ServiceRequestException("Request Exception - Categories init")
                        End If

                        '** reload all server data
                        If cCategories.Count > 0 Then
                            ' The handler is attached before ShowCategoryList. ShowCategoryList
                            ' selects the default node, and that selection must be able to reach
                            ' CategoryList_SelectionChanged, the method that fills cTherapies.
                            AddHandler cCategories.SelectedCategoryChanged, AddressOf CategoryList_SelectionChanged

                            ShowCategoryList(cCategories)
                            Application.DoEvents()
                            ' A failed therapy request from the selection chain is turned into an
                            ' exception here. CategoryList_SelectionChanged does not show its own
                            ' message while _initInProcess is True.
                            If Main.qhappyClient.LastRequestFailed = True Then
                                Throw New ServiceRequestException("Request Exception - Programs init")
                            End If
                            '** next program must only be called if program changed
                            If Not cTherapies Is Nothing Then _result = True
                        Else
                            '** Error - No categories available - Service Problem 
                            Main.msgHandler.ShowMessage(MessageManager.MessageCode.msgError2024, , , , 100, "")
                            logger.Debug("No MyBox Program categories available")
                            ' Cleared so that a later call does not treat an empty list as
                            ' categories already in memory.
                            cCategories = Nothing
                        End If
                        trvCategories.Enabled = True
                    Else
                        _result = True
                    End If

                    ' Recovery loading and the license check run only after categories and
                    ' therapies are ready. Both depend on cCategories.
                    If _result = True Then
                        '** preload program comments with box recovery definitions
                        If Me.cBoxPrograms.RecoveryIsRequired = True Then
                            LoadBoxRecoveryPrograms()
                            If Main.qhappyClient.LastRequestFailed = True Then
                                Throw New ServiceRequestException("Request Exception - Recovery data")
                            End If
                        End If

                        ' Once a login is found to be required, the flag is not recomputed on
                        ' later reconnects.
                        If Me._loginRequired = False Then
                            Me._loginRequired = LoginRequired()
                            If Main.qhappyClient.LastRequestFailed = True Then
                                Throw New ServiceRequestException("Request Exception - License check")
                            End If
                        End If

                        ' Reports the service as available once loading has succeeded.
                        ServiceClient_AvailableStatusChanged(True)

                    End If
                End If
            Else
                logger.Debug("InitServiceConnection: FAULT")
            End If
        Catch ex As ServiceRequestException
            Main.msgHandler.ShowMessage(MessageManager.MessageCode.msgError2025, , ex.Message, , 100, "")
            _result = False
            logger.DebugException("Error init program content: ", ex)
        Finally
            panelTools.Enabled = True
            panelMainContainer.Enabled = True
            _initInProcess = False
            StatusPanel(False)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

        ' The function returns its value by assigning to the function name.
        InitHappyService = _result
    End Function

    ''' ---------------------------------------------------------------------------------
    ''' <summary>
    '''     Load programs in recovery mode - preselect the therapies of the recovery category
    ''' </summary>
    ''' -------------------------------------------------------------------------------
    Private Function LoadBoxRecoveryPrograms() As Boolean
        ' Without loaded categories or a recovery category, the method returns False and leaves
        ' every slot unchanged.
        If Not cCategories Is Nothing AndAlso Not cCategories.RecoveryCategory Is Nothing Then
            ' A list of its own, so loading recovery programs leaves the browsed therapy list
            ' (cTherapies) untouched.
            Dim recoveryTherapies As New TherapyList(Main.qhappyClient.RequestTherapies("", cCategories.RecoveryCategory.Number, CategoryItem.SortByOrder.defined))
            If Not recoveryTherapies Is Nothing Then
                Dim Index As Integer

                ' Recovery therapy n goes to slot n, and the list stops at the slot count.
                ' Example: 8 recovery therapies and 6 slots fill slots 1 to 6, and therapies 7 and
                ' 8 are ignored.
                For Index = 1 To recoveryTherapies.Count
                    If Index > Me.cBoxPrograms.ProgramCount Then Exit For
                    With cBoxPrograms.ProgramList(Index.ToString)
                        .UpdateTherapy = recoveryTherapies(Index)
                        ' The trailing asterisk marks a slot that was filled from recovery data,
                        ' so it can be told apart from one chosen by hand.
                        .ProgramComment1 = recoveryTherapies(Index).Name & "*"
                        .ProgramComment2 = ""
                        .UpdateStatus = ProgramItem.UpdateProgramStatus.update
                    End With
                Next Index

                ' True only when the service returned at least one recovery therapy, even if the
                ' box has fewer slots than therapies.
                If recoveryTherapies.Count > 0 Then Return True
            End If
        End If
        Return False
    End Function

    ''' ---------------------------------------------------------------------------------
    ''' <summary>
    '''   check if actual licensed categories requires a login dialog
    ''' </summary>
    ''' ---------------------------------------------------------------------------------
    Private Function LoginRequired() As Boolean
        ' This list stays Nothing until a usable selection or the fallback request fills it.
        Dim lv_Therapies As TherapyList

        ' With no categories loaded, the method finds no therapy list and returns False.
        If Not cCategories Is Nothing Then
            '** Selected Therapies
            If Not cCategories.Selected Is Nothing Then
                ' The list already shown is reused only when the selected category is of type
                ' complete. Any other selection falls back to requesting the default category's
                ' therapies.
                If cCategories.Selected.Type = CategoryItem.CategoryTypes.complete And Not Me.cTherapies Is Nothing Then
                    lv_Therapies = Me.cTherapies
                End If
            End If

            '** all Therapies as fallback when no selection happened
            If lv_Therapies Is Nothing Then
                If Not cCategories.DefaultCategory Is Nothing Then
                    lv_Therapies = New TherapyList(Main.qhappyClient.RequestTherapies("", cCategories.DefaultCategory.Number, CategoryItem.SortByOrder.alphabetical))
                End If
            End If
        End If


        '** Check if at least one Therapy has a obligatory license
        If Not lv_Therapies Is Nothing Then
            ' The search stops at the first therapy with an obligatory license. An empty list
            ' returns False.
            For _index As Integer = 1 To lv_Therapies.Count
                If lv_Therapies(_index).License = TherapyItem.LicenseType.obligatory Then
                    Return True
                End If
            Next
        End If

        Return False
    End Function


    ''' ---------------------------------------------------------------------------------
    ''' <summary>
    '''   show or hide a overlay panel over the contentspanel tools and boxcontent
    '''   panel shows the web service status for example
    ''' </summary>
    ''' ---------------------------------------------------------------------------------
    Private Sub StatusPanel(ByVal show As Boolean)
        ' The overlay stays visible in both states. Showing it switches to a bordered white panel
        ' with a connecting caption, and hiding it switches back to a transparent panel with the
        ' application title.
        If show = True Then
            PanelExStatus.Visible = True
            pgBarState.Visible = False
            PanelExStatus.BorderStyle = BorderStyle.FixedSingle
            PanelExStatus.BackColor = Drawing.Color.White
            PanelExStatus.Curvature = 20

            lblCaption.Text = My.Resources.string100_ConnectingService
            ' A new Font is built on each call, and the caption size differs between the two
            ' states.
            lblCaption.Font = New Font("Tahoma", 11.25!, FontStyle.Bold, GraphicsUnit.Point)
            lblCaption.ForeColor = Drawing.Color.FromArgb(201, 53, 109)
        Else
            PanelExStatus.BorderStyle = BorderStyle.None
            PanelExStatus.BackColor = Drawing.Color.Transparent
            lblCaption.Text = My.Resources.ApplicationTitle
            lblCaption.Font = New Font("Tahoma", 14.25!, FontStyle.Bold, GraphicsUnit.Point)
            lblCaption.ForeColor = Drawing.Color.Black
            PanelExStatus.Visible = True
            pgBarState.Visible = False
        End If
        ' Repaints at once, because the callers run blocking service requests right after this
        ' call.
        Application.DoEvents()
    End Sub


    ''' ---------------------------------------------------------------------------------
    ''' <summary>
    '''   enable command for Box Update at the formular always after data entry
    ''' </summary>
    ''' ---------------------------------------------------------------------------------
    Private Sub ControlEnable()
        panelUpdateQbox.SuspendLayout()
        ' The update panel starts disabled and is enabled only when there is something to write.
        panelUpdateQbox.Enabled = False

        ' A renamed box enables the update even if no slot changed. Otherwise cBoxPrograms.Changed
        ' decides.
        If txtBoxName.Text.CompareTo(Main.qBox.Name) <> 0 Then
            panelUpdateQbox.Enabled = True

        ElseIf Not cBoxPrograms Is Nothing Then
            If cBoxPrograms.Changed = True Then
                panelUpdateQbox.Enabled = True
            End If
        End If
        panelUpdateQbox.ResumeLayout()

    End Sub


    ''' ---------------------------------------------------------------------------------
    ''' <summary>
    '''   load the existing name, recovery data and surface data from the box to the
    '''   formular
    ''' </summary>
    ''' ---------------------------------------------------------------------------------
    Private Sub LoadExistingBoxData()
        Dim _index As Integer
        Dim pItem As ProgramItem
        Dim boxProgram As qbox3program

        '** load box data
        Me.txtBoxName.Text = Main.qBox.Name
        ' An empty stored name is shown as a default text, so the name field is never blank after
        ' loading.
        If Me.txtBoxName.Text.Length = 0 Then Me.txtBoxName.Text = "Happy Box"
        Me.lblBoxSerial.Text = My.Resources.Serialnumber & " " & Main.qBox.serialNumber


        '** read box content
        For _index = 1 To Me.cBoxPrograms.ProgramCount
            ' Box programs are indexed from zero and slots from one, so slot n reads program n -
            ' 1.
            boxProgram = Main.qBox.data.program(_index - 1)
            pItem = cBoxPrograms.ProgramList(_index.ToString)

            ' A slot holding at least one sample counts as used. Its comments are read back with
            ' NUL and space padding removed from the end.
            If boxProgram.sampleCount > 0 Then
                pItem.ProgramComment1 = boxProgram.comment1.TrimEnd(Chr(0), " "c)
                ' Only the first 30 characters of comment2 are kept, trailing spaces and Chr(0) padding trimmed.
                pItem.ProgramComment2 = (boxProgram.comment2.Substring(0, 30).TrimEnd(Chr(0), " "c))
                ' The Existing comments keep what the box holds, so panelProgram_linkResetClicked
                ' can restore them after edits.
                pItem.ExistingComment1 = pItem.ProgramComment1
                pItem.ExistingComment2 = pItem.ProgramComment2
                pItem.CurrentStatus = ProgramItem.CurrentProgramStatus.used
            Else
                pItem.ProgramComment1 = ""
                pItem.ProgramComment2 = ""
                pItem.ExistingComment1 = pItem.ProgramComment1
                pItem.ExistingComment2 = pItem.ProgramComment2
                pItem.CurrentStatus = ProgramItem.CurrentProgramStatus.empty
            End If
        Next _index

        '** force layout
        UpdateProgramPanels(False)
    End Sub

    ''' ---------------------------------------------------------------------------------
    ''' <summary>
    '''   application started with CategoryList changed event
    '''   - show therapies - list from categories
    ''' </summary>
    ''' <param name="selectedCat"></param>
    ''' ---------------------------------------------------------------------------------
    Private Sub CategoryList_SelectionChanged(ByVal sender As Object, ByVal selectedCat As CategoryItem)
        Me.Cursor = Cursors.WaitCursor

        ' The old list is dropped before the request, so a failed or empty result leaves
        ' cTherapies as Nothing and the list view empty and disabled.
        cTherapies = Nothing
        lvwTherapies.Clear()
        lvwTherapies.Enabled = False
        If Not Main.qhappyClient Is Nothing And Not selectedCat Is Nothing Then
            StatusPanel(True)
            ' Each category carries its own sort order, which is passed to the therapy request.
            cTherapies = New TherapyList(Main.qhappyClient.RequestTherapies("", selectedCat.Number, selectedCat.SortBy))

            If cTherapies.Count > 0 Then
                ShowTherapyList(cTherapies)
                lvwTherapies.Enabled = True
            Else
                ' During InitHappyService a failed request is reported by that method as an
                ' exception, so the message here only appears for selections the user makes later.
                If Main.qhappyClient.LastRequestFailed = True And _initInProcess = False Then
                    Main.msgHandler.ShowMessage(MessageManager.MessageCode.msgError2020, , selectedCat.Name, , 100, "")
                End If
                cTherapies = Nothing
            End If
            StatusPanel(False)
        End If
        Me.Cursor = Cursors.Default
    End Sub


    Private Sub trvCategories_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trvCategories.BeforeCollapse
        ' Collapsing is always cancelled. Every category hangs below the one default node, so this
        ' keeps the whole tree visible.
        e.Cancel = True
    End Sub
    ''' ---------------------------------------------------------------------------------
    ''' <summary>
    '''  show all _therapies, related to the selected category
    ''' </summary>
    ''' ---------------------------------------------------------------------------------
    Private Sub trvCategories_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles trvCategories.AfterSelect
        ' prevent re-entrancy when you assign the Selected property
        If Not Me.cCategories Is Nothing Then

            ' The tree is disabled while Selected is assigned, because that assignment can start a
            ' slow therapy request.
            Me.trvCategories.Enabled = False

            If Not Me.cCategories.Selected Is Nothing Then
                ' Selected is assigned only when the clicked node's category number differs from
                ' the current selection. Clicking the selected node again does not reload the
                ' therapies.
                If CType(Me.trvCategories.SelectedNode.Tag, CategoryItem).Number <> _
                  Me.cCategories.Selected.Number Then
                    Me.cCategories.Selected = CType(Me.trvCategories.SelectedNode.Tag, _
                      CategoryItem)
                End If
            Else
                Me.cCategories.Selected = CType(Me.trvCategories.SelectedNode.Tag, _
                  CategoryItem)
            End If
        End If
        ' re-enable
        Me.trvCategories.Enabled = True
        Me.trvCategories.Focus()
    End Sub


    ''' ---------------------------------------------------------------------------------
    ''' <summary>
    ''' Fill the therapy list view with the given therapies.
    ''' </summary>
    ''' <param name="lv_Therapies"></param>
    ''' ---------------------------------------------------------------------------------
    Private Sub ShowTherapyList(ByVal lv_Therapies As TherapyList)
        Dim lstItem As ListViewItem
        Dim pgm As TherapyItem
        Dim _index As Integer

        ' Clear also removes the columns, so the single column is added again on every fill.
        lvwTherapies.Clear()
        lvwTherapies.Columns.Clear()
        lvwTherapies.BeginUpdate()
        lvwTherapies.Columns.Add(My.Resources.lvwTherapiesColPrograms)

        If Not lv_Therapies Is Nothing Then
            ' The row order matches the TherapyList order. The menu and drop handlers rely on this
            ' when they read cTherapies(row index + 1).
            For _index = 1 To lv_Therapies.Count
                pgm = lv_Therapies(_index)
                lstItem = New ListViewItem(pgm.Name, 0)
                ' Rows alternate between two background colors: even positions are white.
                If _index Mod 2 = 0 Then
                    lstItem.BackColor = Drawing.Color.White
                Else
                    lstItem.BackColor = Drawing.Color.FromArgb(235, 255, 255)
                End If
                ' Image 0 marks a free license, and image 1 marks every other license type.
                If pgm.License = TherapyItem.LicenseType.free Then
                    lstItem.ImageIndex = 0
                Else
                    lstItem.ImageIndex = 1
                End If

                lstItem.Tag = pgm.Number.ToString
                lvwTherapies.Items.Add(lstItem)

                pgm = Nothing
                lstItem = Nothing
            Next _index
        End If

        With Me.lvwTherapies
            .Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.None)
            ' A width of -2 makes WinForms size the column to its header text, and the last column
            ' fills the remaining width.
            .Columns(0).Width = -2
        End With
        lvwTherapies.Columns(0).TextAlign = HorizontalAlignment.Left
        lvwTherapies.EndUpdate()
        lvwTherapies.Refresh()

    End Sub

    ''' ---------------------------------------------------------------------------------
    ''' <summary>
    '''   Initializes the category list, setFocus to initial catagory
    ''' </summary>
    ''' <param name="lv_Categories">Categorielist</param>
    ''' ---------------------------------------------------------------------------------
    Private Sub ShowCategoryList(ByVal lv_Categories As CategoryList)
        trvCategories.Nodes.Clear()
        trvCategories.BeginUpdate()

        Dim cat As CategoryItem

        Dim parentNode As TreeNode
        Dim node As TreeNode
        Dim _index As Integer
        parentNode = Nothing

        '**  create the tree nodes for the categories
        If Not lv_Categories Is Nothing Then
            '** create custom Default Categorie
            '   first check on known DefaultCategory
            cat = lv_Categories.DefaultCategory

            ' The default category becomes the only root node. Without one, the tree stays empty
            ' and nothing is selected.
            If Not cat Is Nothing Then
                parentNode = Me.trvCategories.Nodes.Add(cat.Name)
                parentNode.ImageKey = "Categorylist"
                parentNode.SelectedImageKey = "Categorylist_sel"
                parentNode.Tag = cat
                parentNode.BackColor = Drawing.Color.WhiteSmoke
            End If

            If Not parentNode Is Nothing Then
                '** add the Categories
                For _index = 1 To lv_Categories.Count
                    cat = lv_Categories(_index)
                    ' Categories of type complete and names starting with "#" get no node. Each
                    ' category that remains becomes a child of the default node.
                    If cat.Type <> CategoryItem.CategoryTypes.complete And Not cat.Name.StartsWith("#") Then
                        '**  create a tree node
                        node = New TreeNode(cat.Name)
                        node.ImageKey = "Therapylist"
                        node.SelectedImageKey = "Therapylist_sel"
                        node.Tag = cat
                        node.BackColor = Drawing.Color.White

                        '**  Add the node underneath the default node
                        parentNode.Nodes.Add(node)
                    End If
                Next _index

                parentNode.Expand()

                ' Selecting the root raises AfterSelect, which in turn loads the default
                ' category's therapies.
                trvCategories.SelectedNode = parentNode
            End If
        End If

        trvCategories.EndUpdate()

        cat = Nothing
        node = Nothing
        parentNode = Nothing
        lv_Categories = Nothing
    End Sub

    '************************* CONTEXTMENU Handling & Controls
    ''' ---------------------------------------------------------------------------------
    ''' <summary>
    '''   check if the contextMenu should be displayed - thus if a item is selected
    ''' </summary>
    ''' ---------------------------------------------------------------------------------
    Private Sub TherapyContextMenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' The therapy menu opens only while a list row is selected.
        If (Me.lvwTherapies.SelectedItems.Count > 0) Then
            e.Cancel = False
        Else
            e.Cancel = True
        End If
    End Sub


    Private Sub BoxDeviceContextMenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' The box menu is cancelled once recovery data is set, so recovery can only be started
        ' while RecoveryDataIsSet is False.
        If Me.cBoxPrograms.RecoveryDataIsSet = False Then
            e.Cancel = False
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub RecoverBoxDefaultPrograms_MenuItemOnClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Message 2022 is shown after at least one slot was filled, and 2023 otherwise.
        If LoadBoxRecoveryPrograms() = True Then
            Main.msgHandler.ShowMessage(MessageManager.MessageCode.msgError2022, , , , 101, "")
        Else
            Main.msgHandler.ShowMessage(MessageManager.MessageCode.msgError2023, , , , 101, "")
        End If
    End Sub


    Private Sub ConnectionUpdate_MenuItemOnClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdConnection.Click
        ' Reconnects and reloads for the current box serial. The result is not used further.
        If InitHappyService(Main.qBox.serialNumber) = True Then

        End If
    End Sub

    Private Sub TherapyProgramUpdate_MenuItemOnClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Me.lvwTherapies.SelectedItems(0) Is Nothing And Not Me.cTherapies Is Nothing Then
            Dim pgm As TherapyItem
            Dim capacity As Integer

            ' The list view row index is zero-based and TherapyList is one-based, hence the + 1.
            pgm = Me.cTherapies(Me.lvwTherapies.SelectedItems(0).Index + 1)
            If Not pgm Is Nothing And Not Me.cBoxPrograms.SelectedProgram Is Nothing Then
                ' The license is checked before the memory check, so a therapy without a valid
                ' license is rejected whatever its size.
                If Not LicenseValidForSelection(pgm) Then
                    Main.msgHandler.ShowMessage(MessageManager.MessageCode.msgError2005, , , , 101, "")
                    Exit Sub
                End If

                '** calculate available space
                capacity = calcFreeBoxMemory(Me.cBoxPrograms.SelectedProgram.ProgramNumber)

                If capacity < pgm.SampleCount Then
                    Main.msgHandler.ShowMessage(MessageManager.MessageCode.msgError2008, , capacity.ToString, pgm.SampleCount.ToString, 101, "")
                Else
                    With cBoxPrograms.SelectedProgram
                        .UpdateTherapy = pgm
                        .ProgramComment1 = pgm.Name
                        .ProgramComment2 = ""
                        .UpdateStatus = ProgramItem.UpdateProgramStatus.update
                    End With
                End If
            End If
        End If
    End Sub

    Private Sub ShowInfoSite_MenuItemOnClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Me.lvwTherapies.SelectedItems(0) Is Nothing And Not Me.cTherapies Is Nothing Then
            Dim pgm As TherapyItem
            Dim InfoLink As String

            pgm = Me.cTherapies(Me.lvwTherapies.SelectedItems(0).Index + 1)

            If Not pgm Is Nothing Then
                Try
                    InfoLink = pgm.InfoLink
                    If InfoLink.Length > 0 Then
                        Dim infoUri As Uri = Nothing
                        ' Only absolute http and https addresses are opened in the default
                        ' handler. Relative links and other schemes are ignored.
                        If Uri.TryCreate(InfoLink.Trim, UriKind.Absolute, infoUri) _
                            AndAlso (infoUri.Scheme = Uri.UriSchemeHttp OrElse infoUri.Scheme = Uri.UriSchemeHttps) Then
                            Process.Start(infoUri.AbsoluteUri)
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

#End Region

#Region "BoxProgramPanel Controls - Type Specific Layout"
    ''' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
    ''' <summary>
    '''   create panels to show content and status of boxprograms for each available
    '''   programm and the box layout - leftside
    '''   generates the box surface with all available programm elements
    ''' </summary>
    ''' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
    Private Sub CreateBoxProgramControls()
        Dim contentHeight As Integer = 0
        ' Two entries per slot: a spacer panel and the program panel.
        Dim ControlList(0 To (cBoxPrograms.ProgramCount * 2) - 1) As Control
        Dim _controlIndex As Integer = 0

        Dim index As Integer
        Dim boxProgramPanel As PanelProgram

        '** create a new panel all time
        For index = cBoxPrograms.ProgramCount To 1 Step -1

            ' A slot whose ProgramEnabled is False is drawn as Locked from the start. Enabled
            ' slots start as Deactivated.
            If Me.cBoxPrograms.ProgramList(index.ToString).ProgramEnabled = True Then
                boxProgramPanel = New PanelProgram(My.Resources.ProgramText & " " & index.ToString, PanelProgram.PanelStyle.Deactivated)
            Else
                boxProgramPanel = New PanelProgram(My.Resources.ProgramText & " " & index.ToString, PanelProgram.PanelStyle.Locked)
            End If

            ' This name must match the "panelProgram" & ProgramNumber lookup in
            ' UpdateProgramPanels.
            boxProgramPanel.Name = "panelProgram" & Me.cBoxPrograms.ProgramList(index.ToString).ProgramNumber
            boxProgramPanel.Dock = DockStyle.Top

            '** set and assign global tabstops / focus order
            boxProgramPanel.ProgramTabIndex = index

            '** add events to program panel
            AddHandler boxProgramPanel.linkDeleteClicked, AddressOf PanelProgram_linkDeleteClicked
            AddHandler boxProgramPanel.linkResetClicked, AddressOf panelProgram_linkResetClicked
            AddHandler boxProgramPanel.linkProgramClicked, AddressOf panelProgram_ProgramSelected
            AddHandler boxProgramPanel.PanelProgram_ItemDrop, AddressOf panelProgram_TherapyItemDrop

            Dim PanelBlank As New Panel

            PanelBlank.Dock = DockStyle.Top
            PanelBlank.Height = 8
            ControlList(_controlIndex) = PanelBlank
            ControlList(_controlIndex + 1) = boxProgramPanel
            _controlIndex = _controlIndex + 2
            ' contentHeight sums the stacked heights. With 40-pixel panels, 6 slots give
            ' 6 × (40 + 8) = 288.
            contentHeight = contentHeight + boxProgramPanel.Height + PanelBlank.Height
        Next index

        '** create a new qbox panel
        Dim panelQbox As PanelImageQBox
        panelQbox = New PanelImageQBox(Me.cBoxPrograms.BoxType, Me.cBoxPrograms.ProgramCount)
        panelQbox.Dock = DockStyle.Left


        ' The image has its own ProgramCount. Its ProgramEnabled(n) mirrors ProgramEnabled of slot n.
        For index = 1 To panelQbox.ProgramCount
            panelQbox.ProgramEnabled(index) = (Me.cBoxPrograms.ProgramList(index.ToString).ProgramEnabled)
        Next index
        panelQbox.Name = "panelQBox"

        '** add events to track program selection at box image
        AddHandler panelQbox.ProgramSelectionChanged, AddressOf PanelImageQBox_ProgramSelectionChanged

        '** Add defined Box Menu to QBox Image
        If Me.cBoxPrograms.BoxType = BoxPrograms.SupportedBoxTypes.enduser Then
            panelQbox.ContextMenuStrip = Me.BoxDeviceContextMenu
            AddHandler BoxDeviceContextMenu.Opening, AddressOf BoxDeviceContextMenu_Opening
        End If

        Me.SuspendLayout()
        Me.panelBoxContent.SuspendLayout()
        Me.panelBoxContent.Visible = False

        '** remove all controls (MeMode / EndUserMode)
        Me.panelBoxContent.Controls.Clear()

        '** add content & changes to panel
        Me.panelBoxContent.Controls.AddRange(ControlList)
        ' The image is added after the program panels, so it is docked first and takes the left
        ' edge.
        Me.panelBoxContent.Controls.Add(panelQbox)

        ' The content height is the larger of the stacked panels and the box image, so neither is
        ' clipped.
        If panelQbox.Height > contentHeight Then
            contentHeight = panelQbox.Height
        End If

        Me.panelBoxContent.Height = contentHeight
        Me.panelBoxContent.ResumeLayout()
        Me.ResumeLayout()

        '** force layout
        Me.panelBoxContent.AutoScroll = False
        Me.panelBoxContent.VerticalScroll.Visible = False
        Me.panelBoxContent.Visible = True
    End Sub

    ''' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
    ''' <summary>
    '''   update the program programPanels depending on active status and 
    '''       Empty
    '''       Deactivated
    '''       Activated
    '''       AfterColorChanged - change from deactivated to activated
    ''' </summary>
    ''' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
    Private Sub UpdateProgramPanels(ByVal EnabledOnly As Boolean)
        Dim index As Integer
        ' -1 matches no slot, so when nothing is selected every panel is drawn unselected.
        Dim selectedIndex As Integer = -1

        If Not (cBoxPrograms Is Nothing) Then
            Me.SuspendLayout()
            Me.panelBoxContent.SuspendLayout()

            If Not Me.cBoxPrograms.SelectedProgram Is Nothing Then
                selectedIndex = Me.cBoxPrograms.SelectedProgram.ProgramNumber
            End If

            For index = 1 To Me.cBoxPrograms.ProgramCount
                Dim _programitem As ProgramItem
                _programitem = Me.cBoxPrograms.ProgramList(index.ToString)

                If Not _programitem Is Nothing Then

                    If Me.cBoxPrograms.ProgramList(index.ToString).ProgramEnabled = True Then
                        '** enabled program - has a play button at the box image
                        If selectedIndex = index Then
                            UpdateProgramPanels(_programitem, True)
                        Else
                            UpdateProgramPanels(_programitem, False)
                        End If
                    ElseIf Not EnabledOnly Then
                        '** update disabled programs only if not restricted to enabled ones
                        UpdateProgramPanels(_programitem, False)
                    End If
                End If
            Next index

            Me.ResumeLayout()
            Me.panelBoxContent.ResumeLayout()
        End If
    End Sub

    ''' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
    ''' <summary>
    '''   update the program programPanels depending on active status and 
    '''       Empty
    '''       Deactivated
    '''       Activated
    '''       AfterColorChanged - change from deactivated to activated
    ''' </summary>
    ''' <param name="pItem">The boxProgram with additional settings</param>
    ''' <param name="selected">specifies if the auctual program should be enabled</param>
    ''' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
    Private Sub UpdateProgramPanels(ByVal pItem As ProgramItem, ByVal selected As Boolean)
        If Not (pItem Is Nothing) Then
            Dim programPanel As PanelProgram
            ' The lookup relies on the "panelProgram" & ProgramNumber naming from
            ' CreateBoxProgramControls. A slot without a panel is skipped.
            programPanel = CType(BoxProgramControls("panelProgram" & pItem.ProgramNumber), PanelProgram)

            If Not programPanel Is Nothing Then
                ' The panel is hidden while its style, comments and links change, then shown again
                ' at the end.
                programPanel.Visible = False
                programPanel.SuspendLayout()

                ' ************ Program Panel (HappyBox)
                Dim newStyle As PanelProgram.PanelStyle

                ' Style is chosen from three inputs: locked, selected, and whether any update is
                ' pending. Example: an enabled, unselected slot marked delete becomes
                ' UpdatedDeactivated.
                If pItem.ProgramEnabled = True Then
                    '** enabled program
                    If selected = True Then
                        If pItem.UpdateStatus <> ProgramItem.UpdateProgramStatus.keep Then
                            newStyle = PanelProgram.PanelStyle.UpdatedActivated
                        Else
                            newStyle = PanelProgram.PanelStyle.Activated
                        End If
                    Else
                        If pItem.UpdateStatus <> ProgramItem.UpdateProgramStatus.keep Then
                            newStyle = PanelProgram.PanelStyle.UpdatedDeactivated
                        Else
                            newStyle = PanelProgram.PanelStyle.Deactivated
                        End If
                    End If
                Else
                    newStyle = PanelProgram.PanelStyle.Locked
                End If

                '** set new panel style
                If programPanel.Style <> newStyle Then programPanel.Style = newStyle

                programPanel.ProgramComment1 = pItem.ProgramComment1
                programPanel.ProgramComment2 = pItem.ProgramComment2

                ' Link rules: an empty slot offers both links only when an update is pending. A
                ' used slot offers Delete unless it is already marked delete, and Reset whenever
                ' its status is not keep.
                If pItem.CurrentStatus = ProgramItem.CurrentProgramStatus.empty Then
                    If pItem.UpdateStatus = ProgramItem.UpdateProgramStatus.update Then
                        programPanel.ResetEnabled = True
                        programPanel.DeleteEnabled = True
                    Else
                        programPanel.ResetEnabled = False
                        programPanel.DeleteEnabled = False
                    End If
                ElseIf pItem.UpdateStatus = ProgramItem.UpdateProgramStatus.keep Then
                    programPanel.DeleteEnabled = True
                    programPanel.ResetEnabled = False
                ElseIf pItem.UpdateStatus = ProgramItem.UpdateProgramStatus.delete Then
                    programPanel.DeleteEnabled = False
                    programPanel.ResetEnabled = True
                ElseIf pItem.UpdateStatus = ProgramItem.UpdateProgramStatus.update Then
                    programPanel.DeleteEnabled = True
                    programPanel.ResetEnabled = True
                End If

                programPanel.ResumeLayout()
                programPanel.Visible = True
            End If
        End If

    End Sub

    ''' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
    ''' <remarks>
    '''   remove panel selection / hightlight panel when the user select a 
    '''     new program from the box control image
    ''' </remarks>
    ''' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
    Private Sub PanelImageQBox_ProgramSelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim qboxPanel As PanelImageQBox = CType(sender, PanelImageQBox)

        ' Numbers outside 1 to ProgramCount, such as 0 when nothing is chosen, are ignored.
        If Not qboxPanel Is Nothing AndAlso (qboxPanel.SelectedProgramNumber > 0 And qboxPanel.SelectedProgramNumber <= cBoxPrograms.ProgramCount) Then

            If Not cBoxPrograms.SelectedProgram Is Nothing Then
                ' SelectProgram is called only for a different slot, so the number that
                ' BoxPrograms_SelectedChanged writes back to the image doesn't start another
                ' selection.
                If qboxPanel.SelectedProgramNumber <> cBoxPrograms.SelectedProgram.ProgramNumber Then
                    cBoxPrograms.SelectProgram(qboxPanel.SelectedProgramNumber)
                End If
            Else
                cBoxPrograms.SelectProgram(qboxPanel.SelectedProgramNumber)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles the UpdateStatusChanged event of the cBoxPrograms control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="pItem">the MyBox Program that has changed</param>
    ''' <remarks>
    '''   DoNOTUSE on Init Process to prevent recursive events (repetition counter)
    ''' </remarks>
    Private Sub BoxPrograms_UpdateStatusChanged(ByVal sender As Object, ByVal pItem As ProgramItem)
        If Not (pItem Is Nothing) Then
            Dim selected As Boolean = False

            ' Panels are redrawn only while some program is selected. ControlEnable below runs in
            ' either case.
            If Not CType(sender, BoxPrograms).SelectedProgram Is Nothing Then
                If CType(sender, BoxPrograms).SelectedProgram.ProgramNumber = pItem.ProgramNumber Then
                    selected = True
                End If

                '** new Events triggered by usercontrols
                UpdateProgramPanels(pItem, selected)
            End If

            ControlEnable()
        End If
    End Sub

    Private Sub BoxPrograms_SelectedChanged(ByVal sender As Object, ByVal selectedProgram As ProgramItem)
        If Not (selectedProgram Is Nothing) Then

            '** set image panel focus and update program segments
            If Not CType(BoxProgramControls("panelQBox"), PanelImageQBox) Is Nothing Then
                Dim qboxPanel As PanelImageQBox = CType(BoxProgramControls("panelQBox"), PanelImageQBox)

                ' The image is updated only when its number differs, which matches the guard in
                ' PanelImageQBox_ProgramSelectionChanged.
                If qboxPanel.SelectedProgramNumber <> selectedProgram.ProgramNumber Then
                    qboxPanel.SelectedProgramNumber = selectedProgram.ProgramNumber
                End If
            End If

            ' True leaves locked panels as they are. Only enabled slots can change style when the
            ' selection moves.
            UpdateProgramPanels(True)
        End If
    End Sub

    Private Sub PanelProgram_linkDeleteClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Dim boxProgramPanel As PanelProgram = CType(sender, PanelProgram)

        If Not (boxProgramPanel Is Nothing) Then
            ' The clicked slot is selected before it is edited.
            panelProgram_ProgramSelected(sender, Nothing)
            With cBoxPrograms.ProgramList(boxProgramPanel.ProgramNumber.ToString)
                .UpdateTherapy = Nothing
                .ProgramComment1 = ""
                .ProgramComment2 = ""

                ' Deleting a slot that is empty on the box needs no write, so it returns to keep.
                ' A used slot is marked delete.
                If .CurrentStatus = ProgramItem.CurrentProgramStatus.empty Then
                    .UpdateStatus = ProgramItem.UpdateProgramStatus.keep
                Else
                    .UpdateStatus = ProgramItem.UpdateProgramStatus.delete
                End If
            End With
        End If
    End Sub

    ''' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
    ''' <summary>
    '''   delete new set ProgramElements
    ''' </summary>
    ''' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
    Private Sub panelProgram_linkResetClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Dim boxProgramPanel As PanelProgram = CType(sender, PanelProgram)

        If Not (boxProgramPanel Is Nothing) Then
            panelProgram_ProgramSelected(sender, Nothing)
            With cBoxPrograms.ProgramList(boxProgramPanel.ProgramNumber.ToString)
                .UpdateTherapy = Nothing
                ' Restores the comments read by LoadExistingBoxData and drops any pending therapy.
                .ProgramComment1 = .ExistingComment1
                .ProgramComment2 = .ExistingComment2
                .UpdateStatus = ProgramItem.UpdateProgramStatus.keep
            End With
        End If
    End Sub

    Private Sub panelProgram_ProgramSelected(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim boxProgramPanel As PanelProgram = CType(sender, PanelProgram)

        If Not (boxProgramPanel Is Nothing) Then
            ' The image panel is looked up by the name "panelQBox" given in
            ' CreateBoxProgramControls.
            Dim panelQbox As PanelImageQBox = CType(Me.BoxProgramControls("panelQBox"), PanelImageQBox)

            '** set panel program element in focus
            If panelQbox.SelectedProgramNumber <> boxProgramPanel.ProgramNumber Then
                panelQbox.SelectedProgramNumber = boxProgramPanel.ProgramNumber
            End If
        End If
    End Sub

    Private Sub panelProgram_TherapyItemDrop(ByVal sender As Object, ByVal item As ListViewItem)
        Dim boxProgramPanel As PanelProgram = CType(sender, PanelProgram)

        If Not boxProgramPanel Is Nothing Then
            Dim pgm As ProgramItem
            pgm = Me.cBoxPrograms.ProgramList(boxProgramPanel.ProgramNumber.ToString)

            If Not pgm Is Nothing And Not item Is Nothing And Not Me.cTherapies Is Nothing Then
                Dim DropTherapy As TherapyItem
                Dim capacity As Integer

                ' The dropped row's index maps into cTherapies with + 1, the same as the menu
                ' handlers.
                DropTherapy = Me.cTherapies(item.Index + 1)
                If Not DropTherapy Is Nothing Then
                    '** check license
                    If Not LicenseValidForSelection(DropTherapy) Then
                        ' The license and memory checks match
                        ' TherapyProgramUpdate_MenuItemOnClicked, with different caller numbers
                        ' passed to the message handler.
                        Main.msgHandler.ShowMessage(MessageManager.MessageCode.msgError2005, , , , 103, "")
                        Exit Sub
                    End If

                    '** calculate available space
                    capacity = calcFreeBoxMemory(pgm.ProgramNumber)

                    If capacity < DropTherapy.SampleCount Then
                        Main.msgHandler.ShowMessage(MessageManager.MessageCode.msgError2008, , capacity.ToString, DropTherapy.SampleCount.ToString, 102, "")
                    Else
                        pgm.UpdateTherapy = DropTherapy
                        pgm.ProgramComment1 = DropTherapy.Name
                        pgm.ProgramComment2 = ""

                        ' The dropped slot becomes the selected one when it is not already.
                        If Not Me.cBoxPrograms.SelectedProgram Is Nothing Then
                            If Me.cBoxPrograms.SelectedProgram.ProgramNumber <> pgm.ProgramNumber Then
                                Me.cBoxPrograms.SelectedProgram = pgm
                            End If
                        Else
                            Me.cBoxPrograms.SelectedProgram = pgm
                        End If
                        ' UpdateStatus is set last, so BoxPrograms_UpdateStatusChanged, when it
                        ' handles this slot, already sees it as the selected program.
                        pgm.UpdateStatus = ProgramItem.UpdateProgramStatus.update
                    End If
                End If
            End If
        End If
    End Sub

#End Region

End Class
