Partial Public Class dlgStatus

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public WriteOnly Property SetStatus() As String
        Set(ByVal Value As String)
            lblStatus.Text = Value
            ' DoEvents lets the label repaint while the caller still holds the UI thread.
            Application.DoEvents()
        End Set
    End Property

End Class
