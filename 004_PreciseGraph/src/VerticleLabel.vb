Public Class VerticleLabel
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ' This is a vertical label control to be placed on the side of the graph.

    ' --------------- Public Properties --------------- '

    Dim disString As String = ""

    Public Property GplSetLabel() As String
        Get
            Return disString
        End Get
        Set(ByVal Value As String)
            ' OnPaint redraws from disString, so the value must be stored as well as drawn.
            DrawString(Value)
            disString = Value
        End Set
    End Property

    ' --------------- Private Methods --------------- '

    Private Sub DrawString(ByVal value As String)

        Dim gr As Graphics = CreateGraphics()
        gr.Clear(BackColor)

        ' The -90 degree turn makes text read bottom to top, so the negative x below moves the
        ' start of the text down the control.
        gr.RotateTransform(-90)

        ' Allows about 7 pixels per character, so 10 characters start 70 pixels down and run up
        ' toward the top.
        Dim nOffset As Integer = value.Length * 7

        Using fnt As New Font("Verdana", 8), br As New SolidBrush(Color.Blue)
            gr.DrawString(value, fnt, br, (0 - nOffset), 5)
        End Using
        gr.ResetTransform()
        gr.Dispose()

    End Sub

    ' --------------- OnPaint Event --------------- '

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        DrawString(disString)
    End Sub

End Class
