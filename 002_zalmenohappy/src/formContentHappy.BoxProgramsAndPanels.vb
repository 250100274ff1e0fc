' Builds, inside the form, a model of a box's program slots and the controls that show them.
' BoxPrograms keeps ProgramItem objects keyed by program number and tracks which one is selected.
' PanelProgram draws one program slot in one of several styles, and PanelImageQBox shows a box
' picture with a numbered link and a radio button per program. A change to a ProgramItem's
' UpdateStatus raises UpdateStatusChanged, which BoxPrograms passes on as
' ProgramUpdateStatusChanged with itself as sender. A selection made in BoxPrograms or in
' PanelImageQBox goes through a setter that first checks the slot is enabled and only then changes
' the selection.
Partial Public Class formContentHappy
    Inherits Form

#Region "declarations"


#End Region
#Region "enduser panels and boxes"

    ''' <summary>
    ''' Keeps the programs of one box in a 1-based VB Collection, tracks which enabled program is
    ''' selected, and reports whether the box needs recovery or has pending changes. Its loops read
    ''' keys "1" to "N", so they expect items numbered from 1 with no gaps.
    ''' </summary>
    Private Class BoxPrograms


#Region "state and events"
        ''' <summary>
        ''' The integer ProgramList overload reads this collection by insertion position and the
        ''' string overload reads it by key. The two return the same item only when items were added
        ''' in number order.
        ''' </summary>
        Private _ProgramList As New Collection
        ''' <summary>
        ''' While the type stays unknown, RecoveryIsRequired and RecoveryDataIsSet both return
        ''' False.
        ''' </summary>
        Private _boxtype As SupportedBoxTypes = SupportedBoxTypes.unknown
        Private _boxlocked As Boolean = False
        ''' <summary>
        ''' Only the SelectedProgram setter assigns this field, and it stores either Nothing or an
        ''' item taken from _ProgramList.
        ''' </summary>
        Private _selected As ProgramItem = Nothing

        Public Enum SupportedBoxTypes As Byte
            unknown = 0
            medical = 1
            enduser = 2
        End Enum
        Public Event SelectedProgramChanged(ByVal sender As Object, ByVal pItem As ProgramItem)
        Public Event ProgramUpdateStatusChanged(ByVal sender As Object, ByVal pItem As ProgramItem)
        ''' <summary>
        ''' Passes on a status change from any item wired up in the constructor, so a listener
        ''' subscribes once to the box instead of to each item. A Nothing sender is dropped.
        ''' </summary>
        Private Sub ProgramItem_UpdateStatusChanged(ByVal sender As Object)
            Dim pItem As ProgramItem = sender
            If pItem IsNot Nothing Then
                RaiseEvent ProgramUpdateStatusChanged(Me, pItem)
            End If
        End Sub

        ''' <summary>
        ''' Each item is keyed by its ProgramNumber text, so items numbered 1, 2, 3 get keys "1",
        ''' "2", "3". Two items with the same number make Collection.Add throw an ArgumentException.
        ''' A Nothing array leaves the box empty.
        ''' </summary>
        Public Sub New(ByVal Items() As ProgramItem)
            If Items IsNot Nothing Then

                For i As Integer = 0 To UBound(Items)
                    _ProgramList.Add(Items(i), Items(i).ProgramNumber.ToString, Nothing, Nothing)
                    AddHandler Items(i).UpdateStatusChanged, AddressOf ProgramItem_UpdateStatusChanged
                Next
            End If
        End Sub

        Public Property BoxType() As SupportedBoxTypes
            Get
                Return _boxtype
            End Get
            Set(ByVal value As SupportedBoxTypes)
                _boxtype = value
            End Set
        End Property
        Public Property BoxLocked() As Boolean
            Get
                Return _boxlocked
            End Get
            Set(ByVal value As Boolean)
                _boxlocked = value
            End Set
        End Property
        ''' <summary>
        ''' True only for an enduser box with at least three programs where program 1, 2 or 3 is
        ''' still empty. For example, statuses used, empty, used return True once key "2" is
        ''' checked. Programs after the third are never looked at.
        ''' </summary>
        Public ReadOnly Property RecoveryIsRequired() As Boolean
            Get
                If BoxType = SupportedBoxTypes.enduser Then
                    If ProgramCount >= 3 Then
                        For i As Integer = 1 To 3
                            If Me.ProgramList(i.ToString).CurrentStatus = ProgramItem.CurrentProgramStatus.empty Then
                                Return True
                            End If
                        Next
                    End If
                End If
                Return False

            End Get
        End Property
        ''' <summary>
        ''' True when any of programs 1 to 3 of an enduser box is marked update. A delete mark does
        ''' not count here.
        ''' </summary>
        Public ReadOnly Property RecoveryDataIsSet() As Boolean
            Get
                If BoxType = SupportedBoxTypes.enduser Then
                    If ProgramCount >= 3 Then
                        For i As Integer = 1 To 3
                            If Me.ProgramList(i.ToString).UpdateStatus = ProgramItem.UpdateProgramStatus.update Then
                                Return True
                            End If
                        Next
                    End If
                End If
                Return False

            End Get
        End Property

        ''' <summary>
        ''' With checkUpdates, only update marks count. Without it, any status other than keep
        ''' counts, which means update or delete. If nothing matches, the getter runs past its loop
        ''' and returns Boolean's default, False. For example, statuses keep, delete give False with
        ''' True and True with False.
        ''' </summary>
        Public ReadOnly Property Changed(ByVal checkUpdates As Boolean) As Boolean
            Get
                If checkUpdates Then
                    For i As Integer = 1 To Me.ProgramCount
                        If Me.ProgramList(i.ToString).UpdateStatus = ProgramItem.UpdateProgramStatus.update Then
                            Return True
                        End If
                    Next
                Else
                    For i As Integer = 1 To Me.ProgramCount
                        If Me.ProgramList(i.ToString).UpdateStatus <> ProgramItem.UpdateProgramStatus.keep Then
                            Return True
                        End If
                    Next
                End If
            End Get
        End Property
        ''' <summary>
        ''' Runs the same test as Changed(False): True if any program is marked update or delete. An
        ''' empty box returns False.
        ''' </summary>
        Public ReadOnly Property Changed() As Boolean
            Get
                For i As Integer = 1 To Me.ProgramCount
                    If Me.ProgramList(i.ToString).UpdateStatus <> ProgramItem.UpdateProgramStatus.keep Then
                        Return True
                    End If
                Next
            End Get
        End Property
        ''' <summary>
        ''' Returns 0 instead of failing when the collection is Nothing.
        ''' </summary>
        Public ReadOnly Property ProgramCount() As Integer
            Get
                If Me._ProgramList IsNot Nothing Then
                    Return Me._ProgramList.Count
                Else
                    Return 0
                End If
            End Get
        End Property
        Public Property SelectedProgram() As ProgramItem
            Get
                If _selected IsNot Nothing Then
                    Return _selected
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As ProgramItem)
                ' A non-null value is matched against the list by its number, and the list's own
                ' instance is stored. An unknown number or a disabled program leaves the previous
                ' selection in place.
                If value IsNot Nothing Then
                    ' ProgramNumber is an Integer and is converted to text here, so it matches the
                    ' keys made in the constructor.
                    Dim sNumber As String = value.ProgramNumber
                    If ProgramList(sNumber) IsNot Nothing Then
                        If ProgramList(sNumber).ProgramEnabled Then
                            _selected = ProgramList(sNumber)
                        End If
                    End If
                Else
                    _selected = Nothing
                End If
                ' Raised on every assignment, even when the request was refused or nothing
                ' changed, so handlers always receive the current selection rather than the
                ' requested one.
                RaiseEvent SelectedProgramChanged(Me, _selected)

            End Set
        End Property


#Region "private functions"

#End Region

#Region "public functions"
        ''' <summary>
        ''' Walks keys 1 to ProgramCount and selects the lowest-numbered enabled program. If no
        ''' program is enabled, the selection stays as it was and no event is raised.
        ''' </summary>
        Public Sub SelectDefaultProgram()

            For i As Integer = 1 To ProgramCount
                If ProgramList(i.ToString).ProgramEnabled Then
                    SelectedProgram = ProgramList(i.ToString)
                    Exit For
                End If
            Next
        End Sub
        ''' <summary>
        ''' Numbers outside 1..ProgramCount and disabled programs are ignored without raising
        ''' SelectedProgramChanged. Any other number goes through the SelectedProgram setter, which
        ''' raises the event.
        ''' </summary>
        Public Sub SelectProgram(ByVal number As Integer)
            If number > 0 And number <= ProgramCount Then
                If ProgramList(number.ToString).ProgramEnabled Then
                    SelectedProgram = ProgramList(number.ToString)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Looks up by position, counting from 1. An index of 0, a negative index or one past Count
        ''' returns Nothing instead of throwing.
        ''' </summary>
        Public ReadOnly Property ProgramList(ByVal index As Integer) As ProgramItem
            Get
                If Me._ProgramList IsNot Nothing Then
                    If index > 0 And index <= _ProgramList.Count Then
                        Return Me._ProgramList(index)
                    End If
                End If
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Looks up by key, the program number as text. Contains is checked first because indexing
        ''' a Collection with a missing key throws, so an unknown key returns Nothing.
        ''' </summary>
        Public ReadOnly Property ProgramList(ByVal key As String) As ProgramItem
            Get
                If Me._ProgramList IsNot Nothing Then
                    If Me._ProgramList.Contains(key) Then
                        Return Me._ProgramList(key)
                    End If
                End If
                Return Nothing
            End Get
        End Property

