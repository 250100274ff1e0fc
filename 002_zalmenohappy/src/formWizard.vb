''' <summary>
''' Base of the wizard pages: the title on top, panelMain with the page and panelRight beside it,
''' Back and Next below, with a web link when URL is set.
''' </summary>
Public Class formWizard

    ''' <summary>
    ''' How panelMain and panelRight share the form: panelRight is shown beside panelMain for
    ''' singlepagecontent and DeviceLeft; the other modes give panelMain the whole width.
    ''' </summary>
    Public Enum LayoutModes
        nocontent
        singlepagecontent
        DeviceLeft
        DeviceRight
        IconText
    End Enum

    Private _layoutMode As LayoutModes = LayoutModes.singlepagecontent
    Private _url As String = ""
    Private _showBack As Boolean
    Private _showNext As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property Title() As String
        Get
            Return lblTitle.Text
        End Get
        Set(ByVal value As String)
            lblTitle.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Both buttons stay hidden until a page shows them.
    ''' </summary>
    Public Property ShowBackButton() As Boolean
        Get
            Return _showBack
        End Get
        Set(ByVal value As Boolean)
            _showBack = value
            btnBack.Visible = value
        End Set
    End Property

    Public Property ShowNextButton() As Boolean
        Get
            Return _showNext
        End Get
        Set(ByVal value As Boolean)
            _showNext = value
            btnNext.Visible = value
        End Set
    End Property

    Public Property LayoutMode() As LayoutModes
        Get
            Return _layoutMode
        End Get
        Set(ByVal value As LayoutModes)
            _layoutMode = value
            LayoutContent()
        End Set
    End Property

    ''' <summary>
    ''' The address the link below the page opens; the link is shown only while one is set.
    ''' </summary>
    Public Property URL() As String
        Get
            Return _url
        End Get
        Set(ByVal value As String)
            _url = If(value, "")
            linkURL.Visible = _url.Length > 0
        End Set
    End Property

    Public Property URLtext() As String
        Get
            Return linkURL.Text
        End Get
        Set(ByVal value As String)
            linkURL.Text = value
        End Set
    End Property

    Protected Sub LayoutContent()
        ' The resize that Form's constructor raises comes before InitializeComponent.
        If panelRight Is Nothing Then Return
        panelRight.Visible = (_layoutMode = LayoutModes.singlepagecontent Or _layoutMode = LayoutModes.DeviceLeft)
        panelMain.PerformLayout()
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        LayoutContent()
    End Sub

    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ' Yes tells Main.start to go on.
        Me.DialogResult = Windows.Forms.DialogResult.Yes
    End Sub

    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.Click
        Me.DialogResult = Windows.Forms.DialogResult.No
    End Sub

    Private Sub linkURL_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkURL.LinkClicked
        Process.Start(_url)
    End Sub
End Class
