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
    Public DLMaxSamples As Integer = 32000
    Public DLTitle As String = "Precise Datalogger"
    Public DLQuote As String = ControlChars.Quote

    Public DataTypePitch As Integer = 30
    Public DataTypeYoffset As Integer = 20
    Public DataTypeXoffset As Integer = 10
    Public DisableResize As Boolean = True

    Public DLReadCommand As Boolean = True

    Public DLFileData() As String
    ''' <summary>
    ''' Declares 21 entries, indexes 0 to 20.
    ''' </summary>
    Public DLFileHeader(20) As String
    Public DLValidData As Boolean
    ''' <summary>
    ''' Visual Basic array bounds are upper indexes, so each per-type array holds DLMaxDataTypes
    ''' elements, indexed 0 to 11.
    ''' </summary>
    Public DLMax(DLMaxDataTypes - 1) As Single
    Public DLMin(DLMaxDataTypes - 1) As Single
    Public DLMaxAbs(DLMaxDataTypes - 1) As Single
    '
    ' Data Type Start and End times.
    '
    Public DLTriggerStart As Double
    Public DLTriggerEnd As Double
    Public DLNumDataTypes As Integer
    Public DLNumSamples As Integer
    Public DLSamplingInterval As Single

    Public DLSamples(,) As Double
    Public DLColors(DLMaxDataTypes - 1) As Color

    '
    ' Graphic globals
    '

    Public GrGraph(,) As Double
    Public GrPlotColors() As Integer
    Public GrDataTypeIdx(DLMaxDataTypes - 1) As Integer
    Public GrNDataTypes As Integer
    Public GrSampleStart As Single
    Public GrSampleEnd As Single
    Public GrScaleShiftOpr As Integer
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

    Public GrScaleShiftChg As Single
    Public GrYRange As Single
    Public GrInhibitDraw As Boolean

    ''' <summary>
    ''' Field initializers run in declaration order, so asInfo must stay above the Pdl fields that
    ''' read it. Moved below them, it would still be Nothing when they are set.
    ''' </summary>
    Dim asInfo As AssemblyInfo = New AssemblyInfo
    Public PdlTitle As String = asInfo.Title
    Public PdlVersion As String = asInfo.Version
    Public PdlDate As String = asInfo.BuildDate
    Public PdlCopyright As String = asInfo.Copyright
    Public PdlDescription As String = asInfo.Description
    Public PdlCodebase As String = asInfo.CodeBase

    Public GDS_Activated As Integer = 0

End Module
