Imports System.IO
Imports System.Reflection
Imports GalneLia
Imports Microsoft.Win32
Imports Xunit

' Drives the data-logger viewer's Main form as the program starts it, on a .pdl file the test writes.
Public Class MainTests
    Implements IDisposable

    ''' <summary>
    ''' This field is Shared, and its initializer runs before the shared constructor body, so the
    ''' folder name is fixed before any test starts. Mono keeps its emulated registry as files under
    ''' this folder, which the licence test checks by looking for a ClassesRoot folder inside it.
    ''' </summary>
    Private Shared ReadOnly registryFolder As String = Path.Combine(Path.GetTempPath(), "galnelia-tests-registry")
    ''' <summary>
    ''' xUnit makes a new instance for each test, so the constructor rewrites run.pdl and clears the
    ''' licence keys before every test, and Dispose runs after each one.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "galnelia-tests")
    Private ReadOnly pdl As String = Path.Combine(folder, "run.pdl")
    ''' <summary>
    ''' This is disposed in Dispose. Tests set its OnDialog to work the dialogs a menu opens, and
    ''' read the texts it gathered from Seen.
    ''' </summary>
    Private ReadOnly answers As New ModalAnswerer
    ''' <summary>
    ''' This stays Nothing until Start runs, which is why Dispose checks it first.
    ''' </summary>
    Private main As Main

    Shared Sub New()
        ' A registry of the tests' own, set before anything reads it, so the machine's trial is never touched.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", registryFolder)
    End Sub

    Public Sub New()
        Directory.CreateDirectory(folder)
        ' The header claims 3 data types and 101 samples at 0.01 s, and the .data line names the
        ' time column and the three traces.
        Dim lines As New List(Of String) From {
            ".title ""Precise DataLogger File, Version 1.0""", ".comment ""test run""", ".recording_date ""2024-05-01 10:00""",
            ".trigger_start 0.5", ".trigger_stop 0.5", ".number_of_data_types 3", ".number_of_samples 101",
            ".sampling_interval 0.01", ".data ""Time"", ""Alpha"", ""Beta"", ""Gamma"""}
        ' Each row is an index k, then the time k*0.01-0.5 running from -0.5 to 0.5, then Alpha =
        ' k, Beta = 2k-50 and Gamma = k mod 7. At k = 100 that gives 100, 150 and 2, the values
        ' the click test expects.
        For k As Integer = 0 To 100
            lines.Add(k & ", " & (k * 0.01 - 0.5) & ", " & k & ", " & (2 * k - 50) & ", " & (k Mod 7))
        Next
        ' Lines are joined with LF and the file ends with one, so Save As can be checked byte for
        ' byte against this file plus a closing .End line.
        File.WriteAllText(pdl, String.Join(vbLf, lines) & vbLf)
        ' A fresh install: no trial start and no activation key yet.
        Registry.ClassesRoot.DeleteSubKeyTree("System.Options", False)
        ' With False a missing key is no error. Dispose deletes the activation key again, so a key
        ' one test stores cannot reach the next.
        Registry.ClassesRoot.DeleteSubKeyTree("MelviNex", False)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If main IsNot Nothing Then main.Dispose()
        answers.Dispose()
        Registry.ClassesRoot.DeleteSubKeyTree("MelviNex", False)
    End Sub

    Private Sub Start()
        ' Each new Main runs the licence check at start-up, which gives the single message the
        ' licence test reads after each Start. DoEvents then handles the messages queued while the
        ' form was shown.
        main = New Main
        main.Show()
        Application.DoEvents()
    End Sub

    Private Function Find(Of T As Control)(ByVal name As String, Optional ByVal parent As Control = Nothing) As T
        ' Searches all nested controls of the parent, or of main when parent is Nothing, and takes
        ' the first match. A name that is not found throws IndexOutOfRangeException.
        Return CType(If(parent, main).Controls.Find(name, True)(0), T)
    End Function

    Private Sub Menu(ByVal menu As Integer, ByVal item As Integer)
        ' Indexes into the main menu as the tests use it: (0, 0) opens a file, (0, 1) saves it
        ' under a new name, (1, 0) shows About and (1, 1) opens Product Activation. PerformClick
        ' raises the item's Click.
        main.Menu.MenuItems(menu).MenuItems(item).PerformClick()
    End Sub

    ' Types the file name into the open or save dialog and presses its Open or Save button.
    Private Sub FileDialogAnswers(ByVal fileName As String)
        ' Works the dialog as a form. The first combo box that takes typed text receives the name,
        ' then the first button captioned Open or Save is clicked, so the same answer serves both
        ' the open and the save dialog.
        answers.OnDialog = Sub(f As Form)
                               f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = fileName
                               f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
                           End Sub
    End Sub

    Private Sub Load(ByVal fileName As String)
        FileDialogAnswers(fileName)
        ' OnDialog is set before the menu is clicked because the open dialog is modal, and the
        ' click does not return until the dialog closes.
        Menu(0, 0)
    End Sub

    Private Shared Sub Raise(ByVal c As Control, ByVal method As String, ByVal e As EventArgs)
        ' Looks up the protected On method on Control by name and calls it. Invoke dispatches
        ' virtually, so overrides such as the chart's OnMouseDown and OnMouseUp run, and so do the
        ' handlers the form attached to the event.
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    Private Shared Sub Press(ByVal b As Button)
        ' Sends a left press and release at (5, 5), inside the button. Handlers on MouseDown and
        ' MouseUp therefore run, along with any Click the button raises from them; PerformClick
        ' would raise Click alone.
        Raise(b, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        Raise(b, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
    End Sub

    Private Shared Sub Type(ByVal box As TextBox, ByVal text As String)
        box.Text = text
        ' The form takes a typed limit when Enter is pressed, so a KeyPress with a carriage return
        ' follows the new text.
        Raise(box, "OnKeyPress", New KeyPressEventArgs(ControlChars.Cr))
    End Sub

    Private Function Rows() As List(Of DataType)
        ' Only visible rows are returned, in DataTypeIndex order, so the result follows the trace
        ' order of the file and hidden rows are left out.
        Return Find(Of GroupBox)("gbDataType").Controls.OfType(Of DataType)().Where(Function(r) r.Visible).OrderBy(Function(r) r.DataTypeIndex).ToList()
    End Function

    Private Function RowText(ByVal row As DataType, ByVal label As String) As String
        Return Find(Of Label)(label, row).Text
    End Function

    Private Function Times() As String
        ' txtRange_2 and txtRange_3 hold the start and end time, while txtRange_0 and txtRange_1
        ' hold the top and bottom of the y range.
        Return main.txtRange_2.Text & ".." & main.txtRange_3.Text
    End Function

    <Fact>
    Public Sub FileLoadFillsLabelsTraceNamesAndRanges()
        Start()
        Load(pdl)
        Assert.Equal("test run", main.lblComment.Text)
        Assert.Equal("2024-05-01 10:00", main.lblDateTime.Text)
        Assert.Equal("101", main.lblNumberOfSamples.Text.Trim())
        Assert.Equal({"Alpha", "Beta", "Gamma"}, Rows().Select(Function(r) RowText(r, "lblDataType")))
        Assert.EndsWith(" - " & pdl, main.Text)
        Assert.Equal("File: " & pdl, Find(Of StatusBar)("sbMain").Panels(2).Text)
        ' All three traces, y from 10% below the lowest to 10% above the highest sample.
        Assert.Equal(3, CType(main.Graph.value, Double(,)).GetLength(0))
        ' Beta runs from -50 to 150, a span of 200. Ten percent of that is 20, so the limits are
        ' 170 and -70.
        Assert.Equal("170..-70", main.txtRange_0.Text & ".." & main.txtRange_1.Text)
        Assert.Equal("-0.500..0.500", Times())
    End Sub

    <Fact>
    Public Sub FileWithAnotherTitleIsRefused()
        Dim other As String = Path.Combine(folder, "other.pdl")
        ' The file has only a title and a comment line, so the title check has to refuse it before
        ' any data is needed.
        File.WriteAllText(other, ".title ""Some Other File""" & vbLf & ".comment ""x""" & vbLf)
        Start()
        Load(other)
        Assert.Contains(answers.Seen, Function(s) s.Contains("Invalid DataLogger file title string"))
        Assert.Equal("No DataLogger file currently loaded", main.lblComment.Text)
        ' Save As, the second File item, stays disabled while no file is loaded.
        Assert.False(main.Menu.MenuItems(0).MenuItems(1).Enabled)
    End Sub

    <Fact>
    Public Sub SaveAsWritesTheFileThatLoadsBack()
        Dim saved As String = Path.Combine(folder, "saved.pdl")
        File.Delete(saved)
        Start()
        Load(pdl)
        FileDialogAnswers(saved)
        Menu(0, 1)
        ' The saved file is the loaded one byte for byte with .End and LF appended, so every
        ' header and data line is written back exactly as it was read.
        Assert.Equal(File.ReadAllBytes(pdl).Concat(Text.Encoding.ASCII.GetBytes(".End" & vbLf)), File.ReadAllBytes(saved))
        Load(saved)
        Assert.EndsWith(" - " & saved, main.Text)
        Assert.Equal({"Alpha", "Beta", "Gamma"}, Rows().Select(Function(r) RowText(r, "lblDataType")))
        Assert.Empty(answers.Seen.Where(Function(s) s.Contains("Error")))
    End Sub

    <Fact>
    Public Sub CheckBoxesShowOrHideTracesAndNormalizeScalesThemToHundred()
        Start()
        Load(pdl)
        ' Raising OnClick on the first row's chkState hides Alpha. The chart then gets two traces,
        ' Beta and Gamma, drawn in blue and green as OLE colours.
        Raise(Find(Of CheckBox)("chkState", Rows()(0)), "OnClick", EventArgs.Empty)
        Assert.Equal(2, CType(main.Graph.value, Double(,)).GetLength(0))
        Assert.Equal({ColorTranslator.ToOle(Color.Blue), ColorTranslator.ToOle(Color.Green)}, CType(main.Graph.PlotColors, Integer()))
        Raise(main.chkNormalize, "OnClick", EventArgs.Empty)
        Dim traces As Double(,) = CType(main.Graph.value, Double(,))
        Assert.Equal(0, traces.Cast(Of Double).Min())
        Assert.Equal(100, traces.Cast(Of Double).Max())
        ' Each trace maps its lowest sample to 0 and its highest to 100. Beta at sample 25 is 0,
        ' and (0 + 50) / 200 * 100 = 25. Gamma at sample 3 is 3, and 3 / 6 * 100 = 50.
        Assert.Equal({25.0, 50.0}, {traces(0, 25), traces(1, 3)})
        Assert.Equal("102.5..-2.5", main.txtRange_0.Text & ".." & main.txtRange_1.Text)
        ' A trace whose samples all hold one value has no range to scale by and is drawn as it is.
        Dim flat As String = Path.Combine(folder, "flat.pdl")
        ' Header lines are kept, and the last value of each data row, Gamma's, is replaced with 5.
        File.WriteAllLines(flat, File.ReadAllLines(pdl).Select(Function(l) If(l.StartsWith("."), l, l.Substring(0, l.LastIndexOf(",")) & ", 5")))
        Load(flat)
        traces = CType(main.Graph.value, Double(,))
        ' Index 2 is Gamma again, so loading the new file brings back all three traces. Scaling a
        ' flat trace would divide by zero, which the NaN check rules out.
        Assert.Equal(5.0, traces(2, 40))
        Assert.DoesNotContain(traces.Cast(Of Double), AddressOf Double.IsNaN)
    End Sub

    <Fact>
    Public Sub TenButtonsScaleAndShiftTypedLimitsAndAutoSizeRestores()
        Start()
        Load(pdl)
        Type(main.txtRange_2, "-0.3")
        Type(main.txtRange_3, "0.3")
        Type(main.txtRange_0, "100")
        ' The limits are typed in the order start, end, top, bottom, and each takes effect on its
        ' Enter.
        Type(main.txtRange_1, "0")
        Assert.Equal("-0.300..0.300", Times())
        Dim buttons() As Button = {main.btnScaleShift_0, main.btnScaleShift_1, main.btnScaleShift_2, main.btnScaleShift_3, main.btnScaleShift_4,
                                   main.btnScaleShift_5, main.btnScaleShift_6, main.btnScaleShift_7, main.btnScaleShift_8, main.btnScaleShift_9}
        ' Each press starts from the state the last one left. Buttons 0 and 1 narrow and widen y
        ' by 4 at each end, and 2 and 3 shift it up and down by 4. Buttons 4 and 5 narrow and
        ' widen the time by 0.01 at each end, 6 and 7 shift it 0.06 earlier and back, 8 moves the
        ' start to the first sample and 9 moves the end to the last.
        Dim expected() As String = {"96/4 -0.300..0.300", "100/0 -0.300..0.300", "104/4 -0.300..0.300", "100/0 -0.300..0.300",
                                    "100/0 -0.290..0.290", "100/0 -0.300..0.300", "100/0 -0.360..0.240", "100/0 -0.300..0.300",
                                    "100/0 -0.500..0.300", "100/0 -0.500..0.500"}
        For i As Integer = 0 To 9
            Press(buttons(i))
            Assert.Equal(expected(i), main.Graph.Ymax & "/" & main.Graph.Ymin & " " & Times())
        Next
        main.cmdAutoSize.PerformClick()
        ' Auto size sets y from the data again, giving the same limits as on load.
        Assert.Equal("170/-70", main.Graph.Ymax & "/" & main.Graph.Ymin)
    End Sub

    <Fact>
    Public Sub TypedLimitsBelowAThousandthShowANumberThatReadsBack()
        Start()
        Load(pdl)
        ' 0.0005 is below the 0.001 step of three decimals, so the box must show more digits for
        ' its text to read back as the same number.
        For Each limit As Double In {0, 0.0005}
            Type(main.txtRange_1, limit.ToString())
            Assert.Equal(limit, main.Graph.Ymin)
            Assert.Equal(limit, CDbl(main.txtRange_1.Text))
            ' Leaving the box again reads its shown text back.
            Raise(main.txtRange_1, "OnLeave", EventArgs.Empty)
            Assert.Equal(limit, main.Graph.Ymin)
        Next
        ' Text that is no number is refused with a message, and the limits stay.
        For Each box As TextBox In {main.txtRange_0, main.txtRange_1}
            Type(box, "abc")
        Next
        ' Bad text in two boxes makes two messages, and Ymin keeps the 0.0005 set in the loop
        ' above.
        Assert.Equal(2, answers.Seen.Where(Function(s) s.StartsWith("Invalid data entry")).Count())
        Assert.Equal(0.0005, main.Graph.Ymin)
    End Sub

    <Fact>
    Public Sub ClickShowsValuesDragZoomsInAndZoomOutKeepsTheEnd()
        Start()
        Load(pdl)
        ' At its designed size the stand-in chart plots between x 33 and 496 and y 20 and 326.
        main.Graph.Size = New Size(582, 344)
        ' The plot spans x 33 to 496, a width of 463. So (496 - 33) * 100 / 463 = 100, the last
        ' sample, whose time is 100 * 0.01 - 0.5 = 0.5.
        Raise(main.Graph, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 496, 100, 0))
        Assert.Equal({"(100)", "(150)", "(2)"}, Rows().Select(Function(r) RowText(r, "lblValue")))
        Assert.Equal("0.5000 sec.", main.lblSampleTime.Text)
        ' Drag with the right button from sample 60 down to the bottom edge less a pixel.
        Raise(main.Graph, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 311, 100, 0))
        ' The chart turns x 311 into CInt(278 * 100 / 463) = 60 and x 496 into 100. The 225-pixel
        ' drop passes its 2-pixel minimum, and sample 60 falls at time 0.1.
        Raise(main.Graph, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 496, 325, 0))
        Assert.Equal("0.100..0.500", Times())
        ' The bottom of the drag, y 325, is 1 pixel above the plot's bottom at 326. The y range is
        ' 240 over 306 pixels, so Ymin is -70 + 240/306.
        Assert.Equal(-70 + 240 / 306, main.Graph.Ymin, 4)
        ' Showing more samples at the last sample widens the start by what passes the end.
        Press(main.btnScaleShift_5)
        ' The same 0.01 widening would put the start at 0.09 and the end at 0.51. The 0.01 beyond
        ' 0.5 moves to the start instead, giving 0.08.
        Assert.Equal("0.080..0.500", Times())
    End Sub

    <Fact>
    Public Sub AboutShowsTheProgramsCopyrightAndBuildDate()
        Start()
        Dim about As New List(Of String)
        ' The About form is answered by reading its two labels and then closing it.
        answers.OnDialog = Sub(f As Form)
                               about.Add(f.Controls.Find("lblCopyRight", True)(0).Text)
                               about.Add(f.Controls.Find("lblBuildDate", True)(0).Text)
                               f.Close()
                           End Sub
        Menu(1, 0)
        Dim asm As Assembly = GetType(Main).Assembly
        ' The build date shown is the assembly's trademark attribute, not a date attribute.
        Assert.Equal({asm.GetCustomAttribute(Of AssemblyCopyrightAttribute).Copyright,
                      "Build Date: " & asm.GetCustomAttribute(Of AssemblyTrademarkAttribute).Trademark}, about)
        ' The first status bar panel shows the assembly version.
        Assert.Equal("Version: " & asm.GetName().Version.ToString(), Find(Of StatusBar)("sbMain").Panels(0).Text)
    End Sub

    <Fact>
    Public Sub LicenceCheckShowsTrialDaysAndDisablesTheFormWithoutValidKey()
        Start()
        ' On the first start with a cleared registry there is exactly one message, and it mentions
        ' the 30 days; Single throws if any other count is seen.
        Assert.Contains("activate it within 30 days of installation", answers.Seen.Single())
        ' The check has written to ClassesRoot, which Mono keeps as files under registryFolder.
        Assert.True(Directory.Exists(Path.Combine(registryFolder, "ClassesRoot")))
        main.Dispose()
        answers.Seen.Clear()
        Start()
        ' A second start finds the trial already begun and shows the days left instead.
        Assert.Contains("There is only 30 days until this product will become disabled.", answers.Seen.Single())
        ' And evaluates both sides, and the graph and the File menu stay usable during the trial.
        Assert.True(main.Graph.Enabled And main.Menu.MenuItems(0).Enabled)
        main.Dispose()
        ' A stored key that does not authenticate leaves no days: the check sends the user to activation.
        answers.Seen.Clear()
        ' CreateSubKey opens the key if it already exists. A value that is no valid key makes the
        ' check count no days left.
        Registry.ClassesRoot.CreateSubKey("MelviNex").SetValue("Options", "not-a-key")
        Start()
        Assert.Contains(answers.Seen, Function(s) s.Contains("You must activate the product to continue using it."))
        Assert.Contains("Product Activation *Not Activated* ", answers.Seen)
        ' Or evaluates every side, so all three controls must be disabled. The second menu,
        ' holding About and activation, stays enabled.
        Assert.False(main.Graph.Enabled Or main.cmdAutoSize.Enabled Or main.Menu.MenuItems(0).Enabled)
        Assert.True(main.Menu.MenuItems(1).Enabled)
    End Sub

    <Fact>
    Public Sub ProductActivationOpensTheRegisterDialog()
        Start()
        Menu(1, 1)
        ' The register dialog's caption is the last text seen, and opening it leaves the chart
        ' enabled while trial days remain.
        Assert.Equal("Product Activation *Not Activated* ", answers.Seen.Last())
        Assert.True(main.Graph.Enabled)
    End Sub
End Class
