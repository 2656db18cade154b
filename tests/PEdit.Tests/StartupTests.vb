Imports System.IO
Imports System.Threading
Imports PEdit
Imports Xunit

' Starts the editor as its Sub Main does, behind a running trial, and looks at the main window it opens.
Public Class StartupTests

    ' Runs Sub Main on a thread of its own (Main names its thread, which a thread allows once), with
    ' answers made there for the dialogs it shows. Once the main window is up and its start (the licence
    ' check and the connect prompt) is over, hands the window and the answers to use, then closes the
    ' window, which ends Main. Returns the answers, whose Seen lists the dialogs of the whole run.
    Friend Shared Function RunMain(ByVal answer As DialogResult, ByVal use As Action(Of pEdit, ModalAnswerer), Optional ByVal keepSaved As Boolean = False) As ModalAnswerer
        ' The program reads its data files from the working folder, as when started in its own folder;
        ' each run starts as a fresh install, without (unless kept) the preferences and the layout a run before saved.
        Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
        If Not keepSaved Then File.Delete("Preferences.gpr")
        If Not keepSaved Then File.Delete(Path.Combine("layouts", "last.lyt"))
        Dim answers As ModalAnswerer = Nothing
        Dim failure As Exception = Nothing
        Dim main As New Thread(Sub()
                                   Dim frm As pEdit = Nothing
                                   Dim started As Boolean = False
                                   ' A fresh process's modules (Globals, the parts' module state): a run before this one in
                                   ' the test process leaves its documents, activation and connection there.
                                   Dim program As Reflection.Assembly = GetType(pEdit).Assembly
                                   For Each part As Reflection.Assembly In program.GetReferencedAssemblies().Select(Function(n) Reflection.Assembly.Load(n)).Where(Function(a) Not a.GlobalAssemblyCache).Concat({program})
                                       For Each m As Type In part.GetTypes().Where(Function(t) t.IsDefined(GetType(CompilerServices.StandardModuleAttribute), False))
                                           ' The initializer sets only the fields declared with a value; the others go back to empty.
                                           For Each f As Reflection.FieldInfo In m.GetFields(Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).Where(Function(x) Not x.IsLiteral)
                                               f.SetValue(Nothing, If(f.FieldType.IsValueType, Activator.CreateInstance(f.FieldType), Nothing))
                                           Next
                                           m.TypeInitializer?.Invoke(Nothing, Nothing)
                                       Next
                                   Next
                                   Dim before As List(Of pEdit) = Application.OpenForms.OfType(Of pEdit)().ToList()
                                   answers = New ModalAnswerer(answer)
                                   Using look As New System.Windows.Forms.Timer With {.Interval = 100}
                                       AddHandler look.Tick, Sub()
                                                                 If frm Is Nothing Then
                                                                     frm = Application.OpenForms.OfType(Of pEdit)().FirstOrDefault(Function(f) Not before.Contains(f))
                                                                     ' Runs after the window's own splash timer handler, which does the start.
                                                                     If frm IsNot Nothing Then AddHandler frm.TimerSplash.Tick, Sub() started = True
                                                                 End If
                                                                 If Not started Then Return
                                                                 look.Stop()
                                                                 Try
                                                                     use(frm, answers)
                                                                 Catch ex As Exception
                                                                     failure = ex
                                                                 End Try
                                                                 frm.Close()
                                                             End Sub
                                       look.Start()
                                       Try
                                           Startup.Main()
                                       Catch ex As Exception
                                           failure = ex
                                       End Try
                                   End Using
                                   answers.Dispose()
                               End Sub)
        main.SetApartmentState(ApartmentState.STA)
        main.Start()
        main.Join()
        ' The closed editor's clients (its FTP session among them) are finalized now, not during the next run.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        If failure IsNot Nothing Then System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
        Return answers
    End Function

    <Fact>
    Public Sub MainOpensTheEditorWithItsToolWindowsAfterTheTrialMessage()
        StoreTrialStart(Now.AddDays(-2))
        Dim windows As New List(Of String)
        Dim answers As ModalAnswerer = RunMain(DialogResult.No, Sub(frm, a)
                                                                    Assert.True(frm.Visible AndAlso frm.toolBar.Visible)
                                                                    Assert.Equal("&File", frm.Menu.MenuItems(0).Text)
                                                                    For Each w As ActiproSoftware.DockableWindow.DWToolWindow In frm.DWM.ToolWindows
                                                                        Assert.Same(frm, w.Child.FindForm())
                                                                        windows.Add(w.Text & ":" & w.Child.GetType().Name)
                                                                    Next
                                                                End Sub)
        Assert.Contains(answers.Seen, Function(s) s.StartsWith("Please Activate GDS: ") AndAlso s.Contains("only 28 days"))
        Assert.Equal("Connect", answers.Seen.Last())
        windows.Sort()
        Assert.Equal({"Console:GplConsole", "Controller Resource:fileManager", "GPL Object Browser:ObjectBrowser",
                      "GPL Output:GplOutput", "Project Manager:PreciseProject", "Robot Control:GplRobot", "Stack:GplStack",
                      "Threads:GplThreading", "Virtual Pendant:GplWebPendant"}, windows)
    End Sub

    <Fact>
    Public Sub TheToolWindowsInFrontAtExitAreInFrontAtTheNextStart()
        StoreTrialStart(Now.AddDays(-2))
        RunMain(DialogResult.No, Sub(frm, a) frm.viewObjectbrowser.PerformClick())
        Dim front As New List(Of String)
        RunMain(DialogResult.No, Sub(frm, a) front.AddRange(From w In frm.DWM.ToolWindows Where w.Child.Visible Select w.Text), keepSaved:=True)
        front.Sort()
        Assert.Equal({"GPL Object Browser", "GPL Output", "Project Manager"}, front)
    End Sub

    <Fact>
    Public Sub TheWindowComesUpAtTheSizeStoredAtTheLastExit()
        StoreTrialStart(Now.AddDays(-2))
        Dim preferences As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Preferences.gpr")
        File.WriteAllText(preferences, "*winwidth,1000" & vbCrLf & "*winheight,700" & vbCrLf)
        RunMain(DialogResult.No, Sub(frm, a) Return, keepSaved:=True)
        RunMain(DialogResult.No, Sub(frm, a) Return, keepSaved:=True)
        Dim saved As String() = File.ReadAllLines(preferences)
        Assert.Contains("*winwidth,1000", saved)
        Assert.Contains("*winheight,700", saved)
    End Sub

    <Fact>
    Public Sub AStoredValueHoldingACommaIsKeptWhole()
        StoreTrialStart(Now.AddDays(-2))
        Dim preferences As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Preferences.gpr")
        File.WriteAllText(preferences, "*logfilename,/tmp/com,log.txt" & vbCrLf)
        RunMain(DialogResult.No, Sub(frm, a) Return, keepSaved:=True)
        Assert.Contains("*logfilename,/tmp/com,log.txt", File.ReadAllLines(preferences))
    End Sub

    <Fact>
    Public Sub AnExpiredTrialLeavesOnlyHelpToReachActivation()
        StoreTrialStart(Now.AddDays(-31))
        Dim answers As ModalAnswerer = RunMain(DialogResult.OK, Sub(frm, a)
                                                                    Assert.Equal({"&Help"}, frm.Menu.MenuItems.Cast(Of MenuItem)().Where(Function(m) m.Enabled).Select(Function(m) m.Text))
                                                                    Assert.False(frm.toolBar.Enabled)
                                                                    Assert.All(frm.DWM.ToolWindows, Sub(w) Assert.Null(w.Child.FindForm()))
                                                                End Sub)
        Assert.Contains(answers.Seen, Function(s) s.Contains("not been activated within 30 days"))
        Assert.DoesNotContain("Connect", answers.Seen)
    End Sub
End Class
