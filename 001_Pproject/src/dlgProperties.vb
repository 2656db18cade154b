Public Class dlgProperties

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ' Shows the project's name and its current start method.
    Public Sub GplSetProperties(ByVal Definition As ProjectDef)
        lblProjectName.Text = Definition.ProjectName
        txtStartMethod.Text = Definition.ProjectStart
    End Sub

    Public Function GplGetStartMethod() As String
        Return txtStartMethod.Text.Trim
    End Function

End Class
