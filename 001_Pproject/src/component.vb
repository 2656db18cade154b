''' <summary>
''' Plain data holder for one component file: its name, extension, icon index, content and header,
''' plus description text.
''' </summary>
Public Class Component
    Public FileName As String = ""
    Public FileExtension As String = ""
    Public FileIconIndex As Integer = 0
    Public FileData As String = ""
    Public FileHeader As String = ""
    Public ItemDescription As String = "Unknown"
    Public ItemInformation As String = "none"

End Class
