' Shows the call stack of a named thread in a list view, fetched through the Communications object
' that GPLActivate stores before any refresh. Each frame becomes one row holding frame number,
' project, process, process line, file, file line and frame size. Double-clicking a row or
' choosing the goto menu item raises GPLOpenAtLine with that row's project, file and file line.
' When the connection is not active, or on deactivation, the list is cleared and disabled.
Imports TcpGplEdit

Public Class GplStack

	Private GPL As Communications
	''' <summary>
	''' Blocks re-entrant refreshes: a call made while an update is running returns at once without
	''' refreshing.
	''' </summary>
	Private isUpdating As Boolean = False

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	Public Event GPLOpenAtLine(ByVal ProjectName As String, ByVal FileName As String, ByVal FileNumber As Integer)

	Public Sub GPLActivate(ByVal GplComm As Communications, ByVal ThreadName As String, ByVal isCon As Boolean)
		GPL = GplComm
		initControl(ThreadName)
	End Sub

	Public Sub GPLDeactivate()
		lvStack.Items.Clear()
		lvStack.Enabled = False
		tbMain.Enabled = False
	End Sub

	Public Sub GPLUpdateStack(ByVal ThreadName As String)
		' Is GPL connected?
		If Not GPL.IsActive Then Return
		If isUpdating Then Return
		isUpdating = True
		lvStack.BeginUpdate()
		' A failed request still ends the update, so the next refresh is not skipped.
		Try
			lvStack.Items.Clear()
			' A Nothing or empty thread name sends no request, so the list is left empty.
			If Not ThreadName Is Nothing AndAlso ThreadName.Length <> 0 Then
				Dim Stack As New Communications.StackObj
				Dim f As Integer
				Stack = GPL.StackShow(ThreadName, -1)
				' A negative status or no frame array leaves the list empty; the other arrays are
				' read with the same index f.
				If Stack.objStatusCode >= 0 AndAlso Not Stack.objFrameNumber Is Nothing Then
					For f = 0 To Stack.objFrameNumber.Length - 1
						Dim li As New ListViewItem
						li.Text = CStr(Stack.objFrameNumber(f))
						' Sub-items are added in this order so that columns 1, 4 and 5 hold
						' project, file and file line for the double-click handler.
						lvStack.Items.Add(li)
						li.SubItems.Add(Stack.objProjectName(f))
						li.SubItems.Add(Stack.objProcessName(f))
						li.SubItems.Add(CStr(Stack.objProcessLine(f)))
						li.SubItems.Add(Stack.objFileName(f))
						li.SubItems.Add(CStr(Stack.objFileLine(f)))
						li.SubItems.Add(CStr(Stack.objFrameSize(f)))
					Next
				End If
			End If
		Finally
			lvStack.EndUpdate()
			isUpdating = False
		End Try
	End Sub


	Public Sub GPLThreadClear()
		lvStack.Items.Clear()
	End Sub

	Private Sub initControl(ByVal ThreadName As String)
		If GPL.IsActive Then
			lvStack.Enabled = True
			tbMain.Enabled = True
			GPLUpdateStack(ThreadName)
		Else
			lvStack.Items.Clear()
			lvStack.Enabled = False
			tbMain.Enabled = False
		End If
	End Sub

	Private Sub tbMain_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbMain.ButtonClick
		Select Case e.Button.Tag
			Case "FileRefresh"
				GPLUpdateStack("")
		End Select
	End Sub

	Private Sub lvStack_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvStack.DoubleClick
		Dim li As ListViewItem
		Dim file As String, prj As String
		Dim line As Integer
		For Each li In lvStack.SelectedItems
			prj = li.SubItems(1).Text
			file = li.SubItems(4).Text
			' For a row "3, Proj, Main, 12, Main.gpl, 40, 8" this raises GPLOpenAtLine("Proj",
			' "Main.gpl", 40).
			line = CInt(li.SubItems(5).Text)
			RaiseEvent GPLOpenAtLine(prj, file, line)
		Next
	End Sub

	Private Sub gotoMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gotoMenuItem.Click
		' Reuses the double-click handler, which ignores its arguments.
		lvStack_DoubleClick(New Object, New EventArgs)
	End Sub
End Class
