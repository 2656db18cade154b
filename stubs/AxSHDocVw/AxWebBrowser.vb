' Stands in for AxSHDocVw (the Internet Explorer ActiveX browser control): a plain control that keeps and shows the
' address it was sent to and raises the navigation events; it renders no page.
Namespace AxSHDocVw

    Public Class AxWebBrowser
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize

        Public Event NavigateComplete2 As DWebBrowserEvents2_NavigateComplete2EventHandler
        Public Event TitleChange As DWebBrowserEvents2_TitleChangeEventHandler

        Private m_LocationURL As String = ""
        Private m_OcxState As System.Windows.Forms.AxHost.State
        ' Navigation completes from the message loop, as the browser's own did.
        Private WithEvents completion As New System.Windows.Forms.Timer

        Public Sub New()
            BackColor = System.Drawing.SystemColors.Window
            completion.Interval = 1
        End Sub

        Public Property OcxState() As System.Windows.Forms.AxHost.State
            Get
                Return m_OcxState
            End Get
            Set(ByVal Value As System.Windows.Forms.AxHost.State)
                m_OcxState = Value
            End Set
        End Property

        Public ReadOnly Property LocationURL() As String
            Get
                Return m_LocationURL
            End Get
        End Property

        ' A page without a title is named by its address.
        Public ReadOnly Property LocationName() As String
            Get
                Return m_LocationURL
            End Get
        End Property

        ''' <summary>
        ''' Flags, target frame, post data and headers are ignored in this stub, and every
        ''' navigation completes on the next timer tick; the real control passes them on to the
        ''' browser, and its navigations can fail.
        ''' </summary>
        Public Sub Navigate(ByVal URL As String, ByRef flags As Object, ByRef targetFrameName As Object, ByRef postData As Object, ByRef headers As Object)
            m_LocationURL = URL
            Invalidate()
            completion.Start()
        End Sub

        Private Sub completion_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles completion.Tick
            completion.Stop()
            ' pDisp is Nothing in this stub, while the real control passes the window object of
            ' the frame that navigated.
            RaiseEvent NavigateComplete2(Me, New DWebBrowserEvents2_NavigateComplete2Event(Nothing, m_LocationURL))
            RaiseEvent TitleChange(Me, New DWebBrowserEvents2_TitleChangeEvent(LocationName))
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            MyBase.OnPaint(e)
            e.Graphics.DrawString(m_LocationURL, Font, System.Drawing.SystemBrushes.WindowText, System.Drawing.RectangleF.op_Implicit(ClientRectangle))
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then completion.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    Public Delegate Sub DWebBrowserEvents2_NavigateComplete2EventHandler(ByVal sender As Object, ByVal e As DWebBrowserEvents2_NavigateComplete2Event)
    Public Delegate Sub DWebBrowserEvents2_TitleChangeEventHandler(ByVal sender As Object, ByVal e As DWebBrowserEvents2_TitleChangeEvent)

    Public Class DWebBrowserEvents2_NavigateComplete2Event
        Public pDisp As Object
        Public uRL As Object

        Public Sub New(ByVal pDisp As Object, ByVal uRL As Object)
            Me.pDisp = pDisp
            Me.uRL = uRL
        End Sub
    End Class

    Public Class DWebBrowserEvents2_TitleChangeEvent
        Public text As String

        Public Sub New(ByVal text As String)
            Me.text = text
        End Sub
    End Class

End Namespace
