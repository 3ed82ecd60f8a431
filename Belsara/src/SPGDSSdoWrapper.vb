' Extends SdoWrapperBase with the drawing side of the tubing editor. The constructor sets the
' canvas colours and the floating editor sizes. The SdoWrapperActionMode setter switches the
' active page's layer, the input mode, the cursor and the status-bar text for each editing mode,
' so an active page must exist before a mode is set. Callers mark pending recalculations through
' the SetRefreshFlg_ methods, which only set private flags. AddSdoPage binds a TubingSystem to a
' new page and draws it unless told not to. The SpgAdd methods create image shapes, giving triples
' and headers their connect points, and polylines that get a tube or wire matching their input
' mode.
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports Talvato.SpgGlobalModule


Imports Talvato.SpgGlobalModule.SpgDrawingConfig


Partial Friend Class SPGDSSdoWrapper
    Inherits SdoWrapperBase

#Region "イベント"
    ''' <summary>
    ''' Events for the hosting form. RefreshStatusMessage carries the status-bar text from the
    ''' SdoWrapperActionMode setter, and Normal sends an empty string to clear it.
    ''' </summary>
    Public Event ActionModeChanged As ActionModeChangedEventHandler
    Public Event ShowContextMenu As ShowContextMenuEventHandler
    Public Event ZoomChanged As ZoomChangedEventHandler
    Public Event ShapeSelected As ShapeSelectedEventHandler
    Public Event RefreshResult As RefreshResultEventHandler
    Public Event RefreshToolBox As RefreshToolBoxEventHandler
    Public Event RefreshStatusMessage As RefreshStatusMessageEventHandler
#End Region

#Region "EventTimer関連任意で追加可能"
#End Region

#Region "変数"
    'キー張り付け、＋、－で拡大、縮小用
    Private _shapeAddChainStopFlg As Boolean = False
    '＋、－で移動する場合のみ使用　ページ再描画のためにDirectで移動をページ作成用イベントに通知する
    Private _directShapeMoved As Boolean = False
#End Region

#Region "ツールチップ関連"
    Private WithEvents _textBox As TextBox = Nothing                              '呼出ツールチップを必要とするイベント(sdoShapeEditerイベント)
    Private WithEvents _toolTip As ToolTip = Nothing

    Private _toolTipText As String = ""
    ''' <summary>
    ''' Fixed tooltip values: a 7 vertical margin, a 25 horizontal margin and a display time of
    ''' 4000; ToolTip takes durations in milliseconds, so 4000 is four seconds when passed there.
    ''' </summary>
    Private Const _tooltipMarginV As Single = 7.0                       ' 縦余白
    Private Const _tooltipMarginH As Single = 25.0                       ' 横余白
    Private Const _toolTipShowTime As Integer = 4000                    '表示時間

#End Region

#Region "refreshフラグ"


    ''' <summary>
    ''' Pending-recalculation flags, all False at start. Each is set by its SetRefreshFlg_ method
    ''' below, or cleared by passing False; SetRefreshFlg_All changes several at once.
    ''' </summary>
    Private _refreshBranch As Boolean = False
    Private _refreshConnection As Boolean = False
    Private _refreshModelName As Boolean = False
    Private _refreshGenerateAccessories As Boolean = False

    Private _refreshResult As Boolean = False
    Private _refreshErrorList As Boolean = False
    Private _refreshAutoRAPValve As Boolean = False
    Private _refreshHRBoxConnectTube As Boolean = False
    Private _refreshDeltaLSizeUp As Boolean = False        'ADD 2015/03/23
    Private _refreshIndoorUnitValueSizeUp As Boolean = False

    Private _refreshMainTubeSizeUp As Boolean = False     'ADD 2015/03/30 液側メイン配管の口径が変わったら、変更した室内機が含まれる分岐ラインのすべてのＵドレンの管径を再計算する必要がある
    Private _refreshCleanlessPipingKit As Boolean = False

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses in this class can take the picture box and combo
    ''' events; the labels are plain references.
    ''' </summary>
    Private WithEvents _pictBox As PictureBox = Nothing
    Private WithEvents _gazCombo As ComboBox = Nothing
    Private WithEvents _liqCombo As ComboBox = Nothing
    Private _gpLabel As Label = Nothing
    Private _lpLabel As Label = Nothing
    Private _xLabel As Label = Nothing
    Private _machLabel As Label = Nothing
    Private _preSizeLabel As Label = Nothing          'ADD 2016/02/26
    Private _JgRenSizeLabel As Label = Nothing          'ADD 2016/02/29
    Private _comboChg As Boolean = False
    Private _combKeyDwn As Boolean = False   'ADD 2016/04/05
    ''' <summary>
    ''' Both start at -1, the index a ComboBox uses for no selection.
    ''' </summary>
    Private _bkIdxGz As Integer = -1
    Private _bkIdxLq As Integer = -1

#End Region

#Region "Penカラー"
    ''' <summary>
    ''' Fully opaque, with RGB 0, 0, 139.
    ''' </summary>
    Private _normalLineColor As Color = Color.FromArgb(255, 0, 0, 139)
    Private _selectLineColor As Color = Color.Cyan
