' Builds and wires one program row inside the form as a nested panel class. CreateProgramUI
' creates the controls: a right-hand column holding the reset and delete links, a right-docked
' panel holding the program-name link, and a filling therapy-name area that accepts drops. The
' click and drop handlers turn control events into the panel's own events, always passing the
' panel itself as sender. Subscribers can then tell rows apart no matter which child control was
' clicked. CreateProgramUI must run before any of these handlers can fire, since it is what
' attaches them.
Partial Public Class formContentHappy
    Inherits System.Windows.Forms.Form


    Partial Private Class PanelProgram
        Inherits PanelEx

#Region "Events"

        ''' <summary>
        ''' Signature for the drop event; item is the ListViewItem taken from the drag data, and
        ''' sender is always the panel, not the control that received the drop.
        ''' </summary>
        Public Delegate Sub PanelProgram_ItemDropEventHandler(ByVal sender As Object, ByVal item As ListViewItem)

        ''' <summary>
        ''' Signature for the program click; e is plain EventArgs from a label or panel click, or
        ''' LinkLabelLinkClickedEventArgs from the link.
        ''' </summary>
        Public Delegate Sub linkProgramClickedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

#End Region

        ''' <summary>
        ''' Backed by Byte, so each value fits in one byte and only 0 to 4 are named.
        ''' </summary>
        Public Enum PanelStyle As Byte
            Locked = 0
            Activated = 1
            Deactivated = 2
            UpdatedActivated = 3
            UpdatedDeactivated = 4
        End Enum

        ''' <summary>
        ''' Creates the UI elements
        ''' </summary>
        Protected Sub CreateProgramUI()
            ' YOffset starts at 0 and is shared by both centering steps, so if the label's Diff is
            ' not positive, its top padding reuses the link's offset.
            Dim YOffset As Int32
            Dim Diff As Single

            Me.panelName = New System.Windows.Forms.Panel()
            Me.linkProgramName = New System.Windows.Forms.LinkLabel()

            Me.panelTherapyName = New System.Windows.Forms.Panel()
            Me.panelExTherapyName = New PanelEx()
            Me.lblTherapyName = New System.Windows.Forms.Label()

            Me.panelLinks = New System.Windows.Forms.Panel()
            Me.linkReset = New System.Windows.Forms.LinkLabel()
            Me.linkDelete = New System.Windows.Forms.LinkLabel()

            Me.ToolTips = New System.Windows.Forms.ToolTip()


            ' Add order matters for docking: the Fill panel goes in at index 0 so it is laid out
            ' last and takes only the width the right-docked panelLinks leaves.
            Me.Controls.Add(Me.panelTherapyName)

            ' Same rule inside panelTherapyName: the Fill child is added before the right-docked
            ' panelName so the name keeps its 95 px.
            Me.panelTherapyName.Controls.Add(Me.panelExTherapyName)
            Me.panelTherapyName.Controls.Add(Me.panelName)
            Me.panelExTherapyName.Controls.Add(Me.lblTherapyName)
            Me.panelName.Controls.Add(Me.linkProgramName)

            Me.Controls.Add(Me.panelLinks)

            Me.panelLinks.Controls.Add(Me.linkReset)
            Me.panelLinks.Controls.Add(Me.linkDelete)

            'panelNameControl
            Me.Size = New System.Drawing.Size(500, 40)
            ' A 40 px height minus 4 px top and bottom padding leaves 32 px, which matches the 32
            ' px heights given to panelLinks and panelName.
            Me.Padding = New System.Windows.Forms.Padding(6, 4, 6, 4)

            ' panelLinks-Control
            Me.panelLinks.Dock = System.Windows.Forms.DockStyle.Right
            ' A fixed 62 px column on the right edge holds both small links stacked vertically.
            Me.panelLinks.Size = New System.Drawing.Size(62, 32)

            ' Link reset 
            Me.linkReset.AutoSize = True
            ' Reset docks to the top and delete (below) to the bottom, splitting the 32 px column
            ' between them.
            Me.linkReset.Dock = System.Windows.Forms.DockStyle.Top
            Me.linkReset.TextAlign = System.Drawing.ContentAlignment.TopLeft
            Me.linkReset.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
            Me.linkReset.Text = "rücksetzen"
            Me.linkReset.DisabledLinkColor = System.Drawing.Color.Gray
            Me.linkReset.ForeColor = System.Drawing.Color.FromArgb(201, 53, 109)
            ' LinkColor copies the ForeColor just set, so the link shows the same magenta until
            ' hovered or pressed.
            Me.linkReset.LinkColor = linkReset.ForeColor
            Me.linkReset.ActiveLinkColor = System.Drawing.Color.Black
            Me.linkReset.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
            ' Clicking reset only re-raises linkResetClicked; the row itself changes nothing.
            AddHandler Me.linkReset.LinkClicked, AddressOf linkReset_LinkClicked
            Me.ToolTips.SetToolTip(Me.linkReset, My.Resources.Resources.program_linkReset_Tooltip)

            ' Link delete
            Me.linkDelete.AutoSize = True
            Me.linkDelete.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.linkDelete.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            Me.linkDelete.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
            Me.linkDelete.Text = "löschen"
            Me.linkDelete.DisabledLinkColor = System.Drawing.Color.Gray
            Me.linkDelete.ForeColor = System.Drawing.Color.FromArgb(201, 53, 109)
            Me.linkDelete.LinkColor = linkDelete.ForeColor
            Me.linkDelete.ActiveLinkColor = System.Drawing.Color.Black
            Me.linkDelete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
            AddHandler Me.linkDelete.LinkClicked, AddressOf linkDelete_LinkClicked
            Me.ToolTips.SetToolTip(Me.linkDelete, My.Resources.Resources.program_linkDelete_ToolTip)


            'panelTherapyName
            Me.panelTherapyName.Dock = System.Windows.Forms.DockStyle.Fill
            ' The 3 px padding keeps the therapy name and program link off the row's edges.
            Me.panelTherapyName.Padding = New System.Windows.Forms.Padding(3)

            ' Panel Name
            Me.panelName.Dock = System.Windows.Forms.DockStyle.Right
            ' Right-docked, so the program name sits just left of the links column.
            Me.panelName.Size = New System.Drawing.Size(95, 32)


            ' -- Program Link 
            Me.linkProgramName.AutoSize = True
            Me.linkProgramName.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
            Me.linkProgramName.Text = My.Resources.Resources.ProgramText
            Me.linkProgramName.DisabledLinkColor = System.Drawing.Color.Gray
            Me.linkProgramName.ForeColor = System.Drawing.Color.FromArgb(0, 180, 239)
            Me.linkProgramName.LinkColor = linkProgramName.ForeColor
            Me.linkProgramName.ActiveLinkColor = System.Drawing.Color.Black
            Me.linkProgramName.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
            ' Dock and add to panel
            Me.linkProgramName.Dock = System.Windows.Forms.DockStyle.Fill
            ' The program link click becomes linkProgramClicked, the same event raised when the
            ' therapy name area is clicked.
            AddHandler Me.linkProgramName.LinkClicked, AddressOf linkProgramName_LinkClicked


            Me.panelExTherapyName.Dock = System.Windows.Forms.DockStyle.Fill
            ' The panel and the label that fills it both allow drops and use the same logic, so a
            ' drop works whether the pointer is over the label or the uncovered padding.
            Me.panelExTherapyName.AllowDrop = True
            ' Handle label clicked like link was clicked
            AddHandler Me.panelExTherapyName.Click, AddressOf linkProgramName_LabelClicked

            ' Dropping is a two-step protocol: DragOver sets e.Effect, and DragDrop acts only if
            ' that effect ended up Copy.
            AddHandler Me.panelExTherapyName.DragDrop, AddressOf panelExTherapyName_DragDrop
            AddHandler Me.panelExTherapyName.DragOver, AddressOf panelExTherapyName_DragOver


            ' With AutoSize off, the label's size comes from Fill docking rather than from its
            ' text.
            Me.lblTherapyName.AutoSize = False
            Me.lblTherapyName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.lblTherapyName.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
            Me.lblTherapyName.Dock = System.Windows.Forms.DockStyle.Fill
            Me.lblTherapyName.AllowDrop = True
            AddHandler Me.lblTherapyName.DragOver, AddressOf lblTherapyName_DragOver
            AddHandler Me.lblTherapyName.DragDrop, AddressOf lblTherapyName_DragDrop
            ' Handle label clicked like link was clicked 
            AddHandler Me.lblTherapyName.Click, AddressOf linkProgramName_LabelClicked

            ' center controls vertically
            Diff = linkProgramName.Parent.Size.Height - linkProgramName.Size.Height
            ' Only a positive difference is halved; for example, a parent 32 high and a child 18
            ' high give Diff 14 and a top padding of 7. CInt rounds, so 7.5 becomes 8.
            If Diff > 0 Then
                Diff /= 2
                YOffset = CInt(Diff)
            End If
            ' The offset goes into the parent's top padding, which pushes the docked child down to
            ' look vertically centered.
            linkProgramName.Parent.Padding = New Padding(2, YOffset, 0, 0)

            Diff = lblTherapyName.Parent.Size.Height - lblTherapyName.Size.Height
            If Diff > 0 Then
                Diff /= 2
                YOffset = CInt(Diff)
            End If
            ' lblTherapyName.Parent is panelExTherapyName, so this pads the drop panel, not
            ' panelTherapyName.
            lblTherapyName.Parent.Padding = New Padding(2, YOffset, 0, 0)

        End Sub

        ''' <summary>
        ''' Shows a Copy cursor only when the drag carries a ListViewItem and the source allows
        ''' Copy; any other case shows None.
        ''' </summary>
        Private Sub panelExTherapyName_DragOver(ByVal sender As Object, _
                                           ByVal e As System.Windows.Forms.DragEventArgs)
            If Not (e.Data.GetDataPresent(GetType(ListViewItem))) Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If

            ' AllowedEffect is a bit mask, so the Copy bit is tested on its own; a source offering
            ' Copy or Move still qualifies.
            If (e.AllowedEffect And DragDropEffects.Copy) = DragDropEffects.Copy Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If
        End Sub

        ''' <summary>
        ''' Checks the payload type again and raises the drop event only for a Copy drop, passing Me
        ''' so listeners get the row, not the child control.
        ''' </summary>
        Private Sub panelExTherapyName_DragDrop(ByVal sender As Object, _
                                          ByVal e As System.Windows.Forms.DragEventArgs)
            Dim item As ListViewItem


            If (e.Data.GetDataPresent(GetType(ListViewItem))) Then
                item = DirectCast(e.Data.GetData(GetType(ListViewItem)), ListViewItem)

                If e.Effect = DragDropEffects.Copy Then
                    RaiseEvent PanelProgram_ItemDrop(Me, item)
                End If

            End If

        End Sub


        ''' <summary>
        ''' Same rule as the panel's DragOver, needed because the Fill-docked label covers the panel
        ''' and receives most drag events.
        ''' </summary>
        Private Sub lblTherapyName_DragOver(ByVal sender As Object, _
                                            ByVal e As System.Windows.Forms.DragEventArgs)
            If Not (e.Data.GetDataPresent(GetType(ListViewItem))) Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If

            If (e.AllowedEffect And DragDropEffects.Copy) = DragDropEffects.Copy Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If
        End Sub


        ''' <summary>
        ''' Same as the panel's DragDrop, so a drop on the label text also raises
        ''' PanelProgram_ItemDrop with the row as sender.
        ''' </summary>
        Private Sub lblTherapyName_DragDrop(ByVal sender As Object, _
                                       ByVal e As System.Windows.Forms.DragEventArgs)
            Dim item As ListViewItem


            If (e.Data.GetDataPresent(GetType(ListViewItem))) Then
                item = DirectCast(e.Data.GetData(GetType(ListViewItem)), ListViewItem)

                If e.Effect = DragDropEffects.Copy Then
                    RaiseEvent PanelProgram_ItemDrop(Me, item)
                End If

            End If

        End Sub


