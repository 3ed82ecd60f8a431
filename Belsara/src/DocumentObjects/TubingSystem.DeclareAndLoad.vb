' Declares and restores the state of one tubing system. The constructor builds an empty system
' with its own child collections, error list, relation manager, docking tab page and category
' ranks, then seeds environmental defaults. LoadXml fills that state back from a saved element: it
' reads scalar settings first, attaches a drawing page, loads each child collection from its named
' sub-element while dropping tubes without usable geometry, and finally runs a chain of Refresh
' and Update calls to rebuild derived state. The constructor must run before LoadXml, because
' LoadXml writes into objects the constructor creates.
Option Strict On

Imports System
Imports System.ComponentModel
Imports System.Xml
Imports Talvato.SpgGlobalModule
Imports Belsara.Utilitys
Imports Belsara.Utilitys.ErrMsg
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects

Namespace DocumentObjects
    <Serializable()> _
    Partial Friend Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "------------------------------ イベント ------------------------------"
        Public Event ErrorListChanged As ErrorListChangedEventHandler
        Public Event ResultChanged As ResultChangedEventHandler
#End Region

#Region "------------------------------ 変数 ------------------------------"
        Private _root As Root = Nothing
        Private _sdoPage As SdoPage = Nothing
        Private _sdoPageInitialized As Boolean = False
        ''' <summary>
        ''' WithEvents lets Handles clauses elsewhere in the class react to events from this tab
        ''' page.
        ''' </summary>
        Private WithEvents _tabPage As C1.Win.C1Command.C1DockingTabPage = Nothing
        ''' <summary>
        ''' WithEvents lets Handles clauses elsewhere in the class react to events from this error
        ''' list.
        ''' </summary>
        Private WithEvents _errorLists As ErrorListItems = Nothing
        Private _orm As ObjectRelationManager = Nothing
        ''' <summary>
        ''' Set once in the constructor from the owner collection's Count at that moment, so it
        ''' reflects creation position, not key.
        ''' </summary>
        Private _order As Integer = 0
        Private _elevation As Double = 0
        ''' <summary>
        ''' Starts at 1.2 but SetDefaultValues overwrites it; it keeps 1.2 only if reading the
        ''' earlier defaults throws before that assignment is reached.
        ''' </summary>
        Private _measureCoefficient As Double = 1.2
        Private _temperature As Temperature = Nothing
        Private _waterTemp As TemperaturePair = Nothing
        Private _antiFreezeSolution As Double = 0
        Private _waterFlow As Double = 0
        Private _minRoomDimensionWidth As Double = 0
        Private _minRoomDimensionLength As Double = 0
        Private _minRoomDimensionHeight As Double = 0
        Private _minBottomFloorRoomDimensionWidth As Double = 0
        Private _minBottomFloorRoomDimensionLength As Double = 0
        Private _minBottomFloorRoomDimensionHeight As Double = 0
        Private _linkSystemNumber As Integer = 1
        Private _canvasBlockCount As Integer = 0
        ''' <summary>
        ''' Stays Nothing for a new system; LoadXml sets it only when the saved master key exists in
        ''' FixedDatas.OutdoorUnits.
        ''' </summary>
        Private _setOutdoorUnit As FixedOutdoorUnit
        Private _outdoorUnits As OutdoorUnits = Nothing
        Private _indoorUnits As IndoorUnits = Nothing
        Private _iceThermalStorageUnits As IceThermalStorageUnits = Nothing
        Private _tubes As Tubes = Nothing
        Private _branches As Branches = Nothing
        Private _headerJoints As HeaderJoints = Nothing
        Private _solenoidValves As SolenoidValves = Nothing
        Private _compoundSolenoidValves As CompoundSolenoidValves = Nothing
        Private _tripleBranches As TripleBranches = Nothing
        Private _reducers As Reducers = Nothing
        Private _cleanlessPipingKits As CleanlessPipingKits = Nothing
        ''' <summary>
        ''' The four _eq1600 collections and the list below form a separate tube, branch and
        ''' outdoor-unit set alongside the main ones, with their own size error counters further
        ''' down.
        ''' </summary>
        Private _eq1600Tubes1 As Tubes = Nothing
        Private _eq1600Tubes2 As Tubes = Nothing
        Private _eq1600branches1 As Branches = Nothing
        Private _eq1600branches2 As Branches = Nothing
        Private _eq1600Ous1 As List(Of OutdoorUnit)
        ''' <summary>
        ''' Filled alongside _lengthCheckItems; both dictionaries start empty in the constructor and
        ''' share the same key and item types.
        ''' </summary>
        Private _eqLengthCheckItems2 As Dictionary(Of TubingLengthCheckItemKeys, TubingLengthCheckItem) = Nothing
        Private _controlWires As ControlWires = Nothing
        Private _linkSystems As LinkSystems = Nothing
        Private _powerWires As PowerWires = Nothing
        Private _powerSwitches As PowerSwitches = Nothing
        Private _powerSupplyWiringTypeKey As PowerSupplyWiringTypeKeys = PowerSupplyWiringTypeKeys.None
        Private _comments As Comments = Nothing
        Private _mainTube As Tube = Nothing
        Private _tubingError As Boolean = False
        Private _lengthCheckItems As Dictionary(Of TubingLengthCheckItemKeys, TubingLengthCheckItem) = Nothing
        Private _borderRect As SdoRectRegion = Nothing
        Public LastGridShape As SdoShape = Nothing
        Public WorkValue As Double
        Private _systemLinks As List(Of SystemLink) = Nothing
        ''' <summary>
        ''' Maps each indoor unit category to an integer rank from 1 to 5, filled once in the
        ''' constructor; several categories share a rank.
        ''' </summary>
        Private _ranks As Dictionary(Of IndoorUnitCategoryKeys, Integer) = Nothing
        Private _nameComment As Comment = Nothing
        Private _afterEditEventCancel As Boolean = False
        Private _operationMode As OperationModeKeys = OperationModeKeys.None
        Private _tubingSizeErrorCount As Integer = 0
        Private _eq1600TubingSizeErrorCount1 As Integer = 0
        Private _eq1600TubingSizeErrorCount2 As Integer = 0
        Private _layerEnabledList As Dictionary(Of ReservedLayerKeys, Boolean)
        ''' <summary>
        ''' True for a system built by the constructor; LoadXml replaces it with the saved
        ''' UseNewBranchFlag value.
        ''' </summary>
        Private _useNewBranchFlag As Boolean = False
        ''' <summary>
        ''' False after construction and set to True only by LoadXml, so it tells a restored system
        ''' apart from a freshly created one.
        ''' </summary>
        Private _loadSystemFlag As Boolean = False
#End Region

#Region "------------------------------ コンストラクタ ------------------------------"
        Public Sub New(ByVal ownerCollection As TubingSystems, ByVal key As Integer, Optional ByVal systemName As String = "")
            MyBase.New(ownerCollection, key)

            ' Every child collection below is created with the owner's Document and with Me as
            ' parent, so each belongs to exactly this system.
            _root = ownerCollection.Root

            _errorLists = New ErrorListItems(_ownerCollection.Document, Me)

            _orm = New ObjectRelationManager(_ownerCollection.Root, Me)

            ' The name given here is also shown as the tab page caption a few lines down.
            _text = systemName

            _order = ownerCollection.Count
            ' New systems take their canvas block count from the document's properties; LoadXml
            ' later overwrites it with the saved value.
            _canvasBlockCount = _ownerCollection.Document.Properties.DefaultBlockCount

            Me._setOutdoorUnit = Nothing

            _outdoorUnits = New OutdoorUnits(ownerCollection.Document, Me)
            _indoorUnits = New IndoorUnits(ownerCollection.Document, Me)
            _iceThermalStorageUnits = New IceThermalStorageUnits(ownerCollection.Document, Me)

            _tubes = New Tubes(ownerCollection.Document, Me)
            _branches = New Branches(ownerCollection.Document, Me)
            _headerJoints = New HeaderJoints(ownerCollection.Document, Me)
            _solenoidValves = New SolenoidValves(ownerCollection.Document, Me)
            _compoundSolenoidValves = New CompoundSolenoidValves(ownerCollection.Document, Me)
            _tripleBranches = New TripleBranches(ownerCollection.Document, Me)
            _reducers = New Reducers(ownerCollection.Document, Me)
            _cleanlessPipingKits = New CleanlessPipingKits(ownerCollection.Document, Me)

            ' EQ1600テストプログラムからコピーここから
            _eq1600Tubes1 = New Tubes(ownerCollection.Document, Me)
            _eq1600Tubes2 = New Tubes(ownerCollection.Document, Me)
            _eq1600branches1 = New Branches(ownerCollection.Document, Me)
            _eq1600branches2 = New Branches(ownerCollection.Document, Me)
            ' Unlike the other members, this is a plain list with no document or parent reference.
            _eq1600Ous1 = New List(Of OutdoorUnit)
            ' EQ1600テストプログラムからコピーここまで

            _controlWires = New ControlWires(ownerCollection.Document, Me)

            _linkSystems = New LinkSystems(ownerCollection.Document, Me)

            _powerWires = New PowerWires(ownerCollection.Document, Me)
            _powerSwitches = New PowerSwitches(ownerCollection.Document, Me)

            _comments = New Comments(ownerCollection.Document, Me)

            _systemLinks = New List(Of SystemLink)

            _tabPage = New C1.Win.C1Command.C1DockingTabPage
            _tabPage.Text = _text
            ' Tag = Me lets code holding only the tab page reach back to the system that owns it.
            _tabPage.Tag = Me
            _tabPage.Size = New Size(255, 255)

            '_eqLengthCheckItemsの初期化
            Me._lengthCheckItems = New Dictionary(Of TubingLengthCheckItemKeys, TubingLengthCheckItem)
            Me._eqLengthCheckItems2 = New Dictionary(Of TubingLengthCheckItemKeys, TubingLengthCheckItem)

            _ranks = New Dictionary(Of IndoorUnitCategoryKeys, Integer)
            ' Ranks group categories: the ceiling cassette types get 1, built-in, concealed and
            ' suspended types 2, floor type 3, floor duct types 4, and the remaining three
            ' categories 5.
            _ranks.Add(IndoorUnitCategoryKeys.天井カセット形４方向, 1)
            _ranks.Add(IndoorUnitCategoryKeys.天井カセット形２方向, 1)
            _ranks.Add(IndoorUnitCategoryKeys.天井カセット形１方向, 1)
            _ranks.Add(IndoorUnitCategoryKeys.高天井用１方向カセット形, 1)

            _ranks.Add(IndoorUnitCategoryKeys.天井ビルトインカセット形, 2)
            _ranks.Add(IndoorUnitCategoryKeys.ビルトインオールダクト形, 2)
            _ranks.Add(IndoorUnitCategoryKeys.天井埋込形, 2)
            _ranks.Add(IndoorUnitCategoryKeys.天井吊形, 2)
            _ranks.Add(IndoorUnitCategoryKeys.天井吊形厨房用, 2)

            _ranks.Add(IndoorUnitCategoryKeys.壁掛形_マルチ, 5)

            _ranks.Add(IndoorUnitCategoryKeys.床置形, 3)
            _ranks.Add(IndoorUnitCategoryKeys.床置形ダクト形_マルチ, 4)
            _ranks.Add(IndoorUnitCategoryKeys.床置形ダクト形_エスパシオ, 4)

            _ranks.Add(IndoorUnitCategoryKeys.換気moぐっぴー, 5)
            _ranks.Add(IndoorUnitCategoryKeys.床置形プレナム形_マルチ, 5)

            ' Reading the fixed defaults may throw; the Catch guarantees _temperature and
            ' _waterTemp are never Nothing afterwards, because LoadXml writes into both without
            ' checking.
            Try
                Call Me.SetDefaultValues()
            Catch ex As Exception
                If _temperature Is Nothing Then
                    _temperature = New Temperature
                End If
                If _waterTemp Is Nothing Then
                    _waterTemp = New TemperaturePair(0, 0)
                End If
            End Try

            ' Set after defaults so a new system always uses the new branch logic and is marked as
            ' not loaded.
            _useNewBranchFlag = True
            _loadSystemFlag = False
        End Sub

        ''' <summary>
        ''' Overwrites outdoor air temperatures (DB, WB, RH for summer and winter), inlet water
        ''' temperatures, antifreeze concentration, maximum height difference and the
        ''' equivalent-length coefficient with values from FixedDatas.DefaultValues, each converted
        ''' to Double.
        ''' </summary>
        Private Sub SetDefaultValues()
            _temperature = New Temperature
            With _temperature
                .DB.Summer = ConvertValue.ToDouble(FixedDatas.DefaultValues(DefaultValueKeys.外気夏季_DB))
                .DB.Winter = ConvertValue.ToDouble(FixedDatas.DefaultValues(DefaultValueKeys.外気冬季_DB))

                .WB.Summer = ConvertValue.ToDouble(FixedDatas.DefaultValues(DefaultValueKeys.外気夏季_WB))
                .WB.Winter = ConvertValue.ToDouble(FixedDatas.DefaultValues(DefaultValueKeys.外気冬季_WB))

                .RH.Summer = ConvertValue.ToDouble(FixedDatas.DefaultValues(DefaultValueKeys.外気夏季_RH))
                .RH.Winter = ConvertValue.ToDouble(FixedDatas.DefaultValues(DefaultValueKeys.外気冬季_RH))
            End With

            _waterTemp = New TemperaturePair( _
                ConvertValue.ToDouble(FixedDatas.DefaultValues(DefaultValueKeys.入口水温_夏季)), _
                ConvertValue.ToDouble(FixedDatas.DefaultValues(DefaultValueKeys.入口水温_冬季)))

            _antiFreezeSolution = ConvertValue.ToDouble(FixedDatas.DefaultValues(DefaultValueKeys.不凍液濃度))

            _elevation = ConvertValue.ToDouble(FixedDatas.DefaultValues(DefaultValueKeys.最大高低差))

            _measureCoefficient = ConvertValue.ToDouble(FixedDatas.DefaultValues(DefaultValueKeys.相当長計算のための係数))

        End Sub

#End Region

#Region "------------------------------ プロパティ ------------------------------"

        ''' <summary>
        ''' Scans the document's intelligent, multi and system controller lists and counts those
        ''' whose TubingSystem is this very instance; for example two intelligent controllers and
        ''' one system controller pointing here give 3.
        ''' </summary>
        Public ReadOnly Property ControlDeviceCount() As Integer
            Get
                Dim count As Integer = 0
                For Each intelligentItem As IntelligentController In _ownerCollection.Document.IntelligentControllers
                    If intelligentItem.TubingSystem Is Me Then
                        count += 1
                    End If
                Next
                For Each multiItem As MultiController In _ownerCollection.Document.MultiControllers
                    If multiItem.TubingSystem Is Me Then
                        count += 1
                    End If
                Next
                For Each systemItem As SystemController In _ownerCollection.Document.SystemControllers
                    If systemItem.TubingSystem Is Me Then
                        count += 1
                    End If
                Next
                Return count
            End Get
        End Property

        Public ReadOnly Property OperationMode() As OperationModeKeys
            Get
                ' Recomputed on every read and cached in _operationMode: no outdoor units gives
                ' None, otherwise the division's Renewal flag picks Renewal or Normal.
                If Me.OutdoorUnits.Count > 0 Then
                    _operationMode = If(OutdoorUnitDivision.Renewal, OperationModeKeys.Renewal, OperationModeKeys.Normal)
                Else
                    _operationMode = OperationModeKeys.None
                End If
                Return _operationMode
            End Get
        End Property

        Public Property TubingSizeErrorCount() As Integer
            Get
                Return _tubingSizeErrorCount
            End Get
            Set(ByVal value As Integer)
                _tubingSizeErrorCount = value
            End Set
        End Property

        Public Property Eq1600TubingSizeErrorCount1() As Integer
            Get
                Return _eq1600TubingSizeErrorCount1
            End Get
            Set(ByVal value As Integer)
                _eq1600TubingSizeErrorCount1 = value
            End Set
        End Property

        Public Property Eq1600TubingSizeErrorCount2() As Integer
            Get
                Return _eq1600TubingSizeErrorCount2
            End Get
            Set(ByVal value As Integer)
                _eq1600TubingSizeErrorCount2 = value
            End Set
        End Property

        Public ReadOnly Property IsReadOnly() As Boolean
            Get
                ' True only when a division exists, its PasswordManegement flag is set and the
                ' document is not in ManagerMode; every other case returns False.
                If OutdoorUnitDivision IsNot Nothing AndAlso OutdoorUnitDivision.PasswordManegement Then
                    Return Not _ownerCollection.Document.Properties.ManagerMode
                End If
                Return False
            End Get
        End Property

