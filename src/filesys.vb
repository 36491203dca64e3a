' Thin wrappers over File: writeFile replaces a file's whole text and returns an empty string, and
' readInput returns a file's whole text.
Imports System
Imports System.IO
Public Class filesys

    Public Function writeFile(ByVal sFilepath As String, ByVal sContents As String)

        Call File.WriteAllText(sFilepath, sContents)
        Return ""
    End Function

    Public Function readInput(ByVal sInputFile As String)
        Return File.ReadAllText(sInputFile)
    End Function
End Class
