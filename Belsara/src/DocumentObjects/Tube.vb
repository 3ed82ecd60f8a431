' Represents one refrigerant tube in a tubing-system document. It holds the tube's type, length
' and size-up index, plus the connection flags, positions and masters of the valves and kit that
' can sit on it, and a polyline shape on the owning system's drawing page whose Tag points back to
' the tube. The size actually used is derived: Master resolves the base master plus the size-up
' index through SizeUpKey into FixedDatas.Tubes. ChangeSizeUpIndex and SizeUpByDeltaLOver40m
' choose that index from the outdoor unit group and tube role, and SizeUpped judges whether the
' result really enlarged the pipes. Import copies state from another tube, and AppendXml and
' LoadXml use the same element names, so they must be changed together.
Option Strict On
Option Explicit On

Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Xml
Imports Talvato.SpgGlobalModule
Imports Belsara.FixedDataObjects
Imports Belsara.DrawingObjects
Imports Belsara.Utilitys

Namespace DocumentObjects
''' <summary>
''' 配管オブジェクト
''' </summary>
<Serializable()> _
Friend Class Tube
    Inherits SpgDocumentCountKeyObjectItemBase(Of Tubes, Tube)

#Region "Fields"

    ''' <summary>
    ''' 配管タイプ
    ''' </summary>
    Private _type As TubeTypes = TubeTypes._2Way

    ''' <summary>
    ''' 配管長
    ''' </summary>
    Private _length As Double = 0.0F

    ''' <summary>
    ''' 配管が特大されているか
    ''' </summary>
    Private _sizeUpIndex As Integer = 0

    ''' <summary>
    ''' ﾒｲﾝ配管かどうか
    ''' </summary>
    Private _isMainTube As Boolean = False

    ''' <summary>
    ''' 室外機の入力端子に接続されている配管か
    ''' </summary>
    Private _isConnectOutdoorUnit As Boolean = False

    ''' <summary>
    ''' 氷蓄熱ユニットに接続されている配管か
    ''' </summary>
    Private _isConnectIceThermalStorageUnit As Boolean = False

    ''' <summary>
    ''' ボールバルブが接続されているか
    ''' </summary>
    Private _ballValveConnected As Boolean = False

    ''' <summary>
    ''' ボールバルブの配置位置
    ''' </summary>
    Private _ballValvePosIndex As Integer = 0

    ''' <summary>
    ''' ボールバルブマスタ
    ''' </summary>
    Private _ballValveMaster As FixedBallValve = Nothing

    ''' <summary>
    ''' RAPバルブが接続されているか
    ''' </summary>
    Private _rapValveConnected As Boolean = False

    ''' <summary>
    ''' RAPバルブの配置位置
    ''' </summary>
    Private _rapValvePosIndex As Integer = 0

    ''' <summary>
    ''' RAPバルブマスタ
    ''' </summary>
    Private _rapValveMaster As FixedRAPValve = Nothing

    ''' <summary>
    ''' EEEバルブが接続されているか
    ''' </summary>
    Private _eeeValveConnected As Boolean = False

    ''' <summary>
    ''' EEEバルブの配置位置
    ''' </summary>
    Private _eeeValvePosIndex As Integer = 0

    ''' <summary>
    ''' EEEバルブマスタ
    ''' </summary>
    Private _eeeValveMaster As FixedEEEValve = Nothing

    ''' <summary>
    ''' 冷媒管マスタ
    ''' </summary>
    <NonSerialized()> _
    Private _master As FixedTube = Nothing

    ''' <summary>
    ''' 冷媒管マスタ
    ''' </summary>
    <NonSerialized()> _
    Private _baseMaster As FixedTube = Nothing

    ''' <summary>
    ''' 配管図形
    ''' </summary>
    <NonSerialized()> _
    Private _shape As SdoPolylineShape = Nothing

    ''' <summary>
    ''' RAPバルブ図形
    ''' </summary>
    <NonSerialized()> _
    Private _rapValveShape As SdoImageShape = Nothing

    ''' <summary>
    ''' Size label comment for this tube. It is NonSerialized and not written by AppendXml, so it
    ''' must be rebuilt after loading.
    ''' </summary>
    <NonSerialized()> _
    Private _sizeText As Comment = Nothing

    ''' <summary>
    ''' Backing flag for SizeTextResetFlg. It is not marked NonSerialized, but AppendXml does not
    ''' write it.
    ''' </summary>
    Private _sizeTextResetFlg As Boolean = False

#End Region

