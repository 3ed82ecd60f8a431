' Models an indoor unit placed in a tubing system, the calculation record built from it, and the
' keyed collection that holds the units of one system. Each unit carries editable attributes, an
' optional catalogue master from FixedDatas that supplies rated capacities and the drawing image,
' and a drawing shape on the system's page whose Tag points back to the unit. LoadXml rebuilds a
' unit from XML and needs the owner collection and its TubingSystem already set. AppendXml writes
' the unit back using the same element names. The collection hands out control wiring group keys
' and renumbers display order. IndoorUnitCalcResult copies a unit's capacities, elevation and
' temperatures for calculation.
Imports Belsara.Utilitys
Imports System.Drawing
Imports Belsara.FixedDataObjects
Imports System.Drawing.Drawing2D
Imports Belsara.DrawingObjects
Imports Belsara.DocumentObjects
Imports System.Math
Imports System.Windows.Forms
Imports Talvato

Namespace DocumentObjects

    '
    ' 機器類クラス定義ファイル
    ' indoor_units
    ' 2012.03.29 Add IndoorUnit.GetConnectInfo(Function)

    ''' <summary>
    ''' 室内機オブジェクト
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    <Serializable()> _
    Friend Class IndoorUnit
        Inherits SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)

        ''' <summary>
        ''' Catalogue entry chosen for this unit. When it is Nothing, GetCapacity returns 0 and
        ''' LoadXml shows the exclamation image. _masterDivision is kept alongside it and is set
        ''' from the master's Division on load.
        ''' </summary>
        Private _master As FixedIndoorUnit = Nothing
        Private _masterDivision As FixedIndoorUnitDivision = Nothing

        ''' <summary>
        ''' 1-based display position within the owner collection. SortByOrder renumbers it to a
        ''' gap-free sequence 1..n.
        ''' </summary>
        Private _order As Integer
        Private _roomName As String = ""
        Private _drawingNumber As String = "" ' 2013.02.06 Add
        Private _temperature As Temperature = Nothing
        Private _elevation As Double = 0.0#
        Private _timer As Boolean = False
        Private _relayBoard As Boolean = False
        Private _remoteControllerKey As RemoteControllerKeys = RemoteControllerKeys.None
        Private _remoteControllerCount As Integer = 0
        Private _extension As Boolean = False ' 2007.08.28 ADD...
        ''' <summary>
        ''' GetFreeControlWiringGroupKey never returns a value of 0 or less, and
        ''' GetMaxControlWiringGroupKey ignores such values, so the default 0 sits outside every
        ''' handed-out group.
        ''' </summary>
        Private _controlWiringGroupKey As Integer = 0

        Public Enum RemoteControllerErrorState
            None
            リモコン台数エラー
            グループ配線エラー
        End Enum
        ''' <summary>
        ''' Validation flags set through their properties. AppendXml does not save them and Import
        ''' does not copy them, so they start as None and False after a load or a copy.
        ''' </summary>
        Private _remoteControllerError As RemoteControllerErrorState = RemoteControllerErrorState.None
        Private _groupControlWiringError As Boolean = False

        Private _econaviKey As EcoNaviSensorKeys = EcoNaviSensorKeys.空白

        ''' <summary>
        ''' Excluded from binary serialization. LoadXml and Import rebuild it on the tubing system's
        ''' page.
        ''' </summary>
        <NonSerialized()> _
        Private _shape As SdoImageShape = Nothing

        ''' <summary>
        ''' Ownerless constructor. Order stays 0 because SetDefaultValues only numbers units that
        ''' have a collection.
        ''' </summary>
        Public Sub New()
            MyBase.New(Nothing, 0)
            Me.SetDefaultValues()
        End Sub

        Public Sub New(ByVal ownerCollection As IndoorUnits, ByVal key As Integer)
            MyBase.New(ownerCollection, key)
            Me.SetDefaultValues()
        End Sub

        ''' <summary>
        ''' Order becomes IndexOf + 1, so the unit at index 0 gets 1. A fresh Temperature is
        ''' created, so each unit owns its own object. It is filled from the indoor summer and
        ''' winter DB, WB and RH defaults in FixedDatas.
        ''' </summary>
        Private Sub SetDefaultValues()
            If Me._ownerCollection IsNot Nothing Then
                Me._order = Me.IndexOf + 1
            End If
            Me._temperature = New Temperature
            With Me._temperature
                .DB.Summer = ConvertValue.ToDouble(FixedDatas.DefaultValues(DefaultValueKeys.室内夏季_DB))
                .DB.Winter = ConvertValue.ToDouble(FixedDatas.DefaultValues(DefaultValueKeys.室内冬季_DB))
                .WB.Summer = ConvertValue.ToDouble(FixedDatas.DefaultValues(DefaultValueKeys.室内夏季_WB))
                .WB.Winter = ConvertValue.ToDouble(FixedDatas.DefaultValues(DefaultValueKeys.室内冬季_WB))
                .RH.Summer = ConvertValue.ToDouble(FixedDatas.DefaultValues(DefaultValueKeys.室内夏季_RH)) ' 2013.02.06 Change
                .RH.Winter = ConvertValue.ToDouble(FixedDatas.DefaultValues(DefaultValueKeys.室内冬季_RH)) ' 2013.02.06 Change
            End With
        End Sub

        ''' <summary>
        ''' Copies every saved attribute from item but leaves the validation error flags untouched.
        ''' With shapeImport, a new image shape is added to the owner's page only when this unit has
        ''' none yet. Its geometry is then taken from item.Shape, so item.Shape must exist in that
        ''' case.
        ''' </summary>
        Public Sub Import(ByVal item As IndoorUnit, Optional ByVal shapeImport As Boolean = False)
            MyBase.Import(item)
            Me._order = item.Order
            Me._drawingNumber = item.DrawingNumber
            Me._roomName = item.RoomName
            ' A new Temperature is built from the source values, so later edits to one unit's
            ' temperatures do not change the other's.
            Me._temperature = New Temperature(item.Temperature.DB.Summer, item.Temperature.DB.Winter, item.Temperature.WB.Summer, item.Temperature.WB.Winter, item.Temperature.RH.Summer, item.Temperature.RH.Winter)
            Me._elevation = item.Elevation
            Me._timer = item.Timer
            Me._relayBoard = item.RelayBoard
            Me._remoteControllerKey = item.RemoteControllerKey
            Me._remoteControllerCount = item.RemoteControllerCount
            Me._controlWiringGroupKey = item.ControlWiringGroupKey
            Me._extension = item.Extension ' 2007.08.29 ADD...
            Me._econaviKey = item.EcoNaviKey ' 2012.04.16 Ver7 Add

            If shapeImport = True Then
                If Me._ownerCollection IsNot Nothing Then
                    If Me._shape Is Nothing Then
                        Me._shape = Me._ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
                    End If
                    Me._shape.Import(item.Shape, False)
                    Me._shape.Refresh()
                    ' Tag links the drawing shape back to this unit.
                    Me._shape.Tag = Me
                End If
            End If

            ' Master and division are assigned by reference, so both units point at the same
            ' catalogue entries.
            Me._master = item.Master
            Me._masterDivision = item.MasterDivision
        End Sub

        Public Property Master() As FixedIndoorUnit
            Get
                Return Me._master
            End Get
            Set(ByVal value As FixedIndoorUnit)
                Me._master = value
            End Set
        End Property
        Public Property MasterDivision() As FixedIndoorUnitDivision
            Get
                Return Me._masterDivision
            End Get
            Set(ByVal value As FixedIndoorUnitDivision)
                Me._masterDivision = value
            End Set
        End Property

        Public Property Shape() As SdoImageShape
            Get
                Return Me._shape
            End Get
            Set(ByVal value As SdoImageShape)
                Me._shape = value
            End Set
        End Property

        Public Property Order() As Integer
            Get
                Return Me._order
            End Get
            Set(ByVal value As Integer)
                Me._order = value
            End Set
        End Property
        Public Property RoomName() As String
            Get
                Return Me._roomName
            End Get
            Set(ByVal value As String)
                Me._roomName = value
            End Set
        End Property
        Public Property Extension() As Boolean
            Get
                Return Me._extension
            End Get
            Set(ByVal value As Boolean)
                Me._extension = value
            End Set
        End Property
        Public Property DrawingNumber() As String
            Get
                Return Me._drawingNumber
            End Get
            Set(ByVal value As String)
                Me._drawingNumber = value
            End Set
        End Property
        Public Property Temperature() As Temperature
            Get
                Return Me._temperature
            End Get
            Set(ByVal value As Temperature)
                Me._temperature = value
            End Set
        End Property
        Public Property Elevation() As Double
            Get
                Return Me._elevation
            End Get
            Set(ByVal value As Double)
                Me._elevation = value
            End Set
        End Property
        Public Property Timer() As Boolean
            Get
                Return Me._timer
            End Get
            Set(ByVal value As Boolean)
                Me._timer = value
            End Set
        End Property
        ''' <summary>
        ''' リレーBOX
        ''' 
        ''' 2011.03.22 Add
        ''' </summary>
        Public Property RelayBoard() As Boolean
            Get
                Return Me._relayBoard
            End Get
            Set(ByVal Value As Boolean)
                Me._relayBoard = Value
            End Set
        End Property
        Public Property RemoteControllerKey() As RemoteControllerKeys
            Get
                Return Me._remoteControllerKey
            End Get
            Set(ByVal value As RemoteControllerKeys)
                Me._remoteControllerKey = value
            End Set
        End Property
        Public Property RemoteControllerCount() As Integer
            Get
                Return Me._remoteControllerCount
            End Get
            Set(ByVal value As Integer)
                Me._remoteControllerCount = value
            End Set
        End Property

        ''' <summary>
        ''' EcoNaviキー
        ''' </summary>
        Public Property EcoNaviKey() As EcoNaviSensorKeys
            Get
                Return Me._econaviKey
            End Get
            Set(ByVal Value As EcoNaviSensorKeys)
                Me._econaviKey = Value
            End Set
        End Property

        Public Property ControlWiringGroupKey() As Integer
            Get
                Return Me._controlWiringGroupKey
            End Get
            Set(ByVal value As Integer)
                Me._controlWiringGroupKey = value
            End Set
        End Property

        Public Property RemoteControllerError() As RemoteControllerErrorState
            Get
                Return Me._remoteControllerError
            End Get
            Set(ByVal Value As RemoteControllerErrorState)
                Me._remoteControllerError = Value
            End Set
        End Property
        Public Property GroupControlWiringError() As Boolean
            Get
                Return Me._groupControlWiringError
            End Get
            Set(ByVal Value As Boolean)
                Me._groupControlWiringError = Value
            End Set
        End Property

        ''' <summary>
        ''' 室内機オブジェクトの座標を(0,0)スタートの200単位(200,200,400,600)の座標に変換し返します
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property BlockIndex() As System.Drawing.Point
            Get
                ' Pin coordinates are rounded to Integer and then integer-divided by 200. For
                ' example, Pin (450.7, 130) gives 451 \ 200 = 2 and 130 \ 200 = 0, i.e. block (2,
                ' 0). A unit without a shape reports (0, 0). Negative values truncate toward zero,
                ' so -50 also lands in block 0.
                Dim x As Integer = 0
                Dim y As Integer = 0
                If Me._shape IsNot Nothing Then
                    x = CType(Me._shape.Pin.X, Integer) \ 200
                    y = CType(Me._shape.Pin.Y, Integer) \ 200
                End If
                Return New System.Drawing.Point(x, y)
            End Get
        End Property

        ''' <summary>
        ''' Rated capacity from the master. The 冷房 key selects the Cool values and any other key
        ''' selects the Hot values. The document's cycle picks the 50 Hz column for Hz50 and the 60
        ''' Hz column otherwise. Returns 0 when no master is set. Once a master is present, an owner
        ''' collection with a document is required.
        ''' </summary>
        Public Function GetCapacity(ByVal reiDan As CoolHeatKeys) As Decimal
            Dim result As Decimal = 0D   ' 2013.02.06 Change
            If Me._master IsNot Nothing Then
                If reiDan = CoolHeatKeys.冷房 Then
                    If Me._ownerCollection.Document.Properties.Cycle = CycleKeys.Hz50 Then
                        result = Me._master.Cool50Hz
                    Else
                        result = Me._master.Cool60Hz
                    End If
                Else
                    If Me._ownerCollection.Document.Properties.Cycle = CycleKeys.Hz50 Then
                        result = Me._master.Hot50Hz
                    Else
                        result = Me._master.Hot60Hz
                    End If
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Reads back the elements that AppendXml writes into the same parent element. The owner
        ''' collection and its TubingSystem must be set, because the shape is created on that
        ''' system's page.
        ''' </summary>
        Public Overrides Sub LoadXml(ByVal parent As Xml.XmlElement)
            MyBase.LoadXml(parent)
            Me._order = CType(XmlTools.GetValue(parent, "Order"), Integer)
            Me._roomName = XmlTools.GetValue(parent, "RoomName")
            Me._drawingNumber = XmlTools.GetValue(parent, "DrawingNumber") ' 2013.02.06 Add
            Me._elevation = CType(XmlTools.GetValue(parent, "Elevation"), Double)
            Me._timer = ConvertValue.ToBool(XmlTools.GetValue(parent, "Timer"))
            Me._relayBoard = ConvertValue.ToBool(XmlTools.GetValue(parent, "RelayBoard"))
            Me._remoteControllerKey = CType(ConvertValue.ToInt(XmlTools.GetValue(parent, "RemoteController")), RemoteControllerKeys)
            Me._remoteControllerCount = ConvertValue.ToInt(XmlTools.GetValue(parent, "RemoteControllerCount"))
            Me._econaviKey = CType(ConvertValue.ToInt(XmlTools.GetValue(parent, "EcoNaviKey")), EcoNaviSensorKeys)
            Me._controlWiringGroupKey = ConvertValue.ToInt(XmlTools.GetValue(parent, "ControlWiringGroupKey"))
            ' _temperature was created by the constructor, so it can read its own values from the
            ' same parent element here.
            Me._temperature.LoadXml(parent)

            ' A missing or non-positive MasterKey, or one not found in the catalogue, leaves
            ' _master and _masterDivision unchanged.
            Dim masterKey As Integer = ConvertValue.ToInt(XmlTools.GetValue(parent, "MasterKey"))
            If masterKey > 0 Then
                If FixedDatas.IndoorUnits.Contains(masterKey) Then
                    Me._master = FixedDatas.IndoorUnits(masterKey)
                    Me._masterDivision = Me._master.Division
                End If
            End If

            Me._shape = Me._ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape"))

            ' Units without a master get the exclamation image as a visible marker.
            ' ResetImageShapeSize runs after the image is set, so the shape size follows the
            ' chosen image.
            If Me._master IsNot Nothing Then
                Me._shape.Image = Me._ownerCollection.Root.ImageManager.GetImage(Me._master.ImageKey)
            Else
                Me._shape.Image = Me._ownerCollection.Root.ImageManager.GetImage("exclamation")
            End If
            Me._shape.Tag = Me
            Me.ResetImageShapeSize(Me._shape)
        End Sub

        ''' <summary>
        ''' Counterpart of LoadXml, and its element names must stay in step with it. The remote
        ''' controller key is written under RemoteController as its integer value. MasterKey and
        ''' Shape are written only when present.
        ''' </summary>
        Public Overrides Sub AppendXml(ByVal parent As Xml.XmlElement)
            Dim child As Xml.XmlElement
            MyBase.AppendXml(parent)
            XmlTools.AppendValue(parent, "Order", Me._order.ToString)
            XmlTools.AppendValue(parent, "RoomName", Me._roomName)
            XmlTools.AppendValue(parent, "DrawingNumber", Me._drawingNumber) ' 2013.02.06 Add
            XmlTools.AppendValue(parent, "Elevation", Me._elevation.ToString)
            XmlTools.AppendValue(parent, "Timer", Me._timer.ToString)
            XmlTools.AppendValue(parent, "RelayBoard", Me._relayBoard.ToString)
            XmlTools.AppendValue(parent, "RemoteController", CInt(Me._remoteControllerKey).ToString)
            XmlTools.AppendValue(parent, "RemoteControllerCount", Me._remoteControllerCount.ToString)
            XmlTools.AppendValue(parent, "EcoNaviKey", CInt(Me._econaviKey).ToString)
            XmlTools.AppendValue(parent, "ControlWiringGroupKey", Me._controlWiringGroupKey.ToString)
            Me._temperature.AppendXml(parent)
            If Me._master IsNot Nothing Then
                XmlTools.AppendValue(parent, "MasterKey", Me._master.Key.ToString)
            End If
            If Me._shape IsNot Nothing Then
                child = XmlTools.AppendElement(parent, "Shape")
                Me._shape.AppendXml(child)
            End If
        End Sub

        ''' <summary>
        ''' Collects the tubes linking this unit toward the typical outdoor unit and totals their
        ''' length. A unit with no incoming items returns an empty list and length 0 at once.
        ''' Without an owner, a tubing system or an outdoor unit, the list also stays empty, with
        ''' length 0 and Over30m False.
        ''' </summary>
        Public Function GetConnectInfo() As ConnectTubes
            Dim result As New ConnectTubes
            result.TubeList = New List(Of Tube)
            Dim connectOkTube As Boolean = False
            '接続される室内機が無い場合
            If Me._inItems.Count = 0 Then
                result.ConnectLength = 0
                result.Over30m = False
                Return result
            End If
            If Not Me._ownerCollection Is Nothing AndAlso Not Me._ownerCollection.TubingSystem Is Nothing Then
                With Me._ownerCollection.TubingSystem
                    ' With a 3-way outdoor unit division, the walk stops at an HRBox or 電磁弁
                    ' instead of at a 分岐菅 or ヘッダー.
                    If .OutdoorUnitDivision IsNot Nothing Then
                        If .OutdoorUnitDivision.Is3way = True Then
                            connectOkTube = True
                        End If
                    End If

                    ' 配管系統に室外機がある場合（該当室内機の冷媒管が接続している分岐管を求める）
                    If .OutdoorUnits.Count > 0 Then
                        Dim connectOkObjectType As ObjectTypeKeys = ObjectTypeKeys.分岐菅       ' 初期値分岐管
                        If connectOkTube Then
                            connectOkObjectType = ObjectTypeKeys.電磁弁
                        End If
                        Dim k As Integer
                        ' Each tube is added before the stop checks, so the tube whose first
                        ' incoming item ends the walk is the last one kept. For example, tubes of
                        ' 12, 10 and 9 up to the stopping point give ConnectLength 31 and Over30m
                        ' True.
                        For Each topTube As Tube In .GetTopConnectedTubes(Me, .OutdoorUnits.Typical)
                            result.TubeList.Add(topTube)
                            If connectOkTube Then
                                If topTube.InItems.Count > 0 AndAlso GetObjectType(topTube.InItems(0)) = ObjectTypeKeys.HRBox Then
                                    Exit For
                                End If
                                If topTube.InItems.Count > 0 AndAlso GetObjectType(topTube.InItems(0)) = ObjectTypeKeys.電磁弁 Then
                                    Exit For
                                End If
                            ElseIf (topTube.InItems.Count > 0) Then
                                Select Case GetObjectType(topTube.InItems(0))
                                    Case ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー
                                        Exit For
                                End Select
                            End If
                            '電磁弁も分岐管と同時に判定する
                            If topTube.InItems.Count > 0 AndAlso GetObjectType(topTube.InItems(0)) = connectOkObjectType Then
                                Exit For
                            End If

                            ' Reaching a main tube trims the list back to its first tube, removing
                            ' entries from the end down to index 1. The walk then continues, and
                            ' later tubes are appended after that first one.
                            If topTube.IsMainTube = True Then
                                For k = result.TubeList.Count - 1 To 1 Step -1
                                    result.TubeList.RemoveAt(k)
                                Next
                            End If

                        Next
                        For Each connectTube As Tube In result.TubeList
                            result.ConnectLength += connectTube.Length
                        Next
                        ' The comparison is strictly greater than 30, so a total of exactly 30 is
                        ' not flagged.
                        result.Over30m = result.ConnectLength > 30
                    End If
                End With

            End If
            Return result
        End Function

        ''' <summary>
        ''' Result of GetConnectInfo. TubeList is always created there, so callers get an empty list
        ''' rather than Nothing.
        ''' </summary>
        Public Structure ConnectTubes
            Public TubeList As List(Of Tube)
            Public ConnectLength As Double
            Public Over30m As Boolean
        End Structure

    End Class

    ''' <summary>
    ''' 室内機計算結果オブジェクト
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Friend Class IndoorUnitCalcResult
        Inherits CalcResult

        ''' <summary>
        ''' Source unit. Its capacities and elevation are copied once, in the constructor.
        ''' </summary>
        Protected _iu As IndoorUnit = Nothing

        ''' <summary>電気ヒーター</summary>
        Protected _electricHeater As Decimal = 0D
        ''' <summary>
        ''' Two-slot arrays. Qi and RevisionCapacity index them directly with a CoolHeatKeys value,
        ''' so those keys must map to 0 and 1. The public arrays below also have two slots.
        ''' </summary>
        Protected _qi As Decimal() = New Decimal() {0D, 0D}
        Protected _revisionCapacity As Decimal() = New Decimal() {0D, 0D}
        Public CalcNouryoku As Decimal() = New Decimal() {0D, 0D}
        Public TempNouryoku As Decimal() = New Decimal() {0D, 0D}
        Public TempNouryoku2 As Decimal() = New Decimal() {0D, 0D}
        Public TempNouryoku3 As Decimal() = New Decimal() {0D, 0D}
        Public Haibunritu As Decimal() = New Decimal() {0D, 0D}

        ''' <summary>
        ''' Slot 0 of the rated capacity gets the 冷房 value and slot 1 the 暖房 value, both from
        ''' GetCapacity. Elevation is copied only when non-zero, so a zero elevation keeps the base
        ''' class's value.
        ''' </summary>
        Public Sub New(ByVal iu As IndoorUnit)
            MyBase.New()
            Me._iu = iu
            Me._ratedCapacity(0) = Me._iu.GetCapacity(CoolHeatKeys.冷房)
            Me._ratedCapacity(1) = Me._iu.GetCapacity(CoolHeatKeys.暖房)

            If Me._iu.Elevation <> 0.0# Then
                Me._elevation = CType(Me._iu.Elevation, Decimal)
            End If

            Me._temperature.Import(Me._iu.Temperature)
        End Sub

        Public ReadOnly Property IndoorUnit() As IndoorUnit
            Get
                Return Me._iu
            End Get
        End Property

        ''' <summary>電気ヒーター</summary>
        Public Property ElectricHeater() As Decimal
            Get
                Return Me._electricHeater
            End Get
            Set(ByVal Value As Decimal)
                Me._electricHeater = Value
            End Set
        End Property

        ''' <summary>
        ''' This is the default property, so result(key) reads Qi for that CoolHeatKeys value.
        ''' </summary>
        Default Public Property Qi(ByVal reiDan As CoolHeatKeys) As Decimal
            Get
                Return Me._qi(reiDan)
            End Get
            Set(ByVal Value As Decimal)
                Me._qi(reiDan) = Value
            End Set
        End Property
        Public Property RevisionCapacity(ByVal reiDan As CoolHeatKeys) As Decimal
            Get
                Return Me._revisionCapacity(reiDan)
            End Get
            Set(ByVal Value As Decimal)
                Me._revisionCapacity(reiDan) = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' 室内機コレクションクラス
    ''' </summary>
    <Serializable()> _
    Friend Class IndoorUnits
        Inherits SpgDocumentCountKeyCollectionBase(Of IndoorUnits, IndoorUnit)

        ''' <summary>
        ''' Excluded from binary serialization, and only the constructor sets it.
        ''' </summary>
        <NonSerialized()> _
        Private _ts As TubingSystem = Nothing

        Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
            MyBase.New(document)
            Me._objectType = ObjectTypeKeys.室内機
            Me._ts = ts
        End Sub

        Public ReadOnly Property TubingSystem() As TubingSystem
            Get
                Return Me._ts
            End Get
        End Property

        ''' <summary>
        ''' New items are created bound to this collection, so SetDefaultValues can number them from
        ''' IndexOf.
        ''' </summary>
        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            Return New IndoorUnit(Me, key)
        End Function

        ''' <summary>
        ''' Returns the smallest group key of 1 or more that no unit uses, rescanning all units
        ''' after each increment. For example, keys {1, 2, 4} give 3, and an empty collection gives
        ''' 1.
        ''' </summary>
        Public Function GetFreeControlWiringGroupKey() As Integer
            Dim groupKey As Integer = 1
            Dim found As Boolean
            Do
                found = False
                For Each item As IndoorUnit In Me
                    If item.ControlWiringGroupKey = groupKey Then
                        found = True
                        Exit For
                    End If
                Next
                If found = True Then
                    groupKey += 1
                End If
            Loop While found = True
            Return groupKey
        End Function

        ''' <summary>
        ''' Counts the units that share groupKey. Passing 0 counts the units left at the default
        ''' key.
        ''' </summary>
        Public Function GetControlWiringGroupKeyUsedCount(ByVal groupKey As Integer) As Integer
            Dim result As Integer = 0
            Dim item As IndoorUnit
            For Each item In Me
                If item.ControlWiringGroupKey = groupKey Then
                    result += 1
                End If
            Next
            Return result
        End Function

        ''' <summary>
        ''' Returns the largest positive group key in use, or 0 when no unit has one.
        ''' </summary>
        Public Function GetMaxControlWiringGroupKey() As Integer
            Dim groupKey As Integer = 0
            Dim item As IndoorUnit
            For Each item In Me
                If item.ControlWiringGroupKey > 0 AndAlso item.ControlWiringGroupKey > groupKey Then
                    groupKey = item.ControlWiringGroupKey
                End If
            Next
            Return groupKey
        End Function

        ''' <summary>
        ''' Renumbers Order to 1..n and reorders the collection to match. When changeIU is given,
        ''' every other unit whose Order is at or above changeIU's is first pushed up by one, so
        ''' changeIU takes its chosen slot. For example, A=1, B=2, C=3 with C set to 2 makes B=3,
        ''' and renumbering then yields A=1, C=2, B=3.
        ''' </summary>
        Public Sub SortByOrder(Optional ByVal changeIU As IndoorUnit = Nothing)
            Dim item As IndoorUnit = Nothing
            ' Records each unit's Order by key before any change, for comparison with the new
            ' numbers below.
            Dim orgList As New SortedList(Of Integer, Integer)
            For Each item In Me
                orgList.Add(item.Key, item.Order)
            Next

            Dim newList As New SortedList(Of Integer, IndoorUnit)
            Dim ct As Integer
            Dim ck As Integer
            Dim dataFound As Boolean
            Dim nowItem As IndoorUnit
            Dim cnt As Integer

            '指定された室内機(changeIU)より重複する順番は１つズラス。
            If changeIU IsNot Nothing Then
                For Each item In Me
                    If item IsNot changeIU Then
                        If item.Order >= changeIU.Order Then
                            item.Order += 1
                        End If
                    End If
                Next
            End If

            ct = 0
            ' Selection pass: each round takes the not-yet-placed unit with the lowest Order and
            ' gives it the next number, so gaps close (orders 2, 5, 9 become 1, 2, 3). On ties,
            ' the strict comparison keeps the unit met first in collection order.
            Do
                ct += 1
                nowItem = Nothing
                For Each item In Me
                    If Not newList.ContainsValue(item) Then
                        If nowItem Is Nothing OrElse item.Order < nowItem.Order Then
                            nowItem = item
                        End If
                    End If
                Next
                If nowItem Is Nothing Then Exit Do
                nowItem.Order = ct
                newList.Add(ct, nowItem)
            Loop
            ' ct was incremented once more in the round that found nothing, so ck equals the unit
            ' count.
            ck = ct - 1

            '順番に変更があるかをチェック
            dataFound = False
            For Each item In Me
                If item.Order <> orgList.Item(item.Key) Then
                    dataFound = True
                    Exit For
                End If
            Next

            nowItem = Nothing
            ' Moves the unit numbered 1 in front of the current first item, then places each
            ' following number directly after the previous one. This leaves the collection in
            ' Order sequence.
            For cnt = 1 To ck
                For Each item In Me
                    If item.Order = cnt Then
                        Exit For
                    End If
                Next
                If nowItem Is Nothing Then
                    MovePositionBefore(item, Me.ItemAt(0))
                Else
                    MovePositionAfter(item, nowItem)
                End If
                nowItem = item
            Next
        End Sub

    End Class

End Namespace
