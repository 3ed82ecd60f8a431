' Draws refrigerant piping for one tubing system. Create clears the system's tube objects,
' measures bounding rectangles of the outdoor, indoor and ice thermal storage units, picks a
' layout pattern from unit counts, the outdoor-unit division and the group key, and then calls one
' pattern routine. The rectangles, Y offsets and destination coordinates that Create stores in
' fields are read by those routines, so Create must run before any of them. The routines build
' Tube objects tied to right-angle polylines that start at unit pins, with stubs about 100 below
' outdoor pins and 100 above indoor pins, joined by horizontal headers and vertical risers.
' HeaderJointAutoTubing stands apart: it works from the page selection to reroute indoor units to
' one header joint.
Imports Talvato.SpgGlobalModule
Imports Belsara.DrawingObjects

Namespace DocumentObjects
''' <summary>
''' 自動配管クラス。
''' </summary>
Partial Friend Class AutoTubing
    ''' <summary>
    ''' Supplies the main window's drawing wrapper, the text manager used for every warning message
    ''' and the image manager used for the reducer picture.
    ''' </summary>
    Private _root As Root
    ''' <summary>
    ''' The system being piped: its unit collections are read, and its Tubes, SolenoidValves,
    ''' Reducers and TripleBranches collections and its page receive every new object.
    ''' </summary>
    Private _ts As TubingSystem
    ''' <summary>
    ''' Subtracted from indoor stub ends (pin Y + 100 - offset). It is 40 by default, so a stub from
    ''' a pin at Y 300 ends at 360; Create sets it to 0 for 3-way models.
    ''' </summary>
    Protected _iuOffsetY As Double
    ''' <summary>
    ''' Added to outdoor stub ends (pin Y - 100 + offset) and to rows drawn at the outdoor range
    ''' bottom. It is 0 by default and 40 for 3-way models, so a pin at Y 900 stubs down to 840
    ''' instead of 800.
    ''' </summary>
    Protected _ouOffsetY As Double
    ''' <summary>
    ''' The constructor sets this to 0; SuperWMultiIceAutoTubing adds it to the ice storage stub
    ''' rows and to the ice storage Bottom row.
    ''' </summary>
    Protected _itsuOffsetY As Double
    ''' <summary>
    ''' Create sets this to the smaller of the outdoor and indoor range Left edges, e.g. 120 when
    ''' the outdoor range starts at 300 and the indoor range at 120. BasicAutoTubing ends its
    ''' headers and draws its risers at this X when the ranges overlap.
    ''' </summary>
    Protected _ouDestX As Double
    ''' <summary>
    ''' Outdoor range Bottom plus _ouOffsetY. BasicAutoTubing checks whether it falls between the
    ''' lowest and highest indoor rows to choose between two risers and one.
    ''' </summary>
    Protected _ouDestY As Double
    ''' <summary>
    ''' Copied from _ouDestX in Create, so in the overlapping basic layout the indoor headers and
    ''' the outdoor headers end on the same vertical.
    ''' </summary>
    Protected _iuDestX As Double
    ''' <summary>
    ''' Union of the outdoor units' block rectangles, filled in Create; Top holds the largest Y and
    ''' Bottom the smallest.
    ''' </summary>
    Protected _ouRangeRect As SdoRectangle
    ''' <summary>
    ''' Union of the indoor units' block rectangles. Several routines read Top as the indoor edge
    ''' facing the outdoor units, and Left and Right as trunk columns.
    ''' </summary>
    Protected _iuRangeRect As SdoRectangle
    ''' <summary>
    ''' Union of the ice storage units' block rectangles. With no such units it keeps the
    ''' constructor's start values; the two ice routines read it only after their count checks pass.
    ''' </summary>
    Protected _itsuRangeRect As SdoRectangle

    ''' <summary>
    ''' 自動配管の対象系統を指定して生成する。
    ''' </summary>
    Public Sub New(ByVal root As Root, ByVal ts As TubingSystem)
        _root = root
        _ts = ts
        ' 2WAY機種の室内側は立上りを40短くする（3WAY機種はCreateで室外側を40シフトする）
        _iuOffsetY = 40
        _ouOffsetY = 0
        _itsuOffsetY = 0
        ' Create widens each rectangle from these values (Top the larger Y, Bottom the smaller).
        _ouRangeRect = New SdoRectangle(Double.MaxValue, 0, 0, Double.MaxValue)
        _iuRangeRect = New SdoRectangle(Double.MaxValue, 0, 0, Double.MaxValue)
        _itsuRangeRect = New SdoRectangle(Double.MaxValue, 0, 0, Double.MaxValue)
    End Sub

#Region "自動配管パターン種類"
    ''' <summary>
    ''' 自動配管パターン種類を定義するEnum
    ''' </summary>
    Protected Enum AutoTubingMode
        ''' <summary>
        ''' Basic is the fallback that Create keeps when no rule picks another pattern. Each member
        ''' maps to exactly one routine in Create's final Select Case.
        ''' </summary>
        Basic = 0
        Triple
        DoubleTwin
        EcoIce
        SuperWMultiIce
        GHPTwin
        GHPDualTwin
        PACFloorDuct_1Line
        PACFloorDuct_2Line
    End Enum
#End Region

    ''' <summary>
    ''' 指定の条件で自動配管を行う
    ''' </summary>
    Public Function Create() As Boolean

        ' 自動配管パターン
        Dim mode As AutoTubingMode = AutoTubingMode.Basic

        ' 既存の配管図形削除
        _ts.ClearTubingObjects()

        ' 室外ユニット区分がｾｯﾄされていない場合エラー
        If _ts.OutdoorUnitDivision Is Nothing Then
            ' This False is returned after the existing tube objects have already been cleared, so
            ' a failed call leaves the system without its previous piping.
            Return False
        End If

        ' Both counts must be nonzero, because routines such as TripleAutoTubing and
        ' GHPTwinAutoTubing read ItemAt(0) without checking the count again.
        If _ts.OutdoorUnits.Count = 0 Or _ts.IndoorUnits.Count = 0 Then
            Return False
        End If

        '3WAY機種の場合は自動配管をシフト
        If _ts.OutdoorUnitDivision.Is3way Then
            ' For 3-way models the 40 offset moves from the indoor side to the outdoor side:
            ' indoor stubs run the full 100 up, and outdoor stubs stop 60 below the pin.
            ' BasicAutoTubing places a solenoid valve 40 below each indoor stub end.
            _iuOffsetY = 0
            _ouOffsetY = 40
        End If

        ' パターン識別
        If _ts.OutdoorUnitDivision.AllowTriple And _ts.OutdoorUnits.Count = 1 And _ts.IndoorUnits.Count = 3 Then
            ' Triple and DoubleTwin are tested before the group key. A division that allows triple
            ' branches, with one outdoor unit and three or four indoor units, therefore uses them
            ' whatever its group key is.
            mode = AutoTubingMode.Triple
        ElseIf _ts.OutdoorUnitDivision.AllowTriple And _ts.OutdoorUnits.Count = 1 And _ts.IndoorUnits.Count = 4 Then
            mode = AutoTubingMode.DoubleTwin
        Else
            ' Group keys that are not listed, or listed keys whose outdoor count does not match,
            ' leave the mode at Basic; e.g. a key from the first case with three outdoor units is
            ' piped with the basic pattern.
            Select Case _ts.GroupKey
                Case OutdoorUnitGroupKeys.GHP_M1ダクト32_40馬力, OutdoorUnitGroupKeys.GHP_M1ダクト40馬力, OutdoorUnitGroupKeys.GHP_マルチ_リニューアル32HP
                    If _ts.OutdoorUnits.Count = 2 Then mode = AutoTubingMode.GHPTwin
                Case OutdoorUnitGroupKeys.GHP_M1_Wマルチ60馬力, OutdoorUnitGroupKeys.GHP_Wマルチ_リニューアル60HP
                    If _ts.OutdoorUnits.Count = 4 Then mode = AutoTubingMode.GHPDualTwin
                Case OutdoorUnitGroupKeys.PAC_B形氷蓄熱エコアイス別置
                    ' EcoIce and SuperWMultiIce are chosen without count checks here; their
                    ' routines check the outdoor and ice storage counts themselves and show a
                    ' warning instead of drawing.
                    mode = AutoTubingMode.EcoIce
                Case OutdoorUnitGroupKeys.PAC_B形スーパーWマルチ氷蓄熱
                    mode = AutoTubingMode.SuperWMultiIce
                Case OutdoorUnitGroupKeys.GHP_T1大容量, OutdoorUnitGroupKeys.GHP_T1大容量_リニューアル,
                        OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_大容量, OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_大容量ダクト_リニューアル,
                        OutdoorUnitGroupKeys.GHP_T2大容量, OutdoorUnitGroupKeys.GHP_T2大容量_リニューアル, OutdoorUnitGroupKeys.GHP_U1大容量, OutdoorUnitGroupKeys.GHP_U1大容量_リニューアル, OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量, OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量_リニューアル
                    ' For the large-capacity GHP groups, two outdoor units give a twin layout,
                    ' four give a dual twin, and any other count stays Basic.
                    If _ts.OutdoorUnits.Count = 2 Then
                        mode = AutoTubingMode.GHPTwin
                    ElseIf _ts.OutdoorUnits.Count = 4 Then
                        mode = AutoTubingMode.GHPDualTwin
                    End If
                Case OutdoorUnitGroupKeys.PAC_UX4_設備用, OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル
                    ' 設定された室外ユニットのサイズで配管系統数を判定する
                    If _ts.SetOutdoorUnit IsNot Nothing Then
                        Select Case _ts.SetOutdoorUnit.UnitSize
                            Case 850, 1120, 1400
                                mode = AutoTubingMode.PACFloorDuct_1Line

                            Case 1600
                                mode = AutoTubingMode.PACFloorDuct_2Line
                        End Select
                    End If
            End Select
        End If

        ' 室外と室内の範囲矩形を求める
        For Each ou As OutdoorUnit In _ts.OutdoorUnits
            ' Each outdoor unit's block rectangle around its pin widens _ouRangeRect: Left and
            ' Bottom keep the minimum, and Right and Top keep the maximum.
            Dim b1 As SdoRectangle = GetBlockRect(ou.Shape.Pin)

            ' 左上座標の更新 
            If _ouRangeRect.Left > b1.Left Then _ouRangeRect.Left = b1.Left
            If _ouRangeRect.Top < b1.Top Then _ouRangeRect.Top = b1.Top

            ' 右下座標の更新 
            If _ouRangeRect.Right < b1.Right Then _ouRangeRect.Right = b1.Right
            If _ouRangeRect.Bottom > b1.Bottom Then _ouRangeRect.Bottom = b1.Bottom
        Next

        ' Indoor units are widened into _iuRangeRect in the same way.
        For Each iu As IndoorUnit In _ts.IndoorUnits
            Dim b1 As SdoRectangle = GetBlockRect(iu.Shape.Pin)

            ' 左上座標の更新 
            If _iuRangeRect.Left > b1.Left Then _iuRangeRect.Left = b1.Left
            If _iuRangeRect.Top < b1.Top Then _iuRangeRect.Top = b1.Top

            ' 右下座標の更新 
            If _iuRangeRect.Right < b1.Right Then _iuRangeRect.Right = b1.Right
            If _iuRangeRect.Bottom > b1.Bottom Then _iuRangeRect.Bottom = b1.Bottom
        Next

        ' Ice storage units are widened into _itsuRangeRect in the same way; an empty collection
        ' leaves that rectangle untouched.
        For Each itsu As IceThermalStorageUnit In _ts.IceThermalStorageUnits
            Dim b1 As SdoRectangle = GetBlockRect(itsu.Shape.Pin)

            ' 左上座標の更新 
            If _itsuRangeRect.Left > b1.Left Then _itsuRangeRect.Left = b1.Left
            If _itsuRangeRect.Top < b1.Top Then _itsuRangeRect.Top = b1.Top

            ' 右下座標の更新 
            If _itsuRangeRect.Right < b1.Right Then _itsuRangeRect.Right = b1.Right
            If _itsuRangeRect.Bottom > b1.Bottom Then _itsuRangeRect.Bottom = b1.Bottom
        Next

        ' 自動配管の終点を決定
        ' 左、縦部分
        If _ouRangeRect.Left < _iuRangeRect.Left Then
            ' _ouDestX becomes the leftmost Left edge of the outdoor and indoor ranges; e.g. an
            ' outdoor Left of 300 and an indoor Left of 120 give 120.
            _ouDestX = _ouRangeRect.Left
        Else
            _ouDestX = _iuRangeRect.Left
        End If
        _iuDestX = _ouDestX
        ' Example: an outdoor Bottom of 800 gives _ouDestY 800 on 2-way models and 840 on 3-way
        ' models.
        _ouDestY = _ouRangeRect.Bottom + _ouOffsetY

        ' 各パターンの自動配管実行
        Select Case mode
            Case AutoTubingMode.Basic
                BasicAutoTubing()
            Case AutoTubingMode.Triple
                TripleAutoTubing()
            Case AutoTubingMode.DoubleTwin
                DoubleTwinAutoTubing()
            Case AutoTubingMode.EcoIce
                EcoIceAutoTubing()
            Case AutoTubingMode.SuperWMultiIce
                SuperWMultiIceAutoTubing()
            Case AutoTubingMode.GHPTwin
                GHPTwinAutoTubing()
            Case AutoTubingMode.GHPDualTwin
                GHPDualTwinAutoTubing()
            Case AutoTubingMode.PACFloorDuct_1Line
                PACFloorDuct_1Line_AutoTubing()
            Case AutoTubingMode.PACFloorDuct_2Line
                PACFloorDuct_2Line_AutoTubing()

        End Select

        ' True only means that a pattern routine was called; that routine may have shown a warning
        ' and drawn nothing.
        Return True
    End Function


