Partial Public Class dlgInputDesc

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Property GplMotorInformation() As String
        Get
            Dim str, s() As String
            ' Lines are joined with "|" into one line; "a\r\nb " gives "a|b". The setter does not
            ' turn "|" back into line breaks.
            s = txtInfo.Text.Split(vbLf)
            Dim i As Integer
            For i = 0 To s.Length - 1
                s(i) = s(i).Trim(vbCr, vbLf, " ")
            Next
            str = Join(s, "|")
            Return str
        End Get
        Set(ByVal Value As String)
            txtInfo.Text = Value
        End Set
    End Property

End Class