#End Region

#Region "------------------------------ メソッド ------------------------------"

        Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
            ' The base class reads its own part of the element first; the fields below then
            ' replace the constructor's defaults with the saved values.
            MyBase.LoadXml(parent)

            Me._elevation = ConvertValue.ToDouble(XmlTools.GetValue(parent, "Elevation"))
            Me._measureCoefficient = ConvertValue.ToDouble(XmlTools.GetValue(parent, "MeasureCoefficient"))
            ' Relies on the constructor having created _temperature; the same holds for _waterTemp
            ' in the next two lines.
            _temperature.LoadXml(parent)
            Me._waterTemp.Summer = ConvertValue.ToDouble(XmlTools.GetValue(parent, "WaterTemperatureSummer"))
            Me._waterTemp.Winter = ConvertValue.ToDouble(XmlTools.GetValue(parent, "WaterTemperatureWinter"))
            Me._antiFreezeSolution = ConvertValue.ToDouble(XmlTools.GetValue(parent, "AntiFreezeSolution"))
            Me._waterFlow = ConvertValue.ToDouble(XmlTools.GetValue(parent, "WaterFlow"))

            Me._minRoomDimensionWidth = ConvertValue.ToDouble(XmlTools.GetValue(parent, "MinRoomDimensionWidth"))
            Me._minRoomDimensionLength = ConvertValue.ToDouble(XmlTools.GetValue(parent, "MinRoomDimensionLength"))
            Me._minRoomDimensionHeight = ConvertValue.ToDouble(XmlTools.GetValue(parent, "MinRoomDimensionHeight"))

            Me._minBottomFloorRoomDimensionWidth = ConvertValue.ToDouble(XmlTools.GetValue(parent, "MinBottomFloorRoomDimensionWidth"))
            Me._minBottomFloorRoomDimensionLength = ConvertValue.ToDouble(XmlTools.GetValue(parent, "MinBottomFloorRoomDimensionLength"))
            Me._minBottomFloorRoomDimensionHeight = ConvertValue.ToDouble(XmlTools.GetValue(parent, "MinBottomFloorRoomDimensionHeight"))


            Me._canvasBlockCount = ConvertValue.ToInt(XmlTools.GetValue(parent, "CanvasBlockCount"))
            Me._linkSystemNumber = ConvertValue.ToInt(XmlTools.GetValue(parent, "LinkSystemNumber"))

            Dim _e As System.Xml.XmlElement

            Dim setOutdoorUnitMasterKey As Integer = ConvertValue.ToInt(XmlTools.GetValue(parent, "SetOutdoorUnitMasterKey"))
            ' An unknown or missing master key leaves _setOutdoorUnit unchanged, which is Nothing
            ' for a newly constructed system.
            If FixedDatas.OutdoorUnits.Contains(setOutdoorUnitMasterKey) Then
                Me._setOutdoorUnit = FixedDatas.OutdoorUnits(setOutdoorUnitMasterKey)
            End If
            Me._useNewBranchFlag = ConvertValue.ToBool(XmlTools.GetValue(parent, "UseNewBranchFlag"))
            Me._loadSystemFlag = True
            ' Read before the collections load, because the control-wire styling further down
            ' depends on this wiring type.
            Me._powerSupplyWiringTypeKey = CType(ConvertValue.ToInt(XmlTools.GetValue(parent, "PowerSupplyWiringTypeKey")), PowerSupplyWiringTypeKeys)

            ' The drawing page is attached before any child collection is loaded, and
            ' Shapes.RefreshAll runs only after all of them, so the page is refreshed once with
            ' the full system in place.
            Me._sdoPage = _ownerCollection.Document.SdoWrapper.AddSdoPage(Me, _tabPage, False)

            _e = Nothing
            ' Each child collection loads only if its named sub-element exists; a missing element
            ' leaves that collection as the constructor made it.
            _e = parent.Item("OutdoorUnits")
            If Not _e Is Nothing Then
                Me._outdoorUnits.LoadXml(_e)
            End If

            _e = parent.Item("IndoorUnits")
            If Not _e Is Nothing Then
                Me._indoorUnits.LoadXml(_e)
                ' Saved data may have no unit order; if no indoor unit has Order above 0, all of
                ' them are numbered from their index, so three units with order 0 become 1, 2 and
                ' 3. If any unit already has an order, none are changed, and an empty collection
                ' is left as is.
                Dim FirstFlag As Boolean = True
                For Each Item As IndoorUnit In _indoorUnits
                    If Item.Order > 0 Then
                        FirstFlag = False
                        Exit For
                    End If
                Next
                If FirstFlag = True Then
                    ' 順番が入っていない場合に設定数のオーダーを設定する。2012/07/06追加
                    For Each Item As IndoorUnit In _indoorUnits
                        Item.Order = Item.IndexOf + 1
                    Next
                End If
            End If

            _e = parent.Item("IceThermalStorageUnits")
            If Not _e Is Nothing Then
                Me._iceThermalStorageUnits.LoadXml(_e)
            End If


            _e = parent.Item("Tubes")
            If Not _e Is Nothing Then
                Me._tubes.LoadXml(_e)
                ' Removes tubes whose shape is Nothing or has no vertexes. The index advances only
                ' when a tube is kept, because RemoveAt shifts later items down. Example: [A
                ' without shape, B, C with 0 vertexes] removes A at i=0, keeps B and moves to i=1,
                ' then removes C, leaving [B].
                Dim i As Integer = 0
                While i <= _tubes.Count - 1
                    Dim tubeItem As Tube = _tubes.ItemAt(i)
                    Dim isDeleteTarget As Boolean = False
                    If tubeItem.Shape Is Nothing Then
                        isDeleteTarget = True
                    ElseIf CType(tubeItem.Shape, SdoShape).Vertexes.Count = 0 Then
                        isDeleteTarget = True
                    End If
                    If isDeleteTarget = True Then
                        _tubes.RemoveAt(i)
                    Else
                        i = i + 1
                    End If
                End While
            End If
            _e = parent.Item("Branches")
            If Not _e Is Nothing Then
                Me._branches.LoadXml(_e)
            End If
            _e = parent.Item("HeaderJoints")
            If Not _e Is Nothing Then
                Me._headerJoints.LoadXml(_e)
            End If
            _e = parent.Item("SolenoidValves")
            If Not _e Is Nothing Then
                Me._solenoidValves.LoadXml(_e)
            End If
            _e = parent.Item("CompoundSolenoidValves")
            If Not _e Is Nothing Then
                Me._compoundSolenoidValves.LoadXml(_e)
            End If
            _e = parent.Item("TripleBranches")
            If Not _e Is Nothing Then
                Me._tripleBranches.LoadXml(_e)
            End If
            _e = parent.Item("Reducers")
            If Not _e Is Nothing Then
                Me._reducers.LoadXml(_e)
            End If
            _e = parent.Item("ControlWires")
            If Not _e Is Nothing Then
                Me._controlWires.LoadXml(_e)

                ' For the PAC_E形エスパシオ group with 電源配線3線式 wiring, every control wire that has a
                ' shape is redrawn as dash-dot and refreshed; wires without shapes are skipped.
                If OutdoorUnitDivision IsNot Nothing Then
                    If OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_E形エスパシオ And _
                            _powerSupplyWiringTypeKey = PowerSupplyWiringTypeKeys.電源配線3線式 Then

                        For Each controlWire As ControlWire In _controlWires
                            If controlWire.Shape IsNot Nothing Then
                                DirectCast(controlWire.Shape, SdoShape).LineStyle = System.Drawing.Drawing2D.DashStyle.DashDot
                                DirectCast(controlWire.Shape, SdoShape).Refresh()
                            End If
                        Next
                    End If
                End If
            End If
            _e = parent.Item("LinkSystems")
            If Not _e Is Nothing Then
                Me._linkSystems.LoadXml(_e)
            End If
            _e = parent.Item("PowerWires")
            If Not _e Is Nothing Then
                Me._powerWires.LoadXml(_e)
            End If
            _e = parent.Item("PowerSwitches")
            If Not _e Is Nothing Then
                Me._powerSwitches.LoadXml(_e)
            End If
            ' Comments are stored under the FreeTexts element name, not under a Comments element.
            _e = parent.Item("FreeTexts")
            If Not _e Is Nothing Then
                Me._comments.LoadXml(_e)
            End If

            Me._sdoPage.Shapes.RefreshAll()

            ' With every collection loaded, derived state is rebuilt in this fixed sequence:
            ' branches, model numbers, connections, control and power wiring, then the system
            ' border.
            RefreshBranch()
            RefreshModelNumbers()
            RefreshConnections()
            RefreshControlWiringDecoration()
            RefreshPowerSupplyWiringConnection()
            RefreshPowerSupplyWiringDecoration()
            UpdateSystemBorder()
            ' システムの名前をシートの名前に設定するようにした。2012/8/15
            RefreshPageTitle()
            ' Reassigns SystemName from _text so that the name held after loading goes through the
            ' property setter as well as the page title.
            SystemName = _text
        End Sub

#End Region
    End Class
End Namespace