#Region "基本配管パターンの自動配管"
    ''' <summary>
    ''' 基本配管パターンの自動配管を行う
    ''' </summary>
    Protected Sub BasicAutoTubing()
        Dim i As Integer = 0
        Dim p1 As SdoPoint
        Dim tubeShape As SdoPolylineShape
        ' Maps each stub row's Y to one X: the stub farthest from where that row's header must
        ' end, so a single header from that X passes every stub on the row. SortedList keeps the
        ' rows in ascending Y, so Keys(0) is the lowest row and Keys(Count - 1) the highest.
        Dim vs As New SortedList(Of Double, Double)
        Dim t As Tube
        Dim windowMsg As String
        Dim iuIsLeft As Boolean
        Dim st_x As Double

        ' 室外ユニットの範囲の高さが大きすぎる場合
        If _ouRangeRect.Top - _ouRangeRect.Bottom > 200 Then
            windowMsg = _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 20)
            windowMsg = windowMsg & vbCrLf & _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 30)

            MessageBox.Show(windowMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        Else

            ' 室外と室内の範囲がＸ方向に重なっていない場合
            If _ouRangeRect.Left >= _iuRangeRect.Right Or _ouRangeRect.Right <= _iuRangeRect.Left Then

                ' 室内と室外の中心を比較
                If (_ouRangeRect.Left + _ouRangeRect.Right) / 2 > (_iuRangeRect.Left + _iuRangeRect.Right) / 2 Then
                    iuIsLeft = False
                    st_x = _iuRangeRect.Right
                Else
                    iuIsLeft = True
                    st_x = _iuRangeRect.Left
                End If

                ' In this branch the outdoor and indoor rows share vs, so every header runs to
                ' st_x and one trunk joins all of them.
                For Each ou As OutdoorUnit In _ts.OutdoorUnits

                    ' 配管オブジェクト生成
                    t = _ts.Tubes.Add

                    ' 配管図形挿入
                    tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
                    tubeShape.Tag = t
                    t.Shape = tubeShape
                    ' Each tube shape is initialised as refrigerant tubing before any vertices are
                    ' added; the Tube and its shape point to each other through Shape and Tag.
                    _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

                    ' Shapeの座標リストに添付座標追加
                    tubeShape.Vertexes.Add(ou.Shape.Pin)
                    ' Shapeの座標リストに添付座標追加
                    p1 = New SdoPoint(ou.Shape.Pin.X, ou.Shape.Pin.Y - 100 + _ouOffsetY)
                    ' Outdoor stub end is pin Y - 100 + _ouOffsetY; e.g. a pin at (500, 900) on a
                    ' 2-way model gives (500, 800).
                    tubeShape.Vertexes.Add(p1)
                    tubeShape.Refresh()

                    ' 一番小さいＸ座標を格納
                    If Not vs.ContainsKey(p1.Y) Then
                        ' 新規追加
                        vs.Add(p1.Y, p1.X)
                    Else
                        ' With iuIsLeft True the outdoor units lie left of st_x, so the row keeps
                        ' its smallest X; otherwise it keeps the largest.
                        If iuIsLeft Then '室内が左側に存在
                            If p1.X < vs(p1.Y) Then
                                vs(p1.Y) = p1.X
                            End If
                        Else
                            If p1.X > vs(p1.Y) Then
                                vs(p1.Y) = p1.X
                            End If
                        End If

                    End If
                Next

                ' Indoor rows keep the X farthest from st_x in the other direction: the largest
                ' when iuIsLeft is True (st_x is the indoor Left edge), and the smallest
                ' otherwise.
                For Each iu As IndoorUnit In _ts.IndoorUnits
                    Dim b1 As SdoRectangle = GetBlockRect(iu.Shape.Pin)

                    ' 配管オブジェクト生成
                    t = _ts.Tubes.Add

                    ' 配管図形挿入
                    tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
                    tubeShape.Tag = t
                    t.Shape = tubeShape
                    _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

                    ' Shapeの座標リストに添付座標追加
                    tubeShape.Vertexes.Add(iu.Shape.Pin)
                    ' Shapeの座標リストに添付座標追加
                    p1 = New SdoPoint(iu.Shape.Pin.X, iu.Shape.Pin.Y + 100 - _iuOffsetY)
                    ' Indoor stub end is pin Y + 100 - _iuOffsetY; e.g. a pin at (200, 300) on a
                    ' 2-way model gives (200, 360).
                    tubeShape.Vertexes.Add(p1)
                    tubeShape.Refresh()

                    ' 一番小さいＸ座標を格納
                    If Not vs.ContainsKey(p1.Y) Then
                        ' 新規追加
                        vs.Add(p1.Y, p1.X)
                    Else
                        If iuIsLeft Then '室内が左側に存在
                            If p1.X > vs(p1.Y) Then
                                vs(p1.Y) = p1.X
                            End If
                        Else
                            If p1.X < vs(p1.Y) Then
                                vs(p1.Y) = p1.X
                            End If
                        End If

                    End If

                    ' 3WAY機種の場合、電磁弁を追加   '110624
                    If _ts.OutdoorUnitDivision.Is3way = True Then
                        Dim sv As SolenoidValve
                        sv = _ts.SolenoidValves.Add
                        Dim sol As SdoImageShape
                        ' The valve sits 40 below the indoor stub end; with _iuOffsetY at 0 on
                        ' 3-way models, that is pin Y + 60.
                        sol = _root.MainWindow.SdoWrapper.SpgAddSdoImageShape(_ts.SdoPage.Shapes, New SdoPoint(p1.X, p1.Y - 40), "solenoid_valve", ObjectTypeKeys.電磁弁, ReservedLayerKeys.Accessories)
                        sv.Shape = sol
                        sol.Tag = sv
                    End If

                Next


                ' Shapeの座標リストに各座標追加
                For i = 0 To vs.Count - 1

                    ' 配管オブジェクト生成
                    t = _ts.Tubes.Add

                    ' 配管図形挿入
                    tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
                    tubeShape.Tag = t
                    t.Shape = tubeShape
                    _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

                    ' Shapeの座標リストに各座標追加
                    tubeShape.Vertexes.Add(vs.Values(i), vs.Keys(i))
                    ' Each row's header runs from its kept stub X to st_x at that row's Y.
                    tubeShape.Vertexes.Add(st_x, vs.Keys(i))
                    tubeShape.Refresh()
                Next

                ' 縦の配管を追加
                ' 配管オブジェクト生成
                t = _ts.Tubes.Add

                ' 配管図形挿入
                tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
                tubeShape.Tag = t
                t.Shape = tubeShape
                _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

                ' Shapeの座標リストに添付座標追加
                tubeShape.Vertexes.Add(st_x, vs.Keys(0))
                tubeShape.Vertexes.Add(st_x, vs.Keys(vs.Count - 1))
                tubeShape.Refresh()
            Else
                ' Overlapping ranges: outdoor and indoor rows are kept apart, every header runs
                ' left to the shared X in _ouDestX and _iuDestX, and risers connect the indoor
                ' rows to the outdoor bottom.
                For Each ou As OutdoorUnit In _ts.OutdoorUnits

                    ' 配管オブジェクト生成
                    t = _ts.Tubes.Add

                    ' 配管図形挿入
                    tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
                    tubeShape.Tag = t
                    t.Shape = tubeShape
                    _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

                    ' Shapeの座標リストに添付座標追加
                    tubeShape.Vertexes.Add(ou.Shape.Pin)
                    ' Shapeの座標リストに添付座標追加
                    p1 = New SdoPoint(ou.Shape.Pin.X, ou.Shape.Pin.Y - 100 + _ouOffsetY)
                    tubeShape.Vertexes.Add(p1)
                    tubeShape.Refresh()

                    ' 一番大きいＸ座標を格納
                    If Not vs.ContainsKey(p1.Y) Then
                        ' 新規追加
                        vs.Add(p1.Y, p1.X)
                    Else
                        ' The largest X per row is kept because headers run leftwards to _ouDestX,
                        ' which lies at or left of every unit.
                        If p1.X > vs(p1.Y) Then
                            vs(p1.Y) = p1.X
                        End If

                    End If

                Next

                ' Shapeの座標リストに各座標追加
                For i = 0 To vs.Count - 1

                    ' 配管オブジェクト生成
                    t = _ts.Tubes.Add

                    ' 配管図形挿入
                    tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
                    tubeShape.Tag = t
                    t.Shape = tubeShape
                    _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

                    ' Shapeの座標リストに各座標追加
                    tubeShape.Vertexes.Add(vs.Values(i), vs.Keys(i))
                    ' The outdoor header runs from the rightmost stub of the row to _ouDestX.
                    tubeShape.Vertexes.Add(_ouDestX, vs.Keys(i))
                    tubeShape.Refresh()
                Next

                ' Cleared so that the riser range below is computed from indoor rows only.
                vs.Clear()

                For Each iu As IndoorUnit In _ts.IndoorUnits
                    Dim b1 As SdoRectangle = GetBlockRect(iu.Shape.Pin)

                    ' 配管オブジェクト生成
                    t = _ts.Tubes.Add

                    ' 配管図形挿入
                    tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
                    tubeShape.Tag = t
                    t.Shape = tubeShape
                    _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

                    ' Shapeの座標リストに添付座標追加
                    tubeShape.Vertexes.Add(iu.Shape.Pin)
                    ' Shapeの座標リストに添付座標追加
                    p1 = New SdoPoint(iu.Shape.Pin.X, iu.Shape.Pin.Y + 100 - _iuOffsetY)
                    tubeShape.Vertexes.Add(p1)
                    tubeShape.Refresh()

                    ' 一番大きいＸ座標を格納
                    If Not vs.ContainsKey(p1.Y) Then
                        ' 新規追加
                        vs.Add(p1.Y, p1.X)
                    Else
                        ' The largest X is kept again, because indoor headers also run left to
                        ' _iuDestX.
                        If p1.X > vs(p1.Y) Then
                            vs(p1.Y) = p1.X
                        End If

                    End If

                    ' 3WAY機種の場合、電磁弁を追加
                    If _ts.OutdoorUnitDivision.Is3way = True Then
                        Dim sv As SolenoidValve
                        sv = _ts.SolenoidValves.Add
                        Dim sol As SdoImageShape
                        sol = _root.MainWindow.SdoWrapper.SpgAddSdoImageShape(_ts.SdoPage.Shapes, New SdoPoint(p1.X, p1.Y - 40), "solenoid_valve", ObjectTypeKeys.電磁弁, ReservedLayerKeys.Accessories)
                        sv.Shape = sol
                        sol.Tag = sv
                    End If

                Next

                ' Shapeの座標リストに各座標追加
                For i = 0 To vs.Count - 1

                    ' 配管オブジェクト生成
                    t = _ts.Tubes.Add

                    ' 配管図形挿入
                    tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
                    tubeShape.Tag = t
                    t.Shape = tubeShape
                    _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

                    ' Shapeの座標リストに各座標追加
                    tubeShape.Vertexes.Add(vs.Values(i), vs.Keys(i))
                    ' The indoor header ends at _iuDestX, the same X as the outdoor headers.
                    tubeShape.Vertexes.Add(_iuDestX, vs.Keys(i))
                    tubeShape.Refresh()

                Next

                ' 室外ユニット上面座標より上に室内ユニット茗のY座標がある場合
                If _ouDestY >= vs.Keys(0) And _ouDestY <= vs.Keys(vs.Count - 1) Then
                    For j As Integer = 0 To 1
                        ' j = 0 picks the lowest row and j = 1 the highest.
                        i = If(j = 0, 0, vs.Count - 1)

                        ' 配管オブジェクト生成
                        t = _ts.Tubes.Add

                        ' 配管図形挿入
                        tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
                        tubeShape.Tag = t
                        t.Shape = tubeShape
                        _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

                        ' 室外ユニットのＹ座標まで延長
                        tubeShape.Vertexes.Add(_iuDestX, vs.Keys(i))
                        ' _ouRangeRect.Bottom + _ouOffsetY is the same value as _ouDestY.
                        tubeShape.Vertexes.Add(_iuDestX, _ouRangeRect.Bottom + _ouOffsetY)

                        ' 室内ユニットと室外ユニットのＸがオフセットしている場合
                        If _iuRangeRect.Left <> _ouDestX Then
                            ' 室外ユニットのＸ座標までシフト
                            tubeShape.Vertexes.Add(_ouDestX, _ouRangeRect.Bottom + _ouOffsetY)
                        End If

                        tubeShape.Refresh()
                    Next
                Else
                    ' Otherwise one riser starts from the row farthest from the outdoor units, so
                    ' it crosses every indoor header: the highest row when the outdoor Bottom lies
                    ' below the lowest row, and the lowest row in other cases. Example: rows at
                    ' 360 and 560 with an outdoor Bottom of 800 start at 360 and rise to 800.
                    i = 0
                    If _ouRangeRect.Bottom < vs.Keys(i) Then i = vs.Count - 1
                    ' 配管オブジェクト生成
                    t = _ts.Tubes.Add

                    ' 配管図形挿入
                    tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
                    tubeShape.Tag = t
                    t.Shape = tubeShape
                    _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

                    ' 室外ユニットのＹ座標まで延長
                    tubeShape.Vertexes.Add(_iuDestX, vs.Keys(i))
                    tubeShape.Vertexes.Add(_iuDestX, _ouRangeRect.Bottom + _ouOffsetY)

                    ' 室内ユニットと室外ユニットのＸがオフセットしている場合
                    If _iuRangeRect.Left <> _ouDestX Then
                        ' 室外ユニットのＸ座標までシフト
                        tubeShape.Vertexes.Add(_ouDestX, _ouRangeRect.Bottom + _ouOffsetY)
                    End If

                    tubeShape.Refresh()
                End If
            End If

        End If


        ' Runs after either branch. For every outdoor unit whose Master has a positive
        ' ReducerGasPipeSize, a 15 by 15 reducer image is placed 30 below the pin and linked to a
        ' new Reducer in both directions.
        If _ts.OutdoorUnitDivision.AutoCreationReducer = True Then
            Dim red As Reducer
            For Each ou As OutdoorUnit In _ts.OutdoorUnits
                If ou.Master IsNot Nothing Then
                    If ou.Master.ReducerGasPipeSize > 0 Then
                        ' レデューサーオブジェクト生成
                        red = _ts.Reducers.Add

                        ' レデューサー図形挿入
                        Dim sf3 As SdoPoint = New SdoPoint(ou.Shape.Pin.X, ou.Shape.Pin.Y - 30)

                        Dim reduc = _root.MainWindow.SdoWrapper.SpgAddSdoImageShape(_ts.SdoPage.Shapes, sf3,
                                                                                    New SdoSize(15, 15),
                                                                                    _root.ImageManager.GetImage("reducer_top"), ObjectTypeKeys.レデューサー, ReservedLayerKeys.Accessories, "")

                        red.Shape = reduc
                        reduc.Tag = red
                        reduc.Refresh()
                    End If
                End If
            Next
        End If

    End Sub
#End Region

#Region "三分岐機器の自動配管"

    ''' <summary>
    ''' トリプル配管パターンの自動配管を行う
    ''' </summary>
    Protected Sub TripleAutoTubing()
        ' Keyed by pin X so the values come out in ascending X. A unit that shares another unit's
        ' X is skipped, which lowers us.Count and triggers the count warning below.
        Dim us As New SortedList(Of Double, IndoorUnit)
        Dim w1 As String

        ' 室内ユニットをＸ座標の昇順でソート
        For Each iu As IndoorUnit In _ts.IndoorUnits
            If Not us.ContainsKey(iu.Shape.Pin.X) Then
                us.Add(iu.Shape.Pin.X, iu)
            End If
        Next

        w1 = ""


        ' エラーメッセージ送出
        If _iuRangeRect.Top > _ouRangeRect.Bottom Then
            w1 = _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 22)
        ElseIf us.Count < 3 Then
            w1 = _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 23)
        End If

        If w1.Length > 0 Then
            w1 = w1 + vbCrLf + _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 30)
            MessageBox.Show(w1, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim o1 As OutdoorUnit
        Dim bt As TripleBranch
        Dim branchShape As SdoImageShape
        Dim pointD As SdoPoint
        Dim tubeShape As SdoPolylineShape
        Dim t As Tube

        ' Create selects Triple only with one outdoor unit, so ItemAt(0) is that unit.
        o1 = _ts.OutdoorUnits.ItemAt(0)

        ' 三分岐オブジェクト生成
        bt = _ts.TripleBranches.Add

        branchShape = Nothing

        '室内と室外の位置関係から、トリプルの場所を決める
        If _iuRangeRect.Top = _ouRangeRect.Bottom Then
            '室内機と室外機が接している場合、室外機の下にもってくる
            branchShape = _root.MainWindow.SdoWrapper.SpgAddSdoImageShape(_ts.SdoPage.Shapes, New SdoPoint(o1.Shape.Pin.X, o1.Shape.Pin.Y - 100 + _ouOffsetY), "triple_top", ObjectTypeKeys.トリプル, ReservedLayerKeys.Accessories)
        Else
            'それ以外は、上と下の真ん中にもってくる
            branchShape = _root.MainWindow.SdoWrapper.SpgAddSdoImageShape(_ts.SdoPage.Shapes, New SdoPoint(o1.Shape.Pin.X, _ouRangeRect.Bottom - (_ouRangeRect.Bottom - _iuRangeRect.Top) / 2), "triple_top", ObjectTypeKeys.トリプル, ReservedLayerKeys.Accessories)
        End If

        ' The branch shape and the TripleBranch point to each other through Shape and Tag, in the
        ' same way as tubes.
        bt.Shape = branchShape
        bt.Direction = BranchDirectionKeys.Top
        branchShape.Tag = bt

        ' 室外ユニットとトリプルを接続する冷媒配管を生成

        ' 配管オブジェクト生成
        t = _ts.Tubes.Add

        ' 配管図形挿入
        tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
        tubeShape.Tag = t
        t.Shape = tubeShape
        _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

        ' Shapeの座標リストに室外ユニットの添付座標追加
        tubeShape.Vertexes.Add(o1.Shape.Pin)

        ' Shapeの座標リストに各座標追加
        tubeShape.Vertexes.Add(bt.Shape.FunctionPoints.Item(0).Location)
        tubeShape.Refresh()

        ' Each indoor unit gets up to three tubes: a vertical stub to its elbow row, a horizontal
        ' leg when its X differs from its branch point, and a vertical into the branch point.
        For i As Integer = 0 To us.Count - 1

            ' 配管オブジェクト生成
            t = _ts.Tubes.Add

            ' 配管図形挿入
            tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
            tubeShape.Tag = t
            t.Shape = tubeShape
            _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

            ' Shapeの座標リストに添付座標追加

            ' 室内ユニットの添付座標追加
            tubeShape.Vertexes.Add(us.Values(i).Shape.Pin)

            ' Shapeの座標リストに折れ線座標追加
            If us.Keys(0) >= o1.Shape.Pin.X Then
                ' 全ての室内ユニットが室外ユニットより右寄りにある場合
                pointD = New SdoPoint(us.Values(i).Shape.Pin.X, _iuRangeRect.Top - _iuOffsetY + (10 * (i - 2)))
            ElseIf us.Keys(2) <= o1.Shape.Pin.X Then
                ' 全ての室内ユニットが室外ユニットより左寄りにある場合
                pointD = New SdoPoint(us.Values(i).Shape.Pin.X, _iuRangeRect.Top - _iuOffsetY - (10 * i))
            ElseIf us.Keys(1) = o1.Shape.Pin.X Then
                ' When the middle unit is exactly under the outdoor unit, all three elbows share
                ' the row at indoor Top minus the offset.
                pointD = New SdoPoint(us.Values(i).Shape.Pin.X, _iuRangeRect.Top - _iuOffsetY)
            ElseIf us.Keys(1) < o1.Shape.Pin.X Then '中央(マイナス側)
                ' Middle unit left of the outdoor unit: units 0 and 1 step down by 0 and 10, and
                ' the rightmost unit stays at indoor Top minus the offset.
                Select Case i
                    Case 0, 1
                        pointD = New SdoPoint(us.Values(i).Shape.Pin.X, _iuRangeRect.Top - _iuOffsetY - (10 * i))
                    Case 2
                        pointD = New SdoPoint(us.Values(i).Shape.Pin.X, _iuRangeRect.Top - _iuOffsetY)
                End Select
            ElseIf us.Keys(1) > o1.Shape.Pin.X Then '中央(プラス側)
                ' Middle unit right of the outdoor unit: the leftmost stays at indoor Top minus
                ' the offset, and units 1 and 2 step by -10 and 0.
                Select Case i
                    Case 0
                        pointD = New SdoPoint(us.Values(i).Shape.Pin.X, _iuRangeRect.Top - _iuOffsetY)
                    Case 1, 2
                        pointD = New SdoPoint(us.Values(i).Shape.Pin.X, _iuRangeRect.Top - _iuOffsetY + (10 * (i - 2)))
                End Select
            End If
            tubeShape.Vertexes.Add(pointD)
            tubeShape.Refresh()

            ' 室内ユニットの座標が三分岐機器の座標からオフセットしている場合
            If Math.Abs(pointD.X - bt.Shape.FunctionPoints.Item(i + 1).Location.X) > 0.0001 Then

                ' 配管オブジェクト生成
                t = _ts.Tubes.Add

                ' 配管図形挿入
                tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
                tubeShape.Tag = t
                t.Shape = tubeShape
                _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

                ' Shapeの座標リストに添付座標追加
                tubeShape.Vertexes.Add(pointD)
                ' Shapeの座標リストに折れ線座標追加
                pointD = New SdoPoint(bt.Shape.FunctionPoints.Item(i + 1).Location.X, pointD.Y)

                tubeShape.Vertexes.Add(pointD)
                tubeShape.Refresh()
            End If

            ' 三分岐機器の添付座標まで接続
            ' 配管オブジェクト生成
            t = _ts.Tubes.Add

            ' 配管図形挿入
            tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
            tubeShape.Tag = t
            t.Shape = tubeShape
            _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

            ' Shapeの座標リストに添付座標追加
            tubeShape.Vertexes.Add(pointD)


            ' Shapeの座標リストに折れ線座標追加
            tubeShape.Vertexes.Add(pointD.X, bt.Shape.FunctionPoints.Item(i + 1).Location.Y)
            tubeShape.Refresh()
        Next

    End Sub
#End Region

#Region "エコアイス2代設置機器の自動配管"

    ''' <summary>
    ''' エコアイス2代設置パターンの自動配管を行う
    ''' </summary>
    Protected Sub EcoIceAutoTubing()
        Dim i As Integer
        Dim itsu As IceThermalStorageUnit
        Dim o1 As OutdoorUnit
        Dim ou_isleft As Boolean
        Dim tu_isRight As Boolean
        Dim ouToItsuRight As Boolean
        Dim point1 As SdoPoint
        Dim tubeShape As SdoPolylineShape
        Dim t As Tube
        Dim w1 As String

        ' 室外機、エコアイスの数が１つでない場合（エコアイスの2代設置は自動配管対象外）
        If _ts.OutdoorUnits.Count <> 1 Or _ts.IceThermalStorageUnits.Count <> 1 Then

            ' エラーメッセージ送出
            w1 = _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 25)
            w1 = w1 & vbCrLf & _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 30)

            MessageBox.Show(w1, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' 室外機とエコアイスの設定
        o1 = _ts.OutdoorUnits.ItemAt(0)
        itsu = _ts.IceThermalStorageUnits.ItemAt(0)

        ou_isleft = True
        Dim ic_center As SdoPoint
        ' Centre of the indoor range, used for the left/right decisions below.
        ic_center = New SdoPoint(_iuRangeRect.Left + ((_iuRangeRect.Right - _iuRangeRect.Left) / 2), _iuRangeRect.Bottom + ((_iuRangeRect.Top - _iuRangeRect.Bottom) / 2))


        '同じY軸なら、左右判定する
        If Math.Abs(o1.Shape.Pin.Y - itsu.Shape.Pin.Y) < 0.0001 Then
            If o1.Shape.Pin.X - itsu.Shape.Pin.X < 0 Then
                ou_isleft = True
            Else
                ou_isleft = False
            End If
        Else
            'オブジェクトが上下している場合
            '室内機範囲の中心と比較
            If Math.Abs(o1.Shape.Pin.X - ic_center.X) < 0.0001 Then
                ou_isleft = True
            ElseIf o1.Shape.Pin.X - ic_center.X < 0 Then
                ou_isleft = True
            ElseIf o1.Shape.Pin.X - ic_center.X > 0 Then
                ou_isleft = False
            End If
        End If
        'ITSU左右
        Dim itsu_isLeft As Boolean
        itsu_isLeft = True
        ' The ice storage unit counts as left unless its pin X lies strictly right of the indoor
        ' centre.
        If itsu.Shape.Pin.X - ic_center.X > 0 Then
            itsu_isLeft = False
        End If
        'OUが室内機範囲内にあるかどうか
        ouToItsuRight = False
        ' True only when the outdoor pin lies strictly inside the indoor range in both X and Y.
        If o1.Shape.Pin.X - _iuRangeRect.Left > 0 And _iuRangeRect.Right - o1.Shape.Pin.X > 0 And _iuRangeRect.Top - o1.Shape.Pin.Y > 0 And o1.Shape.Pin.Y - _iuRangeRect.Bottom > 0 Then
            ouToItsuRight = True
        End If
        'ITSUが範囲内かどうか
        tu_isRight = False
        ' True when the ice storage pin X lies strictly inside the indoor range's X span; its Y is
        ' not checked.
        If itsu.Shape.Pin.X - _iuRangeRect.Left > 0 And _iuRangeRect.Right - itsu.Shape.Pin.X > 0 Then
            tu_isRight = True
        End If

        '室内機とＯＵとITSUのＸ軸の最大、最小を求める

        Dim tube_outdy As Double
        Dim tube_outby As Double
        ' Outer columns left and right of all three ranges; tubes routed around the units run on
        ' these X values.
        tube_outdy = Math.Min(Math.Min(_ouRangeRect.Left, _iuRangeRect.Left), Math.Min(_iuRangeRect.Left, _itsuRangeRect.Left))
        tube_outby = Math.Max(Math.Max(_ouRangeRect.Right, _iuRangeRect.Right), Math.Max(_iuRangeRect.Right, _itsuRangeRect.Right))

        Dim basicS As Integer
        ' basicS is 0 when the outdoor unit is on the left and 1 otherwise, selecting which ice
        ' storage function point takes the outdoor tube. It is flipped later, so the indoor side
        ' uses the other point.
        basicS = (1 + If(ou_isleft, (-1), 0))
        '縦の冷媒配管(室外機分)

        ' 配管オブジェクト生成
        t = _ts.Tubes.Add

        ' 配管図形挿入
        tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
        tubeShape.Tag = t
        t.Shape = tubeShape
        _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

        ' Shapeの座標リストに室外ユニットの添付座標追加
        tubeShape.Vertexes.Add(o1.Shape.Pin)
        ' Outdoor stub end: pin Y - 100 + _ouOffsetY.
        point1 = New SdoPoint(o1.Shape.Pin.X, o1.Shape.Pin.Y - 100 + _ouOffsetY)

        tubeShape.Vertexes.Add(point1)
        tubeShape.Refresh()

        ' エコアイスが室外機と同じラインにない場合
        If Math.Abs(o1.Shape.Pin.Y - itsu.Shape.Pin.Y) > 0.0001 Then

            ' 配管オブジェクト生成
            t = _ts.Tubes.Add

            ' 配管図形挿入
            tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
            tubeShape.Tag = t
            t.Shape = tubeShape
            _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

            ' Shapeの座標リストに各座標追加

            tubeShape.Vertexes.Add(point1)
            point1 = New SdoPoint(If(ou_isleft, tube_outdy, tube_outby), point1.Y)
            tubeShape.Vertexes.Add(point1)
            point1 = New SdoPoint(point1.X, itsu.Shape.FunctionPoints.Item(basicS).Location.Y - 100 + _ouOffsetY)
            tubeShape.Vertexes.Add(point1)

            tubeShape.Refresh()
        End If

        ' 配管オブジェクト生成
        t = _ts.Tubes.Add

        ' 配管図形挿入
        tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
        tubeShape.Tag = t
        t.Shape = tubeShape
        _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

        ' Shapeの座標リストに各座標追加

        tubeShape.Vertexes.Add(point1)
        ' This tube runs horizontally from point1 to the function point's X and then into the
        ' function point. When the heights are equal, point1 is still the outdoor stub end.
        point1 = New SdoPoint(itsu.Shape.FunctionPoints.Item(basicS).Location.X, point1.Y)

        tubeShape.Vertexes.Add(point1)

        point1 = New SdoPoint(point1.X, itsu.Shape.FunctionPoints.Item(basicS).Location.Y)

        tubeShape.Vertexes.Add(point1)

        tubeShape.Refresh()

        '縦の冷媒配管(室内機分)

        basicS = (1 + If(ou_isleft = False, (-1), 0))
        Dim put As New SortedList(Of Double, Double)

        For Each iu As IndoorUnit In _ts.IndoorUnits
            ' 配管オブジェクト生成
            t = _ts.Tubes.Add

            ' 配管図形挿入
            tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
            tubeShape.Tag = t
            t.Shape = tubeShape
            _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

            ' Shapeの座標リストに添付座標追加

            ' 室内ユニットの添付座標追加
            tubeShape.Vertexes.Add(iu.Shape.Pin)
            ' Shapeの座標リストに折れ線座標追加
            point1 = New SdoPoint(iu.Shape.Pin.X, iu.Shape.Pin.Y + 100 - _iuOffsetY)
            tubeShape.Vertexes.Add(point1)

            tubeShape.Refresh()

            ' 端のＸ座標を格納
            If Not put.ContainsKey(point1.Y) Then
                ' 新規追加
                put.Add(point1.Y, point1.X)
            Else
                ' The simple case is: outdoor and ice storage on the same side, and neither inside
                ' the indoor range. In that case the indoor trunk is the indoor range edge on that
                ' side, and each row keeps the stub farthest from it. Otherwise the trunk is the
                ' outer column opposite the outdoor unit, and each row keeps the stub farthest
                ' from that column.
                If ou_isleft Then
                    If ou_isleft = itsu_isLeft And Not ouToItsuRight And Not tu_isRight Then
                        If point1.X > put(point1.Y) Then
                            put(point1.Y) = point1.X
                        End If
                    Else
                        If point1.X < put(point1.Y) Then
                            put(point1.Y) = point1.X
                        End If
                    End If
                Else
                    If ou_isleft = itsu_isLeft And Not ouToItsuRight And Not tu_isRight Then
                        If point1.X < put(point1.Y) Then
                            put(point1.Y) = point1.X
                        End If
                    Else
                        If point1.X > put(point1.Y) Then
                            put(point1.Y) = point1.X
                        End If
                    End If
                End If

            End If

        Next

        ' Shapeの座標リストに各座標追加
        For i = 0 To put.Count - 1

            ' 配管オブジェクト生成
            t = _ts.Tubes.Add

            ' 配管図形挿入
            tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
            tubeShape.Tag = t
            t.Shape = tubeShape
            _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

            ' Shapeの座標リストに各座標追加
            tubeShape.Vertexes.Add(put.Values(i), put.Keys(i))
            ' The header runs from the kept stub to the trunk X chosen by the same simple-case
            ' test.
            If ou_isleft = itsu_isLeft And Not ouToItsuRight And Not tu_isRight Then
                tubeShape.Vertexes.Add(If(ou_isleft, _iuRangeRect.Left, _iuRangeRect.Right), put.Keys(i))
            Else
                tubeShape.Vertexes.Add(If(ou_isleft, tube_outby, tube_outdy), put.Keys(i))
            End If

            tubeShape.Refresh()
        Next

        ' 室外ユニット上面座標より上に室内ユニット茗のY座標がある場合
        If itsu.Shape.Pin.Y >= put.Keys(0) And itsu.Shape.Pin.Y <= put.Keys(put.Count - 1) Then
            For j As Integer = 0 To 1
                i = If(j = 0, 0, put.Count - 1)

                ' 配管オブジェクト生成
                t = _ts.Tubes.Add

                ' 配管図形挿入
                tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
                tubeShape.Tag = t
                t.Shape = tubeShape
                _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

                If ou_isleft = itsu_isLeft And Not ouToItsuRight And Not tu_isRight Then
                    ' 室外ユニットのＹ座標まで延長
                    tubeShape.Vertexes.Add(If(ou_isleft, _iuRangeRect.Left, _iuRangeRect.Right), put.Keys(i))
                    tubeShape.Vertexes.Add(If(ou_isleft, _iuRangeRect.Left, _iuRangeRect.Right), _itsuRangeRect.Bottom + _ouOffsetY)
                Else
                    ' 室外ユニットのＹ座標まで延長
                    tubeShape.Vertexes.Add(If(ou_isleft, tube_outby, tube_outdy), put.Keys(i))
                    tubeShape.Vertexes.Add(If(ou_isleft, tube_outby, tube_outdy), _itsuRangeRect.Bottom + _ouOffsetY)
                End If

                tubeShape.Refresh()
            Next
        Else
            i = 0
            ' Example: rows at 360 and 560 with an ice storage Bottom of 800 start the single
            ' riser at 360.
            If _itsuRangeRect.Bottom < put.Keys(i) Then i = put.Count - 1
            ' 配管オブジェクト生成
            t = _ts.Tubes.Add

            ' 配管図形挿入
            tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
            tubeShape.Tag = t
            t.Shape = tubeShape
            _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)


            If ou_isleft = itsu_isLeft And Not ouToItsuRight And Not tu_isRight Then

                ' 配管図形挿入
                tubeShape.Vertexes.Add(If(ou_isleft, _iuRangeRect.Left, _iuRangeRect.Right), put.Keys(i))
                tubeShape.Vertexes.Add(If(ou_isleft, _iuRangeRect.Left, _iuRangeRect.Right), _itsuRangeRect.Bottom + _ouOffsetY)
            Else
                ' 配管図形挿入
                tubeShape.Vertexes.Add(If(ou_isleft, tube_outby, tube_outdy), put.Keys(i))
                tubeShape.Vertexes.Add(If(ou_isleft, tube_outby, tube_outdy), _itsuRangeRect.Bottom + _ouOffsetY)
            End If

            tubeShape.Refresh()
        End If


        '横の冷媒配管(室内機分) : 終点
        ' 配管オブジェクト生成
        t = _ts.Tubes.Add

        ' 配管図形挿入
        tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
        tubeShape.Tag = t
        t.Shape = tubeShape
        _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)


        ' Closing tube: from the indoor-side function point down or up to the ice storage Bottom
        ' row, then across to the trunk, where it meets the riser ends.
        tubeShape.Vertexes.Add(itsu.Shape.FunctionPoints.Item(basicS).Location.X,
                               itsu.Shape.FunctionPoints.Item(basicS).Location.Y)

        tubeShape.Vertexes.Add(itsu.Shape.FunctionPoints.Item(basicS).Location.X,
                               _itsuRangeRect.Bottom + _ouOffsetY)

        If ou_isleft = itsu_isLeft And Not ouToItsuRight And Not tu_isRight Then
            tubeShape.Vertexes.Add(If(ou_isleft, _iuRangeRect.Left, _iuRangeRect.Right), _itsuRangeRect.Bottom + _ouOffsetY)
        Else
            tubeShape.Vertexes.Add(If(ou_isleft, tube_outby, tube_outdy), _itsuRangeRect.Bottom + _ouOffsetY)
        End If
        tubeShape.Refresh()
    End Sub
#End Region

#Region "スーパーマルチ氷蓄熱の自動配管"

    ''' <summary>
    ''' スーパーマルチ2代設置パターンの自動配管を行う
    ''' </summary>
    Protected Sub SuperWMultiIceAutoTubing()
        Dim itsu_point1 As SdoPoint
        Dim ou_point2 As SdoPoint
        Dim tube_outdy As Double
        Dim tube_outby As Double
        Dim ou_isleft As Boolean
        Dim ouToltsu As SdoRectRegion
        Dim itToOu As SdoRectRegion
        Dim itsu As IceThermalStorageUnit
        Dim ou As OutdoorUnit
        Dim iu As IndoorUnit
        Dim it As IndoorUnit
        Dim itlimit As SdoRectRegion

        Dim point1 As SdoPoint
        Dim tubeShape As SdoPolylineShape
        Dim t As Tube
        Dim i As Integer = 0
        Dim w1 As String = ""


        ' 室外機とエコアイスの数が一致しない場合、または2台を超える場合
        If _ts.OutdoorUnits.Count <> _ts.IceThermalStorageUnits.Count Or _ts.OutdoorUnits.Count > 2 Or _ts.IceThermalStorageUnits.Count > 2 Then

            ' エラーメッセージ送出
            w1 = _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 25)
            w1 = w1 & vbCrLf & _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 30)

            MessageBox.Show(w1, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        '室外機範囲
        ouToltsu = New SdoRectRegion(_ouRangeRect.Left, _ouRangeRect.Bottom, _ouRangeRect.Right, _ouRangeRect.Top)

        ouToltsu.Optimize()

        'エコアイスが室外機範囲内にあるかのチェック
        For Each itsu In _ts.IceThermalStorageUnits
            ' An ice storage pin inside the outdoor range is refused with a warning.
            If SdoTools.PointInRect(ouToltsu, itsu.Shape.Pin) Then
                ' エラーメッセージ送出
                w1 = _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 26)
                w1 = w1 & vbCrLf & _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 30)

                MessageBox.Show(w1, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        Next

        'エコアイス範囲
        itToOu = New SdoRectRegion(_itsuRangeRect.Left, _itsuRangeRect.Bottom, _itsuRangeRect.Right, _itsuRangeRect.Top)

        itToOu.Optimize()

        '室外機がエコアイス範囲内にあるかのチェック
        For Each ou In _ts.OutdoorUnits
            ' An outdoor pin inside the ice storage range is refused with a warning.
            If SdoTools.PointInRect(itToOu, ou.Shape.Pin) Then
                ' エラーメッセージ送出
                w1 = _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 27)

                w1 = w1 & vbCrLf & _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 30)

                MessageBox.Show(w1, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        Next


        '室内機が室外機・エコアイスの高さの範囲内かのチェック
        itlimit = New SdoRectRegion(0, 0, Double.MaxValue, Double.MaxValue)

        '室外機・エコアイスと重なっている高さをitlimitに設定する
        itlimit.Y1 = If(_ouRangeRect.Bottom < _itsuRangeRect.Bottom, _ouRangeRect.Bottom, _itsuRangeRect.Bottom)
        ' The band's Y runs from the lower Bottom to the higher Top of the outdoor and ice storage
        ' ranges, and its X from 0 to Double.MaxValue as constructed.
        itlimit.Y2 = If(_ouRangeRect.Top > _itsuRangeRect.Top, _ouRangeRect.Top, _itsuRangeRect.Top)
        itlimit.Optimize()

        For Each it In _ts.IndoorUnits
            ' An indoor pin inside that band shows a single message, without the common second
            ' message, and nothing is drawn.
            If SdoTools.PointInRect(itlimit, it.Shape.Pin) Then
                ' エラーメッセージ送出
                w1 = _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 28)
                MessageBox.Show(w1, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        Next

        'OUを左右判定
        ou_isleft = True
        Dim ou_center As SdoPoint
        Dim iu_center As SdoPoint
        Dim it_center As SdoPoint

        ou_center = New SdoPoint(_ouRangeRect.Left + ((_ouRangeRect.Right - _ouRangeRect.Left) / 2), _ouRangeRect.Bottom + ((_ouRangeRect.Top - _ouRangeRect.Bottom) / 2))
        iu_center = New SdoPoint(_iuRangeRect.Left + ((_iuRangeRect.Right - _iuRangeRect.Left) / 2), _iuRangeRect.Bottom + ((_iuRangeRect.Top - _iuRangeRect.Bottom) / 2))
        it_center = New SdoPoint(_itsuRangeRect.Left + ((_itsuRangeRect.Right - _itsuRangeRect.Left) / 2), _itsuRangeRect.Bottom + ((_itsuRangeRect.Top - _itsuRangeRect.Bottom) / 2))
        ' When the outdoor and ice storage centres share an X, the outdoor side is decided against
        ' the indoor centre; otherwise it is decided against the ice storage centre. Equal centres
        ' count as right.
        If Math.Abs(ou_center.X - it_center.X) < 0.0001 Then
            '同じX軸なら室内機の中心と比較
            If ou_center.X < iu_center.X Then
                ou_isleft = True
            Else
                ou_isleft = False
            End If
        Else
            '違うX軸ならエコアイスと比較
            If ou_center.X < it_center.X Then
                ou_isleft = True
            Else
                ou_isleft = False
            End If
        End If

        ' Outer columns beyond all three ranges. The indoor trunk uses tube_outby when the outdoor
        ' side is left and tube_outdy otherwise.
        tube_outdy = Math.Min(Math.Min(_ouRangeRect.Left, _iuRangeRect.Left), Math.Min(_iuRangeRect.Left, _itsuRangeRect.Left))

        tube_outby = Math.Max(Math.Max(_ouRangeRect.Right, _iuRangeRect.Right), Math.Max(_iuRangeRect.Right, _itsuRangeRect.Right))


        '縦の冷媒配管(室外機分)
        ' 配管オブジェクト生成
        t = _ts.Tubes.Add

        ' 配管図形挿入
        tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
        tubeShape.Tag = t
        t.Shape = tubeShape
        _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

        ' Shapeの座標リストに室外ユニットの添付座標追加
        tubeShape.Vertexes.Add(_ts.OutdoorUnits.ItemAt(0).Shape.Pin)

        ' With one outdoor unit, ou_point2 (the point where the later tubes join the outdoor side)
        ' is its stub end.
        If _ts.OutdoorUnits.Count = 1 Then
            tubeShape.Vertexes.Add(_ts.OutdoorUnits.ItemAt(0).Shape.Pin.X, _ts.OutdoorUnits.ItemAt(0).Shape.Pin.Y - 100 + _ouOffsetY)
            ou_point2 = New SdoPoint(_ts.OutdoorUnits.ItemAt(0).Shape.Pin.X, _ts.OutdoorUnits.ItemAt(0).Shape.Pin.Y - 100 + _ouOffsetY)
        ElseIf _ts.OutdoorUnits.Count = 2 Then
            ' Stacked outdoor units (same X): the polyline steps out to the outdoor range edge on
            ' the outdoor side, runs along it to the second stub row and comes back in. ou_point2
            ' is the stub end of the lower unit.
            If Math.Abs(_ts.OutdoorUnits.ItemAt(0).Shape.Pin.X - _ts.OutdoorUnits.ItemAt(1).Shape.Pin.X) < 0.0001 Then
                tubeShape.Vertexes.Add(_ts.OutdoorUnits.ItemAt(0).Shape.Pin.X, _ts.OutdoorUnits.ItemAt(0).Shape.Pin.Y - 100 + _ouOffsetY)
                tubeShape.Vertexes.Add(If(ou_isleft, _ouRangeRect.Left, _ouRangeRect.Right), _ts.OutdoorUnits.ItemAt(0).Shape.Pin.Y - 100 + _ouOffsetY)
                tubeShape.Vertexes.Add(If(ou_isleft, _ouRangeRect.Left, _ouRangeRect.Right), _ts.OutdoorUnits.ItemAt(1).Shape.Pin.Y - 100 + _ouOffsetY)
                tubeShape.Vertexes.Add(_ts.OutdoorUnits.ItemAt(1).Shape.Pin.X, _ts.OutdoorUnits.ItemAt(1).Shape.Pin.Y - 100 + _ouOffsetY)
                If _ts.OutdoorUnits.ItemAt(0).Shape.Pin.Y < _ts.OutdoorUnits.ItemAt(1).Shape.Pin.Y Then
                    ou_point2 = New SdoPoint(_ts.OutdoorUnits.ItemAt(0).Shape.Pin.X, _ts.OutdoorUnits.ItemAt(0).Shape.Pin.Y - 100 + _ouOffsetY)
                Else
                    ou_point2 = New SdoPoint(_ts.OutdoorUnits.ItemAt(1).Shape.Pin.X, _ts.OutdoorUnits.ItemAt(1).Shape.Pin.Y - 100 + _ouOffsetY)

                End If
            Else
                ' Side-by-side units: both drop to the outdoor Bottom row. ou_point2 is the unit
                ' nearer the ice storage side, which is the right-hand unit when the outdoor group
                ' is on the left.
                tubeShape.Vertexes.Add(_ts.OutdoorUnits.ItemAt(0).Shape.Pin.X, _ouRangeRect.Bottom + _ouOffsetY)
                tubeShape.Vertexes.Add(_ts.OutdoorUnits.ItemAt(1).Shape.Pin.X, _ouRangeRect.Bottom + _ouOffsetY)
                If ou_isleft Then
                    If _ts.OutdoorUnits.ItemAt(0).Shape.Pin.X < _ts.OutdoorUnits.ItemAt(1).Shape.Pin.X Then
                        ou_point2 = New SdoPoint(_ts.OutdoorUnits.ItemAt(1).Shape.Pin.X, _ouRangeRect.Bottom + _ouOffsetY)
                    Else
                        ou_point2 = New SdoPoint(_ts.OutdoorUnits.ItemAt(0).Shape.Pin.X, _ouRangeRect.Bottom + _ouOffsetY)
                    End If
                Else
                    If _ts.OutdoorUnits.ItemAt(0).Shape.Pin.X < _ts.OutdoorUnits.ItemAt(1).Shape.Pin.X Then
                        ou_point2 = New SdoPoint(_ts.OutdoorUnits.ItemAt(0).Shape.Pin.X, _ouRangeRect.Bottom + _ouOffsetY)
                    Else
                        ou_point2 = New SdoPoint(_ts.OutdoorUnits.ItemAt(1).Shape.Pin.X, _ouRangeRect.Bottom + _ouOffsetY)
                    End If

                End If
            End If
            ' Ending at the second pin makes one polyline join both outdoor units.
            tubeShape.Vertexes.Add(_ts.OutdoorUnits.ItemAt(1).Shape.Pin)


        End If

        tubeShape.Refresh()


        ' When the ice storage range straddles the outdoor Bottom, ou_point2 is extended down to
        ' the ice storage Bottom plus _ouOffsetY; e.g. an ice storage range from 600 to 900 moves
        ' it to Y 600 when _ouOffsetY is 0.
        If _itsuRangeRect.Top > _ouRangeRect.Bottom And _itsuRangeRect.Bottom < _ouRangeRect.Bottom Then
            '横の冷媒配管(室外機分)
            ' 配管オブジェクト生成
            t = _ts.Tubes.Add

            ' 配管図形挿入
            tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
            tubeShape.Tag = t
            t.Shape = tubeShape
            _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

            tubeShape.Vertexes.Add(ou_point2)

            ou_point2 = New SdoPoint(ou_point2.X, _itsuRangeRect.Bottom + _ouOffsetY)
            tubeShape.Vertexes.Add(ou_point2)

            tubeShape.Refresh()
        End If


        '縦の冷媒配管(エコアイス分)
        ' 配管オブジェクト生成
        t = _ts.Tubes.Add

        ' 配管図形挿入
        tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
        tubeShape.Tag = t
        t.Shape = tubeShape
        _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

        ' Shapeの座標リストにエコアイスの添付座標追加
        tubeShape.Vertexes.Add(_ts.IceThermalStorageUnits.ItemAt(0).Shape.Pin)

        ' Ice storage units repeat the outdoor layout using _itsuOffsetY; itsu_point1 is where the
        ' final tube leaves them.
        If _ts.IceThermalStorageUnits.Count = 1 Then
            tubeShape.Vertexes.Add(_ts.IceThermalStorageUnits.ItemAt(0).Shape.Pin.X, _ts.IceThermalStorageUnits.ItemAt(0).Shape.Pin.Y - 100 + _itsuOffsetY)
            itsu_point1 = New SdoPoint(_ts.IceThermalStorageUnits.ItemAt(0).Shape.Pin.X, _ts.IceThermalStorageUnits.ItemAt(0).Shape.Pin.Y - 100 + _itsuOffsetY)
        ElseIf _ts.IceThermalStorageUnits.Count = 2 Then
            If Math.Abs(_ts.IceThermalStorageUnits.ItemAt(0).Shape.Pin.X - _ts.IceThermalStorageUnits.ItemAt(1).Shape.Pin.X) < 0.0001 Then
                tubeShape.Vertexes.Add(_ts.IceThermalStorageUnits.ItemAt(0).Shape.Pin.X, _ts.IceThermalStorageUnits.ItemAt(0).Shape.Pin.Y - 100 + _itsuOffsetY)
                tubeShape.Vertexes.Add(If(ou_isleft, _itsuRangeRect.Left, _itsuRangeRect.Right), _ts.IceThermalStorageUnits.ItemAt(0).Shape.Pin.Y - 100 + _itsuOffsetY)
                tubeShape.Vertexes.Add(If(ou_isleft, _itsuRangeRect.Left, _itsuRangeRect.Right), _ts.IceThermalStorageUnits.ItemAt(1).Shape.Pin.Y - 100 + _itsuOffsetY)
                tubeShape.Vertexes.Add(_ts.IceThermalStorageUnits.ItemAt(1).Shape.Pin.X, _ts.IceThermalStorageUnits.ItemAt(1).Shape.Pin.Y - 100 + _itsuOffsetY)
                ' Stacked units: when the outdoor range is at or above the ice storage Top,
                ' itsu_point1 is on the upper unit's row, otherwise on the lower unit's row; both
                ' choices sit on the side column.
                If _ouRangeRect.Bottom >= _itsuRangeRect.Top Then
                    If _ts.IceThermalStorageUnits.ItemAt(0).Shape.Pin.Y < _ts.IceThermalStorageUnits.ItemAt(1).Shape.Pin.Y Then
                        itsu_point1 = New SdoPoint(If(ou_isleft, _itsuRangeRect.Left, _itsuRangeRect.Right), _ts.IceThermalStorageUnits.ItemAt(1).Shape.Pin.Y - 100 + _itsuOffsetY)
                    Else
                        itsu_point1 = New SdoPoint(If(ou_isleft, _itsuRangeRect.Left, _itsuRangeRect.Right), _ts.IceThermalStorageUnits.ItemAt(0).Shape.Pin.Y - 100 + _itsuOffsetY)
                    End If
                Else
                    If _ts.IceThermalStorageUnits.ItemAt(0).Shape.Pin.Y < _ts.IceThermalStorageUnits.ItemAt(1).Shape.Pin.Y Then
                        itsu_point1 = New SdoPoint(If(ou_isleft, _itsuRangeRect.Left, _itsuRangeRect.Right), _ts.IceThermalStorageUnits.ItemAt(0).Shape.Pin.Y - 100 + _itsuOffsetY)
                    Else
                        itsu_point1 = New SdoPoint(If(ou_isleft, _itsuRangeRect.Left, _itsuRangeRect.Right), _ts.IceThermalStorageUnits.ItemAt(1).Shape.Pin.Y - 100 + _itsuOffsetY)
                    End If
                End If

            Else
                'エコアイスの下部分
                tubeShape.Vertexes.Add(_ts.IceThermalStorageUnits.ItemAt(0).Shape.Pin.X, _itsuRangeRect.Bottom + _itsuOffsetY)
                tubeShape.Vertexes.Add(_ts.IceThermalStorageUnits.ItemAt(1).Shape.Pin.X, _itsuRangeRect.Bottom + _itsuOffsetY)
                'エコアイスの位置による分岐
                If _itsuRangeRect.Right <= _ouRangeRect.Left Then

                    If _ts.IceThermalStorageUnits.ItemAt(0).Shape.Pin.X < _ts.IceThermalStorageUnits.ItemAt(1).Shape.Pin.X Then
                        itsu_point1 = New SdoPoint(_ts.IceThermalStorageUnits.ItemAt(1).Shape.Pin.X, _itsuRangeRect.Bottom + _itsuOffsetY)
                    Else
                        itsu_point1 = New SdoPoint(_ts.IceThermalStorageUnits.ItemAt(0).Shape.Pin.X, _itsuRangeRect.Bottom + _itsuOffsetY)
                    End If

                ElseIf _itsuRangeRect.Left >= _ouRangeRect.Right Then

                    If _ts.IceThermalStorageUnits.ItemAt(0).Shape.Pin.X < _ts.IceThermalStorageUnits.ItemAt(1).Shape.Pin.X Then
                        itsu_point1 = New SdoPoint(_ts.IceThermalStorageUnits.ItemAt(0).Shape.Pin.X, _itsuRangeRect.Bottom + _itsuOffsetY)
                    Else
                        itsu_point1 = New SdoPoint(_ts.IceThermalStorageUnits.ItemAt(1).Shape.Pin.X, _itsuRangeRect.Bottom + _itsuOffsetY)
                    End If

                Else '室外機と重複
                    If ou_isleft Then
                        If _ts.IceThermalStorageUnits.ItemAt(0).Shape.Pin.X < _ts.IceThermalStorageUnits.ItemAt(1).Shape.Pin.X Then
                            itsu_point1 = New SdoPoint(_ts.IceThermalStorageUnits.ItemAt(1).Shape.Pin.X, _itsuRangeRect.Bottom + _itsuOffsetY)
                        Else
                            itsu_point1 = New SdoPoint(_ts.IceThermalStorageUnits.ItemAt(0).Shape.Pin.X, _itsuRangeRect.Bottom + _itsuOffsetY)
                        End If
                    Else
                        If _ts.IceThermalStorageUnits.ItemAt(0).Shape.Pin.X < _ts.IceThermalStorageUnits.ItemAt(1).Shape.Pin.X Then
                            itsu_point1 = New SdoPoint(_ts.IceThermalStorageUnits.ItemAt(0).Shape.Pin.X, _itsuRangeRect.Bottom + _itsuOffsetY)
                        Else
                            itsu_point1 = New SdoPoint(_ts.IceThermalStorageUnits.ItemAt(1).Shape.Pin.X, _itsuRangeRect.Bottom + _itsuOffsetY)
                        End If
                    End If
                End If

            End If
            ' Ending at the second pin joins both ice storage units in one polyline.
            tubeShape.Vertexes.Add(_ts.IceThermalStorageUnits.ItemAt(1).Shape.Pin)

        End If

        tubeShape.Refresh()

        '横の冷媒配管(室内機分)
        Dim gp As New SortedList(Of Double, Double)

        For Each iu In _ts.IndoorUnits
            t = _ts.Tubes.Add
            ' 配管図形挿入
            tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
            tubeShape.Tag = t
            t.Shape = tubeShape
            _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

            tubeShape.Vertexes.Add(iu.Shape.Pin)
            ' Shapeの座標リストに折れ線座標追加
            point1 = New SdoPoint(iu.Shape.Pin.X, iu.Shape.Pin.Y + 100 - _iuOffsetY)
            tubeShape.Vertexes.Add(point1)
            tubeShape.Refresh()
            ' 端のＸ座標を格納
            If Not gp.ContainsKey(point1.Y) Then
                ' 新規追加
                gp.Add(point1.Y, point1.X)
            Else
                ' Headers run right to tube_outby when the outdoor side is left, so each row keeps
                ' its smallest X; the choice is mirrored otherwise.
                If ou_isleft Then
                    If point1.X < gp(point1.Y) Then
                        gp(point1.Y) = point1.X
                    End If
                Else
                    If point1.X > gp(point1.Y) Then
                        gp(point1.Y) = point1.X
                    End If
                End If
            End If
        Next

        ' With no indoor rows nothing more is drawn, including the connecting outdoor and ice
        ' storage tubes below.
        If gp.Count = 0 Then Exit Sub
        ' Shapeの座標リストに各座標追加
        For i = 0 To gp.Count - 1
            t = _ts.Tubes.Add

            ' 配管図形挿入
            tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
            tubeShape.Tag = t
            t.Shape = tubeShape
            _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

            ' Shapeの座標リストに各座標追加
            tubeShape.Vertexes.Add(gp.Values(i), gp.Keys(i))

            tubeShape.Vertexes.Add(If(ou_isleft, tube_outby, tube_outdy), gp.Keys(i))

            tubeShape.Refresh()
        Next

        ' 室外ユニット上面座標より上に室内ユニット茗のY座標がある場合
        If ou_point2.Y >= gp.Keys(0) And ou_point2.Y <= gp.Keys(gp.Count - 1) Then
            For j As Integer = 0 To 1
                i = If(j = 0, 0, gp.Count - 1)

                ' 配管オブジェクト生成
                t = _ts.Tubes.Add

                ' 配管図形挿入
                tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
                tubeShape.Tag = t
                t.Shape = tubeShape
                _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

                ' 室外ユニットのＹ座標まで延長
                tubeShape.Vertexes.Add(If(ou_isleft, tube_outby, tube_outdy), gp.Keys(i))

                ' 配管図形挿入
                tubeShape.Vertexes.Add(If(ou_isleft, tube_outby, tube_outdy), ou_point2.Y)

                tubeShape.Refresh()
            Next
        Else
            i = 0
            ' Example: rows at 300 and 500 with ou_point2 at 800 start the single riser at 300.
            If ou_point2.Y < gp.Keys(i) Then i = gp.Count - 1

            ' 配管オブジェクト生成
            t = _ts.Tubes.Add

            ' 配管図形挿入
            tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
            tubeShape.Tag = t
            t.Shape = tubeShape
            _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

            ' 室外ユニットのＹ座標まで延長
            tubeShape.Vertexes.Add(If(ou_isleft, tube_outby, tube_outdy), gp.Keys(i))

            ' 配管図形挿入
            tubeShape.Vertexes.Add(If(ou_isleft, tube_outby, tube_outdy), ou_point2.Y)

            tubeShape.Refresh()
        End If


        '横の冷媒配管(室外機分) : 始点
        ' 配管オブジェクト生成
        t = _ts.Tubes.Add

        ' 配管図形挿入
        tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
        tubeShape.Tag = t
        t.Shape = tubeShape
        _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)


        ' Horizontal tube at ou_point2's Y from the outdoor units to the trunk column, where it
        ' meets the riser ends.
        tubeShape.Vertexes.Add(ou_point2)
        tubeShape.Vertexes.Add(If(ou_isleft, tube_outby, tube_outdy), ou_point2.Y)

        tubeShape.Refresh()


        '縦の冷媒配管(エコアイス分)
        ' 配管オブジェクト生成
        t = _ts.Tubes.Add

        ' 配管図形挿入
        tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
        tubeShape.Tag = t
        t.Shape = tubeShape
        _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

        ' Shapeの座標リストに折れ線座標追加
        tubeShape.Vertexes.Add(itsu_point1)

        ' The ice storage tube rises on a column beside its own range. It uses the edge facing the
        ' outdoor range when the two are apart in X, and otherwise the outer side toward the
        ' trunk; it ends at ou_point2's Y.
        If _itsuRangeRect.Right <= _ouRangeRect.Left Then
            ' エコアイスが室外機の左側にある場合は、
            ' エコアイスのX座標、最初の配管のY座標に座標を追加
            tubeShape.Vertexes.Add(_itsuRangeRect.Right, itsu_point1.Y)

            ' 最後に配管のY座標 = 室外ユニットのY座標に座標を追加しShape生成
            tubeShape.Vertexes.Add(_itsuRangeRect.Right, ou_point2.Y)
        ElseIf _itsuRangeRect.Left >= _ouRangeRect.Right Then
            ' エコアイスが室外機の右側にある場合は、
            ' エコアイスのX座標、最初の配管のY座標に座標を追加
            tubeShape.Vertexes.Add(_itsuRangeRect.Left, itsu_point1.Y)
            ' 最後に配管のY座標 = 室外ユニットのY座標に座標を追加しShape生成
            tubeShape.Vertexes.Add(_itsuRangeRect.Left, ou_point2.Y)
        Else
            If ou_isleft Then
                ' When the ice storage Right edge is the trunk column tube_outby itself, its riser
                ' is drawn 20 inside that edge so the two verticals stay apart.
                If _itsuRangeRect.Right = tube_outby Then

                    tubeShape.Vertexes.Add(_itsuRangeRect.Right - 20, itsu_point1.Y)
                    ' 最後に配管のY座標 = 室外ユニットのY座標に座標を追加しShape生成
                    tubeShape.Vertexes.Add(_itsuRangeRect.Right - 20, ou_point2.Y)
                Else
                    ' Otherwise the riser uses whichever of the outdoor and ice storage Right
                    ' edges lies farther right.
                    If _itsuRangeRect.Right < _ouRangeRect.Right Then

                        tubeShape.Vertexes.Add(_ouRangeRect.Right, itsu_point1.Y)
                        ' 最後に配管のY座標 = 室外ユニットのY座標に座標を追加しShape生成
                        tubeShape.Vertexes.Add(_ouRangeRect.Right, ou_point2.Y)
                    Else
                        tubeShape.Vertexes.Add(_itsuRangeRect.Right, itsu_point1.Y)
                        ' 最後に配管のY座標 = 室外ユニットのY座標に座標を追加しShape生成
                        tubeShape.Vertexes.Add(_itsuRangeRect.Right, ou_point2.Y)
                    End If
                End If
            Else
                ' Mirror case for an outdoor group on the right, drawn 20 inside tube_outdy.
                If _itsuRangeRect.Left = tube_outdy Then

                    tubeShape.Vertexes.Add(_itsuRangeRect.Left + 20, itsu_point1.Y)
                    ' 最後に配管のY座標 = 室外ユニットのY座標に座標を追加しShape生成
                    tubeShape.Vertexes.Add(_itsuRangeRect.Left + 20, ou_point2.Y)
                Else
                    If _itsuRangeRect.Left > _ouRangeRect.Left Then
                        tubeShape.Vertexes.Add(_ouRangeRect.Left, itsu_point1.Y)
                        ' 最後に配管のY座標 = 室外ユニットのY座標に座標を追加しShape生成
                        tubeShape.Vertexes.Add(_ouRangeRect.Left, ou_point2.Y)
                    Else
                        tubeShape.Vertexes.Add(_itsuRangeRect.Left, itsu_point1.Y)
                        ' 最後に配管のY座標 = 室外ユニットのY座標に座標を追加しShape生成
                        tubeShape.Vertexes.Add(_itsuRangeRect.Left, ou_point2.Y)

                    End If
                End If
            End If
        End If
        tubeShape.Refresh()

    End Sub