#Region "Constructors"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New(ByVal ownerCollection As Tubes, ByVal key As Integer)
        ' Passes the owning Tubes collection and key to the base class. Later members reach the
        ' tubing system, its outdoor unit division and its drawing page through _ownerCollection.
        MyBase.New(ownerCollection, key)
        ' The accessory list is created only here and its field is NonSerialized, so an instance
        ' restored by binary deserialization, which skips constructors, holds Nothing in
        ' Accesories.
        _accesories = New ArrayList
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' ボールバルブが接続されているか
    ''' </summary>
    Public Property BallValveConnected() As Boolean
        Get
            Return _ballValveConnected
        End Get
        Set(ByVal Value As Boolean)
            _ballValveConnected = Value
        End Set
    End Property

    ''' <summary>
    ''' ボールバルブの配置位置
    ''' </summary>
    Public Property BallValvePosIndex() As Integer
        Get
            Return _ballValvePosIndex
        End Get
        Set(ByVal Value As Integer)
            ' Clamps the position to the last vertex index of the tube's polyline. For example,
            ' with 4 vertices a value of 7 becomes 3. There is no clamp when there is no shape
            ' yet, and negative values are kept.
            If _shape IsNot Nothing AndAlso Value > _shape.Vertexes.Count - 1 Then
                Value = _shape.Vertexes.Count - 1
            End If
            _ballValvePosIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' ボールバルブマスタ
    ''' </summary>
    Public Property BallValveMaster() As FixedBallValve
        Get
            Return _ballValveMaster
        End Get
        Set(ByVal Value As FixedBallValve)
            _ballValveMaster = Value
        End Set
    End Property

    ''' <summary>
    ''' RAPバルブが接続されているか
    ''' </summary>
    Public Property RAPValveConnected() As Boolean
        Get
            Return _rapValveConnected
        End Get
        Set(ByVal Value As Boolean)
            _rapValveConnected = Value
        End Set
    End Property

    ''' <summary>
    ''' RAPバルブの配置位置
    ''' </summary>
    Public Property RAPValvePosIndex() As Integer
        Get
            Return _rapValvePosIndex
        End Get
        Set(ByVal Value As Integer)
            ' Same clamp to the last vertex index as BallValvePosIndex, applied only once a shape
            ' exists.
            If _shape IsNot Nothing AndAlso Value > _shape.Vertexes.Count - 1 Then
                Value = _shape.Vertexes.Count - 1
            End If
            _rapValvePosIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' RAPバルブマスタ
    ''' </summary>
    Public Property RAPValveMaster() As FixedRAPValve
        Get
            Return _rapValveMaster
        End Get
        Set(ByVal Value As FixedRAPValve)
            _rapValveMaster = Value
        End Set
    End Property

    ''' <summary>
    ''' RAPバルブ図形
    ''' </summary>
    Public Property RAPValveShape() As SdoImageShape
        Get
            Return _rapValveShape
        End Get
        Set(ByVal Value As SdoImageShape)
            _rapValveShape = Value
        End Set
    End Property

    ''' <summary>
    ''' EEEバルブが接続されているか
    ''' </summary>
    Public Property EEEValveConnected() As Boolean
        Get
            Return _eeeValveConnected
        End Get
        Set(ByVal Value As Boolean)
            _eeeValveConnected = Value
        End Set
    End Property

    ''' <summary>
    ''' EEEバルブの配置位置
    ''' </summary>
    Public Property EEEValvePosIndex() As Integer
        Get
            Return _eeeValvePosIndex
        End Get
        Set(ByVal Value As Integer)
            ' Same clamp to the last vertex index as the other valve positions.
            If _shape IsNot Nothing AndAlso Value > _shape.Vertexes.Count - 1 Then
                Value = _shape.Vertexes.Count - 1
            End If
            _eeeValvePosIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' EEEバルブマスタ
    ''' </summary>
    Public Property EEEValveMaster() As FixedEEEValve
        Get
            Return _eeeValveMaster
        End Get
        Set(ByVal Value As FixedEEEValve)
            _eeeValveMaster = Value
        End Set
    End Property

