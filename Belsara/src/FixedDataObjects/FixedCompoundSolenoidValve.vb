' Loads the compound solenoid valve table into a collection keyed by the integer Key column. The
' constructor reads each row, adds an item under its key, and immediately calls ReadField to copy
' that row's columns into the item's public fields. CreateItem builds each item bound to this
' collection and the given key. The collection offers no lookups of its own beyond those it
' inherits.
Imports Belsara.BaseCollections

Namespace FixedDataObjects

    ''' ------------------------------------------------------------
    ''' <summary>
    ''' 複合電磁弁キー用コレクションクラス
    ''' </summary>
    ''' ------------------------------------------------------------
    Friend Class FixedCompoundSolenoidValves
        Inherits DataFixedKeyCollectionBase(Of FixedCompoundSolenoidValves, Integer, FixedCompoundSolenoidValve)

        Private Const _tableName As String = "Compound Solenoid Valve"

        ''' ------------------------------------------------------------
        ''' <summary>
        ''' 複合電磁弁キーテーブルからのロード・コンストラクタ
        ''' </summary>
        ''' <param name="cn">接続済みの DBConnection オブジェクト</param>
        ''' ------------------------------------------------------------
        Public Sub New(ByVal cn As System.Data.OleDb.OleDbConnection)
            ' The Using blocks close the reader and then the command, even on an exception. The
            ' connection must already be open and stays open.
            Using cm As New System.Data.OleDb.OleDbCommand("SELECT * FROM [Compound Solenoid Valve]", cn)
            Using dr As System.Data.OleDb.OleDbDataReader = cm.ExecuteReader()
            While dr.Read
                ' CInt throws on a DBNull Key. ReadField must run while the reader is still on
                ' this row.
                Dim fixedBaseCompusolidValve As FixedCompoundSolenoidValve = Me.Add(CInt(dr("Key")))
                fixedBaseCompusolidValve.ReadField(dr)
            End While
            End Using
            End Using
        End Sub

        ''' <summary>
        ''' Each new item is created with Me as its owner and the given key.
        ''' </summary>
        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            Return New FixedCompoundSolenoidValve(Me, key)
        End Function

    End Class

    ''' ------------------------------------------------------------
    ''' <summary>
    ''' 複合電磁弁キーオブジェクトクラス
    ''' </summary>
    ''' ------------------------------------------------------------
    <Serializable()> _
    Friend Class FixedCompoundSolenoidValve
        Inherits DataFixedKeyObjectItemBase(Of FixedCompoundSolenoidValves, Integer, FixedCompoundSolenoidValve)

        ''' <summary>
        ''' This field is filled from the GroupKey column.
        ''' </summary>
        Public GroupID As Integer = 0   'Key
        Public Order As Integer = 0   '採用順序
        Public DivisionName As String = "" 'モデル区分
        Public ModelName As String = "" 'モデル名称
        Public Capacity As Double = 0.0R '能力
        Public MaxCapacity As Double = 0.0R '最大能力
        ''' <summary>
        ''' Read from the PortMaxCapacity column.
        ''' </summary>
        Public PortMaxCapacity As Double = 0.0R '手動4ポート弁能力

        ''' ------------------------------------------------------------
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="ownerCollection">Me が属するコレクションオブジェクト</param>
        ''' <param name="key">Me のキー値</param>
        ''' ------------------------------------------------------------
        Public Sub New(ByVal ownerCollection As FixedCompoundSolenoidValves, ByVal key As Integer)
            MyBase.New(ownerCollection, key)
        End Sub

        ''' ------------------------------------------------------------
        ''' <summary>
        ''' テーブルのフィールドからの読込
        ''' </summary>
        ''' <param name="dr">読込元のリーダー</param>
        ''' ------------------------------------------------------------
        Public Sub ReadField(ByVal dr As System.Data.OleDb.OleDbDataReader)
            ' ToString turns a DBNull ModelName into "" instead of throwing, so both _text and
            ' ModelName get "" for a null name.
            _text = dr("ModelName").ToString
            ' CInt throws if Order or GroupKey is DBNull, which stops the whole load in the
            ' constructor.
            Order = CInt(dr("Order"))
            GroupID = CInt(dr("GroupKey"))
            DivisionName = dr("DivisionName").ToString
            ModelName = dr("ModelName").ToString
            ' The three capacity columns are read through the shared ReadDBDouble helper.
            Capacity = Talvato.SpgGlobalModule.ReadDBDouble(dr, "Capacity")
            MaxCapacity = Talvato.SpgGlobalModule.ReadDBDouble(dr, "MaxCapacity")
            PortMaxCapacity = Talvato.SpgGlobalModule.ReadDBDouble(dr, "PortMaxCapacity")

        End Sub
    End Class
End Namespace
