Imports System.IO
Imports Xunit

''' <summary>
''' The project manager's jobs, each driven from PreciseProject as the user does it, against a PC
''' project folder and the stand-ins (FTP server and stand-in controller on the controller's disk).
''' </summary>
Public Class ProjectJobTests
    ''' <summary>
    ''' Results on flash and in memory are checked by reading these folders under ProjectPanel.Disk
    ''' directly.
    ''' </summary>
    Private Shared ReadOnly Flash As String = Path.Combine(ProjectPanel.Disk, "flash/projects")
    Private Shared ReadOnly Memory As String = Path.Combine(ProjectPanel.Disk, "GPL")

    <Fact>
    Public Sub ListsPcFlashAndMemoryProjectsWithTheMemoryBar()
        ' Tests that touch flash or memory pass True and PC-only tests pass False. Using disposes
        ' the panel at the end of each test.
        Using p As New ProjectPanel(True)
            ' PcPath is concatenated without a separator, so it must end with one. Test 421
            ' expects it in the history next to other & "\".
            p.MakeProject(p.PcPath & "Pplistpc")
            p.MakeProject(Path.Combine(Flash, "Pplistfl"))
            p.MakeProject(Path.Combine(Memory, "Pplistmem"))
            ' Projects are made before Activate so the first listing already includes them.
            p.Activate()
            Assert.NotNull(p.Node("PC Local/Pplistpc/Main.gpl"))
            Assert.NotNull(p.Node("GPL Flash/Pplistfl/Main.gpl"))
            ' Memory projects live in tvMemory, where paths start at the project name with no root
            ' node.
            Assert.NotNull(p.Node("Pplistmem/Main.gpl", "tvMemory"))
            Dim bar As ProgressBar = p.Member(Of ProgressBar)("pbGplMemory")
            Assert.StartsWith("Free Memory: ", p.Member(Of Label)("lblMemory").Text)
            ' The value must lie between 1 and Maximum, so an empty bar fails.
            Assert.InRange(bar.Value, 1, bar.Maximum)
        End Using
    End Sub

    <Fact>
    Public Sub NewProjectIsCreatedOnThePcAndOnFlash()
        Using p As New ProjectPanel(True)
            p.Activate()
            ' Made is given each folder that a job will create on flash, in memory or outside
            ' PcPath, before the job runs, and it returns that path.
            p.Made(Path.Combine(Flash, "Ppnewfl"))
            ' The dialog answers are prepared before each Menu call because the menu opens its
            ' dialog while it runs. "txtProjectName=Ppnewpc" pairs a control with text, and bare
            ' names such as rbPC and btnAdd name controls alone.
            p.NextDialog("txtProjectName=Ppnewpc", "rbPC", "btnAdd")
            p.Menu("FileNewProject")
            p.NextDialog("txtProjectName=Ppnewfl", "rbFlash", "btnAdd")
            p.Menu("FileNewProject")
            For Each folder As String In {p.PcPath & "Ppnewpc", Path.Combine(Flash, "Ppnewfl")}
                ' File names are sorted before comparing, so GetFiles order does not matter.
                ' Exactly these three files are expected.
                Assert.Equal({"GModule.gpo", "Main.gpl", "Project.gpr"}, Directory.GetFiles(folder).Select(AddressOf Path.GetFileName).OrderBy(Function(f) f))
                Assert.Contains("ProjectSource=""GModule.gpo""", File.ReadAllText(Path.Combine(folder, "Project.gpr")))
            Next
            Assert.NotNull(p.Node("GPL Flash/Ppnewfl/Main.gpl"))
        End Using
    End Sub

    <Fact>
    Public Sub AddedItemIsWrittenAndEnteredInTheProjectFile()
        Using p As New ProjectPanel(False)
            p.MakeProject(p.PcPath & "Ppadd")
            p.Activate()
            ' The selected project node decides where the new item goes.
            p.Click("PC Local/Ppadd")
            p.NextDialog("txtName=Motion", "btnAdd")
            p.Menu("FileNewItem")
            Assert.StartsWith("Module GPL", File.ReadAllText(p.PcPath & "Ppadd/Motion.gpl"))
            ' EndsWith pins the order and the line endings: the new item comes after Main.gpl and
            ' before ProjectEnd, every line ends in CRLF, and so does the last one.
            Assert.EndsWith("ProjectSource=""Main.gpl""" & vbCrLf & "ProjectSource=""Motion.gpl""" & vbCrLf & "ProjectEnd" & vbCrLf,
                            File.ReadAllText(p.PcPath & "Ppadd/Project.gpr"))
            Assert.NotNull(p.Node("PC Local/Ppadd/Motion.gpl"))
        End Using
    End Sub

    <Fact>
    Public Sub DeletedItemLeavesTheFolderAndTheProjectFile()
        Using p As New ProjectPanel(False)
            p.MakeProject(p.PcPath & "Ppdelitem")
            p.Activate()
            p.Click("PC Local/Ppdelitem/Main.gpl")
            ' The answer is set before the menu because the question comes while FileRemove runs.
            p.Answers.Answer = DialogResult.OK
            p.Menu("FileRemove")
            Assert.False(File.Exists(p.PcPath & "Ppdelitem/Main.gpl"))
            ' The item must be dropped from Project.gpr as well as from disk.
            Assert.DoesNotContain("Main.gpl", File.ReadAllText(p.PcPath & "Ppdelitem/Project.gpr"))
            Assert.Null(p.Node("PC Local/Ppdelitem/Main.gpl"))
        End Using
    End Sub

    <Fact>
    Public Sub DeletedProjectIsGone()
        Using p As New ProjectPanel(False)
            p.MakeProject(p.PcPath & "Ppdelproj")
            p.Activate()
            p.Click("PC Local/Ppdelproj")
            p.Menu("FileRemove")
            Assert.False(Directory.Exists(p.PcPath & "Ppdelproj"))
            Assert.Null(p.Node("PC Local/Ppdelproj"))
        End Using
    End Sub

    <Fact>
    Public Sub ProjectDraggedOntoFlashIsCopiedThere()
        Using p As New ProjectPanel(True)
            p.MakeProject(p.PcPath & "Ppdrag")
            p.Made(Path.Combine(Flash, "Ppdrag"))
            p.Activate()
            ' On its way the drag passes the empty part of the tree, where nothing can be dropped.
            Assert.Equal(DragDropEffects.None, p.DragOver("PC Local/Ppdrag", "tvProjects", Nothing).Effect)
            p.DragDrop("PC Local/Ppdrag", "tvProjects", "GPL Flash")
            ' Comparing with ReadAllLines ignores any line-ending difference introduced by the
            ' copy.
            Assert.Equal(File.ReadAllLines(p.PcPath & "Ppdrag/Main.gpl"), File.ReadAllLines(Path.Combine(Flash, "Ppdrag/Main.gpl")))
            Assert.True(File.Exists(Path.Combine(Flash, "Ppdrag/Project.gpr")))
        End Using
    End Sub

    <Fact>
    Public Sub CopyProjectAsWritesTheCopyUnderItsNewName()
        Using p As New ProjectPanel(False)
            p.MakeProject(p.PcPath & "Ppsource")
            p.Activate()
            p.Click("PC Local/Ppsource")
            p.NextDialog("txtProjectName=Ppcopy", "btnAdd")
            p.Menu("FileCopyProject")
            Assert.True(File.Exists(p.PcPath & "Ppcopy/Main.gpl"))
            ' The copy's Project.gpr must carry the new name, not Ppsource.
            Assert.Contains("ProjectName=""Ppcopy""", File.ReadAllText(p.PcPath & "Ppcopy/Project.gpr"))
            Assert.NotNull(p.Node("PC Local/Ppcopy"))
        End Using
    End Sub

    <Fact>
    Public Sub CopyProjectAsAsksBeforeOverwriting()
        Using p As New ProjectPanel(False)
            p.MakeProject(p.PcPath & "Ppsource")
            p.MakeProject(p.PcPath & "Ppcopy")
            ' The distinct text "kept" shows afterwards whether the existing copy was overwritten.
            File.WriteAllText(p.PcPath & "Ppcopy/Main.gpl", "kept")
            p.Activate()
            p.Click("PC Local/Ppsource")
            p.Answers.Answer = DialogResult.No
            p.NextDialog("txtProjectName=Ppcopy", "btnAdd")
            p.Menu("FileCopyProject")
            ' Seen holds the question texts shown, and one must start with "Overwrite Project?".
            Assert.Contains(p.Answers.Seen, Function(s) s.StartsWith("Overwrite Project?"))
            Assert.Equal("kept", File.ReadAllText(p.PcPath & "Ppcopy/Main.gpl"))
        End Using
    End Sub

    <Fact>
    Public Sub FolderImportedFromDiskBecomesAProject()
        Using p As New ProjectPanel(False)
            ' A random six-character folder under the temp path keeps runs apart. MakeProject
            ' returns the project path it was given.
            Dim outside As String = p.MakeProject(Path.Combine(Path.GetTempPath(), "pproject-in-" & Guid.NewGuid.ToString("N").Substring(0, 6), "Ppimport"))
            p.Made(Path.GetDirectoryName(outside))
            p.Activate()
            p.Click("PC Local")
            p.NextFolder(outside)
            p.Menu("FileImport")
            Assert.True(File.Exists(p.PcPath & "Ppimport/Main.gpl"))
            Assert.NotNull(p.Node("PC Local/Ppimport/Main.gpl"))
            ' With a file of a project selected, the new project still joins the PC root.
            Dim second As String = p.MakeProject(Path.Combine(Path.GetDirectoryName(outside), "Ppimport2"))
            p.Click("PC Local/Ppimport/Main.gpl")
            p.NextFolder(second)
            p.Menu("FileImport")
            Assert.NotNull(p.Node("PC Local/Ppimport2/Main.gpl"))
            ' Main.gpl must have no children, showing that the imported project was not nested
            ' under the selected file.
            Assert.Empty(p.Node("PC Local/Ppimport/Main.gpl").Nodes)
        End Using
        ' Into the flash with a flash project selected: the flash root lists the new project.
        Using p As New ProjectPanel(True)
            Dim outside As String = p.MakeProject(Path.Combine(Path.GetTempPath(), "pproject-in-" & Guid.NewGuid.ToString("N").Substring(0, 6), "Ppimportfl"))
            p.Made(Path.GetDirectoryName(outside))
            p.MakeProject(Path.Combine(Flash, "Ppflhere"))
            p.Made(Path.Combine(Flash, "Ppimportfl"))
            p.Activate()
            p.Click("GPL Flash/Ppflhere")
            p.NextFolder(outside)
            p.Menu("FileImport")
            Assert.True(File.Exists(Path.Combine(Flash, "Ppimportfl/Main.gpl")))
            Assert.NotNull(p.Node("GPL Flash/Ppimportfl/Main.gpl"))
            ' The new project joins the flash root, not the selected Ppflhere project.
            Assert.Null(p.Node("GPL Flash/Ppflhere/Ppimportfl"))
        End Using
    End Sub

    <Fact>
    Public Sub ProjectExportedToDiskHoldsItsFiles()
        Using p As New ProjectPanel(False)
            Dim outside As String = p.Made(Path.Combine(Path.GetTempPath(), "pproject-out-" & Guid.NewGuid.ToString("N")))
            ' The export target folder must already exist when it is picked.
            Directory.CreateDirectory(outside)
            p.MakeProject(p.PcPath & "Ppexport")
            p.Activate()
            p.Click("PC Local/Ppexport")
            p.NextFolder(outside)
            p.Menu("FileExport")
            Assert.Equal(File.ReadAllText(p.PcPath & "Ppexport/Project.gpr"), File.ReadAllText(Path.Combine(outside, "Ppexport/Project.gpr")))
        End Using
    End Sub

    <Fact>
    Public Sub ExportAsksBeforeOverwriting()
        Using p As New ProjectPanel(False)
            Dim outside As String = p.Made(Path.Combine(Path.GetTempPath(), "pproject-out-" & Guid.NewGuid.ToString("N")))
            p.MakeProject(Path.Combine(outside, "Ppexport"))
            File.WriteAllText(Path.Combine(outside, "Ppexport/Main.gpl"), "kept")
            p.MakeProject(p.PcPath & "Ppexport")
            p.Activate()
            p.Click("PC Local/Ppexport")
            p.Answers.Answer = DialogResult.No
            p.NextFolder(outside)
            p.Menu("FileExport")
            Assert.Contains(p.Answers.Seen, Function(s) s.StartsWith("Overwrite Project?"))
            Assert.Equal("kept", File.ReadAllText(Path.Combine(outside, "Ppexport/Main.gpl")))
        End Using
    End Sub

    <Fact>
    Public Sub FlashProjectIsLoadedCompiledAndUnloaded()
        Using p As New ProjectPanel(True)
            p.MakeProject(Path.Combine(Flash, "Ppload"))
            p.Made(Path.Combine(Memory, "Ppload"))
            p.Activate()
            p.Click("GPL Flash/Ppload")
            p.Menu("FileLoad")
            Assert.True(File.Exists(Path.Combine(Memory, "Ppload/Main.gpl")))
            p.Click("Ppload", "tvMemory")
            p.Menu("FileCompile")
            ' Output must hold a line naming the project together with "Status: 0:".
            Assert.Contains(p.Output, Function(s) s.Contains("Compile Project: Ppload") AndAlso s.Contains("Status: 0:"))
            p.Click("Ppload", "tvMemory")
            p.Menu("FileRemove")
            Assert.False(Directory.Exists(Path.Combine(Memory, "Ppload")))
            Assert.Null(p.Node("Ppload", "tvMemory"))
        End Using
    End Sub

    <Fact>
    Public Sub PcProjectIsLoadedByCopyIntoMemory()
        Using p As New ProjectPanel(True)
            p.MakeProject(p.PcPath & "Pppcload")
            p.Made(Path.Combine(Memory, "Pppcload"))
            p.MakeProject(p.PcPath & "Pppcload2")
            p.Made(Path.Combine(Memory, "Pppcload2"))
            ' Memory/Main.gpl is registered and then asserted absent, so the selected file must
            ' load its project rather than being copied as a folder.
            p.Made(Path.Combine(Memory, "Main.gpl"))
            p.Activate()
            p.Click("PC Local/Pppcload")
            p.Menu("FileLoad")
            Assert.Equal(File.ReadAllLines(p.PcPath & "Pppcload/Main.gpl"), File.ReadAllLines(Path.Combine(Memory, "Pppcload/Main.gpl")))
            Assert.NotNull(p.Node("Pppcload/Main.gpl", "tvMemory"))
            ' A selected file stands for its project.
            p.Click("PC Local/Pppcload2/Main.gpl")
            p.Menu("FileLoad")
            Assert.True(File.Exists(Path.Combine(Memory, "Pppcload2/Main.gpl")))
            Assert.False(Directory.Exists(Path.Combine(Memory, "Main.gpl")))
        End Using
    End Sub

    <Fact>
    Public Sub ProjectInMemoryIsSavedToFlashAndToThePc()
        Using p As New ProjectPanel(True)
            p.MakeProject(Path.Combine(Memory, "Ppsave"))
            p.Made(Path.Combine(Flash, "Ppsave"))
            p.Activate()
            p.Click("Ppsave", "tvMemory")
            ' The memory project is clicked again before each save menu.
            p.Menu("MemorySaveFlash")
            p.Click("Ppsave", "tvMemory")
            p.Menu("MemorySavePC")
            Dim text As String() = File.ReadAllLines(Path.Combine(Memory, "Ppsave/Main.gpl"))
            Assert.Equal(text, File.ReadAllLines(Path.Combine(Flash, "Ppsave/Main.gpl")))
            Assert.Equal(text, File.ReadAllLines(p.PcPath & "Ppsave/Main.gpl"))
        End Using
    End Sub

    <Fact>
    Public Sub StartMethodIsWrittenIntoTheProjectFile()
        Using p As New ProjectPanel(False)
            p.MakeProject(p.PcPath & "Ppstart")
            p.Activate()
            p.Click("PC Local/Ppstart")
            p.NextDialog("txtStartMethod=Motion", "btnOK")
            p.Menu("FileProperties")
            Assert.Contains("ProjectStart=""Motion""", File.ReadAllText(p.PcPath & "Ppstart/Project.gpr"))
        End Using
    End Sub

    <Fact>
    Public Sub PcProjectPathIsSetAndPickedAgainFromTheHistory()
        Using p As New ProjectPanel(False)
            Dim other As String = p.Made(Path.Combine(Path.GetTempPath(), "pproject-" & Guid.NewGuid.ToString("N")))
            p.MakeProject(Path.Combine(other, "Ppother"))
            p.MakeProject(p.PcPath & "Pphere")
            p.Activate()
            p.NextFolder(other)
            p.Menu("FileSetProjectPath")
            Assert.NotNull(p.Node("PC Local/Ppother"))
            ' The history lists the newest path first, with "\" appended to the picked folder,
            ' followed by the previous PcPath. FileHistory2 picks that second entry and restores
            ' the original listing.
            Assert.Equal({other & "\", p.PcPath}, p.History.Take(2))
            p.Menu("FileHistory2")
            Assert.NotNull(p.Node("PC Local/Pphere"))
        End Using
    End Sub

    <Fact>
    Public Sub OpenedFileReachesTheEditorWithItsText()
        Using p As New ProjectPanel(False)
            p.MakeProject(p.PcPath & "Ppedit")
            p.Activate()
            p.Click("PC Local/Ppedit/Main.gpl")
            p.Menu("FileEdit")
            ' Edits records "path|text". The path joins project and file with a backslash, and the
            ' text has no trailing newline.
            Assert.Equal({p.PcPath & "Ppedit\Main.gpl|Module Main" & vbCrLf & "End Module"}, p.Edits)
        End Using
    End Sub

    <Fact>
    Public Sub ProjectFileIsReadAndSavedOnFlash()
        Using p As New ProjectPanel(True)
            p.MakeProject(Path.Combine(Flash, "Ppfile"))
            p.Activate()
            Assert.Equal("Module Main" & vbCrLf & "End Module", p.Pp.GPLGetFile(7, "/flash/projects/Ppfile/Main.gpl"))
            p.Pp.GPLSaveFiles(7, "/flash/projects/Ppfile/Main.gpl", "", "Module Main" & vbCrLf & "' saved" & vbCrLf & "End Module" & vbCrLf)
            ' The saved text ended in CRLF, but it reads back without the trailing line break.
            Assert.Equal("Module Main" & vbCrLf & "' saved" & vbCrLf & "End Module", p.Pp.GPLGetFile(7, "/flash/projects/Ppfile/Main.gpl"))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteWithNothingSelectedLeavesThePanelUsable()
        Using p As New ProjectPanel(False)
            p.Activate()
            ' FileRemove with nothing selected must leave the panel working, so a new project can
            ' still be created afterwards.
            p.Menu("FileRemove")
            p.NextDialog("txtProjectName=Ppafter", "btnAdd")
            p.Menu("FileNewProject")
            Assert.True(Directory.Exists(p.PcPath & "Ppafter"))
        End Using
    End Sub
End Class
