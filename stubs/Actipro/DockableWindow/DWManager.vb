' Stands in for Actipro DockableWindow (ActiproSoftware.DockableWindow): the docking manager. Documents are tabs in the
' workspace, tool windows are tabs in panels at the left, right and bottom, and a layout is a plain text file.
Imports System.Windows.Forms

Namespace ActiproSoftware.DockableWindow

    Public Class DWManager
        Inherits System.Windows.Forms.Control

        Public Event ActiveDocumentChanged As EventHandler
        Public Event DocumentWindowClosing As EventHandler(Of DWDocumentWindowEventArgs)
        Public Event DocumentWindowClosed As EventHandler(Of DWDocumentWindowEventArgs)
        Public Event DocumentContainerCloseButtonClicked As System.ComponentModel.CancelEventHandler
        Public Event ToolWindowActivated As EventHandler(Of DWToolWindowEventArgs)
        Public Event ToolWindowDeactivated As EventHandler(Of DWToolWindowEventArgs)
        Public Event GetToolWindowChild As EventHandler(Of DWGetChildEventArgs)
        Public Event LayoutLoaded As EventHandler

        Private m_Documents As New System.Collections.ObjectModel.Collection(Of DWDocumentWindow)
        Private m_ToolWindows As New DWToolWindowCollection
        Private m_ImageList As ImageList
        Private m_ActiveDocument As DWDocumentWindow
        Private m_Loading As Boolean
        Private workspace As New Panel
        Private documentTabs As New TabControl
        Private closeButton As New Button
        Private panels As New Dictionary(Of DockStyle, DockPanel)
        Private Shared sides() As DockStyle = {DockStyle.Left, DockStyle.Right, DockStyle.Bottom}

        Public Sub New()
            workspace.Text = "(workspace)"
            workspace.Dock = DockStyle.Fill
            documentTabs.Dock = DockStyle.Fill
            documentTabs.Visible = False
            AddHandler documentTabs.SelectedIndexChanged, AddressOf TabChanged
            closeButton.Text = "X"
            closeButton.FlatStyle = FlatStyle.Flat
            closeButton.BackColor = SystemColors.Control
            closeButton.Size = New Size(22, 22)
            closeButton.Visible = False
            AddHandler closeButton.Click, AddressOf CloseButtonClick
            AddHandler workspace.Resize, AddressOf WorkspaceResize
            workspace.Controls.Add(closeButton)
            workspace.Controls.Add(documentTabs)
            Controls.Add(workspace)
            ' Added last, docked first: the side panels go outside the bottom one.
            For Each side As DockStyle In New DockStyle() {DockStyle.Bottom, DockStyle.Right, DockStyle.Left}
                panels(side) = New DockPanel(Me, side)
            Next
        End Sub

        Public Property ImageList() As ImageList
            Get
                Return m_ImageList
            End Get
            Set(ByVal Value As ImageList)
                m_ImageList = Value
                documentTabs.ImageList = Value
                For Each p As DockPanel In panels.Values
                    p.Tabs.ImageList = Value
                Next
            End Set
        End Property

        Public ReadOnly Property Documents() As System.Collections.ObjectModel.Collection(Of DWDocumentWindow)
            Get
                Return m_Documents
            End Get
        End Property

        Public ReadOnly Property ToolWindows() As DWToolWindowCollection
            Get
                Return m_ToolWindows
            End Get
        End Property

        Public ReadOnly Property ActiveDocument() As DWDocumentWindow
            Get
                If documentTabs.SelectedTab Is Nothing Then Return Nothing
                Return CType(documentTabs.SelectedTab.Tag, DWDocumentWindow)
            End Get
        End Property

        Public Function CreateDocumentWindow(ByVal key As String, ByVal text As String, ByVal imageIndex As Integer, ByVal child As Control) As DWDocumentWindow
            Dim doc As New DWDocumentWindow(Me, key, text, imageIndex, child)
            m_Documents.Add(doc)
            ShowWindow(doc, False)
            Return doc
        End Function

        Public Function CreateToolWindow(ByVal key As String, ByVal text As String, ByVal imageIndex As Integer, ByVal child As Control) As DWToolWindow
            Dim tw As New DWToolWindow(Me, key, text, imageIndex, child)
            m_ToolWindows.Add(tw)
            ShowWindow(tw, False)
            Return tw
        End Function

        ' One tool window a line: Side;Key;ImageIndex;State;Text (State is Selected, Shown or Hidden;
        ' a tool window the file does not list is hidden),
        ' and one line a panel: Panel;Side;Size.
        Public Sub LoadLayoutFromFile(ByVal fileName As String)
            Dim lines() As String = System.IO.File.ReadAllLines(fileName)
            m_Loading = True
            Try
                For Each p As DockPanel In panels.Values
                    p.Tabs.TabPages.Clear()
                Next
                For Each line As String In lines
                    line = line.Trim()
                    If line.Length = 0 OrElse line.StartsWith("#") Then Continue For
                    Dim parts() As String = line.Split(New Char() {";"c}, 5)
                    If parts(0) = "Panel" Then
                        panels(CType([Enum].Parse(GetType(DockStyle), parts(1)), DockStyle)).PanelSize = CInt(parts(2))
                        Continue For
                    End If
                    Dim tw As DWToolWindow
                    Dim i As Integer = m_ToolWindows.IndexOf(parts(1))
                    If i >= 0 Then
                        tw = m_ToolWindows(i)
                        tw.Text = parts(4)
                        tw.ImageIndex = CInt(parts(2))
                    Else
                        Dim e As New DWGetChildEventArgs(parts(1))
                        RaiseEvent GetToolWindowChild(Me, e)
                        tw = New DWToolWindow(Me, parts(1), parts(4), CInt(parts(2)), e.Control)
                        m_ToolWindows.Add(tw)
                    End If
                    tw.Side = CType([Enum].Parse(GetType(DockStyle), parts(0)), DockStyle)
                    If parts(3) <> "Hidden" Then panels(tw.Side).Tabs.TabPages.Add(tw.Page)
                    If parts(3) = "Selected" Then panels(tw.Side).Tabs.SelectedTab = tw.Page
                Next
            Finally
                m_Loading = False
            End Try
            UpdateState()
            RaiseEvent LayoutLoaded(Me, EventArgs.Empty)
        End Sub

        Public Sub SaveLayoutToFile(ByVal fileName As String)
            Dim text As New System.Text.StringBuilder
            text.AppendLine("# Side;Key;ImageIndex;State;Text")
            For Each side As DockStyle In sides
                For Each page As TabPage In panels(side).Tabs.TabPages
                    Dim tw As DWToolWindow = CType(page.Tag, DWToolWindow)
                    text.AppendLine(LayoutLine(tw, IIf(page Is panels(side).Tabs.SelectedTab, "Selected", "Shown")))
                Next
            Next
            For Each tw As DWToolWindow In m_ToolWindows
                If Not tw.Shown Then text.AppendLine(LayoutLine(tw, "Hidden"))
            Next
            For Each side As DockStyle In sides
                text.AppendLine("Panel;" & side.ToString() & ";" & panels(side).PanelSize)
            Next
            System.IO.File.WriteAllText(fileName, text.ToString())
        End Sub

        Private Function LayoutLine(ByVal tw As DWToolWindow, ByVal state As String) As String
            Return tw.Side.ToString() & ";" & tw.Key & ";" & tw.ImageIndex & ";" & state & ";" & tw.Text
        End Function

        Friend Sub ShowWindow(ByVal window As DWWindowBase, ByVal selectIt As Boolean)
            Dim tabs As TabControl = documentTabs
            If TypeOf window Is DWToolWindow Then tabs = panels(CType(window, DWToolWindow).Side).Tabs
            If Not window.Page.Parent Is tabs Then tabs.TabPages.Add(window.Page)
            If selectIt OrElse tabs.SelectedTab Is Nothing Then tabs.SelectedTab = window.Page
            UpdateState()
        End Sub

        Friend Sub HideWindow(ByVal window As DWWindowBase)
            If window.Shown Then
                Dim tabs As TabControl = CType(window.Page.Parent, TabControl)
                tabs.TabPages.Remove(window.Page)
                ' Mono keeps the selected index after a remove without showing the page now at it; selecting it again shows it.
                Dim index As Integer = tabs.SelectedIndex
                Dim loading As Boolean = m_Loading
                m_Loading = True
                tabs.SelectedIndex = -1
                tabs.SelectedIndex = index
                m_Loading = loading
            End If
            UpdateState()
        End Sub

        Friend Sub CloseWindow(ByVal window As DWWindowBase)
            If TypeOf window Is DWDocumentWindow Then
                Dim e As New DWDocumentWindowEventArgs(CType(window, DWDocumentWindow))
                RaiseEvent DocumentWindowClosing(Me, e)
                m_Documents.Remove(e.DocumentWindow)
                HideWindow(window)
                RaiseEvent DocumentWindowClosed(Me, e)
                window.Page.Dispose()
            Else
                HideWindow(window)
                m_ToolWindows.Remove(CType(window, DWToolWindow))
            End If
        End Sub

        Friend Sub UpdateCaptions()
            For Each p As DockPanel In panels.Values
                p.UpdateCaption()
            Next
        End Sub

        ' Raises the events for every change of the shown windows since the last call.
        Private Sub UpdateState()
            Dim hasDocuments As Boolean = documentTabs.TabPages.Count > 0
            documentTabs.Visible = hasDocuments
            closeButton.Visible = hasDocuments
            For Each p As DockPanel In panels.Values
                p.UpdateState()
            Next
            Dim windows As New List(Of DWToolWindow)(m_ToolWindows)
            For Each tw As DWToolWindow In windows
                If tw.WasActive AndAlso Not tw.Active Then
                    tw.WasActive = False
                    RaiseEvent ToolWindowDeactivated(Me, New DWToolWindowEventArgs(tw))
                End If
            Next
            For Each tw As DWToolWindow In windows
                If Not tw.WasActive AndAlso tw.Active Then
                    tw.WasActive = True
                    RaiseEvent ToolWindowActivated(Me, New DWToolWindowEventArgs(tw))
                End If
            Next
            If Not ActiveDocument Is m_ActiveDocument Then
                m_ActiveDocument = ActiveDocument
                RaiseEvent ActiveDocumentChanged(Me, EventArgs.Empty)
            End If
        End Sub

        Private Sub TabChanged(ByVal sender As Object, ByVal e As EventArgs)
            If Not m_Loading Then UpdateState()
        End Sub

        Private Sub WorkspaceResize(ByVal sender As Object, ByVal e As EventArgs)
            closeButton.Left = workspace.ClientSize.Width - closeButton.Width
        End Sub

        Private Sub CloseButtonClick(ByVal sender As Object, ByVal e As EventArgs)
            Dim args As New System.ComponentModel.CancelEventArgs
            RaiseEvent DocumentContainerCloseButtonClicked(Me, args)
            If Not args.Cancel AndAlso Not ActiveDocument Is Nothing Then ActiveDocument.Close()
        End Sub

        ' A side or bottom panel: a caption with a hide button over the tabs of its tool windows.
        Private Class DockPanel
            Inherits Panel
            Friend Tabs As New TabControl
            Private splitter As New Splitter
            Private caption As New Label
            Private hideButton As New Button

            Public Sub New(ByVal manager As DWManager, ByVal side As DockStyle)
                Dock = side
                Visible = False
                PanelSize = IIf(side = DockStyle.Bottom, 150, 220)
                splitter.Dock = side
                splitter.Visible = False
                Tabs.Dock = DockStyle.Fill
                Tabs.Alignment = TabAlignment.Bottom
                AddHandler Tabs.SelectedIndexChanged, AddressOf manager.TabChanged
                caption.Dock = DockStyle.Top
                caption.Height = 22
                caption.TextAlign = ContentAlignment.MiddleLeft
                caption.BackColor = SystemColors.ActiveCaption
                caption.ForeColor = SystemColors.ActiveCaptionText
                hideButton.Text = "X"
                hideButton.FlatStyle = FlatStyle.Flat
                hideButton.BackColor = SystemColors.Control
                hideButton.ForeColor = SystemColors.ControlText
                hideButton.Dock = DockStyle.Right
                hideButton.Width = 22
                AddHandler hideButton.Click, AddressOf HideClick
                caption.Controls.Add(hideButton)
                Controls.Add(Tabs)
                Controls.Add(caption)
                manager.Controls.Add(splitter)
                manager.Controls.Add(Me)
            End Sub

            Friend Property PanelSize() As Integer
                Get
                    Return IIf(Dock = DockStyle.Bottom, Height, Width)
                End Get
                Set(ByVal Value As Integer)
                    If Dock = DockStyle.Bottom Then Height = Value Else Width = Value
                End Set
            End Property

            Friend Sub UpdateState()
                Dim hasWindows As Boolean = Tabs.TabPages.Count > 0
                ' For the same reason a panel first shows at the manager's size, not a hidden panel's default.
                If hasWindows AndAlso Not Visible Then
                    If Dock = DockStyle.Bottom Then Width = Parent.ClientSize.Width Else Height = Parent.ClientSize.Height
                End If
                Visible = hasWindows
                splitter.Visible = hasWindows
                UpdateCaption()
            End Sub

            Friend Sub UpdateCaption()
                If Tabs.SelectedTab Is Nothing Then caption.Text = "" Else caption.Text = Tabs.SelectedTab.Text
            End Sub

            Private Sub HideClick(ByVal sender As Object, ByVal e As EventArgs)
                If Not Tabs.SelectedTab Is Nothing Then CType(Tabs.SelectedTab.Tag, DWToolWindow).Hide()
            End Sub
        End Class

    End Class

End Namespace
