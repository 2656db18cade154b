' Stands in for the OscilloChart ActiveX chart (AxOscilloChartProject.AxOscilloChartPro): draws the traces it is
' given between Ymin and Ymax, reports the sample under the mouse and raises ZoomIn for a right-dragged range.
Imports System.ComponentModel

Namespace OscilloChartProject

    Public Enum PlotStyleEnum
        pgElines
    End Enum

End Namespace

Namespace AxOscilloChartProject

    Public Class __OscilloChartPro_MouseMoveEvent
        Public button As Short
        Public shift As Short
        Public x As Single
        Public y As Single

        Public Sub New(ByVal button As Short, ByVal shift As Short, ByVal x As Single, ByVal y As Single)
            Me.button = button
            Me.shift = shift
            Me.x = x
            Me.y = y
        End Sub
    End Class

    Public Class __OscilloChartPro_MouseDownEvent
        Inherits __OscilloChartPro_MouseMoveEvent

        Public Sub New(ByVal button As Short, ByVal shift As Short, ByVal x As Single, ByVal y As Single)
            MyBase.New(button, shift, x, y)
        End Sub
    End Class

    Public Class __OscilloChartPro_ZoomInEvent
        Public ymin As Double
        Public ymax As Double
        Public point1 As Integer
        Public point2 As Integer

        Public Sub New(ByVal ymin As Double, ByVal ymax As Double, ByVal point1 As Integer, ByVal point2 As Integer)
            Me.ymin = ymin
            Me.ymax = ymax
            Me.point1 = point1
            Me.point2 = point2
        End Sub
    End Class

    Public Class AxOscilloChartPro
        Inherits Control
        Implements ISupportInitialize

        Public Event MouseMoveEvent(ByVal sender As Object, ByVal e As __OscilloChartPro_MouseMoveEvent)
        Public Event MouseDownEvent(ByVal sender As Object, ByVal e As __OscilloChartPro_MouseDownEvent)
        Public Event ZoomIn(ByVal sender As Object, ByVal e As __OscilloChartPro_ZoomInEvent)

        Public Ymax As Double = 100
        Public Ymin As Double = 0
        Public PlotColors As Object
        Public PlotStyle As OscilloChartProject.PlotStyleEnum
        Public OcxState As AxHost.State

        Private traces(,) As Double
        Private point As Integer = -1
        Private dragStart As Point
        Private dragEnd As Point
        Private dragging As Boolean

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        ''' <summary>
        ''' Empty in this stub, so OcxState is never applied. AxHost, the base of generated ActiveX
        ''' wrappers, uses EndInit to bring up the control with that saved state.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Property CtlBackColor() As Color
            Get
                Return BackColor
            End Get
            Set(ByVal c As Color)
                BackColor = c
            End Set
        End Property

        ' The samples to plot: value(trace, sample).
        Public Property value() As Object
            Get
                Return traces
            End Get
            Set(ByVal v As Object)
                traces = CType(v, Double(,))
                Invalidate()
            End Set
        End Property

        ' The sample under the mouse, or -1 when there is none.
        Public ReadOnly Property CurrentPoint() As Integer
            Get
                Return point
            End Get
        End Property

        Public Sub Clear()
            traces = Nothing
            Invalidate()
        End Sub

        Public Sub ZoomOut()
            dragging = False
            Invalidate()
        End Sub

        Private ReadOnly Property PlotArea() As Rectangle
            Get
                Return Rectangle.FromLTRB(33, 20, Math.Max(Width - 86, 34), Math.Max(Height - 18, 21))
            End Get
        End Property

        Private ReadOnly Property Samples() As Integer
            Get
                If traces Is Nothing Then Return 0
                Return traces.GetLength(1)
            End Get
        End Property

        Private Function SampleAt(ByVal x As Integer) As Integer
            Dim area As Rectangle = PlotArea
            If Samples = 0 OrElse x < area.Left OrElse x > area.Right Then Return -1
            If Samples = 1 Then Return 0
            Return CInt((x - area.Left) * (Samples - 1) / area.Width)
        End Function

        Private Function ValueAt(ByVal y As Integer) As Double
            Dim area As Rectangle = PlotArea
            Return Ymin + (area.Bottom - y) * (Ymax - Ymin) / area.Height
        End Function

        Private Shared Function Buttons(ByVal b As MouseButtons) As Short
            Return CShort(If((b And MouseButtons.Left) <> 0, 1, 0) Or If((b And MouseButtons.Right) <> 0, 2, 0) Or If((b And MouseButtons.Middle) <> 0, 4, 0))
        End Function

        Private Shared Function Shifts() As Short
            Return CShort(If((ModifierKeys And Keys.Shift) <> 0, 1, 0) Or If((ModifierKeys And Keys.Control) <> 0, 2, 0) Or If((ModifierKeys And Keys.Alt) <> 0, 4, 0))
        End Function

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            point = SampleAt(e.X)
            If e.Button = MouseButtons.Right Then
                dragging = True
                dragStart = e.Location
                dragEnd = e.Location
            End If
            RaiseEvent MouseDownEvent(Me, New __OscilloChartPro_MouseDownEvent(Buttons(e.Button), Shifts(), e.X, e.Y))
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            point = SampleAt(e.X)
            If dragging Then
                dragEnd = e.Location
                Invalidate()
            End If
            RaiseEvent MouseMoveEvent(Me, New __OscilloChartPro_MouseMoveEvent(Buttons(e.Button), Shifts(), e.X, e.Y))
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If Not dragging OrElse e.Button <> MouseButtons.Right Then Return
            dragging = False
            Invalidate()
            Dim area As Rectangle = PlotArea
            Dim x1 As Integer = Math.Max(Math.Min(dragStart.X, e.X), area.Left)
            Dim x2 As Integer = Math.Min(Math.Max(dragStart.X, e.X), area.Right)
            Dim p1 As Integer = SampleAt(x1)
            Dim p2 As Integer = SampleAt(x2)
            If p1 < 0 OrElse p2 <= p1 OrElse Math.Abs(dragStart.Y - e.Y) < 2 Then Return
            RaiseEvent ZoomIn(Me, New __OscilloChartPro_ZoomInEvent(ValueAt(Math.Max(dragStart.Y, e.Y)), ValueAt(Math.Min(dragStart.Y, e.Y)), p1, p2))
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            Dim area As Rectangle = PlotArea
            g.FillRectangle(Brushes.White, area)
            For i As Integer = 1 To 3
                g.DrawLine(Pens.LightGray, area.Left + area.Width * i \ 4, area.Top, area.Left + area.Width * i \ 4, area.Bottom)
                g.DrawLine(Pens.LightGray, area.Left, area.Top + area.Height * i \ 4, area.Right, area.Top + area.Height * i \ 4)
            Next
            g.DrawRectangle(Pens.Black, area)
            If Samples > 0 AndAlso Ymax > Ymin Then
                g.SetClip(area)
                Dim n As Integer = Samples
                For t As Integer = 0 To traces.GetLength(0) - 1
                    Dim c As Color = Color.Black
                    If PlotColors IsNot Nothing AndAlso t < PlotColors.Length Then c = ColorTranslator.FromOle(CInt(PlotColors(t)))
                    Dim pts(n - 1) As PointF
                    For s As Integer = 0 To n - 1
                        Dim y As Double = area.Bottom - (traces(t, s) - Ymin) * area.Height / (Ymax - Ymin)
                        pts(s) = New PointF(CSng(area.Left + If(n = 1, 0, s * area.Width / (n - 1))), CSng(Math.Max(Math.Min(y, 30000), -30000)))
                    Next
                    Using p As New Pen(c)
                        If n = 1 Then g.DrawEllipse(p, pts(0).X - 2, pts(0).Y - 2, 4, 4) Else g.DrawLines(p, pts)
                    End Using
                Next
                g.ResetClip()
            End If
            If dragging Then
                Using p As New Pen(Color.Gray) With {.DashStyle = Drawing2D.DashStyle.Dash}
                    g.DrawRectangle(p, Math.Min(dragStart.X, dragEnd.X), Math.Min(dragStart.Y, dragEnd.Y), Math.Abs(dragEnd.X - dragStart.X), Math.Abs(dragEnd.Y - dragStart.Y))
                End Using
            End If
        End Sub

    End Class

End Namespace