#Region "Events realisation"
        ''' <summary>
        ''' invoke the panel clicked event if the panel text was clicked
        ''' </summary>
        ''' <param name="sender">the object which call this event</param>
        ''' <param name="e">eventargs</param>
        Protected Overridable Sub linkProgramName_LabelClicked(ByVal sender As Object, ByVal e As EventArgs)
            ' Shared by the label and the drop panel, so both clicks raise the same event; sender
            ' is replaced with Me.
            RaiseEvent linkProgramClicked(Me, e)
        End Sub
        ''' <summary>
        ''' invoke the panel clicked event if the panel name was clicked
        ''' </summary>
        ''' <param name="sender">the object which call this event</param>
        ''' <param name="e">eventargs</param>
        Protected Overridable Sub linkProgramName_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
            ' The LinkLabelLinkClickedEventArgs is passed on as plain EventArgs, matching the
            ' delegate's signature.
            RaiseEvent linkProgramClicked(Me, e)
        End Sub

        'linkReset
        ''' <summary>
        ''' invoke the panel clicked event if the link reset was clicked
        ''' </summary>
        ''' <param name="sender">the object which call this event</param>
        ''' <param name="e">eventargs</param>
        Protected Overridable Sub linkReset_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

            ' Sender is Me, so a handler shared across rows can tell which row's reset link was
            ' clicked.
            RaiseEvent linkResetClicked(Me, e)

        End Sub

        ' linkDelete
        ''' <summary>
        ''' invoke the panel clicked event if the link delete was clicked
        ''' </summary>
        ''' <param name="sender">the object which call this event</param>
        ''' <param name="e">eventargs</param>
        Protected Overridable Sub linkDelete_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)


            ' As with reset, only the event is raised; whatever deleting means is left to the
            ' subscriber.
            RaiseEvent linkDeleteClicked(Me, e)

        End Sub

#End Region
    End Class
End Class
