''' <summary>
''' Holds a controller's setup: a robot count, per-robot arrays sized by the constructor, and a
''' 5-by-5 grid of motor import paths that the constructor blanks.
''' </summary>
Public Class ConfigDef
    Public ControllerName As String = ""
    Public numRob As Integer
    Public kMod() As Integer
    Public nAxes() As Integer
    Public AxisMask() As Integer
    Public robotName() As String
    ''' <summary>
    ''' Both dimensions run 0 to 4 whatever numRob is.
    ''' </summary>
    Public motorImportPath(4, 4) As String
    ''' <summary>
    ''' Per-robot arrays run from 0 to numberOfRobots - 1; zero robots gives empty arrays.
    ''' </summary>
    Public Sub New(ByVal numberOfRobots As Integer)
        Dim i, j As Integer
        ' Three robots gives indices 0 to 2.
        ReDim kMod(numberOfRobots - 1)
        ReDim nAxes(numberOfRobots - 1)
        ReDim AxisMask(numberOfRobots - 1)
        ReDim robotName(numberOfRobots - 1)
        numRob = numberOfRobots
        ' Sets every path to an empty string, so none is Nothing.
        For i = 0 To 4
            For j = 0 To 4
                motorImportPath(i, j) = ""
            Next j
        Next i
    End Sub

End Class
