' Loads the Branch table into a collection keyed by the integer Key column, then runs a second
' pass that links each branch to its related branches. The first pass adds one item per row and
' lets ReadField copy the columns, keeping the ReferKey1 and ReferKey2 values in private fields.
' The second pass calls RelationSetModelName on every item, which looks those keys up in the same
' collection and stores the results in SetBranches. The second pass needs every row loaded first,
' because a reference can point to a row read later.
Imports Belsara.BaseCollections

Namespace FixedDataObjects

    ''' ------------------------------------------------------------
    ''' <summary>
    ''' Branchキークラス
    ''' </summary>
    ''' ------------------------------------------------------------
    Friend Class FixedBranches
        Inherits DataFixedKeyCollectionBase(Of FixedBranches, Integer, FixedBranch)

        Private Const _tableName As String = "Branch"

        Public Sub New(ByVal cn As System.Data.OleDb.OleDbConnection)
            Dim cm As New System.Data.OleDb.OleDbCommand("SELECT * FROM [Branch]", cn)
            Dim dr As System.Data.OleDb.OleDbDataReader = cm.ExecuteReader()

            While dr.Read
                Dim _fixedBranch As FixedBranch = Me.Add(CInt(dr("Key")))
                _fixedBranch.ReadField(dr)
            End While
            ' The reader is closed and the command disposed only after the read loop has finished.
            dr.Close()
            cm.Dispose()

            ' This loop runs only after every row exists in the collection, so key lookups in
            ' RelationSetModelName can find any row in the table.
            Dim _branch As FixedBranch
            For Each _branch In Me
                _branch.RelationSetModelName()
            Next _branch

        End Sub

        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            Return New FixedBranch(Me, key)
        End Function

        Public ReadOnly Property FieldSupplyBranch() As FixedBranch
            Get
                ' Takes the item at position Count - 1, the last item in the collection's order.
                ' At least one row must have been loaded.
                Return Me.ItemAt(Me.Count - 1)
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Branch
    ''' </summary>
    <Serializable()> _
    Friend Class FixedBranch
        Inherits DataFixedKeyObjectItemBase(Of FixedBranches, Integer, FixedBranch)

        Public GroupKey As Integer = 0                          'Key
        Public DivisionName As String = ""                      'モデル区分
        Public EnergyTypeBitFlg As Integer = 0                  'エネルギータイプ
        Public MaxCapacity As Double = 0.0R                     '最大能力
        Public Capacity As Double = 0.0R                        '1口能力
        Public Capacity2 As Double = 0.0R                       '1口能力(2)
        Public InOutSwitch As Integer = 0                       '入出切換型
        Public MaxGasPipeSize As Double = 0.0R                  '最大ガス管接続口径
        ''' <summary>
        ''' _RefID1 and _RefID2 hold the ReferKey1 and ReferKey2 column values. A value of 0 in both
        ''' fields means the branch has no related products.
        ''' </summary>
        Private _RefID1 As Integer = 0                          '関連ID1
        Private _RefID2 As Integer = 0                          '関連ID2
        ''' <summary>
        ''' Stays Nothing until RelationSetModelName runs.
        ''' </summary>
        Public SetBranches As ArrayList = Nothing               '対となる製品( _RefID1, _RefID2)
        Public For3Way As Boolean = False                       '3方弁用フラグ
        Public IsTriple As Boolean = False                      '三分岐:TRUE
        Public IsTees As Boolean = False                        '異形分岐:TRUE
        Public Order As Integer                                 '採用順序
        Public GenerationNumber As Integer = 0                  '世代数

        ''' ------------------------------------------------------------
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="ownerCollection">Me が属するコレクションオブジェクト</param>
        ''' <param name="key">Me のキー値</param>
        ''' ------------------------------------------------------------
        Public Sub New(ByVal ownerCollection As FixedBranches, ByVal key As Integer)
            MyBase.New(ownerCollection, key)
        End Sub

        ''' ------------------------------------------------------------
        ''' <summary>
        ''' モデル名称
        ''' </summary>
        ''' ------------------------------------------------------------
        Public ReadOnly Property ModelName() As String
            Get
                ' _text is set from the ModelName column in ReadField.
                Return _text
            End Get
        End Property

        ''' ------------------------------------------------------------
        ''' <summary>
        ''' 現在のレコードのフィールドを読み込み、属性に設定する
        ''' </summary>
        ''' ------------------------------------------------------------
        Public Sub ReadField(ByVal dr As System.Data.OleDb.OleDbDataReader)
            ' CStr throws if ModelName is DBNull. The integer and boolean columns that follow use
            ' CInt and CBool, which throw the same way on null.
            _text = CStr(dr("ModelName")) 'Me.Text
            GroupKey = CInt(dr("GroupKey"))
            Order = CInt(dr("Order"))
            DivisionName = dr("DivisionName").ToString
            EnergyTypeBitFlg = CInt(dr("EnergyTypeBitFlg"))
            For3Way = CBool(dr("3WayFlg"))
            InOutSwitch = CInt(dr("InOut"))
            IsTriple = CBool(dr("TripleFlg"))
            IsTees = CBool(dr("TeesFlg"))
            MaxCapacity = Talvato.SpgGlobalModule.ReadDBDouble(dr, "MaxCapacity")
            Capacity = Talvato.SpgGlobalModule.ReadDBDouble(dr, "Capacity")
            Capacity2 = Talvato.SpgGlobalModule.ReadDBDouble(dr, "Capacity2")
            MaxGasPipeSize = Talvato.SpgGlobalModule.ReadDBDouble(dr, "MaxGasPipeSize")
            GenerationNumber = CInt(dr("GenerationNumber"))
            ' The reference keys are read through the ReadDBInteger helper rather than CInt.
            _RefID1 = Talvato.SpgGlobalModule.ReadDBInteger(dr, "ReferKey1")
            _RefID2 = Talvato.SpgGlobalModule.ReadDBInteger(dr, "ReferKey2")

        End Sub

        ''' ------------------------------------------------------------
        ''' <summary>
        ''' 関連製品の設定
        ''' </summary>
        ''' ------------------------------------------------------------
        Public Sub RelationSetModelName()
            ' SetBranches is always replaced with a new list, so after the constructor's second
            ' pass it is never Nothing. When the branch has no references, the list stays empty.
            SetBranches = New ArrayList
            ' The method exits only when both IDs are 0. If either ID is nonzero, both lookups
            ' run, and the list gets two entries in the order RefID1, RefID2.
            If Me._RefID1 = 0 And Me._RefID2 = 0 Then Exit Sub

            Dim Branch As FixedBranch
            ' The owner collection is indexed by key, not by position.
            Branch = Me._ownerCollection(Me._RefID1)
            Me.SetBranches.Add(Branch)
            Branch = Me._ownerCollection(Me._RefID2)
            Me.SetBranches.Add(Branch)


        End Sub

    End Class

End Namespace
