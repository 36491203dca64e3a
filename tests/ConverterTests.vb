''' <summary>
''' Checks gsd2gpx output, first through filesys on a temporary file and then on bare text with
''' elevation switched on; the decimal-comma culture of the second shows that numbers keep a point
''' regardless of culture.
''' </summary>
Public Class ConverterTests

    ''' <summary>
    ''' Coordinates are degrees then minutes times 10000, so 59123456 is 59 + 12.3456/60 = 59.20576;
    ''' 93015,150308 is 09:30:15 on 2008-03-15, and elevation 1234500 becomes 123.45.
    ''' </summary>
    Private Const Track As String = "1=59123456,10543210,93015,150308,12,1234500" & vbCrLf &
        "2=-59123456,1054321,123000,010408,0,-500" & vbCrLf &
        "3=35123456,139123456,93015,150308,0,0" & vbCrLf & "4=-33123456,-151123456,93015,150308,0,0" & vbCrLf

    <Test, SetCulture("en-US")>
    Public Sub ConvertsGsdFileToGpx()
        Dim gsd As String = IO.Path.GetTempFileName()
        Dim gpx As String = IO.Path.ChangeExtension(gsd, ".gpx")
        ' The header lines must not reach the output, as checked below.
        IO.File.WriteAllText(gsd, "[1]" & vbCrLf & "Logged at 09:30:15" & vbCrLf & Track)
        Dim files As New filesys
        files.writeFile(gpx, New converter().gsd2gpx(files.readInput(gsd)))

        Dim lines As String() = IO.File.ReadAllLines(gpx)
        Assert.That(lines.Where(Function(l) l.StartsWith("<trkpt")), [Is].EqualTo({
            "<trkpt lat=""59.20576"" lon=""10.90535""><time>2008-03-15T09:30:15Z</time></trkpt>",
            "<trkpt lat=""-59.20576"" lon=""1.09053""><time>2008-04-01T12:30:00Z</time></trkpt>",
            "<trkpt lat=""35.20576"" lon=""139.20576""><time>2008-03-15T09:30:15Z</time></trkpt>",
            "<trkpt lat=""-33.20576"" lon=""-151.20576""><time>2008-03-15T09:30:15Z</time></trkpt>"}))
        Assert.That(lines, Has.None.Contains("[1]").And.None.Contains("Logged"))
        Assert.That(lines.First(), [Is].EqualTo("<?xml version='1.0'?>"))
        Assert.That(lines.Last(), [Is].EqualTo("</gpx>"))
    End Sub

    <Test, SetCulture("nb-NO")>
    Public Sub ElevationAddsPositiveHeightsOnly()
        ' Elevation output follows the checkbox on the default Form1 instance; Finally unchecks it
        ' so other tests see the default.
        Global.gsd2gpx_converter.My.MyProject.Forms.Form1.cbElev.Checked = True
        Try
            Dim output As String = New converter().gsd2gpx(Track)
            Assert.That(output, Does.Contain("<trkpt lat=""59.20576"" lon=""10.90535""><ele>123.45</ele><time>"))
            Assert.That(output, Does.Contain("<trkpt lat=""-59.20576"" lon=""1.09053""><time>"))
        Finally
            Global.gsd2gpx_converter.My.MyProject.Forms.Form1.cbElev.Checked = False
        End Try
    End Sub
End Class
