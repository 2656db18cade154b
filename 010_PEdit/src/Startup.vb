' Starts the application by fixing the thread culture to US English, showing a splash screen,
' copying assembly details into Globals and checking the loaded core library version before
' running the main editor form. A culture failure ends the process, and a version mismatch returns
' from Main before any form is created.
Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Module Startup

    Public m_bLayoutCalled As Boolean = False ' flag used to see if layout was called before in dockcontrol
    Public SplashScreen As New SplashScreen.SplashScreen
    Public components As System.ComponentModel.IContainer
    Public m_dt As Date
    Public timer1 As System.Windows.Forms.Timer

    <STAThread()> _
    Public Sub Main()
        ' The Main procedure is the entry point for the application.
        Try
            ' If setting the culture throws, the message is shown and End stops the process at
            ' once.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
            Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-US")
            Thread.CurrentThread.Name = "GPLMain"
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Culture Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        End Try
        SplashScreen.ShowSplashScreen()
        ' DoEvents lets the splash screen paint before the half-second sleep blocks this thread.
        Application.DoEvents()
        SplashScreen.SetStatus("Loading, Please Stand By ...")
        Thread.Sleep(500)
        
        ' Called before the main form is created, so the Globals fields are already filled when it
        ' starts.
        Startup.GetAssemblyInfo()
        Dim domain As AppDomain = AppDomain.CurrentDomain
        Dim assemblies As [Assembly]() = domain.GetAssemblies()
        For Each assembly As [Assembly] In assemblies
            Dim iName As String = assembly.FullName
            If InStr(iName, "mscorlib") > 0 Then
                Dim pieces() As String = iName.Split(",")
                Dim part2Pieces() As String = pieces(1).Split("=")
                ' InStr returns the match position, and any nonzero position counts as True.
                If InStr(part2Pieces(1), "4.0.0") Then
                    Exit For
                Else
                    Dim s1 As String = ""
                    s1 = "The .NET Framework installed on this computer is not compatible" & vbCrLf
                    s1 &= "with this version of GPL Editor" & vbCrLf
                    s1 &= "Please visit the Windows Update site and install the .NET 1.1" & vbCrLf
                    s1 &= "Framework."
                    MessageBox.Show(s1, ".NET Framework Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            End If
        Next assembly
        Dim frm As New pEdit
        Try
            ' An exception escaping the message loop is shown in a box, and then Main ends.
            Application.Run(frm)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "GPL Unexpected Environment Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        
    End Sub 'Main

    ''' <summary>
    ''' Copies each AssemblyInfo property into the matching shared Globals field.
    ''' </summary>
    Public Sub GetAssemblyInfo()
        Dim info As New AssemblyInfo()
        Globals.GplTitle = info.Title
        Globals.GplVersion = info.Version
        Globals.GplDate = info.BuildDate
        Globals.GplCopyright = info.Copyright
        Globals.GplDescription = info.Description
        Globals.GplCodeBase = info.CodeBase
    End Sub

End Module