#End Region

#Region "GHPツインの自動配管"

    ''' <summary>
    ''' GHPツインパターンの自動配管を行う
    ''' </summary>
    Protected Sub GHPTwinAutoTubing()
        Dim tube_outdy As Double
        Dim tube_outby As Double
        Dim ou1 As OutdoorUnit
        Dim iu As IndoorUnit
        Dim i As Integer

        ' Only the first indoor unit is piped; its function points 0 and 1 receive the two outdoor
        ' tubes.
        iu = _ts.IndoorUnits.ItemAt(0)
        ou1 = Nothing

        Dim ou2 As OutdoorUnit = Nothing

        ' Create and PACFloorDuct_2Line_AutoTubing call this only with two outdoor units. ou1 is
        ' the lower unit when they are stacked and the left unit otherwise.
        If _ts.OutdoorUnits.Count = 2 Then
            i = 0   'OUを替えるための変数
            'OUが上下か左右か
            If Math.Abs(_ts.OutdoorUnits.ItemAt(0).Shape.Pin.X - _ts.OutdoorUnits.ItemAt(1).Shape.Pin.X) < 0.0001 Then
                '上下
                'Y座標の小さいOUを１台目にする
                i = If(_ts.OutdoorUnits.ItemAt(0).Shape.Pin.Y < _ts.OutdoorUnits.ItemAt(1).Shape.Pin.Y, 0, 1)
            Else
                '左右
                '左のOUを１台目にする
                i = If(_ts.OutdoorUnits.ItemAt(0).Shape.Pin.X < _ts.OutdoorUnits.ItemAt(1).Shape.Pin.X, 0, 1)
            End If
            ou1 = _ts.OutdoorUnits.ItemAt(i)
            ou2 = _ts.OutdoorUnits.ItemAt(1 - i)
        End If

        'OU範囲が室内機範囲を超えている場合
        tube_outdy = Math.Min(_iuRangeRect.Left, _ouRangeRect.Left)
        tube_outby = Math.Max(_iuRangeRect.Right, _ouRangeRect.Right)

        Dim t As Tube
        Dim tubeShape As SdoPolylineShape
        Dim point1 As SdoPoint
        '室外機と室内機を繋げる冷媒配管
        ' 配管オブジェクト生成
        t = _ts.Tubes.Add

        ' 配管図形挿入
        tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
        tubeShape.Tag = t
        t.Shape = tubeShape
        _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

        ' Shapeの座標リストに室外ユニットの添付座標追加
        Dim ouShape As SdoImageShape = ou1.Shape
        point1 = ouShape.Pin
        tubeShape.Vertexes.Add(point1)
        ouShape.Pin = point1


        ' The direct route is used only when the indoor pin is below the outdoor Bottom and the
        ' two outdoor units are not stacked; otherwise the tube goes out to tube_outdy and around.
        If iu.Shape.Pin.Y < _ouRangeRect.Bottom And Math.Abs(_ts.OutdoorUnits.ItemAt(0).Shape.Pin.X - _ts.OutdoorUnits.ItemAt(1).Shape.Pin.X) > 0.0001 Then      'GHP用
            ' If the outdoor range does not extend left of the indoor range, ou1 drops to the
            ' indoor Top and turns there. Otherwise it drops to the indoor stub row, pin Y + 100 -
            ' _iuOffsetY.
            If _ouRangeRect.Left >= _iuRangeRect.Left Then
                'OU>IU　配管の描き方
                tubeShape.Vertexes.Add(ou1.Shape.Pin.X, _iuRangeRect.Top)
                tubeShape.Vertexes.Add(iu.Shape.FunctionPoints.Item(0).Location.X, _iuRangeRect.Top)

            Else
                'OU<IU　配管の描き方
                tubeShape.Vertexes.Add(ou1.Shape.Pin.X, iu.Shape.Pin.Y + 100 - _iuOffsetY)
                tubeShape.Vertexes.Add(iu.Shape.FunctionPoints.Item(0).Location.X, iu.Shape.Pin.Y + 100 - _iuOffsetY)
            End If
        Else
            ' Around route: down to ou1's stub row, out to the left column, along it to the indoor
            ' stub row, then across to function point 0.
            tubeShape.Vertexes.Add(ou1.Shape.Pin.X, ou1.Shape.Pin.Y - 100 + _ouOffsetY)
            tubeShape.Vertexes.Add(tube_outdy, ou1.Shape.Pin.Y - 100 + _ouOffsetY)
            tubeShape.Vertexes.Add(tube_outdy, iu.Shape.Pin.Y + 100 - _iuOffsetY)
            tubeShape.Vertexes.Add(iu.Shape.FunctionPoints.Item(0).Location.X, iu.Shape.Pin.Y + 100 - _iuOffsetY)
        End If

        ' IUの座標はFP1を参照した方が正確（配管とFP1の間に隙間がある場合、該当郊外に座標を追加する）
        tubeShape.Vertexes.Add(iu.Shape.FunctionPoints.Item(0).Location.X, iu.Shape.FunctionPoints.Item(0).Location.Y)

        tubeShape.Refresh()

        t = _ts.Tubes.Add

        ' 配管図形挿入
        tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
        tubeShape.Tag = t
        t.Shape = tubeShape
        _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)

        ' Shapeの座標リストに室外ユニットの添付座標追加
        ouShape = ou2.Shape
        point1 = ouShape.Pin
        tubeShape.Vertexes.Add(point1)
        ouShape.Pin = point1

        ' Mirror route for ou2 on the right: it uses function point 1, the right column
        ' tube_outby, and compares the outdoor Right edge with the indoor Right edge.
        If iu.Shape.Pin.Y < _ouRangeRect.Bottom And Math.Abs(_ts.OutdoorUnits.ItemAt(0).Shape.Pin.X - _ts.OutdoorUnits.ItemAt(1).Shape.Pin.X) > 0.0001 Then      'GHP用
            If _ouRangeRect.Right <= _iuRangeRect.Right Then
                'IU>OU　配管の描き方
                tubeShape.Vertexes.Add(ou2.Shape.Pin.X, _iuRangeRect.Top)
                tubeShape.Vertexes.Add(iu.Shape.FunctionPoints.Item(1).Location.X, _iuRangeRect.Top)

            Else
                'IU<OU　配管の描き方
                tubeShape.Vertexes.Add(ou2.Shape.Pin.X, iu.Shape.Pin.Y + 100 - _iuOffsetY)
                tubeShape.Vertexes.Add(iu.Shape.FunctionPoints.Item(1).Location.X, iu.Shape.Pin.Y + 100 - _iuOffsetY)
            End If
        Else
            tubeShape.Vertexes.Add(ou2.Shape.Pin.X, ou2.Shape.Pin.Y - 100 + _ouOffsetY)
            tubeShape.Vertexes.Add(tube_outby, ou2.Shape.Pin.Y - 100 + _ouOffsetY)
            tubeShape.Vertexes.Add(tube_outby, iu.Shape.Pin.Y + 100 - _iuOffsetY)
            tubeShape.Vertexes.Add(iu.Shape.FunctionPoints.Item(1).Location.X, iu.Shape.Pin.Y + 100 - _iuOffsetY)
        End If

        'IUの選択は上と同様iuOffsetがあると行が部分消えするため（Function Pointを参照させる）
        tubeShape.Vertexes.Add(iu.Shape.FunctionPoints.Item(1).Location.X, iu.Shape.FunctionPoints.Item(1).Location.Y)

        tubeShape.Refresh()

    End Sub
#End Region

#Region "ダブルツインの自動配管"

    ''' <summary>
    ''' ダブルツインパターン（室外機1台、室内機4台）の自動配管を行う。室内機をＸ座標の昇順で2台ずつ
    ''' 組にし、各組を二次分岐で、二つの組を室外機の下の一次分岐で合流させる。
    ''' </summary>
    Protected Sub DoubleTwinAutoTubing()
        ' Sorted by pin X. Units that share an X collapse into one entry, so fewer than four
        ' distinct X values produce the count warning.
        Dim us As New SortedList(Of Double, IndoorUnit)
        Dim w1 As String

        ' 室内ユニットをＸ座標の昇順でソート
        For Each iu As IndoorUnit In _ts.IndoorUnits
            If Not us.ContainsKey(iu.Shape.Pin.X) Then
                us.Add(iu.Shape.Pin.X, iu)
            End If
        Next

        w1 = ""

        ' エラーメッセージ送出（三分岐と同じ条件）
        If _iuRangeRect.Top > _ouRangeRect.Bottom Then
            w1 = _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 22)
        ElseIf us.Count < 4 Then
            w1 = _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 23)
        End If

        If w1.Length > 0 Then
            w1 = w1 + vbCrLf + _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 30)
            MessageBox.Show(w1, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim o1 As OutdoorUnit = _ts.OutdoorUnits.ItemAt(0)

        ' 一次分岐の高さ：室内と室外が接している場合は室外機の下、それ以外は上と下の真ん中
        Dim y1 As Double
        ' Example: an outdoor Bottom of 800 and an indoor Top of 500 give y1 650; touching ranges
        ' use the outdoor stub end instead.
        If _iuRangeRect.Top = _ouRangeRect.Bottom Then
            y1 = o1.Shape.Pin.Y - 100 + _ouOffsetY
        Else
            y1 = _ouRangeRect.Bottom - (_ouRangeRect.Bottom - _iuRangeRect.Top) / 2
        End If
        ' 二次分岐の高さ：室内機範囲の上端
        Dim y2 As Double = _iuRangeRect.Top - _iuOffsetY

        ' 二次分岐は各組の中央、一次分岐は室外機が二つの二次分岐の間にあればその真下、なければ中央
        Dim x2() As Double = {(us.Keys(0) + us.Keys(1)) / 2, (us.Keys(2) + us.Keys(3)) / 2}
        Dim x1 As Double = o1.Shape.Pin.X
        If x1 <= x2(0) OrElse x1 >= x2(1) Then x1 = (x2(0) + x2(1)) / 2

        ' 室外ユニットと一次分岐を接続する冷媒配管
        If Math.Abs(x1 - o1.Shape.Pin.X) > 0.0001 Then
            ' When x1 has moved, the outdoor tube jogs at yo, halfway between the pin and y1; e.g.
            ' a pin at Y 900 and y1 650 give yo 775.
            Dim yo As Double = (o1.Shape.Pin.Y + y1) / 2
            AddRefrigerantTube(o1.Shape.Pin, New SdoPoint(o1.Shape.Pin.X, yo), New SdoPoint(x1, yo), New SdoPoint(x1, y1))
        Else
            AddRefrigerantTube(o1.Shape.Pin, New SdoPoint(x1, y1))
        End If

        ' For each pair, one tube runs from the primary point across at y1 and down to y2 above
        ' the pair centre. Then each unit of the pair gets a tube up to y2 and across to that
        ' centre.
        For k As Integer = 0 To 1
            ' 一次分岐から二次分岐
            AddRefrigerantTube(New SdoPoint(x1, y1), New SdoPoint(x2(k), y1), New SdoPoint(x2(k), y2))

            ' 二次分岐から組の室内ユニット
            For i As Integer = 2 * k To 2 * k + 1
                Dim pin As SdoPoint = us.Values(i).Shape.Pin
                AddRefrigerantTube(pin, New SdoPoint(pin.X, y2), New SdoPoint(x2(k), y2))
            Next
        Next

    End Sub
#End Region

#Region "GHPデュアルツインの自動配管"

    ''' <summary>
    ''' GHPデュアルツインパターン（室外機4台）の自動配管を行う。室外機をＸ座標の昇順で2台ずつ組にし、
    ''' 各組をGHPツインと同じく1台の室内機の接続点0と1に接続する（室内機が1台の場合、2組目は接続点2と3）。
    ''' </summary>
    Protected Sub GHPDualTwinAutoTubing()
        Dim ous As New List(Of OutdoorUnit)
        Dim ius As New List(Of IndoorUnit)

        For Each ou As OutdoorUnit In _ts.OutdoorUnits
            ous.Add(ou)
        Next
        ' 左のOUから（同じＸ座標ならY座標の小さいOUから）
        ous.Sort(Function(a, b) If(Math.Abs(a.Shape.Pin.X - b.Shape.Pin.X) < 0.0001, a.Shape.Pin.Y.CompareTo(b.Shape.Pin.Y), a.Shape.Pin.X.CompareTo(b.Shape.Pin.X)))
        For Each iu As IndoorUnit In _ts.IndoorUnits
            ius.Add(iu)
        Next
        ius.Sort(Function(a, b) a.Shape.Pin.X.CompareTo(b.Shape.Pin.X))

        ' 1台の室内機に2組つなぐ場合は接続点が4つ必要
        If ius.Count = 1 AndAlso ius(0).Shape.FunctionPoints.Count < 4 Then
            Dim w1 As String = _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 23)
            w1 = w1 + vbCrLf + _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 30)
            MessageBox.Show(w1, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' 外回りの配管の位置（組ごとに10ずらす）
        Dim tube_outdy As Double = Math.Min(_iuRangeRect.Left, _ouRangeRect.Left)
        Dim tube_outby As Double = Math.Max(_iuRangeRect.Right, _ouRangeRect.Right)

        For k As Integer = 0 To 1
            ' Math.Min keeps the index at 0 when there is a single indoor unit, so both groups use
            ' it; fpBase is then 2 for the second group, and 0 in every other case.
            Dim iu As IndoorUnit = ius(Math.Min(k, ius.Count - 1))
            Dim fpBase As Integer = If(ius.Count = 1, 2 * k, 0)
            For j As Integer = 0 To 1
                ' Create chooses this pattern only with four outdoor units, so indices 0 to 3
                ' always exist.
                Dim ou As OutdoorUnit = ous(2 * k + j)
                Dim fp As SdoPoint = iu.Shape.FunctionPoints.Item(fpBase + j).Location
                ' Each of the four tubes gets its own elbow row, 10 lower than the previous one: a
                ' pin at Y 300 with an offset of 40 gives 360, 350, 340 and 330.
                Dim yi As Double = iu.Shape.Pin.Y + 100 - _iuOffsetY - 10 * (2 * k + j)
                ' When the indoor unit is below the outdoor range, each outdoor unit drops
                ' straight to its elbow row and turns to its function point; otherwise the tube
                ' goes out around both ranges.
                If iu.Shape.Pin.Y < _ouRangeRect.Bottom Then
                    ' 室内機が室外機より下：室外機から真下に下ろして横に引く
                    AddRefrigerantTube(ou.Shape.Pin, New SdoPoint(ou.Shape.Pin.X, yi), New SdoPoint(fp.X, yi), fp)
                Else
                    ' それ以外：組の1台目は左、2台目は右の外側を回す
                    Dim yo As Double = ou.Shape.Pin.Y - 100 + _ouOffsetY
                    ' Group 0 uses the outer columns themselves, and group 1 runs 10 further out;
                    ' e.g. tube_outdy 100 gives 100 for the first group and 90 for the second.
                    Dim edge As Double = If(j = 0, tube_outdy - 10 * k, tube_outby + 10 * k)
                    AddRefrigerantTube(ou.Shape.Pin, New SdoPoint(ou.Shape.Pin.X, yo), New SdoPoint(edge, yo),
                                       New SdoPoint(edge, yi), New SdoPoint(fp.X, yi), fp)
                End If
            Next
        Next

    End Sub
#End Region

#Region "PAC設備用の自動配管"

    ''' <summary>
    ''' PAC設備用（850・1120・1400形）の自動配管を行う。室外機1台と室内機1台を1本の冷媒配管で接続
    ''' する。台数がそれ以外の場合は基本配管パターンとする。
    ''' </summary>
    Protected Sub PACFloorDuct_1Line_AutoTubing()
        ' Any count other than one outdoor and one indoor unit falls back to the basic pattern,
        ' which also runs the reducer step.
        If _ts.OutdoorUnits.Count <> 1 OrElse _ts.IndoorUnits.Count <> 1 Then
            BasicAutoTubing()
            Exit Sub
        End If

        Dim ou As OutdoorUnit = _ts.OutdoorUnits.ItemAt(0)
        Dim iu As IndoorUnit = _ts.IndoorUnits.ItemAt(0)
        Dim fp As SdoPoint = iu.Shape.FunctionPoints.Item(0).Location
        Dim yi As Double = iu.Shape.Pin.Y + 100 - _iuOffsetY

        ' When the indoor unit is below the outdoor range, the tube drops from the outdoor pin to
        ' the indoor stub row, then runs across and into function point 0.
        If iu.Shape.Pin.Y < _ouRangeRect.Bottom Then
            AddRefrigerantTube(ou.Shape.Pin, New SdoPoint(ou.Shape.Pin.X, yi), New SdoPoint(fp.X, yi), fp)
        Else
            ' 室内機が室外機より上：外側（左）を回す
            Dim yo As Double = ou.Shape.Pin.Y - 100 + _ouOffsetY
            ' The left outer column is the smaller Left edge of the indoor and outdoor ranges.
            Dim edge As Double = Math.Min(_iuRangeRect.Left, _ouRangeRect.Left)
            AddRefrigerantTube(ou.Shape.Pin, New SdoPoint(ou.Shape.Pin.X, yo), New SdoPoint(edge, yo),
                               New SdoPoint(edge, yi), New SdoPoint(fp.X, yi), fp)
        End If
    End Sub

    ''' <summary>
    ''' PAC設備用（1600形）の自動配管を行う。室外機2台を1台の室内機の接続点0と1に2系統で接続する
    ''' （GHPツインと同じ）。台数がそれ以外の場合は基本配管パターンとする。
    ''' </summary>
    Protected Sub PACFloorDuct_2Line_AutoTubing()
        ' Two outdoor units with one indoor unit reuse the GHP twin routing; any other count uses
        ' the basic pattern.
        If _ts.OutdoorUnits.Count = 2 AndAlso _ts.IndoorUnits.Count = 1 Then
            GHPTwinAutoTubing()
        Else
            BasicAutoTubing()
        End If
    End Sub

    ''' <summary>
    ''' 座標を順に結ぶ冷媒配管を1本追加する。
    ''' </summary>
    Private Function AddRefrigerantTube(ByVal ParamArray points() As SdoPoint) As Tube
        ' Same setup as the inline blocks: a Tube and a right-angle polyline linked both ways and
        ' initialised as refrigerant tubing, with vertices added in argument order. The callers
        ' ignore the returned Tube.
        Dim t As Tube = _ts.Tubes.Add
        Dim tubeShape As SdoPolylineShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
        tubeShape.Tag = t
        t.Shape = tubeShape
        _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)
        For Each pt As SdoPoint In points
            tubeShape.Vertexes.Add(pt.X, pt.Y)
        Next
        tubeShape.Refresh()
        Return t
    End Function
