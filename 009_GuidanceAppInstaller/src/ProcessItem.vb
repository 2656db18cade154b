' Plain data holders for an install setup; each ProcessItem pairs a ProcessType with a data
' string.
Imports System.Collections

Public Class ProcessItem
    Public pCmd As ProcessType
    Public pData As String
End Class

Public Class GuidanceInstall
    Public Description As String = "none"
    Public PcFolder As String
    Public InstallFile As String = ""
    Public StartupProject As String = ""
    ''' <summary>
    ''' ArrayList is untyped, so items come back as Object and must be cast.
    ''' </summary>
    Public Commands As New ArrayList
    Public isValid As Boolean = False
End Class

Public Enum ProcessType
    Copy
    Folder
    Remove
End Enum
