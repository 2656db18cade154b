' Stands in for the Scripting.FileSystemObject COM class (Scripting Runtime); CreateObject finds it by its ProgId.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Scripting

    <ProgId("Scripting.FileSystemObject")> _
    Public Class FileSystemObject

        Public Function CreateTextFile(ByVal FileName As String, Optional ByVal Overwrite As Boolean = True) As TextStream
            Return New TextStream(New FileStream(FileName, If(Overwrite, FileMode.Create, FileMode.CreateNew)))
        End Function

        Public Function GetFile(ByVal FilePath As String) As File
            If Not IO.File.Exists(FilePath) Then Throw New FileNotFoundException("File not found", FilePath)
            Return New File(FilePath)
        End Function

    End Class

    Public Class File

        Private myPath As String

        Friend Sub New(ByVal FilePath As String)
            myPath = FilePath
        End Sub

        Public Sub Delete()
            IO.File.Delete(myPath)
        End Sub

    End Class

    Public Class TextStream

        Private myWriter As StreamWriter

        Friend Sub New(ByVal Stream As Stream)
            ' StreamWriter writes UTF-8 here, while the real CreateTextFile writes ANSI text
            ' unless its Unicode argument is True.
            myWriter = New StreamWriter(Stream)
        End Sub

        Public Sub Write(ByVal Text As String)
            myWriter.Write(Text)
        End Sub

        Public Sub Close()
            myWriter.Close()
        End Sub

    End Class

End Namespace
