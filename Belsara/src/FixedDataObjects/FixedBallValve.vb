' Loads every row of the ball valve table through an open OLE DB connection into a collection
' keyed by the integer Key column. For each row, the collection constructor adds an item under
' that key and then calls ReadField, which copies the row's columns into the item's public fields
' while the reader is still positioned on that row. CreateItem builds each item bound to this
' collection and its key. FieldSupplyBallValve returns the item in the last position.
Imports Belsara.BaseCollections

Namespace FixedDataObjects

    ''' ------------------------------------------------------------
    ''' <summary>
    ''' 止弁キー用コレクションクラス
    ''' </summary>
    ''' ------------------------------------------------------------
    Friend Class FixedBallValves
        Inherits DataFixedKeyCollectionBase(Of FixedBallValves, Integer, FixedBallValve)

        Private Const _tableName As String = "Ball Valve"

        ''' ------------------------------------------------------------
        ''' <summary>
        ''' 止弁キーテーブルからのロード・コンストラクタ
        ''' </summary>
        ''' <param name="cn">接続済みの DBConnection オブジェクト</param>
        ''' ------------------------------------------------------------
        Public Sub New(ByVal cn As System.Data.OleDb.OleDbConnection)
            ' The Using blocks close the reader and then the command, even when a conversion
            ' throws partway through. The connection must already be open for ExecuteReader to
            ' work, and it is left open afterwards.
            Using cm As New System.Data.OleDb.OleDbCommand("SELECT * FROM [Ball Valve]", cn)
            Using dr As System.Data.OleDb.OleDbDataReader = cm.ExecuteReader()
            While dr.Read
                ' CInt throws on a DBNull Key. The item is added first and then filled from the
                ' same reader row, so ReadField must run before the next dr.Read.
                Dim fixedBaseValve As FixedBallValve = Me.Add(CInt(dr("Key")))
                fixedBaseValve.ReadField(dr)
            End While
            End Using
            End Using
        End Sub

        ''' <summary>
        ''' Each new item gets Me as its owner together with its key.
        ''' </summary>
        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            Return New FixedBallValve(Me, key)
        End Function

        ''' ------------------------------------------------------------
        ''' <summary>
        ''' 現場設置品用止弁
        ''' </summary>
        ''' ------------------------------------------------------------
        Public ReadOnly Property FieldSupplyBallValve() As FixedBallValve
            Get
                ' Takes the item at position Count - 1, which is the last item in the collection's
                ' order. The table must have yielded at least one row for this to return an item.
                Return Me.ItemAt(Me.Count - 1)
            End Get
        End Property

    End Class

    ''' ------------------------------------------------------------
    ''' <summary>
    ''' 止弁キーオブジェクトクラス
    ''' </summary>
    ''' ------------------------------------------------------------
    <Serializable()> _
    Friend Class FixedBallValve
        Inherits DataFixedKeyObjectItemBase(Of FixedBallValves, Integer, FixedBallValve)

        Public GroupKey As Integer = 0                                           'Key
        Public Order As Integer = 0                                              '採用順序
        Public DivisionName As String = ""                                       'モデル区分
        Public ModelName As String = ""                                          'モデル名称
        ''' <summary>
        ''' These defaults hold only until ReadField runs. ReadField fills EnergyTypeBitFlg from the
        ''' TypeBitFlg column and does not assign the TypeBitFlg field, so that field keeps 0.
        ''' </summary>
        Public EnergyTypeBitFlg As Talvato.SpgGlobalModule.EnergyTypes = Talvato.SpgGlobalModule.EnergyTypes.All 'エネルギータイプ
        Public TypeBitFlg As Talvato.SpgGlobalModule.EnergyTypes = 0               'タイプ
        Public TubeTypeBitFlg As Talvato.SpgGlobalModule.TubeTypes = Talvato.SpgGlobalModule.TubeTypes.All  '配管タイプ
        Public Capacity As Double = 0.0R                                         '能力
        Public ForDischargePipe As Boolean = False                               '発信器用止弁
        Public GasPipeSize As Double = 0.0R                                      'ガス配管接続口径
        Public LiquidPipeSize As Double = 0.0R                                   '液配管接続口径(除外)

        ''' ------------------------------------------------------------
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="ownerCollection">Me が属するコレクションオブジェクト</param>
        ''' <param name="key">Me のキー値</param>
        ''' ------------------------------------------------------------
        Public Sub New(ByVal ownerCollection As FixedBallValves, ByVal key As Integer)
            MyBase.New(ownerCollection, key)
        End Sub

        ''' ------------------------------------------------------------
        ''' <summary>
        ''' テーブルのフィールドからの読込
        ''' </summary>
        ''' <param name="dr">読込元のリーダー</param>
        ''' ------------------------------------------------------------
        Public Sub ReadField(ByVal dr As System.Data.OleDb.OleDbDataReader)
            ' CStr throws on a DBNull ModelName, while the ModelName field below uses ToString,
            ' which gives "" for DBNull. A null model name therefore fails at this line, before
            ' any field is set.
            _text = CStr(dr("ModelName"))
            Order = CInt(dr("Order"))
            GroupKey = CInt(dr("GroupKey"))
            DivisionName = dr("DivisionName").ToString
            ModelName = dr("ModelName").ToString
            ' Any integer is cast to the flags enum without a range check, so combined bits pass
            ' through unchanged.
            EnergyTypeBitFlg = CType(CInt(dr("TypeBitFlg")), Talvato.SpgGlobalModule.EnergyTypes)
            TubeTypeBitFlg = CType(CInt(dr("TubeTypeBitFlg")), Talvato.SpgGlobalModule.TubeTypes)
            ' The double columns go through the shared ReadDBDouble helper rather than a direct
            ' CDbl.
            Capacity = Talvato.SpgGlobalModule.ReadDBDouble(dr, "Capacity")
            ForDischargePipe = CBool(dr("ForDischargePipe"))
            GasPipeSize = Talvato.SpgGlobalModule.ReadDBDouble(dr, "GasPipeSize")
            LiquidPipeSize = Talvato.SpgGlobalModule.ReadDBDouble(dr, "LiquidPipeSize")

        End Sub

    End Class

End Namespace
