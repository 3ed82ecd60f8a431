' Loads the SV Kit master table into a keyed collection of FixedSolenoidValve items, one per row,
' each filled by ReadField while the reader is on its row. Rows are read in database order, since
' the query has no ORDER BY.
Option Explicit On 

Imports Belsara.BaseCollections
Imports System.Data.OleDb
Imports Belsara.DocumentObjects
Imports Talvato.SpgGlobalModule

Namespace FixedDataObjects
  <Serializable()> Friend Class FixedSolenoidValve
    Inherits DataFixedKeyObjectItemBase(Of FixedSolenoidValves, Integer, FixedSolenoidValve)

    ''' <summary>
    ''' Read from the GroupKey column.
    ''' </summary>
    Public GroupID As Integer = 0

    Public Order As Integer = 0
    Public DivisionName As String = ""
    Public ModelName As String = ""
    Public ReferKey1 As Integer = 0
    Public ReferKey2 As Integer = 0
    Public Capacity As Double = 0.0
    Public Count As Integer = 1
    Public InTubeSizeup As Boolean = False  '<504> 

    Public Sub New(ByVal ownerCollection As FixedSolenoidValves, ByVal key As Integer)
      MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>
    ''' Unlike the RAP valve reader, Order goes through ReadDBInteger and the display text through
    ''' ToString instead of direct casts. A null ModelName therefore gives empty text, since
    ''' DBNull.ToString returns an empty string.
    ''' </summary>
    Public Sub ReadField(ByVal dr As OleDbDataReader)
      Me._text = dr("ModelName").ToString

      Me.Order = ReadDBInteger(dr, "Order")
      Me.GroupID = ReadDBInteger(dr, "GroupKey")

      Me.DivisionName = dr("DivisionName").ToString
      Me.ModelName = dr("ModelName").ToString
      Me.ReferKey1 = ReadDBInteger(dr, "ReferKey1")
      Me.ReferKey2 = ReadDBInteger(dr, "ReferKey2")
      Me.Capacity = ReadDBDouble(dr, "Capacity")
      Me.Count = ReadDBInteger(dr, "Count")
      ' A stored Count of 0 becomes 1, matching the field default.
      If Me.Count = 0 Then Me.Count = 1
    End Sub

  End Class

  Friend Class FixedSolenoidValves
    Inherits DataFixedKeyCollectionBase(Of FixedSolenoidValves, Integer, FixedSolenoidValve)

    Private Const _tableName As String = "SV Kit"

    Public Sub New(ByVal cn As OleDbConnection)
      ' Using disposes both the command and the reader; the connection must already be open for
      ' ExecuteReader.
      Using cmd As OleDbCommand = New OleDbCommand("SELECT * FROM [" & _tableName & "]", cn)
        Using dr As OleDbDataReader = cmd.ExecuteReader
          While dr.Read
            Dim ns As FixedSolenoidValve = Me.Add(CType(dr("Key"), Integer))
            ns.ReadField(dr)
          End While
        End Using
      End Using
    End Sub

    ''' <summary>
    ''' Supplies this collection's item type: a FixedSolenoidValve owned by it with the given key.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
      Return New FixedSolenoidValve(Me, key)
    End Function

  End Class

End Namespace
