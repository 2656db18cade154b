''' <summary>
''' Asks whether to connect to the controller at GPLIpAddress: Connect answers Yes, Preferences
''' answers OK (the caller opens the preferences), Cancel anything else.
''' </summary>
Public Class dlgConnect
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public WriteOnly Property GPLIpAddress() As String
        Set(ByVal Value As String)
            lblAddress.Text = "Connect to the controller at " & Value & "?"
        End Set
    End Property
End Class
