''' <summary>
''' The content of a project file (Project.gpr): the date line, the begin and end markers and the
''' quoted name, start method and source list between them.
''' </summary>
Public Class ProjectDef
    Public ProjectDate As String = ""
    Public ProjectBegin As String = "ProjectBegin"
    Public ProjectEnd As String = "ProjectEnd"
    Public ProjectName As String = ""
    Public ProjectStart As String = "Main"
    Public ProjectSource() As String

End Class
