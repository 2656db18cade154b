' Builds and tears down the main editor form. The constructor runs designer setup, blanks the
' project folder history and loads preferences. It then sets up the background, controls, toolbar,
' keyword list and heartbeat, and refreshes the title and status bar last. Dispose goes through
' every docked document window and disposes any embedded web browser control before releasing the
' designer components and the base form.
#Region " Imports "
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design

Imports GPL.SharedFunctions
Imports DWM = ActiproSoftware.DockableWindow.DWManager
Imports WebUpdate = ActiproSoftware.WebUpdate
Imports STP = ActiproSoftware.TabStripPanel
Imports SE = ActiproSoftware.SyntaxEditor

#End Region

Partial Public Class pEdit
    Inherits System.Windows.Forms.Form

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        ''''''''''''''''''''''''''''''''
        'Initialisation code
        ''''''''''''''''''''''''''''''''
        InitializeComponent()
        ''''''''''''''''''''''''''''''''
        'Clear project history
        Dim i As Integer
        ' Each history slot is blanked and the array keeps its length; an empty array skips the
        ' loop.
        For i = 0 To Globals.projectFolderHistory.Length - 1
            Globals.projectFolderHistory(i) = ""
        Next i

        ''''''''''''''''''''''''''''''''
        'Load Preferences from Files
        ProjectModuleMain.LoadPreferences(Globals.FilePreferences)
        '''''''''''''''''''''''''''''''
        'Set Window Dimensions
        ' The size is applied in pEdit_Load, once the form has scaled itself to the font; until then
        ' WinIgnoreSize keeps that scaling from replacing the stored size.
        Globals.WinIgnoreSize = True
        ' Message logging on the shared GPLCOMM object follows the LogComEnabled flag, read here
        ' after LoadPreferences has run.
        Globals.GPLCOMM.EnableMessageLogging = Globals.LogComEnabled
        '''''''''''''''''''''''''''''''
        'Initialize Things
        InitBackground()
        InitControls(False)
        InitToolbar(True)
        '''''''''''''''''''''''''''''''
        'Load Keywords
        System.Console.WriteLine("Loading Keywords ...")
        Dim keywords As New GPL.KeywordBrowser
        ' The keyword list is fetched once and kept in Globals.GPLkeywords for the rest of the
        ' program; the console lines bracket this step.
        Globals.GPLkeywords = keywords.GetKeywordList
        System.Console.WriteLine(" ... Done Loading ")
        '''''''''''''''''''''''''''''''
        'Init HeartBeat
        InitHeartBeat()
        '''''''''''''''''''''''''''''''
        'Set Status Bar and Title
        UpdateTitleDisplay()
        ' Title and status bar are refreshed last, once the controls, toolbar and heartbeat have
        ' been set up.
        UpdateStatusBar()
    End Sub

#End Region

#Region " Destructor "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Dim simpleDock As ActiproSoftware.DockableWindow.DWDocumentWindow
        If disposing Then
            Dim lCtl As System.Windows.Forms.Control
            ' In each document's child controls, a control whose lowercased ToString equals
            ' axshdocvw.axwebbrowser is disposed explicitly, and DoEvents lets pending messages
            ' run after each disposal.
            For Each simpleDock In DWM.Documents
                Try
                    For Each lCtl In simpleDock.Child.Controls
                        If Not lCtl Is Nothing Then
                            If lCtl.ToString.ToLower = "axshdocvw.axwebbrowser" Then
                                lCtl.Dispose()
                                Application.DoEvents()
                            End If
                        End If
                    Next
                Catch ex As Exception
                    ' An exception in one document shows this message and the loop goes on to the
                    ' next document, so one failure does not stop the rest of the form from
                    ' closing.
                    System.Windows.Forms.MessageBox.Show("An error occured while trying to close the Web Interface. " & ex.Message, "Error Closing Web Interface", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                End Try
            Next
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Base disposal runs whether disposing is True or False.
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region " Windows Form Designer "

    ' Required by the Windows Form Designer

#End Region

#Region " Private Variables "

    Dim languagePath As String = ""
    Dim findReplaceOptions As New SE.FindReplaceOptions

    Public lblHeartbeat As New System.Windows.Forms.Label
    Dim lastURL As String = ""
    Dim lastURLTime As Double = 0

#End Region

End Class
