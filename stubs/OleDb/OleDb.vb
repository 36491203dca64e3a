' Stand-in for the Microsoft Jet OLE DB provider, which Mono lacks: only the members that
' gsd2gpx converter calls, handing the work to SQLite through Mono.Data.Sqlite.
Namespace System.Data.OleDb

    Public Class OleDbConnection
        Friend Connection As SqliteConnection

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(JetLen))
        End Sub

        ''' <summary>
        ''' Leaves Connection unset, so Open throws NullReferenceException, not the
        ''' InvalidOperationException that OleDbConnection gives for an unset connection string.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            ' Only Data Source is read; Provider is ignored, unlike OLE DB, where it picks the
            ' provider.
            Dim jet As New Common.DbConnectionStringBuilder With {.ConnectionString = connectionString}
            ' The database file must exist, as with Jet.
            Dim sqlite As New SqliteConnectionStringBuilder With {.FailIfMissing = True,
                .DataSource = jet("Data Source").ToString.Replace("\"c, IO.Path.DirectorySeparatorChar)}
            Connection = New SqliteConnection(sqlite.ConnectionString)
        End Sub

        Public Sub Open()
            Connection.Open()
        End Sub

        Public Sub Close()
            Connection.Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly command As SqliteCommand
        Public ReadOnly Parameters As OleDbParameterCollection

        Public Sub New(ByVal sql As String, ByVal connection As OleDbConnection)
            command = New SqliteCommand(sql, connection.Connection)
            Parameters = New OleDbParameterCollection(command)
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Return command.ExecuteNonQuery()
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(command.ExecuteReader())
        End Function
    End Class

    Public Class OleDbParameterCollection
        Private ReadOnly command As SqliteCommand

        Friend Sub New(ByVal command As SqliteCommand)
            Me.command = command
        End Sub

        ' Parameters bind by position to the "?" marks, so the name is ignored, as OLE DB does.
        Public Sub AddWithValue(ByVal name As String, ByVal value As Object)
            command.Parameters.Add(New SqliteParameter With {.Value = value})
        End Sub
    End Class

    Public Class OleDbDataReader
        Private ReadOnly reader As SqliteDataReader

        Friend Sub New(ByVal reader As SqliteDataReader)
            Me.reader = reader
        End Sub

        Public Function Read() As Boolean
            Return reader.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal index As Integer) As Object
            Get
                Return reader(index)
            End Get
        End Property
    End Class

    ' Jet's LEN, which SQLite lacks.
    <SqliteFunction(Name:="LEN", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetLen
        Inherits SqliteFunction

        ''' <summary>
        ''' NULL does not give NULL here, as Jet's LEN does.
        ''' </summary>
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Return args(0).ToString.Length
        End Function
    End Class
End Namespace
