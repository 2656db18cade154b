Imports Xunit
Public Class Explore
    Private Function Find(Of T As Control)(c As Control) As List(Of T)
        Dim l As New List(Of T)
        For Each k As Control In c.Controls
            If TypeOf k Is T Then l.Add(k)
            l.AddRange(Find(Of T)(k))
        Next
        Return l
    End Function
    <Fact> Public Sub Dialogs()
        Using ans As New ModalAnswerer()
            ans.OnDialog = Sub(f)
                               Try
                               If f.Text = "Open" Then
                                   Dim cb = Find(Of ComboBox)(f)
                                   For Each c In cb : IO.File.AppendAllText("/tmp/explore.log", vbLf & c.DropDownStyle) : Next
                                   cb.First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = "/tmp/pmcfg/Cfg1/robot01.pac"
                                   Find(Of Button)(f).First(Function(b) b.Text = "Open").PerformClick()
                               Else
                                   Dim tv = Find(Of TreeView)(f)(0)
                                   IO.File.AppendAllText("/tmp/explore.log", vbLf & "sel " & tv.SelectedNode?.Text)
                                   tv.SelectedNode.Expand()
                                   For Each n As TreeNode In tv.SelectedNode.Nodes : IO.File.AppendAllText("/tmp/explore.log", vbLf & " " & n.Text) : Next
                                   tv.SelectedNode = tv.SelectedNode.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Backup")
                                   Find(Of Button)(f).First(Function(b) b.Text = "OK").PerformClick()
                               End If
                               Catch ex As Exception
                               IO.File.AppendAllText("/tmp/explore.log", vbLf & ex.ToString)
                               f.DialogResult = DialogResult.Cancel
                               End Try
                           End Sub
            Dim o As New OpenFileDialog
            o.InitialDirectory = "/tmp"
            IO.File.AppendAllText("/tmp/explore.log", vbLf & o.ShowDialog() & " " & o.FileName)
            Dim fb As New FolderBrowserDialog
            fb.SelectedPath = "/tmp/pmcfg"
            IO.File.AppendAllText("/tmp/explore.log", vbLf & fb.ShowDialog() & " " & fb.SelectedPath)
        End Using
    End Sub
End Class
