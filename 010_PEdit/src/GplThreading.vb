' A user control that lists the controller's threads in a ListView and reads their status through
' the Communications object passed to GPLActivate, which must be called before any update or
' refresh because those methods read GPL. refreshThreads clears the list and rebuilds it by first
' asking ThreadShow for the list of names and then calling ThreadShow once per name.
' GPLUpdateThread replaces just one row. Selecting a row triggers that single-row update.
' Double-clicking a row, or using the goto menu item, raises GPLOpenAtLine with the row's project,
' file and line columns.
Imports TcpGplEdit

Public Class GplThreading

    'Constructors
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    'Public Events
    Public Event GPLOpenAtLine(ByVal ProjectName As String, ByVal FileName As String, ByVal FileNumber As Integer)

    'Private Data
    Dim GPL As TcpGplEdit.Communications
    ''' <summary>
    ''' Set while GPLUpdateThread is rebuilding a row. Removing or selecting rows raises
    ''' SelectedIndexChanged, which calls GPLUpdateThread again, so this flag makes those nested
    ''' calls return at once.
    ''' </summary>
    Dim isUpdating As Boolean = False

    '*******************************************
    '
    'Public Interface to GplEdit
    '
    '*******************************************
    Public Sub GPLActivate(ByVal GplComm As TcpGplEdit.Communications, ByVal isCon As Boolean)
        ' Keeps the connection for every later call; initControl then enables and fills the list,
        ' or clears and disables it, depending on IsActive.
        GPL = GplComm
        initControl()
    End Sub

    Public Sub GPLDeactivate()
        lvThreads.Items.Clear()
        lvThreads.Enabled = False
        tbMain.Enabled = False
    End Sub

    Public Sub GPLUpdateThread(ByVal ThreadName As String)
        If (GPL.IsActive = False) Then Exit Sub
        If (isUpdating) Then Exit Sub

        isUpdating = True

        lvThreads.BeginUpdate()
        ' A failed request still ends the update, so the next update is not skipped.
        Try
            Dim lvItem As ListViewItem
            Dim tss As New TcpGplEdit.Communications.ThreadStatusObj

            tss = GPL.ThreadShow(ThreadName)

            ' A negative status code means the request failed, and the list is left exactly as it
            ' was.
            If (tss.objStatusCode >= 0) Then
                Dim blnFound As Boolean = False
                ' Names are matched without regard to case, and only the first matching row is
                ' removed.
                For Each lvItem In lvThreads.Items
                    If (lvItem.Text.ToLower = ThreadName.ToLower) Then
                        blnFound = True
                        lvItem.Remove()
                        Exit For
                    End If
                Next

                ' Columns are added in the order name, state, "status, text", project, file, line.
                ' refreshThreads uses the same order, and the double-click handler reads them back
                ' as indexes 3, 4 and 5.
                lvItem = New ListViewItem
                lvItem.Text = tss.objThreadName
                lvThreads.Items.Add(lvItem)
                lvItem.SubItems.Add(tss.objThreadState.ToString)
                lvItem.SubItems.Add(tss.objThreadStatus & ", " & tss.objThreadStatusString)
                lvItem.SubItems.Add(tss.objProjectName)
                lvItem.SubItems.Add(tss.objFileName)
                lvItem.SubItems.Add(tss.objLineNumber)
                ' A thread that already had a row comes back selected, so refreshing the selected
                ' thread keeps it highlighted. The SelectedIndexChanged this raises hits
                ' isUpdating and returns.
                lvItem.Selected = blnFound
                ' The new row was appended at the end, so sorting puts it back into place.
                lvThreads.Sort()
            End If
        Finally
            lvThreads.EndUpdate()
            isUpdating = False
        End Try
    End Sub

    Public Sub GPLThreadRemoved()
        MessageBox.Show("Not Implemented")
    End Sub

    Public Sub GPLRefreshThreads()
        refreshThreads()
    End Sub

    '*******************************************
    '
    'Private Methods
    '
    '*******************************************
    Private Sub initControl()
        If (GPL.IsActive) Then
            lvThreads.Enabled = True
            tbMain.Enabled = True
            refreshThreads()
        Else
            lvThreads.Items.Clear()
            lvThreads.Enabled = False
            tbMain.Enabled = False
        End If
    End Sub

    Private Sub refreshThreads()
        Try
            Dim tss As New TcpGplEdit.Communications.ThreadStatusObj
            ' Passing an empty name is used here to get objThreadList, the names looped over
            ' below.
            tss = GPL.ThreadShow("")

            ' The list is cleared only after the first request succeeds, so if that request
            ' throws, the old rows stay on screen.
            lvThreads.Items.Clear()

            Dim tName As String
            Dim lvItem As ListViewItem
            Dim tmpTss As TcpGplEdit.Communications.ThreadStatusObj
            For Each tName In tss.objThreadList
                If (tName Is Nothing = False) Then
                    tmpTss = New TcpGplEdit.Communications.ThreadStatusObj
                    tmpTss = GPL.ThreadShow(tName)

                    lvItem = New ListViewItem
                    lvItem.Text = tmpTss.objThreadName
                    lvThreads.Items.Add(lvItem)
                    lvItem.SubItems.Add(tmpTss.objThreadState.ToString)
                    lvItem.SubItems.Add(tmpTss.objThreadStatus & ", " & tmpTss.objThreadStatusString)
                    lvItem.SubItems.Add(tmpTss.objProjectName)
                    lvItem.SubItems.Add(tmpTss.objFileName)
                    lvItem.SubItems.Add(tmpTss.objLineNumber)

                    ' Rows are colored by state, and any state not listed keeps the default
                    ' background. Rows rebuilt by GPLUpdateThread get no color.
                    Select Case tmpTss.objThreadState
                        Case TcpGplEdit.Communications.ThreadStatusObj.ThreadState.Dead
                            'error
                            lvItem.BackColor = Color.White

                        Case TcpGplEdit.Communications.ThreadStatusObj.ThreadState.KeyDelay
                            'update lite
                            lvItem.BackColor = Color.Yellow

                        Case TcpGplEdit.Communications.ThreadStatusObj.ThreadState.Running
                            'working
                            lvItem.BackColor = Color.LightGreen

                        Case TcpGplEdit.Communications.ThreadStatusObj.ThreadState.Stopped
                            'stopped
                            lvItem.BackColor = Color.Red

                    End Select

                End If
            Next
        Catch eX As Exception
            ' A failure partway through leaves the rows added so far and is only written to the
            ' console.
            Console.WriteLine(eX.Message & " refreshThreads Error")
        End Try
    End Sub

    '*******************************************
    '
    'Component Methods
    '
    '*******************************************
    Private Sub tbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbMain.ButtonClick
        If (e.Button.Tag = "FileRefresh") Then
            refreshThreads()
        End If
    End Sub

    Private Sub lvThreads_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvThreads.SelectedIndexChanged
        ' Only the first selected row is updated.
        If lvThreads.SelectedItems.Count > 0 Then GPLUpdateThread(lvThreads.SelectedItems(0).Text)
    End Sub

    Private Sub lvThreads_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvThreads.DoubleClick
        Dim lvItem As ListViewItem
        ' One GPLOpenAtLine event is raised for each selected row.
        For Each lvItem In lvThreads.SelectedItems
            Dim projName As String = lvItem.SubItems(3).Text
            Dim fileName As String = lvItem.SubItems(4).Text
            ' CInt throws if the line column is not numeric.
            Dim lineNum As Integer = CInt(lvItem.SubItems(5).Text)
            RaiseEvent GPLOpenAtLine(projName, fileName, lineNum)
        Next
    End Sub

    Private Sub gotoMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles gotoMenuItem.Click
        ' Reuses the double-click handler; it ignores its sender and event arguments, so dummy
        ' ones are passed.
        Call lvThreads_DoubleClick(New Object, New EventArgs)
    End Sub

End Class
