' Handles the main form's project, cache and debug events, and runs the steps for connecting,
' compiling, running, debugging, and saving the window layout. The project and thread combo boxes
' hold the shared selection. Their item text carries a name plus an optional status after a "-",
' and most handlers read the name back through GetSelectedName. Compile, run, thread and variable
' requests go to the controller through GPLCOMM or gComm, and the results are posted to the
' information window. CacheAddFile and CacheReturnPublicObjects fill Globals.ProjectCache with the
' public declarations found in each project file. They tokenize the source with a SyntaxEditor
' that uses the GPL language definition. The layout is restored from the last saved file at load
' and written back at close.
Imports System.ComponentModel

Imports System.ComponentModel.Design.ObjectSelectorEditor

Imports System.IO

Imports System.Threading

Imports ActiproSoftware.DockableWindow
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.Shared
Imports ActiproSoftware.WinUICore


Imports TcpGplEdit

Imports SHDocVw

Imports SplashScreen.SplashScreen

Imports Pproject

Imports Pftp

Partial Public Class pEdit
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
#End Region

	''' <summary>
	''' The project list is refreshed before the selection so that SelectComboBoxName searches the
	''' current items; if the name is not found, the selection stays as it was but the combo
	''' background is reset to white.
	''' </summary>
	Private Sub plSelectProjectEvent(ByVal ProjectName As String)
		UpdateProjectList()

		'select project in cbProject
		SelectComboBoxName(cbLoadedProject, ProjectName)
		UpdateDebugToolBar()

	End Sub

	'Called when a project is being forced to unload locally
	'This occurs when a new file is being downloaded from remote to local
	Private Sub plProjectUnloaded(ByVal Projectname As String)
		Dim ProjectModel As String
		Dim CurrentModel As String
		Dim OldIndex As Integer

		' The selection is cleared only when the unloaded project is the one selected, compared
		' case-insensitively; other unloads leave the combo alone.
		ProjectModel = GetSelectedName(cbLoadedProject.SelectedItem)

		If ProjectModel.ToLower = Projectname.ToLower Then

			cbLoadedProject.SelectedItem = ""
			UpdateProjectList()
		End If

	End Sub

	''' <summary>
	''' The new primary project and history are written to preferences at once, so they persist even
	''' if the application does not close normally.
	''' </summary>
	Private Sub plProjectHistory(ByVal PrimaryProject As String, ByVal PrjHistory() As String)
		Globals.projectFolder = PrimaryProject
		Globals.projectFolderHistory = PrjHistory
		ProjectModuleMain.SavePreferences(Globals.FilePreferences)
	End Sub

#Region " Debug Macros and Variables "

	''' <summary>
	''' Looks up the cached entry by project name, path and origin. With no entry, a new one is
	''' created holding ObjectFile, and the project's other files are fetched and parsed. With an
	''' existing entry, only the matching component is replaced or appended. The fileCache panel
	''' shows progress and is cleared at the end.
	''' </summary>
	Private Sub CacheAddFile(ByVal ObjectFile As Globals.CacheObjectList, ByVal FileTrack As Globals.GPLTrackItem, ByVal ProjectList() As String)
		Dim ProjectName As String
		Dim ProjectPath As String
		Dim ProjectData As String
		Dim ProjectRef As Globals.CacheProjectList
		Dim FileName As String
		Dim FilePath As String
		Dim NewList As Globals.CacheProjectList
		Dim ObjectList As Globals.CacheObjectList
		Dim ObjectUpdated As Boolean

		ProjectName = GetProjectName(FileTrack.Path)
		ProjectPath = GetProjectPath(FileTrack.Path)

		ProjectRef = New Globals.CacheProjectList
		ProjectRef = Globals.CacheGetReference(ProjectName, ProjectPath, FileTrack.OriginIs)

		If ProjectRef Is Nothing Then

			fileCache.Text = "Caching: " & ProjectName

			' The status icon depends on the origin group (flash, local or memory); any other
			' origin leaves the icon unchanged.
			Select Case FileTrack.OriginIs
				Case Resource.CFileFlash, Resource.PFileFlash, Resource.RemoteFlash
					fileCache.Icon = New Icon(GPLAppPath & "di_flash.ico")
				Case Resource.CFileLocal, Resource.PFileLocal, Resource.PClocal
					fileCache.Icon = New Icon(GPLAppPath & "di_local.ico")
				Case Resource.CFileMemory, Resource.PFileMemory, Resource.RemoteMemory
					fileCache.Icon = New Icon(GPLAppPath & "di_memory.ico")
			End Select

			ProjectRef = New Globals.CacheProjectList
			ProjectRef.ProjectName = ProjectName
			ProjectRef.ProjectPath = ProjectPath
			ProjectRef.ProjectType = FileTrack.OriginIs
			' ObjectFile is added first, and the loop below skips the file with the same name, so
			' the file being cached is not fetched and parsed a second time.
			ProjectRef.ProjectComponents.Add(ObjectFile)
			Globals.ProjectCache.Add(ProjectRef)

			If Not ProjectList Is Nothing Then
				For Each FileName In ProjectList

					fileCache.Text = "Caching: " & FileName

					If FileName.ToLower <> FileTrack.FileName.ToLower Then
						' When the project window is not active, the other project files are not
						' fetched; only ObjectFile is cached for the new entry.
						If twProject.Active Then

							' Local origins join with a backslash and all others with a forward
							' slash, e.g. "prj" and "a.gpl" give "prj\a.gpl" locally and
							' "prj/a.gpl" remotely.
							Select Case FileTrack.OriginIs
								Case Resource.CFileLocal, Resource.PFileLocal, Resource.PClocal
									FilePath = ProjectPath & "\" & FileName
								Case Else
									FilePath = ProjectPath & "/" & FileName
							End Select

							'get the file data for non selected files
							ProjectData = plProject.GPLGetFile(FileTrack.OriginIs, FilePath)

							' Each fetched file is stored with the same control type and origin as
							' the tracked file, and only its public declarations are kept.
							ObjectList = New Globals.CacheObjectList
							ObjectList.GPLObject = CacheReturnPublicObjects(ProjectData)
							ObjectList.FileName = FileName
							ObjectList.ControlType = FileTrack.ControlType
							ObjectList.OriginIs = FileTrack.OriginIs
							ObjectList.Path = FilePath

							ProjectRef.ProjectComponents.Add(ObjectList)

						Else
							'closed so only get opened files
						End If
					End If
				Next
			End If
		Else
			'Update Project Files

			'Check to see if object is there origin and update that object

			ObjectUpdated = False

			' The first component whose file name and path both match, ignoring case, has its
			' object list replaced; if none matches, ObjectFile is appended.
			For Each ObjectList In ProjectRef.ProjectComponents

				If ObjectList.FileName.ToLower = ObjectFile.FileName.ToLower _
				 AndAlso ObjectList.Path.ToLower = ObjectFile.Path.ToLower Then

					ObjectList.GPLObject = ObjectFile.GPLObject

					ObjectUpdated = True

					Exit For
				End If
			Next

			If ObjectUpdated = False Then _
			 ProjectRef.ProjectComponents.Add(ObjectFile)

		End If

		' Cleared on every path so the status panel does not keep the last file name.
		fileCache.Text = ""
		fileCache.Icon = Nothing

	End Sub

	''' <summary>
	''' Scans GPL source for declarations that start with "public" and returns them as
	''' CacheObjectDef items holding name, type text and offset. Sub and Function entries store the
	''' negated start offset of the "public" token and the whole declaration line as their type.
	''' Variable entries store the variable's own positive offset and its As type.
	''' </summary>
	Private Function CacheReturnPublicObjects(ByVal fData As String) As ArrayList
		Dim ObjectNames() As String
		Dim ObjectOffset() As Integer
		Dim ObjectType() As String
		Dim ID As Integer
		Dim I As Integer
		Dim GPLTokenizer As New SyntaxEditor
		Dim LanguageFile As String
		Dim PubObjStat As Color
		Dim GplStream As TokenStream
		Dim ObjectList As New ArrayList
		Dim EndId As Integer
		Dim CurrentToken As ActiproSoftware.SyntaxEditor.Token
		Dim TokenKey As String
		Dim EndPos As Integer
		Dim ObjectItem As Globals.CacheObjectDef
		Dim I2 As Integer
		Dim AddOn As String
		Dim CacheOnly As Boolean

		LanguageFile = GPLAppPath & languagePath & "GPL"

		'configure language auto completion
		GPLTokenizer.Document.LoadLanguageFromXml(LanguageFile & ".xml", 0)
		' A separate editor instance is loaded with the language definition and the text, so
		' tokenizing does not touch any open editor.
		GPLTokenizer.Document.Text = fData

		GplStream = GPLTokenizer.Document.GetTokenStream(0)

		' Reading stops once the stream position reaches the index of the last token.
		EndId = GPLTokenizer.Document.Tokens.Count - 1

		'loop through the code document working with the language token definitions.
		While GplStream.Position < EndId

			CurrentToken = GplStream.Read
			' ID restarts at -1 for each top-level token, so the arrays collect only one
			' declaration at a time.
			ID = -1

			TokenKey = CurrentToken.Key

			Select Case TokenKey
				' Identifiers, and Sub or Function words without a preceding "public", are not
				' cached; the latter are only written to the console.
				Case "IdentifierToken", "NativeTypeToken"
				Case "SubReservedWordToken", "FunctionReservedWordToken"
					Console.WriteLine(CurrentToken.Text)
				Case "ReservedWordToken"
					If CurrentToken.Text.ToLower = "public" Then
						' The offset of the "public" word is kept so a procedure entry points at
						' the start of its declaration.
						EndPos = CurrentToken.StartOffset
						I = GplStream.Position
						While GplStream.Position < EndId
							CurrentToken = GplStream.Read

							Select Case CurrentToken.Key
								Case "SubReservedWordToken", "FunctionReservedWordToken"
									ID = ID + 1
									ReDim Preserve ObjectNames(ID)
									ReDim Preserve ObjectType(ID)
									ReDim Preserve ObjectOffset(ID)

									AddOn = "Public " & CurrentToken.Text

									' For example, "Public Function Foo(x As Integer) As String"
									' at offset 120 gives name "Foo", offset -120 and type "Public
									' Function Foo(x As Integer) As String".
									ObjectOffset(ID) = EndPos * -1
									While GplStream.Position < EndId
										' get type and name
										CurrentToken = GplStream.Read

										Select Case CurrentToken.Key
											Case "IdentifierToken"
												ObjectNames(ID) = CurrentToken.Text

												AddOn = AddOn & CurrentToken.Text

												While GplStream.Position < EndId
													CurrentToken = GplStream.Read

													Select Case CurrentToken.Key
														' The type text ends at the end of the line, at a
														' comment or at the end of the document, so a
														' trailing comment is not included.
														Case "LineTerminatorToken", "CommentDefaultToken", "EndOfDocumentToken"
															ObjectType(ID) = AddOn
															GoTo NextToken
													End Select
													AddOn = AddOn & CurrentToken.Text
												End While
											' A line that ends before any identifier jumps out
											' with that entry's name unset; the NextToken block
											' only emits entries when the first name is set.
											Case "LineTerminatorToken"
												GoTo NextToken
											Case Else
												AddOn = AddOn & CurrentToken.Text
										End Select
									End While
								Case "WhitespaceToken"
								' Any other token after "public" starts a variable; "Public a, b
								' As Integer" yields entries "a" and "b", each with type
								' "Integer".
								Case Else
									ID = ID + 1
									ReDim Preserve ObjectNames(ID)
									ReDim Preserve ObjectType(ID)
									ReDim Preserve ObjectOffset(ID)

									ObjectNames(ID) = CurrentToken.Text
									ObjectOffset(ID) = CurrentToken.StartOffset

									While GplStream.Position < EndId
										CurrentToken = GplStream.Read

										' "As" is matched case-insensitively, and the first
										' identifier, native type or class name after it becomes
										' the type of every entry collected so far. This is how
										' names in a comma list share one type.
										If CurrentToken.Text.ToLower = "as" Then
											While GplStream.Position < EndId
												CurrentToken = GplStream.Read

												Select Case CurrentToken.Key
													Case "IdentifierToken", "NativeTypeToken", "ClassNameToken"
														For I2 = ID To 0 Step -1
															ObjectType(I2) = CurrentToken.Text
														Next
														GoTo NextToken
												End Select
											End While
										End If

										' A comma ends the scan for this name, and the outer loop
										' picks up the next name in the list.
										If CurrentToken.Text.ToLower = "," Then Exit While
									End While
							End Select
						End While
					End If
			End Select

NextToken:
			' Runs after every top-level token, but the arrays are only filled after a public
			' declaration. They are reset after emitting so each declaration is added to the list
			' once.
			If ObjectNames Is Nothing = False AndAlso ObjectNames(0) Is Nothing = False Then

				For I = 0 To ObjectNames.Length - 1
					ObjectItem = New Globals.CacheObjectDef
					ObjectItem.ObjectName = ObjectNames(I)
					ObjectItem.ObjectType = ObjectType(I)
					ObjectItem.ObjectOffset = ObjectOffset(I)
					ObjectList.Add(ObjectItem)
				Next

				ObjectNames = Nothing
				ObjectType = Nothing
				ObjectOffset = Nothing
			End If

		End While

		' The tokenizer editor is created per call, so it is disposed here.
		GPLTokenizer.Dispose()
		Return ObjectList
	End Function

	Private Sub GPLOpenEvalEvent(ByVal Selection As String)
		' The evaluation window is shown, owned by this form, only if it is hidden; the selection
		' is passed to it either way.
		If plDebugEval.Visible = False Then
			plDebugEval.Owner = Me
			plDebugEval.Show()
		End If

		plDebugEval.GPLInitSelect(Selection)
	End Sub


#End Region

#Region " Debug Routines "

	''' <summary>
	''' The result is returned through EvalResults. With no thread selected, it is a usage message.
	''' On a non-negative status, it is the concatenation of all non-null value parts, each passed
	''' through CheckForInvalidChar with the given mode. Otherwise, it is the controller's status
	''' description.
	''' </summary>
	Private Sub GPLDebugEvalEvent(ByVal EvalItem As String, ByVal mode As Integer, ByRef EvalResults As String)
		Dim ThreadName As String
		Dim ThreadId As Integer
		Dim I As Integer
		Dim RetVar As TcpGplEdit.Communications.VariableObj
		Dim PartValue As String

		ThreadName = GetSelectedName(cbThreads.SelectedItem)
		RetVar = New TcpGplEdit.Communications.VariableObj

		If ThreadName.Length = 0 Then
			EvalResults = "Must be in debug mode with a thread selected before" & vbNewLine
			EvalResults = EvalResults & "evaluations work."
			Exit Sub
		Else
			RetVar = gComm.VariableShow(ThreadName, EvalItem, 0)

			If RetVar.objStatusCode >= 0 Then
				For I = 0 To RetVar.objVariableValue.Length - 1
					If RetVar.objVariableValue(I) Is Nothing = False Then
						PartValue = PartValue & CheckForInvalidChar(RetVar.objVariableValue(I), mode)
					End If
				Next
				EvalResults = PartValue
			Else
				EvalResults = RetVar.objStatusDesc
			End If
		End If

	End Sub

	Private Sub plOpenFileAtEvent(ByVal ProjectName As String, ByVal FileName As String, ByVal FileLine As Integer)
		debugOpenDebugger(ProjectName, FileName, FileLine)
	End Sub

	''' <summary>
	''' Forwards to the web operator menu handler with empty sender and arguments.
	''' </summary>
	Private Sub PlPromptActiveEvent()
		Dim e As EventArgs
		Dim o As Object

		WebOperatorMenuItem_Click(o, e)
	End Sub

	Private Sub fileConnectMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fileConnectMenuItem.Click
		Dim dlg As New dlgConnect
		Dim Results As DialogResult

		dlg.Owner = Me

		' The dialog repeats until the connection succeeds or is cancelled. Yes tries to connect,
		' and OK opens preferences and shows the dialog again. The connection state and IP address
		' are refreshed on each pass so the dialog reflects any changes.
		While True
			IsConnected = GPLCOMM.IsActive

			dlg.GPLIpAddress = IpAddress

			Results = dlg.ShowDialog

			Select Case Results
				Case DialogResult.Yes
					ExecuteAppAction(AppAction.FileConnect)

					If GPLCOMM.IsActive Then
						Exit While
					Else
						'connected failed
					End If
				Case DialogResult.OK
					ExecuteAppAction(AppAction.FilePreferences)
				Case Else
					'cancel
					Exit While
			End Select
		End While
		' The dialog is disposed after the loop because ShowDialog does not dispose it.
		dlg.Dispose()
		UpdateDebugToolBar()
	End Sub

	Private Sub fileDisconnectMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fileDisconnectMenuItem.Click
		ExecuteAppAction(AppAction.FileDisconnect)
		UpdateDebugToolBar()
	End Sub

	''' <summary>
	''' On failure an error is shown and the current layout stays in place.
	''' </summary>
	Private Sub LoadLayout(ByVal PathFile As String)
		Try
			DWM.LoadLayoutFromFile(PathFile)
		Catch ex As Exception
			MessageBox.Show(ex.Message, "Failed Loading Layout", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub

	Private Sub pEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim Path As String

		' A saved width of 300 or less is treated as unset, and the default size is used instead.
		If Globals.WinLastWidth > 300 Then
			Me.Width = Globals.WinLastWidth
			Me.Height = Globals.WinLastHeight
		Else
			Me.Width = Globals.WinDefWidth
			Me.Height = Globals.WinDefHeight
		End If
		Globals.WinIgnoreSize = False

		If Not SplashForm Is Nothing Then SplashForm.Owner = Me
		TimerSplash.Enabled = True

		' The last saved layout is tried first, with the default layout as a fallback; an error is
		' shown only if both fail.
		Try
			Path = GPLAppPath & GPLlayoutFolder & GPLLayoutLast
			DWM.LoadLayoutFromFile(Path)
		Catch ex As Exception
			Try
				Path = GPLAppPath & GPLlayoutFolder & GPLlayoutDefault
				DWM.LoadLayoutFromFile(Path)
			Catch ex2 As Exception
				MessageBox.Show(ex2.Message, "Failed Loading Layout", MessageBoxButtons.OK, MessageBoxIcon.Error)
			End Try
		End Try
	End Sub

	Private Sub pEdit_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		Dim Path As String
		Dim CreateNew As Boolean
		Dim Ans As DialogResult

		Try
			' Layout and preferences are saved only when GDE_Activated is set.
			If GDE_Activated Then
				Path = GPLAppPath & GPLlayoutFolder & GPLLayoutLast
				DWM.SaveLayoutToFile(Path)
				SavePreferences(FilePreferences)
			End If

			' Closing goes on only if ClearAllEditors leaves CreateNew True; otherwise the close
			' is cancelled before disconnecting.
			CreateNew = False
			ClearAllEditors(CreateNew)

			If Not CreateNew Then
				'abort closing
				e.Cancel = True
				Exit Sub
			End If

			' Exceptions are swallowed, and because e.Cancel is not set then, the form still
			' closes.
			If IsConnected Then GPLCOMM.DisConnect()
		Catch ex As Exception
		End Try
	End Sub

	Private Sub toolConfigMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolConfigMenuItem.Click
		CreateWebBrowserDocument()
	End Sub

	Private Sub fileSetIpMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fileSetIpMenuItem.Click
		ExecuteAppAction(AppAction.FileSetIp)
	End Sub

	Private Sub DWM_DocumentWindowClosed(ByVal sender As Object, ByVal e As ActiproSoftware.DockableWindow.DWDocumentWindowEventArgs) Handles DWM.DocumentWindowClosed
	End Sub

	Private Sub helpContentsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles helpContentsMenuItem.Click
		ExecuteAppAction(AppAction.HelpContents)
	End Sub

	Private Sub FilePreferecesMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreferecnesMenuItem.Click
		ExecuteAppAction(AppAction.FilePreferences)
	End Sub

	''' <summary>
	''' If the selected thread has the project's name and it is paused, the run is
	''' continued. Otherwise running threads are stopped, memory files are saved, and the
	''' project is compiled and then run.
	''' </summary>
	Private Sub StartProject(ByVal CompileOnly As Boolean, ByVal Break As Boolean)
		Dim SelProject As String
		Dim CmdResp As TcpGplEdit.Communications.CmdStatus
		Dim SelThread As String
		Dim ProjectName As String
		Dim ProjectsThreadStatus() As TcpGplEdit.Communications.ThreadStatusObj.ThreadState
		Dim ProjectsThreadList() As String
		Dim M As String
		Dim CurProjectThreadstatus As TcpGplEdit.Communications.ThreadStatusObj
		Dim I As Integer
		Dim Info As String

		Try
			SelProject = GetSelectedName(cbLoadedProject.SelectedItem)

			' A null or empty selection both stop with the same error.
			If SelProject Is Nothing Then
				MessageBox.Show("No project has been selected", "Project Selection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
				Exit Sub
			ElseIf SelProject.Length = 0 Then
				MessageBox.Show("No project has been selected", "Project Selection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
				Exit Sub
			End If

			If SelProject.Length > 0 Then
				SelThread = GetSelectedName(cbThreads.SelectedItem)
				ProjectName = GetSelectedName(cbLoadedProject.SelectedItem)
				' The thread combo uses the project name as the thread name, so a match (ignoring
				' case) means this project already has a thread to continue.
				If SelThread.Length > 0 And SelThread.ToLower = ProjectName.ToLower Then

					CurProjectThreadstatus = GetThreadObject(False, SelThread)
					If CurProjectThreadstatus.objThreadState = TcpGplEdit.Communications.ThreadStatusObj.ThreadState.Paused Then
						'thread is paused do a continue
						ExecuteDebugAction(debugAction.debugContinue)
						Exit Sub
					Else
						'thread is stopped code falls to re-start
					End If
				End If

				' Every running thread is stopped before compiling, not only this project's.
				GetThreadList(ProjectsThreadList, ProjectsThreadStatus)

				If Not ProjectsThreadList Is Nothing Then
					For I = 0 To ProjectsThreadList.Length - 1
						If ProjectsThreadStatus(I) = TcpGplEdit.Communications.ThreadStatusObj.ThreadState.Running Then
							'running thread need to force it to stop
							GPLCOMM.ThreadStop(ProjectsThreadList(I))
						End If
					Next
				End If

				' Modified memory-origin editors are saved first so the compile uses the current
				' text.
				SaveAllMemory()

				CmdResp = New TcpGplEdit.Communications.CmdStatus
				CmdResp = GPLCOMM.CompileProject(SelProject)

				M = "Compile Project: " & SelProject & vbNewLine
				M = M & CmdResp.objResults & vbNewLine
				M = M & "Status: " & CmdResp.objStatusCode & ":" & CmdResp.objStatusDesc & vbNewLine
				plPostInformationEvent(M, True, True)

				' Pending messages are processed so the posted compile output can appear before
				' the run starts.
				Application.DoEvents()

				' Runs only when the compile status is 0 and CompileOnly is False; otherwise only
				' the compile report is posted.
				If CmdResp.objStatusCode = 0 And CompileOnly = False Then
					'Compiled successful start project
					If Break Then
						' In break mode the thread list is refreshed after starting, and the
						' thread with the project's name is selected so the debugger view follows
						' it.
						UpdateDebugToolBar()
						CmdResp = GPLCOMM.RunProject(SelProject, SelProject, True, True, 0, False)
						GetThreadInfo(True)
						UpdateThreadList()
						SelectComboBoxName(cbThreads, GetSelectedName(cbLoadedProject.SelectedItem))
						debugUpdateDebugger(GetSelectedName(cbLoadedProject.SelectedItem))
					Else
						CmdResp = GPLCOMM.RunProject(SelProject)
					End If

					M = "Start Project: " & SelProject & vbNewLine
					M = M & "Thread: " & SelProject & vbNewLine
					M = M & CmdResp.objResults & vbNewLine
					M = M & "Status: " & CmdResp.objStatusCode & ":" & CmdResp.objStatusDesc & vbNewLine
					plPostInformationEvent(M, False, True)

				End If
			End If

			' Reached after a compile or run, but not after the early exits for no selection or
			' continuing a paused thread.
			UpdateProjectList()

		Catch ex As Exception
			MessageBox.Show(ex.Message, "Project Start Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try

	End Sub

	''' <summary>
	''' Saves every modified track whose origin is CFileMemory. The window whose key equals the
	''' track's TagName is found, and the key's first character picks how to read its text. A "t"
	''' window is read from its object editor by the file name before the first dot, e.g. "Main.x"
	''' gives "Main". EPrefix windows use the syntax editor text. The modified flag is then cleared
	''' and the window title reset to the file name.
	''' </summary>
	Private Sub SaveAllMemory()
		Dim NewDocument As DWDocumentWindow
		Dim WindowName As String
		Dim WindowType As String

		Dim Editor As GEdit
		Dim Data As String

		For Each Track As GPLTrackItem In GPLTrackList
			If Track.IsModified And Track.OriginIs = Resource.CFileMemory Then
				WindowName = Track.TagName

				'find the window name
				For Each NewDocument In DWM.Documents
					If NewDocument.Key = WindowName Then
						WindowType = NewDocument.Key.Substring(0, 1)

						Select Case WindowType
							Case "t"
								objectEditor = NewDocument.Child
								Dim ObjName() As String = Track.FileName.Split(".")
								Data = objectEditor(ObjName(0))
							Case EPrefix
								Editor = NewDocument.Child
								Data = Editor.SyntaxEditor1.Document.Text
						End Select
						plProject.GPLSaveFiles(Track.OriginIs, Track.Path, "", Data)
						Track.IsModified = False
						NewDocument.Text = Track.FileName
						Exit For
					End If
				Next

			End If
		Next

		UpdateStatusBar()
	End Sub

	''' <summary>
	''' Selects the first item whose name matches, ignoring case, and colours the combo from the
	''' status after the "-". For example, "Main - paused" gives "paused" and a yellow background.
	''' With no match, the background stays white.
	''' </summary>
	Private Sub SelectComboBoxName(ByVal Combo As ComboBox, ByVal Name As String)
		Dim I As Integer
		Dim VarType() As String
		Dim ColorMark As String

		Combo.BackColor = Color.White
		For I = 0 To Combo.Items.Count - 1
			If GetSelectedName(Combo.Items(I)).ToLower = Name.ToLower Then
				Combo.SelectedItem = Combo.Items(I)
				VarType = Split(Combo.Items(I), "-")

				If VarType.Length > 1 Then
					ColorMark = VarType(1).Trim.ToLower
					Select Case ColorMark
						Case "running"
							Combo.BackColor = Color.LightGreen
						Case "threaderror"
							Combo.BackColor = Color.Red
						Case "paused"
							Combo.BackColor = Color.Yellow
						Case "idle"
							Combo.BackColor = Color.White
						Case Else
							Combo.BackColor = Color.White
					End Select
				End If
				Exit For
			End If
		Next
	End Sub

	Private Sub toolThreadMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolThreadMenuItem.Click
		twInitialize(twType.Threads, True)
	End Sub

	Private Sub cbLoadedProject_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLoadedProject.SelectedIndexChanged
		Dim prevSelection As String = ""

		' The start button is enabled only while connected.
		If IsConnected Then
			prevSelection = CType(cbLoadedProject.SelectedItem, String)

			debugStart.Enabled = True
		Else
			debugStart.Enabled = False
		End If

		UpdateProjectStatus()
	End Sub

	Private Sub UpdateProjectStatus()
	End Sub

	Private Sub cbLoadedProject_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cbLoadedProject.MouseDown

	End Sub

	Private Sub cbLoadedProject_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLoadedProject.DropDown
		' The list is refreshed each time it opens, and the status colour is reset to white.
		UpdateProjectList()
		cbLoadedProject.BackColor = Color.White
	End Sub

	Private Sub tbDebug_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbDebug.ButtonClick
		Dim Action As debugAction

		' Each button's Tag text must name a debugAction member; Enum.Parse throws otherwise.
		Action = [Enum].Parse(GetType(debugAction), e.Button.Tag.ToString)

		ExecuteDebugAction(Action)

	End Sub

	Private Sub debugToggle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles debugToggle.Click, _
		debugToggleBreakMenuItem.Click

		ExecuteAppAction(AppAction.debugToggleBreakpoint)
	End Sub

	Private Sub debugClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles debugClearAll.Click, _
		debugClearBreakMenuItem.Click

		ExecuteAppAction(AppAction.debugClearAll)
	End Sub

	Private Sub TimerAutoRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAutoRefresh.Tick
		Dim thrName As String
		Dim SelectedName As String = ""

		' Refreshes only when the debug toolbar is visible and GPLDebugRefresh is set. The
		' selected thread text must also contain "run" in any case, e.g. "Main - running".
		If tbDebug.Visible = True And GPLDebugRefresh Then
			thrName = cbThreads.SelectedItem
			If Not thrName Is Nothing AndAlso thrName.Length > 0 Then
				If InStr(thrName.ToLower, "run") > 0 Then
					SelectedName = GetSelectedName(thrName)

					GetThreadInfo(True)

					debugUpdateDebugger(SelectedName)
				End If
			End If
		End If
	End Sub

	Private Sub debugStepOutMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles debugStepOutMenuItem.Click
		ExecuteDebugAction(debugAction.debugStepOut)
	End Sub

	Private Sub toolStackMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolStackMenuItem.Click
		twInitialize(twType.Stack, True)
	End Sub

	Private Sub toolRobotControlMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolRobotControlMenuItem.Click
		twInitialize(twType.Robot, True)
	End Sub

#End Region

#Region "Project Window Event Handles"
#End Region

#Region " Language Name Selection "
#End Region

End Class
