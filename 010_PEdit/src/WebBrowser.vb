' A browser control that adds an address combo box to an ActiveX browser. Pressing Enter in the
' combo box, or picking an entry from its list, navigates to that address. Each completed
' navigation adds the URL to the combo's history if it is new and shows it as the current text.
' Navigation-complete and title-change events are raised again to listeners, with
' WebBrowserEventArgs carrying this control.
Imports AxSHDocVw
Imports TcpGplEdit


Public Class WebBrowser

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        SetStyle(ControlStyles.Selectable, True)
    End Sub

#Region "Public Class Members"

    Public Event NavigateComplete As WebBrowserEventHandler
    Public Event TitleChange As WebBrowserEventHandler

#End Region

#Region "Private Member Functions"

    Private Sub browser_NavigateComplete2(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_NavigateComplete2Event) Handles browser.NavigateComplete2
        ' Contains compares exact strings, so each distinct URL appears once in the history.
        If Not urlComboBox.Items.Contains(browser.LocationURL) Then
            urlComboBox.Items.Add(browser.LocationURL)
        End If
        ' The text is updated even when the navigation started from code rather than from the
        ' combo box.
        urlComboBox.Text = browser.LocationURL

        RaiseEvent NavigateComplete(Me, New WebBrowserEventArgs(Me))
    End Sub

    ' This event is raised AFTER .htm title changes
    Private Sub browser_TitleChange(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_TitleChangeEvent) Handles browser.TitleChange
        RaiseEvent TitleChange(Me, New WebBrowserEventArgs(Me))
    End Sub

    'Listens for changes in the Combobox
    Private Sub urlComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles urlComboBox.KeyDown
        ' Only Enter navigates; other keys just edit the text.
        If e.KeyCode = Keys.Enter Then
            Navigate(urlComboBox.Text)
        End If
    End Sub

    Private Sub urlComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles urlComboBox.SelectionChangeCommitted
        ' Fires only when the user commits a choice from the list, so browsing through entries
        ' does not navigate.
        Navigate(urlComboBox.SelectedItem.ToString)
    End Sub

#End Region

#Region "Public Member Functions"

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
        ' Same argument setup as the pendant control: 0 for flags and empty strings for frame,
        ' post data and headers, passed as Object.
        Dim flags As Object = 0
        Dim frame, postData, headers As Object
        frame = String.Empty
        postData = String.Empty
        headers = String.Empty
        browser.Navigate(url, flags, frame, postData, headers)
    End Sub

#End Region

End Class

''' <summary>
''' Carries a reference to the WebBrowser that raised the event, so handlers can read its
''' LocationURL or LocationName.
''' </summary>
Public Class WebBrowserEventArgs
    Private webBrowserImpl As WebBrowser = Nothing

    Public Sub New(ByVal webBrowserImpl As WebBrowser)
        Me.webBrowserImpl = webBrowserImpl
    End Sub

    Public ReadOnly Property WebBrowser() As WebBrowser
        Get
            Return webBrowserImpl
        End Get
    End Property
End Class
