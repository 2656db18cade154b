' Browses a list of Keyword entries as a tree and shows the selected entry's description, owner
' and help topic. GPLActivate must run first: it stores the image list, the keyword list and the
' application path in shared state, then clears the labels and builds the tree. Selecting a node
' looks its keyword up again in that list, fills the labels and keeps the help topic in the link's
' Tag. Clicking the link or double-clicking a child node opens that topic. GPLShowObject lets
' callers select a top-level object or one of its members by name.
Imports System.ComponentModel

Public Class ObjectBrowser

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub lblLinkHelp_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblLinkHelp.LinkClicked
        OpenLink()
    End Sub

    ''' <summary>
    ''' Opens the help file at the topic saved by the last selection, or at the welcome page if none
    ''' is set. In that case the help window opens first and the notice box follows it.
    ''' </summary>
    Private Sub OpenLink()
        Dim startPage As String
        Dim hpnav As System.Windows.Forms.HelpNavigator
        Dim ShowDefaultMessage As Boolean = False
        Dim ErrorMessage As String = "Direct help for this item does not exist.  " & _
        "However, you may search through the help system for similar matches."

        If lblLinkHelp.Tag Is Nothing Then
            startPage = "root\welcome.htm"
            ShowDefaultMessage = True
        Else
            startPage = CStr(lblLinkHelp.Tag)
        End If
        hpnav = System.Windows.Forms.HelpNavigator.Topic

        Help.ShowHelp(tvObjects, AppPath & "..\GDSshared\" & GPLhelpFile, hpnav, startPage)

        If ShowDefaultMessage Then
            MessageBox.Show(ErrorMessage, "No Help Found", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

    End Sub


    ''' <summary>
    ''' Finds the keyword matching the clicked node, ignoring case. A root node matches on Display
    ''' alone. A child node must also have MemberOf equal to its parent's text, so the same display
    ''' name can appear under different owners.
    ''' </summary>
    Private Sub tvObjects_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvObjects.AfterSelect

        Dim ObjectName As String = e.Node.Text
        Dim ParentObjectName As String

        If e.Node.Parent IsNot Nothing Then
            ParentObjectName = e.Node.Parent.Text()
        Else
            ParentObjectName = ""
        End If

        If ParentObjectName Is Nothing Then ParentObjectName = ""

        Dim KeywordArray As Keyword
        Dim FoundIt As Boolean = False


        For Each KeywordArray In GplClassObjects
            If ParentObjectName.Length = 0 Then
                If KeywordArray.Display.ToLower = ObjectName.ToLower Then
                    FoundIt = True
                    Exit For
                End If
            Else
                If ParentObjectName.ToLower = KeywordArray.MemberOf.ToLower AndAlso _
                    KeywordArray.Display.ToLower = ObjectName.ToLower Then
                    FoundIt = True
                    Exit For
                End If
            End If
        Next

        ' If nothing matches, the labels and the help Tag are cleared, so OpenLink falls back to
        ' the welcome page.
        If FoundIt Then
            lblDescription.Text = "Description: " & KeywordArray.Description
            lblDisplay.Text = KeywordArray.Display
            lblMember.Text = "Member Of: " & KeywordArray.MemberOf
            lblLinkHelp.Tag = KeywordArray.HelpLink

        Else
            lblDescription.Text = ""
            lblMember.Text = ""
            lblDisplay.Text = ""
            lblLinkHelp.Tag = Nothing
        End If

    End Sub

    Private Sub tvObjects_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvObjects.DoubleClick
        If tvObjects.SelectedNode Is Nothing Then Exit Sub
        ' Root nodes are ignored, so a double-click only opens help for member nodes.
        If tvObjects.SelectedNode.Parent Is Nothing Then Exit Sub

        OpenLink()
    End Sub

    'Needed functions
    Public Sub GPLActivate(ByVal il As ImageList, ByVal GPLClassArray As ArrayList, ByVal AppDirectory As String)
        tvObjects.ImageList = il
        GplClassObjects = GPLClassArray
        AppPath = AppDirectory
        initControl()
    End Sub

    Public Sub GPLOpenHelp()
        Dim startPage As String
        Dim hpnav As System.Windows.Forms.HelpNavigator

        startPage = "root\welcome.htm"
        hpnav = System.Windows.Forms.HelpNavigator.Topic
        Help.ShowHelp(tvObjects, AppPath & "..\GDSshared\" & GPLhelpFile, hpnav, startPage)

    End Sub

    ''' <summary>
    ''' Only top-level nodes are searched for ObjectName. An empty PropertyName collapses the tree
    ''' and expands that object. If the object or property is not found, the selection stays as it
    ''' was.
    ''' </summary>
    Public Sub GPLShowObject(ByVal ObjectName As String, ByVal PropertyName As String)
        Dim ObjectNode As TreeNode
        Dim PropertyNode As TreeNode
        Dim TempArray() As String

        For Each ObjectNode In tvObjects.Nodes
            If ObjectNode.Text.ToLower = ObjectName.ToLower Then
                If PropertyName.Length = 0 Then
                    tvObjects.CollapseAll()
                    tvObjects.SelectedNode = ObjectNode
                    ObjectNode.Expand()
                    ObjectNode.EnsureVisible()
                    Exit Sub
                Else
                    For Each PropertyNode In ObjectNode.Nodes
                        ' Only the leading name of the member text is compared. For example,
                        ' "Width = 10" or "Width(x)" splits to "Width", which matches PropertyName
                        ' "width".
                        TempArray = PropertyNode.Text.Split(New Char() {"="c, " "c, "("c})
                        If TempArray.Length > 0 AndAlso TempArray(0).ToLower = PropertyName.ToLower Then
                            tvObjects.SelectedNode = PropertyNode
                            PropertyNode.EnsureVisible()
                            Exit Sub
                        End If
                    Next
                End If
            End If
        Next
    End Sub

    Public Sub GPLDeactivate()

    End Sub

    ''' <summary>
    ''' The labels are cleared because the rebuild drops the previous selection.
    ''' </summary>
    Private Sub initControl()
        'Call a function to initialize the browser
        lblDescription.Text = ""
        lblDisplay.Text = ""
        lblMember.Text = ""

        InitTreeview()
    End Sub

    ''' <summary>
    ''' Builds the tree in list order, so an owner must come before its members. Each member is
    ''' attached under the first node whose Tag (the owner's Output) matches its MemberOf. Entries
    ''' with Hidden = 2 are skipped. An entry whose owner is not found becomes a root only if its
    ''' Output is non-empty. Otherwise it is dropped.
    ''' </summary>
    Private Sub InitTreeview()

        tvObjects.Nodes.Clear()
        Dim KeywordArray As Keyword
        Dim objNode As TreeNode
        Dim ReturnNode As TreeNode

        Try
            For Each KeywordArray In GplClassObjects
                If KeywordArray.Hidden <> 2 Then
                    objNode = New TreeNode
                    objNode.ImageIndex = KeywordArray.ImageIndex
                    objNode.SelectedImageIndex = KeywordArray.ImageIndex
                    objNode.Text = KeywordArray.Display
                    objNode.Tag = KeywordArray.Output

                    'set references here
                    ReturnNode = Me.GetReferenceTo(KeywordArray.MemberOf, tvObjects.Nodes)
                    If ReturnNode IsNot Nothing Then
                        ReturnNode.Nodes.Add(objNode)
                    ElseIf KeywordArray.Output.Length > 0 Then
                        tvObjects.Nodes.Add(objNode)
                    End If
                End If
            Next

        Catch ex As Exception
            ' Any exception ends the build early, leaving only the nodes added before the error.
            MessageBox.Show(ex.Message, "Error Initializing TreeView", MessageBoxButtons.OK)
        End Try

    End Sub


    ''' <summary>
    ''' Depth-first search of the whole subtree, comparing each node's Tag to NodeName without
    ''' regard to case. The first match in tree order wins. If no node matches, the function ends
    ''' without a Return and gives Nothing.
    ''' </summary>
    Private Function GetReferenceTo(ByVal NodeName As String, _
                         ByRef Nodes As System.Windows.Forms.TreeNodeCollection) _
                         As System.Windows.Forms.TreeNode

        For Each ChildNode As System.Windows.Forms.TreeNode In Nodes
            If ChildNode.Tag.ToLower() = NodeName.ToLower() Then
                Return ChildNode
            ElseIf ChildNode.Nodes.Count > 0 Then
                ChildNode = GetReferenceTo(NodeName:=NodeName, _
                                           Nodes:=ChildNode.Nodes)
                If ChildNode IsNot Nothing Then
                    ' The node we're looking for is in this collection.
                    Return ChildNode
                End If
            End If
        Next

    End Function
End Class
