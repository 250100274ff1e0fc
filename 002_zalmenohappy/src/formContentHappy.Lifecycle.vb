' Runs the lifecycle of the main box form. The constructor turns the connected box's program slots
' into a BoxPrograms collection and picks the box type and icon key. Load switches the UI to
' German, restores persisted settings and configures the menus, tree, list and layout. Shown loads
' existing box data, hooks the service client and reports connection state. FormClosing writes
' layout, login and proxy values back to settings and drops references. Load relies on the icon
' key set in the constructor, and Shown relies on cBoxPrograms and on the server-status tag that
' Load sets to "0".
Imports NLog

Imports zalmeno.happy.ServiceClient
Imports zalmeno.QBox.QBox30

Partial Public Class formContentHappy
	Inherits System.Windows.Forms.Form


	Private logger As Logger = LogManager.GetCurrentClassLogger()

	Public Sub New()
		InitializeComponent()

		' Must follow InitializeComponent, because panelBoxContent exists only after it runs;
		' BoxProgramControls then refers to that panel's live control collection.
		BoxProgramControls = panelBoxContent.Controls

		cCategories = Nothing
		cTherapies = Nothing
		TherapyContextMenu = New ContextMenuStrip
		ConnectionContextMenu = New ContextMenuStrip
		BoxDeviceContextMenu = New ContextMenuStrip
		ToolTipInfos = New System.Windows.Forms.ToolTip
		ToolTipStatus = New System.Windows.Forms.ToolTip
		cUserLogin = New UserLogin
		_loginRequired = False
		_boxIconKey = "BoxHappy.ico"

		' Without a box object no program collection is built here, and Shown then takes its
		' failure branch if cBoxPrograms is Nothing.
		If Not Main.qBox Is Nothing Then
			' The upper bound is ProgramCount - 1, so the array holds ProgramCount items with
			' 1-based program numbers. For example, a count of 10 gives indices 0 to 9 and
			' programs 1 to 10. A count of 0 gives an empty array and the loop does not run.
			Dim availPros(Main.qBox.ProgramCount - 1) As ProgramItem
			For _idx As Integer = 0 To UBound(availPros)
				availPros(_idx) = New ProgramItem(_idx + 1)

				' Only enduser boxes hide programs. With 10 programs, an enduser box enables
				' programs 4 to 10, while any other function type enables all 10.
				If Main.qBox.functionType = QBoxFunctionType.enduser Then
					'Programs 1-3 are hidden in Happy
					If availPros(_idx).ProgramNumber <= 3 Then
						availPros(_idx).ProgramEnabled = False
					Else
						availPros(_idx).ProgramEnabled = True
					End If
				Else
					availPros(_idx).ProgramEnabled = True
				End If
			Next

			cBoxPrograms = New BoxPrograms(availPros)
			With cBoxPrograms
				Select Case Main.qBox.functionType
					Case QBoxFunctionType.enduser
						.BoxType = BoxPrograms.SupportedBoxTypes.enduser
						_boxIconKey = "BoxHappy.ico"
					Case QBoxFunctionType.medical
						.BoxType = BoxPrograms.SupportedBoxTypes.medical
						_boxIconKey = "Box3.ico"
					' Unknown types keep the "BoxHappy.ico" key assigned earlier in the
					' constructor.
					Case Else
						.BoxType = BoxPrograms.SupportedBoxTypes.unknown
				End Select

				' Both handlers are attached before the controls are created and the default
				' program is selected, so any selection event raised by SelectDefaultProgram is
				' handled.
				AddHandler .SelectedProgramChanged, AddressOf BoxPrograms_SelectedChanged
				AddHandler .ProgramUpdateStatusChanged, AddressOf BoxPrograms_UpdateStatusChanged

				CreateBoxProgramControls()

				.SelectDefaultProgram()
			End With
		End If
	End Sub

	Private Sub formContentHappy_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
		' The culture is set before any resource string is read, so the title, menu texts and
		' tooltips below come from the German resources.
		My.Application.ChangeUICulture("de")

		Me.Text = My.Resources.ApplicationTitle

		Me.lblversion.Text = "v." + Application.ProductVersion

		StatusPanel(False)

		' A reset takes precedence over an upgrade and clears both flags. The reset path does not
		' save here, so its values are persisted only by the Save in FormClosing. The upgrade path
		' copies values from the previous settings, then saves and reloads at once.
		If My.Settings.settings_resetrequired Then
			My.Settings.Reset()
			My.Settings.settings_resetrequired = False
			My.Settings.settings_upgraderequired = False
		Else
			If My.Settings.settings_upgraderequired Then
				My.Settings.Upgrade()
				My.Settings.settings_upgraderequired = False
				My.Settings.Save()
				My.Settings.Reload()
			End If
		End If

		PanelEx5e.Visible = False

		'get login settings;
		txtUser.Text = My.Settings.login_user
		txtAuth.Text = My.Settings.login_password
		cUserLogin.UserName = My.Settings.login_user
		cUserLogin.UserAuthentication = My.Settings.login_password

		If _loginRequired = False Then
			'no login required;
			panelExLogin.Visible = False
			panelSpace.Visible = False
		Else
			'login required;
			UpdateLoginPanel()
			panelLogin.Enabled = False
		End If

		With TherapyContextMenu
			.Items.Clear()
			' The menu icon uses the key the constructor chose from the box type, so enduser and
			' medical boxes show different images.
			.Items.Add(My.Resources.string_AddProgram, imgListMain.Images(Me._boxIconKey), AddressOf Me.TherapyProgramUpdate_MenuItemOnClicked)
			.Items.Add(My.Resources.string_OpenInfoSite, My.Resources.Info, AddressOf ShowInfoSite_MenuItemOnClicked)
		End With

		With ConnectionContextMenu
			.Items.Clear()
			.Items.Add(My.Resources.string_UpdateConnection, imgListMain.Images("InitWeb.ico"), AddressOf Me.ConnectionUpdate_MenuItemOnClicked)
		End With

		With BoxDeviceContextMenu
			.Items.Clear()
			.Items.Add(My.Resources.string106_RecoverFixPrograms, imgListMain.Images("Recover.ico"), AddressOf Me.RecoverBoxDefaultPrograms_MenuItemOnClicked)
		End With

		panelNoTherapies.Visible = False
		panelNoTherapies.Dock = DockStyle.Fill
		picServerStatus.Image = My.Resources.NoWeb
		' "0" marks the server as not connected. Shown compares this tag with "1" to choose which
		' status balloon to display.
		picServerStatus.Tag = "0"
		panelServerStatus.ContextMenuStrip = Me.ConnectionContextMenu
		picServerStatus.ContextMenuStrip = Me.ConnectionContextMenu

		panelSearch.Visible = False
		panelUpdateQbox.Enabled = False

		' set up categories TreeView and therapies ListView to default
		trvCategories.Enabled = False
		trvCategories.ShowLines = False
		trvCategories.ShowPlusMinus = False
		trvCategories.ShowRootLines = False
		trvCategories.FullRowSelect = True
		trvCategories.HideSelection = False
		trvCategories.Scrollable = True
		trvCategories.ImageList = imgListTreeview
		trvCategories.LabelEdit = False

		lvwTherapies.Enabled = False
		lvwTherapies.View = View.Details
		lvwTherapies.LabelEdit = False
		lvwTherapies.AllowColumnReorder = False
		lvwTherapies.CheckBoxes = False
		lvwTherapies.FullRowSelect = True
		lvwTherapies.GridLines = True
		lvwTherapies.Sorting = SortOrder.None
		lvwTherapies.SmallImageList = imgListListview
		lvwTherapies.MultiSelect = False
		lvwTherapies.HeaderStyle = ColumnHeaderStyle.Nonclickable
		lvwTherapies.Activation = ItemActivation.Standard
		lvwTherapies.ContextMenuStrip = Me.TherapyContextMenu

		' TherapyContextMenu_Opening receives the cancel arguments, so it can suppress or adjust
		' the menu before it appears.
		AddHandler Me.TherapyContextMenu.Opening, New System.ComponentModel.CancelEventHandler(AddressOf Me.TherapyContextMenu_Opening)

		ToolTipInfos.SetToolTip(lvwTherapies, My.Resources.tooltip_lvwTherapies)

		tabSettings.ImageList = imgListMain
		tabSettings.TabPages(0).Select()
		TabPageDevice.ImageKey = Me._boxIconKey
		TabPageConnection.ImageKey = "Attention.ico"

		Me.picRecovery.Image = Me.imgListMain.Images("Attention.ico")
		Me.picRecovery.Visible = False

		Size = My.Settings.form_windowsize
		WindowState = My.Settings.form_windowstate

		' A saved distance is used only when it is above 0 and no wider than the container. For
		' example, a stored 0 or a value larger than the current width falls back to
		' Panel1MinSize.
		If My.Settings.splitContainerTherapies_splitterdistance > 0 And My.Settings.splitContainerTherapies_splitterdistance <= SplitContainerTherapies.Size.Width Then
			SplitContainerTherapies.SplitterDistance = My.Settings.splitContainerTherapies_splitterdistance
		Else
			SplitContainerTherapies.SplitterDistance = SplitContainerTherapies.Panel1MinSize
		End If

		panelLogin.Visible = My.Settings.panelLogin_layout
		panelTabSettings.Visible = My.Settings.panelSettings_layout
		PanelHelp.Visible = My.Settings.panelHelp_layout

		'Proxy Settings
		txtProxyPort.Text = My.Settings.proxy_port
		txtProxyURL.Text = My.Settings.proxy_url
		txtProxyUser.Text = My.Settings.proxy_user
		txtProxyPW.Text = My.Settings.proxy_password

		chkUseProxy.Checked = My.Settings.proxy_enabled

		' The form is centered only if both coordinates are 0 or less and the window is in normal
		' state. A saved location of (-5, 100) is therefore restored as is.
		If My.Settings.form_windowlocation.X <= 0 And My.Settings.form_windowlocation.Y <= 0 And My.Settings.form_windowstate = FormWindowState.Normal Then
			centerWindow()
		Else
			Location = My.Settings.form_windowlocation
		End If
	End Sub

	Private Sub formContentHappy_Shown(sender As Object, e As EventArgs) Handles Me.Shown
		' Pending window messages are processed so the form paints before the slower box data
		' load.
		Application.DoEvents()

		If Me.IsHandleCreated Then
			If Main.qBox IsNot Nothing And cBoxPrograms IsNot Nothing And Main.qhappyClient IsNot Nothing Then
				If Me.cBoxPrograms.BoxType = formContentHappy.BoxPrograms.SupportedBoxTypes.enduser Then
					Me.lblZalmenoBox.Text = My.Resources.ZalmenoBoxHappy
				Else
					Me.lblZalmenoBox.Text = My.Resources.ZalmenoBox3
				End If

				' The program panel is disabled during LoadExistingBoxData so the user cannot
				' interact with half-loaded controls.
				panelBoxContent.Enabled = False
				LoadExistingBoxData()
				panelBoxContent.Enabled = True

				logger.Debug(Application.ProductName + " v." + Application.ProductVersion + " -> Program type Enduser UI")
				logger.Debug("Box Type: " + Me.lblZalmenoBox.Text)

				' The handler is attached before InitHappyService, so status changes raised during
				' initialization reach ServiceClient_AvailableStatusChanged.
				AddHandler Main.qhappyClient.ServiceAvailable_StatusChanged, AddressOf ServiceClient_AvailableStatusChanged
				If InitHappyService(Main.qBox.serialNumber) Then
					'InititSuccesfull
				Else
					' Initialization failed
				End If
			Else
				logger.Fatal("Object NULL Reference: Main.qBox or cBoxPrograms or Main.qhappyClient are not set")
				' Setting DialogResult closes the form when it is shown modally. Exit Sub skips
				' the recovery, usage and status steps below.
				Me.DialogResult = Windows.Forms.DialogResult.Cancel
				Exit Sub
			End If

			ControlEnable()

			Application.DoEvents()

			' When recovery is required, the attention icon loaded in Load becomes visible and the
			' user is told through the message handler.
			If cBoxPrograms.RecoveryIsRequired = True Then
				Me.picRecovery.Visible = True

				Main.msgHandler.ShowMessage(MessageManager.MessageCode.msgError2001, "", "", "", 100, "")

				logger.Debug("Happy box, recovery of default programs required")
			End If

			If My.Settings.message_usagerate = True Then
				MessageBoxEx.ShowDialog()
			End If

			Application.DoEvents()

			' CStr of a Nothing tag gives an empty string, which does not equal "1" and so falls
			' to the not-connected branch. The connected balloon is placed just below the icon and
			' stays for 6000 ms.
			If CStr(picServerStatus.Tag).CompareTo("1") = 0 Then
				ToolTipStatus.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
				ToolTipStatus.ToolTipTitle = My.Resources.string101_ConnectedTipCaption
				ToolTipStatus.UseAnimation = True

				ToolTipStatus.Show(My.Resources.string102_ConnectedTipText, Me.picServerStatus, -20, picServerStatus.Height, 6000)
				ToolTipInfos.SetToolTip(picServerStatus, My.Resources.string101_ConnectedTipCaption & vbNewLine & My.Resources.string102_ConnectedTipText)
			Else
				ToolTipStatus.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Error
				ToolTipStatus.ToolTipTitle = My.Resources.string103_NotConnectedTipCaption
				ToolTipStatus.UseAnimation = True

				ToolTipStatus.Show(My.Resources.string104_NotConnectedTipText, picServerStatus, 6000)
				ToolTipInfos.SetToolTip(picServerStatus, My.Resources.string103_NotConnectedTipCaption & vbNewLine & My.Resources.string104_NotConnectedTipText)
			End If
		End If
	End Sub

	Private Sub formContentHappy_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Try
			My.Settings.splitContainerTherapies_splitterdistance = SplitContainerTherapies.SplitterDistance
			My.Settings.panelLogin_layout = panelLogin.Visible
			My.Settings.panelSettings_layout = panelTabSettings.Visible
			My.Settings.panelHelp_layout = PanelHelp.Visible

			My.Settings.login_user = txtUser.Text
			My.Settings.login_password = txtAuth.Text

			'Proxy Settings
			My.Settings.proxy_port = txtProxyPort.Text
			My.Settings.proxy_url = txtProxyURL.Text
			My.Settings.proxy_user = txtProxyUser.Text
			My.Settings.proxy_password = txtProxyPW.Text

			My.Settings.proxy_enabled = chkUseProxy.Checked

			' The window state is stored before the form is forced back to Normal. As a result,
			' Size and Location hold the restored bounds rather than the maximized or minimized
			' ones.
			My.Settings.form_windowstate = WindowState
			If WindowState <> FormWindowState.Normal Then WindowState = FormWindowState.Normal
			My.Settings.form_windowsize = Size
			My.Settings.form_windowlocation = Location

			My.Settings.Save()
		Catch ex As Exception
			' A failure while saving shows a message, but the reference cleanup below still runs.
			msgHandler.ShowMessage(MessageManager.MessageCode.msgUnexpected, "", ex.Message, "", zalmeno.forms.MessageBoxExLayout.BtnOK, "")
		End Try

		logger.Debug("Exit formContentHapppy")

		' Clearing these fields after the final log call releases the menus, tooltips and helper
		' objects that the constructor created.
		cCategories = Nothing
		cTherapies = Nothing
		TherapyContextMenu = Nothing
		ConnectionContextMenu = Nothing
		BoxDeviceContextMenu = Nothing
		cUserLogin = Nothing

		BoxProgramControls = Nothing

		ToolTipInfos = Nothing
		ToolTipStatus = Nothing
		logger = Nothing
	End Sub
End Class
