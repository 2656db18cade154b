Imports System.Reflection

Public Class frmAbout

#Region " Windows Form Designer generated code "

    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' InitForm must follow InitializeComponent, because it writes to labels and a text box the
        ' designer creates.
        InitForm()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region "Member Variables"


#End Region

#Region "Member Methods"

    Private Sub InitForm()
        Dim Assemblies() As System.Reflection.Assembly
        Dim theAsm As System.Reflection.Assembly
        Dim domain As System.AppDomain
        Dim AsmInfo As String
        lblCopyRight.Text = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).LegalCopyright

        ' build version and build Date
        AsmInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileMajorPart & "." & _
                  FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileMinorPart & " " & _
                  FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).Comments

        lblInfo.Text = "Version: " & AsmInfo
        ' The version resource's trademark field is shown as the build date.
        AsmInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).LegalTrademarks

        lblBuildDate.Text = "Build Date: " & AsmInfo

        'get any other assembles used in this application
        domain = System.AppDomain.CurrentDomain
        Assemblies = domain.GetAssemblies()
        AsmInfo = ""
        Dim parts() As String
        For Each theAsm In Assemblies
            ' Splitting the full name on commas puts name, version, culture and public key token
            ' on separate lines, each after the first keeping its leading space, followed by a
            ' blank separator line.
            parts = theAsm.FullName.Split(CType(",", Char))
            For i As Integer = 0 To parts.Length - 1
                AsmInfo = AsmInfo & parts(i) & vbCrLf
            Next
            AsmInfo = AsmInfo & vbCrLf
        Next
        txtInfo.Text = AsmInfo
    End Sub
#End Region

End Class
