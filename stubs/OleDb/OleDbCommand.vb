' Stand-in for System.Data.OleDb's command, data reader and data adapter (see OleDbConnection.vb).
Namespace Global.System.Data.OleDb

    Public Class OleDbCommand
        Implements IDisposable

        Public Sub New()
        End Sub

        Public Sub New(commandText As String, connection As OleDbConnection)
            Me.CommandText = commandText
            Me.Connection = connection
        End Sub

        Public Property CommandText As String
        Public Property Connection As OleDbConnection

        ''' <summary>
        ''' Unlike System.Data.OleDb, which throws InvalidOperationException when Connection is not
        ''' set, this stub throws NullReferenceException, and the connection's Query reads every row
        ''' before the reader is returned.
        ''' </summary>
        Public Function ExecuteReader() As OleDbDataReader
            Return Connection.Query(CommandText)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>The rows of a query, read forward; column names are case-insensitive.</summary>
    Public Class OleDbDataReader
        Implements IDisposable

        Private ReadOnly _names As List(Of String)
        Private ReadOnly _types As List(Of Type)
        Private ReadOnly _rows As List(Of Object())
        Private _index As Integer = -1
        Private _closed As Boolean

        Friend Sub New(names As List(Of String), types As List(Of Type), rows As List(Of Object()))
            _names = names
            _types = types
            _rows = rows
        End Sub

        Public ReadOnly Property FieldCount As Integer
            Get
                Return _names.Count
            End Get
        End Property

        Public ReadOnly Property HasRows As Boolean
            Get
                Return _rows.Count > 0
            End Get
        End Property

        Public ReadOnly Property IsClosed As Boolean
            Get
                Return _closed
            End Get
        End Property

        Public Function Read() As Boolean
            If _closed Then Throw New InvalidOperationException("The reader is closed.")
            If _index < _rows.Count Then _index += 1
            Return _index < _rows.Count
        End Function

        Public Function GetName(ordinal As Integer) As String
            Return _names(ordinal)
        End Function

        Public Function GetFieldType(ordinal As Integer) As Type
            Return _types(ordinal)
        End Function

        Public Function GetOrdinal(name As String) As Integer
            For i As Integer = 0 To _names.Count - 1
                If String.Equals(_names(i), name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Throw New IndexOutOfRangeException(name)
        End Function

        ''' <summary>The value of a column of the current row; DBNull.Value for NULL.</summary>
        Public Function GetValue(ordinal As Integer) As Object
            If _index < 0 OrElse _index >= _rows.Count Then Throw New InvalidOperationException("No data exists for the row/column.")
            Return _rows(_index)(ordinal)
        End Function

        Public Function IsDBNull(ordinal As Integer) As Boolean
            Return TypeOf GetValue(ordinal) Is DBNull
        End Function

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Default Public ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property

        Public Sub Close()
            _closed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    ''' <summary>Fills a DataSet table with the rows of a query.</summary>
    Public Class OleDbDataAdapter
        Implements IDisposable

        Public Sub New(selectCommandText As String, selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Public Property SelectCommand As OleDbCommand

        ''' <summary>Fills the table "Table".</summary>
        Public Function Fill(dataSet As DataSet) As Integer
            Return Fill(dataSet, "Table")
        End Function

        ''' <summary>
        ''' Adds the query's rows to the named table, made with the query's columns when the
        ''' data set lacks it. The connection is opened for the call when it is closed.
        ''' </summary>
        Public Function Fill(dataSet As DataSet, srcTable As String) As Integer
            Dim conn As OleDbConnection = SelectCommand.Connection
            Dim opened As Boolean = conn.State <> ConnectionState.Open
            If opened Then conn.Open()
            Try
                Dim rd As OleDbDataReader = SelectCommand.ExecuteReader()
                Dim table As DataTable = dataSet.Tables(srcTable)
                If table Is Nothing Then table = dataSet.Tables.Add(srcTable)
                For i As Integer = 0 To rd.FieldCount - 1
                    If Not table.Columns.Contains(rd.GetName(i)) Then table.Columns.Add(rd.GetName(i), rd.GetFieldType(i))
                Next
                Dim count As Integer = 0
                table.BeginLoadData()
                While rd.Read()
                    Dim row As DataRow = table.NewRow()
                    For i As Integer = 0 To rd.FieldCount - 1
                        row(rd.GetName(i)) = rd.GetValue(i)
                    Next
                    ' Rows added here keep the Added state; the library's Fill, whose
                    ' AcceptChangesDuringFill is on by default, leaves the rows it loads
                    ' Unchanged.
                    table.Rows.Add(row)
                    count += 1
                End While
                table.EndLoadData()
                Return count
            Finally
                If opened Then conn.Close()
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
