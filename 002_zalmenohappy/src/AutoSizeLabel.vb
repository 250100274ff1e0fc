''' <summary>
''' A label whose height follows its text wrapped within its width (the width it is docked to).
''' </summary>
Public Class AutoSizeLabel
    Inherits Label

    ''' <summary>
    ''' The height is fitted to the wrapped text; the base's one-line AutoSize stays off.
    ''' </summary>
    Public Overrides Property AutoSize() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        FitHeight(Me)
    End Sub
    Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
        MyBase.OnFontChanged(e)
        FitHeight(Me)
    End Sub
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        FitHeight(Me)
    End Sub

    ''' <summary>
    ''' Sets the height that shows all of the text wrapped at the label's width, except where
    ''' docking decides the height.
    ''' </summary>
    Friend Shared Sub FitHeight(ByVal l As Label)
        Dim w As Integer = l.ClientSize.Width - l.Padding.Horizontal
        If w <= 0 Or l.Dock = DockStyle.Fill Or l.Dock = DockStyle.Left Or l.Dock = DockStyle.Right Then Return
        Dim h As Integer = TextRenderer.MeasureText(l.Text, l.Font, New Size(w, Integer.MaxValue), TextFormatFlags.WordBreak).Height + l.Padding.Vertical
        If l.Height <> h Then l.Height = h
    End Sub
End Class

''' <summary>
''' A link label whose height follows its text wrapped within its width, as AutoSizeLabel.
''' </summary>
Public Class AutoSizeLinkLabel
    Inherits LinkLabel

    Public Overrides Property AutoSize() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        AutoSizeLabel.FitHeight(Me)
    End Sub
    Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
        MyBase.OnFontChanged(e)
        AutoSizeLabel.FitHeight(Me)
    End Sub
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        AutoSizeLabel.FitHeight(Me)
    End Sub
End Class
