Option Strict On
Option Explicit On 

Imports System.io
Imports System.Drawing.Printing
''' <summary>
''' Arrays indexed 0 to 11 cover the twelve data types, one for each check-box control that Main
''' builds.
''' </summary>
Module ModuleMain
    '
    ' Define the acquired max number of data types and sample points
    '
    Public Const DLMaxDataTypes As Integer = 12
    Public Const DLDefDataTypes As Integer = 8
    Public Const DLDefSamples As Integer = 5000
    ''' <summary>
    ''' Unlike the constants above, this limit is a variable and can change at run time.
    ''' </summary>
    Public DLMaxSamples As Integer = 32000  'Max no of samples we support
    Public DLTitle As String = "Precise Datalogger"  'Application title
    Public DLVersion As String  'Version no string
    Public DLQuote As String = ControlChars.Quote  'Use to find string fields in parsing dfx file

    Public DataTypePitch As Integer = 30  'The number of pixels of y separation between data type check boxes
    Public DataTypeYoffset As Integer = 20  'Base offset position of the following two
    Public DataTypeXoffset As Integer = 10  'Base offset position of the following two
    Public DisableResize As Boolean = True     'License check, initial setting will disable the graph resize. Activates after license check complete.

    Public DLReadCommand As Boolean = True  'If true, Main will read commad line parameters
    Public DLOpenCloseFile As Boolean  'Tie three constants below
    Public DLWriteCommand As Boolean  'If true, Main will write commad line specified file
    Public DLCommandLine As String  'Text string name of command line parameter

    Public DLFileData() As String  'DataLogger file data lines
    ''' <summary>
    ''' Declares 31 entries, indexes 0 to 30.
    ''' </summary>
    Public DLFileHeader(30) As String  'DataLogger file header lines
    Public DLValidData As Boolean  'True if we have good data for display and file save
    ''' <summary>
    ''' Visual Basic array bounds are upper indexes, so each per-type array holds DLMaxDataTypes
    ''' elements, indexed 0 to 11.
    ''' </summary>
    Public DLMax(DLMaxDataTypes - 1) As Single  'Max sample value for each data type
    Public DLMin(DLMaxDataTypes - 1) As Single  'Min sample value for each data type
    ''' <summary>
    ''' ComputeGraph plots a type unnormalised when this value is zero.
    ''' </summary>
    Public DLMaxAbs(DLMaxDataTypes - 1) As Single  'Max absolute value (min, max) byte data type
    '
    ' Data Type Start and End times.
    '
    Public DLTriggerStart As Double  'Trigger start time in seconds
    Public DLTriggerEnd As Double  'Trigger stop time in seconds
    Public DLNumDataTypes As Integer  'Number of data types stored
    Public DLNumSamples As Integer  'Number of data samples
    Public DLSamplingInterval As Single  'Sampling interval in seconds

    ''' <summary>
    ''' The first index is the data type and the second is the sample number. Main allocates at
    ''' least 8 x 5000 and only ever grows this array, so its bounds can exceed the loaded counts.
    ''' </summary>
    Public DLSamples(,) As Double  'Data samples
    Public DLColors(DLMaxDataTypes - 1) As Color  'OLE value containing the data traces colors
    Public DLCheckBoxEnabled(11) As Boolean 'True if data type's check box is enabled

    '
    ' Graphic globals
    '

    ''' <summary>
    ''' Rows follow the order of GrDataTypeIdx. Columns are offsets from GrSampleStart, so there are
    ''' GrSampleEnd - GrSampleStart + 1 of them.
    ''' </summary>
    Public GrGraph(,) As Double  'Data="sample no."; row="data type selected no."
    Public GrPlotColors() As Integer  'Min values (like colors below)
    Public GrDataTypeIdx(DLMaxDataTypes - 1) As Integer  'Array containing data type numbers to plot
    Public GrNDataTypes As Integer  'Number of data types to plot
    Public GrSampleStart As Single   'Starting sample no. within range defined with ntrig and nstop
    ''' <summary>
    ''' GrSampleStart and GrSampleEnd are inclusive sample indices held as Single.
    ''' </summary>
    Public GrSampleEnd As Single  'Ending sample no. within range defined with ntrig and nstop
    Public GrScaleShiftOpr As Integer  'Constant value is the graph is being increment or decremented
    Public Const GrVShowLess As Integer = 0
    Public Const GrVShowMore As Integer = 1
    Public Const GrVMoveUp As Integer = 2
    Public Const GrVMoveDown As Integer = 3
    Public Const GrHShowLess As Integer = 4
    Public Const GrHShowMore As Integer = 5
    Public Const GrHMoveLeft As Integer = 6
    Public Const GrHMoveRight As Integer = 7
    Public Const GrHMoveLeftFast As Integer = 8
    Public Const GrHMoveRightFast As Integer = 9

    Public GrScaleShiftChg As Single  'Magnitude of the change
    Public GrYRange As Single  'Range of graph in the "y" direction
    Public GrInhibitDraw As Boolean  'When true prevents ReducData from calling DrawGraph

    ''' <summary>
    ''' Field initializers run in declaration order, so asInfo must stay above the Pdl fields that
    ''' read it. Moved below them, it would still be Nothing when they are set.
    ''' </summary>
    Dim asInfo As AssemblyInfo = New AssemblyInfo
    Public PdlTitle As String = asInfo.Title
    Public PdlVersion As String = asInfo.Version  'Version string shown in the status bar
    Public PdlDate As String = asInfo.BuildDate
    Public PdlCopyright As String = asInfo.Copyright
    Public PdlDescription As String = asInfo.Description
    Public PdlCodebase As String = asInfo.CodeBase

    Public DLStarted As Boolean         'initial flag to say app has run once. Used in license check.
    ''' <summary>
    ''' When this is zero, SetActivationState disables the menus and the controls.
    ''' </summary>
    Public GDS_Activated As Integer = 0     'License check, remaining days or equals zero if not activated.

End Module
