''' <summary>
''' Plain holder pairing a name with an offset and stream index.
''' </summary>
Public Class CursorIndex
    Public Name As String
    Public Offset As Integer
    Public StreamIndex As Integer
End Class
