' Stands in for the SplashScreen library: a small splash window with a status line, shown while the program starts.
Imports System.Windows.Forms

Namespace SplashScreen

    Public Class SplashScreen
        Inherits System.Windows.Forms.Form

        Private Shared m_SplashForm As SplashScreen
        Private status As New Label
        Private title As New Label

        Public Sub New()
            FormBorderStyle = FormBorderStyle.FixedSingle
            ControlBox = False
            StartPosition = FormStartPosition.CenterScreen
            ShowInTaskbar = False
            ClientSize = New System.Drawing.Size(360, 140)
            BackColor = System.Drawing.SystemColors.Window
            title.Dock = DockStyle.Fill
            title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            title.Font = New System.Drawing.Font(Font.FontFamily, 16)
            title.Text = Application.ProductName
            status.Dock = DockStyle.Bottom
            status.Height = 24
            status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            Controls.Add(title)
            Controls.Add(status)
        End Sub

        Public Shared ReadOnly Property SplashForm() As SplashScreen
            Get
                Return m_SplashForm
            End Get
        End Property

        Public Shared Sub ShowSplashScreen()
            If Not m_SplashForm Is Nothing Then Return
            m_SplashForm = New SplashScreen
            m_SplashForm.Show()
            m_SplashForm.Refresh()
        End Sub

        Public Shared Sub SetStatus(ByVal text As String)
            If m_SplashForm Is Nothing Then Return
            m_SplashForm.status.Text = text
            m_SplashForm.status.Refresh()
        End Sub

        Public Shared Sub CloseForm()
            If m_SplashForm Is Nothing Then Return
            m_SplashForm.Close()
            m_SplashForm = Nothing
        End Sub
    End Class

End Namespace
