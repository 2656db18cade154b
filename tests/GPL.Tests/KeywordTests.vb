Imports System.IO
Imports GPL
Imports Xunit

Public Class KeywordTests
    ' ClassDef.pcs is read from the start folder, as 010_PEdit ships it beside the program.
    Private Shared Function LoadKeywords() As ArrayList
        ' This changes the current folder for the whole process, so ClassDef.pcs has to be copied
        ' beside the test assembly.
        Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
        Return New KeywordBrowser().GetKeywordList()
    End Function

    <Fact>
    Public Sub KeywordListReadsEachDefBlock()
        Dim keywords As ArrayList = LoadKeywords()
        ' Single also fails the test when more than one keyword carries the name Profile.Speed.
        Dim speed As Keyword = keywords.Cast(Of Keyword).Single(Function(k) k.Name = "Profile.Speed")
        Assert.Equal("Profile", speed.MemberOf)
        Assert.Equal("Speed", speed.Display)
        Assert.Equal(1, speed.ImageIndex)
        Assert.False(String.IsNullOrEmpty(speed.Description))
    End Sub

    <Fact>
    Public Sub ObjectBrowserPutsEachMemberUnderItsClass()
        ' Showing the host creates the browser's window handles before GPLActivate fills the tree,
        ' and Using disposes both at the end.
        Using host As New Form, browser As New ObjectBrowser
            host.Controls.Add(browser)
            host.Show()
            browser.GPLActivate(New ImageList, LoadKeywords(), "")
            Dim tree As TreeView = browser.tvObjects
            Dim location As TreeNode = tree.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Location")
            Assert.Contains(location.Nodes.Cast(Of TreeNode), Function(n) n.Text = "ZClearance")
            ' Members hang only under their class node, so no root node may carry a bare member
            ' name.
            Assert.DoesNotContain(tree.Nodes.Cast(Of TreeNode), Function(n) n.Text = "Speed")

            ' Setting SelectedNode raises the tree's selection events, and the assertion relies on
            ' them filling lblMember with the member's class.
            tree.SelectedNode = location.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Here")
            Assert.Equal("Member Of: Location", browser.lblMember.Text)
        End Using
    End Sub
End Class
