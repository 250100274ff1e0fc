''' <summary>
''' Runs the box session screen. When the form is first shown, it connects to an available box and
''' picks a program type from the box's function type, plus an optional dongle and web login. It
''' then fills panelMain with a program editor and memory pie, or a test-box replay screen, or
''' closes with OK at once. Box events are forwarded with BeginInvoke to InitHandler,
''' UpdateOnProgramChanged and the test-box handlers. The nested panel classes raise events that the
''' form turns into edits of the box data, or into file copies and deletes between the tbpath and
''' ebpath folders. Reset and delete-all requests close the form with Abort.
''' </summary>
Public Class formContent
    Inherits formWizard

    ''' <summary>
    ''' Holds panelMain's own control collection, not a snapshot of it. Name lookups such as
    ''' "panelProgram0" or "panelSelectTest" therefore find whatever CreateContentUI or
    ''' CreateTestBoxUI last placed in the panel.
    ''' </summary>
    Protected programControls As Control.ControlCollection
    Protected boxConnector As zalmeno.QBox.qboxconnector
    ''' <summary>
    ''' Six translucent colors (alpha 70) for the pie. UpdateData cycles the program slices through
    ''' the first five and gives the last one to the free slice.
    ''' </summary>
    Protected pieColors As Drawing.Color()
    ''' <summary>
    ''' ebpath and tbpath are set only in the test-box branch of InitHandler, from GetEBPATH and
    ''' ManageTBPATH. Each ends in a backslash unless it is empty. The results panel reads ebpath
    ''' and the selector panel reads tbpath.
    ''' </summary>
    Protected ebpath As String
    Protected tbpath As String
    ''' <summary>
    ''' Set by connecting for a patient box when no dongle was found. CreateContentUI then locks
    ''' every program panel it creates.
    ''' </summary>
    Private _lockProgramContent As Boolean

    ''' <summary>
    ''' Builds the form in its connecting state with the back and next buttons hidden. No box is
    ''' touched here, because connecting runs from the Shown handler.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist erforderlich für den Windows Form-Designer.
        InitializeComponent()

        pieColors = {Drawing.Color.FromArgb(70, zalmeno.Color.Orange), _
                     Drawing.Color.FromArgb(70, zalmeno.Color.Yellow), _
                     Drawing.Color.FromArgb(70, zalmeno.Color.Green), _
                     Drawing.Color.FromArgb(70, zalmeno.Color.Blue), _
                     Drawing.Color.FromArgb(70, zalmeno.Color.Violet), _
                     Drawing.Color.FromArgb(70, Drawing.Color.Blue)}

        programControls = Me.panelMain.Controls

        Me.Text = My.Resources.ApplicationTitle

        Me.Title = "ZalmenoBox"

        Me.ShowBackButton = False
        Me.ShowNextButton = False

        _lockProgramContent = False

        CreateConnectingUI()
        ' InitializePieChart reads pieMemory.Parent.Font, so pieMemory must already sit in a
        ' parent when this runs.
        InitializePieChart()


    End Sub

    ''' <summary>
    ''' Controls built by CreateConnectingUI. connecting switches them between the busy state
    ''' (progress bar and text) and the failed state (retry link and button).
    ''' </summary>
    Protected pgbConnecting As ProgressBar
    Protected lblConnectingText As AutoSizeLabel
    Protected lblConnectingFailed As AutoSizeLinkLabel
    Protected cmdConnect As Button
    ''' <summary>
    ''' Connects to an available box and sets Main.EnabledProgramType from its function type. A test
    ''' box gives testbox. A medical box gives medical with a dongle and enduser without. A patient
    ''' box gives medical. An end-user box gives enduser unless the dongle and a web login raise it
    ''' to medical. Type 254 gives medical only with dongle serial 10002. Rejected boxes are closed
    ''' and the failed state is shown. On success the box's error event is hooked, and InitHandler
    ''' runs either at once or once the header has synced.
    ''' </summary>
    Protected Sub connecting()

        pgbConnecting.Visible = True
        lblConnectingText.Visible = True
        lblConnectingFailed.Visible = False
        cmdConnect.Visible = False

        ' DoEvents lets the busy controls paint before connectAvailable runs on this same thread.
        System.Windows.Forms.Application.DoEvents()

        boxConnector = New zalmeno.QBox.qboxconnector
        ' A Nothing result leads to the failed state in the Else at the end. From there the retry
        ' link or button calls connecting again, with a new connector each time.
        Main.qBox = boxConnector.connectAvailable

        If qBox IsNot Nothing Then

            ' Only five function types pass: medical, testbox, enduser, medicalPatient and the raw
            ' value 254. Any other type shows the box name, with NUL characters turned into
            ' spaces, in a message. It then closes the box, clears Main.qBox and restores the
            ' failed state so the user can retry.
            If (qBox.functionType <> zalmeno.QBox.QBox30.QBoxFunctionType.medical) And _
                (qBox.functionType <> zalmeno.QBox.QBox30.QBoxFunctionType.testbox) And _
                (qBox.functionType <> zalmeno.QBox.QBox30.QBoxFunctionType.enduser) And _
                (qBox.functionType <> zalmeno.QBox.QBox30.QBoxFunctionType.medicalPatient) And _
                (qBox.functionType <> CType(254, zalmeno.QBox.QBox30.QBoxFunctionType)) Then

                MsgBox(My.Resources.ConnectingInvalidFunctype.Replace("$name", qBox.Name.Replace(Chr(0), " "c)), MsgBoxStyle.Information)

                qBox.close()
                Main.qBox = Nothing

                pgbConnecting.Visible = False
                lblConnectingText.Visible = False
                lblConnectingFailed.Visible = True
                cmdConnect.Visible = True
                Return
            End If

            ' An end-user box starts as enduser. With a dongle whose data reads and whose serial
            ' is 10002, the serial is sent to the web service as the user name, and a valid login
            ' upgrades the type to medical. If the service does not connect, only a warning is
            ' shown and the type stays enduser.
            If qBox.functionType = zalmeno.QBox.QBox30.QBoxFunctionType.enduser Then
                '******************************** USER BOX ********************************
                Main.EnabledProgramType = ProgramFunctionType.enduser
                If Main.DongleFound Then

                    System.Windows.Forms.Application.DoEvents()

                    If Main.dongle.readDongleData Then
                        Dim myval As Integer = Main.dongle.serial
                        If (myval > 0) And (myval = 10002) Then
                            'Prüfung des Master account möglich
                            Dim happy As zalmeno.happy.ServiceClient = New zalmeno.happy.ServiceClient
                            Dim userlogin As zalmeno.happy.ServiceClient.UserLogin = New zalmeno.happy.ServiceClient.UserLogin
                            userlogin.UserName = myval.ToString

                            If happy.InitServiceConnection(False) = zalmeno.happy.ServiceClient.ClientConnectionState.ServiceConnected Then
                                userlogin = happy.RequestLoginStatus(userlogin.UserName, userlogin.UserAuthentication, 0)
                                If userlogin.ValidLogin Then
                                    Main.EnabledProgramType = ProgramFunctionType.medical
                                End If
                            Else
                                MsgBox("Prüfung der Master Berechtigung für QBox Happy nicht möglich da Initialisierung des Webservices fehlgeschlagen!", MsgBoxStyle.Exclamation)
                            End If
                            happy = Nothing
                            userlogin = Nothing
                        End If
                    End If
                End If

            ElseIf qBox.functionType = zalmeno.QBox.QBox30.QBoxFunctionType.medical Then
                '******************************** MEDICAL BOX ********************************
                If Main.DongleFound Then
                    ' A medical box gets medical access only with a dongle present. Without one it
                    ' becomes enduser, and InitHandler then closes the form with OK instead of
                    ' opening the editor.
                    Main.EnabledProgramType = ProgramFunctionType.medical
                Else
                    Main.EnabledProgramType = ProgramFunctionType.enduser
                End If

            ElseIf qBox.functionType = zalmeno.QBox.QBox30.QBoxFunctionType.testbox Then
                '******************************** TESTBOX ********************************
                Main.EnabledProgramType = ProgramFunctionType.testbox

            ElseIf qBox.functionType = zalmeno.QBox.QBox30.QBoxFunctionType.medicalPatient Then
                '******************************** PATIENT ********************************
                Main.EnabledProgramType = ProgramFunctionType.medical
                ' A patient box always opens the medical editor, but without a dongle the program
                ' panels are created locked.
                If Main.DongleFound = False Then
                    _lockProgramContent = True
                End If

            ElseIf qBox.functionType = CType(254, zalmeno.QBox.QBox30.QBoxFunctionType) Then

                '******************************** QBOX S ********************************
                If Main.DongleFound Then

                    System.Windows.Forms.Application.DoEvents()

                    ' For type 254 the dongle serial must be 10002; any other serial rejects the
                    ' box exactly like an unsupported type. If no dongle is found or its data
                    ' cannot be read, this branch sets nothing, so EnabledProgramType keeps the
                    ' value it already had.
                    If Main.dongle.readDongleData Then
                        Dim myval As Integer = Main.dongle.serial
                        If (myval = 10002) Then
                            Main.EnabledProgramType = ProgramFunctionType.medical
                        Else
                            MsgBox(My.Resources.ConnectingInvalidFunctype.Replace("$name", qBox.Name.Replace(Chr(0), " "c)), MsgBoxStyle.Information)

                            qBox.close()
                            Main.qBox = Nothing

                            pgbConnecting.Visible = False
                            lblConnectingText.Visible = False
                            lblConnectingFailed.Visible = True
                            cmdConnect.Visible = True
                            Return
                        End If
                    End If
                End If
            Else
                '******************************** UNBEKANNT ********************************
                Main.EnabledProgramType = ProgramFunctionType.unknown
            End If

            ' The patient branch above sets medical, so this runs for every patient box. The
            ' dongle object is dropped and the dongle protection is set up again.
            If (Main.EnabledProgramType <> ProgramFunctionType.enduser) And (qBox.functionType = zalmeno.QBox.QBox30.QBoxFunctionType.medicalPatient) Then
                'falls Änderung auf Medicalpatient, Dongleobjekt und Flag neu erstellen
                Main.dongle = Nothing
                Main.initDongleSoftwareProtection(True, True)
            End If

            ' Errors are subscribed before any InitHandler call, so faults raised during header
            ' sync or test-box setup reach qboxExceptionHandler.
            AddHandler qBox.ErrorOccured, AddressOf qbox_Exception

            ' A test box goes straight to InitHandler, and so does any other box whose header is
            ' already synced. Otherwise both HeaderReady and SyncStateChanged are watched, and
            ' whichever reports a ready header queues InitHandler on the form's thread.
            If qBox.functionType = zalmeno.QBox.QBox30.QBoxFunctionType.testbox Then
                'Die testbox benötigt keinen sync. von Headerdaten
                InitHandler(Nothing, Nothing)
            Else
                If qBox.CurrentSyncState = zalmeno.QBox.QBox30.syncState.HeaderReady Then
                    InitHandler(Nothing, Nothing)
                Else
                    AddHandler qBox.HeaderReady, AddressOf Me.qbox_HeaderReady
                    AddHandler qBox.SyncStateChanged, AddressOf Me.qbox_SyncStateChanged
                End If
            End If
        Else
            ' No box was found: the retry link and button are shown, and both call connecting
            ' again.
            pgbConnecting.Visible = False
            lblConnectingText.Visible = False
            lblConnectingFailed.Visible = True
            cmdConnect.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Test-box state changes are handed to TestboxStateHandler on the form's thread. Before the
    ''' window handle exists, BeginInvoke cannot be used, so the event is not forwarded.
    ''' </summary>
    Private Sub Testbox_StateChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.IsHandleCreated Then
            Me.BeginInvoke(New EventHandler(AddressOf TestboxStateHandler))
        End If
    End Sub

    ''' <summary>
    ''' A memory-exhausted event queues ResetTestboxHandler, which offers the reset.
    ''' </summary>
    Private Sub Testbox_MemoryExhausted(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.IsHandleCreated Then
            Me.BeginInvoke(New EventHandler(AddressOf ResetTestboxHandler))
        End If
    End Sub

    Private Sub qbox_HeaderReady(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.IsHandleCreated Then
            Me.BeginInvoke(New EventHandler(AddressOf InitHandler))
        End If
    End Sub

    ''' <summary>
    ''' Only a change that reaches HeaderReady queues InitHandler. The sender is cast to QBox30, so
    ''' this handler may be attached only to such a box.
    ''' </summary>
    Private Sub qbox_SyncStateChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.IsHandleCreated Then
            If CType(sender, zalmeno.QBox.QBox30).CurrentSyncState = zalmeno.QBox.QBox30.syncState.HeaderReady Then
                Me.BeginInvoke(New EventHandler(AddressOf InitHandler))
            End If
        End If
    End Sub

    ''' <summary>
    ''' The box's errors, on the UI thread and as 004's QBoxCtrl.qbox_Exception handles them: a timeout
    ''' or an invalid operation closes the box; thread abort, I/O and disposed-port errors are ignored;
    ''' any other error stops a test box with delete all. Every error is logged.
    ''' </summary>
    Private Sub qbox_Exception(ByVal sender As Object, ByVal e As zalmeno.QBox.cQBox.ExceptionEventArgs)
        If Me.IsHandleCreated Then
            Me.BeginInvoke(New EventHandler(Of zalmeno.QBox.cQBox.ExceptionEventArgs)(AddressOf qboxExceptionHandler), sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Cases compare the exception's exact type name, so a subclass does not match its parent's
    ''' case. A FileNotFoundException, for example, is an IOException but falls into Case Else.
    ''' Cases without a body end the Select with the error only logged.
    ''' </summary>
    Private Sub qboxExceptionHandler(ByVal sender As Object, ByVal e As zalmeno.QBox.cQBox.ExceptionEventArgs)
        zalmeno.util.log.writeLine(e.Exception.ToString)
        Select Case e.Exception.GetType.ToString
            Case GetType(TimeoutException).ToString, GetType(InvalidOperationException).ToString
                CType(sender, zalmeno.QBox.QBox30).close()
            Case GetType(Threading.ThreadAbortException).ToString
            Case GetType(IO.IOException).ToString
            Case GetType(ObjectDisposedException).ToString
            Case Else
                If CType(sender, zalmeno.QBox.QBox30).functionType = zalmeno.QBox.QBox30.QBoxFunctionType.testbox Then
                    CType(sender, zalmeno.QBox.QBox30).issueDeleteAllCommand(True)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Builds the screen that fits Main.EnabledProgramType once the box is ready: the test-box
    ''' screen, the medical editor, or an immediate close with OK for enduser and any other type.
    ''' The non-test branches detach the two sync handlers, so later HeaderReady or SyncStateChanged
    ''' events do not queue this method again.
    ''' </summary>
    Private Sub InitHandler(ByVal sender As Object, ByVal e As System.EventArgs)

        If Main.EnabledProgramType = ProgramFunctionType.testbox Then

            ' The test box gets a 10-second InittickerInterval and its two state events. A
            ' stop-replay command is sent, so no replay is left running when the screen appears.
            qBox.InittickerInterval = 10000
            AddHandler qBox.TestboxStateChanged, AddressOf Me.Testbox_StateChanged
            AddHandler qBox.TestboxMemoryExhausted, AddressOf Me.Testbox_MemoryExhausted
            qBox.issueStopReplayCommand()

            Me.Title = My.Resources.ZalmenoBoxT

            linkHelp1.Text = "Schnelleinstieg ZalmenoBox-T"
            linkHelp2.Text = "Info Anwendungsprogramme"

            ' The test screen is laid out larger than the editor, so the form grows by 70 pixels
            ' in width and 30 in height.
            Me.Width = Me.Width + 70
            Me.Height = Me.Height + 30

            ' The trailing backslash is added only to non-empty paths. An empty ebpath or tbpath
            ' means no folder was found, and the panels then list nothing, because
            ' Directory.Exists fails for them.
            ebpath = GetEBPATH()
            If ebpath.Length > 0 Then
                If Not ebpath.EndsWith("\") Then ebpath = ebpath & "\"
            End If
            tbpath = ManageTBPATH(ebpath)
            If tbpath.Length > 0 Then
                If Not tbpath.EndsWith("\") Then tbpath = tbpath & "\"
            End If
            CreateTestBoxUI()

        ElseIf Main.EnabledProgramType = ProgramFunctionType.enduser Then

            'kein weiterer Zugriff auf BOx nötig. Versionstest muß hier nicht stattfinden

            RemoveHandler qBox.HeaderReady, AddressOf Me.qbox_HeaderReady
            RemoveHandler qBox.SyncStateChanged, AddressOf Me.qbox_SyncStateChanged

            ' The end-user type needs no further box access. A service client is stored in Main,
            ' and setting DialogResult ends the form when it is shown modally.
            Main.qhappyClient = New zalmeno.happy.ServiceClient
            Me.DialogResult = DialogResult.OK

        ElseIf Main.EnabledProgramType = ProgramFunctionType.medical Then

            ' The medical editor follows later changes to the box data through ProgramChanged,
            ' which refreshes panels and pie via UpdateOnProgramChanged.
            RemoveHandler qBox.HeaderReady, AddressOf Me.qbox_HeaderReady
            RemoveHandler qBox.SyncStateChanged, AddressOf Me.qbox_SyncStateChanged

            'Bearbeitung von Programminhaltsänderungen
            AddHandler qBox.data.ProgramChanged, AddressOf Me.qbox_Data_ProgramChanged

            ' The content UI is built only when the form has a handle, the same condition every
            ' box callback here requires.
            If Me.IsHandleCreated Then

                Title = My.Resources.ZalmenoBox3

                CreateContentUI()
                ' UpdateData fills the panels before their events are wired. Writing the comment
                ' text boxes here therefore does not raise commentsChanged and echo the same texts
                ' back into the box.
                UpdateData()

                For Each c As Control In panelMain.Controls
                    ' The test is for the exact type panelProgram, so the spacer panels between
                    ' programs are skipped.
                    If c.GetType = GetType(panelProgram) Then
                        AddHandler CType(c, panelProgram).Opened, AddressOf Me.panelDrop_Opened
                        AddHandler CType(c, panelProgram).BeforeOpen, AddressOf Me.panelDrop_BeforeOpen
                        AddHandler CType(c, panelProgram).BeforeClose, AddressOf Me.panelDrop_BeforeClose
                        AddHandler CType(c, panelProgram).Closed, AddressOf Me.panelDrop_Closed
                        AddHandler CType(c, panelProgram).linkOpenClicked, AddressOf Me.linkOpenClicked
                        AddHandler CType(c, panelProgram).linkDeleteClicked, AddressOf Me.linkDeleteClicked
                        AddHandler CType(c, panelProgram).commentsChanged, AddressOf Me.commentsChanged
                    End If
                Next

            End If
        Else

            RemoveHandler qBox.HeaderReady, AddressOf Me.qbox_HeaderReady
            RemoveHandler qBox.SyncStateChanged, AddressOf Me.qbox_SyncStateChanged

            ' Unknown types close the form with OK without showing any content.
            Me.DialogResult = DialogResult.OK

        End If

    End Sub

    ''' <summary>
    ''' Set while UpdateOnProgramChanged runs, so a nested call during the refresh returns at once.
    ''' </summary>
    Private bProgramChangeHandled As Boolean
    Private Sub qbox_Data_ProgramChanged()
        If Me.IsHandleCreated Then
            Me.BeginInvoke(New EventHandler(AddressOf UpdateOnProgramChanged))
        End If
    End Sub

    ''' <summary>
    ''' Refreshes panels and pie after the box data changed. commentsChanged is detached during
    ''' UpdateData and attached again afterwards, so the comments copied from the box into the text
    ''' boxes are not written straight back.
    ''' </summary>
    Private Sub UpdateOnProgramChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.IsHandleCreated Then
            If bProgramChangeHandled Then Return

            bProgramChangeHandled = True
            For Each c As Control In panelMain.Controls
                If c.GetType = GetType(panelProgram) Then
                    RemoveHandler CType(c, panelProgram).commentsChanged, AddressOf Me.commentsChanged
                End If
            Next

            UpdateData()

            For Each c As Control In panelMain.Controls
                If c.GetType = GetType(panelProgram) Then
                    AddHandler CType(c, panelProgram).commentsChanged, AddressOf Me.commentsChanged
                End If
            Next

            bProgramChangeHandled = False
        End If
    End Sub

    ''' <summary>
    ''' Replaces panelMain's content with the connecting panel. It holds a header label, the status
    ''' text and retry link sharing one fill area with the connect button below them, and a marquee
    ''' progress bar at the bottom. The wizard is switched to its no-content layout mode first. Both
    ''' the retry link and the button are wired to connecting.
    ''' </summary>
    Protected Sub CreateConnectingUI()

        Dim panelHelp As System.Windows.Forms.PanelEx = New System.Windows.Forms.PanelEx()
        Dim panelHelpText As System.Windows.Forms.Panel = New System.Windows.Forms.Panel()
        ' These local linkHelp1 and linkHelp2 shadow the form's fields of the same names.
        ' InitHandler relabels the form's fields, not these.
        Dim linkHelp1 As AutoSizeLinkLabel = New AutoSizeLinkLabel()
        Dim linkHelp2 As AutoSizeLinkLabel = New AutoSizeLinkLabel()
        Dim lblHelp As System.Windows.Forms.Label = New System.Windows.Forms.Label()
        Dim picHelp As System.Windows.Forms.PictureBox = New System.Windows.Forms.PictureBox()
        Dim panelSpacer As System.Windows.Forms.Panel = New System.Windows.Forms.Panel()

        Dim panelConnecting As System.Windows.Forms.PanelEx = New System.Windows.Forms.PanelEx()
        Dim panelConnectingText As System.Windows.Forms.Panel = New System.Windows.Forms.Panel()
        lblConnectingText = New AutoSizeLabel
        lblConnectingFailed = New AutoSizeLinkLabel
        Dim lblConnecting As System.Windows.Forms.Label = New System.Windows.Forms.Label()
        cmdConnect = New System.Windows.Forms.Button
        pgbConnecting = New System.Windows.Forms.ProgressBar()

        ' 
        ' panelConnecting
        '

        Me.panelMain.SuspendLayout()
        panelConnecting.SuspendLayout()
        panelConnectingText.SuspendLayout()
        Me.SuspendLayout()

        MyBase.LayoutMode = formWizard.LayoutModes.nocontent
        ' Clearing panelMain drops whatever content was there, so after this call only the
        ' connecting panel remains.
        Me.panelMain.Controls.Clear()

        panelHelp.Visible = False

        Me.panelMain.Controls.Add(panelConnecting)
        panelConnecting.AutoScroll = True
        ' The same light gray (240, 240, 240) to white gradient with a slate border recurs on
        ' every panel this form builds.
        panelConnecting.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        panelConnecting.BackColor2 = System.Drawing.Color.White
        panelConnecting.BorderColor = System.Drawing.Color.SlateGray
        panelConnecting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        panelConnecting.Controls.Add(panelConnectingText)
        panelConnecting.Controls.Add(lblConnecting)
        panelConnecting.Controls.Add(Me.pgbConnecting)
        panelConnecting.Curvature = 3
        panelConnecting.CurveMode = System.Windows.Forms.CornerCurveMode.All
        panelConnecting.Dock = System.Windows.Forms.DockStyle.Top
        panelConnecting.GradientMode = System.Windows.Forms.LinearGradientMode.BackwardDiagonal
        panelConnecting.Location = New System.Drawing.Point(0, 0)
        panelConnecting.Name = "panelConnecting"
        panelConnecting.Padding = New System.Windows.Forms.Padding(6, 5, 6, 5)
        panelConnecting.Size = New System.Drawing.Size(358, 121)
        panelConnecting.TabIndex = 2
        ' 
        ' panelConnectingText
        ' 
        panelConnectingText.AutoScroll = True
        panelConnectingText.Controls.Add(lblConnectingText)
        panelConnectingText.Controls.Add(lblConnectingFailed)
        panelConnectingText.Controls.Add(Me.cmdConnect)
        panelConnectingText.Dock = System.Windows.Forms.DockStyle.Fill
        panelConnectingText.Location = New System.Drawing.Point(6, 32)
        panelConnectingText.Name = "panelConnectingText"
        panelConnectingText.Size = New System.Drawing.Size(346, 69)
        panelConnectingText.TabIndex = 2
        '
        'Me.lblConnectingText
        '
        lblConnectingText.AutoSize = True
        lblConnectingText.Dock = System.Windows.Forms.DockStyle.Fill
        lblConnectingText.Location = New System.Drawing.Point(0, 0)
        lblConnectingText.Name = "lblConnectingText"
        lblConnectingText.Size = New System.Drawing.Size(344, 28)
        lblConnectingText.TabIndex = 2
        lblConnectingText.Text = My.Resources.ConnectingText

        lblConnectingFailed.AutoSize = True
        lblConnectingFailed.Dock = System.Windows.Forms.DockStyle.Fill
        lblConnectingFailed.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        lblConnectingFailed.Location = New System.Drawing.Point(0, 0)
        lblConnectingFailed.Name = "lblConnectingFailed"
        lblConnectingFailed.Size = New System.Drawing.Size(344, 28)
        lblConnectingFailed.Text = My.Resources.ConnectingFailedText
        ' The LinkArea from the resources limits which part of the failed text is clickable.
        lblConnectingFailed.LinkArea = My.Resources.lblConnectingFailed_LinkArea
        lblConnectingFailed.Visible = False

        AddHandler lblConnectingFailed.LinkClicked, AddressOf lblConnectingFailed_LinkClicked
        '
        'Me.cmdConnect
        '
        cmdConnect.Dock = System.Windows.Forms.DockStyle.Bottom
        cmdConnect.Size = New System.Drawing.Size(344, 25)
        cmdConnect.Font = New Font("Tahoma", 12, FontStyle.Regular)
        cmdConnect.Text = My.Resources.cmdConnect
        cmdConnect.Name = "cmdConnect"
        cmdConnect.Visible = False
        AddHandler cmdConnect.Click, AddressOf cmdConnect_Click
        ' 
        ' lblConnecting
        ' 
        lblConnecting.AutoSize = True
        lblConnecting.Dock = System.Windows.Forms.DockStyle.Top
        lblConnecting.Font = New Font("Tahoma", 12, FontStyle.Regular)
        lblConnecting.Location = New System.Drawing.Point(6, 5)
        lblConnecting.Name = "lblConnecting"
        lblConnecting.Padding = New System.Windows.Forms.Padding(0, 0, 0, 8)
        lblConnecting.Size = New System.Drawing.Size(103, 27)
        lblConnecting.TabIndex = 0
        lblConnecting.Text = My.Resources.ConnectingHeader
        ' 
        ' pgbConnecting
        ' 
        pgbConnecting.Dock = System.Windows.Forms.DockStyle.Bottom
        pgbConnecting.Location = New System.Drawing.Point(6, 101)
        ' Marquee style animates without a value, so no progress has to be reported while
        ' connecting.
        pgbConnecting.MarqueeAnimationSpeed = 20
        pgbConnecting.Name = "pgbConnecting"
        pgbConnecting.Size = New System.Drawing.Size(346, 15)
        pgbConnecting.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        pgbConnecting.TabIndex = 3
        ' 
        ' panelHelp
        ' 

        If panelHelp.Visible Then

            panelHelp.AutoScroll = True
            panelHelp.AutoSize = True
            panelHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
            panelHelp.BackColor2 = System.Drawing.Color.White
            panelHelp.BorderColor = System.Drawing.Color.SlateGray
            panelHelp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            panelHelp.Controls.Add(panelHelpText)
            panelHelp.Controls.Add(lblHelp)
            panelHelp.Controls.Add(picHelp)
            panelHelp.Curvature = 3
            panelHelp.CurveMode = System.Windows.Forms.CornerCurveMode.All
            panelHelp.Dock = System.Windows.Forms.DockStyle.Top
            panelHelp.GradientMode = System.Windows.Forms.LinearGradientMode.BackwardDiagonal
            panelHelp.Location = New System.Drawing.Point(0, 131)
            panelHelp.Name = "panelHelp"
            panelHelp.Padding = New System.Windows.Forms.Padding(6, 5, 6, 5)
            panelHelp.Size = New System.Drawing.Size(358, 150)
            panelHelp.TabIndex = 3
            ' 
            ' panelHelpText
            ' 
            panelHelpText.AutoScroll = True
            panelHelpText.AutoSize = True
            panelHelpText.Controls.Add(linkHelp2)
            panelHelpText.Controls.Add(linkHelp1)
            panelHelpText.Dock = System.Windows.Forms.DockStyle.Fill
            panelHelpText.Location = New System.Drawing.Point(6, 32)
            panelHelpText.Name = "panelHelpText"
            panelHelpText.Size = New System.Drawing.Size(296, 100)
            panelHelpText.TabIndex = 2
            ' 
            ' linkHelp2
            ' 
            linkHelp2.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
            linkHelp2.Name = "linkHelp2"
            linkHelp2.TabStop = True
            linkHelp2.Text = My.Resources.linkHelp2
            linkHelp2.AutoSize = True
            linkHelp2.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
            linkHelp2.Dock = System.Windows.Forms.DockStyle.Top
            AddHandler linkHelp2.LinkClicked, AddressOf linkHelp2_LinkClicked
            ' 
            ' linkHelp1
            ' 
            linkHelp1.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
            linkHelp1.Name = "linkHelp1"
            linkHelp1.TabStop = True
            linkHelp1.Text = My.Resources.linkHelp1
            linkHelp1.AutoSize = True
            linkHelp1.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
            linkHelp1.Dock = System.Windows.Forms.DockStyle.Top
            AddHandler linkHelp1.LinkClicked, AddressOf linkHelp1_LinkClicked
            ' 
            ' lblHelp
            ' 
            lblHelp.AutoSize = True
            lblHelp.Dock = System.Windows.Forms.DockStyle.Top
            lblHelp.Font = New Font("Tahoma", 12, FontStyle.Regular)
            lblHelp.Location = New System.Drawing.Point(6, 5)
            lblHelp.Name = "lblHelp"
            lblHelp.Padding = New System.Windows.Forms.Padding(0, 0, 0, 8)
            lblHelp.Size = New System.Drawing.Size(125, 27)
            lblHelp.TabIndex = 0
            lblHelp.Text = My.Resources.txtHelp
            ' 
            ' picHelp
            ' 
            picHelp.Dock = System.Windows.Forms.DockStyle.Right
            picHelp.Image = My.Resources.help
            picHelp.Location = New System.Drawing.Point(302, 5)
            picHelp.Name = "picHelp"
            picHelp.Size = New System.Drawing.Size(50, 80)
            picHelp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
            picHelp.TabIndex = 3
            picHelp.TabStop = False
            ' 
            ' panelSpacer
            ' 
            panelSpacer.Dock = System.Windows.Forms.DockStyle.Top
            panelSpacer.Location = New System.Drawing.Point(0, 121)
            panelSpacer.Name = "panelSpacer"
            panelSpacer.Size = New System.Drawing.Size(358, 10)
            panelSpacer.TabIndex = 4
        End If

        ' Layout is resumed for every panel suspended or created above, the help panels included.
        Me.panelMain.ResumeLayout(False)
        panelConnecting.ResumeLayout(False)
        panelConnecting.PerformLayout()
        panelConnectingText.ResumeLayout(False)
        panelConnectingText.PerformLayout()
        panelHelp.ResumeLayout(False)
        panelHelp.PerformLayout()
        panelHelpText.ResumeLayout(False)
        panelHelpText.PerformLayout()
        CType(picHelp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout()
        ' Calling the base OnResize once makes the wizard re-run its resize handling for the new
        ' content.
        MyBase.OnResize(New System.EventArgs)
    End Sub

    ''' <summary>
    ''' Builds one collapsible panelProgram per box program, each with a 10-pixel spacer. It
    ''' switches the wizard to single-page layout with the Next button shown. Panels are named
    ''' panelProgram0, panelProgram1 and so on. UpdateData finds panels by these names, and the link
    ''' handlers read the program number from their last character.
    ''' </summary>
    Protected Sub CreateContentUI()

        ' The array holds two controls per program: with 3 programs it has indices 0 to 5.
        Dim controls((qBox.ProgramCount * 2) - 1) As Control
        Dim ProgramPanel As panelProgram

        Dim panelSpacer As Panel
        Dim p As Integer = 0
        ' Programs are added in descending order because top-docked controls are laid out from the
        ' end of the collection. The last added, program 0, lands at the top. With 3 programs the
        ' array is spacer, C, spacer, B, spacer, A, and the screen shows A, spacer, B, spacer, C,
        ' spacer from the top down.
        For n As Integer = qBox.ProgramCount - 1 To 0 Step -1

            panelSpacer = New Panel
            panelSpacer.Dock = DockStyle.Top
            panelSpacer.Height = 10

            ' Chr(65 + n) gives the letter: program 0 is A, program 2 is C.
            ProgramPanel = New panelProgram(My.Resources.ProgramText & " " & Chr(65 + n))
            ProgramPanel.Name = "panelProgram" & n
            ' The closed width is panelMain's client width minus its left and right padding, so a
            ' closed panel fills the row between the paddings.
            ProgramPanel.SizeClosed = New Size(panelMain.ClientSize.Width - panelMain.Padding.Left - panelMain.Padding.Right, ProgramPanel.SizeClosed.Height)

            If _lockProgramContent Then
                ProgramPanel.Lock = True
            End If

            controls(p) = panelSpacer
            controls(p + 1) = ProgramPanel
            p += 2

        Next

        Me.SuspendLayout()

        panelMain.SuspendLayout()
        ' panelMain stays hidden while its children are swapped, so the rebuild is not drawn step
        ' by step.
        panelMain.Visible = False

        MyBase.LayoutMode = formWizard.LayoutModes.singlepagecontent
        Me.ShowNextButton = True

        panelMain.Controls.Clear()
        panelMain.Controls.AddRange(controls)
        panelMain.ResumeLayout()
        Me.ResumeLayout()

        ' With AutoScroll off, the vertical bar is forced on and off to measure its width. The
        ' difference of the two client widths becomes the right padding. For example, 374 with the
        ' bar hidden and 357 with it shown give a padding of 17, so the panels keep one width
        ' whether or not the bar appears later.
        panelMain.AutoScroll = False
        panelMain.VerticalScroll.Visible = True
        ' The two sizes stay in fields because panelDrop_Closed applies the same padding again later.
        clientSizeScrollShown = panelMain.ClientSize
        panelMain.VerticalScroll.Visible = False
        clientSizeScrollHidden = panelMain.ClientSize
        panelMain.AutoScroll = True
        panelMain.Padding = New Padding(panelMain.Padding.Left, panelMain.Padding.Top, Math.Abs(clientSizeScrollShown.Width - clientSizeScrollHidden.Width), panelMain.Padding.Bottom)
        panelMain.Visible = True
    End Sub

    Dim clientSizeScrollShown, clientSizeScrollHidden As Size
    ''' <summary>
    ''' Before a program panel opens, layout is suspended on every child, so the size change is laid
    ''' out once when the Opened handler resumes it.
    ''' </summary>
    Protected Sub panelDrop_BeforeOpen(ByVal sender As Object, ByVal e As EventArgs)
        For Each c As Control In panelMain.Controls
            c.SuspendLayout()
        Next
    End Sub
    ''' <summary>
    ''' Once opening a panel makes the scroll bar appear, the bar occupies the reserved right
    ''' padding, so the padding drops to 0.
    ''' </summary>
    Protected Sub panelDrop_Opened(ByVal sender As Object, ByVal e As EventArgs)
        If panelMain.VerticalScroll.Visible Then
            panelMain.Padding = New Padding(panelMain.Padding.Left, panelMain.Padding.Top, 0, panelMain.Padding.Bottom)
        End If

        For Each c As Control In panelMain.Controls
            c.ResumeLayout()
        Next
    End Sub

    ''' <summary>
    ''' Closing follows the same pattern: layout is suspended here and resumed in panelDrop_Closed.
    ''' </summary>
    Protected Sub panelDrop_BeforeClose(ByVal sender As Object, ByVal e As EventArgs)
        For Each c As Control In panelMain.Controls
            c.SuspendLayout()
        Next
    End Sub
    ''' <summary>
    ''' When closing hides the scroll bar again, the padding measured in CreateContentUI is
    ''' restored, so the panels do not widen.
    ''' </summary>
    Protected Sub panelDrop_Closed(ByVal sender As Object, ByVal e As EventArgs)
        If panelMain.VerticalScroll.Visible = False Then
            panelMain.Padding = New Padding(panelMain.Padding.Left, panelMain.Padding.Top, Math.Abs(clientSizeScrollShown.Width - clientSizeScrollHidden.Width), panelMain.Padding.Bottom)
        End If

        For Each c As Control In panelMain.Controls
            c.ResumeLayout()
        Next
    End Sub

    ''' <summary>
    ''' Starts the pie as a single full blue slice with empty labels. UpdateData replaces values,
    ''' colors, texts and tooltips once program data is known.
    ''' </summary>
    Protected Sub InitializePieChart()
        Me.pieMemory.Values = New Decimal() {100}
        Me.pieMemory.Colors = {Drawing.Color.FromArgb(70, Drawing.Color.Blue)}
        Me.pieMemory.EdgeLineWidth = 0
        Me.pieMemory.EdgeColorType = System.Drawing.PieChart.EdgeColorType.CustomBlackLineWidth1
        Me.pieMemory.SliceRelativeDisplacements = New Single() {0.05}
        Me.pieMemory.Texts = {""}
        Me.pieMemory.ToolTips = {""}
        Me.pieMemory.Font = New Font(Me.pieMemory.Parent.Font.FontFamily, 8)
        Me.pieMemory.ForeColor = Drawing.Color.Black

        Me.pieMemory.InitialAngle = 45
        Me.pieMemory.SliceRelativeHeight = 0.25
        Me.pieMemory.TopMargin = 5
        Me.pieMemory.BottomMargin = 0
        Me.pieMemory.LeftMargin = 10
        Me.pieMemory.RightMargin = 5

    End Sub

    ''' <summary>
    ''' Loads a .5ec file (several samples) or a .5ee file (one sample) into the clicked program,
    ''' replacing its content, and copies the file's metadata onto the program. The program number
    ''' is the last character of the panel name, so only numbers 0 to 9 parse correctly.
    ''' </summary>
    Protected Sub linkOpenClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

        Dim slotPanel As panelProgram = CType(sender, panelProgram)
        Dim programnumber As Integer = CType(slotPanel.Name.Substring(slotPanel.Name.Length - 1), Integer)
        ' The program being replaced counts as free space. With maxSampleCount 200, 150 samples
        ' stored and 20 of them in this program, freecount is 200 - 150 + 20 = 70.
        Dim freecount As Integer = qBox.maxSampleCount - qBox.data.sampleCount + qBox.data.program(programnumber).sampleCount
        Dim ofd As OpenFileDialog
        Dim info As zalmeno.signedSampleMetaData = Nothing
        Dim samples As zalmeno.file5ec
        Dim card As zalmeno.sample
        Dim eb As zalmeno.file5ee

        If freecount <= 0 Then
            MsgBox(My.Resources.msgerror_2027, MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        ofd = New OpenFileDialog
        ofd.DereferenceLinks = True
        ofd.Filter = My.Resources.OpenQBoxFileFilter
        Try
            ' GetEBPATH catches its own errors and returns an empty string when no folder is
            ' found. The two fixed fallback folders below are tried only if something in this
            ' block throws.
            Dim path As String = GetEBPATH()
            If IO.Directory.Exists(path) Then
                ofd.InitialDirectory = path
            End If
        Catch ex As Exception
            If IO.Directory.Exists("C:\5e\5eb") Then
                ofd.InitialDirectory = "C:\5e\5eb"
            ElseIf IO.Directory.Exists("C:\5e_pro\5eb") Then
                ofd.InitialDirectory = "C:\5e_pro\5eb"
            End If
        End Try
        ofd.Title = String.Concat(My.Resources.OpenQBoxFileTitle, " """, slotPanel.Text, """")
        ofd.CheckFileExists = True
        ' A file named as the first command-line argument is preselected. With no arguments the
        ' index throws, and the empty Catch skips the preselection.
        Try
            If IO.File.Exists(My.Application.CommandLineArgs(0)) Then
                ofd.FileName = My.Application.CommandLineArgs(0)
            End If
        Catch ex As Exception

        End Try

        If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The extension test ignores case, so "A.5EC" counts as .5ec.
            If IO.Path.GetExtension(ofd.FileName).ToLower = ".5ec" Then
                Try
                    samples = zalmeno.file5ec.loadFromFile(New System.IO.FileInfo(ofd.FileName), False)

                    If samples IsNot Nothing Then
                        ' The file is checked against the free space before the program is
                        ' cleared, so a file that is too large leaves the old content untouched.
                        ' The message fills in $free and $length, for example 70 and 85.
                        If freecount >= samples.samples.Length Then
                            qBox.data.program(programnumber) = Nothing
                            info = samples.metaData
                            For Each card In samples.samples
                                qBox.data.add(programnumber, card)
                            Next
                        Else
                            info = Nothing
                            MsgBox(Replace(Replace(My.Resources.NotEnoughSpaceLeft, "$free", freecount.ToString, 1, -1), "$length", samples.samples.Length.ToString, 1, -1))
                        End If
                    Else
                        MsgBox(My.Resources.OpenQBoxFileVoid, MsgBoxStyle.Exclamation)
                    End If
                Catch ex As Exception
                    zalmeno.util.log.writeLine(ex.ToString)
                    ' A failure while adding can leave part of the file in the program, so the
                    ' slot is cleared again.
                    qBox.data.program(programnumber) = Nothing
                    info = Nothing
                    MsgBox(My.Resources.OpenQBoxFileError)
                Finally
                    samples = Nothing
                End Try
            ElseIf IO.Path.GetExtension(ofd.FileName).ToLower = ".5ee" Then
                Try
                    eb = zalmeno.file5ee.loadFromFile(New System.IO.FileInfo(ofd.FileName), False)
                    If eb IsNot Nothing Then
                        qBox.data.program(programnumber) = Nothing
                        info = eb.sample.metaData
                        ' A single sample without a first comment takes the file name as its
                        ' label, and its duration is set to 3600 before it is added.
                        If eb.sample.metaData.comment1.TrimEnd(Chr(0)).Length <= 0 Then
                            eb.sample.metaData.comment1 = New IO.FileInfo(ofd.FileName).Name
                        End If
                        eb.sample.metaData.duration = 3600
                        qBox.data.add(programnumber, eb.sample)
                    Else
                        MsgBox(My.Resources.OpenQBoxFileVoid, MsgBoxStyle.Exclamation)
                    End If
                Catch ex As Exception
                    zalmeno.util.log.writeLine(ex.ToString)
                    qBox.data.program(programnumber) = Nothing
                    MsgBox(My.Resources.OpenQBoxFileError)
                    info = Nothing
                Finally
                    eb = Nothing
                End Try
            Else
                info = Nothing
                MsgBox(My.Resources.OpenQBoxFileInvalid, MsgBoxStyle.Exclamation)
            End If

            ' info is non-Nothing only after a successful load. An empty first comment falls back
            ' to the file name. The fields are copied onto the program's own metadata, with the
            ' file's duration becoming the program's pauseDuration.
            If info IsNot Nothing Then
                If info.comment1.TrimEnd(Chr(0)).Length = 0 Then
                    info.comment1 = New IO.FileInfo(ofd.FileName).Name
                End If
                qBox.data.program(programnumber).metaData.comment1 = info.comment1
                qBox.data.program(programnumber).metaData.comment2 = info.comment2
                qBox.data.program(programnumber).metaData.fingerprint = info.fingerprint
                qBox.data.program(programnumber).metaData.lastmod = info.lastmod
                qBox.data.program(programnumber).metaData.serial = info.serial
                qBox.data.program(programnumber).metaData.pauseDuration = info.duration
            End If
        End If

    End Sub
    ''' <summary>
    ''' After a yes to the confirmation, the clicked program is emptied by assigning Nothing to its
    ''' slot, the same step linkOpenClicked uses before loading.
    ''' </summary>
    Protected Sub linkDeleteClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Dim slotPanel As panelProgram = CType(sender, panelProgram)
        Dim programnumber As Integer = CType(slotPanel.Name.Substring(slotPanel.Name.Length - 1), Integer)

        If MsgBox(Replace(My.Resources.ReallyDeleteProgram, "$name", slotPanel.Text), MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            qBox.data.program(programnumber) = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Copies both comment text boxes into the program whose number ends the panel name. It runs on
    ''' every text change in either box, except while UpdateOnProgramChanged has it detached.
    ''' </summary>
    Protected Sub commentsChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim slotPanel As panelProgram = CType(sender, panelProgram)
        Dim programnumber As Integer = CType(slotPanel.Name.Substring(slotPanel.Name.Length - 1), Integer)

        qBox.data.program(programnumber).comment1 = slotPanel.ProgramComment1
        qBox.data.program(programnumber).comment2 = slotPanel.ProgramComment2
    End Sub

    ''' <summary>
    ''' The connect button and the failed link both retry through connecting, and only once the form
    ''' has a handle.
    ''' </summary>
    Private Sub cmdConnect_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.IsHandleCreated Then
            connecting()
        End If
    End Sub

    Private Sub lblConnectingFailed_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        If Me.IsHandleCreated Then
            connecting()
        End If
    End Sub

#Region "MEDICALBOX"

    ''' <summary>
    ''' Copies the box name and, for each program, its comments, sample count and sample list into
    ''' the matching panelProgram, then rebuilds the pie. The arrays are declared with upper bound
    ''' programCount, which gives programCount + 1 entries. The last entry is the free slice.
    ''' </summary>
    Private Sub UpdateData()
        txtBoxName.Text = qBox.Name
        Dim texts(qBox.data.programCount) As String
        Dim programinfos(qBox.data.programCount) As String
        Dim values(qBox.data.programCount) As Decimal
        Dim displacement(qBox.data.programCount) As Single
        Dim colors(Main.qBox.data.programCount) As Drawing.Color
        Dim oPanel As panelProgram
        Dim p As zalmeno.QBox.QBox30.qbox3program
        Dim entry As DictionaryEntry

        For nP As Integer = 0 To qBox.data.programCount - 1
            oPanel = CType(programControls.Item("panelProgram" & nP.ToString), panelProgram)
            p = qBox.data.program(nP)
            ' Trailing NUL characters are cut from the comments before they reach the text boxes.
            oPanel.ProgramComment1 = p.comment1.TrimEnd(Chr(0))
            oPanel.ProgramComment2 = p.comment2.TrimEnd(Chr(0))
            oPanel.SampleCount = p.samples.Count
            oPanel.ProgramContentLvi.Items.Clear()
            ' Each list entry shows one sample's first comment. p.samples is enumerated as
            ' DictionaryEntry pairs whose values are samples.
            For Each entry In p.samples
                oPanel.ProgramContentLvi.Items.Add(CType(entry.Value, zalmeno.sample).metaData.comment1)
            Next
            ' Letters are drawn only on slices of more than 3 samples, so small slices stay
            ' unlabeled. The tooltip always carries the letter and count, such as "B: 12".
            If p.sampleCount > 3 Then
                texts(nP) = Chr(65 + nP)
            Else
                texts(nP) = ""
            End If
            programinfos(nP) = Chr(65 + nP) & ": " & p.sampleCount.ToString
            values(nP) = p.sampleCount
            displacement(nP) = 0.05
            ' nP Mod 5 cycles the programs over the first five colors and keeps the sixth for the
            ' free slice. Programs 0 to 4 get colors 0 to 4, and program 5 gets color 0 again.
            colors(nP) = pieColors(nP Mod (pieColors.Length - 1))
        Next
        texts(qBox.data.programCount) = My.Resources.free
        ' Free space is maxSampleCount minus all stored samples: 200 - 150 gives a free slice of
        ' 50.
        values(qBox.data.programCount) = qBox.maxSampleCount - qBox.data.sampleCount
        programinfos(qBox.data.programCount) = My.Resources.free & ": " & values(qBox.data.programCount).ToString
        displacement(qBox.data.programCount) = 0.05
        colors(qBox.data.programCount) = pieColors(pieColors.Length - 1)

        Me.pieMemory.Values = values
        Me.pieMemory.SliceRelativeDisplacements = displacement
        Me.pieMemory.Texts = texts
        Me.pieMemory.ToolTips = programinfos
        Me.pieMemory.Colors = colors
    End Sub

    ''' <summary>
    ''' Leaving the form stops a running test-box replay. Any exception is swallowed, so the close
    ''' goes ahead.
    ''' </summary>
    Private Sub formContent_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If qBox IsNot Nothing Then
                If qBox.functionType = zalmeno.QBox.QBox30.QBoxFunctionType.testbox Then
                    qBox.issueStopReplayCommand()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Ctrl+X on a test box offers the reset and closes with Abort unless cancelled.
    ''' CreateTestBoxUI turns on KeyPreview, so the form sees the keys before the focused child
    ''' does.
    ''' </summary>
    Private Sub formContent_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If qBox.functionType = zalmeno.QBox.QBox30.QBoxFunctionType.testbox Then
            If (e.Control And (e.KeyCode = Keys.X)) Then
                If (MsgBox(My.Resources.ResetTestbox, MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question) <> MsgBoxResult.Cancel) Then
                    Me.DialogResult = Windows.Forms.DialogResult.Abort
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Connecting starts only after the form is shown. DoEvents lets the form paint first, since
    ''' connecting runs on this thread.
    ''' </summary>
    Private Sub formContent_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        System.Windows.Forms.Application.DoEvents()
        connecting()

    End Sub

    ''' <summary>
    ''' A confirmed delete-all only returns Abort from the form; nothing is deleted here.
    ''' </summary>
    Private Sub linkDelAll_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkDelAll.LinkClicked

        If MsgBox(My.Resources.ReallyDeleteBox, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            Me.DialogResult = Windows.Forms.DialogResult.Abort
        End If

    End Sub

#End Region

    ''' <summary>
    ''' The name is written back only when it differs, so setting the text from qBox.Name in
    ''' UpdateData does not write the same name to the box.
    ''' </summary>
    Private Sub txtBoxName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBoxName.TextChanged
        If txtBoxName.Text <> qBox.Name Then
            qBox.Name = txtBoxName.Text
        End If

    End Sub

    ''' <summary>
    ''' Opens a document from the startup folder, choosing the test-box or the standard version by
    ''' the box's function type. A failed start of the document shows a message instead.
    ''' </summary>
    Private Sub linkHelp1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkHelp1.LinkClicked
        Try
            Dim testbox As Boolean = False

            If qBox IsNot Nothing Then
                If qBox.functionType = zalmeno.QBox.QBox30.QBoxFunctionType.testbox Then
                    testbox = True
                End If
            End If

            If testbox Then
                Process.Start(System.Windows.Forms.Application.StartupPath & "\DC-150.02.DE Schnelleinstieg ZalmenoBox-T.pdf")
            Else
                Process.Start(System.Windows.Forms.Application.StartupPath & "\DC-152.02.DE Schnelleinstieg ZalmenoBox3.pdf")
            End If
        Catch ex As Exception
            MsgBox(My.Resources.OpenDocFileError1, MsgBoxStyle.Information)
        End Try


    End Sub

    ''' <summary>
    ''' Makes the same test-box or standard choice as linkHelp1, with a second pair of documents.
    ''' </summary>
    Private Sub linkHelp2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkHelp2.LinkClicked
        Try

            Dim testbox As Boolean = False

            If qBox IsNot Nothing Then
                If qBox.functionType = zalmeno.QBox.QBox30.QBoxFunctionType.testbox Then
                    testbox = True
                End If
            End If

            If testbox Then
                Process.Start(System.Windows.Forms.Application.StartupPath & "\DC-151.02.DE ZalmenoBox-T Erläuterung Anwendungsprogramme.pdf")
            Else
                Process.Start(System.Windows.Forms.Application.StartupPath & "\DC-607.02 GA ZalmenoBox3.pdf")
            End If

        Catch ex As Exception
            MsgBox(My.Resources.OpenDocFileError1, MsgBoxStyle.Information)
        End Try


    End Sub

#Region "TESTBOX"

    ''' <summary>
    ''' An empty name clears the label and disables all buttons; a name enables only Start.
    ''' SetButtonsStatus takes its arguments in the order Start, OK, Stop.
    ''' </summary>
    Private Sub SampleSelection_Changed(ByVal sender As Object, ByVal szName As String)
        Try

            Dim panelTest As panelTestSample = CType(programControls.Item("panelSelectTest"), panelTestSample)

            If szName.Length > 0 Then
                panelTest.SelectecdSampleName = szName
                panelTest.SetButtonsStatus(True, False, False)
            Else
                panelTest.SelectecdSampleName = ""
                panelTest.SetButtonsStatus(False, False, False)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Start replays card_&lt;name&gt;.5ee from tbpath when the box is idle, selection is enabled
    ''' and no issued command is pending. Selection is disabled first, so a second click cannot
    ''' start twice, and enabled again if the replay did not start. Stop sends stop-replay. OK stops
    ''' the replay and copies the sample into the results folder, refreshing that list when the copy
    ''' succeeds.
    ''' </summary>
    Private Sub TestButton_click(ByVal sender As Object, ByVal buttonindex As panelTestSample.TestButtonsIndex)
        Dim bStarted As Boolean
        Dim ebremote As zalmeno.file5ee

        Dim oTestSample As panelTestSample = CType(programControls.Item("panelSelectTest"), panelTestSample)

        If buttonindex = panelTestSample.TestButtonsIndex.TestStart Then
            If oTestSample IsNot Nothing Then
                If (qBox.CurrentTestboxState = zalmeno.QBox.QBox30.enTestboxState.Idle) And oTestSample.SampleSelectionEnabled And (qBox.UnprocessedIssuedCmds <= 0) Then

                    oTestSample.SampleSelectionEnabled = False
                    Dim szFileremote As String = "card_" & oTestSample.SelectecdSampleName & ".5ee"
                    Dim szPath As String = IO.Path.Combine(tbpath, szFileremote)

                    If IO.File.Exists(szPath) Then

                        Try
                            ebremote = zalmeno.file5ee.loadFromFile(New IO.FileInfo(szPath), False)
                            If ebremote IsNot Nothing Then

                                ' The sample's first comment is replaced with the full source path
                                ' before the replay starts.
                                ebremote.sample.metaData.comment1 = szPath
                                ' Only samples whose serial ends in 10002 or 10001 may be
                                ' replayed; any other serial shows a message and nothing starts.
                                If (ebremote.sample.metaData.serial.EndsWith("10002")) Or (ebremote.sample.metaData.serial.EndsWith("10001")) Then
                                    bStarted = qBox.issueStartReplayCommand(ebremote)
                                Else
                                    MessageBox.Show(My.Resources.ReplayQBoxFileNotPermitted)
                                End If

                            End If

                        Catch ex As Exception
                            zalmeno.util.log.writeLine(ex.ToString)
                            MessageBox.Show(My.Resources.OpenQBoxFileError)
                            ' If the start went through before the exception, the replay is
                            ' stopped again.
                            If bStarted Then
                                qBox.issueStopReplayCommand()
                            End If
                        Finally
                            ebremote = Nothing
                        End Try
                    Else
                        MessageBox.Show(My.Resources.OpenQBoxFileError)
                    End If

                    ' bStarted stays False on every failure path above, and selection is then
                    ' unlocked again.
                    If bStarted = False Then
                        oTestSample.SampleSelectionEnabled = True
                    End If
                End If
            End If

        ElseIf buttonindex = panelTestSample.TestButtonsIndex.TestStop Then
            qBox.issueStopReplayCommand()

        ElseIf buttonindex = panelTestSample.TestButtonsIndex.TestOK Then
            qBox.issueStopReplayCommand()
            If oTestSample IsNot Nothing Then
                If AddSampleToTestResults(oTestSample.SelectecdSampleName) Then
                    Dim listing As panelSampleResults = CType(programControls.Item("panelTestResults"), panelSampleResults)
                    listing.SampleListRefresh()

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any answer but Cancel closes the form with Abort.
    ''' </summary>
    Private Sub ResetTestboxHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        If (MsgBox(My.Resources.ResetTestbox, MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question) <> MsgBoxResult.Cancel) Then
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        End If
    End Sub

    ''' <summary>
    ''' An EventHandler queued through BeginInvoke without arguments receives the form as sender, so
    ''' the sender test passes for those calls. Idle re-enables selection, enables Start only when a
    ''' sample is chosen, and stops the flashing. Replaying locks selection, enables all three
    ''' buttons and starts flashing, which disables the Start text link again right after.
    ''' </summary>
    Private Sub TestboxStateHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim oTestSample As panelTestSample = CType(programControls.Item("panelSelectTest"), panelTestSample)
        If (sender IsNot Nothing) And (oTestSample IsNot Nothing) Then
            Select Case qBox.CurrentTestboxState
                Case zalmeno.QBox.QBox30.enTestboxState.Idle
                    If oTestSample.SelectecdSampleName.Length > 0 Then
                        oTestSample.SetButtonsStatus(True, False, False)
                    Else
                        oTestSample.SetButtonsStatus(False, False, False)
                    End If
                    oTestSample.FlashStartButton(False)
                    oTestSample.SampleSelectionEnabled = True
                Case zalmeno.QBox.QBox30.enTestboxState.Replaying
                    oTestSample.SampleSelectionEnabled = False
                    oTestSample.SetButtonsStatus(True, True, True)
                    oTestSample.FlashStartButton(True)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' A name deletes card_&lt;name&gt;.5ee and box_&lt;name&gt;.5ec from ebpath. An empty name,
    ''' after a yes, deletes every top-level file in ebpath that matches *.5ee and starts with
    ''' card_, or matches *.5ec and starts with box_. Each failed delete shows its own message and
    ''' the rest continue. The results list is refreshed in every case.
    ''' </summary>
    Private Sub SampleResults_Delete(ByVal sender As Object, ByVal szFile As String)

        Dim finfo As IO.FileInfo
        Dim oTestResults As panelSampleResults = CType(programControls.Item("panelTestResults"), panelSampleResults)

        If szFile.Length > 0 Then
            Dim filename As String = "card_" & szFile & ".5ee"
            Dim fullpath As String = IO.Path.Combine(ebpath, filename)
            If IO.File.Exists(fullpath) Then
                finfo = New IO.FileInfo(fullpath)
                If finfo IsNot Nothing Then
                    Try
                        finfo.Delete()
                    Catch ex As Exception
                        MessageBox.Show(My.Resources.DeleteQBoxFileError.Replace("$name", finfo.Name))
                    End Try
                End If
            End If
            filename = "box_" & szFile & ".5ec"
            fullpath = IO.Path.Combine(ebpath, filename)
            If IO.File.Exists(fullpath) Then
                finfo = New IO.FileInfo(fullpath)
                If finfo IsNot Nothing Then
                    Try
                        finfo.Delete()
                    Catch ex As Exception
                        MessageBox.Show(My.Resources.DeleteQBoxFileError.Replace("$name", finfo.Name))
                    End Try
                End If
            End If
        Else
            If IO.Directory.Exists(ebpath) Then
                If MessageBox.Show(My.Resources.DeleteAllPositive, "", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                    Dim files() As String = IO.Directory.GetFiles(ebpath, "*.5ee", IO.SearchOption.TopDirectoryOnly)
                    If files.Length > 0 Then
                        For n As Integer = files.GetLowerBound(0) To files.GetUpperBound(0)
                            finfo = New IO.FileInfo(files(n))
                            If finfo IsNot Nothing Then
                                ' The prefix test ignores case, so CARD_x.5ee is deleted as well.
                                If finfo.Name.StartsWith("card_", StringComparison.CurrentCultureIgnoreCase) Then
                                    Try

                                        finfo.Delete()
                                    Catch ex As Exception
                                        MessageBox.Show(My.Resources.DeleteQBoxFileError.Replace("$name", finfo.Name))
                                    End Try
                                End If
                            End If
                        Next
                    End If
                    files = IO.Directory.GetFiles(ebpath, "*.5ec", IO.SearchOption.TopDirectoryOnly)
                    If files.Length > 0 Then
                        For n As Integer = files.GetLowerBound(0) To files.GetUpperBound(0)
                            finfo = New IO.FileInfo(files(n))
                            If finfo IsNot Nothing Then
                                If finfo.Name.StartsWith("box_", StringComparison.CurrentCultureIgnoreCase) Then
                                    Try

                                        finfo.Delete()
                                    Catch ex As Exception
                                        MessageBox.Show(My.Resources.DeleteQBoxFileError.Replace("$name", finfo.Name))
                                    End Try
                                End If
                            End If
                        Next
                    End If

                End If

            End If
        End If


        ' The refresh runs even when nothing was deleted or the user answered no.
        oTestResults.SampleListRefresh()
    End Sub

    ''' <summary>
    ''' Replaces panelMain's content with the sample selector on top, a spacer, and the results list
    ''' filling the rest, and wires their events to this form. The Back and Next buttons stay
    ''' hidden.
    ''' </summary>
    Protected Sub CreateTestBoxUI()

        Dim controls(2) As Control
        Dim oTestSample As panelTestSample = New panelTestSample(tbpath)
        Dim oSampleResults As panelSampleResults
        Dim resultsheight As Integer
        Dim oSpace As Panel

        oTestSample.Name = "panelSelectTest"
        oTestSample.SetButtonsStatus(False, False, False)
        AddHandler oTestSample.SampleSelection_Changed, AddressOf Me.SampleSelection_Changed

        AddHandler oTestSample.TestButton_Clicked, AddressOf Me.TestButton_click

        AddHandler oTestSample.SampleSelection_cmsPositiveClicked, AddressOf Me.SampleResults_FileAdd

        ' The results panel reads ebpath and the selector reads tbpath when they are constructed,
        ' so both paths must be set before this runs, as InitHandler does.
        oSampleResults = New panelSampleResults(ebpath)
        oSampleResults.Name = "panelTestResults"
        AddHandler oSampleResults.SampleResults_Delete, AddressOf Me.SampleResults_Delete
        AddHandler oSampleResults.SampleResults_ItemDrop, AddressOf Me.SampleResults_FileAdd

        oSpace = New Panel
        oSpace.Dock = DockStyle.Top
        oSpace.Name = "panelSpacer"
        oSpace.Size = New System.Drawing.Size(400, 10)


        ' Order matters for docking. The selector, added last, docks first at the top, the spacer
        ' follows, and the results panel, docked Fill, takes the remaining space.
        controls(0) = oSampleResults
        controls(1) = oSpace
        controls(2) = oTestSample

        SuspendLayout()
        panelMain.SuspendLayout()
        panelMain.Visible = False

        MyBase.LayoutMode = formWizard.LayoutModes.singlepagecontent
        MyBase.ShowBackButton = False
        MyBase.ShowNextButton = False

        panelMain.Controls.Clear()
        panelMain.AutoScroll = True
        panelMain.Controls.AddRange(controls)

        ' The results height is the panel height minus the selector and spacer heights, e.g. 480 -
        ' 250 - 10 = 220.
        resultsheight = panelMain.Size.Height - oTestSample.Size.Height - oSpace.Size.Height
        oSampleResults.Size = New System.Drawing.Size(100, resultsheight)

        panelMain.ResumeLayout()
        panelMain.PerformLayout()
        Me.ResumeLayout()

        Me.KeyPreview = True

        ' The name box is disabled and the pie, delete-all and info links and device panel are
        ' hidden, since the test screen edits no programs.
        txtBoxName.Enabled = False
        AutoSizeLabel4.Visible = False
        pieMemory.Visible = False
        linkDelAll.Enabled = False
        linkDelAll.Visible = False
        linkBoxInfo.Visible = False
        panelDevice.Visible = False
        panelSpace.Visible = False
        panelMain.Visible = True

    End Sub

    ''' <summary>
    ''' Handles both the selector's positive context-menu action and a drop onto the results list.
    ''' The list is refreshed only when the copy reports success.
    ''' </summary>
    Private Sub SampleResults_FileAdd(ByVal sender As Object, ByVal szName As String)
        If AddSampleToTestResults(szName) Then
            Dim oTestResults As panelSampleResults = CType(programControls.Item("panelTestResults"), panelSampleResults)
            oTestResults.SampleListRefresh()
        End If
    End Sub

    ''' <summary>
    ''' Copies card_&lt;name&gt;.5ee, plus box_&lt;name&gt;.5ec if it exists, from tbpath into
    ''' ebpath. Files already present are skipped, so a sample added twice is not overwritten.
    ''' Returns True once the card exists and nothing throws, even when a folder is missing and
    ''' nothing was copied. Returns False if the card is absent or a copy throws. For the name "X"
    ''' the files are card_X.5ee and box_X.5ec.
    ''' </summary>
    Private Function AddSampleToTestResults(ByVal szName As String) As Boolean
        Dim szFileremote As String = "card_" & szName & ".5ee"
        Dim szPath As String = IO.Path.Combine(tbpath, szFileremote)
        Dim finfo As IO.FileInfo

        If IO.File.Exists(szPath) Then
            Try
                finfo = New IO.FileInfo(szPath)
                If (finfo.Exists) And (IO.Directory.Exists(ebpath)) And (IO.Directory.Exists(tbpath)) Then
                    If Not IO.File.Exists(IO.Path.Combine(ebpath, finfo.Name)) Then finfo.CopyTo(IO.Path.Combine(ebpath, finfo.Name))
                    szFileremote = "box_" & szName & ".5ec"
                    szPath = IO.Path.Combine(tbpath, szFileremote)
                    If IO.File.Exists(szPath) Then
                        finfo = New IO.FileInfo(szPath)
                        If (finfo.Exists) Then
                            If Not IO.File.Exists(IO.Path.Combine(ebpath, finfo.Name)) Then finfo.CopyTo(IO.Path.Combine(ebpath, finfo.Name))
                        End If
                    End If
                End If
                Return True
            Catch ex As Exception
                MessageBox.Show(My.Resources.AddQBoxFileError)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Returns the results folder: the EBPATH registry value under the current user, else under the
    ''' local machine, dropping a value that names no existing folder. Without one it falls back to
    ''' 5e\5eb on the drive the program runs from: a startup path of D:\Apps\Prog gives D:\5e\5eb.
    ''' Any exception, or a missing fallback folder, yields an empty string.
    ''' </summary>
    Private Function GetEBPATH() As String
        Dim strPath As String = ""

        Try
            If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\BelneTia\General", "EBPATH", Nothing) IsNot Nothing Then
                strPath = My.Computer.Registry.CurrentUser.OpenSubKey("SOFTWARE\BelneTia\General").GetValue("EBPATH").ToString
            Else
                If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\BelneTia\General", "EBPATH", Nothing) IsNot Nothing Then
                    strPath = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\BelneTia\General").GetValue("EBPATH").ToString
                End If
            End If
            If strPath.Length > 0 AndAlso Not IO.Directory.Exists(strPath) Then strPath = ""

            If strPath.Length <= 0 Then
                strPath = Application.StartupPath.Substring(0, 3)
                strPath = IO.Path.Combine(strPath, "5e\5eb")
            End If
            If Not IO.Directory.Exists(strPath) Then strPath = ""
        Catch ex As Exception
            strPath = ""
        End Try

        Return strPath

    End Function
    ''' <summary>
    ''' Returns the replay source folder: the TBPATH registry value under the local machine, else a
    ''' testbox subfolder of _ebpath. A path to a missing folder is replaced by 5e\5eb\testbox on
    ''' the system drive, e.g. C:\Windows\system32 gives C:\5e\5eb\testbox. If that folder is
    ''' missing too, the result is an empty string. No folder is created.
    ''' </summary>
    Private Function ManageTBPATH(ByVal _ebpath As String) As String
        Dim strPath As String = ""

        Try

            If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\BelneTia\ZalmenoBox3", "TBPATH", Nothing) IsNot Nothing Then
                strPath = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\BelneTia\ZalmenoBox3").GetValue("TBPATH").ToString
            Else
                If _ebpath.Length > 0 Then
                    If IO.Directory.Exists(_ebpath) Then
                        strPath = IO.Path.Combine(_ebpath, "testbox")
                    End If
                End If
            End If


            If strPath.Length > 0 AndAlso Not IO.Directory.Exists(strPath) Then strPath = ""

            If strPath.Length <= 0 Then
                strPath = Environment.SystemDirectory.Substring(0, 3)
                strPath = IO.Path.Combine(strPath, "5e\5eb\testbox")
                If Not IO.Directory.Exists(strPath) Then strPath = ""
            End If


        Catch ex As Exception
            strPath = ""

        End Try

        Return strPath
    End Function

    Private Sub picHelp_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picHelp.DoubleClick

        ' Shift+double-click on a test box offers the reset and closes with Abort.
        ' Alt+double-click shows a status summary of the box.
        ' Without a box (the connecting screen) neither applies.
        If ((Control.ModifierKeys And Keys.Shift) <> 0) AndAlso qBox IsNot Nothing AndAlso (qBox.functionType = zalmeno.QBox.QBox30.QBoxFunctionType.testbox) Then
            ' Shift is tested first, so holding Shift and Alt together on a test box gives the
            ' reset prompt, not the info.
            If MsgBox(My.Resources.ReallyDeleteBox, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Me.DialogResult = Windows.Forms.DialogResult.Abort
            End If
        ElseIf (Control.ModifierKeys And Keys.Alt) <> 0 AndAlso qBox IsNot Nothing Then
            ShowBoxInfo()
        End If

    End Sub

    Private Sub linkBoxInfo_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkBoxInfo.LinkClicked
        ShowBoxInfo()
    End Sub

    ''' <summary>
    ''' Shows the box's serial, firmware, type and programs (the Box-Info link, or Alt+double-click on the help picture).
    ''' </summary>
    Private Sub ShowBoxInfo()
        Dim strBoxinfo As String
        Dim prg As zalmeno.QBox.QBox30.qbox3program
        Dim strTemp As String
        Dim i As Integer

        strBoxinfo = ("Box Status:" & vbNewLine)
        strBoxinfo &= ("Box Seriennummer: " & qBox.serialNumber & vbNewLine)
        strTemp = qBox.fwversion
        ' The firmware line is left out when fwversion is empty.
        If strTemp.Length > 0 Then strBoxinfo = strBoxinfo & "Firmware Version: " & strTemp & vbNewLine

        strTemp = "Box Type: "
        Select Case qBox.functionType
            Case zalmeno.QBox.QBox30.QBoxFunctionType.enduser
                strTemp &= "Enduser Box (Happy Box)"
            Case zalmeno.QBox.QBox30.QBoxFunctionType.medical
                strTemp &= "Medical Box (ZalmenoBox 3)"
            Case zalmeno.QBox.QBox30.QBoxFunctionType.pollen
                strTemp &= "Pollenbox)"
            Case zalmeno.QBox.QBox30.QBoxFunctionType.testbox
                strTemp &= "ZalmenoBox T"
            Case zalmeno.QBox.QBox30.QBoxFunctionType.medicalPatient
                strTemp &= "Medical Box patient (ZalmenoBox 3)"
            Case CType(254, zalmeno.QBox.QBox30.QBoxFunctionType)
                strTemp &= "ZalmenoBox S)"
            Case Else
                strTemp &= "<unbekannt> (" & qBox.functionType.ToString & ")"
        End Select
        strBoxinfo &= strTemp & vbNewLine
        strTemp = ""

        strBoxinfo &= "Programme:" & vbNewLine
        ' Slots are numbered from 1 for display, while program indices start at 0. An empty slot
        ' shows <leer>; a filled one shows its first comment and the first 30 characters of the
        ' second.
        For i = 1 To qBox.ProgramCount
            prg = qBox.data.program(i - 1)
            strBoxinfo &= "Programmplatz " & i.ToString & ": "
            If prg.sampleCount > 0 Then
                strBoxinfo &= prg.comment1.TrimEnd(Chr(0)) & " [" & prg.comment2.Substring(0, 30).TrimEnd(Chr(0)) & "]" & vbNewLine
            Else
                strBoxinfo &= "<leer>" & vbNewLine
            End If
        Next

        MessageBox.Show(strBoxinfo, "Zalmeno Box Status Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Lists the samples already in the results folder, as card_*.5ee names without prefix and
    ''' extension. It raises SampleResults_Delete with one name (context menu or Delete key) or with
    ''' an empty name meaning all (the two delete links), and passes string drops on as
    ''' SampleResults_ItemDrop. It deletes and copies nothing itself; the form does that and then
    ''' calls SampleListRefresh.
    ''' </summary>
    Protected Class panelSampleResults
        Inherits PanelEx

        Public Event SampleResults_Delete(ByVal sender As Object, ByVal szFilename As String)
        Public Event SampleResults_ItemDrop(ByVal sender As Object, ByVal szItem As String)

        Protected panelSampleResultsHeader, panelSampleResultsDeleteLink, panelTestResults As Panel
        Protected lblTestResult As Label
        Protected WithEvents listTestResult As ListBox
        Protected linklblListDelete, linklblListDelete1 As LinkLabel
        Protected SampleResultsContextMenuStrip As ContextMenuStrip
        ''' <summary>
        ''' Set on every mouse press. It is -1 when the press missed the items, which suppresses the
        ''' context menu.
        ''' </summary>
        Private indexOfItemUnderMouse As Integer
        ''' <summary>
        ''' Keeps SampleListRefresh from touching the list before the controls exist.
        ''' </summary>
        Private bcontrolscreated As Boolean
        Private ebpath As String

        Public Sub New(ByVal _ebpath As String)
            MyBase.New()
            ebpath = _ebpath
            CreateSampleResultsControls()
            bcontrolscreated = True
            loadcontentResultDir()
        End Sub

        ''' <summary>
        ''' Setting ResultDir alone does not reload the list; SampleListRefresh must follow.
        ''' </summary>
        Public Property ResultDir() As String
            Get
                Return ebpath
            End Get
            Set(ByVal value As String)
                ebpath = value
            End Set
        End Property

        Protected Sub CreateSampleResultsControls()
            Dim testresults As PanelEx = Me
            panelSampleResultsHeader = New Panel
            panelSampleResultsDeleteLink = New Panel
            panelTestResults = New Panel()
            lblTestResult = New Label
            listTestResult = New ListBox
            linklblListDelete = New LinkLabel
            linklblListDelete1 = New LinkLabel
            SampleResultsContextMenuStrip = New ContextMenuStrip

            '
            ' panelTestResults
            '
            testresults.AutoScroll = False
            testresults.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
            testresults.BackColor2 = System.Drawing.Color.White
            testresults.BorderColor = System.Drawing.Color.SlateGray
            testresults.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            testresults.Controls.Add(Me.panelSampleResultsHeader)
            testresults.Controls.Add(Me.panelSampleResultsDeleteLink)
            testresults.Controls.Add(Me.panelTestResults)
            testresults.Curvature = 3
            testresults.CurveMode = System.Windows.Forms.CornerCurveMode.All
            testresults.Dock = System.Windows.Forms.DockStyle.Fill
            testresults.GradientMode = System.Windows.Forms.LinearGradientMode.BackwardDiagonal
            testresults.Name = "panelTestResults"
            testresults.Padding = New System.Windows.Forms.Padding(6, 6, 0, 5)
            testresults.TabIndex = 2
            '
            ' panelSampleResultsHeader
            '
            panelSampleResultsHeader.BringToFront()
            panelSampleResultsDeleteLink.BringToFront()
            panelTestResults.BringToFront()

            panelSampleResultsHeader.AutoScroll = False
            panelSampleResultsHeader.Controls.Add(Me.lblTestResult)
            panelSampleResultsHeader.Size = New System.Drawing.Size(400, 25)
            panelSampleResultsHeader.Dock = System.Windows.Forms.DockStyle.Top
            panelSampleResultsHeader.Name = "panelSampleResultsHeader"

            panelSampleResultsHeader.TabIndex = 2
            '
            ' panelSampleResultsDeleteLink
            '

            panelSampleResultsDeleteLink.AutoScroll = False
            panelSampleResultsDeleteLink.Controls.Add(Me.linklblListDelete1)
            panelSampleResultsDeleteLink.Controls.Add(Me.linklblListDelete)
            panelSampleResultsDeleteLink.Size = New System.Drawing.Size(140, 60)
            panelSampleResultsDeleteLink.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
            panelSampleResultsDeleteLink.Dock = System.Windows.Forms.DockStyle.Right
            panelSampleResultsDeleteLink.Name = "panelSampleResultsDeleteLink"
            panelSampleResultsDeleteLink.TabIndex = 2
            '
            ' panelTestResults
            '
            panelTestResults.AutoScroll = False
            panelTestResults.Controls.Add(Me.listTestResult)
            panelTestResults.Dock = System.Windows.Forms.DockStyle.Fill
            panelTestResults.Name = "panelTestResults"
            panelTestResults.Padding = New System.Windows.Forms.Padding(0, 0, 0, 0)
            panelTestResults.TabIndex = 2
            '
            ' lblTestResult
            '
            Me.lblTestResult.AutoSize = True
            Me.lblTestResult.Dock = System.Windows.Forms.DockStyle.Fill
            Me.lblTestResult.Name = "lblTestResult"
            Me.lblTestResult.Font = New Font("Tahoma", 11.25, FontStyle.Regular, GraphicsUnit.Point)
            Me.lblTestResult.Text = My.Resources.lblTestResult
            '
            'listTestResult
            '
            Me.listTestResult.Name = "listTestResult"
            Me.listTestResult.Font = New Font("Tahoma", 9, FontStyle.Regular, GraphicsUnit.Point)
            Me.listTestResult.Location = New Point(3, 21)
            Me.listTestResult.Dock = DockStyle.Fill
            Me.listTestResult.AllowDrop = True
            listTestResult.ContextMenuStrip = SampleResultsContextMenuStrip
            AddHandler SampleResultsContextMenuStrip.Opening, AddressOf cms_Opening

            ''
            ''linklblListDelete
            ''
            Me.linklblListDelete.AutoSize = True
            Me.linklblListDelete.Dock = System.Windows.Forms.DockStyle.None
            Me.linklblListDelete.Location = New Point(61, 21)
            Me.linklblListDelete.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
            Me.linklblListDelete.Name = "linklblListDelete"
            Me.linklblListDelete.Font = New Font("Tahoma", 9, FontStyle.Regular, GraphicsUnit.Point)
            Me.linklblListDelete.Text = My.Resources.linklblListDelete
            Me.linklblListDelete.Enabled = False
            AddHandler Me.linklblListDelete.LinkClicked, AddressOf linkDeleteResults_LinkClicked

            ''
            ''linklblListDelete1
            ''
            Me.linklblListDelete1.AutoSize = False
            Me.linklblListDelete1.Dock = System.Windows.Forms.DockStyle.None
            Me.linklblListDelete1.Location = New Point(17, 5)
            Me.linklblListDelete1.Name = "linklblListDelete1"
            Me.linklblListDelete1.Text = ""
            Me.linklblListDelete1.Image = My.Resources.btndelete
            Me.linklblListDelete1.Size = New Size(43, 43)
            Me.linklblListDelete1.Cursor = System.Windows.Forms.Cursors.Hand
            Me.linklblListDelete1.Enabled = False

            AddHandler Me.linklblListDelete1.Click, AddressOf linkDeleteResultsImage_Click

        End Sub
        ''' <summary>
        ''' Rebuilds the menu with a single delete item each time it opens. The menu is cancelled
        ''' when the last mouse press was not on an item.
        ''' </summary>
        Public Sub cms_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

            If indexOfItemUnderMouse <> -1 Then
                SampleResultsContextMenuStrip.Items.Clear()
                SampleResultsContextMenuStrip.Items.Add(My.Resources.listSampleResults_Delete, My.Resources.btndelete, AddressOf cms_ItemDeleteClicked)
                e.Cancel = False
            Else
                e.Cancel = True
            End If
        End Sub
        Private Sub cms_ItemDeleteClicked(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim szfile As String
            Try
                ' The selected item must be the one under the last press, which a right-click in
                ' listTestResult_MouseDown has just selected.
                If (listTestResult.Items.Count > 0) AndAlso (listTestResult.SelectedItem IsNot Nothing) AndAlso (listTestResult.SelectedIndex = indexOfItemUnderMouse) Then
                    szfile = listTestResult.SelectedItem.ToString
                    If szfile.Length > 0 Then

                        RaiseEvent SampleResults_Delete(Me, szfile)

                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' The empty name asks the form to delete all results.
        ''' </summary>
        Protected Overridable Sub linkDeleteResults_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

            RaiseEvent SampleResults_Delete(Me, "")

        End Sub

        ''' <summary>
        ''' The image link acts only while it is enabled, which loadcontentResultDir allows only
        ''' when the list has items.
        ''' </summary>
        Protected Overridable Sub linkDeleteResultsImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            If sender.Equals(linklblListDelete1) Then
                If linklblListDelete1.Enabled Then

                    RaiseEvent SampleResults_Delete(Me, "")

                End If
            End If
        End Sub

        Private Sub listTestResult_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles listTestResult.MouseDown

            ' A right-click selects the item under it, so the context menu acts on that item.
            indexOfItemUnderMouse = listTestResult.IndexFromPoint(e.X, e.Y)

            If indexOfItemUnderMouse <> -1 Then
                If (e.Button And MouseButtons.Right) = MouseButtons.Right Then
                    listTestResult.SelectedIndex = indexOfItemUnderMouse

                End If
            End If
        End Sub

        ''' <summary>
        ''' The Delete key passes the selected item's name to the form, which removes its files.
        ''' </summary>
        Private Sub listTestResult_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles listTestResult.KeyDown
            Dim szfile As String
            Try
                If e.KeyCode = Keys.Delete Then
                    If (listTestResult.Items.Count > 0) AndAlso (listTestResult.SelectedItem IsNot Nothing) Then
                        szfile = listTestResult.SelectedItem.ToString
                        If szfile.Length > 0 Then

                            RaiseEvent SampleResults_Delete(Me, szfile)

                        End If
                    End If

                End If
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try


        End Sub

        ''' <summary>
        ''' Only string data is accepted, and only as a copy; anything else gets the no-drop effect.
        ''' </summary>
        Private Sub listTestResult_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles listTestResult.DragOver
            If Not e.Data.GetDataPresent(GetType(String)) Then
                e.Effect = DragDropEffects.None
                Return
            End If

            If (e.AllowedEffect And DragDropEffects.Copy) = DragDropEffects.Copy Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If


        End Sub

        ''' <summary>
        ''' ItemDrop is raised with the list box, not the panel, as sender, and the form's handler
        ''' does not use the sender.
        ''' </summary>
        Private Sub listTestResult_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles listTestResult.DragDrop
            Dim str As String

            If e.Data.GetDataPresent(GetType(String)) Then
                str = CStr(e.Data.GetData(GetType(String)))
                If e.Effect = DragDropEffects.Copy Then

                    RaiseEvent SampleResults_ItemDrop(sender, str)

                End If

            End If
        End Sub

        Public Sub SampleListRefresh()
            If bcontrolscreated Then
                loadcontentResultDir()
            End If
        End Sub
        ''' <summary>
        ''' Names are cut from the file name: card_ABC.5ee loses 5 leading and 4 trailing characters
        ''' and is listed as ABC. The delete links are enabled only when at least one item was
        ''' listed. If the folder is missing, the list is emptied and the links keep their previous
        ''' state.
        ''' </summary>
        Private Sub loadcontentResultDir()

            Dim finfo As IO.FileInfo
            listTestResult.Items.Clear()
            If IO.Directory.Exists(ebpath) Then
                listTestResult.BeginUpdate()
                Dim files() As String = IO.Directory.GetFiles(ebpath, "*.5ee", IO.SearchOption.TopDirectoryOnly)
                If files.Length > 0 Then
                    For n As Integer = files.GetLowerBound(0) To files.GetUpperBound(0)
                        finfo = New IO.FileInfo(files(n))
                        Dim name As String = finfo.Name
                        If name.StartsWith("card_", StringComparison.CurrentCultureIgnoreCase) Then
                            name = name.Remove(0, 5)
                            name = name.Remove(name.Length - 4, 4)
                            listTestResult.Items.Add(name)
                        End If
                    Next
                End If
                listTestResult.EndUpdate()
                If listTestResult.Items.Count > 0 Then
                    linklblListDelete.Enabled = True
                    linklblListDelete1.Enabled = True
                Else
                    linklblListDelete.Enabled = False
                    linklblListDelete1.Enabled = False
                End If
            End If

        End Sub
    End Class

    Protected Partial Class panelTestSample
        Inherits PanelEx

        ''' <summary>
        ''' The values passed with TestButton_Clicked: Start 0, Stop 1, OK 2.
        ''' </summary>
        Public Enum TestButtonsIndex As Byte
            TestStart = 0
            TestStop
            TestOK
        End Enum

        ''' <summary>
        ''' The selector lists the card_*.5ee names in tbpath and lets the user pick one, drag it,
        ''' or mark it positive. Start, Stop and OK come from either a text link or its image twin.
        ''' The form decides what each event does.
        ''' </summary>
        Public Event TestButton_Clicked(ByVal sender As Object, ByVal ibutton As TestButtonsIndex)
        Public Event SampleSelection_Changed(ByVal sender As Object, ByVal szFileName As String)
        Public Event SampleSelection_cmsPositiveClicked(ByVal sender As Object, ByVal szFileName As String)

        Protected panelSampleSelection As Panel
        Protected WithEvents listSelectSample As ListBox
        Protected lblSelectedSample As Label
        Protected panelSelectedTestSample As PanelEx
        Protected panelSampleSelectHeader As Panel
        Protected lblTestProgram As Label
        Protected panelSampleTest As Panel
        Protected lblSampleTest As Label
        ''' <summary>
        ''' Each button is a pair: a text link, and an image link whose name ends in 1.
        ''' SetButtonsStatus enables both halves of a pair together.
        ''' </summary>
        Protected linklblStart1, linklblStart As LinkLabel
        Protected linklblStop1, linklblStop As LinkLabel
        Protected linklblOK1, linklblOK As LinkLabel
        Protected SampleTestContextMenuStrip As ContextMenuStrip
        ''' <summary>
        ''' Toggles the Start image every 500 ms while a replay runs.
        ''' </summary>
        Protected WithEvents tmrReplay As Timer

        Private bTestControlsCreated As Boolean
        Private tbpath As String
        ''' <summary>
        ''' The item index under the last mouse press, ListBox.NoMatches (-1) if none. Drag,
        ''' double-click and the context menu read it.
        ''' </summary>
        Private indexOfItemUnderMouseToDrag As Integer
        Private dragBoxFromMouseDown As Rectangle

        Public Sub New(ByVal _tbpath As String)
            MyBase.New()
            tbpath = _tbpath
            CreateSampleTestControls()
            bTestControlsCreated = True
            loadcontentSourceDir()

            AddHandler listSelectSample.MouseDown, AddressOf listSelectSample_MouseDown
        End Sub

        ''' <summary>
        ''' Backed by the label text, so the selected name is whatever the form last put there.
        ''' </summary>
        Public Property SelectecdSampleName As String
            Get
                Return lblSelectedSample.Text
            End Get
            Set(ByVal value As String)
                lblSelectedSample.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Mirrors the list's Enabled state. The form turns it off while a replay is starting or
        ''' running.
        ''' </summary>
        Public Property SampleSelectionEnabled As Boolean
            Get
                Return listSelectSample.Enabled
            End Get
            Set(ByVal value As Boolean)
                listSelectSample.Enabled = value
            End Set
        End Property

        ''' <summary>
        ''' The parameter order is Start, OK, Stop. Calls are ignored until the controls exist.
        ''' </summary>
        Public Sub SetButtonsStatus(ByVal btnStart As Boolean, ByVal btnOK As Boolean, ByVal btnStop As Boolean)
            If bTestControlsCreated Then
                linklblStart.Enabled = btnStart
                linklblStart1.Enabled = btnStart
                linklblOK.Enabled = btnOK
                linklblOK1.Enabled = btnOK
                linklblStop.Enabled = btnStop
                linklblStop1.Enabled = btnStop

            End If
        End Sub

        ''' <summary>
        ''' Flashing disables the Start text link. Because the image link checks that link's Enabled
        ''' state, neither of them raises Start during a replay. Stopping leaves the image visible
        ''' with the hand cursor but does not re-enable the text link; SetButtonsStatus does that.
        ''' </summary>
        Public Sub FlashStartButton(ByVal bFlash As Boolean)
            If bTestControlsCreated Then
                If bFlash Then
                    linklblStart.Enabled = False
                    linklblStart1.Cursor = System.Windows.Forms.Cursors.Default
                    tmrReplay.Interval = 500
                    tmrReplay.Start()
                Else
                    tmrReplay.Stop()
                    linklblStart1.Cursor = System.Windows.Forms.Cursors.Hand
                    linklblStart1.Visible = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' Uses the same name extraction as the results list: card_ABC.5ee is listed as ABC.
        ''' </summary>
        Private Sub loadcontentSourceDir()
            If bTestControlsCreated = False Then Return

            Dim finfo As IO.FileInfo
            listSelectSample.Items.Clear()
            If IO.Directory.Exists(tbpath) Then
                listSelectSample.BeginUpdate()
                Dim files() As String = IO.Directory.GetFiles(tbpath, "*.5ee", IO.SearchOption.TopDirectoryOnly)
                If files.Length > 0 Then
                    For n As Integer = files.GetLowerBound(0) To files.GetUpperBound(0)
                        finfo = New IO.FileInfo(files(n))
                        Dim name As String = finfo.Name
                        If name.StartsWith("card_", StringComparison.CurrentCultureIgnoreCase) Then
                            name = name.Remove(0, 5)
                            name = name.Remove(name.Length - 4, 4)
                            listSelectSample.Items.Add(name)
                        End If
                    Next
                End If
                listSelectSample.EndUpdate()
                listSelectSample.Refresh()
            End If
        End Sub

        Protected Sub CreateSampleTestControls()

            Dim testselection As PanelEx = Me
            panelSampleSelectHeader = New Panel()
            panelSampleTest = New Panel()
            panelSampleSelection = New Panel()
            listSelectSample = New ListBox()
            lblSelectedSample = New Label()
            panelSelectedTestSample = New PanelEx()
            lblTestProgram = New Label()
            linklblStart1 = New LinkLabel()
            linklblStart = New LinkLabel()
            linklblStop1 = New LinkLabel()
            linklblStop = New LinkLabel()
            linklblOK1 = New LinkLabel()
            linklblOK = New LinkLabel()
            SampleTestContextMenuStrip = New ContextMenuStrip()
            tmrReplay = New Timer()

            ' 
            ' panelSelectTest
            ' 
            testselection.AutoScroll = False
            testselection.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
            testselection.BackColor2 = System.Drawing.Color.White
            testselection.BorderColor = System.Drawing.Color.SlateGray
            testselection.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            testselection.Controls.Add(Me.panelSampleSelectHeader)
            testselection.Controls.Add(Me.panelSampleTest)
            testselection.Controls.Add(Me.panelSampleSelection)
            testselection.Curvature = 3
            testselection.CurveMode = System.Windows.Forms.CornerCurveMode.All
            testselection.Size = New System.Drawing.Size(400, 250)
            testselection.Dock = System.Windows.Forms.DockStyle.Top
            testselection.GradientMode = System.Windows.Forms.LinearGradientMode.BackwardDiagonal
            testselection.Location = New System.Drawing.Point(0, 0)
            testselection.Name = "panelSelectTest"
            testselection.Padding = New System.Windows.Forms.Padding(6, 6, 0, 5)
            testselection.TabIndex = 2

            ' As in the results panel, this BringToFront order makes the header dock at the top,
            ' the button column at the right, and the list fill the rest.
            panelSampleSelectHeader.BringToFront()
            panelSampleTest.BringToFront()
            panelSampleSelection.BringToFront()

            '
            ' panelSampleSelectHeader
            '
            panelSampleSelectHeader.AutoScroll = False
            panelSampleSelectHeader.Controls.Add(Me.panelSelectedTestSample)
            panelSampleSelectHeader.Controls.Add(Me.lblTestProgram)
            panelSampleSelectHeader.Padding = New System.Windows.Forms.Padding(0, 0, 6, 10)
            panelSampleSelectHeader.Size = New System.Drawing.Size(400, 30)
            panelSampleSelectHeader.Dock = System.Windows.Forms.DockStyle.Top
            panelSampleSelectHeader.Name = "panelSampleSelectHeader"

            panelSampleSelectHeader.TabIndex = 2
            '
            ' lblTestProgram
            '
            Me.lblTestProgram.AutoSize = True
            Me.lblTestProgram.Dock = System.Windows.Forms.DockStyle.Top
            Me.lblTestProgram.Location = New System.Drawing.Point(0, 0)
            Me.lblTestProgram.Name = "lblTestProgram"
            ' The second Dock assignment replaces the first, so the label docks to the left of the
            ' selected-name box.
            Me.lblTestProgram.Dock = System.Windows.Forms.DockStyle.Left
            Me.lblTestProgram.TabIndex = 0
            Me.lblTestProgram.Font = New Font("Tahoma", 11.25, FontStyle.Regular, GraphicsUnit.Point)
            Me.lblTestProgram.Text = My.Resources.lblTestProgram
            '
            ' panelSelectedTestSample
            '
            panelSelectedTestSample.Name = "panelSelectedTestSample"
            panelSelectedTestSample.AutoScroll = False
            panelSelectedTestSample.Controls.Add(Me.lblSelectedSample)
            panelSelectedTestSample.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
            panelSelectedTestSample.Dock = System.Windows.Forms.DockStyle.Fill
            panelSelectedTestSample.Name = "panelSampleSelectHeader"
            panelSelectedTestSample.BackColor = Drawing.Color.White
            panelSelectedTestSample.BorderStyle = BorderStyle.FixedSingle
            panelSelectedTestSample.BorderColor = Drawing.Color.SlateGray

            panelSelectedTestSample.Curvature = 1
            panelSelectedTestSample.TabIndex = 2
            '
            ' lblSelectedSample
            '
            lblSelectedSample.Name = "lblSelectedSample"
            lblSelectedSample.Dock = System.Windows.Forms.DockStyle.Fill
            lblSelectedSample.Font = New Font("Tahoma", 9, FontStyle.Regular, GraphicsUnit.Point)
            lblSelectedSample.AutoSize = True
            lblSelectedSample.Text = ""
            lblSelectedSample.TabIndex = 1
            '
            ' panelSampleSelection
            '
            panelSampleSelection.AutoScroll = False
            panelSampleSelection.Controls.Add(Me.listSelectSample)
            panelSampleSelection.Dock = System.Windows.Forms.DockStyle.Fill
            panelSampleSelection.Name = "panelSampleSelection"

            panelSampleSelection.TabIndex = 2
            '
            ' listSelectSample
            '
            Me.listSelectSample.Name = "listSelectSample"
            Me.listSelectSample.Font = New Font("Tahoma", 9, FontStyle.Regular, GraphicsUnit.Point)
            Me.listSelectSample.Dock = System.Windows.Forms.DockStyle.Fill
            Me.listSelectSample.ContextMenuStrip = Me.SampleTestContextMenuStrip
            AddHandler SampleTestContextMenuStrip.Opening, AddressOf cms_Opening

            '
            ' panelSampleTest
            '
            panelSampleTest.AutoScroll = False
            panelSampleTest.Controls.Add(Me.linklblStop)
            panelSampleTest.Controls.Add(Me.linklblStop1)
            panelSampleTest.Controls.Add(Me.lblSampleTest)
            panelSampleTest.Controls.Add(Me.linklblStart)
            panelSampleTest.Controls.Add(Me.linklblStart1)
            panelSampleTest.Controls.Add(Me.linklblOK)
            panelSampleTest.Controls.Add(Me.linklblOK1)
            panelSampleTest.Name = "panelSampleTest"
            panelSampleTest.Size = New System.Drawing.Size(140, 250)

            panelSampleTest.Dock = System.Windows.Forms.DockStyle.Right
            panelSampleTest.TabIndex = 2

            ''
            ''LinkStart1
            ''
            Me.linklblStart1.AutoSize = False
            Me.linklblStart1.Dock = System.Windows.Forms.DockStyle.None
            Me.linklblStart1.Location = New Point(12, 5)
            Me.linklblStart1.Name = "linklblStart1"
            Me.linklblStart1.Text = ""
            Me.linklblStart1.Image = My.Resources.btnstart
            Me.linklblStart1.Size = New Size(43, 43)
            Me.linklblStart1.Cursor = System.Windows.Forms.Cursors.Hand
            Me.linklblStart1.Enabled = False
            AddHandler Me.linklblStart1.Click, AddressOf linkTestButtonsImage_Click


            ''
            ''LinkStart
            ''
            Me.linklblStart.AutoSize = True
            Me.linklblStart.Dock = System.Windows.Forms.DockStyle.None
            Me.linklblStart.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
            Me.linklblStart.Location = New Point(61, 21)
            Me.linklblStart.Name = "linklblStart"
            Me.linklblStart.Font = New Font("Tahoma", 9, FontStyle.Regular, GraphicsUnit.Point)
            Me.linklblStart.Text = My.Resources.linklblStart
            Me.linklblStart.Enabled = False
            AddHandler Me.linklblStart.LinkClicked, AddressOf linkTestButtons_LinkClicked

            ''
            ''LinkStop1
            ''
            Me.linklblStop1.AutoSize = False
            Me.linklblStop1.Dock = System.Windows.Forms.DockStyle.None
            Me.linklblStop1.Location = New Point(12, 70)
            Me.linklblStop1.Name = "linklblStop1"
            Me.linklblStop1.Text = ""
            Me.linklblStop1.Image = My.Resources.btnstop
            Me.linklblStop1.Size = New Size(43, 43)
            Me.linklblStop1.Cursor = System.Windows.Forms.Cursors.Hand
            Me.linklblStop1.Enabled = False
            AddHandler Me.linklblStop1.Click, AddressOf linkTestButtonsImage_Click

            ''
            ''LinkStop
            ''
            Me.linklblStop.AutoSize = True
            Me.linklblStop.Dock = System.Windows.Forms.DockStyle.None
            Me.linklblStop.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
            Me.linklblStop.Location = New Point(61, 86)
            Me.linklblStop.Name = "linklblStop"
            Me.linklblStop.Font = New Font("Tahoma", 9, FontStyle.Regular, GraphicsUnit.Point)
            Me.linklblStop.Text = My.Resources.linklblStop
            Me.linklblStop.Enabled = False
            AddHandler Me.linklblStop.LinkClicked, AddressOf linkTestButtons_LinkClicked

            ''
            ''LinkOK1
            ''
            Me.linklblOK1.AutoSize = False
            Me.linklblOK1.Dock = System.Windows.Forms.DockStyle.None
            Me.linklblOK1.Location = New Point(12, 135)
            Me.linklblOK1.Name = "linklblOK1"
            Me.linklblOK1.Text = ""
            Me.linklblOK1.Image = My.Resources.btnok
            Me.linklblOK1.Size = New Size(43, 43)
            Me.linklblOK1.Cursor = System.Windows.Forms.Cursors.Hand
            Me.linklblOK1.Enabled = False
            AddHandler Me.linklblOK1.Click, AddressOf linkTestButtonsImage_Click


            ''
            ''LinkOK
            ''
            Me.linklblOK.AutoSize = True
            Me.linklblOK.Dock = System.Windows.Forms.DockStyle.None
            Me.linklblOK.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
            Me.linklblOK.Location = New Point(61, 151)
            Me.linklblOK.Name = "linklblOK"
            Me.linklblOK.Font = New Font("Tahoma", 9, FontStyle.Regular, GraphicsUnit.Point)
            Me.linklblOK.Text = My.Resources.linklblOK
            Me.linklblOK.Enabled = False
            AddHandler Me.linklblOK.LinkClicked, AddressOf linkTestButtons_LinkClicked

        End Sub
        ''' <summary>
        ''' Offers the single positive item only when the last press hit an item; otherwise the menu
        ''' is cancelled.
        ''' </summary>
        Public Sub cms_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

            If indexOfItemUnderMouseToDrag <> -1 Then
                SampleTestContextMenuStrip.Items.Clear()
                SampleTestContextMenuStrip.Items.Add(My.Resources.listSampleTest_Positive, My.Resources.btnok, AddressOf cms_ItemPositiveClicked)
                e.Cancel = False
            Else
                e.Cancel = True
            End If
        End Sub
        Private Sub cms_ItemPositiveClicked(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim szfile As String
            Try
                ' Acts only on the item that is both selected and under the last press.
                If (listSelectSample.Items.Count > 0) AndAlso (listSelectSample.SelectedItem IsNot Nothing) AndAlso (listSelectSample.SelectedIndex = indexOfItemUnderMouseToDrag) Then
                    szfile = listSelectSample.SelectedItem.ToString
                    If szfile.Length > 0 Then

                        RaiseEvent SampleSelection_cmsPositiveClicked(Me, szfile)

                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Records the item under the mouse and the drag rectangle around the point, which MouseMove
        ''' and the context menu read. Joined in New.
        ''' </summary>
        Private Sub listSelectSample_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            indexOfItemUnderMouseToDrag = listSelectSample.IndexFromPoint(e.X, e.Y)
            If indexOfItemUnderMouseToDrag <> ListBox.NoMatches Then
                Dim dragSize As Size = SystemInformation.DragSize
                dragBoxFromMouseDown = New Rectangle(New Point(e.X - (dragSize.Width \ 2), e.Y - (dragSize.Height \ 2)), dragSize)
            Else
                dragBoxFromMouseDown = Rectangle.Empty
            End If
        End Sub

        ''' <summary>
        ''' A left-button move that leaves the drag rectangle selects the pressed item and starts a
        ''' copy drag of its text, which the results list accepts. The selection handler is then
        ''' called by hand, so the form's selected name follows the drag. Exceptions during the drag
        ''' are ignored.
        ''' </summary>
        Private Sub listSelectSample_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles listSelectSample.MouseMove

            If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
                If (dragBoxFromMouseDown <> Rectangle.Empty) And (Not dragBoxFromMouseDown.Contains(e.X, e.Y)) Then
                    Try
                        listSelectSample.SelectedIndex = indexOfItemUnderMouseToDrag
                        Dim retDragDropEffects As DragDropEffects = listSelectSample.DoDragDrop(listSelectSample.Items(indexOfItemUnderMouseToDrag), DragDropEffects.Copy)
                        listSelectSample_SelectedIndexChanged(sender, Nothing)
                    Catch ex As Exception
                    End Try
                End If
            End If
        End Sub
        ''' <summary>
        ''' Releasing the button ends drag tracking until the next press on an item.
        ''' </summary>
        Private Sub listSelectSample_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles listSelectSample.MouseUp
            dragBoxFromMouseDown = Rectangle.Empty
        End Sub

        ''' <summary>
        ''' Reports a non-empty selected name to the form, which updates the label and the buttons.
        ''' </summary>
        Private Sub listSelectSample_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles listSelectSample.SelectedIndexChanged
            Dim szFileName As String

            If (listSelectSample.Items.Count > 0) AndAlso (listSelectSample.SelectedItem IsNot Nothing) Then
                szFileName = listSelectSample.SelectedItem.ToString
                If szFileName.Length > 0 Then

                    RaiseEvent SampleSelection_Changed(Me, szFileName)

                End If
            End If
        End Sub

        ''' <summary>
        ''' Double-clicking the selected item asks for Start; the form still checks the box state
        ''' before replaying.
        ''' </summary>
        Private Sub listSelectSample_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles listSelectSample.DoubleClick
            If (listSelectSample.Items.Count > 0) AndAlso (listSelectSample.SelectedItem IsNot Nothing) AndAlso (listSelectSample.SelectedIndex = indexOfItemUnderMouseToDrag) Then

                RaiseEvent TestButton_Clicked(Me, TestButtonsIndex.TestStart)

            End If
        End Sub

        Protected Overridable Sub linkTestButtons_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

            If sender.Equals(linklblStart) Then
                RaiseEvent TestButton_Clicked(Me, TestButtonsIndex.TestStart)
            ElseIf sender.Equals(linklblStop) Then
                RaiseEvent TestButton_Clicked(Me, TestButtonsIndex.TestStop)
            ElseIf sender.Equals(linklblOK) Then
                RaiseEvent TestButton_Clicked(Me, TestButtonsIndex.TestOK)
            End If
        End Sub

        ''' <summary>
        ''' Each image link is gated by its text link's Enabled state rather than by its own.
        ''' </summary>
        Protected Overridable Sub linkTestButtonsImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            If sender.Equals(linklblStart1) Then
                If linklblStart.Enabled Then
                    RaiseEvent TestButton_Clicked(Me, TestButtonsIndex.TestStart)
                End If
            ElseIf sender.Equals(linklblStop1) Then
                If linklblStop.Enabled Then
                    RaiseEvent TestButton_Clicked(Me, TestButtonsIndex.TestStop)
                End If
            ElseIf sender.Equals(linklblOK1) Then
                If linklblOK.Enabled Then
                    RaiseEvent TestButton_Clicked(Me, TestButtonsIndex.TestOK)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Toggling visibility every 500 ms gives one full blink per second.
        ''' </summary>
        Private Sub tmrReplay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrReplay.Tick
            If linklblStart1.Visible Then
                linklblStart1.Visible = False
            Else
                linklblStart1.Visible = True
            End If

        End Sub
    End Class

    ''' <summary>
    ''' A collapsible panel for one program, built on panelDrop. The head shows the name, the sample
    ''' count in brackets, the first comment and the Open and Delete links. The opened part shows
    ''' the second comment and the sample list. Link clicks and edits of either comment are
    ''' re-raised with the panel as sender, and the form reads the program number from the panel's
    ''' Name.
    ''' </summary>
    Protected Class panelProgram
        Inherits panelDrop
        Public Event linkOpenClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Public Event linkDeleteClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Public Event commentsChanged(ByVal sender As Object, ByVal e As EventArgs)

        Protected _samplecount As Integer
        Protected panelHeadSub, panelName As Panel
        Protected lblProgramName, lblSampleCount As Label
        Protected txtName As TextBox
        Protected panelLinks As Panel
        Protected linkOpen, linkDelete As LinkLabel
        Protected panelComment As Panel
        Protected lblComment As Label
        Protected txtComment As TextBox
        Protected panelList As Panel
        Protected lblContent As Label
        Protected lstContent As ListView
        Private ToolTips As System.Windows.Forms.ToolTip

        Public Overrides Property Text() As String
            Get
                Return lblProgramName.Text
            End Get
            Set(ByVal value As String)
                lblProgramName.Text = value
            End Set
        End Property
        ''' <summary>
        ''' ProgramComment1 is the head text box and ProgramComment2 the multi-line box; each is
        ''' limited to 50 characters.
        ''' </summary>
        Public Property ProgramComment1() As String
            Get
                Return txtName.Text
            End Get
            Set(ByVal value As String)
                txtName.Text = value
            End Set
        End Property
        Public Property ProgramComment2() As String
            Get
                Return txtComment.Text
            End Get
            Set(ByVal value As String)
                txtComment.Text = value
            End Set
        End Property
        ''' <summary>
        ''' Setting the count also rewrites the bracket label: 12 shows "(12)".
        ''' </summary>
        Public Property SampleCount() As Integer
            Get
                Return _samplecount
            End Get
            Set(ByVal value As Integer)
                _samplecount = value
                lblSampleCount.Text = "(" & value.ToString & ")"
            End Set
        End Property

        ''' <summary>
        ''' Returns the live ListView, which UpdateData clears and fills directly.
        ''' </summary>
        Public ReadOnly Property ProgramContentLvi() As ListView
            Get
                Return lstContent
            End Get
        End Property

#Region "new"
        Public Sub New()
            Me.New(Nothing)
        End Sub
        ''' <summary>
        ''' A Nothing text keeps the default program text set in CreateProgramUI.
        ''' </summary>
        Public Sub New(ByVal Text As String)
            MyBase.New()
            CreateProgramUI()
            If Text IsNot Nothing Then Me.Text = Text
        End Sub
#End Region

#Region "Init"
        ''' <summary>
        ''' Fonts follow the parent's font family, so they are rebuilt when the parent or its font
        ''' changes.
        ''' </summary>
        Protected Overrides Sub OnParentFontChanged(ByVal e As EventArgs)
            MyBase.OnParentFontChanged(e)
            SetFont()
        End Sub

        Protected Overrides Sub OnParentChanged(ByVal e As EventArgs)
            MyBase.OnParentChanged(e)
            SetFont()
        End Sub

        Protected Sub OnCommentsChanged(ByVal e As EventArgs)
            RaiseEvent commentsChanged(Me, e)
        End Sub

#End Region
        ''' <summary>
        ''' Creates the head and content controls inside panelDrop's panelHeadContent and
        ''' panelContent. The panel measures 346 by 65 closed and 346 by 185 opened, and both text
        ''' boxes are wired to one TextChanged handler.
        ''' </summary>
        Protected Sub CreateProgramUI()
            panelHeadSub = New Panel()
            panelName = New Panel()
            lblProgramName = New Label()
            lblSampleCount = New Label()
            txtName = New TextBox()
            panelLinks = New Panel()
            linkOpen = New LinkLabel()
            linkDelete = New LinkLabel()
            ToolTips = New System.Windows.Forms.ToolTip()
            panelComment = New Panel()
            lblComment = New Label()
            txtComment = New TextBox()
            panelList = New Panel()
            lblContent = New Label()
            lstContent = New ListView()

            panelHeadContent.Controls.Add(panelHeadSub)
            panelHeadSub.Controls.Add(txtName)
            panelHeadSub.Controls.Add(panelName)
            panelName.Controls.Add(lblSampleCount)
            panelName.Controls.Add(lblProgramName)
            panelHeadContent.Controls.Add(panelLinks)
            panelLinks.Controls.Add(linkOpen)
            panelLinks.Controls.Add(linkDelete)
            panelContent.Controls.Add(panelList)
            panelContent.Controls.Add(panelComment)
            panelComment.Controls.Add(txtComment)
            panelComment.Controls.Add(lblComment)
            panelList.Controls.Add(lstContent)
            panelList.Controls.Add(lblContent)

            Me.Dock = DockStyle.Top
            Me.Location = New Point(0, 0)
            Me.Margin = New Padding(0)
            Me.Size = New System.Drawing.Size(358, 65)
            Me.SizeClosed = New System.Drawing.Size(346, 65)
            Me.SizeOpened = New System.Drawing.Size(346, 185)
            Me.TabIndex = 0
            Me.Toggle_ToolTipWhenClosed = My.Resources.program_Toggle_ToolTipWhenClosed
            Me.Toggle_ToolTipWhenOpened = My.Resources.program_Toggle_ToolTipWhenOpened

            panelContent.Padding = New Padding(5, 10, 10, 10)
            panelHeadContent.Padding = New Padding(5, 5, 5, 5)
            panelHeadSub.Dock = DockStyle.Fill
            panelHeadSub.Padding = New Padding(0)
            lblProgramName.AutoSize = True
            lblProgramName.Dock = DockStyle.Left
            lblProgramName.Padding = New Padding(0, 0, 0, 7)
            lblProgramName.Text = My.Resources.ProgramText
            lblSampleCount.AutoSize = True
            lblSampleCount.Dock = DockStyle.Left
            lblSampleCount.Text = "(" & _samplecount.ToString & ")"
            ToolTip.SetToolTip(lblSampleCount, My.Resources.program_SampleCount_ToolTip)
            panelName.Dock = DockStyle.Top
            panelName.Height = lblProgramName.Height
            txtName.Dock = DockStyle.Bottom
            txtName.MaxLength = 50
            txtName.Text = ""
            ' txtName shares txtComment's handler, so an edit in either box raises
            ' commentsChanged.
            AddHandler txtName.TextChanged, AddressOf txtComment_TextChanged
            linkOpen.AutoSize = True
            linkOpen.Dock = DockStyle.Bottom
            linkOpen.LinkBehavior = LinkBehavior.HoverUnderline
            linkOpen.Text = My.Resources.program_linkOpen_Text
            AddHandler linkOpen.LinkClicked, AddressOf linkOpen_LinkClicked
            ToolTips.SetToolTip(linkOpen, My.Resources.program_linkOpen_ToolTip)
            linkDelete.AutoSize = True
            linkDelete.Dock = DockStyle.Bottom
            linkDelete.LinkBehavior = LinkBehavior.HoverUnderline
            linkDelete.Text = My.Resources.program_linkDelete_Text
            AddHandler linkDelete.LinkClicked, AddressOf linkDelete_LinkClicked
            ToolTips.SetToolTip(linkDelete, My.Resources.program_linkDelete_ToolTip)
            panelLinks.Dock = DockStyle.Right
            panelLinks.Padding = New Padding(5, 0, 2, 0)
            ' The link column grows to the widest link plus its padding plus 10 pixels: a 60-pixel
            ' link with padding 5 and 2 gives 60 + 7 + 10 = 77.
            panelLinks.Width = 0
            Dim cc As IEnumerator = panelLinks.Controls.GetEnumerator
            While (cc.MoveNext())
                If panelLinks.Width < CType(cc.Current, Control).Width + panelLinks.Padding.Right + panelLinks.Padding.Left Then
                    panelLinks.Width = CType(cc.Current, Control).Width + panelLinks.Padding.Right + panelLinks.Padding.Left + 10
                End If
            End While

            lblComment.AutoSize = True
            lblComment.Dock = DockStyle.Top
            lblComment.Padding = New Padding(0, 0, 0, 5)
            lblComment.Text = My.Resources.program_AdditionalComment & ":"
            txtComment.Dock = DockStyle.Fill
            txtComment.MaxLength = 50
            txtComment.Multiline = True
            txtComment.Text = ""
            AddHandler txtComment.TextChanged, AddressOf txtComment_TextChanged
            panelComment.Dock = DockStyle.Left
            ' The comment column is as wide as its label plus 15 pixels.
            panelComment.Width = lblComment.Width + 15
            panelComment.Padding = New Padding(0, 0, 5, 0)
            panelList.Dock = DockStyle.Fill
            panelList.Padding = New Padding(15, 0, 0, 0)
            AddHandler panelList.Paint, AddressOf panelList_Paint

            lblContent.AutoSize = True
            lblContent.Dock = DockStyle.Top
            lblContent.Text = My.Resources.program_Elements & ":"
            lstContent.Dock = DockStyle.Fill
            lstContent.HoverSelection = True
            lstContent.View = View.List

        End Sub

        ''' <summary>
        ''' Nothing changes without a parent. Sizes are 11 point for the name and count, 9 for the
        ''' labels, and 8 for the text boxes and the list.
        ''' </summary>
        Protected Sub SetFont()
            If Me.Parent IsNot Nothing Then
                lblProgramName.Font = New Font(Me.Parent.Font.FontFamily, 11, FontStyle.Regular, GraphicsUnit.Point)
                lblSampleCount.Font = New Font(Me.Parent.Font.FontFamily, 11, FontStyle.Regular, GraphicsUnit.Point)
                txtName.Font = New Font(Me.Parent.Font.FontFamily, 8, FontStyle.Regular, GraphicsUnit.Point)
                lblComment.Font = New Font(Me.Parent.Font.FontFamily, 9, FontStyle.Regular, GraphicsUnit.Point)
                txtComment.Font = New Font(Me.Parent.Font.FontFamily, 8, FontStyle.Regular, GraphicsUnit.Point)
                lblContent.Font = New Font(Me.Parent.Font.FontFamily, 9, FontStyle.Regular, GraphicsUnit.Point)
                lstContent.Font = New Font(Me.Parent.Font.FontFamily, 8, FontStyle.Regular, GraphicsUnit.Point)
            End If
        End Sub

#Region "Paint"
        ''' <summary>
        ''' Draws a vertical separator at x = 4 over the clip height in translucent blue. A
        ''' translucent white line one pen width to the right and one pixel lower serves as a
        ''' highlight.
        ''' </summary>
        Private Sub panelList_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
            Dim h As Single
            h = e.ClipRectangle.Height
            Dim g As Graphics
            g = e.Graphics
            g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
            Dim pen As Pen = New Pen(Drawing.Color.FromArgb(100, zalmeno.Color.ZalmenoBlue))
            Dim pen1 As Pen = New Pen(Drawing.Color.FromArgb(120, Drawing.Color.White))
            Dim x0, y0 As Single
            x0 = 4
            y0 = 0

            h -= 2 * y0


            g.DrawLine(pen, x0, y0, x0, y0 + h)
            g.DrawLine(pen1, x0 + pen.Width, y0 + 1, x0 + pen.Width, y0 + h + 1)

        End Sub
#End Region

#Region "Content-Events"
        ''' <summary>
        ''' Re-raised with the panel as sender, so the form can find the program number.
        ''' </summary>
        Protected Overridable Sub linkOpen_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
            RaiseEvent linkOpenClicked(Me, e)
        End Sub
        Protected Overridable Sub linkDelete_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

            RaiseEvent linkDeleteClicked(Me, e)

        End Sub
        ''' <summary>
        ''' Both comment boxes end here; OnCommentsChanged raises commentsChanged with the panel as
        ''' sender.
        ''' </summary>
        Protected Overridable Sub txtComment_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            OnCommentsChanged(e)
        End Sub
#End Region
    End Class

#End Region

End Class
