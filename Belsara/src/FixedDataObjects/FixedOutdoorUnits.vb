' Loads every row of the OutdoorUnit master table into a keyed collection of FixedOutdoorUnit,
' read in DivisionKey order and then Order. Once the reader is closed, it calls
' RelationSetStockNumber on each loaded unit, so that step runs only after every row has been
' added.
Option Explicit On 

#Region "Imports"
Imports Belsara.BaseCollections
Imports System.Data.OleDb
Imports System.Windows.Forms

Imports Belsara.DocumentObjects
Imports Talvato.SpgGlobalModule

Imports System.Drawing.Printing
#End Region

Namespace FixedDataObjects

	Friend Class FixedOutdoorUnits
		Inherits DataFixedKeyCollectionBase(Of FixedOutdoorUnits, Integer, FixedOutdoorUnit)

#Region "メンバー"
		Private Const _tableName As String = "OutdoorUnit"

#End Region

#Region "コンストラクタ"
		Public Sub New(ByVal cn As OleDbConnection)

			Dim cmd As OleDbCommand = New OleDbCommand("SELECT * FROM [" & _tableName & "] ORDER BY [DivisionKey],[Order]", cn)
			Using dr As OleDbDataReader = cmd.ExecuteReader
				While dr.Read
					Dim ns As FixedOutdoorUnit = Me.Add(CType(dr("Key"), Integer))
					ns.ReadField(dr)
				End While
			End Using
			For Each ofou As FixedOutdoorUnit In Me
				ofou.RelationSetStockNumber()
			Next
		End Sub

		''' <summary>
		''' Builds an empty collection without touching any database.
		''' </summary>
		Public Sub New()
		End Sub

#End Region

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
      Return New FixedOutdoorUnit(Me, key)
    End Function

	End Class

End Namespace