#End Region

#End Region

    End Class
    ''' <summary>
    ''' Holds the state of one program slot: its fixed number, two pairs of comment strings, whether
    ''' it is enabled, whether it is empty or used, whether it is to be kept, updated or deleted,
    ''' and an optional therapy. Of these, only a change to UpdateStatus is announced.
    ''' </summary>
    Private Class ProgramItem

#Region "declarations"
        Private _ProgramComment1, _ProgramComment2 As String
        Private _programNumber As Integer

        Private _existingComment1, _existingComment2 As String
        Private _programEnabled As Boolean
        Private _currentStatus As CurrentProgramStatus
        Private _updateStatus As UpdateProgramStatus

        Private _updateTherapy As zalmeno.happy.TherapyItem

#End Region


#Region "state and events"
        Public Enum CurrentProgramStatus
            empty = 0
            used = 1
        End Enum
        Public Enum UpdateProgramStatus
            keep = 0
            update = 1
            delete = 2
        End Enum
        Public Event UpdateStatusChanged(ByVal sender As Object)
        ''' <summary>
        ''' A new slot starts empty, disabled and marked keep, with empty comments and no therapy.
        ''' Its number cannot change afterwards because ProgramNumber is read-only.
        ''' </summary>
        Public Sub New(ByVal Number As Integer)
            _programNumber = Number
            _ProgramComment1 = ""
            _ProgramComment2 = ""
            _existingComment1 = ""
            _existingComment2 = ""
            _programEnabled = False
            _updateTherapy = Nothing
            _updateStatus = UpdateProgramStatus.keep
            _currentStatus = CurrentProgramStatus.empty
        End Sub

        Public Property ProgramComment1() As String
            Get
                Return _ProgramComment1
            End Get
            Set(ByVal value As String)
                _ProgramComment1 = value
            End Set
        End Property
        Public Property ProgramComment2() As String
            Get
                Return _ProgramComment2
            End Get
            Set(ByVal value As String)
                _ProgramComment2 = value
            End Set
        End Property
        Public ReadOnly Property ProgramNumber() As Integer
            Get
                Return Me._programNumber
            End Get
        End Property
        Public Property ExistingComment1() As String
            Get
                Return _existingComment1
            End Get
            Set(ByVal value As String)
                _existingComment1 = value
            End Set
        End Property
        Public Property ExistingComment2() As String
            Get
                Return _existingComment2
            End Get
            Set(ByVal value As String)
                _existingComment2 = value
            End Set
        End Property
        Public Property ProgramEnabled() As Boolean
            Get
                Return _programEnabled
            End Get
            Set(ByVal value As Boolean)
                _programEnabled = value
            End Set

        End Property
        Public Property CurrentStatus() As CurrentProgramStatus
            Get
                Return _currentStatus
            End Get
            Set(ByVal value As CurrentProgramStatus)
                _currentStatus = value
            End Set
        End Property
        Public Property UpdateStatus() As UpdateProgramStatus
            Get
                Return _updateStatus
            End Get
            Set(ByVal value As UpdateProgramStatus)
                ' Every assignment raises UpdateStatusChanged, including one that stores the same
                ' value again. BoxPrograms forwards this event as ProgramUpdateStatusChanged.
                _updateStatus = value
                RaiseEvent UpdateStatusChanged(Me)
            End Set
        End Property
        Public Property UpdateTherapy() As zalmeno.happy.TherapyItem
            Get
                ' Both branches return the field's value, so the result is Nothing until a therapy
                ' is assigned.
                If _updateTherapy IsNot Nothing Then
                    Return _updateTherapy
                End If
                Return Nothing
            End Get
            Set(ByVal value As zalmeno.happy.TherapyItem)
                _updateTherapy = value
            End Set
        End Property

#End Region


    End Class

    Partial Private Class PanelProgram
        Inherits PanelEx
#Region "declarations"
        Protected panelTherapyName As Panel
        Protected panelExTherapyName As PanelEx
        Protected lblTherapyName As Label
        Protected panelName As Panel
        Protected linkProgramName As LinkLabel
        Protected panelLinks As Panel
        Protected linkReset As LinkLabel
        Protected linkDelete As LinkLabel
        Protected ToolTips As ToolTip


        ''' <summary>
        ''' This value is only stored. Unlike ProgramComment1, it is not shown in any control of
        ''' this class.
        ''' </summary>
        Private _ProgramComment2 As String
        Private _style As PanelStyle


#End Region


#Region "events"

        Public Event linkResetClicked As LinkLabelLinkClickedEventHandler
        Public Event linkDeleteClicked As LinkLabelLinkClickedEventHandler
        Public Event linkProgramClicked As linkProgramClickedEventHandler
        Public Event PanelProgram_ItemDrop As PanelProgram_ItemDropEventHandler

#End Region


        ''' <summary>
        ''' Text and Style both write to child controls, so they are set only after CreateProgramUI.
        ''' Setting Style also runs ChangePanelStyle, which sets Enabled.
        ''' </summary>
        Public Sub New(ByVal Text As String, ByVal Style As PanelStyle)
            MyBase.New()
            CreateProgramUI()
            Me.Text = Text
            Me.Style = Style
        End Sub

        Public Overrides Property Text() As String
            Get
                ' The panel's Text is the caption of the program link, not text of the panel
                ' itself.
                Return linkProgramName.Text
            End Get
            Set(ByVal Value As String)
                linkProgramName.Text = Value
            End Set
        End Property
        Public Property ProgramTabIndex() As Integer
            Get
                Return linkProgramName.TabIndex
            End Get
            Set(ByVal Value As Integer)
                ' All four child controls get the same TabIndex, and the getter reports the link's
                ' value.
                linkProgramName.TabIndex = Value
                lblTherapyName.TabIndex = Value
                linkReset.TabIndex = Value
                linkDelete.TabIndex = Value
            End Set
        End Property
        Public Property ProgramComment1() As String
            Get
                Return lblTherapyName.Text
            End Get
            Set(ByVal Value As String)
                lblTherapyName.Text = Value
            End Set
        End Property
        Public Property ProgramComment2() As String
            Get
                Return _ProgramComment2
            End Get
            Set(ByVal Value As String)
                _ProgramComment2 = Value
            End Set
        End Property
        Public ReadOnly Property ProgramNumber() As Integer
            Get
                ' Only the last character of the panel's Name is parsed. "panelProgram3" gives 3,
                ' "panelProgram12" gives 2, and an empty name or one ending in a letter gives 0.
                Dim iNumber As Integer
                If Me.Name.Length > 0 Then
                    If Integer.TryParse(Me.Name.Substring(Me.Name.Length - 1), iNumber) Then
                        Return iNumber
                    End If
                End If
                Return 0
            End Get
        End Property
        Public Property ProgramEnabled() As Boolean
            Get
                Return Me.Enabled
            End Get
            Set(ByVal Value As Boolean)
                ' This maps straight onto the panel's Enabled, so a later Style assignment
                ' overwrites it, because ChangePanelStyle sets Enabled itself.
                Me.Enabled = Value
            End Set
        End Property
        Public Property ResetEnabled() As Boolean
            Get
                Return linkReset.Enabled
            End Get
            Set(ByVal Value As Boolean)
                linkReset.Enabled = Value
            End Set
        End Property
        Public Property DeleteEnabled() As Boolean
            Get
                Return linkDelete.Enabled
            End Get
            Set(ByVal Value As Boolean)
                linkDelete.Enabled = Value
            End Set
        End Property
        Public Property Style() As PanelStyle
            Get
                Return _style
            End Get
            Set(ByVal Value As PanelStyle)
                _style = Value
                ' Every assignment restyles the panel at once, even when the style is the same as
                ' before.
                ChangePanelStyle()
            End Set
        End Property

#Region "private functions"

        ''' <summary>
        ''' Sets border, gradient and child colours in one pass between SuspendLayout and
        ''' ResumeLayout, so layout is recalculated only once. Each Updated style matches its base
        ''' style except that the therapy name text and its border are black instead of gray. A
        ''' style that no case lists leaves the appearance unchanged.
        ''' </summary>
        Private Sub ChangePanelStyle()
            SuspendLayout()
            Select Case _style
                ' The activated styles enable the panel and give it a blue 2-pixel border with a
                ' diagonal gradient from white to a red tone, offset by 20.
                Case PanelStyle.Activated, PanelStyle.UpdatedActivated
                    Enabled = True
                    Me.Cursor = Cursors.Default
                    Me.BorderStyle = BorderStyle.FixedSingle
                    Me.BorderColor = Drawing.Color.FromArgb(0, 180, 239)
                    Me.BorderWidth = 2
                    Me.Curvature = 15
                    Me.BackColor = Drawing.Color.White
                    Me.BackColor2 = Drawing.Color.FromArgb(201, 53, 109)
                    Me.GradientMode = LinearGradientMode.ForwardDiagonal
                    Me.GradientOffset = 20
                    Me.panelExTherapyName.BorderStyle = BorderStyle.FixedSingle
                    Me.panelExTherapyName.BackColor = Drawing.Color.White
                    Me.panelExTherapyName.BackColor2 = Drawing.Color.White
                    Me.panelExTherapyName.GradientMode = LinearGradientMode.Horizontal
                    Me.panelExTherapyName.Curvature = 8
                    Me.panelExTherapyName.Cursor = Cursors.Hand
                    If _style = PanelStyle.UpdatedActivated Then
                        Me.lblTherapyName.ForeColor = Drawing.Color.Black
                        Me.panelExTherapyName.BorderColor = Drawing.Color.Black
                    Else
                        Me.lblTherapyName.ForeColor = Drawing.Color.Gray
                        Me.panelExTherapyName.BorderColor = Drawing.Color.Gray
                    End If
                    Me.linkDelete.Visible = True
                    Me.linkReset.Visible = True
                ' The deactivated styles keep the panel enabled and the links visible, but drop
                ' the gradient for a plain white panel with a gray border.
                Case PanelStyle.Deactivated, PanelStyle.UpdatedDeactivated
                    Enabled = True
                    Me.Cursor = Cursors.Default
                    Me.BorderStyle = BorderStyle.FixedSingle
                    Me.BorderColor = Drawing.Color.Gray
                    Me.BorderWidth = 2
                    Me.Curvature = 15
                    Me.BackColor = Drawing.Color.White
                    Me.BackColor2 = Drawing.Color.White
                    Me.GradientMode = LinearGradientMode.Horizontal
                    Me.GradientOffset = 0
                    Me.panelExTherapyName.BorderStyle = BorderStyle.FixedSingle
                    Me.panelExTherapyName.BackColor = Drawing.Color.White
                    Me.panelExTherapyName.BackColor2 = Drawing.Color.White
                    Me.panelExTherapyName.Curvature = 8
                    Me.panelExTherapyName.Cursor = Cursors.Hand
                    If _style = PanelStyle.UpdatedDeactivated Then
                        Me.lblTherapyName.ForeColor = Drawing.Color.Black
                        Me.panelExTherapyName.BorderColor = Drawing.Color.Black
                    Else
                        Me.lblTherapyName.ForeColor = Drawing.Color.Gray
                        Me.panelExTherapyName.BorderColor = Drawing.Color.Gray
                    End If
                    Me.linkDelete.Visible = True
                    Me.linkReset.Visible = True
                ' Locked disables the whole panel, shows the No cursor, thins the border to 1
                ' pixel and hides the reset and delete links.
                Case PanelStyle.Locked
                    Me.Cursor = Cursors.No
                    Enabled = False
                    Me.BorderStyle = BorderStyle.FixedSingle
                    Me.BorderColor = Drawing.Color.Gray
                    Me.BorderWidth = 1
                    Me.Curvature = 15
                    Me.BackColor = Drawing.Color.White
                    Me.BackColor2 = Drawing.Color.LightGray
                    Me.GradientMode = LinearGradientMode.ForwardDiagonal
                    Me.GradientOffset = 20
                    Me.panelExTherapyName.BorderStyle = BorderStyle.FixedSingle
                    Me.panelExTherapyName.BorderColor = Drawing.Color.Gray
                    Me.panelExTherapyName.BackColor = Drawing.Color.WhiteSmoke
                    Me.panelExTherapyName.BackColor2 = Drawing.Color.WhiteSmoke
                    Me.panelExTherapyName.Curvature = 8
                    Me.lblTherapyName.ForeColor = Drawing.Color.Gray
                    Me.linkDelete.Visible = False
                    Me.linkReset.Visible = False
            End Select
            ResumeLayout()
        End Sub

#End Region

    End Class

    Partial Private Class PanelImageQBox
        Inherits Panel

        ''' <summary>
        ''' Builds the box picture and then one numbered LinkLabel and one RadioButton per program.
        ''' The lnkProgram and optProgram arrays must already hold at least _ProgramCount slots, or
        ''' indexing them throws. Both controls in row i are named i + 1, the program's number
        ''' counting from 1.
        ''' </summary>
        Private Sub CreateBoxUI(ByVal QBoxType As BoxPrograms.SupportedBoxTypes)
            Dim TextColor As Drawing.Color
            With Me

                imageQBox = New PictureBox
                Me.Controls.Add(imageQBox)
                ' The enduser box uses the qboxhappy_lock picture with blue numbers. Every other
                ' type, unknown included, uses qbox3 with navy numbers.
                If QBoxType = BoxPrograms.SupportedBoxTypes.enduser Then
                    imageQBox.Image = My.Resources.qboxhappy_lock

                    TextColor = Drawing.Color.FromArgb(0, 180, 239)
                Else
                    imageQBox.Image = My.Resources.qbox3
                    TextColor = Drawing.Color.Navy
                End If
                imageQBox.SizeMode = PictureBoxSizeMode.AutoSize
                imageQBox.Dock = DockStyle.Left
                ' The panel takes its size from the auto-sized picture, made 3 pixels narrower
                ' than the image.
                .Width = imageQBox.Width - 3
                .Height = imageQBox.Height

                For i As Integer = 0 To _ProgramCount - 1
                    lnkProgram(i) = New LinkLabel
                    optProgram(i) = New RadioButton
                    Me.Controls.Add(lnkProgram(i))
                    With lnkProgram(i)

                        .AutoSize = True
                        .Text = (i + 1).ToString
                        .Font = New Font("Tahoma", 14.25!, FontStyle.Bold, GraphicsUnit.Point)
                        .BackColor = Drawing.Color.White
                        .ForeColor = TextColor
                        .LinkColor = TextColor
                        .DisabledLinkColor = Drawing.Color.Gray
                        .ActiveLinkColor = Drawing.Color.FromArgb(0, 180, 239)
                        .LinkBehavior = LinkBehavior.HoverUnderline
                        ' Rows are 32 pixels apart. For i = 2, link "3" sits at (59, 90) and its
                        ' radio button at (84, 97), 7 pixels lower.
                        .Location = New Point(59, (i * 32) + 26)
                        .Name = (i + 1).ToString()
                    End With
                    Me.Controls.Add(optProgram(i))
                    With optProgram(i)
                        .AutoSize = True
                        .Text = ""
                        .BackColor = Drawing.Color.White
                        .Location = New Point(84, (i * 32) + 33)
                        .Checked = False
                        .Name = (i + 1).ToString()
                        .Cursor = Cursors.Hand

                    End With

                    ' Clicking a number checks its radio button, and checking a radio button
                    ' updates SelectedProgramNumber, so both paths end in the same setter.
                    AddHandler lnkProgram(i).LinkClicked, AddressOf lnkProgram_LinkClicked
                    AddHandler optProgram(i).CheckedChanged, AddressOf optProgram_CheckedChanged

                Next
                ' The picture was added before the links and radio buttons. Sending it to the back
                ' draws it behind the controls placed over it.
                imageQBox.SendToBack()

            End With

        End Sub

#Region "state and events"

        Public Delegate Sub ProgramSelectionChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
        Public Property SelectedProgramNumber() As Integer
            Get
                ' _selectedProgramIndex starts at -1, so this reports 0 before anything is
                ' selected.
                Return _selectedProgramIndex + 1
            End Get
            Set(ByVal value As Integer)
                ' Converts the number, which counts from 1, into an array index. Out-of-range and
                ' disabled numbers are ignored and raise no event. The index is stored before
                ' Checked is set, so the CheckedChanged handler sees this slot as already selected
                ' and does not call this setter again. As a result the event is raised only once.
                Dim i As Integer = value - 1
                If i >= LBound(optProgram) And i <= UBound(optProgram) Then
                    If optProgram(i).Enabled Then
                        _selectedProgramIndex = i
                        optProgram(i).Checked = True
                        RaiseEvent ProgramSelectionChanged(Me, New EventArgs)

                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' A number outside the array reads as disabled, and setting it does nothing. Setting a
        ''' valid number enables or disables its radio button and number link together.
        ''' </summary>
        Public Property ProgramEnabled(ByVal number As Integer) As Boolean
            Get
                Dim i As Integer = number - 1
                If i >= 0 And i <= UBound(optProgram) Then
                    If optProgram(i).Enabled Then
                        Return True
                    End If
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim i As Integer = number - 1
                If i >= 0 And i <= UBound(optProgram) Then
                    optProgram(i).Enabled = value
                    lnkProgram(i).Enabled = value
                End If

            End Set
        End Property

#Region "private functions"
        ''' <summary>
        ''' Finds the clicked link by reference and checks the radio button in the same slot. If
        ''' that button is already checked, Checked does not change, so neither CheckedChanged nor a
        ''' selection event follows.
        ''' </summary>
        Private Sub lnkProgram_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
            Dim clickedLink As LinkLabel = sender
            Dim i As Integer = -1

            For j As Integer = LBound(lnkProgram) To UBound(lnkProgram)
                If lnkProgram(j) Is clickedLink Then
                    i = j
                    Exit For
                End If
            Next
            If i >= 0 Then
                optProgram(i).Checked = True

            End If
        End Sub
        ''' <summary>
        ''' Acts only when a button becomes checked. Checking one radio button unchecks the
        ''' previously checked one, and that uncheck also arrives here and must be ignored.
        ''' </summary>
        Private Sub optProgram_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Dim changedOption As RadioButton = sender
            Dim i As Integer = -1

            If changedOption.Checked Then
                For j As Integer = LBound(optProgram) To UBound(optProgram)
                    If optProgram(j) Is changedOption Then
                        i = j
                        Exit For
                    End If
                Next
                ' Comparing with _selectedProgramIndex skips the setter when it was the setter
                ' that checked this button, which avoids raising ProgramSelectionChanged a second
                ' time.
                If i >= 0 AndAlso i <> _selectedProgramIndex Then
                    SelectedProgramNumber = i + 1
                End If
            End If
        End Sub
#End Region

#End Region

    End Class
#End Region

End Class
