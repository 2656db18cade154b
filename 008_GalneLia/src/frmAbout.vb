' Fills the about dialog from the running assembly's file version resource and lists every
' assembly loaded into the current application domain. InitForm runs from the constructor after
' InitializeComponent, because the labels must exist before text is assigned to them.
Option Strict On
Option Explicit On 
Public Class frmAbout

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InitForm()

    End Sub

    Private Sub InitForm()
        Dim strBuild As String
        Me.lblCopyRight.Text = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).LegalCopyright
        ' The version is Major.Minor followed by the Comments field, so 2 and 1 with comments
        ' "beta" give "2.1 beta".
        strBuild = CStr(System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileMajorPart) & "." & CStr(System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileMinorPart) + " " + CStr(System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).Comments)
        Me.lblInfo.Text = "Version: " + strBuild
        ' The LegalTrademarks field supplies the text shown as the build date.
        strBuild = CStr(System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).LegalTrademarks)
        Me.lblBuildDate.Text = "Build Date: " + strBuild

        Dim AD As AppDomain = AppDomain.CurrentDomain
        Dim A As System.Reflection.Assembly
        Dim s() As String
        Dim i As Int32
        Dim strAssemblies As String = ""
        For Each A In AD.GetAssemblies
            ' Splitting FullName on commas puts the name, version, culture and key token each on
            ' its own line. The parts after the first keep their leading space.
            s = A.FullName.Split(","c)
            For i = 0 To s.Length - 1
                strAssemblies = strAssemblies + s(i) + ControlChars.CrLf
            Next
            strAssemblies += ControlChars.CrLf
        Next
        Me.txtInfo.Text = strAssemblies
    End Sub

End Class
