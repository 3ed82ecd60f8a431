Imports Xunit

Namespace Stubs

    ''' <summary>The OleDb stand-in running the program's kind of SQL on SQLite.</summary>
    Public Class OleDbStubTests
        Implements IDisposable

        Private ReadOnly _dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "oledbstub" & Guid.NewGuid().ToString("N"))

        Public Sub New()
            IO.Directory.CreateDirectory(_dir)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            IO.Directory.Delete(_dir, True)
        End Sub

        Private Const Schema As String =
            "CREATE TABLE [Outdoor Unit] ([Key] LONG, [Type] SHORT, [Order] LONG, [ModelName] TEXT, [HorsePower] DOUBLE, [Unselect] BIT, [SetKey1] LONG);" &
            "INSERT INTO [Outdoor Unit] VALUES (1, 2, 20, 'A-20', 8.5, 0, 7);" &
            "INSERT INTO [Outdoor Unit] VALUES (2, 1, 10, 'B-10', 5, 1, 8);" &
            "INSERT INTO [Outdoor Unit] VALUES (3, 2, 30, 'C-30', 10.25, 1, NULL);"

        ''' <summary>The connection string the program builds, with Windows folder separators.</summary>
        Private Function ConnectionString(fileName As String) As String
            Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _dir.Replace("/", "\") & "\" & fileName & ";"
        End Function

        ''' <summary>Writes the schema and rows into an SQLite file in the test folder.</summary>
        Private Sub CreateDatabase(fileName As String)
            Using db As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & IO.Path.Combine(_dir, fileName))
                db.Open()
                Using cmd As New Mono.Data.Sqlite.SqliteCommand(Schema, db)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        <Fact>
        Public Sub SelectWithWhereAndOrderByReadsAccessTypesAndNull()
            CreateDatabase("master(jp).mdb")

            Dim cn As New System.Data.OleDb.OleDbConnection(ConnectionString("master(jp).mdb"))
            cn.Open()
            Dim dr As System.Data.OleDb.OleDbDataReader = New System.Data.OleDb.OleDbCommand("SELECT * FROM [Outdoor Unit] WHERE [Type] = 2 ORDER BY [Order] DESC", cn).ExecuteReader()

            Assert.True(dr.Read())
            Assert.Equal(3, dr("key"))
            Assert.IsType(Of Short)(dr("Type"))
            Assert.Equal("C-30", dr("ModelName"))
            Assert.Equal(10.25, dr("HorsePower"))
            Assert.Equal(True, dr("Unselect"))
            Assert.Equal(DBNull.Value, dr("SetKey1"))
            Assert.True(dr.Read())
            Assert.Equal(1, dr("Key"))
            Assert.Equal(False, dr("Unselect"))
            Assert.Equal(7, dr("SetKey1"))
            Assert.False(dr.Read())
            cn.Close()
            cn.Dispose()
        End Sub

        <Fact>
        Public Sub AdapterFillsTypedTableAndMissingFileFails()
            CreateDatabase("text.mdb")
            Dim cn As New System.Data.OleDb.OleDbConnection(ConnectionString("text.mdb"))
            Dim ds As New DataSet

            Dim count As Integer = New System.Data.OleDb.OleDbDataAdapter("SELECT * FROM [Outdoor Unit] ORDER BY Key", cn).Fill(ds, "Units")

            Assert.Equal(3, count)
            Dim t As DataTable = ds.Tables("Units")
            Assert.Equal(GetType(Integer), t.Columns("Key").DataType)
            Assert.Equal(GetType(Boolean), t.Columns("Unselect").DataType)
            Assert.Equal("B-10", t.Rows(1)("ModelName"))
            Assert.Equal(5.0, t.Rows(1)("HorsePower"))
            Assert.True(t.Rows(2).IsNull("SetKey1"))
            Dim missing As New System.Data.OleDb.OleDbConnection(ConnectionString("none.mdb"))
            Assert.Throws(Of System.Data.OleDb.OleDbException)(Sub() missing.Open())
        End Sub

    End Class

End Namespace
