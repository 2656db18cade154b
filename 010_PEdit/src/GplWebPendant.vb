' A control that hosts an ActiveX browser showing the controller's web-based virtual jog pendant.
' GPLActivate builds the pendant URL from the connection's IPAddress and navigates there, but only
' when the connection is active. GPLDeactivate navigates to a blank page on the same host.
' Navigate wraps the ActiveX Navigate call.
Imports AxSHDocVw
Imports TcpGplEdit

Public Class GplWebPendant

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        SetStyle(ControlStyles.Selectable, True)
    End Sub

#Region "Public Methods"

    'Set up the Pendant
    Public Sub GPLActivate(ByVal GplComm As TcpGplEdit.Communications, ByVal isCon As Boolean)
        Try
            If GplComm.IsActive Then

                ' Lets pending window messages run before the browser starts loading.
                Application.DoEvents()

                Dim weburl As String
                weburl = "http://" & GplComm.IPAddress
                weburl = weburl & "/Sys/cps/jog/jogfs.html"
                Navigate(weburl)
            End If
        Catch eX As Exception
            ' Any error is shown in a message box rather than passed to the caller.
            MessageBox.Show(eX.Message, "Virtual Pendant Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Sub GPLDeactivate()
        Dim weburl As String
        weburl = "http://" & GPLCOMM.IPAddress
        weburl = weburl & "/Sys/blank.htm"
        Navigate(weburl)
    End Sub

    'Get Property
    Public ReadOnly Property LocationName() As String
        Get
            Return browser.LocationName
        End Get
    End Property

    Public ReadOnly Property LocationURL() As String
        Get
            Return browser.LocationURL
        End Get
    End Property

    Public Sub Navigate(ByVal url As String)
        ' The ActiveX Navigate call takes these optional arguments as Object references, so they
        ' are passed as variables holding 0 and empty strings.
        Dim flags As Object = 0
        Dim frame, postData, headers As Object
        frame = String.Empty
        postData = String.Empty
        headers = String.Empty
        browser.Navigate(url, flags, frame, postData, headers)
    End Sub
#End Region

End Class