#End Region
    'bigin 分岐配管選択画像
    Private _selectBranchBox As PictureBox
    Private WithEvents _selectBranch As Button
    Private WithEvents _selectTees As Button
    Private _afterScroll As Boolean = False
    'end

    'キー入力用
    Private WithEvents _disCombo As ComboBox = Nothing
    Private _dsLabel As Label
#Region "独自変数"
    ''' <summary>
    ''' Zero until the constructor reads them from the FloatingWindowBackground resource.
    ''' </summary>
    Private _pipeEditWidth2Way As Integer = 0
    Private _pipeEditWidth3Way As Integer = 0
    Private _pipeEditHeight As Integer = 0
    Private _3wayInput As Boolean = False
#End Region

#Region "Undo/Redo対応 2014/07/02"
    '変更前値保持
    '伸管ライン全長更新用
    Private _forDeltaLUndoReducer As Belsara.DocumentObjects.Reducer = Nothing
    'メイン配管口径更新用
    Private _forMainUndoReducer As Belsara.DocumentObjects.Reducer = Nothing
#End Region

#Region "コンストラクタ"
    Public Sub New(ByVal root As Root)

        MyBase.New(root)

        ' The colour set is read into a local, changed and assigned back through EnvironmentColors
        ' in one write; Color.Empty gives the paper border no colour.
        Dim col As Belsara.DrawingObjects.SdoEnvironmentColors = _sdo.EnvironmentColors
        col.Background = MarginColor
        col.PaperBorder = Color.Empty
        col.Paper = PaperColor
        _sdo.EnvironmentColors = col

        _sdo.DefaultTextFontHeight = 18.0

        _pipeEditWidth2Way = Belsara.Properties.Resources.FloatingWindowBackground.Width
        _pipeEditHeight = Belsara.Properties.Resources.FloatingWindowBackground.Height
        ' Both widths come from the one background image, and the 3-way editor is 1.3 times as
        ' wide. The Double product is rounded when it is stored in the Integer field: a 150-pixel
        ' image gives 195, and 155 gives 201.5, which rounds to 202.
        _pipeEditWidth3Way = _pipeEditWidth2Way * 1.3


    End Sub
#End Region

#Region "プロパティ"

    ''' <summary>
    ''' Starts as Normal, but nothing is applied to the page until the setter runs.
    ''' </summary>
    Private _sdoWrapperActionMode As SdoWrapperActionModeKeys = SdoWrapperActionModeKeys.Normal

    Public Property SdoWrapperActionMode() As SPGDSSdoWrapper.SdoWrapperActionModeKeys

        Get
            Return _sdoWrapperActionMode
        End Get

        Set(ByVal value As SPGDSSdoWrapper.SdoWrapperActionModeKeys)
            ' The field is stored before the cases run, so the getter already reports the new mode
            ' while the page is being changed.
            _sdoWrapperActionMode = value

            Select Case _sdoWrapperActionMode
                Case SdoWrapperActionModeKeys.Normal
                    ' Only Normal resets the page's ActionMode to 選択 and sets WindowEnterFocus;
                    ' the other modes leave the page's action mode as it was.
                    _sdoActivePage.ActionMode = Belsara.DrawingObjects.SdoActionModes.選択
                    ' The 高低差ライン用 layer is shown only in 高低差入力. Normal, 配管長入力, 配管径入力 and 分岐管選択
                    ' hide it, and the text, valve and link modes leave it as it is.
                    _sdoActivePage.Layers(ConstKeys.LayerKeys.高低差ライン用).Visible = False   'ADD 2015/05/15
                    _sdoActivePage.WindowEnterFocus = True                                      'キャンバスをアクティブにするかどうか
                    ' DefaultCursor is set through the SdoConstants type rather than through the
                    ' page, so it is not held per page.
                    Belsara.DrawingObjects.SdoConstants.DefaultCursor = Cursors.Default
                    RaiseEvent RefreshStatusMessage("")         'ADD 2016/06/07
                Case SdoWrapperActionModeKeys.配管長入力
                    _sdoActivePage.Layers(ConstKeys.LayerKeys.高低差ライン用).Visible = False   'ADD 2015/05/15
                    ' The tube-related modes choose input mode 冷媒配管 and リンク入力 chooses 操作配線; テキスト入力
                    ' and 高低差入力 leave the input mode unchanged.
                    InputMode = Talvato.SpgGlobalModule.InputModeTypes.冷媒配管
                    Belsara.DrawingObjects.SdoConstants.DefaultCursor = Cursors.Default
                    RaiseEvent RefreshStatusMessage(_root.TextManager.GetText(TextResourceKeys.MSG_編集モード関連, TextIndexKeys.DEFAULT_MODE_STATUS_BAR))
                Case SdoWrapperActionModeKeys.高低差入力
                    _sdoActivePage.Layers(ConstKeys.LayerKeys.高低差ライン用).Visible = True   'ADD 2015/05/15
                    Belsara.DrawingObjects.SdoConstants.DefaultCursor = Cursors.Default
                    RaiseEvent RefreshStatusMessage(_root.TextManager.GetText(TextResourceKeys.MSG_編集モード関連, TextIndexKeys.DIFF_ALTITUDE_STATUS_BAR))
                Case SdoWrapperActionModeKeys.テキスト入力
                    ' Text input changes only the cursor and the status text.
                    Belsara.DrawingObjects.SdoConstants.DefaultCursor = Cursors.Default
                    RaiseEvent RefreshStatusMessage(_root.TextManager.GetText(TextResourceKeys.MSG_編集モード関連, TextIndexKeys.INPUT_MODE_STATUS_BAR))
                Case SdoWrapperActionModeKeys.ボールバルブ入力
                    InputMode = Talvato.SpgGlobalModule.InputModeTypes.冷媒配管
                    Belsara.DrawingObjects.SdoConstants.DefaultCursor = SpgCursors.ModeBallvalveCursor
                    RaiseEvent RefreshStatusMessage(_root.TextManager.GetText(TextResourceKeys.MSG_編集モード関連, TextIndexKeys.BALL_VALVE_INPUT_STATUS_BAR))
                Case SdoWrapperActionModeKeys.ガス管弁キット入力
                    InputMode = Talvato.SpgGlobalModule.InputModeTypes.冷媒配管
                    Belsara.DrawingObjects.SdoConstants.DefaultCursor = SpgCursors.ModeRAPvalveCursor
                    RaiseEvent RefreshStatusMessage(_root.TextManager.GetText(TextResourceKeys.MSG_編集モード関連, TextIndexKeys.RAP_VALVE_INPUT_STATUS_BAR))
                Case SdoWrapperActionModeKeys.EEEバルブ入力
                    InputMode = Talvato.SpgGlobalModule.InputModeTypes.冷媒配管
                    Belsara.DrawingObjects.SdoConstants.DefaultCursor = SpgCursors.ModeEEEvalveCursor
                    RaiseEvent RefreshStatusMessage(_root.TextManager.GetText(TextResourceKeys.MSG_編集モード関連, TextIndexKeys.EEE_VALVE_INPUT_STATUS_BAR))
                Case SdoWrapperActionModeKeys.リンク入力

                    'ADD 2014/02/27
                    InputMode = Talvato.SpgGlobalModule.InputModeTypes.操作配線
                    Belsara.DrawingObjects.SdoConstants.DefaultCursor = SpgCursors.ModeLinkCursor
                    RaiseEvent RefreshStatusMessage(_root.TextManager.GetText(TextResourceKeys.MSG_編集モード関連, TextIndexKeys.LINK_INPUT_STATUS_BAR))
                Case SdoWrapperActionModeKeys.配管径入力
                    _sdoActivePage.Layers(ConstKeys.LayerKeys.高低差ライン用).Visible = False   'ADD 2015/05/15
                    InputMode = Talvato.SpgGlobalModule.InputModeTypes.冷媒配管
                    Belsara.DrawingObjects.SdoConstants.DefaultCursor = Cursors.Default
                    ' This mode and 分岐管選択 show fixed text, while the other modes take their
                    ' message from TextManager.
                    RaiseEvent RefreshStatusMessage("サイズ(径)を入力する配管をクリックしてください。")         'ADD 2016/06/07

                Case SdoWrapperActionModeKeys.分岐管選択
                    _sdoActivePage.Layers(ConstKeys.LayerKeys.高低差ライン用).Visible = False   'ADD 2015/05/15
                    InputMode = Talvato.SpgGlobalModule.InputModeTypes.冷媒配管
                    Belsara.DrawingObjects.SdoConstants.DefaultCursor = Cursors.Default
                    RaiseEvent RefreshStatusMessage("変更する分岐管にマウスを合わせてください。")         'ADD 2016/06/07
            End Select

        End Set

    End Property

    ''' <summary>
    ''' 分岐関連の再計算を有効にする
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Sub SetRefreshFlg_Branch(Optional value As Boolean = True)
        ' With the Optional True, a bare call requests the recalculation and passing False
        ' withdraws it; the single-flag setters below work the same way.
        _refreshBranch = value
    End Sub

    Public Sub SetRefreshFlg_Connection(Optional value As Boolean = True)
        _refreshConnection = value
    End Sub

    Public Sub SetRefreshFlg_AutoRAPValve(Optional value As Boolean = True)
        _refreshAutoRAPValve = value
    End Sub

    Public Sub SetRefreshFlg_ModelNumber(Optional value As Boolean = True)
        _refreshModelName = value
    End Sub

    Public Sub SetRefreshFlg_Accessories(Optional value As Boolean = True)
        _refreshGenerateAccessories = value
    End Sub

    Public Sub SetRefreshFlg_Result(Optional value As Boolean = True)
        _refreshResult = value
    End Sub

    Public Sub SetRefreshFlg_ErrorList(Optional value As Boolean = True)
        _refreshErrorList = value
    End Sub

    Public Sub SetRefreshFlg_CleanlessPipingKit(Optional value As Boolean = True)
        _refreshCleanlessPipingKit = value
    End Sub

    Public Sub SetRefreshFlg_All(Optional value As Boolean = True)
        ' Seven flags take value. _refreshHRBoxConnectTube, _refreshDeltaLSizeUp,
        ' _refreshIndoorUnitValueSizeUp and _refreshMainTubeSizeUp are left untouched.
        _refreshBranch = value
        _refreshConnection = value
        _refreshModelName = value
        _refreshGenerateAccessories = value
        _refreshErrorList = value

        _refreshResult = value
        ' _refreshAutoRAPValve is always set False here, whatever value is, so
        ' SetRefreshFlg_All(True) never requests it; SetRefreshFlg_AutoRAPValve sets it on its
        ' own.
        _refreshAutoRAPValve = False
        _refreshCleanlessPipingKit = value

    End Sub

