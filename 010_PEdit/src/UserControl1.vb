''' <summary>
''' Control with nothing but its designer setup and fixed size.
''' </summary>
Public Class UserControl1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
