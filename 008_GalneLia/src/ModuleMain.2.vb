Option Strict On
Option Explicit On 

Imports System.io
Imports System.Drawing.Printing
''' <summary>
''' Arrays indexed 0 to 11 cover the twelve data types, one for each check-box control that Main
''' builds.
''' </summary>
Module ModuleMain

    Public DLFileHeader(30) As String  'DataLogger file header lines
    Public DLFileData() As String  'DataLogger file data lines
    ''' <summary>
    ''' The first index is the data type and the second is the sample number. Main allocates at
    ''' least 8 x 5000 and only ever grows this array, so its bounds can exceed the loaded counts.
    ''' </summary>
    Public DLSamples(,) As Double  'Data samples
    Public DLMax(11) As Single  'Max sample value for each data type
    Public DLMin(11) As Single  'Min sample value for each data type
    ''' <summary>
    ''' ComputeGraph plots a type unnormalised when this value is zero.
    ''' </summary>
    Public DLMaxAbs(11) As Single  'Max absolute value (min, max) byte data type
    Public DLTitle As String  'Application title
    Public DLVersion As String  'Version no string
    Public PdlVersion As String  'Version string shown in the status bar
    Public DLNumDataTypes As Integer  'Number of data types stored
    Public DLNumSamples As Integer  'Number of data samples
    Public DLSamplingInterval As Single  'Sampling interval in seconds
    Public DLTriggerStart As Single  'Trigger start time in seconds
    Public DLTriggerEnd As Single  'Trigger stop time in seconds
    Public DLOpenCloseFile As Boolean  'Tie three constants below
    Public DLReadCommand As Boolean  'If true, Main will read commad line parameters
    Public DLWriteCommand As Boolean  'If true, Main will write commad line specified file
    Public DLCommandLine As String  'Text string name of command line parameter
    Public DLValidData As Boolean  'True if we have good data for display and file save
    Public DLQuote As String  'Use to find string fields in parsing dfx file
    Public DLMaxSamples As Integer  'Max no of samples we support

    'Global variables for graphing
    Public GrSampleStart As Single   'Starting sample no. within range defined with ntrig and nstop
    ''' <summary>
    ''' GrSampleStart and GrSampleEnd are inclusive sample indices held as Single.
    ''' </summary>
    Public GrSampleEnd As Single  'Ending sample no. within range defined with ntrig and nstop
    Public GrNDataTypes As Integer  'Number of data types to plot
    Public GrDataTypeIdx(11) As Integer  'Array containing data type numbers to plot
    ''' <summary>
    ''' Rows follow the order of GrDataTypeIdx. Columns are offsets from GrSampleStart, so there are
    ''' GrSampleEnd - GrSampleStart + 1 of them.
    ''' </summary>
    Public GrGraph(,) As Double  'Data="sample no."; row="data type selected no."
    Public GrPlotColors() As Integer  'Min values (like colors below)
    Public GrYRange As Single  'Range of graph in the "y" direction
    Public GrScaleShiftOpr As Integer  'Constant value is the graph is being increment or decremented
    Public GrScaleShiftChg As Single  'Magnitude of the change
    Public GrInhibitDraw As Boolean  'When true prevents ReducData from calling DrawGraph

    Public DLColors(11) As Drawing.Color  'OLE value containing the data traces colors
    Public DLCheckBoxEnabled(11) As Boolean 'True if data type's check box is enabled
    Public DataTypeXoffset As Integer  'Base offset position of the following two
    Public DataTypeYoffset As Integer  'Base offset position of the following two
    Public DataTypePitch As Integer  'The number of pixels of y separation between data type check boxes

    Public DLStarted As Boolean         'initial flag to say app has run once. Used in license check.
    ''' <summary>
    ''' When this is zero, SetActivationState disables the menus and the controls.
    ''' </summary>
    Public GDS_Activated As Integer     'License check, remaining days or equals zero if not activated.
    Public DisableResize As Boolean     'License check, initial setting will disable the graph resize. Activates after license check complete.

End Module
