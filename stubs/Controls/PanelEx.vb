' Stand-in for the PanelEx control library: a panel painted with a gradient and a rounded border.
Namespace System.Windows.Forms

    ''' <summary>
    ''' Which corners are rounded by Curvature.
    ''' </summary>
    Public Enum CornerCurveMode
        All
        Both
        Round
        RightBottom_LeftBottom
    End Enum

    ''' <summary>
    ''' Direction of the gradient from BackColor to BackColor2.
    ''' </summary>
    Public Enum LinearGradientMode
        Horizontal
        Vertical
        ForwardDiagonal
        BackwardDiagonal
    End Enum

    Public Class PanelEx
        Inherits Panel

        Private _backColor2 As Color = Color.White
        Private _borderColor As Color = Color.Black
        Private _borderWidth As Integer = 1
        Private _curvature As Integer
        Private _curveMode As CornerCurveMode = CornerCurveMode.All
        Private _gradientMode As LinearGradientMode = LinearGradientMode.Vertical
        Private _gradientOffset As Integer
        Private _borderStyle As BorderStyle = BorderStyle.None

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        Public Property BackColor2() As Color
            Get
                Return _backColor2
            End Get
            Set(ByVal value As Color)
                _backColor2 = value
                Invalidate()
            End Set
        End Property

        Public Property BorderColor() As Color
            Get
                Return _borderColor
            End Get
            Set(ByVal value As Color)
                _borderColor = value
                Invalidate()
            End Set
        End Property

        Public Property BorderWidth() As Integer
            Get
                Return _borderWidth
            End Get
            Set(ByVal value As Integer)
                _borderWidth = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' The radius of the rounded corners in pixels; 0 gives square corners.
        ''' </summary>
        Public Property Curvature() As Integer
            Get
                Return _curvature
            End Get
            Set(ByVal value As Integer)
                _curvature = value
                Invalidate()
            End Set
        End Property

        Public Property CurveMode() As CornerCurveMode
            Get
                Return _curveMode
            End Get
            Set(ByVal value As CornerCurveMode)
                _curveMode = value
                Invalidate()
            End Set
        End Property

        Public Property GradientMode() As LinearGradientMode
            Get
                Return _gradientMode
            End Get
            Set(ByVal value As LinearGradientMode)
                _gradientMode = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Pixels from the start side that stay in BackColor before the gradient begins.
        ''' </summary>
        Public Property GradientOffset() As Integer
            Get
                Return _gradientOffset
            End Get
            Set(ByVal value As Integer)
                _gradientOffset = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Any style but None draws the rounded border in BorderColor; the square border of the
        ''' base panel is never drawn.
        ''' </summary>
        Public Shadows Property BorderStyle() As BorderStyle
            Get
                Return _borderStyle
            End Get
            Set(ByVal value As BorderStyle)
                _borderStyle = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            ' The corners outside the rounded shape show the first parent colour that is not
            ' transparent.
            Dim p As Control = Parent
            While p IsNot Nothing AndAlso p.BackColor.A < 255
                p = p.Parent
            End While
            g.Clear(If(p Is Nothing, SystemColors.Control, p.BackColor))

            Dim r As New Rectangle(0, 0, ClientSize.Width - 1, ClientSize.Height - 1)
            If r.Width <= 0 OrElse r.Height <= 0 Then Return
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Using path As Drawing2D.GraphicsPath = RoundedPath(r)
                Using b As New SolidBrush(BackColor)
                    g.FillPath(b, path)
                End Using
                Dim gr As Rectangle = r
                Select Case _gradientMode
                    Case LinearGradientMode.Vertical
                        gr.Y += _gradientOffset : gr.Height -= _gradientOffset
                    Case Else
                        gr.X += _gradientOffset : gr.Width -= _gradientOffset
                End Select
                If gr.Width > 0 AndAlso gr.Height > 0 Then
                    Using b As New Drawing2D.LinearGradientBrush(gr, BackColor, _backColor2, CType(_gradientMode, Drawing2D.LinearGradientMode))
                        g.SetClip(path)
                        g.SetClip(gr, Drawing2D.CombineMode.Intersect)
                        g.FillRectangle(b, gr)
                        g.ResetClip()
                    End Using
                End If
                If _borderStyle <> BorderStyle.None AndAlso _borderWidth > 0 Then
                    Using pen As New Pen(_borderColor, _borderWidth)
                        pen.Alignment = Drawing2D.PenAlignment.Inset
                        g.DrawPath(pen, path)
                    End Using
                End If
            End Using
        End Sub

        Private Function RoundedPath(ByVal r As Rectangle) As Drawing2D.GraphicsPath
            Dim path As New Drawing2D.GraphicsPath
            Dim d As Integer = Math.Min(2 * _curvature, Math.Min(r.Width, r.Height))
            Dim top As Boolean = _curveMode <> CornerCurveMode.RightBottom_LeftBottom
            If d <= 0 Then
                path.AddRectangle(r)
                Return path
            End If
            If top Then
                path.AddArc(r.X, r.Y, d, d, 180, 90)
                path.AddArc(r.Right - d, r.Y, d, d, 270, 90)
            Else
                path.AddLine(r.X, r.Y, r.Right, r.Y)
            End If
            path.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
            path.AddArc(r.X, r.Bottom - d, d, d, 90, 90)
            path.CloseFigure()
            Return path
        End Function
    End Class
End Namespace
