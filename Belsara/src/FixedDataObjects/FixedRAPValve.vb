' Loads the RAP Valve Kit master table into a keyed collection of FixedRAPValve items, one per
' row, each filled by ReadField while the reader is on its row. The query has no ORDER BY, so rows
' arrive in the order the database returns them, and each row's Order column is stored as a field.
Option Explicit On 

Imports Belsara.BaseCollections
Imports System.Data.OleDb
Imports Belsara.DocumentObjects
Imports Talvato.SpgGlobalModule

Namespace FixedDataObjects
  <Serializable()> Friend Class FixedRAPValve
    Inherits DataFixedKeyObjectItemBase(Of FixedRAPValves, Integer, FixedRAPValve)

    Public GroupKey As Integer = 0

    Public Order As Integer = 0
    Public DivisionName As String = ""
    Public ModelName As String = ""
    Public ReferKey1 As Integer = 0
    Public ReferKey2 As Integer = 0
    Public SGTypeBitFlg As Integer = 0  'HPS分岐管判別に使用
    Public BranchKey As Integer = 0
    Public Capacity As Double = 0.0
    Public Count As Integer = 1

    Public Sub New(ByVal ownerCollection As FixedRAPValves, ByVal key As Integer)
      MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>
    ''' ModelName feeds both the display text and the ModelName field. Order and BranchKey are cast
    ''' directly and must be non-null; DivisionName and ModelName pass through ToString.
    ''' </summary>
    Public Sub ReadField(ByVal dr As OleDbDataReader)
      Me._text = CType(dr("ModelName"), String)

      Me.Order = CType(dr("Order"), Integer)
      Me.GroupKey = ReadDBInteger(dr, "GroupKey")

      Me.DivisionName = dr("DivisionName").ToString
      Me.ModelName = dr("ModelName").ToString
      Me.Capacity = ReadDBDouble(dr, "Capacity")
      Me.ReferKey1 = ReadDBInteger(dr, "ReferKey1")
      Me.ReferKey2 = ReadDBInteger(dr, "ReferKey2")
      Me.BranchKey = CType(dr("BranchKey"), Integer)
      Me.Count = ReadDBInteger(dr, "Count")
      ' A stored Count of 0 becomes 1, matching the field default.
      If Me.Count = 0 Then Me.Count = 1
    End Sub

  End Class

  Friend Class FixedRAPValves
    Inherits DataFixedKeyCollectionBase(Of FixedRAPValves, Integer, FixedRAPValve)

    Private Const _tableName As String = "RAP Valve Kit"

    Public Sub New(ByVal cn As OleDbConnection)
      ' The connection must be open before ExecuteReader; Using closes the reader when the loop
      ' ends.
      Dim cmd As OleDbCommand = New OleDbCommand("SELECT * FROM [" & _tableName & "]", cn)
      Using dr As OleDbDataReader = cmd.ExecuteReader
        While dr.Read
          Dim ns As FixedRAPValve = Me.Add(CType(dr("Key"), Integer))
          ns.ReadField(dr)
        End While
      End Using
    End Sub

    ''' <summary>
    ''' Supplies this collection's item type: a FixedRAPValve owned by it with the given key.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
      Return New FixedRAPValve(Me, key)
    End Function

  End Class

End Namespace
