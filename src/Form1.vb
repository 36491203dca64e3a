''' <summary>
''' On a button click, reads the chosen .gsd file through filesys, turns it into GPX text with
''' converter, and saves it where a second dialog says, suggesting the same name with a .gpx
''' extension.
''' </summary>
Public Class Form1

    Private Sub btnConvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConvert.Click
        Dim openFile As New OpenFileDialog With {.Filter = "GPS track (*.gsd)|*.gsd"}
        If openFile.ShowDialog() <> DialogResult.OK Then Return
        Dim files As New filesys
        ' Made here, not as a field: its initializer reads Form1.Text, the form being built.
        Dim conv As New converter
        Dim output As String = conv.gsd2gpx(files.readInput(openFile.FileName))
        Dim saveFile As New SaveFileDialog With {.Filter = "GPX track (*.gpx)|*.gpx",
            .FileName = IO.Path.ChangeExtension(openFile.FileName, ".gpx")}
        ' Cancelling discards the converted text.
        If saveFile.ShowDialog() = DialogResult.OK Then files.writeFile(saveFile.FileName, output)
        Me.Text = "gsd2gpx converter"
    End Sub
End Class