#Region "追加 2013/02/19 新M41077_地中梁配管_分岐"
    ''' <summary>
    ''' クリーンレスパイピングキット接続されているか
    ''' </summary>
    Private _cleanlessPipingKitConnected As Boolean = False
    Public Property CleanlessPipingKitConnected() As Boolean
        Get
            Return _cleanlessPipingKitConnected
        End Get
        Set(ByVal Value As Boolean)
            _cleanlessPipingKitConnected = Value
        End Set
    End Property

    ''' <summary>
    ''' クリーンレスパイピングキットの配置位置
    ''' </summary>
    Private _cleanlessPipingKitPosIndex As Integer = 0
    Public Property CleanlessPipingKitPosIndex() As Integer
        Get
            Return _cleanlessPipingKitPosIndex
        End Get
        Set(ByVal Value As Integer)
            ' Same clamp to the last vertex index as the valve positions.
            If _shape IsNot Nothing AndAlso Value > _shape.Vertexes.Count - 1 Then
                Value = _shape.Vertexes.Count - 1
            End If
            _cleanlessPipingKitPosIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' クリーンレスパイピングキットマスタ
    ''' </summary>
    Private _cleanlessPipingKitMaster As FixedCleanlessPipingKit = Nothing
    Public Property CleanlessPipingKitMaster() As FixedCleanlessPipingKit
        Get
            Return _cleanlessPipingKitMaster
        End Get
        Set(ByVal Value As FixedCleanlessPipingKit)
            _cleanlessPipingKitMaster = Value
        End Set
    End Property
#End Region
#End Region

#Region "Methods"
    ''' <summary>
    ''' インポート
    ''' </summary>
    Public Overloads Sub Import(ByVal item As Tube)
        ' This overload always imports the shape as well. Call the two-argument overload with
        ' False to copy only the data.
        Import(item, True)
    End Sub

    ''' <summary>
    ''' インポート
    ''' </summary>
    Public Overloads Sub Import(ByVal item As Tube, ByVal shapeImport As Boolean)
        ' The base import runs first, then the tube-specific fields are overwritten from the
        ' source tube.
        Call MyBase.Import(item)

        ' These fields are assigned directly, so the property setters are bypassed. The line width
        ' is not updated from the size-up index, and the positions are not clamped against this
        ' tube's shape.
        _type = item.Type
        _length = item.Length
        _sizeUpIndex = item.SizeUpIndex
        _ballValveConnected = item.BallValveConnected
        _ballValvePosIndex = item.BallValvePosIndex
        _ballValveMaster = item.BallValveMaster
        _rapValveConnected = item.RAPValveConnected
        _rapValvePosIndex = item.RAPValvePosIndex
        _rapValveMaster = item.RAPValveMaster
        _eeeValveConnected = item.EEEValveConnected
        _eeeValvePosIndex = item.EEEValvePosIndex
        _eeeValveMaster = item.EEEValveMaster
        '追加 2013/02/25 新M41077_地中梁配管_分岐 S
        _cleanlessPipingKitConnected = item.CleanlessPipingKitConnected
        _cleanlessPipingKitPosIndex = item.CleanlessPipingKitPosIndex
        _cleanlessPipingKitMaster = item.CleanlessPipingKitMaster
        ' Takes the source's computed Master, which is its base master resolved through its
        ' size-up key, not the source's stored _master field.
        _master = item.Master
        _baseMaster = item.BaseMaster

        ' The connection lists are cleared before refilling, so connections held before the import
        ' do not remain. This tube keeps its own list instances.
        _inItems.Clear()
        For Each work As Object In item.InItems
            _inItems.Add(work)
        Next

        _outItems.Clear()
        For Each work As Object In item.OutItems
            _outItems.Add(work)
        Next

        ' When shapeImport is False the existing shape, if any, is left untouched and may no
        ' longer match the imported data.
        If shapeImport Then
            If _shape Is Nothing Then
                ' Creates a right-angle polyline on the owning system's SdoPage when this tube has
                ' none yet. This needs the owner collection to reach a tubing system with a
                ' drawing page.
                _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddRightAnglePolylineShape(-1)
            End If
            ' Copies the source geometry, redraws it, and sets Tag to this tube so the drawing can
            ' map the shape back to its tube.
            Call _shape.Import(item.Shape, False)
            Call _shape.Refresh()
            _shape.Tag = Me
        End If

        '追加（2013/11/20) Ｓ
        SizeUpedByDelta = item.SizeUpedByDelta
        ' Only the Delta, DeltaL and Main50 flags are copied. SizeUpedByMain50Length,
        ' DoubleAddReducer and Main50Swap keep this tube's current values.
        SizeUpedByDeltaL = item.SizeUpedByDeltaL
        '追加（2013/11/20) Ｅ
        SizeUpedByMain50 = item.SizeUpedByMain50
    End Sub

    ''' <summary>
    ''' サイズアップインデックス更新
    ''' </summary>
    Public Sub ChangeSizeUpIndex(Optional ByVal maxUpFlg As Boolean = True)
        ' Without a base master there is no SizeUpKey table to search, so the method leaves both
        ' the index and the manual index unchanged.
        If _baseMaster Is Nothing Then Exit Sub
        ' An automatic choice replaces any manual size-up, so the manual index is cleared first.
        ManualSizeUpIndex = 0
        ' Collects the size-up indexes permitted for the current outdoor unit group. Index 0,
        ' meaning no size-up, is always present and is where the search below ends when nothing
        ' else fits.
        Dim allowIndex As New SortedList(Of Integer, Integer)
        allowIndex.Add(0, 0)

        Select Case _ownerCollection.TubingSystem.OutdoorUnitDivision.GroupKey
            ' The two 3-way groups use indexes 3 and 4. With maxUpFlg only the larger step, 4, is
            ' allowed.
            Case OutdoorUnitGroupKeys.PAC_BN1形W3WAY, OutdoorUnitGroupKeys.PAC_B形水熱源3WAYマルチ

                ' maxUpFlg True searches from 0 and allows only the largest step. False keeps the
                ' current index and also allows the smaller step, so repeated calls cycle through
                ' the steps and back to 0.
                If maxUpFlg Then
                    allowIndex.Add(4, 4)
                Else
                    allowIndex.Add(3, 3)
                    allowIndex.Add(4, 4)
                End If

            ' The listed 2-way groups use indexes 1 and 2, in the same way as the 3-way groups use
            ' 3 and 4.
            Case OutdoorUnitGroupKeys.PAC_BN形スーパーWマルチ _
                    , OutdoorUnitGroupKeys.PAC_B形スーパーWマルチ氷蓄熱 _
                    , OutdoorUnitGroupKeys.PAC_B形水熱源2WAYマルチ _
                    , OutdoorUnitGroupKeys.PAC_BS形スーパーWマルチ高効率 _
                    , OutdoorUnitGroupKeys.PAC_E形グリーンマルチ _
                    , OutdoorUnitGroupKeys.PAC_UX4_2WAY _
                    , OutdoorUnitGroupKeys.PAC_E形グリーンマルチ_リニューアル _
                    , OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル _
                    , OutdoorUnitGroupKeys.PAC_UX4_設備用 _
                    , OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル _
                    , OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用 _
                    , OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル _
                    , OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ _
                    , OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル _
                    , OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル _
                    , OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル _
                    , OutdoorUnitGroupKeys.PAC_UX5_2WAY _
                    , OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル _
                    , OutdoorUnitGroupKeys.PAC_UXPR5_2WAY _
                    , OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル _
                    , OutdoorUnitGroupKeys.PAC_ULR5_2WAY _
                    , OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル

                If maxUpFlg Then
                    allowIndex.Add(2, 2)
                Else
                    allowIndex.Add(1, 1)
                    allowIndex.Add(2, 2)
                End If

            Case Else
                ' Any other group allows index 1, unless the division's energy type is GHP, which
                ' uses indexes 2, 5 or 6 depending on the tube's role.
                If _ownerCollection.TubingSystem.OutdoorUnitDivision.Type = EnergyTypes.GHP Then
                    ' For the two hybrid group keys, the choice depends on the set outdoor unit's
                    ' size.
                    If _ownerCollection.TubingSystem.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム _
                                OrElse _ownerCollection.TubingSystem.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル Then
                        ' With no outdoor unit set, nothing beyond 0 is added, so the search
                        ' always ends at 0.
                        If _ownerCollection.TubingSystem.SetOutdoorUnit IsNot Nothing Then
                            Select Case _ownerCollection.TubingSystem.SetOutdoorUnit.UnitSize
                                Case 1120
                                    ' Only unit size 1120 distinguishes tubes. Every other size
                                    ' allows index 2.
                                    If IsMainTube Then
                                        allowIndex.Add(5, 5)
                                    ElseIf OutItems.Count <> 0 AndAlso InItems.Count <> 0 Then
                                        ' A tube running between two branch pipes whose downstream
                                        ' indoor capacity exceeds 101 gets 5 when it shares the
                                        ' main tube's base master, and 6 otherwise. Every other
                                        ' tube gets 2.
                                        If GetObjectType(OutItems(0)) = ObjectTypeKeys.分岐菅 AndAlso _
                                           GetObjectType(InItems(0)) = ObjectTypeKeys.分岐菅 AndAlso _
                                           _ownerCollection.TubingSystem.GetBottomConnectedIndoorUnitsCapacity(Me, False, Nothing) > 101 Then
                                            If _ownerCollection.TubingSystem.MainTube.BaseMaster.Equals(BaseMaster) Then
                                                allowIndex.Add(5, 5)
                                            Else
                                                allowIndex.Add(6, 6)
                                            End If
                                        Else
                                            allowIndex.Add(2, 2)
                                        End If
                                    Else
                                        allowIndex.Add(2, 2)
                                    End If
                                Case Else
                                    allowIndex.Add(2, 2)
                            End Select
                        End If
                    Else
                        ' Other GHP groups: the main tube, and any tube with the same base master
                        ' as the main tube, get 5. All remaining tubes get 6.
                        If IsMainTube Then
                            allowIndex.Add(5, 5)
                        ElseIf _ownerCollection.TubingSystem.MainTube IsNot Nothing AndAlso _
                            _ownerCollection.TubingSystem.MainTube.BaseMaster.Equals(BaseMaster) Then
                            allowIndex.Add(5, 5)
                        Else
                            allowIndex.Add(6, 6)
                        End If
                    End If
                Else
                    allowIndex.Add(1, 1)
                End If
        End Select

        ' Restarting from 0 makes the result the lowest allowed index above 0 whose key exists.
        ' Otherwise the search continues after the current index.
        If maxUpFlg Then
            _sizeUpIndex = 0
        End If
        ' Trace for the 2-way list {0, 2} with maxUpFlg True: 1 is rejected, then 2 is accepted if
        ' SizeUpKey(2) > 0. If it is not, the index runs to 7, passes 6 and wraps to 0.
        Do
            _sizeUpIndex += 1
            ' AndAlso checks the allowed list first, so SizeUpKey is only read for allowed
            ' indexes, which never exceed 6.
            If allowIndex.ContainsKey(_sizeUpIndex) AndAlso _baseMaster.SizeUpKey(_sizeUpIndex) > 0 Then
                Exit Do
            Else
                ' Past 6 no allowed index is left, so the tube falls back to its base size.
                If _sizeUpIndex > 6 Then
                    _sizeUpIndex = 0
                    Exit Do
                End If
            End If
        Loop
        ' Assigning through the property makes the shape's line width follow the chosen index.
        Me.SizeUpIndex = _sizeUpIndex
    End Sub

    ''' <summary>
    ''' 配管サイズが室内機容量からのデルタ40㎡を超えている。
    ''' </summary>
    Private _SizeUpedByDelta As Boolean

    Public Property SizeUpedByDelta() As Boolean
        Get
            Return _SizeUpedByDelta
        End Get
        Set(value As Boolean)
            _SizeUpedByDelta = value
        End Set
    End Property

    ''' <summary>
    ''' 追加：１２８８対応　２０１３／１１／２０
    ''' </summary>
    Private _SizeUpedByDeltaL As Boolean

    ''' <summary>
    ''' Like SizeUpedByDelta, this flag is written to XML and copied by Import.
    ''' </summary>
    Public Property SizeUpedByDeltaL() As Boolean
        Get
            Return _SizeUpedByDeltaL
        End Get
        Set(value As Boolean)
            _SizeUpedByDeltaL = value
        End Set
    End Property


    ''' <summary>
    ''' 追加：１２８８対応　２０１４／０４／１８
    ''' </summary>
    Private _SizeUpedByMain50 As Boolean

    Public Property SizeUpedByMain50() As Boolean
        Get
            Return _SizeUpedByMain50
        End Get
        Set(value As Boolean)
            _SizeUpedByMain50 = value
        End Set
    End Property

    ''' <summary>
    ''' 追加：１２８８対応　２０１４／０６／２７
    ''' </summary>
    Private _SizeUpedByMain50Length As Double

    ''' <summary>
    ''' Written to and read from XML, but not copied by Import.
    ''' </summary>
    Public Property SizeUpedByMain50Length() As Double
        Get
            Return _SizeUpedByMain50Length
        End Get
        Set(value As Double)
            _SizeUpedByMain50Length = value
        End Set
    End Property

    ''' <summary>
    ''' 追加：１２８８対応　２０１４／０８／２８
    ''' </summary>
    Private _DoubleAddReducer As Boolean

    ''' <summary>
    ''' Written to and read from XML, but not copied by Import.
    ''' </summary>
    Public Property DoubleAddReducer() As Boolean
        Get
            Return _DoubleAddReducer
        End Get
        Set(value As Boolean)
            _DoubleAddReducer = value
        End Set
    End Property

    ''' <summary>
    ''' 追加：１２８８対応　２０１４／１０／２８
    ''' </summary>
    Private _Main50Swap As Boolean

    ''' <summary>
    ''' Neither written to XML nor copied by Import in this class.
    ''' </summary>
    Public Property Main50Swap() As Boolean
        Get
            Return _Main50Swap
        End Get
        Set(value As Boolean)
            _Main50Swap = value
        End Set
    End Property


    ''' <summary>
    ''' 配管サイズを室内機容量からのデルタ40㎡に制限する。
    ''' </summary>
    Public Sub SizeUpByDeltaLOver40m()
        ' Without a base master there are no keys to choose from, so no flag is set and the index
        ' is unchanged.
        If _baseMaster Is Nothing Then
            Exit Sub
        End If
        ' Clears any manual size-up and marks the tube as sized by the delta rule before choosing
        ' an index.
        ManualSizeUpIndex = 0
        SizeUpedByDelta = True
        ' Index 6 is preferred whenever its key exists.
        Dim SizeUpKey6 As Integer = _baseMaster.SizeUpKey(6)
        If SizeUpKey6 > 0 Then
            Dim flg As Boolean = True
            ' For a 2-way tube that has keys for both 1 and 2, index 6 is skipped if its key value
            ' is smaller than either of them.
            If Type = TubeTypes._2Way Then
                Dim t1 As Integer = _baseMaster.SizeUpKey(1)
                Dim t2 As Integer = _baseMaster.SizeUpKey(2)
                If t1 > 0 AndAlso t2 > 0 Then
                    If SizeUpKey6 < t1 OrElse SizeUpKey6 < t2 Then
                        flg = False
                    End If
                End If
            End If
            ' The assignment goes through the property so the line width updates.
            If flg Then
                SizeUpIndex = 6
                Exit Sub
            End If
        End If

        ' Fallback candidates: 0, 1, 2 for 2-way tubes and 0, 3, 4 for the rest. They are reversed
        ' below so the largest is tried first.
        Dim indexes As New List(Of Integer)
        indexes.Add(0)
        If Type = TubeTypes._2Way Then
            indexes.Add(1)
            indexes.Add(2)
        Else
            indexes.Add(3)
            indexes.Add(4)
        End If
        indexes.Reverse()
        ' The field is cleared directly. If no candidate's key is above zero, the index stays 0
        ' without the setter touching the line width.
        _sizeUpIndex = 0

        For Each index As Integer In indexes
            ' Example: a 2-way tube with keys 6 = 0, 2 = 0 and 1 = 12 ends with SizeUpIndex 1.
            If _baseMaster.SizeUpKey(index) > 0 Then
                SizeUpIndex = index
                Exit Sub
            End If
        Next index
    End Sub

    ''' <summary>
    ''' 0 means the base master is used. Values 1 to 6 select an entry of the base master's
    ''' SizeUpKey through Master.
    ''' </summary>
    Public Property SizeUpIndex() As Integer
        Get
            Return _sizeUpIndex
        End Get
        Set(ByVal Value As Integer)
            _sizeUpIndex = Value
            If _shape IsNot Nothing Then
                ' A sized-up tube is drawn with line width 5, and a tube at base size with width
                ' 3.
                _shape.LineWidth = If(_sizeUpIndex > 0, 5, 3)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cleared by both automatic sizing methods, and written to and read from XML.
    ''' </summary>
    Public Property ManualSizeUpIndex() As Integer
        Get
            Return _manualSizeUpIndex
        End Get
        Set(ByVal Value As Integer)
            _manualSizeUpIndex = Value
        End Set
    End Property

    Private _manualSizeUpIndex As Integer = 0

    Public Property IsConnectOutdoorUnit() As Boolean
        Get
            Return _isConnectOutdoorUnit
        End Get
        Set(ByVal Value As Boolean)
            _isConnectOutdoorUnit = Value
        End Set
    End Property

    Public Property IsConnectIceThermalStorageUnit() As Boolean
        Get
            Return _isConnectIceThermalStorageUnit
        End Get
        Set(ByVal Value As Boolean)
            _isConnectIceThermalStorageUnit = Value
        End Set
    End Property

    ''' <summary>
    ''' 追加できる付属品コレクション
    ''' </summary>
    <NonSerialized()> _
    Private _accesories As ArrayList

    ''' <summary>
    ''' 追加できる付属品コレクション
    ''' </summary>
    Public ReadOnly Property Accesories() As ArrayList
        Get
            ' Returns the list created in the constructor. Callers change it in place, since there
            ' is no setter.
            Return _accesories
        End Get
    End Property

    ''' <summary>
    ''' 冷媒管マスタ
    ''' </summary>
    Public ReadOnly Property Master() As FixedTube
        Get
            ' Index 0 returns the base master, which may be Nothing.
            If _sizeUpIndex = 0 Then
                Return _baseMaster
            End If
            If _baseMaster IsNot Nothing Then
                ' For a non-zero index, looks up SizeUpKey(index) in FixedDatas.Tubes. If that key
                ' is not in the table, for example a 0 key, the base master is returned, so Master
                ' never returns a missing entry.
                If FixedDatas.Tubes.Contains(_baseMaster.SizeUpKey(_sizeUpIndex)) Then
                    Return FixedDatas.Tubes(_baseMaster.SizeUpKey(_sizeUpIndex))
                Else
                    Return _baseMaster
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' 元冷媒管マスタ
    ''' </summary>
    Public Property BaseMaster() As FixedTube
        Get
            Return _baseMaster
        End Get
        Set(ByVal Value As FixedTube)
            ' Changing the base master does not reset the size-up index, so Master then resolves
            ' the current index against the new base's keys.
            _baseMaster = Value
        End Set
    End Property

    ''' <summary>
    ''' 配管図形
    ''' </summary>
    Public Property Shape() As SdoPolylineShape
        Get
            Return _shape
        End Get
        Set(ByVal Value As SdoPolylineShape)
            ' Setting the shape here sets neither its Tag nor its line width. Import and LoadXml
            ' set the Tag themselves.
            _shape = Value
        End Set
    End Property

    ''' <summary>
    ''' 配管タイプ
    ''' </summary>
    Public Property Type() As TubeTypes
        Get
            Return _type
        End Get
        Set(ByVal Value As TubeTypes)
            _type = Value
        End Set
    End Property

    ''' <summary>
    ''' 配管長
    ''' </summary>
    Public Property Length() As Double
        Get
            Return _length
        End Get
        Set(ByVal Value As Double)
            _length = Value
        End Set
    End Property

    ''' <summary>
    ''' 管サイズテキスト
    ''' </summary>
    Public Property SizeText() As Comment
        Get
            Return _sizeText
        End Get
        Set(ByVal Value As Comment)
            _sizeText = Value
        End Set
    End Property

    ''' <remarks>ガスの大きさを表示、2018/2/26</remarks>
    <NonSerialized()> _
    Private _gazSizeText As Comment = Nothing
    Public Property GazSizeText() As Comment
        Get
            Return _gazSizeText
        End Get
        Set(ByVal Value As Comment)
            _gazSizeText = Value
        End Set
    End Property


    ''' <remarks>吐出の大きさを表示、2018/2/26</remarks>
    <NonSerialized()> _
    Private _dischargeSizeText As Comment = Nothing
    Public Property DischargeText() As Comment
        Get
            Return _dischargeSizeText
        End Get
        Set(ByVal Value As Comment)
            _dischargeSizeText = Value
        End Set
    End Property

    ''' <remarks>液の大きさを表示、2018/2/26</remarks>
    <NonSerialized()> _
    Private _liquidSizeText As Comment = Nothing
    Public Property LiquidSizeText() As Comment
        Get
            Return _liquidSizeText
        End Get
        Set(ByVal Value As Comment)
            _liquidSizeText = Value
        End Set
    End Property

    ''' <summary>
    ''' 管サイズテキストコメントリセット情報
    ''' </summary>
    Public Property SizeTextResetFlg() As Boolean
        Get
            Return _sizeTextResetFlg
        End Get
        Set(ByVal Value As Boolean)
            _sizeTextResetFlg = Value
        End Set
    End Property

    ''' <summary>
    ''' 管がサイズアップされているか
    ''' </summary>
    Public ReadOnly Property SizeUpped() As Boolean
        Get
            Dim flg As Boolean = False
            ' A tube counts as sized up only with a non-zero index, a resolved master and an
            ' outdoor unit division.
            If _sizeUpIndex > 0 AndAlso Master IsNot Nothing AndAlso _ownerCollection.TubingSystem.OutdoorUnitDivision IsNot Nothing Then
                Select Case _ownerCollection.TubingSystem.OutdoorUnitDivision.GroupKey
                    Case OutdoorUnitGroupKeys.PAC_BN1形W3WAY, OutdoorUnitGroupKeys.PAC_B形水熱源3WAYマルチ
                        ' For the 3-way groups, all three pipe sizes must be larger than the base.
                        ' And evaluates every comparison.
                        If Master.GasPipeSize > _baseMaster.GasPipeSize And _
                            Master.DischargePipeSize > _baseMaster.DischargePipeSize And _
                            Master.LiquidPipeSize > _baseMaster.LiquidPipeSize Then
                            flg = True
                        End If

                    Case OutdoorUnitGroupKeys.PAC_BN形スーパーWマルチ _
                                , OutdoorUnitGroupKeys.PAC_B形スーパーWマルチ氷蓄熱 _
                                , OutdoorUnitGroupKeys.PAC_B形水熱源2WAYマルチ _
                                , OutdoorUnitGroupKeys.PAC_BS形スーパーWマルチ高効率 _
                                , OutdoorUnitGroupKeys.PAC_E形グリーンマルチ _
                                , OutdoorUnitGroupKeys.PAC_UX4_2WAY _
                                , OutdoorUnitGroupKeys.PAC_E形グリーンマルチ_リニューアル _
                                , OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル _
                                , OutdoorUnitGroupKeys.PAC_UX4_設備用 _
                                , OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル _
                                , OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用 _
                                , OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル _
                                , OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ _
                                , OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル _
                                , OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル _
                                , OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル _
                                , OutdoorUnitGroupKeys.PAC_UX5_2WAY _
                                , OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル _
                                , OutdoorUnitGroupKeys.PAC_UXPR5_2WAY _
                                , OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル _
                                , OutdoorUnitGroupKeys.PAC_ULR5_2WAY _
                                , OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル
                        ' For the 2-way groups, a larger gas or liquid pipe is enough, and the
                        ' discharge size is ignored. For example, a larger gas pipe with the same
                        ' liquid pipe counts as sized up.
                        If Master.GasPipeSize > _baseMaster.GasPipeSize OrElse _
                            Master.LiquidPipeSize > _baseMaster.LiquidPipeSize Then
                            flg = True
                        End If

                    Case Else
                        ' For any other group, a non-zero index with a resolved master counts as
                        ' sized up, even if the sizes are equal.
                        flg = True
                End Select
            End If
            Return flg
        End Get
    End Property

    ''' <summary>
    ''' ﾒｲﾝ配管かどうか
    ''' </summary>
    Public Property IsMainTube() As Boolean
        Get
            Return _isMainTube
        End Get
        Set(ByVal Value As Boolean)
            _isMainTube = Value
        End Set
    End Property

    ''' <summary>
    '''更新後ガス管
    ''' </summary>
    Private _reNewalGazPipe As String = ""
    ''' <summary>
    ''' The renewal strings default to empty and are written to and read from XML as plain text.
    ''' </summary>
    Public Property RenewalGazPipe() As String
        Get
            Return _reNewalGazPipe
        End Get
        Set(ByVal Value As String)
            _reNewalGazPipe = Value
        End Set
    End Property

    Public textG As String = ""
    Public textL As String = ""
    Public gazNoMach As Boolean = False
    Public liqNoMach As Boolean = False

    ''' <summary>
    ''' 追加変更１２８８　２０１３／０６／２１
    ''' </summary>
    Public _reNewalDischargePipe As String = ""
    Public Property RenewalDischargePipe() As String
        Get
            Return _reNewalDischargePipe
        End Get
        Set(ByVal Value As String)
            _reNewalDischargePipe = Value
        End Set
    End Property

    Public textD As String = ""
    Public disNoMatch As Boolean = False

    ''' <summary>
    '''更新後液管
    ''' </summary>
    Private _reNewalLiquidPipe As String = ""
    Public Property RenewalLiquidPipe() As String
        Get
            Return _reNewalLiquidPipe
        End Get
        Set(ByVal Value As String)
            _reNewalLiquidPipe = Value
        End Set
    End Property
