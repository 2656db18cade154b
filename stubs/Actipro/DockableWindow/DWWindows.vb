' Stands in for Actipro DockableWindow (ActiproSoftware.DockableWindow): the document and tool windows a DWManager hosts.
Namespace ActiproSoftware.DockableWindow

    Public MustInherit Class DWWindowBase
        Friend Manager As DWManager
        Friend Page As New System.Windows.Forms.TabPage
        Private m_Key As String
        Private m_Child As System.Windows.Forms.Control

        Friend Sub New(ByVal manager As DWManager, ByVal key As String, ByVal text As String, ByVal imageIndex As Integer, ByVal child As System.Windows.Forms.Control)
            Me.Manager = manager
            m_Key = key
            m_Child = child
            Page.Text = text
            Page.ImageIndex = imageIndex
            Page.Tag = Me
            If Not child Is Nothing Then
                ' The page starts at the child's designed size: Mono keeps an anchored control's distances
                ' from the last layout, so a child first squeezed into a default 200 x 100 page loses them.
                Page.Size = child.Size
                child.Dock = System.Windows.Forms.DockStyle.Fill
                Page.Controls.Add(child)
            End If
        End Sub

        Public Property Key() As String
            Get
                Return m_Key
            End Get
            Set(ByVal Value As String)
                m_Key = Value
            End Set
        End Property

        Public Property Text() As String
            Get
                Return Page.Text
            End Get
            Set(ByVal Value As String)
                Page.Text = Value
                Manager.UpdateCaptions()
            End Set
        End Property

        Public Property ImageIndex() As Integer
            Get
                Return Page.ImageIndex
            End Get
            Set(ByVal Value As Integer)
                Page.ImageIndex = Value
            End Set
        End Property

        Public ReadOnly Property Child() As System.Windows.Forms.Control
            Get
                Return m_Child
            End Get
        End Property

        ' Shown means the window has a tab in one of the manager's tab controls.
        Friend ReadOnly Property Shown() As Boolean
            Get
                Return Not Page.Parent Is Nothing
            End Get
        End Property

        Public Sub Activate()
            Manager.ShowWindow(Me, True)
        End Sub

        Public Sub Hide()
            Manager.HideWindow(Me)
        End Sub

        Public Sub Close()
            Manager.CloseWindow(Me)
        End Sub
    End Class

    Public Class DWDocumentWindow
        Inherits DWWindowBase

        Friend Sub New(ByVal manager As DWManager, ByVal key As String, ByVal text As String, ByVal imageIndex As Integer, ByVal child As System.Windows.Forms.Control)
            MyBase.New(manager, key, text, imageIndex, child)
        End Sub
    End Class

    Public Class DWToolWindow
        Inherits DWWindowBase
        Friend Side As System.Windows.Forms.DockStyle = System.Windows.Forms.DockStyle.Right
        Friend WasActive As Boolean

        Friend Sub New(ByVal manager As DWManager, ByVal key As String, ByVal text As String, ByVal imageIndex As Integer, ByVal child As System.Windows.Forms.Control)
            MyBase.New(manager, key, text, imageIndex, child)
        End Sub

        ' A tool window is active while it is open, whether or not its tab is in front.
        Public ReadOnly Property Active() As Boolean
            Get
                Return Shown
            End Get
        End Property
    End Class

    Public Class DWToolWindowCollection
        Inherits System.Collections.ObjectModel.Collection(Of DWToolWindow)

        Public Overloads Function IndexOf(ByVal key As String) As Integer
            For i As Integer = 0 To Count - 1
                If Me(i).Key = key Then Return i
            Next
            Return -1
        End Function
    End Class

    Public Class DWDocumentWindowEventArgs
        Inherits EventArgs
        Private m_Window As DWDocumentWindow

        Public Sub New(ByVal documentWindow As DWDocumentWindow)
            m_Window = documentWindow
        End Sub

        Public ReadOnly Property DocumentWindow() As DWDocumentWindow
            Get
                Return m_Window
            End Get
        End Property
    End Class

    Public Class DWToolWindowEventArgs
        Inherits EventArgs
        Private m_Window As DWToolWindow

        Public Sub New(ByVal toolWindow As DWToolWindow)
            m_Window = toolWindow
        End Sub

        Public ReadOnly Property ToolWindow() As DWToolWindow
            Get
                Return m_Window
            End Get
        End Property
    End Class

    Public Class DWGetChildEventArgs
        Inherits EventArgs
        Private m_Key As String
        Public Control As System.Windows.Forms.Control

        Public Sub New(ByVal key As String)
            m_Key = key
        End Sub

        Public ReadOnly Property Key() As String
            Get
                Return m_Key
            End Get
        End Property
    End Class

End Namespace
