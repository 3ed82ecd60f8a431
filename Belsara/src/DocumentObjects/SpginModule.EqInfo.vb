' Holds the document objects placed on a tubing system's drawing page, together with the print
' settings. The objects are a calculation result for one outdoor unit and keyed collections of
' outdoor units, power switches, power wires, RAP valves, reducers and schedule timers. Each
' collection's CreateItem builds its item with the collection as owner, and most items reach the
' drawing page through that owner's TubingSystem; schedule timers instead hold their own tubing
' system. Shape-bearing items tag their shape with themselves, write it under a "Shape" child
' element in AppendXml, and rebuild it in LoadXml after the base class has read the common data.
' Cooling and heating values in the result class sit in two-slot arrays indexed by a CoolHeatKeys
' value.
Option Strict Off
Option Explicit On

Imports Talvato.SpgGlobalModule
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects

Namespace DocumentObjects

	' マルチエアコン室外機情報
	Partial Friend Class OutdoorUnitCalcResult
		Inherits CalcResult

		''' <summary>
		''' 室外機
		''' </summary>
		Protected _ou As OutdoorUnit = Nothing

		''' <summary>
		''' 室内機が全て定格性能で運転した場合の能力推量値(kW)
		''' </summary>
		Protected _capaEstimationByUnit() As [Decimal] = {0, 0}

		''' <summary>
		''' 霜・デフロストの場合の能力推量値(kW)
		''' </summary>
		Protected _capaEstimationByFrostDefrost() As [Decimal] = {0, 0}

		''' <summary>
		''' 判定用温度における室内機が全て定格性能で運転した場合の能力(kW)
		''' </summary>
		Protected _tempCapacity() As [Decimal] = {0, 0}

		''' <summary>
		''' 判定用温度 - 2における室内機が全て定格性能で運転した場合の能力(kW)
		''' </summary>
		Protected _tempCapacity2() As [Decimal] = {0, 0}

		''' <summary>
		''' 機種（室内外接続容量比）による能力補正係数(%)
		''' </summary>
		Protected _containingCapacityRatio() As [Decimal] = {0, 0}

		''' <summary>
		''' コンストラクタ
		''' </summary>
		Public Sub New()
		End Sub

		''' <summary>
		''' コンストラクタ
		''' </summary>
		Public Sub New(ByVal ou As OutdoorUnit)
			' The unit is stored first because the next two lines read the rated capacities from
			' it, so a Nothing argument fails there. The parameterless constructor skips all of
			' this and leaves OutdoorUnit as Nothing.
			_ou = ou

			' Slots 0 and 1 are filled explicitly here, while the properties below index their
			' two-slot arrays by the CoolHeatKeys value itself. The two agree only when 冷房 and 暖房
			' convert to 0 and 1, and any other key value raises IndexOutOfRangeException.
			_ratedCapacity(0) = _ou.GetCapacity(CoolHeatKeys.冷房)
			_ratedCapacity(1) = _ou.GetCapacity(CoolHeatKeys.暖房)
		End Sub

		''' <summary>
		''' 室外機を示します。
		''' </summary>
		Public ReadOnly Property OutdoorUnit() As OutdoorUnit
			Get
				' Nothing when the object was built with the parameterless constructor.
				Return _ou
			End Get
		End Property

		''' <summary>
		''' 室内機が全て定格性能で運転した場合の能力推量値(kW)
		''' </summary>
		Default Public Property CapaEstimationByUnit(ByVal reiDan As CoolHeatKeys) As [Decimal]
			Get
				' This is the default property, so result(key) reads and writes this value. Under
				' Option Strict Off the key converts implicitly to the array index.
				Return _capaEstimationByUnit(reiDan)
			End Get
			Set(ByVal value As [Decimal])
				_capaEstimationByUnit(reiDan) = value
			End Set
		End Property

		''' <summary>
		''' 霜・デフロストの場合の能力推量値(kW)
		''' </summary>
		Public Property CapaEstimationByFrostDefrost(ByVal reiDan As CoolHeatKeys) As [Decimal]
			Get
				' All estimate arrays start as {0, 0}, and nothing in this class fills them, so
				' each one reads 0 for both keys until a caller sets it.
				Return _capaEstimationByFrostDefrost(reiDan)
			End Get
			Set(ByVal value As [Decimal])
				_capaEstimationByFrostDefrost(reiDan) = value
			End Set
		End Property

		''' <summary>
		''' [ 2.8.(8)-(nii) ]
		''' 判定用温度における室内機が全て定格性能で運転した場合の能力(kW)
		''' </summary>
		Public Property TempCapacity(ByVal reiDan As CoolHeatKeys) As [Decimal]
			Get
				Return _tempCapacity(reiDan)
			End Get
			Set(ByVal value As [Decimal])
				_tempCapacity(reiDan) = value
			End Set
		End Property

		''' <summary>
		''' 判定用温度 - 2における室内機が全て定格性能で運転した場合の能力(kW)
		''' </summary>
		Public Property TempCapacity2(ByVal reiDan As CoolHeatKeys) As [Decimal]
			Get
				Return _tempCapacity2(reiDan)
			End Get
			Set(ByVal value As [Decimal])
				_tempCapacity2(reiDan) = value
			End Set
		End Property

		''' <summary>
		''' 機種（室内外接続容量比）による能力補正係数(%)
		''' </summary>
		Public Property ContainingCapacityRatio(ByVal reiDan As CoolHeatKeys) As [Decimal]
			Get
				' The same array backs CapaEstimationByModel, so a value set here is what that
				' read-only property returns.
				Return _containingCapacityRatio(reiDan)
			End Get
			Set(ByVal value As [Decimal])
				_containingCapacityRatio(reiDan) = value
			End Set
		End Property

		''' <summary>
		''' The same factor under the name the calculation table prints.
		''' </summary>
		Public ReadOnly Property CapaEstimationByModel(ByVal reiDan As CoolHeatKeys) As [Decimal]
			Get
				' Reads the ContainingCapacityRatio array directly and has no setter, so the value
				' changes only through ContainingCapacityRatio.
				Return _containingCapacityRatio(reiDan)
			End Get
		End Property

		''' <summary>
		''' [ 2.8.(8)-(rokusan) ]
		''' 補正後の接続可能能力=型式ごとの定格能力(kW)×(属性表温度における能力÷定格能力)÷100
		''' </summary>
		Public ReadOnly Property RevisionCapacity(ByVal reiDan As CoolHeatKeys) As [Decimal]
			Get
				' Uses Decimal arithmetic and divides out the percentage last. For example, a
				' rated capacity of 10 kW with a temperature estimate of 90 gives 10 × 90 / 100 =
				' 9 kW. Both factors come from the base class for the same cooling or heating key.
				Return RatedCapacity(reiDan) * Me.CapaEstimationByTemp(reiDan) / 100
			End Get
		End Property

	End Class

	' 室外機コレクション
	<Serializable()> _
	Friend Class OutdoorUnits
		Inherits SpgDocumentCountKeyCollectionBase(Of OutdoorUnits, OutdoorUnit)

		' 所属する配管システム
		<NonSerialized()> _
		Private _ts As TubingSystem = Nothing

		''' <summary>
		''' コンストラクタ
		''' </summary>
		''' <param name="Document"></param>
		Public Sub New(ByVal document As document, ByVal ts As TubingSystem)
			' The base constructor runs first. The object type and owning tubing system are set
			' afterwards, and items created later reach the drawing page through TubingSystem.
			MyBase.New(document)
			_objectType = ObjectTypeKeys.室外機
			' The field is marked NonSerialized, so after binary deserialization it stays Nothing
			' until it is assigned again.
			_ts = ts
		End Sub

		''' <summary>
		''' 配管システムを返します。
		''' </summary>
		Public ReadOnly Property TubingSystem() As TubingSystem
			Get
				Return _ts
			End Get
		End Property

		''' <summary>
		''' OutdoorUnitオブジェクトを作成します。
		''' </summary>
		''' <param name="key">キー</param>
		''' <returns>OutdoorUnitオブジェクト</returns>
		Protected Overrides Function CreateItem(ByVal key As Integer) As Object
			' The base collection calls this factory when it needs an item for this key. Passing
			' Me as owner is what links the new unit to this collection.
			Dim outdoor_unit As New OutdoorUnit(Me, key)
			Return outdoor_unit
		End Function

		''' <summary>
		''' 代表の室外機を返します。
		''' </summary>
		''' <returns>代表の室外機</returns>
		Public ReadOnly Property Typical() As OutdoorUnit
			Get
				' The representative unit is simply the first one by position. An empty collection
				' yields Nothing rather than throwing, so callers have to check for it.
				If Count > 0 Then
					Return ItemAt(0)
				Else
					Return Nothing
				End If
			End Get
		End Property

		''' <summary>
		''' コレクションを構成する全ての室外機の馬力数の合計を返します。
		''' </summary>
		Public ReadOnly Property TotalHorsePower() As Double
			Get
				' Units without a master record add nothing. For example, masters of 8 and 10
				' horsepower plus one unit with no master total 18, and an empty collection gives
				' 0.
				Dim ret As Double = 0
				For Each res As OutdoorUnit In Me
					If res.Master IsNot Nothing Then ret += res.Master.HorsePower
				Next
				Return ret
			End Get
		End Property

		''' <summary>最大圧縮機能力を返します。</summary>
		Public ReadOnly Property MaxCompressorCapacity() As Double
			Get
				' Starts at 0, so an empty collection, or one whose units all lack a master,
				' returns 0. A capacity replaces the maximum only when it is strictly larger.
				Dim max As [Double] = 0
				For Each ou As OutdoorUnit In Me
					If ou.Master IsNot Nothing AndAlso ou.Master.MaxCompressorCapa > max Then
						max = ou.Master.MaxCompressorCapa
					End If
				Next ou
				Return max
			End Get
		End Property

	End Class

	''' <summary>
	''' 電源スイッチ
	''' </summary>
	<Serializable()> _
	Friend Class PowerSwitch
		Inherits SpgDocumentCountKeyObjectItemBase(Of PowerSwitches, PowerSwitch)

		''' <summary>電源スイッチのシェイプ</summary>
		Private _shape As SdoImageShape = Nothing

		''' <summary>
		''' ELB文字列
		''' </summary>
		Private _elbText As [String] = ""

		''' <summary>
		''' 電源文字列
		''' </summary>
		Private _switchText As [String] = ""

		''' <summary>
		''' コンストラクタ
		''' </summary>
		''' <param name="ownerCollection">所属するコレクションオブジェクト</param>
		''' <param name="key">キー</param>
		Public Sub New(ByVal ownerCollection As PowerSwitches, ByVal key As Integer)
			' The key comes from the owning PowerSwitches through its CreateItem.
			MyBase.New(ownerCollection, key)
		End Sub

		''' <summary>
		''' このオブジェクトをコピーします。(IMPORT簡易版)
		''' </summary>
		''' <param name="item">コピー元の電源スイッチ</param>
		Public Overloads Sub Import(ByVal item As PowerSwitch)
			' Always imports the shape as well; call the two-argument overload with False to copy
			' only the data.
			Import(item, True)
		End Sub

		''' <summary>
		''' ELB文字列を取得または設定します。
		''' </summary>
		Public Property ELBText() As [String]
			Get
				Return _elbText
			End Get
			Set(ByVal value As [String])
				_elbText = value
			End Set
		End Property

		''' <summary>
		''' 電源文字列を取得または設定します。
		''' </summary>
		Public Property SwitchText() As [String]
			Get
				Return _switchText
			End Get
			Set(ByVal value As [String])
				_switchText = value
			End Set
		End Property

		''' <summary>
		''' このオブジェクトをコピーします。
		''' </summary>
		''' <param name="item">コピー元の電源スイッチ</param>
		Public Overloads Sub Import(ByVal item As PowerSwitch, ByVal shapeImport As Boolean)
			MyBase.Import(item)

			' When shapes are imported, the source must have a shape, because its pin, image and
			' layer are read here to create one if this switch has none yet.
			If shapeImport Then
				If _shape Is Nothing Then
					' A new image shape goes onto the page of the owning collection's tubing
					' system. An existing shape is reused and only overwritten by the import
					' below.
					_shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
				End If
				' After the shape's own Import, Refresh redraws it, and Tag points back to this
				' switch so a shape on the page can be traced to its owner.
				_shape.Import(item.Shape, False)
				_shape.Refresh()
				_shape.Tag = Me
			End If
		End Sub

		''' <summary>電源スイッチシェイプを返します。</summary>
		Public Property Shape() As SdoImageShape
			Get
				Return _shape
			End Get
			Set(ByVal value As SdoImageShape)
				_shape = value
			End Set
		End Property

		''' <summary>
		''' XML要素から読み込みを行います。
		''' </summary>
		''' <param name="parent">親XML要素</param>
		Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
			'親クラスのLoadXmlを呼び出す。
			MyBase.LoadXml(parent)

			'電源スイッチシェイプオブジェクトを作成
			_shape = CType(_ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape")), SdoImageShape)
			' The image is not read from XML. It is fetched again by the "power_switch" key, so
			' every loaded switch shows the image manager's current image.
			_shape.Image = _ownerCollection.Root.ImageManager.GetImage("power_switch")
			_shape.Tag = Me
		End Sub

		''' <summary>
		''' XML要素に書き込みを行います。
		''' </summary>
		''' <param name="parent">親XML要素</param>
		Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
			'親クラスのAppendXmlを呼び出す。
			MyBase.AppendXml(parent)

			'電源スイッチシェイプオブジェクトを書き込み
			If _shape IsNot Nothing Then
				' The Shape child is written only when a shape exists, while LoadXml always builds
				' a shape from that child.
				Dim e = Belsara.Utilitys.XmlTools.AppendElement(parent, "Shape")
				_shape.AppendXml(e)
			End If
		End Sub

	End Class

	''' <summary>
	''' 電源スイッチコレクション
	''' </summary>
	<Serializable()> _
	Friend Class PowerSwitches
		Inherits SpgDocumentCountKeyCollectionBase(Of PowerSwitches, PowerSwitch)

		' 所属する配管システム
		<NonSerialized()> _
		Private _ts As TubingSystem = Nothing

		''' <summary>
		''' コンストラクタ
		''' </summary>
		''' <param name="Document"></param>
		Public Sub New(ByVal document As document, ByVal ts As TubingSystem)
			MyBase.New(document)
			' Items of this collection carry the ELB object type.
			_objectType = ObjectTypeKeys.ELB
			_ts = ts
		End Sub

		''' <summary>
		''' 配管システムを返します。
		''' </summary>
		Public ReadOnly Property TubingSystem() As TubingSystem
			Get
				Return _ts
			End Get
		End Property

		''' <summary>
		''' PowerSwitchオブジェクトを作成します。
		''' </summary>
		''' <param name="key">キー</param>
		''' <returns>PowerSwitchオブジェクト</returns>
		Protected Overrides Function CreateItem(ByVal key As Integer) As Object
			Dim p As New PowerSwitch(Me, key)
			Return p
		End Function

	End Class

	''' <summary>
	''' 電源配線
	''' </summary>
	<Serializable()> _
	Friend Class PowerWire
		Inherits SpgDocumentCountKeyObjectItemBase(Of PowerWires, PowerWire)

		''' <summary>配線の種類</summary>
		Private _type As PowerWireTypeKeys = PowerWireTypeKeys.単相

		''' <summary>配線長</summary>
		Private _length As Double = 0

		''' <summary>シェイプ</summary>
		Private _shape As SdoPolylineShape = Nothing

		''' <summary>
		''' コンストラクタ
		''' </summary>
		''' <param name="ownerCollection">所属するコレクションオブジェクト</param>
		''' <param name="key">キー</param>
		Public Sub New(ByVal ownerCollection As PowerWires, ByVal key As Integer)
			MyBase.New(ownerCollection, key)
		End Sub

		''' <summary>
		''' このオブジェクトをコピーします。(IMPORT簡易版)
		''' </summary>
		''' <param name="item">コピー元の電源配線</param>
		Public Overloads Sub Import(ByVal item As PowerWire)
			Import(item, True)
		End Sub

		''' <summary>
		''' このオブジェクトをコピーします。
		''' </summary>
		''' <param name="item">コピー元の電源配線</param>
		Public Overloads Sub Import(ByVal item As PowerWire, ByVal shapeImport As Boolean)
			' Type and length are copied before the shape step, so both are set even when
			' shapeImport is False.
			MyBase.Import(item)
			_type = item.Type
			_length = item.Length

			If shapeImport Then
				If _shape Is Nothing Then
					' When this wire has no shape, a new right-angle polyline is created with -1
					' as its argument. Its content then comes from the source shape through
					' Import.
					_shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddRightAnglePolylineShape(-1)
				End If
				_shape.Import(item.Shape, False)
				_shape.Refresh()

				_shape.Tag = Me
			End If
		End Sub

		''' <summary>電源配線のシェイプを返します。</summary>
		Public Property Shape() As SdoPolylineShape
			Get
				Return _shape
			End Get
			Set(ByVal Value As SdoPolylineShape)
				_shape = Value
			End Set
		End Property

		''' <summary>配線の種類を返します。</summary>
		Public Property Type() As PowerWireTypeKeys
			Get
				Return _type
			End Get
			Set(ByVal Value As PowerWireTypeKeys)
				_type = Value
			End Set
		End Property

		''' <summary>配線長を返します。</summary>
		Public Property Length() As Double
			Get
				Return _length
			End Get
			Set(ByVal Value As Double)
				_length = Value
			End Set
		End Property

		''' <summary>
		''' 指定された座標が電源配線と交差しているとき、電源配線が縦方向かを返します。
		''' </summary>
		''' <param name="pt">座標</param>
		''' <returns>縦方向のとき、True。それ以外のとき、False。</returns>
		''' <remarks>判定対象となるのはシェイプを構成する直線です。座標が直線上にあるかどうかを判定します。</remarks>
		Public Function IsVertical(ByVal pt As SdoPoint) As Boolean
			Dim ret As Boolean = False

			If _shape IsNot Nothing Then
				' Walks consecutive vertex pairs as segments. With fewer than two vertices the
				' loop body never runs and the result stays False, as it does when there is no
				' shape.
				For i As Integer = 0 To Shape.Vertexes.Count - 2
					' The first segment that contains the point decides the result, and the loop
					' stops there.
					If SdoTools.PointOnLine(pt, Shape.Vertexes.Item(i), Shape.Vertexes.Item(i + 1)) Then
						' A segment counts as vertical when both ends share X. With vertices
						' (0,0), (0,10), (20,10), the point (0,5) gives True and (10,10) gives
						' False. The corner (0,10) lies on both segments, and the first one wins,
						' giving True.
						ret = (Shape.Vertexes.Item(i).X = Shape.Vertexes.Item(i + 1).X)
						Exit For
					End If
				Next
			End If

			Return ret
		End Function

		''' <summary>
		''' XML要素から読み込みを行います。
		''' </summary>
		''' <param name="parent">親XML要素</param>
		Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
			'親クラスのLoadXmlを呼び出す。
			MyBase.LoadXml(parent)
			' The stored strings are converted through ConvertValue. The integer for Type converts
			' implicitly to PowerWireTypeKeys under Option Strict Off.
			_length = Belsara.Utilitys.ConvertValue.ToDouble(Belsara.Utilitys.XmlTools.GetValue(parent, "Length"))
			_type = Belsara.Utilitys.ConvertValue.ToInt(Belsara.Utilitys.XmlTools.GetValue(parent, "Type"))
			' Type must already be loaded at this point, because the initializer below takes the
			' wire type along with the power-wire input mode.
			_shape = CType(_ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape")), SdoPolylineShape)
			_shape.Tag = Me
			' Initialization goes through the main window's drawing wrapper, using the power-wire
			' input mode and the wire type just loaded.
			_ownerCollection.Root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(_shape, InputModeTypes.電源配線, _type)
		End Sub

		''' <summary>
		''' XML要素に書き込みを行います。
		''' </summary>
		''' <param name="parent">親XML要素</param>
		Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
			'親クラスのAppendXmlを呼び出す。
			MyBase.AppendXml(parent)
			' Type is written as its integer value, which is the form LoadXml converts back.
			Belsara.Utilitys.XmlTools.AppendValue(parent, "Length", _length.ToString)
			Belsara.Utilitys.XmlTools.AppendValue(parent, "Type", CType(_type, Integer).ToString)

			If _shape IsNot Nothing Then
				Dim e = Belsara.Utilitys.XmlTools.AppendElement(parent, "Shape")
				_shape.AppendXml(e)
			End If
		End Sub

	End Class

	''' <summary>
	''' 電源配線コレクション
	''' </summary>
	<Serializable()> _
	Friend Class PowerWires
		Inherits SpgDocumentCountKeyCollectionBase(Of PowerWires, PowerWire)

		' 所属する配管システム
		<NonSerialized()> _
		Private _ts As TubingSystem = Nothing

		''' <summary>
		''' コンストラクタ
		''' </summary>
		''' <param name="Document"></param>
		Public Sub New(ByVal document As document, ByVal ts As TubingSystem)
			MyBase.New(document)
			_objectType = ObjectTypeKeys.配管
			_ts = ts
		End Sub

		''' <summary>
		''' 配管システムを返します。
		''' </summary>
		Public ReadOnly Property TubingSystem() As TubingSystem
			Get
				Return _ts
			End Get
		End Property

		''' <summary>
		''' PowerWireオブジェクトを作成します。
		''' </summary>
		''' <param name="key">キー</param>
		''' <returns>PowerWireオブジェクト</returns>
		Protected Overrides Function CreateItem(ByVal key As Integer) As Object
			Dim p As New PowerWire(Me, key)
			Return p
		End Function

	End Class

	''' <summary>
	''' Print settings for a document. The XML methods carry only the company name, the recipient,
	''' the date class and, for input dates, the date itself. Margins start at 10 and the paper size
	''' at A3, and these keep their in-memory values across LoadXml and AppendXml.
	''' </summary>
	Friend Class PrintSetting

		''' <summary>
		''' 既定の余白
		''' </summary>
		Private Const _defaultMargin As [Double] = 10

		''' <summary>
		''' ドキュメント
		''' </summary>
		Private _document As Document
		''' <summary>
		''' 宛先会社名
		''' </summary>
		Private _companyName As [String] = ""
		''' <summary>
		''' 宛先
		''' </summary>
		Private _sendTo As [String] = ""
		''' <summary>
		''' 余白(左)
		''' </summary>
		Private _marginLeft As [Double] = _defaultMargin
		''' <summary>
		''' 余白(上)
		''' </summary>
		Private _marginTop As [Double] = _defaultMargin
		''' <summary>
		''' 余白(右)
		''' </summary>
		Private _marginRight As [Double] = _defaultMargin
		''' <summary>
		''' 余白(下)
		''' </summary>
		Private _marginBottom As [Double] = _defaultMargin
		''' <summary>
		''' 日付区分
		''' </summary>
		Private _dateClassKey As DateClassKeys = DateClassKeys.System
		''' <summary>
		''' 指定日付
		''' </summary>
		Private _date As DateTime = DateTime.Today
		''' <summary>
		''' 用紙サイズ
		''' </summary>
		Private _paperSize As System.Drawing.Printing.PaperKind = System.Drawing.Printing.PaperKind.A3

		''' <summary>
		''' コンストラクタ
		''' </summary>
		''' <param name="document">ドキュメント</param>
		Public Sub New(ByVal document As Document)
			' 初期化
			_document = document
		End Sub

		''' <summary>
		''' XML からの情報読込
		''' </summary>
		''' <param name="parent">親 XML 要素</param>
		Public Sub LoadXml(ByVal parent As System.Xml.XmlElement)
			' 各情報読込
			_companyName = Belsara.Utilitys.XmlTools.GetValue(parent, "CompanyName")
			_sendTo = Belsara.Utilitys.XmlTools.GetValue(parent, "SendTo")
			' The integer from ToInt converts implicitly to DateClassKeys under Option Strict Off.
			_dateClassKey = Belsara.Utilitys.ConvertValue.ToInt(Belsara.Utilitys.XmlTools.GetValue(parent, "DateClassKey"))
			Try
				' Only the Input class reads a stored date. Any other class resets the date to
				' today, so for those classes no date is taken from the file.
				If _dateClassKey = DateClassKeys.Input Then
					Dim dateStr = Belsara.Utilitys.XmlTools.GetValue(parent, "Date")
					' An empty Date value leaves _date as it was, which for a new object is the
					' today set by the field initializer.
					If dateStr.Length > 0 Then
						' DateTime.Parse uses the current culture, the same culture
						' DateTime.ToString uses when AppendXml writes the value.
						_date = DateTime.Parse(dateStr)
					End If
				Else
					_date = DateTime.Today
				End If
			Catch ex As Exception
				' A parse failure sets the date to Nothing, which for DateTime means
				' DateTime.MinValue.
				_date = Nothing
			End Try
		End Sub

		''' <summary>
		''' XML への情報書込
		''' </summary>
		''' <param name="parent">親 XML 要素</param>
		Public Sub AppendXml(ByVal parent As System.Xml.XmlElement)
			Belsara.Utilitys.XmlTools.AppendValue(parent, "CompanyName", _companyName)
			Belsara.Utilitys.XmlTools.AppendValue(parent, "SendTo", _sendTo)
			Belsara.Utilitys.XmlTools.AppendValue(parent, "DateClassKey", CInt(_dateClassKey).ToString())
			' The date is written only for the Input class, which matches LoadXml, since it
			' ignores the date otherwise.
			If _dateClassKey = DateClassKeys.Input Then
				Belsara.Utilitys.XmlTools.AppendValue(parent, "Date", _date.ToString())
			End If
		End Sub

		''' <summary>
		''' 会社名
		''' </summary>
		Public Property CompanyName() As [String]
			Get
				Return _companyName
			End Get
			Set(ByVal value As [String])
				_companyName = value
			End Set
		End Property

		''' <summary>
		''' 宛先
		''' </summary>
		Public Property SendTo() As [String]
			Get
				Return _sendTo
			End Get
			Set(ByVal value As [String])
				_sendTo = value
			End Set
		End Property

		''' <summary>
		''' 日付区分
		''' </summary>
		Public Property DateClassKey() As DateClassKeys
			Get
				Return _dateClassKey
			End Get
			Set(ByVal value As DateClassKeys)
				_dateClassKey = value
			End Set
		End Property

		''' <summary>
		''' 指定日付
		''' </summary>
		Public Property DateValue() As DateTime
			Get
				Return _date
			End Get
			Set(ByVal value As DateTime)
				_date = value
			End Set
		End Property

		''' <summary>
		''' 余白(左)
		''' </summary>
		Public Property MarginLeft() As [Double]
			Get
				Return _marginLeft
			End Get
			Set(ByVal value As [Double])
				_marginLeft = value
			End Set
		End Property

		''' <summary>
		''' 余白(上)
		''' </summary>
		Public Property MarginTop() As [Double]
			Get
				Return _marginTop
			End Get
			Set(ByVal value As [Double])
				_marginTop = value
			End Set
		End Property

		''' <summary>
		''' 余白(右)
		''' </summary>
		Public Property MarginRight() As [Double]
			Get
				Return _marginRight
			End Get
			Set(ByVal value As [Double])
				_marginRight = value
			End Set
		End Property

		''' <summary>
		''' 余白(下)
		''' </summary>
		Public Property MarginBottom() As [Double]
			Get
				Return _marginBottom
			End Get
			Set(ByVal value As [Double])
				_marginBottom = value
			End Set
		End Property

		''' <summary>
		''' 用紙サイズ
		''' </summary>
		Public Property PaperSize() As System.Drawing.Printing.PaperKind
			Get
				Return _paperSize
			End Get
			Set(ByVal value As System.Drawing.Printing.PaperKind)
				_paperSize = value
			End Set
		End Property

	End Class

	''' <summary>
	''' RAP(現地調達部材)
	''' </summary>
	<Serializable()> _
	Friend Class RAPValve
		Inherits SpgDocumentCountKeyObjectItemBase(Of RAPValves, RAPValve)

		''' <summary>
		''' マスター
		''' </summary>
		Private _master As FixedRAPValve = Nothing

		''' <summary>RAP図形</summary>
		Private _shape As SdoImageShape = Nothing

		''' <summary>RAPを含む配管</summary>
		Private _ownerTube As Tube = Nothing

		''' <summary>
		''' RAPValves.CreateItem calls this with that collection as owner.
		''' </summary>
		Public Sub New(ByVal ownerCollection As RAPValves, ByVal key As Integer)
			MyBase.New(ownerCollection, key)
		End Sub

		''' <summary>
		''' このオブジェクトをコピーします。
		''' </summary>
		''' <param name="item">コピー元のRAP</param>
		Public Overrides Sub Import(ByVal item As RAPValve)
			' Unlike the other items in this file, this Import has no flag and always imports the
			' shape, so the source must have one.
			MyBase.Import(item)
			_master = item.Master

			If _shape Is Nothing Then
				_shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
			End If
			_shape.Import(item.Shape, False)
			_shape.Refresh()
			_shape.Tag = Me
		End Sub

		''' <summary>
		''' RAPを含む配管を取得または設定します。
		''' </summary>
		Public Property OwnerTube() As Tube
			Get
				Return _ownerTube
			End Get
			Set(ByVal value As Tube)
				_ownerTube = value
			End Set
		End Property

		''' <summary>
		''' マスターを取得または設定します。
		''' </summary>
		Public Property Master() As FixedRAPValve
			Get
				Return _master
			End Get
			Set(ByVal value As FixedRAPValve)
				_master = value
			End Set
		End Property

		''' <summary>RAP図形を取得または設定します。</summary>
		Public Property Shape() As SdoImageShape
			Get
				Return _shape
			End Get
			Set(ByVal Value As SdoImageShape)
				_shape = Value
			End Set
		End Property

		''' <summary>
		''' The base data is read first. The owner tube is then looked up by key among the owning
		''' tubing system's tubes, so those tubes must already be loaded.
		''' </summary>
		Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
			MyBase.LoadXml(parent)

			Dim s = Belsara.Utilitys.XmlTools.GetValue(parent, "OwnerTubeKey")
			If s.Length > 0 Then
				' CType parses the string as an integer, and a non-numeric value raises
				' InvalidCastException.
				Dim tsKey = CType(s, Integer)
				_ownerTube = _ownerCollection.TubingSystem.Tubes(tsKey)
			Else
				_ownerTube = Nothing
			End If

			Dim ss As [String] = Belsara.Utilitys.XmlTools.GetValue(parent, "MasterKey")
			' An empty or non-positive MasterKey leaves _master unchanged, which is Nothing for a
			' freshly created valve.
			If ss.Length > 0 Then
				Dim masterKey As Integer = CType(ss, Integer)
				If masterKey > 0 Then
					_master = FixedDatas.RAPValves(masterKey)
				End If
			End If

			' The image is always taken from the "ballvalve_h" key, not read from XML.
			_shape = CType(_ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape")), SdoImageShape)
			_shape.Image = _ownerCollection.Root.ImageManager.GetImage("ballvalve_h")
			_shape.Tag = Me
		End Sub

		Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
			MyBase.AppendXml(parent)

			' Keys are written only for references that are set. LoadXml reads a missing
			' OwnerTubeKey as no tube and a missing MasterKey as no change.
			If _ownerTube IsNot Nothing Then Belsara.Utilitys.XmlTools.AppendValue(parent, "OwnerTubeKey", _ownerTube.Key.ToString)
			If _master IsNot Nothing Then Belsara.Utilitys.XmlTools.AppendValue(parent, "MasterKey", _master.Key.ToString)

			If _shape IsNot Nothing Then
				Dim e = Belsara.Utilitys.XmlTools.AppendElement(parent, "Shape")
				_shape.AppendXml(e)
			End If
		End Sub

	End Class

	''' <summary>
	''' RAP(現地調達部材)コレクション
	''' </summary>
	<Serializable()> _
	Friend Class RAPValves
		Inherits SpgDocumentCountKeyCollectionBase(Of RAPValves, RAPValve)

		' 所属する配管システム
		<NonSerialized()> _
		Private _ts As TubingSystem = Nothing

		''' <summary>
		''' コンストラクタ
		''' </summary>
		''' <param name="Document"></param>
		Public Sub New(ByVal document As document, ByVal ts As TubingSystem)
			MyBase.New(document)
			_objectType = ObjectTypeKeys.ヘッダー
			_ts = ts
		End Sub

		''' <summary>
		''' 配管システムを返します。
		''' </summary>
		Public ReadOnly Property TubingSystem() As TubingSystem
			Get
				Return _ts
			End Get
		End Property

		''' <summary>
		''' RAPValveオブジェクトを作成します。
		''' </summary>
		''' <param name="key">キー</param>
		''' <returns>RAPValveオブジェクト</returns>
		Protected Overrides Function CreateItem(ByVal key As Integer) As Object
			Dim v As New RAPValve(Me, key)
			Return v
		End Function

	End Class

	''' <summary>
	''' リデューサー
	''' </summary>
	<Serializable()> _
	Friend Class Reducer
		Inherits SpgDocumentCountKeyObjectItemBase(Of Reducers, Reducer)

		' シェイプ
		Private _shape As SdoImageShape = Nothing

		' リデューサーの向き
		Private _direction As BranchDirectionKeys = BranchDirectionKeys.None

		'元口径の保存バッファ(IN側)
		Private _UndoBufLength_IN As Double = 0
		Private _UndoBufLength_OUT As Double = 0

		'IN側管径の増設済フラグ(500型から末端の枝の管径:メイン)
		Private _IsMain50SizeUpped As Boolean = False

		'IN側及びOUT側口径の増設済フラグ(ΔL用の増設口径:サブ)
		Private _IsDeltaLSizeUpped As Boolean = False


		''' <summary>
		''' コンストラクタ
		''' </summary>
		''' <param name="ownerCollection">所属するコレクションオブジェクト</param>
		''' <param name="key">キー</param>
		Public Sub New(ByVal ownerCollection As Reducers, ByVal key As Integer)
			MyBase.New(ownerCollection, key)
		End Sub

		''' <summary>
		''' このオブジェクトをコピーします。(IMPORT簡易版)
		''' </summary>
		''' <param name="item">コピー元のリデューサー</param>
		Public Overloads Sub Import(ByVal item As Reducer)
			Import(item, True)
		End Sub

		''' <summary>
		''' このオブジェクトをコピーします。
		''' </summary>
		''' <param name="item">コピー元のリデュ－サ</param>
		Public Overloads Sub Import(ByVal item As Reducer, ByVal shapeImport As Boolean)
			' In this class Import copies the base data, the direction and the shape.
			MyBase.Import(item)
			' Direction is copied even when shapeImport is False, so GetImageKey follows the
			' source's direction.
			_direction = item.Direction
			If shapeImport Then
				If _shape Is Nothing Then
					_shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
				End If
				_shape.Import(item.Shape, False)
				_shape.Refresh()
				_shape.Tag = Me
			End If
		End Sub

		''' <summary>
		''' リデューサーの向きを取得または設定します。
		''' </summary>
		Public Property Direction() As BranchDirectionKeys
			Get
				Return _direction
			End Get
			Set(ByVal value As BranchDirectionKeys)
				_direction = value
			End Set
		End Property

		''' <summary>
		''' These four properties are plain accessors that AppendXml does not write, so a reducer
		''' loaded from XML starts with them at 0 and False.
		''' </summary>
		Public Property UndoBufLength_IN() As Double
			Get
				Return _UndoBufLength_IN
			End Get
			Set(ByVal value As Double)
				_UndoBufLength_IN = value
			End Set
		End Property

		Public Property UndoBufLength_OUT() As Double
			Get
				Return _UndoBufLength_OUT
			End Get
			Set(ByVal value As Double)
				_UndoBufLength_OUT = value
			End Set
		End Property

		Public Property IsMain50SizeUpped() As Boolean
			Get
				Return _IsMain50SizeUpped
			End Get
			Set(ByVal value As Boolean)
				_IsMain50SizeUpped = value
			End Set
		End Property

		Public Property IsDeltaLSizeUpped() As Boolean
			Get
				Return _IsDeltaLSizeUpped
			End Get
			Set(ByVal value As Boolean)
				_IsDeltaLSizeUpped = value
			End Set
		End Property

		''' <summary>
		''' 向きに応じて適切な画像キーを返す
		''' </summary>
		Public Function GetImageKey() As [String]
			' Each of the four directions maps to its own key. None and any other value return an
			' empty string.
			Select Case _direction
				Case BranchDirectionKeys.Left
					Return "triple_left"
				Case BranchDirectionKeys.Top
					Return "triple_top"
				Case BranchDirectionKeys.Right
					Return "triple_right"
				Case BranchDirectionKeys.Bottom
					Return "triple_bottom"
				Case Else
					Return ""
			End Select
		End Function

		''' <summary>リデューサーのシェイプを返します。</summary>
		Public Property Shape() As SdoImageShape
			Get
				Return _shape
			End Get
			Set(ByVal Value As SdoImageShape)
				_shape = Value
			End Set
		End Property

		Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
			MyBase.LoadXml(parent)

			Dim v As [String] = Belsara.Utilitys.XmlTools.GetValue(parent, "Direction")
			' An empty Direction keeps the current value, which is BranchDirectionKeys.None for a
			' new reducer. CInt below throws on a non-numeric string.
			If v.Length > 0 Then
				_direction = CType(CInt(v), BranchDirectionKeys)
			End If
			_shape = CType(_ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape")), SdoImageShape)

			Dim s As String = ""
			' Left, None and any unlisted value all fall through to "reducer_left". The image is
			' chosen from the direction rather than stored in the file.
			Select Case _direction
				Case BranchDirectionKeys.Top
					s = "reducer_top"
				Case BranchDirectionKeys.Right
					s = "reducer_right"
				Case BranchDirectionKeys.Bottom
					s = "reducer_bottom"
				Case Else
					s = "reducer_left"
			End Select
			_shape.Image = _ownerCollection.Root.ImageManager.GetImage(s)
			_shape.Tag = Me
		End Sub

		Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
			MyBase.AppendXml(parent)
			' Direction is always written as its integer, even when it is None, so LoadXml always
			' finds a value.
			Belsara.Utilitys.XmlTools.AppendValue(parent, "Direction", CType(_direction, Integer).ToString)
			If _shape IsNot Nothing Then
				Dim e = Belsara.Utilitys.XmlTools.AppendElement(parent, "Shape")
				_shape.AppendXml(e)
			End If
		End Sub

	End Class

	''' <summary>
	''' リデューサーコレクション
	''' </summary>
	<Serializable()> _
	Friend Class Reducers
		Inherits SpgDocumentCountKeyCollectionBase(Of Reducers, Reducer)

		''' <summary>
		''' 所属する配管システム
		''' </summary>
		<NonSerialized()> _
		Private _ts As TubingSystem = Nothing

		''' <summary>
		''' コンストラクタ
		''' </summary>
		''' <param name="Document"></param>
		Public Sub New(ByVal document As document, ByVal ts As TubingSystem)
			MyBase.New(document)
			_objectType = ObjectTypeKeys.トリプル
			_ts = ts
		End Sub

		''' <summary>
		''' 配管システムを返します。
		''' </summary>
		Public ReadOnly Property TubingSystem() As TubingSystem
			Get
				Return _ts
			End Get
		End Property

		''' <summary>
		''' リデューサーオブジェクトを作成します。
		''' </summary>
		''' <param name="key">キー</param>
		''' <returns>リデューサーオブジェクト</returns>
		Protected Overrides Function CreateItem(ByVal key As Integer) As Object
			Dim reducer As New Reducer(Me, key)
			Return reducer
		End Function

	End Class

	''' <summary>
	''' スケジュールタイマー
	''' </summary>
	<Serializable()> _
	Friend Class ScheduleTimer
		Inherits SpgDocumentCountKeyObjectItemBase(Of ScheduleTimers, ScheduleTimer)

		''' <summary>連動する全館系室内機のリスト</summary>
		Private _linkUnits As System.Collections.ArrayList = Nothing

		''' <summary>ゾーン番号</summary>
		Private _zoneNumber As Integer = 0

		''' <summary>所属先の配管システム</summary>
		<NonSerialized()> _
		Private _tubingSystem As TubingSystem = Nothing

		''' <summary>シェイプ</summary>
		Private _shape As SdoImageShape = Nothing

		''' <summary>
		''' コンストラクタ
		''' </summary>
		''' <param name="ownerCollection">所属するコレクションオブジェクト</param>
		''' <param name="key">キー</param>
		Public Sub New(ByVal ownerCollection As ScheduleTimers, ByVal key As Integer)
			' Unlike the other items, each timer holds its own tubing system instead of getting it
			' from the collection. It must be set through TubingSystem before shapes are imported.
			MyBase.New(ownerCollection, key)
		End Sub

		''' <summary>
		''' このオブジェクトをコピーします。(IMPORT簡易版)
		''' </summary>
		''' <param name="item">コピー元のスケジュールタイマー</param>
		Public Overloads Sub Import(ByVal item As ScheduleTimer)
			Import(item, True)
		End Sub

		''' <summary>
		''' このオブジェクトをコピーします。
		''' </summary>
		''' <param name="item">コピー元のスケジュールタイマー</param>
		Public Overloads Sub Import(ByVal item As ScheduleTimer, ByVal shapeImport As Boolean)
			MyBase.Import(item)
			If shapeImport Then
				If _shape Is Nothing Then
					' Creates an empty image shape on this timer's own tubing system page, so this
					' line fails while _tubingSystem is Nothing. The content then comes from the
					' source shape.
					_shape = CType(_tubingSystem.SdoPage.Shapes.Add(SdoShapeTypes.イメージ, SdoShapeKeys.None, -1), SdoImageShape)
				End If
				_shape.Import(item.Shape, False)
				_shape.Refresh()
				_shape.Tag = Me
			End If
		End Sub

		''' <summary>
		''' 所属する配管システムを返します。
		''' </summary>
		Public Property TubingSystem() As TubingSystem
			Get
				Return _tubingSystem
			End Get
			Set(ByVal value As TubingSystem)
				_tubingSystem = value
			End Set
		End Property

		''' <summary>スケジュールタイマーのシェイプを返します。</summary>
		Public Property Shape() As SdoImageShape
			Get
				Return _shape
			End Get
			Set(ByVal Value As SdoImageShape)
				_shape = Value
			End Set
		End Property

		''' <summary>
		''' 指定された座標がスケジュールタイマーと交差しているとき、スケジュールタイマーが縦方向かを返します。
		''' </summary>
		''' <param name="pt">座標</param>
		''' <returns>縦方向のとき、True。それ以外のとき、False。</returns>
		''' <remarks>判定対象となるのはシェイプを構成する直線です。座標が直線上にあるかどうかを判定します。</remarks>
		Public Function IsVertical(ByVal pt As SdoPoint) As Boolean
			Dim ret As Boolean = False

			If _shape IsNot Nothing Then
				' The first segment that contains the point decides the result, and equal X at
				' both ends means vertical. Without a shape, or with fewer than two vertices, the
				' result is False.
				For i As Integer = 0 To Shape.Vertexes.Count - 2
					If SdoTools.PointOnLine(pt, Shape.Vertexes.Item(i), Shape.Vertexes.Item(i + 1)) Then
						ret = (Shape.Vertexes.Item(i).X = Shape.Vertexes.Item(i + 1).X)
						Exit For
					End If
				Next
			End If

			Return ret
		End Function

		''' <summary>
		''' XML要素から読み込みを行います。
		''' </summary>
		''' <param name="parent">親XML要素</param>
		Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
			'親クラスのLoadXmlを呼び出す。
			MyBase.LoadXml(parent)

			' The stored key selects the tubing system. When the document has no system with that
			' key, neither the tubing system nor the shape is restored.
			Dim tubingSystemKey = Belsara.Utilitys.ConvertValue.ToInt(Belsara.Utilitys.XmlTools.GetValue(parent, "TubingSystemKey"))
			If _ownerCollection.Document.TubingSystems.Contains(tubingSystemKey) Then
				_tubingSystem = _ownerCollection.Document.TubingSystems(tubingSystemKey)

				'タイマーシェイプオブジェクトを作成
				_shape = CType(_tubingSystem.SdoPage.Shapes.Add(parent.Item("Shape")), SdoImageShape)
				_shape.Image = _ownerCollection.Root.ImageManager.GetImage("schedule_timer")
				_shape.Tag = Me
				' Refresh runs after the image and tag are set, so the shape is drawn with the
				' timer image.
				_shape.Refresh()
			End If
		End Sub

		''' <summary>
		''' XML要素に書き込みを行います。
		''' </summary>
		''' <param name="parent">親XML要素</param>
		Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
			'親クラスのAppendXmlを呼び出す。
			MyBase.AppendXml(parent)
			'タイマー依存の配管システムを書き込み
			If _tubingSystem IsNot Nothing Then Belsara.Utilitys.XmlTools.AppendValue(parent, "TubingSystemKey", _tubingSystem.Key.ToString)

			'タイマーシェイプオブジェクトを書き込み
			If _shape IsNot Nothing Then
				' The Shape child is written whenever a shape exists, but LoadXml reads it only
				' when the tubing system key is also present and known to the document.
				Dim e = Belsara.Utilitys.XmlTools.AppendElement(parent, "Shape")
				_shape.AppendXml(e)
			End If
		End Sub

	End Class

	''' <summary>
	''' スケジュールタイマーコレクション
	''' </summary>
	<Serializable()> _
	Friend Class ScheduleTimers
		Inherits SpgDocumentCountKeyCollectionBase(Of ScheduleTimers, ScheduleTimer)

		''' <summary>
		''' コンストラクタ
		''' </summary>
		''' <param name="document"></param>
		Public Sub New(ByVal document As document)
			' No tubing system or object type is set here, because each timer carries its own
			' tubing system.
			MyBase.New(document)
		End Sub

		''' <summary>
		''' ScheduleTimerオブジェクトを作成します。
		''' </summary>
		''' <param name="key">キー</param>
		''' <returns>ScheduleTimerオブジェクト</returns>
		Protected Overrides Function CreateItem(ByVal key As Integer) As Object
			Dim r As New ScheduleTimer(Me, key)
			Return r
		End Function

	End Class

End Namespace
