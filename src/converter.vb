' Converts text records into a GPX 1.0 track. The raw lines are staged in a single-column Access
' table, tblData, through the Jet OLE DB provider. gsd2gpx drives the pipeline: it points the
' shared connection at database.mdb in the application's base directory, empties the table,
' inserts the lines, filters and strips them, turns each comma-separated record into a trkpt
' element, then wraps the result in a header and footer. Each database step opens and closes that
' one shared connection itself, so gsd2gpx must set it before any of them runs. Progress is shown
' by rewriting Form1's title.
Imports System
Imports System.Data
Imports System.Data.OleDb
Public Class converter

    Private access As New OleDbConnection
    Private appPath As String = System.AppDomain.CurrentDomain.BaseDirectory
    Private sForm1text As String = Form1.Text

    Public Function gsd2gpx(ByVal input As String)
        ' Replaces the connection made by the field initializer, which has no connection string,
        ' so database.mdb must sit next to the executable.
        access = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & appPath & "\database.mdb")
        Dim output As String = ""
        ' The table is cleared first so rows from an earlier conversion are not mixed into this
        ' one.
        emptyAccessDb()
        addToDB(input)
        output = getDataset()
        output = convCoord(output)
        output = addHeader(output)
        output = addFooter(output)
        Return output
    End Function

    Public Function getDataset()
        Dim sOutput As String = ""
        Dim data As New ArrayList()
        Dim accessCmd As OleDbCommand
        Dim objDR As OleDbDataReader
        Dim sSQL As String
        Dim delCmd As OleDbCommand
        ' Rows containing a colon or shorter than 10 characters are removed in SQL before reading,
        ' so only longer records reach the stripping loop.
        Dim delSql As String = "DELETE FROM tblData where data LIKE '%:%' OR LEN(data)<10"

        Form1.Text = "gsd2gpx converter - deleting garbage lines"
        access.Open()
        delCmd = New OleDbCommand(delSql, access)
        delCmd.ExecuteNonQuery()


        Form1.Text = "gsd2gpx converter - getting dataset"
        sSQL = "SELECT data from tblData"
        accessCmd = New OleDbCommand(sSQL, access)
        objDR = accessCmd.ExecuteReader()

        Dim total As Integer = 1
        While objDR.Read
            data.Add(objDR(0))
            total = total + 1
        End While
        access.Close()

        Dim counter As Integer = 1
        For Each itm In data
            Form1.Text = "gsd2gpx converter - cleaning dataset - " & counter.ToString & "/" & total.ToString
            If itm.ToString.Length > 0 Then
                ' Keeps only the text after the first '=', e.g. 'A=1,2' becomes '1,2'. A row
                ' without '=' gives IndexOf -1, so the whole row is kept.
                sOutput = sOutput & Microsoft.VisualBasic.Right(itm.ToString, itm.ToString.Length - itm.ToString.IndexOf("=") - 1) & vbNewLine
            End If
            counter = counter + 1
        Next
        Return sOutput
    End Function

    Sub emptyAccessDb()
        Dim sSQL As String = "DELETE from tblData"
        Dim cmd As OleDbCommand

        cmd = New OleDbCommand(sSQL, access)

        access.Open()
        cmd.ExecuteNonQuery()
        access.Close()
    End Sub
    Sub addToDB(ByVal input As String)
        ' Each line longer than one character becomes one row, passed as a positional OLE DB
        ' parameter rather than spliced into the SQL text.
        Dim lines As Array = Split(input, vbNewLine)
        access.Open()
        Dim count As Integer = 1
        For Each itm In lines
            Form1.Text = "gsd2gpx converter - adding lines to database - " & count.ToString & "/" & lines.Length.ToString
            If itm.ToString.Length > 1 Then
                Dim tsql As String = "INSERT INTO tblData VALUES (?)"
                Dim cmd As OleDbCommand
                cmd = New OleDbCommand(tsql, access)
                cmd.Parameters.AddWithValue("@data", itm.ToString)
                cmd.ExecuteNonQuery()
            End If
            count = count + 1
        Next
        access.Close()
    End Sub
    Private Function stripDead(ByVal sInput)
        Form1.Text = sForm1text & " stripping lines"
        Dim lines As Array = Split(sInput, vbNewLine)
        Dim sOutput As String = ""
        Dim sKept As String = ""
        Dim ct As Integer = 1
        For Each line In lines
            If line.ToString.Contains("=") = True Then
                sKept = sKept + line + vbNewLine
            End If
            Form1.Text = ct.ToString & "/" & lines.Length.ToString
            ct = ct + 1
        Next
        lines = Split(sKept, vbNewLine)
        sKept = ""

        For Each line In lines
            If line.ToString.Contains(":") = False Then
                sOutput = sOutput + line + vbNewLine
            End If

        Next

        lines = Split(sOutput, vbNewLine)
        sOutput = ""
        For Each line In lines
            If line.ToString.Length > 0 Then
                sOutput = sOutput & Microsoft.VisualBasic.Right(line.ToString, line.ToString.Length - line.ToString.IndexOf("=") - 1) & vbNewLine

            End If
        Next
        Return sOutput
    End Function
    ''' <summary>
    ''' Fields are read by position: 0 latitude, 1 longitude, 2 time, 3 date and, only when
    ''' Form1.cbElev is checked, 5 elevation. A line with an empty first field, such as the blank
    ''' after the final newline, produces no trkpt.
    ''' </summary>
    Private Function convCoord(ByVal sInput)
        Dim newLine As String = ""

        Dim lines As Array = Split(sInput, vbNewLine)
        Dim count As Integer = 1
        For Each line In lines
            Form1.Text = "gsd2gpx converter - converting coordinates - " & count.ToString & "/" & lines.Length.ToString
            Dim arrPart As Array = Split(line, ",")
            If arrPart(0).ToString.Length > 0 Then
                newLine = newLine + "<trkpt "
                newLine = newLine + "lat=" & ControlChars.Quote & toDegrees(arrPart(0)) & ControlChars.Quote
                newLine = newLine + " lon=" & ControlChars.Quote & toDegrees(arrPart(1)) & ControlChars.Quote & ">"
                If Form1.cbElev.Checked = True Then newLine = newLine + Elevation(arrPart(5))
                newLine = newLine + "<time>" + toTimeStamp(arrPart(2), arrPart(3)) + "</time></trkpt>" + vbNewLine
            End If
            count = count + 1
        Next
        Return newLine
    End Function


    Private Function addHeader(ByVal sinput)
        Form1.Text = "gsd2gpx converter - adding header"
        Dim sHeader As String = ""
        sHeader = "<?xml version='1.0'?>" + vbNewLine
        sHeader = sHeader + "<gpx version='1.0' creator='gsd2gpx_converter' xmlns:xsi='http://www.w3.org/2001/XMLSchema-instance' xmlns='http://www.topografix.com/GPX/1/0' xsi:schemaLocation='http://www.topografix.com/GPX/1/0 http://www.topografix.com/GPX/1/0/gpx.xsd'>" + vbNewLine
        sHeader = sHeader + " <metadata>" + vbNewLine
        sHeader = sHeader + " <link href='http://www.gpstracks.example'><text>www.gpstracks.example</text></link>" + vbNewLine
        sHeader = sHeader + "</metadata>" + vbNewLine
        sHeader = sHeader + "<trk>" + vbNewLine
        ' The track name is the local time of conversion in the current culture's format.
        sHeader = sHeader + "<name>" + Date.Now.ToString + "</name>" + vbNewLine
        sHeader = sHeader + "<trkseg>" + vbNewLine

        Return sHeader + sinput
    End Function
    Private Function addFooter(ByVal sinput)
        Form1.Text = "gsd2gpx converter - adding footer"
        ' Closes the trkseg, trk and gpx elements opened by addHeader, so the two must always be
        ' applied together.
        Dim end_of_file As String = "</trkseg>" + vbNewLine + "</trk>" + vbNewLine + "</gpx>"
        Return sinput + end_of_file
    End Function

    ''' <summary>
    ''' Turns a degrees-and-minutes field into decimal degrees. The last six digits are minutes with
    ''' four implied decimals, and the rest are degrees, whose width is chosen from the length and
    ''' is one wider when a minus sign is present. Example: 12345678 gives degrees 12 and minutes
    ''' 345678; 345678/60*100 = 576130, kept to five digits, so the result is 12.57613.
    ''' </summary>
    Private Function toDegrees(ByVal sInput)
        Dim leftLength As Integer = 2

        If sInput.ToString.Length = 7 Then leftLength = 1
        If sInput.ToString.Length = 9 Then leftLength = 3
        If sInput.ToString.Contains("-") = True Then
            leftLength = 3
            If sInput.ToString.Length = 8 Then leftLength = 2
            If sInput.ToString.Length = 10 Then leftLength = 4
        End If

        Dim iDeg As String = Microsoft.VisualBasic.Left(sInput, leftLength)
        Dim iMin As String = Microsoft.VisualBasic.Right(sInput, 6)
        ' Dividing by 60 turns minutes into a fraction of a degree, using implicit
        ' string-to-number conversion. The checks below restore leading zeros: 001200 gives 2000,
        ' which is padded to 002000 and then cut to 00200.
        iMin = (iMin / 60) * 100
        If iMin < 100000 Then iMin = "0" & iMin
        If iMin < 10000 Then iMin = "0" & iMin
        If iMin < 1000 Then iMin = "0" & iMin
        If iMin < 100 Then iMin = "0" & iMin
        If iMin < 10 Then iMin = "0" & iMin
        If iMin < 1 Then iMin = "0" & iMin
        ' Removes the comma that a comma-decimal culture puts in a fractional quotient, so that
        ' comma cannot land among the five kept characters.
        iMin = Replace(iMin, ",", "")
        ' Short results are right-padded with zeros before being cut to five digits.
        If iMin.Length < 5 Then iMin = iMin + "0000"
        iMin = Microsoft.VisualBasic.Left(iMin, 5)
        sInput = iDeg & "." & iMin
        Return sInput
    End Function

    Private Function toTimeStamp(ByVal stime As String, ByVal sdate As String)
        Dim sdout As String
        Dim temp As DateTime
        Dim tempDate As String
        ' The date field is ddMMyy. Left-padding to six characters restores a day's dropped
        ' leading zero.
        sdate = Microsoft.VisualBasic.Right("000000" & sdate, 6)
        sdout = Microsoft.VisualBasic.Left(sdate, 2) & "-" & Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Left(sdate, 4), 2) & "-" & Microsoft.VisualBasic.Right(sdate, 2)
        ' Parsed as day-month-year whatever the current culture.
        temp = DateTime.ParseExact(sdout, "dd-MM-yy", Globalization.CultureInfo.InvariantCulture)
        ' Rewritten as year-month-day to form the date part of the GPX time element.
        tempDate = temp.ToString("yyyy-MM-dd")
        ' Time is hhmmss, e.g. 93015 becomes 093015 and then 09:30:15Z.
        stime = Microsoft.VisualBasic.Right("0000" & stime, 6)
        Return tempDate & "T" & Microsoft.VisualBasic.Left(stime, 2) & ":" & Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Left(stime, 4), 2) & ":" & Microsoft.VisualBasic.Right(stime, 2) & "Z"

    End Function

    Private Function Elevation(ByVal sInput)
        ' Negative heights are dropped.
        If sInput < 0 Then Return ""
        ' The raw value is in ten-thousandths, e.g. 1234567 becomes 123.4567. Invariant culture
        ' keeps a dot as the decimal separator.
        sInput = sInput / 10000
        sInput = "<ele>" & Convert.ToString(sInput, Globalization.CultureInfo.InvariantCulture) & "</ele>"
        Return sInput
    End Function
End Class