#End Region

#Region "配管ヘッダージョイントオブジェクトの自動配管"

    ''' <summary>
    ''' ツーウェイ、三分岐配管ヘッダージョイントオブジェクトの自動配管を行う
    ''' </summary>
    Public Function HeaderJointAutoTubing() As Boolean
        Dim hj As HeaderJoint
        Dim cnt_hj As Integer
        Dim cnt_iu, max As Integer
        Dim point1 As SdoPoint
        Dim tubeShape As SdoPolylineShape
        Dim t As Tube
        Dim totalHj_y As Double
        Dim idx As Integer
        Dim w1 As String = ""
        Dim blocK_r As SdoRectangle
        Dim fp As Integer

        Dim ret As Boolean
        ret = False


        hj = Nothing
        cnt_hj = 0
        ' Selected indoor units keyed by pin X, so iteration runs left to right; when two units
        ' share an X, only the first is kept.
        Dim iuSmap As New SortedList(Of Double, IndoorUnit)
        cnt_iu = 0
        max = 0
        blocK_r = New SdoRectangle(Double.MaxValue, 0, 0, Double.MaxValue)
        totalHj_y = 0 '室内機の一番上の座標
        fp = 0

        ' 選択アイテムでループ
        For Each s As SdoShape In _ts.SdoPage.Selection
            If TypeOf s.Tag Is IndoorUnit Then
                Dim iu As IndoorUnit
                iu = s.Tag
                If Not iuSmap.ContainsKey(s.Pin.X) Then
                    iuSmap.Add(s.Pin.X, iu)
                End If
                cnt_iu = cnt_iu + 1
            ElseIf TypeOf s.Tag Is HeaderJoint Then
                hj = s.Tag
                cnt_hj = cnt_hj + 1
            End If
        Next

        ' More than one selected header joint produces a warning and a False result.
        If cnt_hj > 1 Then
            w1 = _root.TextManager.GetText(5015)
            w1 &= vbCrLf & _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 30)
            MessageBox.Show(w1, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return ret
        Else

            ' Indoor units are joined to function points from index 2 upward, so a six-point
            ' header serves up to four units (points 2 to 5), and any other header up to eight.
            If hj.Shape.FunctionPoints.Count = 6 Then
                max = 4
            Else
                max = 8
            End If

            If cnt_iu > max Then
                'エラーメッセージの表示
                w1 = _root.TextManager.GetText(5016)
                w1 &= vbCrLf & _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 30)
                MessageBox.Show(w1, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Return ret
            End If

            ' A mismatch means two selected indoor units share an X. The selection is refused,
            ' because the map keyed by X has kept only one of them.
            If iuSmap.Count <> cnt_iu Then
                w1 = _root.TextManager.GetText(5019)
                w1 &= vbCrLf & _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 30)
                MessageBox.Show(w1, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Return ret
            End If


            ' blocK_r becomes the union of the selected units' block rectangles, and totalHj_y
            ' their highest pin Y.
            For Each iu2 As IndoorUnit In iuSmap.Values
                Dim b1 As SdoRectangle = GetBlockRect(iu2.Shape.Pin)
                ' 左上座標の更新 
                If blocK_r.Left > b1.Left Then blocK_r.Left = b1.Left
                If blocK_r.Top < b1.Top Then blocK_r.Top = b1.Top
                ' 右下座標の更新 
                If blocK_r.Right < b1.Right Then blocK_r.Right = b1.Right
                If blocK_r.Bottom > b1.Bottom Then blocK_r.Bottom = b1.Bottom


                If totalHj_y < iu2.Shape.Pin.Y Then
                    totalHj_y = iu2.Shape.Pin.Y
                End If

            Next


            '三分岐・ヘッダージョイントの座標が室内機の座標から下になっている場合警告を出す
            If hj.Shape.Pin.Y < totalHj_y Then
                w1 = _root.TextManager.GetText(5017)
                w1 &= vbCrLf & _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 30)
                MessageBox.Show(w1, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Return ret
            End If

            '何らかの理由で重なっている時、警告を出す。
            If Math.Abs(hj.Shape.Pin.Y - totalHj_y) < 10 * (8 + cnt_iu - 1) Then
                w1 = _root.TextManager.GetText(5018)
                w1 &= vbCrLf & _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 30)
                MessageBox.Show(w1, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Return ret
            End If

            'すでに端子から直接引いてる配管を削除する
            For Each iu As IndoorUnit In iuSmap.Values
                If iu.InItems.Count > 0 AndAlso TypeOf iu.InItems(0) Is Tube Then
                    t = iu.InItems(0)

                    If t.Shape IsNot Nothing Then
                        If _ts.SdoPage.Shapes.Contains(t.Shape) Then _ts.SdoPage.Shapes.Remove(t.Shape, True)
                    End If

                    If t.SizeText IsNot Nothing Then
                        If t.SizeText.Shape IsNot Nothing Then
                            If _ts.SdoPage.Shapes.Contains(t.SizeText.Shape) Then _ts.SdoPage.Shapes.Remove(t.SizeText.Shape, True)
                        End If
                        _ts.Comments.Remove(t.SizeText)
                    End If

                    _ts.Tubes.Remove(t)
                End If
            Next

            'IUとHJの位置を比べHJより左に(小さい)数をカウントする。
            For idx = 0 To iuSmap.Count - 1
                If iuSmap.Values(idx).Shape.Pin.X < hj.Shape.FunctionPoints.Item(idx + 2).Location.X Then
                    fp = fp + 1
                End If
            Next


            'fP数を基準に始点の配管始点を描き始める。
            For idx = 0 To iuSmap.Count - 1
                ' 配管オブジェクト生成
                t = _ts.Tubes.Add
                ' 配管図形挿入
                tubeShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
                tubeShape.Tag = t
                t.Shape = tubeShape
                _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(tubeShape, InputModeTypes.冷媒配管, 0)
                tubeShape.Vertexes.Add(iuSmap.Values(idx).Shape.Pin)
                ' Elbow rows nest. With blocK_r.Top 500, an offset of 40 and fp 2, the left units
                ' idx 0 and 1 get 470 and 460, and the right units idx 2 and 3 get 450 and 460.
                If idx < fp Then
                    'HJより左側の室内機
                    point1 = New SdoPoint(iuSmap.Values(idx).Shape.Pin.X, blocK_r.Top - _iuOffsetY + (10 * (fp - idx - 1)))
                Else
                    'HJより右側の室内機
                    point1 = New SdoPoint(iuSmap.Values(idx).Shape.Pin.X, blocK_r.Top - _iuOffsetY - 10 + (10 * (idx - fp)))

                End If
                tubeShape.Vertexes.Add(point1)


                ' A unit whose X differs from its point's X gets a horizontal leg to it. A unit
                ' already aligned gets no leg and raises fp by one, so later units compute their
                ' elbow rows as if one more unit stood left of the header.
                If Math.Abs(point1.X - hj.Shape.FunctionPoints.Item(idx + 2).Location.X) > 0.0001 Then
                    '最初の折れ点を追加
                    point1 = New SdoPoint(hj.Shape.FunctionPoints.Item(idx + 2).Location.X, point1.Y)
                    tubeShape.Vertexes.Add(point1)
                Else
                    'オフセットされていない場合、縦行の配管開始を繋げる位置の調整
                    fp = fp + 1
                End If

                ' The last vertex drops or rises to the header point's Y at the current X.
                tubeShape.Vertexes.Add(point1.X, hj.Shape.FunctionPoints.Item(idx + 2).Location.Y)
                tubeShape.Refresh()

            Next

            '自動配管のときに端子と折れ線が重複する場合があるため、ポリゴンを再編集する
            _root.MainWindow.SdoWrapper.CollectPolygonShapes(_ts.SdoPage.Shapes, ReservedLayerKeys.RefrigerantTubing, Nothing)

            ' True is set only after every tube has been drawn; each warning path returns False.
            ret = True

        End If

        Return ret

    End Function
#End Region

End Class
End Namespace
