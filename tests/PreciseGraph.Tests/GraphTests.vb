Imports PreciseGraph
Imports Xunit

''' <summary>
''' Checks two drawing controls only by what they paint: each test shows a control in a form, copies
''' its screen area into a bitmap and looks for strongly blue pixels. Screenshot pumps pending
''' messages before the copy, so the bitmap holds the painted state rather than an empty area.
''' </summary>
Public Class GraphTests
    ' What the control shows on screen.
    Private Shared Function Screenshot(ByVal c As Control) As Bitmap
        Application.DoEvents()
        Dim shot As New Bitmap(c.Width, c.Height)
        Using g As Graphics = Graphics.FromImage(shot)
            g.CopyFromScreen(c.PointToScreen(Point.Empty), Point.Empty, c.Size)
        End Using
        Return shot
    End Function

    Private Shared Function IsBlue(ByVal c As Color) As Boolean
        ' A pixel counts as blue when blue is above 200 and red and green are each below 100, so a
        ' white or grey background never passes.
        Return c.B > 200 AndAlso c.R < 100 AndAlso c.G < 100
    End Function

    <Fact>
    Public Sub GraphPlotsTheValuesItIsHanded()
        Using host As New Form, graph As New Precise2dGraph
            host.Controls.Add(graph)
            host.Show()
            Application.DoEvents()
            graph.gplDrawGraph(New Single() {1, 2, 3, 4}, New Single() {0, 0, 0, 8})
            ' The largest value is marked on the top margin (y = 20), a quarter of the way per value
            ' across the 40 pixels of margin.
            Dim x As Integer = 20 + CInt(3 * (graph.Width - 40) / 4)
            ' The pixel is read from pGraphics' own bitmap, so x and 20 are in that surface's
            ' coordinates.
            Using shot As Bitmap = Screenshot(graph.pGraphics)
                Assert.True(IsBlue(shot.GetPixel(x, 20)))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub VerticleLabelShowsItsText()
        Using host As New Form, label As New VerticleLabel
            label.Size = New Size(30, 120)
            host.Controls.Add(label)
            host.Show()
            label.GplSetLabel = "Torque"
            Using shot As Bitmap = Screenshot(label)
                ' Every pixel is visited by one flat index: column i Mod width, row i \ width.
                ' With width 30, i = 65 reads pixel (5, 2).
                Assert.Contains(Enumerable.Range(0, shot.Width * shot.Height), Function(i) IsBlue(shot.GetPixel(i Mod shot.Width, i \ shot.Width)))
            End Using
            Assert.Equal("Torque", label.GplSetLabel)
        End Using
    End Sub
End Class
