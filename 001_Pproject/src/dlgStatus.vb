Public Class dlgStatus

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' DoEvents repaints the label while the caller keeps the UI thread busy.
    ''' </summary>
    Public WriteOnly Property SetStatus() As String
        Set(ByVal Value As String)
            lblStatus.Text = Value
            System.Windows.Forms.Application.DoEvents()
        End Set
    End Property

End Class
