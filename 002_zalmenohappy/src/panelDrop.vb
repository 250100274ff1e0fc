''' <summary>
''' A collapsible panel: panelHeadContent is always shown, panelContent only while the panel is
''' open. The toggle beside the head opens and closes it; a locked panel does neither and keeps
''' its content from being edited.
''' </summary>
Public Class panelDrop
    Inherits Panel

    Public Event BeforeOpen As EventHandler
    Public Event Opened As EventHandler
    Public Event BeforeClose As EventHandler
    Public Event Closed As EventHandler

    Protected panelHead As Panel
    Protected panelHeadContent As Panel
    Protected panelContent As Panel
    Protected ToolTip As System.Windows.Forms.ToolTip
    Private btnToggle As Button
    Private _sizeClosed As New Size(200, 30)
    Private _sizeOpened As New Size(200, 120)
    Private _opened As Boolean
    Private _lock As Boolean
    Private _tipClosed As String = ""
    Private _tipOpened As String = ""

    Public Sub New()
        MyBase.New()
        panelHead = New Panel
        panelHeadContent = New Panel
        panelContent = New Panel
        btnToggle = New Button
        ToolTip = New System.Windows.Forms.ToolTip

        btnToggle.Dock = DockStyle.Left
        btnToggle.FlatStyle = FlatStyle.Flat
        btnToggle.FlatAppearance.BorderSize = 0
        btnToggle.Width = 20
        btnToggle.Text = "+"
        AddHandler btnToggle.Click, AddressOf btnToggle_Click
        panelHeadContent.Dock = DockStyle.Fill
        ' The control added last docks first, so the toggle keeps its strip at the left.
        panelHead.Controls.Add(panelHeadContent)
        panelHead.Controls.Add(btnToggle)
        panelHead.Dock = DockStyle.Top
        panelHead.Height = _sizeClosed.Height
        panelContent.Dock = DockStyle.Fill
        panelContent.Visible = False
        Controls.Add(panelContent)
        Controls.Add(panelHead)
        Size = _sizeClosed
    End Sub

    ''' <summary>
    ''' The size while closed; its height is also the height of the head.
    ''' </summary>
    Public Property SizeClosed() As Size
        Get
            Return _sizeClosed
        End Get
        Set(ByVal value As Size)
            _sizeClosed = value
            panelHead.Height = value.Height
            If Not _opened Then Size = value
        End Set
    End Property

    Public Property SizeOpened() As Size
        Get
            Return _sizeOpened
        End Get
        Set(ByVal value As Size)
            _sizeOpened = value
            If _opened Then Size = value
        End Set
    End Property

    Public Property Toggle_ToolTipWhenClosed() As String
        Get
            Return _tipClosed
        End Get
        Set(ByVal value As String)
            _tipClosed = value
            If Not _opened Then ToolTip.SetToolTip(btnToggle, value)
        End Set
    End Property

    Public Property Toggle_ToolTipWhenOpened() As String
        Get
            Return _tipOpened
        End Get
        Set(ByVal value As String)
            _tipOpened = value
            If _opened Then ToolTip.SetToolTip(btnToggle, value)
        End Set
    End Property

    Public Property Lock() As Boolean
        Get
            Return _lock
        End Get
        Set(ByVal value As Boolean)
            _lock = value
            If value And _opened Then Toggle()
            btnToggle.Enabled = Not value
            panelHeadContent.Enabled = Not value
            panelContent.Enabled = Not value
        End Set
    End Property

    Private Sub btnToggle_Click(ByVal sender As Object, ByVal e As EventArgs)
        If Not _lock Then Toggle()
    End Sub

    ''' <summary>
    ''' Opens a closed panel or closes an open one, between the matching Before and after events.
    ''' </summary>
    Protected Sub Toggle()
        If _opened Then
            RaiseEvent BeforeClose(Me, EventArgs.Empty)
            _opened = False
            panelContent.Visible = False
            Size = _sizeClosed
            btnToggle.Text = "+"
            ToolTip.SetToolTip(btnToggle, _tipClosed)
            RaiseEvent Closed(Me, EventArgs.Empty)
        Else
            RaiseEvent BeforeOpen(Me, EventArgs.Empty)
            _opened = True
            Size = _sizeOpened
            panelContent.Visible = True
            btnToggle.Text = "-"
            ToolTip.SetToolTip(btnToggle, _tipOpened)
            RaiseEvent Opened(Me, EventArgs.Empty)
        End If
    End Sub
End Class