#End Region

#Region "デバッグプロパティ"

#End Region

#Region "提供メソッド"

    '新規ページ追加（追加前に_sdo本体に対象ファイルのpageを追加している前提）
    Public Overrides Function AddSdoPage(ByVal ts As Belsara.DocumentObjects.TubingSystem, ByVal container As Control, Optional ByVal initializeCancel As Boolean = False) As Belsara.DrawingObjects.SdoPage
        ' The page is keyed by ts.Key, and Tag keeps the TubingSystem, so handlers can get the
        ' system back from a page.
        ' While another document is being replaced its page may still hold the key; the new page
        ' then takes the next free key.
        Dim page As Belsara.DrawingObjects.SdoPage = If(_sdo.Pages.Contains(ts.Key), _sdo.Pages.Add(ts.Text), _sdo.Pages.Add(ts.Key, ts.Text))
        page.Tag = ts
        page.OwnerContainer = container
        '自動図面描画     /13/07/08 追加
        If initializeCancel = False Then
            ' With initializeCancel True the page is returned without InitializeSdoPage having run
            ' on it.
            InitializeSdoPage(page)
        End If

        Return page

    End Function

    ''' <summary>
    ''' 画像シェイプを追加する（画像はImageManagerのキーで指定、大きさはRefreshImageShapeImageと同じ）
    ''' </summary>
    Public Function SpgAddSdoImageShape(ByVal shapes As Belsara.DrawingObjects.SdoShapes, ByVal pin As Belsara.DrawingObjects.SdoPoint, ByVal imageKey As String, ByVal type As ObjectTypeKeys, ByVal layer As ReservedLayerKeys) As Belsara.DrawingObjects.SdoImageShape
        Dim shape As Belsara.DrawingObjects.SdoImageShape = shapes.AddImage(pin, _root.ImageManager.GetImage(imageKey), layer)
        ' CenterMiddle puts Pin at the image centre, and the offsets below rely on this: each
        ' connect point is Pin plus or minus half the width or height.
        shape.PinType = Belsara.DrawingObjects.SdoShapePinTypes.CenterMiddle
        RefreshImageShapeImage(shape, imageKey)
        If type = ObjectTypeKeys.トリプル Then
            ' TripleFunctionPointKeys: the inlet (0) mid-side where the key points, the outlets
            ' (1 to 3) along the opposite side, in ascending X or Y.
            Dim w As Double = shape.Width / 2, h As Double = shape.Height / 2
            Dim ends As Double(,)
            Select Case imageKey
                Case "triple_top" : ends = {{0, h}, {-w, -h}, {0, -h}, {w, -h}}
                Case "triple_bottom" : ends = {{0, -h}, {-w, h}, {0, h}, {w, h}}
                Case "triple_right" : ends = {{w, 0}, {-w, -h}, {-w, 0}, {-w, h}}
                Case Else : ends = {{-w, 0}, {w, -h}, {w, 0}, {w, h}}
            End Select
            ' Clearing first leaves only these four points, added in this order, so their indices
            ' match the TripleFunctionPointKeys order.
            shape.FunctionPoints.Clear()
            For i As Integer = 0 To 3
                shape.FunctionPoints.Add(Belsara.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, shape.Pin.X + ends(i, 0), shape.Pin.Y + ends(i, 1), 0, False, "")
            Next
            shape.Refresh()
        ElseIf type = ObjectTypeKeys.ヘッダー Then
            ' HeaderJointFunctionPointKeys: the inlets (0, 1) mid-left and mid-top, the outlets (2
            ' on) along the bottom, 20 apart in ascending X: four for a single header, eight for
            ' a double.
            Dim outlets As Integer = If(imageKey = "header_double", 8, 4)
            shape.FunctionPoints.Clear()
            shape.FunctionPoints.Add(Belsara.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, shape.Pin.X - shape.Width / 2, shape.Pin.Y, 0, False, "")
            shape.FunctionPoints.Add(Belsara.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, shape.Pin.X, shape.Pin.Y + shape.Height / 2, 0, False, "")
            For i As Integer = 0 To outlets - 1
                ' (2i - outlets + 1) * 10 centres the outlets on Pin. Four outlets give X offsets
                ' of -30, -10, 10 and 30, and eight give -70 to 70 in steps of 20. The spread
                ' depends only on this spacing, not on the image width.
                shape.FunctionPoints.Add(Belsara.DrawingObjects.SdoFunctionPointTypes.ConnectPoint, shape.Pin.X + (2 * i - outlets + 1) * 10, shape.Pin.Y - shape.Height / 2, 0, False, "")
            Next
            shape.Refresh()
        End If
        Return shape
    End Function

    ''' <summary>
    ''' 画像シェイプを大きさと画像を指定して追加する
    ''' </summary>
    Public Function SpgAddSdoImageShape(ByVal shapes As Belsara.DrawingObjects.SdoShapes, ByVal pin As Belsara.DrawingObjects.SdoPoint, ByVal size As Belsara.DrawingObjects.SdoSize, ByVal image As Image, ByVal type As ObjectTypeKeys, ByVal layer As ReservedLayerKeys, ByVal text As String) As Belsara.DrawingObjects.SdoImageShape
        ' This overload sets no function points, whatever type is.
        Dim shape As Belsara.DrawingObjects.SdoImageShape = shapes.AddImage(pin, size, image, layer)
        shape.PinType = Belsara.DrawingObjects.SdoShapePinTypes.CenterMiddle
        shape.Refresh()
        Return shape
    End Function

    ''' <summary>
    ''' 入力モードに応じたポリラインを追加する
    ''' </summary>
    Public Function SpgAddSdoPolylineShape(ByVal shapes As Belsara.DrawingObjects.SdoShapes, ByVal mode As InputModeTypes, ByVal type As Integer) As Belsara.DrawingObjects.SdoPolylineShape
        Dim shape As Belsara.DrawingObjects.SdoPolylineShape = shapes.AddRightAnglePolylineShape()
        InitializeSpgSdoPolylineShape(shape, mode, type)
        ' Like a drawn line (ShapeAdding), the line gets the tube or wire of its input mode.
        Select Case If(mode = InputModeTypes.None, _inputMode, mode)
            Case InputModeTypes.冷媒配管
                AddTubeByShape(shape)
            Case InputModeTypes.操作配線
                AddControlWireByShape(shape)
            Case InputModeTypes.電源配線
                AddPowerSupplyWireByShape(shape)
        End Select
        Return shape
    End Function

    ''' <summary>
    ''' 線のレイヤー・色・太さを入力モードに合わせる（Noneは現在の入力モード）。
    ''' typeは冷媒配管ではTubeTypes、電源配線ではPowerWireTypeKeys。
    ''' </summary>
    Public Sub InitializeSpgSdoPolylineShape(ByVal shape As Belsara.DrawingObjects.SdoShape, ByVal mode As InputModeTypes, Optional ByVal type As Integer = 0)
        ' mode is ByVal, so this replacement stays local to the call.
        If mode = InputModeTypes.None Then mode = _inputMode
        Select Case mode
            Case InputModeTypes.冷媒配管
                shape.LayerKey = ReservedLayerKeys.RefrigerantTubing
                ' Any type other than TubeTypes._3Way, including the default 0 unless that is
                ' _3Way, gets RefrigerantTube_2way; power wires likewise use the single colour
                ' only for 単相.
                shape.LineColor = If(type = TubeTypes._3Way, RefrigerantTube_3way, RefrigerantTube_2way)
                shape.LineWidth = 3
            Case InputModeTypes.操作配線
                shape.LayerKey = ReservedLayerKeys.ControlWiring
                shape.LineColor = ControlWire
                shape.LineWidth = 1
            Case InputModeTypes.電源配線
                shape.LayerKey = ReservedLayerKeys.PowerSupplyWiring
                shape.LineColor = If(type = PowerWireTypeKeys.単相, PowerSupplyWire_Single, PowerSupplyWire_Multiple)
                shape.LineWidth = 1
        End Select
        ' For a mode with no case, the shape keeps its layer, colour and width but is still
        ' refreshed.
        shape.Refresh()
    End Sub

    Public Sub InitializeSpgSdoLineShape(ByVal shape As Belsara.DrawingObjects.SdoShape, ByVal mode As InputModeTypes, Optional ByVal type As Integer = 0)
        ' Delegates unchanged, so lines and polylines of the same mode are styled alike.
        InitializeSpgSdoPolylineShape(shape, mode, type)
    End Sub

    ''' <summary>
    ''' 点を含むブロック（200×200）の中心点を返す
    ''' </summary>
    Public Function GetBlockCenter(ByVal p As Belsara.DrawingObjects.SdoPoint) As Belsara.DrawingObjects.SdoPoint
        ' Blocks are 200 wide and start at multiples of 200, with Floor so that negatives go down.
        ' For example, (250, -30) gives Floor 1 and -1, which yields the centre (300, -100).
        Return New Belsara.DrawingObjects.SdoPoint(Math.Floor(p.X / 200) * 200 + 100, Math.Floor(p.Y / 200) * 200 + 100)
    End Function

#End Region


End Class
