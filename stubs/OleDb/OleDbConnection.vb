' Stand-in for System.Data.OleDb (Mono's is not implemented and the Jet provider is Windows
' only), compiled into the program so that its own OleDb calls bind to these classes. The
' program's SQL runs as it stands on SQLite through Mono.Data.Sqlite. The database is the file
' the connection string's Data Source names (backslashes read as folder separators), an SQLite
' file (the build makes the program's two from their SQL scripts). Values come back typed by the declared column types described in stubs/README.md. (Under a test host,
' a Data Source below the start folder is also looked for below the application base folder.)

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Private _sqlite As Mono.Data.Sqlite.SqliteConnection
        Private _state As ConnectionState = ConnectionState.Closed

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Property ConnectionString As String = ""

        Public ReadOnly Property State As ConnectionState
            Get
                Return _state
            End Get
        End Property

        ''' <summary>The Data Source named in the connection string, as a path of this system.</summary>
        Public ReadOnly Property DataSource As String
            Get
                For Each part As String In ConnectionString.Split(";"c)
                    Dim eq As Integer = part.IndexOf("="c)
                    If eq > 0 AndAlso String.Equals(part.Substring(0, eq).Trim(), "Data Source", StringComparison.OrdinalIgnoreCase) Then
                        Return part.Substring(eq + 1).Trim().Trim(""""c).Replace("\"c, IO.Path.DirectorySeparatorChar)
                    End If
                Next
                Return ""
            End Get
        End Property

        Public Sub Open()
            If _state = ConnectionState.Open Then Throw New InvalidOperationException("The connection is already open.")
            Dim path As String = Locate(DataSource)
            If IO.File.Exists(path) Then
                _sqlite = New Mono.Data.Sqlite.SqliteConnection("Data Source=" & path & ";Read Only=True;FailIfMissing=True")
                _sqlite.Open()
            Else
                Throw New OleDbException("Could not find file '" & path & "'.")
            End If
            _state = ConnectionState.Open
        End Sub

        ''' <summary>
        ''' The Data Source, or, when it does not exist and it lies under the
        ''' program's start folder, the same place under the application's base folder (the two
        ''' differ only when a test host runs the program's code).
        ''' </summary>
        Private Shared Function Locate(path As String) As String
            If IO.File.Exists(path) Then Return path
            Dim startup As String = Windows.Forms.Application.StartupPath.TrimEnd(IO.Path.DirectorySeparatorChar)
            If Not path.StartsWith(startup & IO.Path.DirectorySeparatorChar, StringComparison.Ordinal) Then Return path
            Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, path.Substring(startup.Length + 1))
        End Function

        Public Sub Close()
            If _sqlite IsNot Nothing Then _sqlite.Dispose()
            _sqlite = Nothing
            _state = ConnectionState.Closed
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ''' <summary>Runs a query and returns its rows, read to the end, with Access's value types.</summary>
        Friend Function Query(sql As String) As OleDbDataReader
            If _state <> ConnectionState.Open Then Throw New InvalidOperationException("ExecuteReader requires an open connection.")
            Dim names As New List(Of String)
            Dim types As New List(Of Type)
            Dim rows As New List(Of Object())
            Try
                Using cmd As New Mono.Data.Sqlite.SqliteCommand(sql, _sqlite)
                    Using rd As Mono.Data.Sqlite.SqliteDataReader = cmd.ExecuteReader()
                        For i As Integer = 0 To rd.FieldCount - 1
                            names.Add(rd.GetName(i))
                            types.Add(AccessType(rd.GetDataTypeName(i)))
                        Next
                        While rd.Read()
                            Dim values(rd.FieldCount - 1) As Object
                            For i As Integer = 0 To rd.FieldCount - 1
                                values(i) = ToAccessValue(rd, i, types(i))
                            Next
                            rows.Add(values)
                        End While
                    End Using
                End Using
            Catch ex As Mono.Data.Sqlite.SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
            Return New OleDbDataReader(names, types, rows)
        End Function

        ''' <summary>The .NET type Access gives a column of this declared type (see stubs/README.md).</summary>
        Friend Shared Function AccessType(declared As String) As Type
            Select Case If(declared, "").Trim().ToUpperInvariant()
                Case "LONG" : Return GetType(Integer)
                Case "SHORT" : Return GetType(Short)
                Case "BYTE" : Return GetType(Byte)
                Case "DOUBLE" : Return GetType(Double)
                Case "SINGLE" : Return GetType(Single)
                Case "CURRENCY", "DECIMAL" : Return GetType(Decimal)
                Case "BIT" : Return GetType(Boolean)
                Case "TEXT", "MEMO" : Return GetType(String)
                Case "DATETIME" : Return GetType(DateTime)
                Case Else : Return GetType(Object)
            End Select
        End Function

        Private Shared Function ToAccessValue(rd As Mono.Data.Sqlite.SqliteDataReader, i As Integer, t As Type) As Object
            If rd.IsDBNull(i) Then Return DBNull.Value
            If t Is GetType(String) Then Return rd.GetString(i)
            If t Is GetType(DateTime) Then Return Convert.ToDateTime(rd.GetValue(i), Globalization.CultureInfo.InvariantCulture)
            Dim v As Object = rd.GetValue(i)
            If t Is GetType(Object) Then Return v
            If t Is GetType(Boolean) AndAlso TypeOf v Is String Then Return Boolean.Parse(CStr(v))
            Return Convert.ChangeType(v, t, Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

    Public Class OleDbException
        Inherits Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

End Namespace
