' Loads the cleanless piping kit table into a collection keyed by the integer Key column. Each row
' is added under its key and filled by ReadField from the current reader row. Both lookups scan
' the collection in its enumeration order and compare against ModelName. FindModelName returns the
' first item with that name. IsNaizo returns True only if some item has that name and also the
' group key 1 defined in the private enum.
Imports Belsara.BaseCollections

Namespace FixedDataObjects

    ''' ------------------------------------------------------------
    ''' <summary>
    ''' 洗浄レス配管キットキークラス
    ''' </summary>
    ''' ------------------------------------------------------------
    Friend Class FixedCleanlessPipingKits
        Inherits DataFixedKeyCollectionBase(Of FixedCleanlessPipingKits, Integer, FixedCleanlessPipingKit)

        Private Const _tableName As String = "Cleanless Piping Kit"

        ''' <summary>
        ''' The first member is 1 and the second is implicitly 2. These values are compared against
        ''' the GroupKey read from each row.
        ''' </summary>
        Private Enum CleanlessPipingKitGroupKeyKeys
            内蔵式洗浄レス配管キット = 1
            洗浄レス配管キット
        End Enum

        Public Sub New(ByVal cn As System.Data.OleDb.OleDbConnection)
            ' The Using blocks close the reader and the command even if a row fails to convert.
            ' The connection must already be open.
            Using cm As New System.Data.OleDb.OleDbCommand("SELECT * FROM [Cleanless Piping Kit]", cn)
            Using dr As System.Data.OleDb.OleDbDataReader = cm.ExecuteReader()

            While dr.Read
                ' CInt throws on a DBNull Key. Each item is added and then filled from the same
                ' row.
                Dim _fixedCleanlessPipingKit As FixedCleanlessPipingKit = Me.Add(CInt(dr("Key")))
                _fixedCleanlessPipingKit.ReadField(dr)
            End While
            End Using
            End Using

        End Sub

        ''' ------------------------------------------------------------
        ''' <summary>
        ''' ModelNameから該当するFixedCleanlessPipingKitオブジェクトを検索し返す
        ''' </summary>
        ''' <param name="_modelName">検索対象の表示名</param>
        ''' <returns>検索結果</returns>
        ''' ------------------------------------------------------------
        Public Function FindModelName(ByVal _modelName As String) As FixedCleanlessPipingKit

            ' The scan is linear and returns the first match. If no item has the name, the result
            ' stays Nothing, so callers must check for Nothing.
            Dim _data As FixedCleanlessPipingKit
            Dim _result As FixedCleanlessPipingKit = Nothing

            For Each _data In Me
                If _data.ModelName = _modelName Then
                    _result = _data
                    Exit For
                End If
            Next

            Return _result
        End Function

        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            Return New FixedCleanlessPipingKit(Me, key)
        End Function

        ''' ------------------------------------------------------------
        ''' <summary>
        ''' 内蔵式かを返す。
        ''' </summary>
        ''' <param name="_modelName">検索対象の表示名</param>
        ''' ------------------------------------------------------------
        Public Function IsNaizo(ByVal _modelName As String) As Boolean
            Dim _data As FixedCleanlessPipingKit
            Dim _result As Boolean = False

            For Each _data In Me
                ' Both conditions are checked for each item. A row with the right name but group
                ' key 2 does not stop the search. For example, if two rows share a name with group
                ' keys 2 then 1, the result is True.
                If _data.ModelName = _modelName AndAlso _data.GroupKey = CleanlessPipingKitGroupKeyKeys.内蔵式洗浄レス配管キット Then
                    _result = True
                    Exit For
                End If
            Next

            Return _result
        End Function

    End Class

    ''' <summary>
    ''' 洗浄レス配管キット
    ''' </summary>
    <Serializable()> _
    Friend Class FixedCleanlessPipingKit
        Inherits DataFixedKeyObjectItemBase(Of FixedCleanlessPipingKits, Integer, FixedCleanlessPipingKit)

        ''' <summary>
        ''' The defaults hold until ReadField runs.
        ''' </summary>
        Public GroupKey As Integer = 0
        Public DivisionName As String = ""
        Public ModelName As String = ""

        ''' ------------------------------------------------------------
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="ownerCollection">Me が属するコレクションオブジェクト</param>
        ''' <param name="key">Me のキー値</param>
        ''' ------------------------------------------------------------
        Public Sub New(ByVal ownerCollection As FixedCleanlessPipingKits, ByVal key As Integer)
            MyBase.New(ownerCollection, key)
        End Sub

        ''' ------------------------------------------------------------
        ''' <summary>
        ''' 現在のレコードのフィールドを読み込み、属性に設定する
        ''' </summary>
        ''' ------------------------------------------------------------
        Public Sub ReadField(ByVal dr As System.Data.OleDb.OleDbDataReader)
            ' CStr throws on a DBNull ModelName, whereas the ModelName field uses ToString.
            ' GroupKey goes through the ReadDBInteger helper.
            _text = CStr(dr("ModelName")) 'Me.Text
            DivisionName = dr("DivisionName").ToString
            ModelName = dr("ModelName").ToString
            GroupKey = Talvato.SpgGlobalModule.ReadDBInteger(dr, "GroupKey")
        End Sub
    End Class

End Namespace
