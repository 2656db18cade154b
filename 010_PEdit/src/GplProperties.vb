Partial Public Class GplProperties
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' PropertyGrid1 does not exist until InitializeComponent runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
