' Stand-in for the 3D pie chart control library: one slice per value, with its colour, text and tooltip.
Namespace System.Drawing.PieChart

    ''' <summary>
    ''' How the slice edges are drawn: CustomBlackLineWidth1 draws them in black.
    ''' </summary>
    Public Enum EdgeColorType
        CustomBlackLineWidth1
    End Enum

    Public Class PieChartControl
        Inherits Control

        Private _values As Decimal()
        Private _colors As Color()
        Private _texts As String()
        Private _toolTips As String()
        Private _displacements As Single()
        Private _sliceRelativeHeight As Single
        Private _initialAngle As Single
        Private _edgeLineWidth As Single = 1
        Private _edgeColorType As EdgeColorType
        Private _topMargin, _bottomMargin, _leftMargin, _rightMargin As Single
        Private tip As New ToolTip
        Private tipIndex As Integer = -1

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.SupportsTransparentBackColor, True)
        End Sub

        Public Property Values() As Decimal()
            Get
                Return _values
            End Get
            Set(ByVal value As Decimal())
                _values = value
                Invalidate()
            End Set
        End Property
        Public Property Colors() As Color()
            Get
                Return _colors
            End Get
            Set(ByVal value As Color())
                _colors = value
                Invalidate()
            End Set
        End Property
        Public Property Texts() As String()
            Get
                Return _texts
            End Get
            Set(ByVal value As String())
                _texts = value
                Invalidate()
            End Set
        End Property
        Public Property ToolTips() As String()
            Get
                Return _toolTips
            End Get
            Set(ByVal value As String())
                _toolTips = value
                tipIndex = -1
            End Set
        End Property
        ''' <summary>
        ''' How far each slice is moved out from the centre, as a part of the radius.
        ''' </summary>
        Public Property SliceRelativeDisplacements() As Single()
            Get
                Return _displacements
            End Get
            Set(ByVal value As Single())
                _displacements = value
                Invalidate()
            End Set
        End Property
        ''' <summary>
        ''' The thickness of the pie as a part of its width.
        ''' </summary>
        Public Property SliceRelativeHeight() As Single
            Get
                Return _sliceRelativeHeight
            End Get
            Set(ByVal value As Single)
                _sliceRelativeHeight = value
                Invalidate()
            End Set
        End Property
        ''' <summary>
        ''' The angle in degrees, clockwise from the x-axis, where the first slice starts.
        ''' </summary>
        Public Property InitialAngle() As Single
            Get
                Return _initialAngle
            End Get
            Set(ByVal value As Single)
                _initialAngle = value
                Invalidate()
            End Set
        End Property
        Public Property EdgeLineWidth() As Single
            Get
                Return _edgeLineWidth
            End Get
            Set(ByVal value As Single)
                _edgeLineWidth = value
                Invalidate()
            End Set
        End Property
        Public Property EdgeColorType() As EdgeColorType
            Get
                Return _edgeColorType
            End Get
            Set(ByVal value As EdgeColorType)
                _edgeColorType = value
                Invalidate()
            End Set
        End Property
        Public Property TopMargin() As Single
            Get
                Return _topMargin
            End Get
            Set(ByVal value As Single)
                _topMargin = value
                Invalidate()
            End Set
        End Property
        Public Property BottomMargin() As Single
            Get
                Return _bottomMargin
            End Get
            Set(ByVal value As Single)
                _bottomMargin = value
                Invalidate()
            End Set
        End Property
        Public Property LeftMargin() As Single
            Get
                Return _leftMargin
            End Get
            Set(ByVal value As Single)
                _leftMargin = value
                Invalidate()
            End Set
        End Property
        Public Property RightMargin() As Single
            Get
                Return _rightMargin
            End Get
            Set(ByVal value As Single)
                _rightMargin = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' The top ellipse of the pie (half as high as wide) and each slice's start, sweep and
        ''' offset; Nothing when there is nothing to draw.
        ''' </summary>
        Private Function Slices(ByRef top As RectangleF, ByRef thick As Single) As Single(,)
            If _values Is Nothing Then Return Nothing
            Dim total As Decimal = 0
            Dim maxDisp As Single = 0
            For i As Integer = 0 To _values.Length - 1
                If _values(i) > 0 Then total += _values(i)
                maxDisp = Math.Max(maxDisp, Displacement(i))
            Next
            If total <= 0 Then Return Nothing
            Dim w As Single = ClientSize.Width - _leftMargin - _rightMargin
            Dim h As Single = ClientSize.Height - _topMargin - _bottomMargin
            Dim grow As Single = 1 + 2 * maxDisp
            Dim d As Single = Math.Min(w / grow, h / (0.5F * grow + _sliceRelativeHeight))
            If d <= 0 Then Return Nothing
            thick = d * _sliceRelativeHeight
            top = New RectangleF(_leftMargin + (w - d) / 2, _topMargin + (h - d / 2 - thick) / 2, d, d / 2)

            Dim s(_values.Length - 1, 3) As Single
            Dim angle As Single = _initialAngle
            For i As Integer = 0 To _values.Length - 1
                Dim sweep As Single = If(_values(i) > 0, CSng(360 * _values(i) / total), 0)
                Dim mid As Double = (angle + sweep / 2) * Math.PI / 180
                s(i, 0) = angle
                s(i, 1) = sweep
                s(i, 2) = CSng(Math.Cos(mid) * Displacement(i) * d / 2)
                s(i, 3) = CSng(Math.Sin(mid) * Displacement(i) * d / 4)
                angle += sweep
            Next
            Return s
        End Function

        Private Function Displacement(ByVal i As Integer) As Single
            If _displacements Is Nothing OrElse i >= _displacements.Length Then Return 0
            Return _displacements(i)
        End Function

        ''' <summary>
        ''' The slice's colour as it shows over the control's background, so that stacked layers of
        ''' a translucent colour do not darken.
        ''' </summary>
        Private Function SliceColor(ByVal i As Integer) As Color
            If _colors Is Nothing OrElse _colors.Length = 0 Then Return ForeColor
            Dim c As Color = _colors(i Mod _colors.Length)
            Dim b As Color = BackColor
            Return Color.FromArgb((CInt(c.R) * c.A + CInt(b.R) * (255 - c.A)) \ 255, (CInt(c.G) * c.A + CInt(b.G) * (255 - c.A)) \ 255, (CInt(c.B) * c.A + CInt(b.B) * (255 - c.A)) \ 255)
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim top As RectangleF
            Dim thick As Single
            Dim s As Single(,) = Slices(top, thick)
            If s Is Nothing Then Return
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

            ' The side: the slices stacked downwards in a darker shade, the lowest first.
            For t As Integer = CInt(thick) To 1 Step -1
                For i As Integer = 0 To s.GetUpperBound(0)
                    If s(i, 1) <= 0 Then Continue For
                    Dim c As Color = SliceColor(i)
                    Using b As New SolidBrush(Color.FromArgb(c.R * 2 \ 3, c.G * 2 \ 3, c.B * 2 \ 3))
                        g.FillPie(b, top.X + s(i, 2), top.Y + s(i, 3) + t, top.Width, top.Height, s(i, 0), s(i, 1))
                    End Using
                Next
            Next

            ' The edge pen is always black in this stub, so setting EdgeColorType only stores the
            ' value and repaints without changing the drawing, unlike the library, where
            ' EdgeColorType selects the colour of the slice edges.
            Using pen As New Pen(Color.Black, _edgeLineWidth), textBrush As New SolidBrush(ForeColor), sf As New StringFormat
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center
                For i As Integer = 0 To s.GetUpperBound(0)
                    If s(i, 1) <= 0 Then Continue For
                    Using b As New SolidBrush(SliceColor(i))
                        g.FillPie(b, top.X + s(i, 2), top.Y + s(i, 3), top.Width, top.Height, s(i, 0), s(i, 1))
                    End Using
                    g.DrawPie(pen, top.X + s(i, 2), top.Y + s(i, 3), top.Width, top.Height, s(i, 0), s(i, 1))
                Next
                ' Texts go on top of all slices, at 60% of the radius along each slice's middle.
                For i As Integer = 0 To s.GetUpperBound(0)
                    If s(i, 1) <= 0 OrElse _texts Is Nothing OrElse i >= _texts.Length OrElse String.IsNullOrEmpty(_texts(i)) Then Continue For
                    Dim mid As Double = (s(i, 0) + s(i, 1) / 2) * Math.PI / 180
                    Dim x As Single = top.X + top.Width / 2 + s(i, 2) + CSng(Math.Cos(mid) * top.Width * 0.3)
                    Dim y As Single = top.Y + top.Height / 2 + s(i, 3) + CSng(Math.Sin(mid) * top.Height * 0.3)
                    g.DrawString(_texts(i), Font, textBrush, x, y, sf)
                Next
            End Using
        End Sub

        ''' <summary>
        ''' The slice whose top lies under the point, or -1.
        ''' </summary>
        Private Function SliceAt(ByVal p As Point) As Integer
            Dim top As RectangleF
            Dim thick As Single
            Dim s As Single(,) = Slices(top, thick)
            If s Is Nothing Then Return -1
            For i As Integer = 0 To s.GetUpperBound(0)
                If s(i, 1) <= 0 Then Continue For
                Dim dx As Double = p.X - (top.X + top.Width / 2 + s(i, 2))
                Dim dy As Double = p.Y - (top.Y + top.Height / 2 + s(i, 3))
                If (dx / (top.Width / 2)) ^ 2 + (dy / (top.Height / 2)) ^ 2 > 1 Then Continue For
                Dim a As Double = Math.Atan2(dy, dx) * 180 / Math.PI - s(i, 0)
                a = ((a Mod 360) + 360) Mod 360
                If a < s(i, 1) Then Return i
            Next
            Return -1
        End Function

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim i As Integer = SliceAt(e.Location)
            If i = tipIndex Then Return
            tipIndex = i
            If i >= 0 AndAlso _toolTips IsNot Nothing AndAlso i < _toolTips.Length Then
                tip.SetToolTip(Me, _toolTips(i))
            Else
                tip.SetToolTip(Me, "")
            End If
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            MyBase.OnMouseLeave(e)
            tipIndex = -1
            tip.SetToolTip(Me, "")
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then tip.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