#End Region


    Public Function IsVertical(ByVal pt As SdoPoint) As Boolean
        Dim flg As Boolean = False
        If _shape IsNot Nothing Then
            ' Walks each consecutive vertex pair of the polyline, looking for the segment that
            ' contains pt.
            For i As Integer = 0 To Shape.Vertexes.Count - 2
                If SdoTools.PointOnLine(pt, Shape.Vertexes.Item(i), Shape.Vertexes.Item(i + 1)) Then
                    ' Only the first matching segment decides. It is vertical when both ends share
                    ' the same X.
                    flg = Shape.Vertexes.Item(i).X = Shape.Vertexes.Item(i + 1).X
                    Exit For
                End If
            Next
        End If
        ' False when there is no shape or the point lies on no segment.
        Return flg
    End Function

    ''' <summary>
    ''' Builds the size label as gas, optionally discharge, then liquid, joined by the delimiter.
    ''' The result is empty when no master resolves.
    ''' </summary>
    Public Function GetTubingSizeMergedText(Optional ByVal delimiter As String = "x") As String
        Dim text As String = ""
        Dim tubeMaster As FixedTube = Me.Master
        If tubeMaster IsNot Nothing Then
            text += Localize.GetTubingSizeText(tubeMaster.GasPipeSize)
            ' The discharge size is added only for _3Way tubes.
            If _type = TubeTypes._3Way Then
                text += delimiter + Localize.GetTubingSizeText(tubeMaster.DischargePipeSize)
            End If
            text += delimiter + Localize.GetTubingSizeText(tubeMaster.LiquidPipeSize)
        End If

        Return text
    End Function

    ''' <summary>
    ''' 更新後配管サイズの表示
    ''' </summary>
    Public Function GetRenewalTubingSizeMergedText(Optional ByVal delimiter As String = "x") As String
        Dim text As String = ""
        ' Here any type other than _2Way gets three parts, whereas GetTubingSizeMergedText adds
        ' discharge only for _3Way.
        If _type = TubeTypes._2Way Then
            text = Me.RenewalGazPipe + delimiter + Me.RenewalLiquidPipe
        Else
            text = Me.RenewalGazPipe + delimiter + Me.RenewalDischargePipe + delimiter + Me.RenewalLiquidPipe
        End If

        Return text
    End Function
#Region "LoadAndAppendXml"
    ''' <summary>
    ''' ロードXML
    ''' </summary>
    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        ' The base class loads its own values first. The element names read below must match those
        ' written in AppendXml.
        MyBase.LoadXml(parent)

        Dim masterKey As Integer = 0

        ' Values are converted through ConvertValue, so the behaviour on a missing or malformed
        ' element depends on those helpers.
        _length = ConvertValue.ToDouble(XmlTools.GetValue(parent, "Length"))
        _sizeUpIndex = ConvertValue.ToInt(XmlTools.GetValue(parent, "SizeUpIndex"))
        _manualSizeUpIndex = ConvertValue.ToInt(XmlTools.GetValue(parent, "ManualSizeUpIndex"))
        _ballValveConnected = ConvertValue.ToBool(XmlTools.GetValue(parent, "BallValveConnected"))
        _ballValvePosIndex = ConvertValue.ToInt(XmlTools.GetValue(parent, "BallValvePosIndex"))
        ' The valve and kit masters are not written to XML, so they are cleared on load and must
        ' be assigned again by other code.
        _ballValveMaster = Nothing
        _rapValveConnected = ConvertValue.ToBool(XmlTools.GetValue(parent, "RAPValveConnected"))
        _rapValvePosIndex = ConvertValue.ToInt(XmlTools.GetValue(parent, "RAPValvePosIndex"))
        _rapValveMaster = Nothing
        '追加 2013/02/25 新M41077_地中梁配管_分岐 S
        _eeeValveConnected = ConvertValue.ToBool(XmlTools.GetValue(parent, "EEEValveConnected"))
        _eeeValvePosIndex = ConvertValue.ToInt(XmlTools.GetValue(parent, "EEEValvePosIndex"))
        _eeeValveMaster = Nothing
        '追加 2013/02/19 新M41077_地中梁配管_分岐 S
        _cleanlessPipingKitConnected = ConvertValue.ToBool(XmlTools.GetValue(parent, "CleanlessPipingKitConnected"))
        _cleanlessPipingKitPosIndex = ConvertValue.ToInt(XmlTools.GetValue(parent, "CleanlessPipingKitPosIndex"))
        _cleanlessPipingKitMaster = Nothing
        ' The renewal pipe strings are read back as text exactly as AppendXml wrote them.
        _reNewalGazPipe = XmlTools.GetValue(parent, "RenewalGazPipe").ToString
        _reNewalLiquidPipe = XmlTools.GetValue(parent, "RenewalLiquidPipe").ToString
        _reNewalDischargePipe = XmlTools.GetValue(parent, "RenewalDischargePipe").ToString
        SizeUpedByDelta = ConvertValue.ToBool(XmlTools.GetValue(parent, "SizeUpedByDelta"))
        SizeUpedByDeltaL = ConvertValue.ToBool(XmlTools.GetValue(parent, "SizeUpedByDeltaL"))
        SizeUpedByMain50 = ConvertValue.ToBool(XmlTools.GetValue(parent, "SizeUpedByMain50"))
        SizeUpedByMain50Length = ConvertValue.ToDouble(XmlTools.GetValue(parent, "SizeUpedByMain50Length"))
        DoubleAddReducer = ConvertValue.ToBool(XmlTools.GetValue(parent, "DoubleAddReducer"))

        ' MasterKey is written only when _master was set, so _master is restored only when the key
        ' converts to a value above zero.
        masterKey = ConvertValue.ToInt(XmlTools.GetValue(parent, "MasterKey"))
        If masterKey > 0 Then
            ' Restores _master from the fixed tube table. The Master property still derives its
            ' result from _baseMaster and the size-up index.
            _master = FixedDatas.Tubes.Item(masterKey)
        End If

        ' Rebuilds the polyline from the child Shape element on the owning system's page and casts
        ' it to a polyline. It is assigned to the field, so the line width comes from the saved
        ' shape, not from the SizeUpIndex setter.
        _shape = CType(_ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape")), SdoPolylineShape)
        ' Links the new shape back to this tube, as Import does.
        _shape.Tag = Me
    End Sub

    ''' <summary>
    ''' 追加XML
    ''' </summary>
    Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        ' The base class writes its values first, matching the order used in LoadXml.
        MyBase.AppendXml(parent)

        ' Each name written here is read under the same name in LoadXml. Renaming one side breaks
        ' loading of existing files.
        XmlTools.AppendValue(parent, "Length", _length.ToString)
        XmlTools.AppendValue(parent, "SizeUpIndex", _sizeUpIndex.ToString)
        XmlTools.AppendValue(parent, "ManualSizeUpIndex", _manualSizeUpIndex.ToString)
        XmlTools.AppendValue(parent, "BallValveConnected", _ballValveConnected.ToString)
        XmlTools.AppendValue(parent, "BallValvePosIndex", _ballValvePosIndex.ToString)
        XmlTools.AppendValue(parent, "RAPValveConnected", _rapValveConnected.ToString)
        XmlTools.AppendValue(parent, "RAPValvePosIndex", _rapValvePosIndex.ToString)
        '追加 2013/02/25 新M41077_地中梁配管_分岐 S
        XmlTools.AppendValue(parent, "EEEValveConnected", _eeeValveConnected.ToString)
        XmlTools.AppendValue(parent, "EEEValvePosIndex", _eeeValvePosIndex.ToString)
        '追加 2013/02/19 新M41077_地中梁配管_分岐 S
        XmlTools.AppendValue(parent, "CleanlessPipingKitConnected", _cleanlessPipingKitConnected.ToString)
        XmlTools.AppendValue(parent, "CleanlessPipingKitPosIndex", _cleanlessPipingKitPosIndex.ToString)
        XmlTools.AppendValue(parent, "RenewalGazPipe", _reNewalGazPipe)
        XmlTools.AppendValue(parent, "RenewalLiquidPipe", _reNewalLiquidPipe)
        XmlTools.AppendValue(parent, "RenewalDischargePipe", _reNewalDischargePipe)
        XmlTools.AppendValue(parent, "SizeUpedByDelta", SizeUpedByDelta.ToString)
        XmlTools.AppendValue(parent, "SizeUpedByDeltaL", SizeUpedByDeltaL.ToString)
        XmlTools.AppendValue(parent, "SizeUpedByMain50", SizeUpedByMain50.ToString)
        XmlTools.AppendValue(parent, "SizeUpedByMain50Length", SizeUpedByMain50Length.ToString)
        XmlTools.AppendValue(parent, "DoubleAddReducer", DoubleAddReducer.ToString)

        ' Skipped when there is no master. LoadXml's check for a key above zero handles the
        ' missing element.
        If _master IsNot Nothing Then
            XmlTools.AppendValue(parent, "MasterKey", _master.Key.ToString)
        End If

        If _shape IsNot Nothing Then
            ' The shape is saved as a child Shape element, which LoadXml passes to the page's
            ' Shapes.Add.
            Dim sdoNode As XmlElement = XmlTools.AppendElement(parent, "Shape")
            _shape.AppendXml(sdoNode)
        End If
    End Sub
#End Region

End Class
End Namespace
