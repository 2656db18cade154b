Public Class Precise2dGraph
    Inherits System.Windows.Forms.UserControl
    ' ********************************************
    '              Graphing Object
    '                  for dot-Net
    '
    '   Features:
    '   ---------
    '   - Both X & Y Axis's Automatically Calculated
    '   - Data values plotted as vertical + signs
    ' --------------------------------------------

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InitControl()
    End Sub

    ' --------------- Public Variables --------------- '

    Public eGraphics As Graphics    ' Graphics Object used to draw
    Public XTicks As Integer        ' No. of Graduations in X Axis
    Public Yticks As Integer        ' No. of Graduations in Y Axis
    Public LValues() As Single      ' X Axis Values
    Public gValues() As Single      ' Y Axis Values
    Private LabelFont As New Font("Verdana", 8)    ' Font used for axis labels


    ' --------------- Public Procedures --------------- '

    Public Sub gplRefresh()
        ' Refreshes the graph
        If LValues Is Nothing Then Exit Sub
        If gValues Is Nothing Then Exit Sub
        If LValues.Length = 0 Then Exit Sub
        ' DrawGrid divides by Labels.Length, so empty arrays must stop here.
        If gValues.Length = 0 Then Exit Sub

        ' The grid is drawn first so the markers sit on top of it.
        DrawGrid(10, LValues, gValues)
        DrawValues(gValues)
    End Sub

    Public Sub gplDrawGraph(ByVal LabelValues() As Single, ByVal Values() As Single)
        ' Draw Graph frame
        If Not eGraphics Is Nothing Then eGraphics.Dispose()
        eGraphics = pGraphics.CreateGraphics
        ' Only this path clears the panel; OnPaint redraws over what is already there.
        eGraphics.Clear(Color.WhiteSmoke)
        ' Arrays are held by reference, so later changes by the caller show on the next refresh.
        LValues = LabelValues
        gValues = Values
        gplRefresh()
    End Sub

    ' --------------- Private Procedures --------------- '

    Private Sub InitControl()
        ' Initialises the graph
        eGraphics = pGraphics.CreateGraphics()
        AddHandler pGraphics.Paint, AddressOf PanelPaint
        AddHandler Me.Disposed, AddressOf ReleaseDrawing
    End Sub

    Private Sub PanelPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        gplRefresh()
    End Sub

    Private Sub ReleaseDrawing(ByVal sender As Object, ByVal e As EventArgs)
        If Not eGraphics Is Nothing Then eGraphics.Dispose()
        LabelFont.Dispose()
    End Sub


    Private Sub DrawValues(ByVal Values() As Single)
        'Draws vertical - lines on screen at data values
        Dim Xposition As Integer
        Dim Yposition As Integer
        Dim RectHt As Single
        Dim Gbase As Integer
        Dim DrawPen As Pen
        Dim Drawingheight As Integer
        Dim i As Integer
        Dim HalfWidth As Integer = 2
        Dim ZeroPosition As Integer
        Dim LPosition As Integer
        Dim VHeight As Single
        Dim Multiplier As Single

        ' Find Max.

        RectHt = 0

        For i = 0 To Values.Length - 1
            If RectHt < Values(i) Then
                RectHt = Values(i)
            End If
        Next i

        ' Only positive readings raise the maximum, so all-zero or all-negative data plots
        ' nothing; this also stops the divide by zero below.
        If RectHt = 0 Then Exit Sub
        Gbase = 20
        Drawingheight = pGraphics.Height - (Gbase * 2)

        VHeight = Drawingheight
        ' A 150-pixel panel less two 20-pixel margins gives 110 pixels; with a maximum of 55 that
        ' is 2 pixels per unit.
        Multiplier = VHeight / RectHt

        ' RectHt is reused as the horizontal spacing; a width of 280 with 24 values gives (280 -
        ' 40) / 24 = 10 pixels.
        RectHt = (Me.Width - (Gbase * 2)) / Values.Length
        ZeroPosition = 0
        LPosition = Gbase

        DrawPen = Pens.Blue
        For i = 0 To Values.Length - 1
            Xposition = CInt(i * RectHt)

            ' The largest reading lands on the top margin at y = 20; negative readings fall below
            ' the baseline.
            Yposition = CInt(pGraphics.Height - Gbase - (Values(i) * Multiplier))

            ' Draw Horizontal Tick
            eGraphics.DrawLine(DrawPen, LPosition + Xposition - HalfWidth, Yposition, _
                                        LPosition + Xposition + HalfWidth, Yposition)

            ' Draw Vertical Line
            eGraphics.DrawLine(DrawPen, LPosition + Xposition, Yposition - HalfWidth, _
                                        LPosition + Xposition, Yposition + HalfWidth)
        Next i

    End Sub

    Private Sub DrawGrid(ByVal NumY As Integer, ByVal Labels() As Single, ByVal Values() As Single)
        ' Draws the X & Y axis's and grid
        Dim XTickPos As Integer
        Dim YTickPos As Integer
        Dim TickHt As Integer = 5
        Dim XIncrement As Single
        Dim YIncrement As Single
        Dim Gbase As Integer = 20
        Dim BaseLine As Integer
        Dim RightLine As Integer
        Dim TopLine As Integer
        Dim i As Integer
        Dim LastTick As Integer

        BaseLine = pGraphics.Height - Gbase
        RightLine = pGraphics.Width - Gbase
        TopLine = Gbase

        ' Draw X & Y axis
        eGraphics.DrawLine(Pens.Black, Gbase, BaseLine, RightLine, BaseLine)
        eGraphics.DrawLine(Pens.Black, Gbase, BaseLine, Gbase, TopLine)

        ' Number of X Markers
        XIncrement = (Me.Width - (Gbase * 2)) / Labels.Length
        LastTick = 0

        Dim j As Integer
        Dim Diff As Integer
        Dim MinDFormat As String

        For i = 0 To Labels.Length - 1
            XTickPos = CInt(i * XIncrement)
            If i > 0 Then
                Diff = CInt((i - LastTick) * XIncrement)
                ' A label needs more than 30 pixels from the last one; at 10-pixel spacing that
                ' labels every fourth point.
                If Diff > 30 Then
                    ' Draw Horizontal Tick
                    eGraphics.DrawLine(Pens.Black, Gbase + XTickPos, BaseLine, _
                                                Gbase + XTickPos, BaseLine + TickHt)
                    ' "##.##" drops the zero before the point, so 0.5 shows as ".5".
                    MinDFormat = Format(Labels(i), "##.##")
                    eGraphics.DrawString(MinDFormat, LabelFont, _
                                    Brushes.Blue, Gbase + XTickPos - 8, _
                                    BaseLine + TickHt - 1)
                    LastTick = i
                End If
            Else
                ' Draw Horizontal Tick
                eGraphics.DrawLine(Pens.Black, Gbase + XTickPos, BaseLine, _
                                            Gbase + XTickPos, BaseLine + TickHt)
                MinDFormat = Format(Labels(i), "#0.##")
                eGraphics.DrawString(MinDFormat, LabelFont, _
                                    Brushes.Blue, Gbase + XTickPos - 8, _
                                    BaseLine + TickHt - 1)
                LastTick = i
            End If
        Next i

        ' Number of Y Markers
        YIncrement = (Me.Height - (Gbase * 2)) / NumY

        ' Draw Verticle Tick Marks
        If CInt(YIncrement) > 0 Then
            ' The step is rounded to Integer, and the guard keeps it at least 1, since a zero step
            ' would loop forever.
            For i = 0 To Me.Height - (Gbase * 2) Step YIncrement
                YTickPos = i

                ' Draw Verticle Tick
                eGraphics.DrawLine(Pens.Black, Gbase, BaseLine - YTickPos, _
                                                    Gbase - TickHt, BaseLine - YTickPos)
            Next i
        End If

        ' Find Max Value
        Dim Temp As Single = 0
        ' This uses the largest signed value, the same maximum DrawValues scales to.
        For j = 0 To Values.Length - 1
            If Values(j) > Temp Then Temp = Values(j)
        Next j

        ' Draw Verticle Label
        eGraphics.DrawString(Format(Temp, "#0.##"), LabelFont, _
                            Brushes.Blue, Gbase - 20, TopLine)

    End Sub

    ' --------------- OnPaint Event --------------- '

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        gplRefresh()

    End Sub


End Class
