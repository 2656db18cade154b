Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.Compatibility

Public Class Main

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InitForm()

    End Sub

    Private Sub mAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mAbout.Click
        Dim about As New frmAbout
        about.ShowDialog()
    End Sub

    ''' <summary>
    ''' Activated fires each time the form gains focus. DLReadCommand is cleared below, so the
    ''' command-line file is loaded only once. Argument 0 is the program path, so argument 1 is the
    ''' file.
    ''' </summary>
    Private Sub Main_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        Dim PrevCursor As System.Windows.Forms.Cursor  'Stores the arrow/egg timer/wrench cursor

        PrevCursor = Me.Cursor  'Save the cursor type so we can set it back when we leave
        'If we need to initiate a file read for starting up.
        If DLReadCommand = True Then
            Dim FileName As String
            If Environment.GetCommandLineArgs.Length > 1 Then
                Dim cmds() As String = Environment.GetCommandLineArgs
                FileName = (Environment.GetCommandLineArgs(1))
            Else
                FileName = ""
            End If
            If FileName <> "" Then   'If a file name provided as part of the command line
                Me.Cursor = Cursors.WaitCursor  'Display egg timer
                ' The two DoEvents let the wait cursor paint before the blocking read.
                Application.DoEvents()
                Application.DoEvents()  'Give the egg timer a shot to start
                ReadDLFile(FileName)
                ComputeGraph()
                ' AutoSizeGraph runs again after ComputeGraph because it reads GrNDataTypes and
                ' GrDataTypeIdx, which ComputeGraph has just refreshed for the new file.
                AutoSizeGraph()
                DrawGraph()
            End If
            DLReadCommand = False
        End If
        Me.Cursor = PrevCursor  'Set the cursor to the arrow or hour glass or interrups

    End Sub

    ''' <summary>
    ''' ScaleShift starts the timer at 500 ms, so the first repeat lags behind the press. The first
    ''' tick drops the interval to 100 ms for rapid repeats while the button is held. MouseUp stops
    ''' the timer.
    ''' </summary>
    Private Sub TmrUpdateGraph_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TmrUpdateGraph.Tick
        'Make sure interval is 1/10th sec or less
        If TmrUpdateGraph.Interval > 100 Then TmrUpdateGraph.Interval = 100
        'Do the graph shift or scale
        ScaleShiftGraph(GrScaleShiftOpr, GrScaleShiftChg)
    End Sub

    Private Sub cmdScaleShift_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnScaleShift_0.MouseUp, btnScaleShift_1.MouseUp, btnScaleShift_2.MouseUp, btnScaleShift_3.MouseUp, btnScaleShift_4.MouseUp, btnScaleShift_5.MouseUp, btnScaleShift_6.MouseUp, btnScaleShift_7.MouseUp, btnScaleShift_8.MouseUp, btnScaleShift_9.MouseUp
        'Disalbe the timer when the button is released
        TmrUpdateGraph.Enabled = False
    End Sub

    ''' <summary>
    ''' This runs from the constructor after InitializeComponent, so the designer controls already
    ''' exist. The check-box positions use DataTypeXoffset, DataTypeYoffset and DataTypePitch as
    ''' they are when the form is built.
    ''' </summary>
    Private Sub InitForm()
        'Initialize certain properties of *this* form.

        'Set the application-wide color scheme.
        Dim appColor As Drawing.Color
        appColor = New Drawing.Color
        appColor = Me.BackColor
        SetApplicationColor(appColor)
        sbBusy.Text = ""

        'Allocate data space for specified number of samples of each of up to 12 data types
        ReDim DLSamples(7, 4999)  'First dimension variables are zero based
        ' These are placeholder sizes. ComputeGraph reallocates both arrays before every draw.
        ReDim GrGraph(1, 1)

        'Allocate the graph color data
        ReDim GrPlotColors(1)

        'The checkbox labels will each have a dedicated color
        DLColors(0) = System.Drawing.Color.Red
        ' The colour index matches DataTypeIndex and the file's data column order.
        DLColors(1) = System.Drawing.Color.Blue
        DLColors(2) = System.Drawing.Color.Green
        DLColors(3) = System.Drawing.Color.Orange
        DLColors(4) = System.Drawing.Color.Yellow
        DLColors(5) = System.Drawing.Color.Purple
        DLColors(6) = System.Drawing.Color.Black
        DLColors(7) = System.Drawing.Color.Pink
        DLColors(8) = System.Drawing.Color.LightGreen
        DLColors(9) = System.Drawing.Color.LightBlue
        DLColors(10) = System.Drawing.Color.Gray
        DLColors(11) = System.Drawing.Color.DarkGray

        'Create the data type controls and align them in the data type group box
        For i As Integer = 0 To 11
            Dim dtCtl As New DataType
            dtCtl.CheckBoxColor = DLColors(i)
            dtCtl.DataTypeIndex = i
            dtCtl.Location = New System.Drawing.Point(DataTypeXoffset, DataTypeYoffset + i * DataTypePitch)
            AddHandler dtCtl.CheckBoxClicked, AddressOf DTCheckBox_Click
            gbDataType.Controls.Add(dtCtl)
        Next

        'Initialize variables assumed at power-on.
        Me.Text = DLTitle
        DLValidData = False
        GrNDataTypes = 0
        GrSampleStart = 0
        GrSampleEnd = 0
        GrInhibitDraw = False
        Graph.Clear()
        ' This makes the first Activated event try the file named on the command line.
        DLReadCommand = True
        UpdateStatus()
        DisableResize = False

    End Sub

    Private Sub SetApplicationColor(ByVal appColor As Drawing.Color)
        'Set the application background colors for the main form.

        Dim menuCtl As Control
        Dim subCtl As Control

        'Loop through all the controls on the form
        For Each menuCtl In Controls
            For Each subCtl In menuCtl.Controls
                menuCtl.BackColor = appColor
            Next subCtl
            menuCtl.BackColor = appColor
        Next menuCtl

        'Set the parent form color
        Me.BackColor = appColor

        'Set the frame background colors
        gbDataType.BackColor = appColor
        gbHeader.BackColor = appColor

        'Set the status bar back ground color
        sbMain.BackColor = appColor

        'Set the graph controls back ground color
        Graph.CtlBackColor = appColor
        lblXAxis_0.BackColor = appColor
        lblXAxis_1.BackColor = appColor
        lblXAxis_2.BackColor = appColor
        lblLeftClick.BackColor = appColor
        lblSampleTime.BackColor = appColor
    End Sub

    ''' <summary>
    ''' Index is not used. ComputeGraph rereads every check box.
    ''' </summary>
    Private Sub DTCheckBox_Click(ByVal Index As Integer, ByVal e As System.EventArgs)
        ComputeGraph()
        DrawGraph()
    End Sub

    ''' <summary>
    ''' The loop converts every child to DataType, so gbDataType must hold only DataType controls.
    ''' When no control has the index, Found stays False and DataTypeObject is left as passed in.
    ''' </summary>
    Private Sub GetDTreference(ByVal Index As Integer, ByRef DataTypeObject As DataType, ByRef Found As Boolean)
        'Loops through the contents of the group box and returns the item matching the 
        'specified index.
        Found = False
        Dim dtCtl As New DataType
        For Each dtCtl In gbDataType.Controls
            If dtCtl.DataTypeIndex = Index Then
                DataTypeObject = dtCtl
                Found = True
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' AutoSizeGraph sets the y limits for the new mode first. While normalising, ComputeGraph then
    ''' replaces them.
    ''' </summary>
    Private Sub chkNormalize_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNormalize.CheckStateChanged
        'When the user interacts with the checkbox that decides whether or not to normalize the graph.
        AutoSizeGraph()
        ComputeGraph()
        DrawGraph()
    End Sub

    Private Sub cmdAutoSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAutoSize.Click
        AutoSizeGraph()
        ComputeGraph()
        DrawGraph()
    End Sub

    Private Sub Graph_MouseMoveEvent(ByVal sender As Object, ByVal e As AxOscilloChartProject.__OscilloChartPro_MouseMoveEvent) Handles Graph.MouseMoveEvent
        'Display the values of the selected data types at the mouse cursor
        Dim idxDT As Integer  'Index pointing to the selected data types
        Dim DTselected As Integer  'Data type number selected
        Dim x As Single  'Holds the x coordinate to be displayed at the mouse cursor
        Dim y As Double  'Holds the y value to be displayed for a data type

        'If left mouse button pressed display the values
        If e.button = 1 Then

            ' All value labels are blanked first, so types that are not plotted show no stale
            ' value.
            For idxDT = 0 To 11
                Dim dtCtl As New DataType
                Dim Found As Boolean = False
                GetDTreference(idxDT, dtCtl, Found)
                If Found = True Then
                    dtCtl.DataTypeValue = "()"
                End If
            Next

            If Graph.CurrentPoint >= 0 Then  'If valid data point
                'plot the values for the selected data types
                For idxDT = 0 To GrNDataTypes - 1
                    DTselected = GrDataTypeIdx(idxDT)
                    Dim dtCtl As New DataType
                    Dim Found As Boolean = False
                    GetDTreference(DTselected, dtCtl, Found)
                    If Found Then
                        ' CurrentPoint is an offset within the displayed range, so GrSampleStart
                        ' is added to reach the stored sample.
                        y = DLSamples(DTselected, CInt(Graph.CurrentPoint + GrSampleStart))
                        dtCtl.DataTypeValue = "(" & FormatNum(y) & ")"
                    End If
                Next

                'plot the sample time 
                x = -DLTriggerStart
                lblSampleTime.Text = VB6.Format(x + ((Graph.CurrentPoint + GrSampleStart) * DLSamplingInterval), "0.0000") & " sec."

            End If
        End If
    End Sub

    ''' <summary>
    ''' The step is fixed when the button is pressed, and every timer tick reuses it through
    ''' GrScaleShiftChg. With normalising on, the y step is 8 units on the normalised scale.
    ''' </summary>
    Private Sub ScaleShift(ByVal Index As Integer)
        'Initiate the scaling and shifting of the graph and restart the timer

        'Don't scale or shift any data type by default
        If DLValidData = True Then
            GrScaleShiftOpr = Index
            Select Case Index
                Case 0 'Increase amplitude sensitivity
                    If chkNormalize.CheckState = CheckState.Unchecked Then
                        'Change by zoom factor
                        GrScaleShiftChg = GrYRange / 25
                    Else
                        'Change by percent
                        GrScaleShiftChg = 8
                    End If
                Case 1 'Reduce amplitude sensitivity
                    If chkNormalize.CheckState = CheckState.Unchecked Then
                        'Change by zoom factor
                        GrScaleShiftChg = GrYRange / 25
                    Else
                        'Change by percent
                        GrScaleShiftChg = 8
                    End If

                Case 2 'Shift graph up
                    GrScaleShiftChg = (Graph.Ymax - Graph.Ymin) / 25
                Case 3 'Shift graph down
                    GrScaleShiftChg = (Graph.Ymax - Graph.Ymin) / 25

                Case 4 'Increase no. of samples displayed (decrease the zoom factor)
                    ' The step is 1/25 of the samples and at least 1. Example: 1000 samples give
                    ' 40. For cases 6 to 9 this value only enables the pan. ScaleShiftGraph
                    ' derives the distance from the displayed span.
                    GrScaleShiftChg = (DLNumSamples / 25)
                    If GrScaleShiftChg < 1 Then
                        GrScaleShiftChg = 1
                    End If
                Case 5 'Decrease no. of samples displayed (increase the zoom factor)
                    GrScaleShiftChg = (DLNumSamples / 25)
                    If GrScaleShiftChg < 1 Then
                        GrScaleShiftChg = 1
                    End If
                Case 6 'Pan 1/10 to the left
                    GrScaleShiftChg = (DLNumSamples / 25)
                    If GrScaleShiftChg < 1 Then
                        GrScaleShiftChg = 1
                    End If
                Case 7 'Pan 1/10 to the right
                    GrScaleShiftChg = (DLNumSamples / 25)
                    If GrScaleShiftChg < 1 Then
                        GrScaleShiftChg = 1
                    End If

                Case 8 'Pan fine left
                    GrScaleShiftChg = (DLNumSamples / 25)
                    If GrScaleShiftChg < 1 Then
                        GrScaleShiftChg = 1
                    End If
                Case 9 'Pan fine right
                    GrScaleShiftChg = (DLNumSamples / 25)
                    If GrScaleShiftChg < 1 Then
                        GrScaleShiftChg = 1
                    End If
            End Select

            'Call the graph operation
            ScaleShiftGraph(GrScaleShiftOpr, GrScaleShiftChg)

            'Start the timer to create a rapid sequence of ScaleShiftGraph calls
            TmrUpdateGraph.Interval = 500  'Delay first subsequent scale/change by half second
            TmrUpdateGraph.Enabled = True
        End If
    End Sub

    Private Sub ScaleShiftGraph(ByRef Operation As Integer, ByRef Change As Single)
        'Scale or shift the graph in the selected manner
        Dim OCXchange As Single  'Faster access variable to Change
        Dim IntChange As Integer  'No. of samples or sample shift
        Dim MinYrange As Single  'Minumem Ymax-ymin

        OCXchange = Change
        IntChange = CInt(Change)
        ' MinYrange is 1% of GrYRange when the data is not normalised. When normalised, it is a
        ' fixed 2 units on the normalised scale.
        If chkNormalize.CheckState = CheckState.Unchecked Then
            MinYrange = GrYRange / 100  'This factor will be used for the NOT NOMALIZED sttings, distance between Ymaxa and Ymin
        Else
            MinYrange = 2  'This factor will be used for the NORMALIZED sttings, distance between Ymaxa and Ymin
        End If

        Select Case Operation
            ' The shrink is capped at the span minus MinYrange, so at least MinYrange stays
            ' visible. Example: with Ymax 110, Ymin -10 and a change of 4, the new limits are 108
            ' and -8.
            Case 0 'Increase amplitude sensitivity
                'Make sure net change does not go less then minimum range
                If OCXchange > (Graph.Ymax - Graph.Ymin - MinYrange) Then
                    OCXchange = CSng(Graph.Ymax - Graph.Ymin - MinYrange)
                End If
                'Get new intermediate max and min for y axis
                If OCXchange > 0 Then  'Only change if change is greater then zero
                    Graph.Ymax = Graph.Ymax - OCXchange / 2
                    Graph.Ymin = Graph.Ymin + OCXchange / 2
                    DrawGraph()
                End If
            Case 1 'Decrease amplitude sensitivity
                Graph.Ymax = Graph.Ymax + OCXchange / 2
                Graph.Ymin = Graph.Ymin - OCXchange / 2
                DrawGraph()
            Case 2 'Shift amplitude trace up 
                Graph.Ymax = Graph.Ymax + OCXchange
                Graph.Ymin = Graph.Ymin + OCXchange
                DrawGraph()
            Case 3 'Shift amplitude trace down
                Graph.Ymax = Graph.Ymax - OCXchange
                Graph.Ymin = Graph.Ymin - OCXchange
                DrawGraph()

            ' This narrows the range from both ends. The change is first capped so that at least
            ' two samples remain. A quarter of (IntChange - 1) is then taken from each end.
            ' Example: with 0..999 and a change of 40, (40 - 1) * 0.25 = 9.75 rounds to 10, which
            ' gives 10..989.
            Case 4 'Increase no. of samples displayed (decrease the zoom factor) 
                'Prevent setting numbser of samples to less then two
                If IntChange > (GrSampleEnd - GrSampleStart - 2) Then
                    IntChange = CInt(GrSampleEnd - GrSampleStart - 2)
                End If
                If IntChange > 1 Then
                    IntChange = ((IntChange - 1) * 0.25)
                    GrSampleEnd = GrSampleEnd - IntChange
                    GrSampleStart = GrSampleStart + IntChange
                    ComputeGraph()
                    DrawGraph()
                End If
            ' This widens the range. A quarter of (IntChange - 1) is added at each end. Any part
            ' that would fall below sample 0 is moved to the end. If the end passes the last
            ' sample, it is clamped to DLNumSamples - 1 and the start is adjusted by the
            ' overshoot.
            Case 5 'Decrease no. of samples displayed (increase the zoom factor)
                'Prevent going over the total number of samples DLNumSamples
                If IntChange > (DLNumSamples - GrSampleEnd + GrSampleStart + 1) Then
                    IntChange = CInt(DLNumSamples - GrSampleEnd + GrSampleStart + 1)
                End If
                If IntChange > 0 Then
                    IntChange = ((IntChange - 1) * 0.25)
                    GrSampleStart = GrSampleStart - IntChange
                    If GrSampleStart < 0 Then
                        'Adjust the result end point to keep the displayed range the same
                        GrSampleEnd = GrSampleEnd - GrSampleStart
                        GrSampleStart = 0
                    End If
                    GrSampleEnd = GrSampleEnd + IntChange
                    If GrSampleEnd >= DLNumSamples Then
                        'Adjust the result end point to keep the displayed range the same
                        GrSampleStart = GrSampleStart - GrSampleEnd + DLNumSamples - 1
                        GrSampleEnd = DLNumSamples - 1
                    End If
                    ComputeGraph()
                    DrawGraph()
                End If

            ' Case 6 moves the range by one tenth of the displayed span and case 8 moves it by
            ' half. Int truncates the step, so a span of 500 moves 50 or 250 samples. Near sample
            ' 0 only the start is set to 0, so the range widens instead of shifting.
            Case 6, 8 'Pan coarse or fine left
                Dim FineCoarseFactor As Integer = 1
                If Operation = 6 Then
                    FineCoarseFactor = 10
                Else
                    FineCoarseFactor = 2
                End If
                IntChange = Int((GrSampleEnd - GrSampleStart) / FineCoarseFactor)
                If OCXchange > 0 Then
                    If GrSampleStart - IntChange >= 0 Then
                        GrSampleEnd = GrSampleEnd - IntChange
                        GrSampleStart = GrSampleStart - IntChange
                    Else
                        GrSampleStart = 0
                    End If
                    ComputeGraph()
                    DrawGraph()
                End If

            ' Case 7 moves the range by one tenth of the span and case 9 moves it by half. Near
            ' the last sample only the end is clamped, so the range widens instead of shifting.
            Case 7, 9 'Pan coarse or fine right
                Dim FineCoarseFactor As Integer = 1
                If Operation = 7 Then
                    FineCoarseFactor = 10
                Else
                    FineCoarseFactor = 2
                End If
                IntChange = Int((GrSampleEnd - GrSampleStart) / FineCoarseFactor)
                If IntChange > 0 Then
                    If GrSampleEnd + IntChange <= DLNumSamples - 1 Then
                        GrSampleEnd = GrSampleEnd + IntChange
                        GrSampleStart = GrSampleStart + IntChange
                    Else
                        GrSampleEnd = DLNumSamples - 1
                    End If
                    ComputeGraph()
                    DrawGraph()
                End If

        End Select
    End Sub

    ''' <summary>
    ''' A plain click shows the values at that point without any mouse movement.
    ''' </summary>
    Private Sub Graph_MouseDownEvent(ByVal sender As Object, ByVal e As AxOscilloChartProject.__OscilloChartPro_MouseDownEvent) Handles Graph.MouseDownEvent
        Call Graph_MouseMoveEvent(Graph, New AxOscilloChartProject.__OscilloChartPro_MouseMoveEvent(e.button, e.shift, e.x, e.y))
    End Sub

    Private Sub Main_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        'Make sure that the x axis labels are adjusted to the new width
        Dim LeftClickCtr, LeftClickWidthDiv2, xLable As Integer

        xLable = lblXAxis_2.Location.X - lblXAxis_0.Location.X
        LeftClickCtr = lblXAxis_0.Location.X
        lblXAxis_1.Location = New System.Drawing.Point(LeftClickCtr + xLable / 2, lblXAxis_1.Location.Y)
        LeftClickWidthDiv2 = lblLeftClick.Width() / 2
        lblLeftClick.Location = New System.Drawing.Point(20 + LeftClickCtr + xLable / 2 - LeftClickWidthDiv2, lblLeftClick.Location.Y)
        ' The labels are still repositioned when the redraw is skipped.
        If DisableResize = True Then Exit Sub
        DrawGraph()
    End Sub

    Private Sub Graph_ZoomIn(ByVal sender As Object, ByVal e As AxOscilloChartProject.__OscilloChartPro_ZoomInEvent) Handles Graph.ZoomIn
        'Called in response to selecting an area of the graph and left clicking. Similar to Rescale.

        Dim ymin As Double              'deg C per spoke minimum
        Dim ymax As Double              'deg C per spoke maximum

        'Get the zoomed out max/min
        ymin = e.ymin
        ' GrSampleEnd is set before GrSampleStart because e.point1 and e.point2 are offsets from
        ' the old start. Swapping the two lines would shift the end by point1.
        ymax = e.ymax
        'Set the next GrSampleEnd
        GrSampleEnd = (GrSampleStart + e.point2)
        'Set the next starting sample 
        GrSampleStart = GrSampleStart + e.point1

        'Set graph in terms of next start & stop points.
        Graph.Ymin = ymin
        Graph.Ymax = ymax

        'Get the initial data
        ComputeGraph()
        Graph.ZoomOut()  ' so we can use .difference
        'Draw the graph
        DrawGraph()
    End Sub

    Private Sub UpdateStatus()
        sbVersion.Text = "Version: " & PdlVersion
        sbBusy.Text = ""
    End Sub

    Private Sub mColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mColor.Click
        Dim PrevBackColor As System.Drawing.Color = Me.BackColor
        ColorDialog1.Color = Me.BackColor
        If (ColorDialog1.ShowDialog() = DialogResult.OK) Then
            Call SetApplicationColor(ColorDialog1.Color)
        End If
    End Sub

    ''' <summary>
    ''' The file starts with a ".title" line. Dotted header tokens follow, and blank lines are
    ''' skipped. A ".data" line ends the header and carries one quoted description per data type.
    ''' After it come DLNumSamples non-empty data lines. The raw header and data text are kept so
    ''' that WriteDLFile can save exactly what was read.
    ''' </summary>
    Private Sub ReadDLFile(ByRef FileName As String)
        'Read in a DataLoger format file.  
        sbBusy.Text = "Reading File..."
        Dim FileHeaderEnd As Boolean
        Dim Line As String  'Current line to parse
        Dim CmdTok As String  'Containes the command token from section being parsed
        Dim StrTok As String  'Contains a string field token from section being parsed
        Dim Samp As Double  'Current sample being read in
        Dim j As Integer  'Index to data type
        Dim k As Integer  'Index to sample no.
        Dim LineCtr As Integer  'Current file line no.
        Dim DataTypesRead As Integer
        Dim SampMax As Integer  'Working var for the redim statement
        Dim i As Integer

        Try
            Dim sr As StreamReader = File.OpenText(FileName)  'Open the file

            ' These stay False and disabled on every early exit, so the graph and save code ignore
            ' a partial load.
            DLValidData = False
            Me.Text = DLTitle
            mSaveAs.Enabled = False

            'Initialize the file header array
            For i = 0 To UBound(DLFileHeader)
                ' Lines left over from a previous file would otherwise be written back out by
                ' WriteDLFile.
                DLFileHeader(i) = ""
            Next

            'Read in the header from the file
            LineCtr = 0
            Line = sr.ReadLine
            DLFileHeader(LineCtr) = Line
            LineCtr += 1
            'Get the file type tag
            CmdTok = GetTokenFld(Line)
            'Get the file type string
            StrTok = GetStringFld(Line)
            ' GetTokenFld lower-cases the token, so the tag matches in any case. The title string
            ' must match exactly.
            If CmdTok <> ".title" Or StrTok <> "Precise DataLogger File, Version 1.0" Then
                Line = ControlChars.CrLf & "Invalid DataLogger file title string, aborting loading"
                Line = Line & ControlChars.CrLf & ControlChars.CrLf & "   " & DLFileHeader(0)
                MsgBox(Line, MsgBoxStyle.Exclamation, "File Format Error")
                GoTo ErrorExit
            End If
            FileHeaderEnd = False
            Do
                Line = sr.ReadLine
                If Line Is Nothing Then
                    MsgBox(ControlChars.CrLf & "Unexpected end of file, aborting loading", MsgBoxStyle.Exclamation, "File Format Error")
                    GoTo ErrorExit
                End If
                If Line <> "" Then
                    ' DLFileHeader has 31 slots. A longer header raises an index error, which the
                    ' Catch below reports.
                    DLFileHeader(LineCtr) = Line
                    LineCtr += 1
                    'Get the cmd token
                    CmdTok = GetTokenFld(Line)
                    'Decode the cmd token
                    Select Case CmdTok
                        Case ".comment"
                            lblComment.Text = GetStringFld(Line)
                        Case ".recording_date"
                            lblDateTime.Text = GetStringFld(Line)
                        Case ".trigger_start"
                            DLTriggerStart = CSng(GetNumberFld(Line))
                        Case ".trigger_stop"
                            DLTriggerEnd = CSng(GetNumberFld(Line))
                        Case ".number_of_data_types"
                            ' The count is capped at 12 to match the twelve controls and the
                            ' arrays sized 0 to 11. The first DLNumDataTypes controls are shown
                            ' and checked, and the rest are hidden and unchecked.
                            DLNumDataTypes = CInt(GetNumberFld(Line))
                            'Sanity check the no. of data types we support (max of 12)
                            If DLNumDataTypes > 12 Then
                                DLNumDataTypes = 12
                            End If
                            'Enable the proper number of data types to select from by making the
                            'proper number visible.  
                            For i = 0 To DLNumDataTypes - 1
                                Dim dtCtl As New DataType
                                Dim Found As Boolean = False
                                GetDTreference(i, dtCtl, Found)
                                If Found = True Then
                                    dtCtl.Visible = True
                                    dtCtl.CheckBoxState = True
                                End If
                            Next
                            For i = DLNumDataTypes To 11
                                Dim dtCtl As New DataType
                                Dim Found As Boolean = False
                                GetDTreference(i, dtCtl, Found)
                                If Found = True Then
                                    dtCtl.Visible = False
                                    dtCtl.CheckBoxState = False
                                End If
                            Next
                        ' Samples beyond DLMaxSamples are never read.
                        Case ".number_of_samples"
                            'Extract the sample number
                            DLNumSamples = CInt(GetNumberFld(Line))
                            'Sanity check the no. of data samples we support
                            If DLNumSamples > DLMaxSamples Then
                                Dim Message As String = ""
                                Message &= "The total number of samples " & CStr(DLNumSamples) & " is greater then" & ControlChars.CrLf
                                Message &= "what can be managed by this utility.  The data has been truncated " & ControlChars.CrLf
                                Message &= "to the first " & CStr(DLMaxSamples) & " data points."
                                MessageBox.Show(Me, Message, "To Many Data Points", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                DLNumSamples = DLMaxSamples
                            End If
                            lblNumberOfSamples.Text = Str(DLNumSamples)
                        Case ".sampling_interval"
                            DLSamplingInterval = CSng(GetNumberFld(Line))
                            lblSamplingInterval.Text = Str(DLSamplingInterval)
                        Case ".data"
                            StrTok = GetStringFld(Line)
                            ' The loop runs DLNumDataTypes times, so ".number_of_data_types" must
                            ' come before ".data".
                            For j = 0 To DLNumDataTypes - 1
                                Dim dtCtl As New DataType
                                Dim Found As Boolean = False
                                GetDTreference(j, dtCtl, Found)
                                If Found = True Then
                                    dtCtl.DataTypeDescription = GetStringFld(Line)
                                End If
                            Next
                            FileHeaderEnd = True
                        Case Else
                            Line = ControlChars.CrLf & "Unknown file header line, aborting loading"
                            Line = Line & ControlChars.CrLf & ControlChars.CrLf & "   " & DLFileHeader(LineCtr - 1)
                            MsgBox(Line, MsgBoxStyle.Exclamation, "File Format Error")
                            GoTo ErrorExit
                    End Select
                    If FileHeaderEnd = True Then Exit Do
                End If
            Loop

            'DLSample() is used in drawing operations many times
            'Redimension as necessary (more efficient this way)
            If DLNumDataTypes > 8 Or DLNumSamples > 5000 Then
                'Get the dimensions for the redim statement
                DataTypesRead = DLNumDataTypes
                SampMax = DLNumSamples
                If DataTypesRead < 8 Then DataTypesRead = 8
                If SampMax < 5000 Then SampMax = 5000
                ' Reallocation happens only when a file exceeds 8 types or 5000 samples, and never
                ' below those sizes. Example: 3 types with 20000 samples gives 8 x 20000.
                ReDim DLSamples(DataTypesRead - 1, SampMax - 1)
            End If

            ' With zero samples this makes an empty array, and no data lines are read.
            ReDim DLFileData(DLNumSamples - 1)

            'Initialize the DLMax array
            For j = 0 To DLNumDataTypes - 1
                'Use the appropriate minimum value for the value type
                DLMax(j) = -1.0E+20
                ' The extremes start at plus and minus 1E+20 so that the first sample replaces
                ' them.
                DLMin(j) = 1.0E+20
                DLMaxAbs(j) = 0
            Next

            'Read in the samples from the file 
            For k = 0 To DLNumSamples - 1
                Do
                    Line = sr.ReadLine
                    If Line Is Nothing Then
                        MsgBox(ControlChars.CrLf & "Unexpected end of file, aborting loading", MsgBoxStyle.Exclamation, "File Format Error")
                        GoTo ErrorExit
                    End If
                Loop While Line = ""
                DLFileData(k) = Line
                'Pick off the time data
                Samp = GetNumberFld(Line)
                ' The first two comma fields of each data line are read and discarded. The
                ' following DLNumDataTypes fields are the samples.
                Samp = GetNumberFld(Line)
                For j = 0 To DLNumDataTypes - 1
                    Samp = GetNumberFld(Line)
                    DLSamples(j, k) = Samp
                    If Samp > DLMax(j) Then DLMax(j) = CSng(Samp)
                    If Samp < DLMin(j) Then DLMin(j) = CSng(Samp)
                Next
            Next

            'Initialize DLMaxAbs array
            For j = 0 To DLNumDataTypes - 1
                ' Example: min -7 and max 3 give 7.
                DLMaxAbs(j) = Math.Abs(DLMax(j))
                If DLMaxAbs(j) < Math.Abs(DLMin(j)) Then DLMaxAbs(j) = Math.Abs(DLMin(j))
            Next


            sr.Close()  'close file
            Me.Text = DLTitle & " - " & FileName 'Update the window title
            sbFile.Text = "File: " & FileName 'Update the status bar

            'Set the initial graph sample start and sample end (effective horizontal axis of the graph)
            GrSampleStart = 0
            GrSampleEnd = DLNumSamples - 1  'Initial state is to display all of the data

            ' Start and end cover the whole file here, so AutoSizeGraph asks no question. It still
            ' uses the previous selection, so the caller runs ComputeGraph afterwards.
            AutoSizeGraph()  'Pick the limits to allow all data for any data type in one go

            mSaveAs.Enabled = True
            DLValidData = True


        Catch caught As Exception
            MessageBox.Show(caught.Message & " " & CStr(Err.Number), "Read File Error", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            sbBusy.Text = ""
        End Try

' This is reached by GoTo from the format checks, and by fall-through after a successful read or
' after the Catch.
ErrorExit:
        sbBusy.Text = ""
    End Sub

    ''' <summary>
    ''' Stg is passed ByRef and loses the token. Example: ".comment "x"" returns ".comment" and
    ''' leaves " "x"". When there is no leading dot, "" is returned and Stg is only left-trimmed.
    ''' </summary>
    Private Function GetTokenFld(ByRef Stg As String) As String
        ' Return the token field beginning at the beginning of this string.
        Dim pos As Integer
        Dim result As String

        ' Trim leading blanks.
        Stg = LTrim(Stg)

        result = ""

        ' Is this a token field?
        If Stg.StartsWith(".") Then

            ' Find the rest of the token record.
            pos = InStr(1, Stg, " ", CompareMethod.Text)
            If pos > 0 Then
                ' Return what we found.
                result = Stg.Substring(0, pos - 1).ToLower()

                ' Chop this part off the string.
                Stg = Mid$(Stg, pos)
            Else
                result = LCase(Stg)
                Stg = ""
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' Example: ""abc", "def"" returns abc and leaves " "def"". When a leading or closing quote is
    ''' missing, the rest of the line is discarded, so later fields on that line come back empty.
    ''' </summary>
    Private Function GetStringFld(ByRef Stg As String) As String
        'Return characters enclosed within quotes.
        Dim pos As Integer
        Dim result As String

        ' Trim leading blanks.
        Stg = LTrim(Stg)

        result = ""

        ' Is this a string field?
        If Stg.StartsWith(DLQuote) Then
            pos = InStr(2, Stg, DLQuote, CompareMethod.Text)
            If pos > 0 Then
                ' Return what we found.
                result = Mid$(Stg, 2, pos - 2)

                ' Chop off this part of the string.
                Stg = LTrim$(Mid$(Stg, pos + 1))

                ' Remove the ", " part if it's present.
                If Stg.StartsWith(",") Then Stg = Mid$(Stg, 2)
            Else
                ' There is no closing quote. Discard the rest of the line.
                Stg = ""
            End If
        Else
            ' There's no leading quote. Do not interpret
            ' the string.
            Stg = ""
        End If

        Return result
    End Function

    ''' <summary>
    ''' Val reads the leading number with "." as the decimal point and returns 0 when there is none.
    ''' Example: "1.5, 2" returns 1.5 and leaves " 2". When there is no comma, Stg is emptied, so
    ''' every later call returns 0.
    ''' </summary>
    Private Function GetNumberFld(ByRef Stg As String) As Double
        ' Return a number.
        Dim pos As Integer
        Dim result As Double

        result = Val(Stg)

        pos = InStr(1, Stg, ",", CompareMethod.Text)
        If pos > 0 Then
            ' Remove this field so we can find the next one.
            Stg = Mid$(Stg, pos + 1)
        Else
            Stg = ""
        End If
        Return result
    End Function

    ''' <summary>
    ''' Non-empty header lines are written first, then the raw data lines as read, then ".End". Each
    ''' line ends with a line feed only. View changes are not saved.
    ''' </summary>
    Private Sub WriteDLFile(ByRef FileName As String)
        On Error GoTo Save_Error

        Dim fso, tFile, s As Object
        Dim Temp As String
        Dim LineCtr As Integer
        Dim i As Integer

        fso = CreateObject("Scripting.FileSystemObject")
        'Check For File Existing
        Temp = Dir(FileName)

        If Temp <> "" Then

            Temp = "The file " & FileName & " already exists." & ControlChars.CrLf & ControlChars.CrLf
            Temp = Temp & "Do you want to replace this file?"

            s = MsgBox(Temp, MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "File Error")
            If s = MsgBoxResult.Yes Then
                ' CreateTextFile is called with overwrite False, so an existing file must be
                ' deleted first.
                fso.GetFile(FileName).Delete()
            Else
                GoTo Save_Exit
            End If
        End If

        'Open a new file
        tFile = fso.CreateTextFile(FileName, False)


        'Write the header
        For LineCtr = 0 To UBound(DLFileHeader)
            If DLFileHeader(LineCtr) <> "" Then
                'Write to file
                tFile.write(DLFileHeader(LineCtr) & Chr(10))
            End If
        Next

        'Write the sample data to the file
        For i = 0 To UBound(DLFileData)
            tFile.write(DLFileData(i) & Chr(10))
        Next
        tFile.write(".End" & Chr(10))


        tFile.Close()
        sbFile.Text = "File: " & FileName 'Update the status bar
        Exit Sub

