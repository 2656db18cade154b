' Example host of the graph controls: a Precise2dGraph of the values it is given, labelled 1, 2, 3 ...,
' with a VerticleLabel beside it.
Public Class ExampleForm
    Inherits Form

    Private graph As New PreciseGraph.Precise2dGraph
    Private label As New PreciseGraph.VerticleLabel
    Private values() As Single

    Public Sub New(ByVal values() As Single)
        Text = "PreciseGraph example"
        Size = New Size(640, 420)
        Me.values = values
        label.Dock = DockStyle.Left
        label.Width = 30
        graph.Dock = DockStyle.Fill
        Controls.Add(graph)
        Controls.Add(label)
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        ' The graph draws straight on its panel, so the panel's own first paint goes before it.
        Refresh()
        Dim labels(values.Length - 1) As Single
        For i As Integer = 0 To values.Length - 1
            labels(i) = i + 1
        Next
        graph.gplDrawGraph(labels, values)
        label.GplSetLabel = "Values"
    End Sub
End Class

Module Program
    ' The arguments are the values to plot; without any, a small fixed set.
    Sub Main(ByVal args() As String)
        Dim values() As Single = If(args.Length > 0, args.Select(Function(a) CSng(a)).ToArray(), New Single() {2, 4, 3, 6, 5})
        Application.Run(New ExampleForm(values))
    End Sub
End Module
