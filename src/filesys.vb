Imports System
Imports System.Data.OleDb
Imports System.IO
Public Class filesys

    Public Function writeFile(ByVal sFilepath As String, ByVal sContents As String)

        ' Replaces any existing file at the path.
        Call File.WriteAllText(sFilepath, sContents)
        Return ""
    End Function

    Public Function readInput(ByVal sInputFile As String)
        Dim sContents As String = ""
        ' Loads the whole file into memory at once.
        sContents = File.ReadAllText(sInputFile)
        Return sContents
    End Function
End Class