Save_Error:  'When change the input the file name assume the same error message

        Temp = ControlChars.CrLf & "Error code: " & CStr(Err.Number) & ControlChars.CrLf & ControlChars.CrLf
        Temp = Temp & "      " & Chr(34) & Err.Description & Chr(34)
        s = MsgBox(Temp, MsgBoxStyle.Exclamation, "Disk Write Error")

Save_Exit:
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' If the view is narrower than the whole file, the user is asked whether to reset the x range.
    ''' Without normalising, the y limits add 10% of the combined range of the selected types.
    ''' Example: min -5 and max 15 give -7..17. GrYRange is updated only on this path.
    ''' </summary>
    Private Sub AutoSizeGraph()

        'The sample range may change even if the number of data types changed to better use
        'the available real estate.  
        Dim idxDT As Integer  'Index pointing to the selected data types
        Dim DTMax As Double  'Max value found for those data types
        Dim DTMin As Double  'Min value found for those data type
        Dim MsgText As String  'Message to be displayed on message box

        'Optionally reset zoom in to full display
        MsgText = "Do you want to reset graph 'X' range?"
        If GrSampleStart > 0 Or GrSampleEnd < DLNumSamples - 1 Then
            If MessageBox.Show(MsgText, "Reset Range?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                GrSampleStart = 0
                GrSampleEnd = DLNumSamples - 1
            End If
        End If

        'Autoscale the y-axis to show all data (changed by a user click on the chkNomalize check box)

        'Set the y-axis view so that all the selected data is visible.  
        If chkNormalize.CheckState = CheckState.Unchecked Then
            'We don't normalize the data.  Pick the max and min values for the applicable
            'data traces to determinte DTMax and DTMin.
            DTMax = -1.0E+20  'Set to worst case for data types selected
            DTMin = 1.0E+20  'Set to best case for data types selected
            'Go thorugh the selected data types and figure out the max and min values
            For idxDT = 0 To GrNDataTypes - 1
                'Get an index pointing to the data for the selected data type
                If DLMax(GrDataTypeIdx(idxDT)) > DTMax Then DTMax = DLMax(GrDataTypeIdx(idxDT))
                If DLMin(GrDataTypeIdx(idxDT)) < DTMin Then DTMin = DLMin(GrDataTypeIdx(idxDT))
            Next
            'Compute the sample min and max once for a multitude of samples
            GrYRange = DTMax - DTMin
            Graph.Ymin = DTMin - Math.Abs(GrYRange / 10)   ' -10% below min
            Graph.Ymax = DTMax + Math.Abs(GrYRange / 10)   ' +10% above max
        Else
            'The user wants all the data traces normalized; if the no. of selected data types
            'changed we need to rescale the graph.
            Graph.Ymax = 100  'max of ? degrees
            ' ComputeGraph replaces these limits with data-based ones while normalising.
            Graph.Ymin = -100  'min of ? degrees
        End If

    End Sub

    ''' <summary>
    ''' The selection is rebuilt from the first DLNumDataTypes check boxes. When none is checked or
    ''' no data is loaded, GrGraph and the limits are left unchanged. The Single range bounds are
    ''' rounded by the Integer For loops.
    ''' </summary>
    Private Sub ComputeGraph()

        'Check for breaking conditons first
        Dim SampleNo As Integer  'Current sample no. being computed
        Dim DTselected As Integer  'Data type index selected
        Dim sampMin As Single = 100  'Minimum sample value found on y-value needed to normalize the graph
        Dim sampMax As Single = -100  'Maximum sample value found on y-value needed to normalize the graph
        Dim ampSem As Single  'Amount to add to yval max and min (sample max and min)
        Dim sampy As Double   'Scaled sample value
        Dim i As Integer

        'Set the y-axis view so that all the selected data is visible.  We need to figure out
        'the maximum and minimum sample values before we can draw the data.  
        'Loop through the data types and select the data to display 
        GrNDataTypes = 0
        For i = 0 To DLNumDataTypes - 1
            'Find the data type in the group box control
            Dim dtCtl As New DataType
            Dim Found As Boolean = False
            GetDTreference(i, dtCtl, Found)
            If Found = True Then
                If dtCtl.CheckBoxState = True Then
                    GrDataTypeIdx(GrNDataTypes) = i
                    GrNDataTypes += 1
                End If
            End If
        Next

        'If no data types selected then there is nothing that can be displayed
        If GrNDataTypes = 0 Or DLValidData = False Then Exit Sub


        'Prepare the graph data trace array
        'ReDim the graph array for the new number of data types and data samples
        ReDim GrGraph(GrNDataTypes - 1, GrSampleEnd - GrSampleStart)
        'ReDim the plot color array
        ReDim GrPlotColors(GrNDataTypes - 1)
        For i = 0 To GrNDataTypes - 1
            DTselected = GrDataTypeIdx(i)  'Data type to display
            'Get the plot color for this data type (in OLE color)
            GrPlotColors(i) = Drawing.ColorTranslator.ToOle(DLColors(DTselected))

            ' A type whose samples all hold one value has equal min and max, so it is copied raw
            ' instead of being divided by zero.
            If chkNormalize.CheckState = CheckState.Unchecked Or DLMax(DTselected) = DLMin(DTselected) Then
                'Only scale the time axis
                For SampleNo = GrSampleStart To GrSampleEnd
                    GrGraph(i, SampleNo - GrSampleStart) = DLSamples(DTselected, SampleNo)
                Next
            Else
                'Scale the time and y axis for all data traces
                For SampleNo = GrSampleStart To GrSampleEnd
                    'Scale and write the value into the graph
                    sampy = CDbl(100 * (DLSamples(DTselected, SampleNo) - DLMin(DTselected)) / (DLMax(DTselected) - DLMin(DTselected)))
                    ' Each sample is mapped to 0..100 between its own type's min and max. Example:
                    ' min 2, max 12 and a sample of 7 give 50. Results outside plus or minus 200
                    ' are replaced by 50.
                    If CDbl(sampy) > 200 Or CDbl(sampy) < -200 Then sampy = 50
                    GrGraph(i, SampleNo - GrSampleStart) = sampy
                    If sampy < sampMin Then sampMin = CSng(sampy)
                    If sampy > sampMax Then sampMax = CSng(sampy)
                Next
            End If
        Next

        'Add elbow room between the max and min samples and the y-axis  values
        If chkNormalize.CheckState = CheckState.Checked Then
            ' sampMin and sampMax still at their starting values means no sample was normalised. A
            ' flat trace is widened by 1 at one end.
            If sampMax = -100 And sampMin = 100 Then
                sampMax = 0.01
                sampMin = -0.01
            ElseIf sampMax - sampMin = 0 Then
                If CInt(sampMax) = 100 Or sampMax = 0 Then sampMin -= 1
                If CInt(sampMin) = -100 Or CInt(sampMin) = 0 Then sampMax += 1
            End If
            'Get the amount to add
            ampSem = (sampMax - sampMin) / 2
            'Add/subtract 5% from max & min respectively
            sampMax = sampMax + (ampSem * 0.05)
            ' The margin is 5% of half the span. Example: 0..100 becomes -2.5..102.5.
            sampMin = sampMin - (ampSem * 0.05)
            Graph.Ymax = sampMax  'max of ? degrees
            Graph.Ymin = sampMin  'min of ? degrees
        End If

        'If sampMax = sampMin and range is one up
        If Graph.Ymax - Graph.Ymin < 0.001 Then
            Graph.Ymax += 0.001  'max of ? degrees
            Graph.Ymin -= 0.001  'min of ? degrees
        End If
    End Sub

    ''' <summary>
    ''' Nothing is drawn while the form is minimised. GrInhibitDraw makes the range boxes' Leave
    ''' handlers ignore input while the chart is being updated.
    ''' </summary>
    Private Sub DrawGraph()
        'Redraw the graph and scales from the graph data array

        Dim XY As Single
        Dim ctStart, ctEnd As Double

        sbBusy.Text = "Refreshing..."
        'Prevent premature draws
        If Me.WindowState <> FormWindowState.Minimized Then

            'Remember to stop other events from calling draw (to avoid recursion)
            GrInhibitDraw = True
            'Clear the graph
            Graph.Clear()

            'Make sure the y range is not less then .001
            If Graph.Ymax - Graph.Ymin < 0.001 Then
                Graph.Ymax += 0.001  'max of ? degrees
                Graph.Ymin -= 0.001  'min of ? degrees
            End If

            If DLValidData = True And GrNDataTypes <> 0 Then
                'Draw the graph
                Graph.PlotColors = GrPlotColors  'OcxPlotColors
                Graph.PlotStyle = OscilloChartProject.PlotStyleEnum.pgElines
                ' The rows of GrGraph become traces, coloured in the same order as PlotColors.
                Graph.value = GrGraph

                XY = CSng(-DLTriggerStart)
                ' The axis times are -DLTriggerStart + sample * DLSamplingInterval. Example: a
                ' trigger start of 1, an interval of 0.01 and a range of 100..300 give 0.000,
                ' 1.000 and 2.000.
                ctStart = XY + (GrSampleStart * DLSamplingInterval)
                lblXAxis_0.Text = VB6.Format(ctStart, "0.000")
                lblXAxis_1.Text = VB6.Format(XY + ((GrSampleEnd + GrSampleStart) / 2 * DLSamplingInterval), "0.000")
                ctEnd = XY + (GrSampleEnd * DLSamplingInterval)
                lblXAxis_2.Text = VB6.Format(ctEnd, "0.000")
                txtRange_2.Text = VB6.Format(ctStart, "0.000")
                txtRange_3.Text = VB6.Format(ctEnd, "0.000")
                txtRange_0.Text = FormatNum(Graph.Ymax)
                txtRange_1.Text = FormatNum(Graph.Ymin)


            End If

            'Allow other events to call draw
            GrInhibitDraw = False
        End If

        'Reset status 
        sbBusy.Text = ""

    End Sub

    ''' <summary>
    ''' Magnitudes below 0.001 or from one million up use exponent form. Example: 12.5 gives "12.5".
    ''' </summary>
    Private Function FormatNum(ByRef Num As Double) As String
        Dim sNum As Single
        Dim strRet As String
        sNum = CSng(Math.Abs(Num))
        If sNum < 0.001 Then
            strRet = VB6.Format(Num, "#####E+##")
        ElseIf sNum < 1000 Then
            strRet = VB6.Format(Num, "###.#####")
        ElseIf sNum < 1000000 Then
            strRet = VB6.Format(Num, "######.##")
        Else
            strRet = VB6.Format(Num, "#####E+##")
        End If
        Return strRet
    End Function

    Private Sub btnScaleShift_0_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnScaleShift_0.MouseDown
        'Do the scale or shift operation common code
        ScaleShift(0)
    End Sub

    Private Sub btnScaleShift_1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnScaleShift_1.MouseDown
        'Do the scale or shift operation common code
        ScaleShift(1)
    End Sub

    Private Sub btnScaleShift_2_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnScaleShift_2.MouseDown
        'Do the scale or shift operation common code
        ScaleShift(2)
    End Sub

    Private Sub btnScaleShift_3_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnScaleShift_3.MouseDown
        'Do the scale or shift operation common code
        ScaleShift(3)
    End Sub

    Private Sub btnScaleShift_4_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnScaleShift_4.MouseDown
        'Do the scale or shift operation common code
        ScaleShift(4)
    End Sub

    Private Sub btnScaleShift_5_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnScaleShift_5.MouseDown
        'Do the scale or shift operation common code
        ScaleShift(5)
    End Sub

    Private Sub btnScaleShift_6_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnScaleShift_6.MouseDown
        'Do the scale or shift operation common code
        ScaleShift(6)
    End Sub

    Private Sub btnScaleShift_7_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnScaleShift_7.MouseDown
        'Do the scale or shift operation common code
        ScaleShift(7)
    End Sub

    Private Sub btnScaleShift_8_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnScaleShift_8.MouseDown
        'Do the scale or shift operation common code
        ScaleShift(8)
    End Sub

    Private Sub btnScaleShift_9_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnScaleShift_9.MouseDown
        'Do the scale or shift operation common code
        ScaleShift(9)
    End Sub

    Private Sub txtRange_2_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRange_2.Leave
        'Request a change to the new scale start
        Try
            If GrInhibitDraw = False And DLValidData Then
                Dim NewRange As Double
                Dim NewSample As Single
                NewRange = CDbl(txtRange_2.Text)
                ' Time is converted to a sample as (t + DLTriggerStart) / DLSamplingInterval, with
                ' no rounding. Example: t 0.5, trigger start 1 and interval 0.01 give 150. A value
                ' outside 0 to GrSampleEnd is ignored, and the redraw restores the box text.
                NewSample = CSng((NewRange + DLTriggerStart) / DLSamplingInterval)
                If NewSample >= 0 And NewSample < GrSampleEnd Then
                    GrSampleStart = NewSample
                End If
                ComputeGraph()
                DrawGraph()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Invalid data entry", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try
    End Sub

    Private Sub txtRange_1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRange_1.Leave
        'Request a change to the new vertical minimum
        Try
            If GrInhibitDraw = False And DLValidData Then
                Dim NewRange As Double
                NewRange = CDbl(txtRange_1.Text)
                ' While normalising, ComputeGraph overwrites Ymin and Ymax. A typed limit therefore
                ' only holds with Normalize off.
                If NewRange < Graph.Ymax Then Graph.Ymin = NewRange
                ComputeGraph()
                DrawGraph()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Invalid data entry", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try
    End Sub

    Private Sub txtRange_0_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRange_0.Leave
        'Request a change to the new vertical maximum
        Try
            If GrInhibitDraw = False And DLValidData Then
                Dim NewRange As Double
                NewRange = CDbl(txtRange_0.Text)
                ' As with Ymin, this value only holds with Normalize off.
                If NewRange > Graph.Ymin Then Graph.Ymax = NewRange
                ComputeGraph()
                DrawGraph()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Invalid data entry", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try
    End Sub

    Private Sub txtRange_3_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRange_3.Leave
        'Request a change to the new scale end
        Try
            If GrInhibitDraw = False And DLValidData Then
                Dim NewRange As Double
                Dim NewSample As Integer
                NewRange = CDbl(txtRange_3.Text)
                ' CInt rounds to the nearest sample. The end must stay after the start and within
                ' the file.
                NewSample = CInt((NewRange + DLTriggerStart) / DLSamplingInterval)
                If NewSample <= DLNumSamples - 1 And NewSample > GrSampleStart Then
                    GrSampleEnd = NewSample
                End If
                ComputeGraph()
                DrawGraph()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Invalid data entry", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try
    End Sub

    ''' <summary>
    ''' Enter applies the value without leaving the box.
    ''' </summary>
    Private Sub txtRange_2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRange_2.KeyPress
        'Call the leave routine if return pressed
        If e.KeyChar = ControlChars.Cr Then txtRange_2_Leave(sender, e)
    End Sub

    Private Sub txtRange_3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRange_3.KeyPress
        'Call the leave routine if return pressed
        If e.KeyChar = ControlChars.Cr Then txtRange_3_Leave(sender, e)
    End Sub

    Private Sub txtRange_1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRange_1.KeyPress
        'Call the leave routine if return pressed
        If e.KeyChar = ControlChars.Cr Then txtRange_1_Leave(sender, e)
    End Sub

    Private Sub txtRange_0_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRange_0.KeyPress
        'Call the leave routine if return pressed
        If e.KeyChar = ControlChars.Cr Then txtRange_0_Leave(sender, e)
    End Sub

    Private Sub mLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mLoad.Click
        'Load .pdl files here.
        With OpenFileDialog1
            .CheckFileExists = True
            .ShowReadOnly = False
            .Filter = "DataLogger Files (*.pdl)|*.pdl|All Files|*.*"
            .FilterIndex = 1
            If .ShowDialog() = DialogResult.OK Then
                'Reading the file also sets the title of the parent form
                ReadDLFile(.FileName)
                ' Unlike the command-line path, AutoSizeGraph is not repeated after ComputeGraph
                ' here. After a failed read DLValidData is False, so the graph is only cleared.
                ComputeGraph()
                DrawGraph()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Close and Dispose both run, so nothing on the form may be used afterwards.
    ''' </summary>
    Private Sub mExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mExit.Click
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub mSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mSaveAs.Click
        'Write a DataLogger (.pdl) file.
        With SaveFileDialog1

            .CheckFileExists = False
            .OverwritePrompt = True
            .Filter = "DataLoger Files (*.pdl)|*.pdl|All Files (*.*)|*.*"
            .FilterIndex = 1
            If .ShowDialog() = DialogResult.OK Then
                WriteDLFile(.FileName)
            End If

        End With
    End Sub

    Private Sub helpProductActivationMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles helpProductActivationMenuItem.Click
        ' Handle the click event of the MenuItem
        Dim d As New License.vb.dlgRegister
        d.ShowDialog()
        Me.SetActivationState()
    End Sub

    ''' <summary>
    ''' GDS_Activated is examined after the call. Zero disables every menu and top-level control
    ''' except Help and Product Activation. Every other value leaves the form as it is.
    ''' </summary>
    Private Sub SetActivationState()
        Dim lKey As New License.vb.Key
        lKey.GDS_RemainingTime(GDS_Activated, False)
        Select Case GDS_Activated
            Case 0
                For Each menuItem1 As System.Windows.Forms.MenuItem In Me.MainMenu1.MenuItems
                    menuItem1.Enabled = False
                Next
                For Each ctl As System.Windows.Forms.Control In Me.Controls
                    ctl.Enabled = False
                Next
                Me.mHelp.Enabled = True
                Me.helpProductActivationMenuItem.Enabled = True
            Case -1

        End Select
    End Sub

    ''' <summary>
    ''' Load runs before the first Activated event, so the activation dialog appears before any
    ''' command-line file is read.
    ''' </summary>
    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Perform the first time code.
        Dim lKey As New License.vb.Key
        Dim frstRun As Boolean = lKey.GDS_RemainingTime(GDS_Activated, True)
        If frstRun = True Then
            Dim param As New Object
            Dim evnt As New EventArgs
            helpProductActivationMenuItem_Click(param, evnt)
            SetActivationState()
        End If

    End Sub

End Class
