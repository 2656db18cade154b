''' <summary>
''' Holds shared module-wide values: an app path, help file name and object list.
''' </summary>
Module GPLModule
    Public AppPath As String = ""
    Public GPLhelpFile As String = "Controller_Documentation_Library.chm"
    Public GplClassObjects As New ArrayList
End Module
