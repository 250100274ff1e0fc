Partial Class formContentHappy
    Inherits System.Windows.Forms.Form

    'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formContentHappy))
        Me.panelTools = New System.Windows.Forms.Panel()
        Me.lblversion = New System.Windows.Forms.Label()
        Me.panelSpace3 = New System.Windows.Forms.Panel()
        Me.PanelEx5e = New System.Windows.Forms.PanelEx()
        Me.Panel5e = New System.Windows.Forms.Panel()
        Me.cmdShowDebug = New System.Windows.Forms.Button()
        Me.Panel5eTop = New System.Windows.Forms.Panel()
        Me.link5elnk5e = New System.Windows.Forms.LinkLabel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.panelSpace2 = New System.Windows.Forms.Panel()
        Me.PanelExHelp = New System.Windows.Forms.PanelEx()
        Me.PanelHelp = New System.Windows.Forms.Panel()
        Me.linkMyBoxHelp = New System.Windows.Forms.LinkLabel()
        Me.linkZalmenoHappySite = New System.Windows.Forms.LinkLabel()
        Me.PanelHelpTop = New System.Windows.Forms.Panel()
        Me.lnkHelp = New System.Windows.Forms.LinkLabel()
        Me.picHelp = New System.Windows.Forms.PictureBox()
        Me.panelSpace1 = New System.Windows.Forms.Panel()
        Me.PanelExSettings = New System.Windows.Forms.PanelEx()
        Me.panelTabSettings = New System.Windows.Forms.Panel()
        Me.tabSettings = New System.Windows.Forms.TabControl()
        Me.TabPageDevice = New System.Windows.Forms.TabPage()
        Me.picRecovery = New System.Windows.Forms.PictureBox()
        Me.lblZalmenoBox = New System.Windows.Forms.Label()
        Me.lblBoxSerial = New System.Windows.Forms.Label()
        Me.txtBoxName = New System.Windows.Forms.TextBox()
        Me.lblBoxName = New System.Windows.Forms.Label()
        Me.TabPageConnection = New System.Windows.Forms.TabPage()
        Me.panelButtonConnection = New System.Windows.Forms.Panel()
        Me.btnUpdConnection = New System.Windows.Forms.Button()
        Me.groupProxy = New System.Windows.Forms.GroupBox()
        Me.txtProxyPort = New System.Windows.Forms.TextBox()
        Me.lblProxyPort = New System.Windows.Forms.Label()
        Me.chkUseProxy = New System.Windows.Forms.CheckBox()
        Me.txtProxyPW = New System.Windows.Forms.TextBox()
        Me.lblProxyPW = New System.Windows.Forms.Label()
        Me.txtProxyUser = New System.Windows.Forms.TextBox()
        Me.txtProxyURL = New System.Windows.Forms.TextBox()
        Me.lblProxyUser = New System.Windows.Forms.Label()
        Me.lblProxyUrl = New System.Windows.Forms.Label()
        Me.TabPageOptions = New System.Windows.Forms.TabPage()
        Me.groupOptions = New System.Windows.Forms.GroupBox()
        Me.chkResetSettings = New System.Windows.Forms.CheckBox()
        Me.panelSettingsTop = New System.Windows.Forms.Panel()
        Me.lnkSettings = New System.Windows.Forms.LinkLabel()
        Me.picSettings = New System.Windows.Forms.PictureBox()
        Me.panelSpace = New System.Windows.Forms.Panel()
        Me.panelExLogin = New System.Windows.Forms.PanelEx()
        Me.panelLogin = New System.Windows.Forms.Panel()
        Me.lnkLogout = New System.Windows.Forms.LinkLabel()
        Me.lblSubscriptionState = New System.Windows.Forms.Label()
        Me.lnkLogin = New System.Windows.Forms.LinkLabel()
        Me.txtAuth = New System.Windows.Forms.TextBox()
        Me.txtUser = New System.Windows.Forms.TextBox()
        Me.lblAuth = New System.Windows.Forms.Label()
        Me.lblUser = New System.Windows.Forms.Label()
        Me.panelLoginTop = New System.Windows.Forms.Panel()
        Me.lnkHelpAccount = New System.Windows.Forms.LinkLabel()
        Me.lnkAccount = New System.Windows.Forms.LinkLabel()
        Me.picLoginKey = New System.Windows.Forms.PictureBox()
        Me.panelMainContainer = New System.Windows.Forms.Panel()
        Me.PanelExMain = New System.Windows.Forms.PanelEx()
        Me.panelExLibary = New System.Windows.Forms.PanelEx()
        Me.SplitContainerTherapies = New System.Windows.Forms.SplitContainer()
        Me.trvCategories = New System.Windows.Forms.TreeView()
        Me.lvwTherapies = New System.Windows.Forms.ListView()
        Me.panelLibaryTop = New System.Windows.Forms.Panel()
        Me.panelSearch = New System.Windows.Forms.Panel()
        Me.PanelExSearch = New System.Windows.Forms.PanelEx()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.picSearch = New System.Windows.Forms.PictureBox()
        Me.lblTherapyLibary = New System.Windows.Forms.Label()
        Me.panelNoTherapies = New System.Windows.Forms.Panel()
        Me.lblNoTherapies = New System.Windows.Forms.Label()
        Me.panelUpdateBox = New System.Windows.Forms.Panel()
        Me.panelUpdateQbox = New System.Windows.Forms.Panel()
        Me.lnkUpdateQBox = New System.Windows.Forms.LinkLabel()
        Me.lnkImgUpdateQBox = New System.Windows.Forms.LinkLabel()
        Me.panelBoxContent = New System.Windows.Forms.Panel()
        Me.imgListTreeview = New System.Windows.Forms.ImageList(Me.components)
        Me.imgListListview = New System.Windows.Forms.ImageList(Me.components)
        Me.imgListMain = New System.Windows.Forms.ImageList(Me.components)
        Me.panelExTop = New System.Windows.Forms.PanelEx()
        Me.panelServerStatus = New System.Windows.Forms.Panel()
        Me.picServerStatus = New System.Windows.Forms.PictureBox()
        Me.picHappyLogo = New System.Windows.Forms.PictureBox()
        Me.panelLabelZalmenoBox = New System.Windows.Forms.Panel()
        Me.PanelExStatus = New System.Windows.Forms.PanelEx()
        Me.panelProgressBar = New System.Windows.Forms.Panel()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.pgBarState = New System.Windows.Forms.ProgressBar()
        Me.panelTools.SuspendLayout()
        Me.PanelEx5e.SuspendLayout()
        Me.Panel5e.SuspendLayout()
        Me.Panel5eTop.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelExHelp.SuspendLayout()
        Me.PanelHelp.SuspendLayout()
        Me.PanelHelpTop.SuspendLayout()
        CType(Me.picHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelExSettings.SuspendLayout()
        Me.panelTabSettings.SuspendLayout()
        Me.tabSettings.SuspendLayout()
        Me.TabPageDevice.SuspendLayout()
        CType(Me.picRecovery, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageConnection.SuspendLayout()
        Me.panelButtonConnection.SuspendLayout()
        Me.groupProxy.SuspendLayout()
        Me.TabPageOptions.SuspendLayout()
        Me.groupOptions.SuspendLayout()
        Me.panelSettingsTop.SuspendLayout()
        CType(Me.picSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelExLogin.SuspendLayout()
        Me.panelLogin.SuspendLayout()
        Me.panelLoginTop.SuspendLayout()
        CType(Me.picLoginKey, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelMainContainer.SuspendLayout()
        Me.PanelExMain.SuspendLayout()
        Me.panelExLibary.SuspendLayout()
        Me.SplitContainerTherapies.Panel1.SuspendLayout()
        Me.SplitContainerTherapies.Panel2.SuspendLayout()
        Me.SplitContainerTherapies.SuspendLayout()
        Me.panelLibaryTop.SuspendLayout()
        Me.panelSearch.SuspendLayout()
        Me.PanelExSearch.SuspendLayout()
        CType(Me.picSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelNoTherapies.SuspendLayout()
        Me.panelUpdateBox.SuspendLayout()
        Me.panelUpdateQbox.SuspendLayout()
        Me.panelExTop.SuspendLayout()
        Me.panelServerStatus.SuspendLayout()
        CType(Me.picServerStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picHappyLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelLabelZalmenoBox.SuspendLayout()
        Me.PanelExStatus.SuspendLayout()
        Me.panelProgressBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelTools
        '
        resources.ApplyResources(Me.panelTools, "panelTools")
        Me.panelTools.BackColor = System.Drawing.SystemColors.Control
        Me.panelTools.Controls.Add(Me.lblversion)
        Me.panelTools.Controls.Add(Me.panelSpace3)
        Me.panelTools.Controls.Add(Me.PanelEx5e)
        Me.panelTools.Controls.Add(Me.panelSpace2)
        Me.panelTools.Controls.Add(Me.PanelExHelp)
        Me.panelTools.Controls.Add(Me.panelSpace1)
        Me.panelTools.Controls.Add(Me.PanelExSettings)
        Me.panelTools.Controls.Add(Me.panelSpace)
        Me.panelTools.Controls.Add(Me.panelExLogin)
        Me.panelTools.MinimumSize = New System.Drawing.Size(209, 0)
        Me.panelTools.Name = "panelTools"
        '
        'lblversion
        '
        resources.ApplyResources(Me.lblversion, "lblversion")
        Me.lblversion.Name = "lblversion"
        '
        'panelSpace3
        '
        resources.ApplyResources(Me.panelSpace3, "panelSpace3")
        Me.panelSpace3.Name = "panelSpace3"
        '
        'PanelEx5e
        '
        resources.ApplyResources(Me.PanelEx5e, "PanelEx5e")
        Me.PanelEx5e.BackColor = System.Drawing.Color.White
        Me.PanelEx5e.BackColor2 = System.Drawing.Color.Gainsboro
        Me.PanelEx5e.BorderColor = System.Drawing.Color.DarkGray
        Me.PanelEx5e.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelEx5e.Controls.Add(Me.Panel5e)
        Me.PanelEx5e.Controls.Add(Me.Panel5eTop)
        Me.PanelEx5e.Curvature = 10
        Me.PanelEx5e.GradientMode = System.Windows.Forms.LinearGradientMode.Horizontal
        Me.PanelEx5e.GradientOffset = 30
        Me.PanelEx5e.Name = "PanelEx5e"
        '
        'Panel5e
        '
        Me.Panel5e.Controls.Add(Me.cmdShowDebug)
        resources.ApplyResources(Me.Panel5e, "Panel5e")
        Me.Panel5e.Name = "Panel5e"
        '
        'cmdShowDebug
        '
        resources.ApplyResources(Me.cmdShowDebug, "cmdShowDebug")
        Me.cmdShowDebug.Name = "cmdShowDebug"
        Me.cmdShowDebug.UseVisualStyleBackColor = True
        '
        'Panel5eTop
        '
        Me.Panel5eTop.Controls.Add(Me.link5elnk5e)
        Me.Panel5eTop.Controls.Add(Me.PictureBox1)
        resources.ApplyResources(Me.Panel5eTop, "Panel5eTop")
        Me.Panel5eTop.Name = "Panel5eTop"
        '
        'link5elnk5e
        '
        Me.link5elnk5e.ActiveLinkColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.link5elnk5e, "link5elnk5e")
        Me.link5elnk5e.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.link5elnk5e.LinkColor = System.Drawing.Color.Black
        Me.link5elnk5e.Name = "link5elnk5e"
        Me.link5elnk5e.TabStop = True
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Image = Global.zalmeno.happy.My.Resources.Resources.Info
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'panelSpace2
        '
        resources.ApplyResources(Me.panelSpace2, "panelSpace2")
        Me.panelSpace2.Name = "panelSpace2"
        '
        'PanelExHelp
        '
        resources.ApplyResources(Me.PanelExHelp, "PanelExHelp")
        Me.PanelExHelp.BackColor = System.Drawing.Color.White
        Me.PanelExHelp.BackColor2 = System.Drawing.Color.Gainsboro
        Me.PanelExHelp.BorderColor = System.Drawing.Color.DarkGray
        Me.PanelExHelp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelExHelp.Controls.Add(Me.PanelHelp)
        Me.PanelExHelp.Controls.Add(Me.PanelHelpTop)
        Me.PanelExHelp.Curvature = 10
        Me.PanelExHelp.GradientMode = System.Windows.Forms.LinearGradientMode.Horizontal
        Me.PanelExHelp.GradientOffset = 30
        Me.PanelExHelp.Name = "PanelExHelp"
        '
        'PanelHelp
        '
        Me.PanelHelp.Controls.Add(Me.linkMyBoxHelp)
        Me.PanelHelp.Controls.Add(Me.linkZalmenoHappySite)
        resources.ApplyResources(Me.PanelHelp, "PanelHelp")
        Me.PanelHelp.Name = "PanelHelp"
        '
        'linkMyBoxHelp
        '
        Me.linkMyBoxHelp.ActiveLinkColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.linkMyBoxHelp, "linkMyBoxHelp")
        Me.linkMyBoxHelp.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.linkMyBoxHelp.LinkColor = System.Drawing.Color.Blue
        Me.linkMyBoxHelp.Name = "linkMyBoxHelp"
        Me.linkMyBoxHelp.TabStop = True
        '
        'linkZalmenoHappySite
        '
        Me.linkZalmenoHappySite.ActiveLinkColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.linkZalmenoHappySite, "linkZalmenoHappySite")
        Me.linkZalmenoHappySite.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.linkZalmenoHappySite.LinkColor = System.Drawing.Color.Blue
        Me.linkZalmenoHappySite.Name = "linkZalmenoHappySite"
        Me.linkZalmenoHappySite.TabStop = True
        '
        'PanelHelpTop
        '
        Me.PanelHelpTop.Controls.Add(Me.lnkHelp)
        Me.PanelHelpTop.Controls.Add(Me.picHelp)
        resources.ApplyResources(Me.PanelHelpTop, "PanelHelpTop")
        Me.PanelHelpTop.Name = "PanelHelpTop"
        '
        'lnkHelp
        '
        Me.lnkHelp.ActiveLinkColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lnkHelp, "lnkHelp")
        Me.lnkHelp.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnkHelp.LinkColor = System.Drawing.Color.Black
        Me.lnkHelp.Name = "lnkHelp"
        Me.lnkHelp.TabStop = True
        '
        'picHelp
        '
        resources.ApplyResources(Me.picHelp, "picHelp")
        Me.picHelp.Image = Global.zalmeno.happy.My.Resources.Resources.help
        Me.picHelp.Name = "picHelp"
        Me.picHelp.TabStop = False
        '
        'panelSpace1
        '
        resources.ApplyResources(Me.panelSpace1, "panelSpace1")
        Me.panelSpace1.Name = "panelSpace1"
        '
        'PanelExSettings
        '
        resources.ApplyResources(Me.PanelExSettings, "PanelExSettings")
        Me.PanelExSettings.BackColor = System.Drawing.Color.White
        Me.PanelExSettings.BackColor2 = System.Drawing.Color.Gainsboro
        Me.PanelExSettings.BorderColor = System.Drawing.Color.DarkGray
        Me.PanelExSettings.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelExSettings.Controls.Add(Me.panelTabSettings)
        Me.PanelExSettings.Controls.Add(Me.panelSettingsTop)
        Me.PanelExSettings.Curvature = 10
        Me.PanelExSettings.GradientMode = System.Windows.Forms.LinearGradientMode.Horizontal
        Me.PanelExSettings.Name = "PanelExSettings"
        '
        'panelTabSettings
        '
        Me.panelTabSettings.Controls.Add(Me.tabSettings)
        resources.ApplyResources(Me.panelTabSettings, "panelTabSettings")
        Me.panelTabSettings.Name = "panelTabSettings"
        '
        'tabSettings
        '
        Me.tabSettings.Controls.Add(Me.TabPageDevice)
        Me.tabSettings.Controls.Add(Me.TabPageConnection)
        Me.tabSettings.Controls.Add(Me.TabPageOptions)
        resources.ApplyResources(Me.tabSettings, "tabSettings")
        Me.tabSettings.Name = "tabSettings"
        Me.tabSettings.SelectedIndex = 0
        '
        'TabPageDevice
        '
        Me.TabPageDevice.Controls.Add(Me.picRecovery)
        Me.TabPageDevice.Controls.Add(Me.lblZalmenoBox)
        Me.TabPageDevice.Controls.Add(Me.lblBoxSerial)
        Me.TabPageDevice.Controls.Add(Me.txtBoxName)
        Me.TabPageDevice.Controls.Add(Me.lblBoxName)
        resources.ApplyResources(Me.TabPageDevice, "TabPageDevice")
        Me.TabPageDevice.Name = "TabPageDevice"
        Me.TabPageDevice.UseVisualStyleBackColor = True
        '
        'picRecovery
        '
        resources.ApplyResources(Me.picRecovery, "picRecovery")
        Me.picRecovery.Name = "picRecovery"
        Me.picRecovery.TabStop = False
        '
        'lblZalmenoBox
        '
        resources.ApplyResources(Me.lblZalmenoBox, "lblZalmenoBox")
        Me.lblZalmenoBox.ForeColor = System.Drawing.Color.Black
        Me.lblZalmenoBox.Name = "lblZalmenoBox"
        '
        'lblBoxSerial
        '
        resources.ApplyResources(Me.lblBoxSerial, "lblBoxSerial")
        Me.lblBoxSerial.ForeColor = System.Drawing.Color.Black
        Me.lblBoxSerial.Name = "lblBoxSerial"
        '
        'txtBoxName
        '
        Me.txtBoxName.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.txtBoxName, "txtBoxName")
        Me.txtBoxName.ForeColor = System.Drawing.Color.Black
        Me.txtBoxName.Name = "txtBoxName"
        '
        'lblBoxName
        '
        resources.ApplyResources(Me.lblBoxName, "lblBoxName")
        Me.lblBoxName.ForeColor = System.Drawing.Color.Black
        Me.lblBoxName.Name = "lblBoxName"
        '
        'TabPageConnection
        '
        Me.TabPageConnection.Controls.Add(Me.panelButtonConnection)
        Me.TabPageConnection.Controls.Add(Me.groupProxy)
        resources.ApplyResources(Me.TabPageConnection, "TabPageConnection")
        Me.TabPageConnection.Name = "TabPageConnection"
        Me.TabPageConnection.UseVisualStyleBackColor = True
        '
        'panelButtonConnection
        '
        Me.panelButtonConnection.Controls.Add(Me.btnUpdConnection)
        resources.ApplyResources(Me.panelButtonConnection, "panelButtonConnection")
        Me.panelButtonConnection.Name = "panelButtonConnection"
        '
        'btnUpdConnection
        '
        resources.ApplyResources(Me.btnUpdConnection, "btnUpdConnection")
        Me.btnUpdConnection.Name = "btnUpdConnection"
        Me.btnUpdConnection.UseVisualStyleBackColor = True
        '
        'groupProxy
        '
        Me.groupProxy.Controls.Add(Me.txtProxyPort)
        Me.groupProxy.Controls.Add(Me.lblProxyPort)
        Me.groupProxy.Controls.Add(Me.chkUseProxy)
        Me.groupProxy.Controls.Add(Me.txtProxyPW)
        Me.groupProxy.Controls.Add(Me.lblProxyPW)
        Me.groupProxy.Controls.Add(Me.txtProxyUser)
        Me.groupProxy.Controls.Add(Me.txtProxyURL)
        Me.groupProxy.Controls.Add(Me.lblProxyUser)
        Me.groupProxy.Controls.Add(Me.lblProxyUrl)
        resources.ApplyResources(Me.groupProxy, "groupProxy")
        Me.groupProxy.Name = "groupProxy"
        Me.groupProxy.TabStop = False
        '
        'txtProxyPort
        '
        Me.txtProxyPort.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.txtProxyPort, "txtProxyPort")
        Me.txtProxyPort.ForeColor = System.Drawing.Color.Black
        Me.txtProxyPort.Name = "txtProxyPort"
        '
        'lblProxyPort
        '
        resources.ApplyResources(Me.lblProxyPort, "lblProxyPort")
        Me.lblProxyPort.ForeColor = System.Drawing.Color.Black
        Me.lblProxyPort.Name = "lblProxyPort"
        '
        'chkUseProxy
        '
        resources.ApplyResources(Me.chkUseProxy, "chkUseProxy")
        Me.chkUseProxy.Name = "chkUseProxy"
        Me.chkUseProxy.UseVisualStyleBackColor = True
        '
        'txtProxyPW
        '
        Me.txtProxyPW.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.txtProxyPW, "txtProxyPW")
        Me.txtProxyPW.ForeColor = System.Drawing.Color.Black
        Me.txtProxyPW.Name = "txtProxyPW"
        '
        'lblProxyPW
        '
        resources.ApplyResources(Me.lblProxyPW, "lblProxyPW")
        Me.lblProxyPW.ForeColor = System.Drawing.Color.Black
        Me.lblProxyPW.Name = "lblProxyPW"
        '
        'txtProxyUser
        '
        Me.txtProxyUser.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.txtProxyUser, "txtProxyUser")
        Me.txtProxyUser.ForeColor = System.Drawing.Color.Black
        Me.txtProxyUser.Name = "txtProxyUser"
        '
        'txtProxyURL
        '
        Me.txtProxyURL.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.txtProxyURL, "txtProxyURL")
        Me.txtProxyURL.ForeColor = System.Drawing.Color.Black
        Me.txtProxyURL.Name = "txtProxyURL"
        '
        'lblProxyUser
        '
        resources.ApplyResources(Me.lblProxyUser, "lblProxyUser")
        Me.lblProxyUser.ForeColor = System.Drawing.Color.Black
        Me.lblProxyUser.Name = "lblProxyUser"
        '
        'lblProxyUrl
        '
        resources.ApplyResources(Me.lblProxyUrl, "lblProxyUrl")
        Me.lblProxyUrl.ForeColor = System.Drawing.Color.Black
        Me.lblProxyUrl.Name = "lblProxyUrl"
        '
        'TabPageOptions
        '
        Me.TabPageOptions.Controls.Add(Me.groupOptions)
        resources.ApplyResources(Me.TabPageOptions, "TabPageOptions")
        Me.TabPageOptions.Name = "TabPageOptions"
        Me.TabPageOptions.UseVisualStyleBackColor = True
        '
        'groupOptions
        '
        Me.groupOptions.Controls.Add(Me.chkResetSettings)
        resources.ApplyResources(Me.groupOptions, "groupOptions")
        Me.groupOptions.Name = "groupOptions"
        Me.groupOptions.TabStop = False
        '
        'chkResetSettings
        '
        resources.ApplyResources(Me.chkResetSettings, "chkResetSettings")
        Me.chkResetSettings.Name = "chkResetSettings"
        Me.chkResetSettings.UseVisualStyleBackColor = True
        '
        'panelSettingsTop
        '
        Me.panelSettingsTop.Controls.Add(Me.lnkSettings)
        Me.panelSettingsTop.Controls.Add(Me.picSettings)
        resources.ApplyResources(Me.panelSettingsTop, "panelSettingsTop")
        Me.panelSettingsTop.Name = "panelSettingsTop"
        '
        'lnkSettings
        '
        Me.lnkSettings.ActiveLinkColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lnkSettings, "lnkSettings")
        Me.lnkSettings.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnkSettings.LinkColor = System.Drawing.Color.Black
        Me.lnkSettings.Name = "lnkSettings"
        Me.lnkSettings.TabStop = True
        '
        'picSettings
        '
        resources.ApplyResources(Me.picSettings, "picSettings")
        Me.picSettings.Image = Global.zalmeno.happy.My.Resources.Resources.Setting16
        Me.picSettings.Name = "picSettings"
        Me.picSettings.TabStop = False
        '
        'panelSpace
        '
        resources.ApplyResources(Me.panelSpace, "panelSpace")
        Me.panelSpace.Name = "panelSpace"
        '
        'panelExLogin
        '
        resources.ApplyResources(Me.panelExLogin, "panelExLogin")
        Me.panelExLogin.BackColor = System.Drawing.Color.White
        Me.panelExLogin.BackColor2 = System.Drawing.Color.Gainsboro
        Me.panelExLogin.BorderColor = System.Drawing.Color.DarkGray
        Me.panelExLogin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelExLogin.Controls.Add(Me.panelLogin)
        Me.panelExLogin.Controls.Add(Me.panelLoginTop)
        Me.panelExLogin.Curvature = 10
        Me.panelExLogin.GradientMode = System.Windows.Forms.LinearGradientMode.Horizontal
        Me.panelExLogin.GradientOffset = 30
        Me.panelExLogin.Name = "panelExLogin"
        '
        'panelLogin
        '
        Me.panelLogin.Controls.Add(Me.lnkLogout)
        Me.panelLogin.Controls.Add(Me.lblSubscriptionState)
        Me.panelLogin.Controls.Add(Me.lnkLogin)
        Me.panelLogin.Controls.Add(Me.txtAuth)
        Me.panelLogin.Controls.Add(Me.txtUser)
        Me.panelLogin.Controls.Add(Me.lblAuth)
        Me.panelLogin.Controls.Add(Me.lblUser)
        resources.ApplyResources(Me.panelLogin, "panelLogin")
        Me.panelLogin.Name = "panelLogin"
        '
        'lnkLogout
        '
        Me.lnkLogout.ActiveLinkColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lnkLogout, "lnkLogout")
        Me.lnkLogout.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkLogout.LinkColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(109, Byte), Integer))
        Me.lnkLogout.Name = "lnkLogout"
        Me.lnkLogout.TabStop = True
        '
        'lblSubscriptionState
        '
        resources.ApplyResources(Me.lblSubscriptionState, "lblSubscriptionState")
        Me.lblSubscriptionState.ForeColor = System.Drawing.Color.Green
        Me.lblSubscriptionState.Name = "lblSubscriptionState"
        '
        'lnkLogin
        '
        Me.lnkLogin.ActiveLinkColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lnkLogin, "lnkLogin")
        Me.lnkLogin.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkLogin.LinkColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(109, Byte), Integer))
        Me.lnkLogin.Name = "lnkLogin"
        Me.lnkLogin.TabStop = True
        '
        'txtAuth
        '
        Me.txtAuth.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.txtAuth, "txtAuth")
        Me.txtAuth.ForeColor = System.Drawing.Color.Black
        Me.txtAuth.Name = "txtAuth"
        '
        'txtUser
        '
        Me.txtUser.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.txtUser, "txtUser")
        Me.txtUser.ForeColor = System.Drawing.Color.Black
        Me.txtUser.Name = "txtUser"
        '
        'lblAuth
        '
        resources.ApplyResources(Me.lblAuth, "lblAuth")
        Me.lblAuth.ForeColor = System.Drawing.Color.Black
        Me.lblAuth.Name = "lblAuth"
        '
        'lblUser
        '
        resources.ApplyResources(Me.lblUser, "lblUser")
        Me.lblUser.ForeColor = System.Drawing.Color.Black
        Me.lblUser.Name = "lblUser"
        '
        'panelLoginTop
        '
        Me.panelLoginTop.Controls.Add(Me.lnkHelpAccount)
        Me.panelLoginTop.Controls.Add(Me.lnkAccount)
        Me.panelLoginTop.Controls.Add(Me.picLoginKey)
        resources.ApplyResources(Me.panelLoginTop, "panelLoginTop")
        Me.panelLoginTop.Name = "panelLoginTop"
        '
        'lnkHelpAccount
        '
        Me.lnkHelpAccount.ActiveLinkColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lnkHelpAccount, "lnkHelpAccount")
        Me.lnkHelpAccount.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkHelpAccount.LinkColor = System.Drawing.Color.Blue
        Me.lnkHelpAccount.Name = "lnkHelpAccount"
        Me.lnkHelpAccount.TabStop = True
        '
        'lnkAccount
        '
        Me.lnkAccount.ActiveLinkColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lnkAccount, "lnkAccount")
        Me.lnkAccount.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnkAccount.LinkColor = System.Drawing.Color.Black
        Me.lnkAccount.Name = "lnkAccount"
        Me.lnkAccount.TabStop = True
        '
        'picLoginKey
        '
        resources.ApplyResources(Me.picLoginKey, "picLoginKey")
        Me.picLoginKey.Image = Global.zalmeno.happy.My.Resources.Resources.Login16
        Me.picLoginKey.Name = "picLoginKey"
        Me.picLoginKey.TabStop = False
        '
        'panelMainContainer
        '
        Me.panelMainContainer.Controls.Add(Me.PanelExMain)
        resources.ApplyResources(Me.panelMainContainer, "panelMainContainer")
        Me.panelMainContainer.Name = "panelMainContainer"
        '
        'PanelExMain
        '
        Me.PanelExMain.BackColor = System.Drawing.Color.White
        Me.PanelExMain.BorderColor = System.Drawing.Color.DarkGray
        Me.PanelExMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelExMain.Controls.Add(Me.panelExLibary)
        Me.PanelExMain.Controls.Add(Me.panelUpdateBox)
        Me.PanelExMain.Controls.Add(Me.panelBoxContent)
        Me.PanelExMain.Curvature = 10
        Me.PanelExMain.CurveMode = System.Windows.Forms.CornerCurveMode.RightBottom_LeftBottom
        resources.ApplyResources(Me.PanelExMain, "PanelExMain")
        Me.PanelExMain.Name = "PanelExMain"
        '
        'panelExLibary
        '
        Me.panelExLibary.BackColor = System.Drawing.Color.Transparent
        Me.panelExLibary.BackColor2 = System.Drawing.Color.Transparent
        Me.panelExLibary.BorderColor = System.Drawing.Color.DarkGray
        Me.panelExLibary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelExLibary.Controls.Add(Me.SplitContainerTherapies)
        Me.panelExLibary.Controls.Add(Me.panelLibaryTop)
        Me.panelExLibary.Controls.Add(Me.panelNoTherapies)
        Me.panelExLibary.Curvature = 10
        Me.panelExLibary.CurveMode = System.Windows.Forms.CornerCurveMode.RightBottom_LeftBottom
        resources.ApplyResources(Me.panelExLibary, "panelExLibary")
        Me.panelExLibary.Name = "panelExLibary"
        '
        'SplitContainerTherapies
        '
        Me.SplitContainerTherapies.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.SplitContainerTherapies, "SplitContainerTherapies")
        Me.SplitContainerTherapies.Name = "SplitContainerTherapies"
        '
        'SplitContainerTherapies.Panel1
        '
        Me.SplitContainerTherapies.Panel1.Controls.Add(Me.trvCategories)
        '
        'SplitContainerTherapies.Panel2
        '
        Me.SplitContainerTherapies.Panel2.Controls.Add(Me.lvwTherapies)
        '
        'trvCategories
        '
        Me.trvCategories.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.trvCategories, "trvCategories")
        Me.trvCategories.Name = "trvCategories"
        '
        'lvwTherapies
        '
        Me.lvwTherapies.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.lvwTherapies, "lvwTherapies")
        Me.lvwTherapies.Name = "lvwTherapies"
        Me.lvwTherapies.UseCompatibleStateImageBehavior = False
        '
        'panelLibaryTop
        '
        Me.panelLibaryTop.Controls.Add(Me.panelSearch)
        Me.panelLibaryTop.Controls.Add(Me.lblTherapyLibary)
        resources.ApplyResources(Me.panelLibaryTop, "panelLibaryTop")
        Me.panelLibaryTop.Name = "panelLibaryTop"
        '
        'panelSearch
        '
        Me.panelSearch.Controls.Add(Me.PanelExSearch)
        resources.ApplyResources(Me.panelSearch, "panelSearch")
        Me.panelSearch.Name = "panelSearch"
        '
        'PanelExSearch
        '
        Me.PanelExSearch.BackColor = System.Drawing.Color.White
        Me.PanelExSearch.BorderColor = System.Drawing.Color.DarkGray
        Me.PanelExSearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelExSearch.Controls.Add(Me.txtSearch)
        Me.PanelExSearch.Controls.Add(Me.picSearch)
        Me.PanelExSearch.Curvature = 8
        resources.ApplyResources(Me.PanelExSearch, "PanelExSearch")
        Me.PanelExSearch.Name = "PanelExSearch"
        '
        'txtSearch
        '
        Me.txtSearch.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtSearch, "txtSearch")
        Me.txtSearch.Name = "txtSearch"
        '
        'picSearch
        '
        resources.ApplyResources(Me.picSearch, "picSearch")
        Me.picSearch.Image = Global.zalmeno.happy.My.Resources.Resources.Search16
        Me.picSearch.Name = "picSearch"
        Me.picSearch.TabStop = False
        '
        'lblTherapyLibary
        '
        resources.ApplyResources(Me.lblTherapyLibary, "lblTherapyLibary")
        Me.lblTherapyLibary.Name = "lblTherapyLibary"
        '
        'panelNoTherapies
        '
        Me.panelNoTherapies.Controls.Add(Me.lblNoTherapies)
        resources.ApplyResources(Me.panelNoTherapies, "panelNoTherapies")
        Me.panelNoTherapies.Name = "panelNoTherapies"
        '
        'lblNoTherapies
        '
        resources.ApplyResources(Me.lblNoTherapies, "lblNoTherapies")
        Me.lblNoTherapies.Name = "lblNoTherapies"
        '
        'panelUpdateBox
        '
        Me.panelUpdateBox.Controls.Add(Me.panelUpdateQbox)
        resources.ApplyResources(Me.panelUpdateBox, "panelUpdateBox")
        Me.panelUpdateBox.Name = "panelUpdateBox"
        '
        'panelUpdateQbox
        '
        Me.panelUpdateQbox.Controls.Add(Me.lnkUpdateQBox)
        Me.panelUpdateQbox.Controls.Add(Me.lnkImgUpdateQBox)
        resources.ApplyResources(Me.panelUpdateQbox, "panelUpdateQbox")
        Me.panelUpdateQbox.Name = "panelUpdateQbox"
        '
        'lnkUpdateQBox
        '
        Me.lnkUpdateQBox.ActiveLinkColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lnkUpdateQBox, "lnkUpdateQBox")
        Me.lnkUpdateQBox.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkUpdateQBox.LinkColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(109, Byte), Integer))
        Me.lnkUpdateQBox.Name = "lnkUpdateQBox"
        Me.lnkUpdateQBox.TabStop = True
        '
        'lnkImgUpdateQBox
        '
        Me.lnkImgUpdateQBox.ActiveLinkColor = System.Drawing.Color.Black
        Me.lnkImgUpdateQBox.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.lnkImgUpdateQBox, "lnkImgUpdateQBox")
        Me.lnkImgUpdateQBox.Image = Global.zalmeno.happy.My.Resources.Resources.btnstart
        Me.lnkImgUpdateQBox.LinkColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(109, Byte), Integer))
        Me.lnkImgUpdateQBox.Name = "lnkImgUpdateQBox"
        '
        'panelBoxContent
        '
        Me.panelBoxContent.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.panelBoxContent, "panelBoxContent")
        Me.panelBoxContent.Name = "panelBoxContent"
        '
        'imgListTreeview
        '
        Me.imgListTreeview.ImageStream = CType(resources.GetObject("imgListTreeview.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgListTreeview.TransparentColor = System.Drawing.Color.Transparent
        Me.imgListTreeview.Images.SetKeyName(0, "Categorylist")
        Me.imgListTreeview.Images.SetKeyName(1, "Categorylist_sel")
        Me.imgListTreeview.Images.SetKeyName(2, "Therapylist")
        Me.imgListTreeview.Images.SetKeyName(3, "Therapylist_sel")
        '
        'imgListListview
        '
        Me.imgListListview.ImageStream = CType(resources.GetObject("imgListListview.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgListListview.TransparentColor = System.Drawing.Color.Transparent
        Me.imgListListview.Images.SetKeyName(0, "pointGreen.ico")
        Me.imgListListview.Images.SetKeyName(1, "pointOrange.ico")
        '
        'imgListMain
        '
        Me.imgListMain.ImageStream = CType(resources.GetObject("imgListMain.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgListMain.TransparentColor = System.Drawing.Color.Transparent
        Me.imgListMain.Images.SetKeyName(0, "Web.ico")
        Me.imgListMain.Images.SetKeyName(1, "Attention.ico")
        Me.imgListMain.Images.SetKeyName(2, "Box3.ico")
        Me.imgListMain.Images.SetKeyName(3, "BoxHappy.ico")
        Me.imgListMain.Images.SetKeyName(4, "InitWeb.ico")
        Me.imgListMain.Images.SetKeyName(5, "Recover.ico")
        '
        'panelExTop
        '
        Me.panelExTop.BackColor = System.Drawing.Color.White
        Me.panelExTop.BackColor2 = System.Drawing.Color.Gainsboro
        Me.panelExTop.BorderColor = System.Drawing.Color.White
        Me.panelExTop.Controls.Add(Me.panelServerStatus)
        Me.panelExTop.Controls.Add(Me.picHappyLogo)
        Me.panelExTop.Controls.Add(Me.panelLabelZalmenoBox)
        resources.ApplyResources(Me.panelExTop, "panelExTop")
        Me.panelExTop.GradientMode = System.Windows.Forms.LinearGradientMode.Vertical
        Me.panelExTop.GradientOffset = 60
        Me.panelExTop.Name = "panelExTop"
        '
        'panelServerStatus
        '
        Me.panelServerStatus.BackColor = System.Drawing.Color.Gainsboro
        Me.panelServerStatus.Controls.Add(Me.picServerStatus)
        resources.ApplyResources(Me.panelServerStatus, "panelServerStatus")
        Me.panelServerStatus.Name = "panelServerStatus"
        '
        'picServerStatus
        '
        Me.picServerStatus.Image = Global.zalmeno.happy.My.Resources.Resources.NoWeb
        resources.ApplyResources(Me.picServerStatus, "picServerStatus")
        Me.picServerStatus.Name = "picServerStatus"
        Me.picServerStatus.TabStop = False
        '
        'picHappyLogo
        '
        resources.ApplyResources(Me.picHappyLogo, "picHappyLogo")
        Me.picHappyLogo.Image = Global.zalmeno.happy.My.Resources.Resources.quinthappy_logo
        Me.picHappyLogo.Name = "picHappyLogo"
        Me.picHappyLogo.TabStop = False
        '
        'panelLabelZalmenoBox
        '
        Me.panelLabelZalmenoBox.Controls.Add(Me.PanelExStatus)
        resources.ApplyResources(Me.panelLabelZalmenoBox, "panelLabelZalmenoBox")
        Me.panelLabelZalmenoBox.Name = "panelLabelZalmenoBox"
        '
        'PanelExStatus
        '
        Me.PanelExStatus.BackColor = System.Drawing.Color.White
        Me.PanelExStatus.BorderColor = System.Drawing.Color.DarkGray
        Me.PanelExStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelExStatus.Controls.Add(Me.panelProgressBar)
        Me.PanelExStatus.Curvature = 20
        resources.ApplyResources(Me.PanelExStatus, "PanelExStatus")
        Me.PanelExStatus.MinimumSize = New System.Drawing.Size(400, 0)
        Me.PanelExStatus.Name = "PanelExStatus"
        '
        'panelProgressBar
        '
        Me.panelProgressBar.Controls.Add(Me.lblCaption)
        Me.panelProgressBar.Controls.Add(Me.pgBarState)
        resources.ApplyResources(Me.panelProgressBar, "panelProgressBar")
        Me.panelProgressBar.Name = "panelProgressBar"
        '
        'lblCaption
        '
        resources.ApplyResources(Me.lblCaption, "lblCaption")
        Me.lblCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(109, Byte), Integer))
        Me.lblCaption.Name = "lblCaption"
        '
        'pgBarState
        '
        resources.ApplyResources(Me.pgBarState, "pgBarState")
        Me.pgBarState.Name = "pgBarState"
        Me.pgBarState.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        '
        'formContentHappy
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.panelMainContainer)
        Me.Controls.Add(Me.panelTools)
        Me.Controls.Add(Me.panelExTop)
        Me.KeyPreview = True
        Me.Name = "formContentHappy"
        Me.panelTools.ResumeLayout(False)
        Me.panelTools.PerformLayout()
        Me.PanelEx5e.ResumeLayout(False)
        Me.Panel5e.ResumeLayout(False)
        Me.Panel5eTop.ResumeLayout(False)
        Me.Panel5eTop.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelExHelp.ResumeLayout(False)
        Me.PanelHelp.ResumeLayout(False)
        Me.PanelHelp.PerformLayout()
        Me.PanelHelpTop.ResumeLayout(False)
        Me.PanelHelpTop.PerformLayout()
        CType(Me.picHelp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelExSettings.ResumeLayout(False)
        Me.panelTabSettings.ResumeLayout(False)
        Me.tabSettings.ResumeLayout(False)
        Me.TabPageDevice.ResumeLayout(False)
        Me.TabPageDevice.PerformLayout()
        CType(Me.picRecovery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageConnection.ResumeLayout(False)
        Me.panelButtonConnection.ResumeLayout(False)
        Me.groupProxy.ResumeLayout(False)
        Me.groupProxy.PerformLayout()
        Me.TabPageOptions.ResumeLayout(False)
        Me.groupOptions.ResumeLayout(False)
        Me.groupOptions.PerformLayout()
        Me.panelSettingsTop.ResumeLayout(False)
        Me.panelSettingsTop.PerformLayout()
        CType(Me.picSettings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelExLogin.ResumeLayout(False)
        Me.panelLogin.ResumeLayout(False)
        Me.panelLogin.PerformLayout()
        Me.panelLoginTop.ResumeLayout(False)
        Me.panelLoginTop.PerformLayout()
        CType(Me.picLoginKey, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelMainContainer.ResumeLayout(False)
        Me.PanelExMain.ResumeLayout(False)
        Me.panelExLibary.ResumeLayout(False)
        Me.SplitContainerTherapies.Panel1.ResumeLayout(False)
        Me.SplitContainerTherapies.Panel2.ResumeLayout(False)
        Me.SplitContainerTherapies.ResumeLayout(False)
        Me.panelLibaryTop.ResumeLayout(False)
        Me.panelLibaryTop.PerformLayout()
        Me.panelSearch.ResumeLayout(False)
        Me.PanelExSearch.ResumeLayout(False)
        Me.PanelExSearch.PerformLayout()
        CType(Me.picSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelNoTherapies.ResumeLayout(False)
        Me.panelUpdateBox.ResumeLayout(False)
        Me.panelUpdateQbox.ResumeLayout(False)
        Me.panelUpdateQbox.PerformLayout()
        Me.panelExTop.ResumeLayout(False)
        Me.panelServerStatus.ResumeLayout(False)
        Me.panelServerStatus.PerformLayout()
        CType(Me.picServerStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picHappyLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelLabelZalmenoBox.ResumeLayout(False)
        Me.PanelExStatus.ResumeLayout(False)
        Me.panelProgressBar.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
