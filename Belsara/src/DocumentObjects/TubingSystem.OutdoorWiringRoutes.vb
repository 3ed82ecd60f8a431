' Builds wiring routes in a tubing-system drawing by chaining straight segments through
' ConnectVertices on this TubingSystem, working only from pin coordinates and the block rectangles
' that SpgGlobalModule.GetBlockRect returns for them. AutoControlWiringCreateOu walks the OU shape
' list. For each shape it drops a short stub stepVert past the block bottom, then picks where the
' horizontal run ends from the neighbouring shapes, the OU and IU range rectangles, the end shape
' and the top-left IU shape. AutoControlWiringCreateOuIuLink draws the link from the end OU shape
' to the top-left IU shape. That link is usually a vertical run to a level stepOuVert above a
' block top, followed by a horizontal run to the IU pin. Neighbour lookups report "none found" as
' zero coordinates, and both methods branch on that.
Imports Belsara.DrawingObjects
Imports Talvato

Namespace DocumentObjects

Partial Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)


#Region "SPG追加メソッド"

#Region "配線ユーティリティ"

#Region "配線ルート作成 - ユニット配線"

    ''' <summary>
    ''' Draws every OU shape's route in list order. A shape with no right neighbour (rOuVertices.X =
    ''' 0) that is not rightBottomOuShape gets a multi-segment route down to a lower level. Every
    ''' other shape gets one horizontal run, chosen from ouLocation, linkLocation and lineMulti.
    ''' Segments are only added, never removed, so calling it twice duplicates them.
    ''' </summary>
    Private Sub AutoControlWiringCreateOu(ByVal ouRectList As List(Of SdoShape), ByVal _ouRangeRect As SpgGlobalModule.SdoRectangle, ByVal endOuShape As SdoShape, ByVal rightBottomOuShape As SdoShape, ByVal _iuRangeRect As SpgGlobalModule.SdoRectangle, ByVal leftTopIuShape As SdoShape, ByVal ouLocation As UnitLocation, ByVal lineMulti As Boolean, Optional ByVal linkLocation As UnitLocation = UnitLocation.None)


        Const stepHori = 10.0 '横方向間隔
        ' stepVert (10) is the offset used almost everywhere, both for the stub past a block
        ' bottom and for shifting a run off a block's left edge.
        Const stepVert = 10.0 '縦方向間隔
        ' stepOuVert is combined with the literal 100 offsets below to place the lower route level
        ' relative to a neighbour's Y.
        Const stepOuVert = 20.0 'OU線間の縦方向間隔
        Const stepMargin = 30.0 '最右OU-IU線間の縦方向間隔
        Const deleteMargin = 40.0 '削除マージン

        Dim ouRect As SpgGlobalModule.SdoRectangle
        Dim baseVertices As SdoPoint ' 基準配線頂点
        Dim rOuVertices As SdoPoint ' 軸OUユニット配線ユニット右端の点
        Dim lOuVertices As SdoPoint ' 軸OUユニット配線ユニット左端の点
        Dim lastOuVertices As SdoPoint ' ユニット配線最終頂点
        Dim unitX As Double ' 基準となるユニットの配線x座標
        Dim unitY As Double ' 基準となるユニットの配線y座標
        Dim tmpx1 As SdoPoint ' 一時格納用座標
        Dim rightMostOu As SdoPoint
        Dim hOuMostRight As SdoPoint
        Dim rOuMostRight As Double '縦OUユニットの右端
        Dim oldX As Double ' 前X座標
        Dim lDest As Double '終了点のX座標を格納する
        Dim unitHmargin As Double '横余白
        Dim unitVmargin As Double '縦余白
        Dim multiUnitVmargin As Double

        'Unitの詳細をループする
        For Each ouShape As SdoShape In ouRectList
            ' The shape's own block rectangle is recomputed on each pass, and every "Bottom +
            ' stepVert" level in this pass comes from it.
            ouRect = SpgGlobalModule.GetBlockRect(ouShape.Pin)
            ' grp is simply Me, so calls through grp and the bare ConnectVertices calls all add to
            ' this same TubingSystem.
            Dim grp As TubingSystem = Me


            'ユニットシェイプの配線
            grp.ConnectVertices(ouShape.Pin, New SdoPoint(ouShape.Pin.X, ouRect.Bottom + stepVert))
            '横配線の開始点、座標を取得
            baseVertices = New SdoPoint(ouShape.Pin.X, ouRect.Bottom + stepVert)
            '左側点座標の取得
            lOuVertices = getUnitLeftRangeRect(ouRectList, ouShape.Pin)
            '右側点座標の取得
            rOuVertices = getUnitRightRangeRect(ouRectList, ouShape.Pin)

            '横配線の終了点の座標を取得する
            '縦OU右側
            If rOuVertices.X = 0 AndAlso Not ouShape.Equals(rightBottomOuShape) Then
                '縦OUの右側処理


                '横配線の終了座標を取得する
                '終点が縦OUの場合、1つ前のユニットに先に処理を行う

                lDest = ouRect.Left

                ' An X of zero from the left lookup means no left neighbour. In that case the run
                ' ends at the shape's own left edge, pushed in by stepVert when lineMulti is set
                ' (left 500 gives 510).
                If lOuVertices.X <> 0 Then
                    '前rectの値を取得
                    lDest = lOuVertices.X
                Else
                    '配線が掛かっていない
                    If lineMulti Then
                        '２つ目以降の配線がかかっている場合、余白を再計算する。
                        lDest = lDest + stepVert
                    End If
                End If

                'UnitVetices をつなぐ
                grp.ConnectVertices(baseVertices, New SdoPoint(lDest, ouRect.Bottom + stepVert))

                '縦軸の座標の開始 / この時、基準点をセットする
                If lineMulti Then
                    ' With lineMulti, the corner X is the left neighbour's block left plus
                    ' stepVert. It falls back to the shape's own pin when the lookup returns
                    ' (0,0), e.g. a block left of 300 gives 310.
                    Dim rectList As SdoPoint = getUnitLeftRangeRect(ouRectList, ouShape.Pin)
                    If rectList.X = 0 AndAlso rectList.Y = 0 Then
                        rectList = ouShape.Pin
                    End If
                    Dim unit As SpgGlobalModule.SdoRectangle = SpgGlobalModule.GetBlockRect(rectList)
                    lDest = unit.Left
                    lDest = lDest + stepVert
                Else
                    ' Without lineMulti, the corner X is the smaller of the end OU block left and
                    ' the top-left IU block left (400 and 350 give 350).
                    Dim i As SpgGlobalModule.SdoRectangle = SpgGlobalModule.GetBlockRect(endOuShape.Pin)
                    Dim baseX As Double = i.Left

                    If baseX > SpgGlobalModule.GetBlockRect(leftTopIuShape.Pin).Left Then
                        lDest = SpgGlobalModule.GetBlockRect(leftTopIuShape.Pin).Left
                    Else
                        lDest = SpgGlobalModule.GetBlockRect(endOuShape.Pin).Left
                    End If

                End If
                ' lastOuVertices is the lower corner of the route. Its X is the corner X just
                ' chosen, and its Y is set below.
                lastOuVertices = New SdoPoint(lDest, 0)
                '縦軸座標の取得
                rightMostOu = getUnitBottomRangeRect(ouRectList, ouShape.Pin)

                'yの座標を取得する
                If rightMostOu.Y = 0 Then
                    ' With no lower neighbour (Y = 0), the level is the OU range bottom minus 200
                    ' minus stepHori (bottom 1000 gives 790). Otherwise it is the neighbour's Y +
                    ' 100 - stepOuVert (Y 600 gives 680).
                    lastOuVertices.Y = _ouRangeRect.Bottom - 200 - stepHori
                Else
                    lastOuVertices.Y = rightMostOu.Y + 100 - stepOuVert
                End If

                ' rightMostPoint shares lastOuVertices' Y, so joining the two always yields a
                ' horizontal segment.
                Dim rightMostPoint As SdoPoint = New SdoPoint(0, lastOuVertices.Y)

                ' 横配線最終x座標の取得
                '最も右にあるOUの縦座標を取得する
                unitY = _ouRangeRect.Left
                ' This undoes the +100 - stepOuVert offset (680 returns to 600). Paired with the
                ' OU range left edge, it forms the search point for the right-most shape on that
                ' row.
                oldX = lastOuVertices.Y - 100 + stepOuVert
                rOuMostRight = 0

                '取得した縦座標と合致するユニットを探す
                tmpx1 = New SdoPoint(unitY, oldX)
                '最も右にあるユニットを求める
                hOuMostRight = getUnitRightMostRangeRect(ouRectList, tmpx1)

                ' A non-zero result makes rOuMostRight that shape's block right edge. Otherwise
                ' rOuMostRight stays 0.
                If hOuMostRight.X <> 0 OrElse hOuMostRight.Y <> 0 Then
                    unitY = hOuMostRight.X

                    Dim rectList As SpgGlobalModule.SdoRectangle = SpgGlobalModule.GetBlockRect(hOuMostRight)
                    rOuMostRight = rectList.Right
                End If

                unitHmargin = stepHori
                unitVmargin = stepHori * 3 '縦余白

                ' The horizontal run stops stepVert short of the right-most block's right edge,
                ' e.g. right 900 gives 890.
                rightMostPoint.X = rOuMostRight - stepVert

                '横座標縦座標の取得
                '一気に取得するとなると、最終点がとれないので、横座標を取得してから座標指定する
                If lastOuVertices.X <> rightMostPoint.X Then
                    ' The horizontal segment is drawn only when its ends differ, which avoids a
                    ' zero-length segment. After it, the code adds the vertical from the stub
                    ' corner down to lastOuVertices, then a vertical at rightMostPoint.X to
                    ' rightMostOu.Y - 100 + stepVert.
                    ConnectVertices(lastOuVertices, rightMostPoint)
                End If

                '最終点から前の点をつなげる。
                grp.ConnectVertices(New SdoPoint(lDest, ouRect.Bottom + stepVert), lastOuVertices)
                '前の点から終了点につなげる
                grp.ConnectVertices(rightMostPoint, New SdoPoint(rightMostPoint.X, rightMostOu.Y - 100 + stepVert))

                '最後の点を取得する
                '縦線の取得
                '最後の横線の緯度を取得する
                Dim lastX As Double
                ' lY is the level of the final horizontal run, for example 600 - 100 + 10 = 510.
                Dim lY As Double
                Dim destlX As Double

                lastX = rightMostPoint.X
                unitX = 0
                lY = rightMostOu.Y - 100 + stepVert
                ' -300 marks "no target found yet". The first matching shape always replaces it.
                destlX = -300

                '対象座標にユニットが存在するか
                '稼働部ループ（Unit）
                For Each _shape As SdoShape In ouRectList
                    ' Scans every shape for blocks whose top lies exactly stepOuVert past the
                    ' route level, keeping the largest pin X. The comparison is exact equality on
                    ' Double values.
                    Dim rec As SpgGlobalModule.SdoRectangle
                    rec = SpgGlobalModule.GetBlockRect(_shape.Pin)

                    ' 対象座標にユニットが存在する
                    If rec.Top = rightMostPoint.Y + stepOuVert Then
                        If destlX = -300 Then
                            ' 基準となる座標がセットされていない（初回）
                            destlX = _shape.Pin.X
                        Else
                            ' 基準となる座標がセットされている（2回目以降）
                            If _shape.Pin.X > destlX Then
                                destlX = _shape.Pin.X
                            End If
                        End If
                    End If
                Next

                ' 目的座標が一度でも更新された場合
                If destlX <> -300 Then

                    ' The final run goes from the vertical's X to the right-most matching pin at
                    ' lY, and is skipped when the two X values are equal.
                    unitX = destlX

                    If lastX <> unitX Then
                        ' 配線ルート作成
                        grp.ConnectVertices(New SdoPoint(lastX, lY), New SdoPoint(unitX, lY))

                    End If
                End If


            Else
                '右側処理
                '左側座標が０である場合
                If lOuVertices.X = 0 Then

                    ' This is the branch for shapes with a right neighbour, or the right-bottom
                    ' shape. With no left neighbour, a shape in the end shape's row under Bottom
                    ' placement draws from the end shape's pin, not its own, to the leftmost of
                    ' the two range rectangles.
                    If ouShape.Pin.Y = endOuShape.Pin.Y AndAlso ouLocation = UnitLocation.Bottom Then
                        Dim rightx As Double
                        ' rightx takes the smaller left edge of the two ranges, e.g. OU 120 and IU
                        ' 80 give 80.
                        If _ouRangeRect.Left < _iuRangeRect.Left Then
                            rightx = _ouRangeRect.Left
                        Else
                            rightx = _iuRangeRect.Left
                        End If

                        grp.ConnectVertices(New SdoPoint(endOuShape.Pin.X, SpgGlobalModule.GetBlockRect(endOuShape.Pin).Bottom + stepVert), New SdoPoint(rightx, SpgGlobalModule.GetBlockRect(endOuShape.Pin).Bottom + stepVert))
                    Else
                        '縦OUコネクトとIUコネクトのx座標が等しい場合（横コネクト線なし）
                        If ouShape.Pin.Y = endOuShape.Pin.Y AndAlso ouLocation = UnitLocation.Left AndAlso linkLocation = UnitLocation.None Then
                            ' Left placement with no link: with lineMulti the run lies exactly on
                            ' the block bottom. Without lineMulti it starts at the right-most
                            ' shape's X at bottom + stepVert. Either way it ends at the top-left
                            ' IU block's left edge.
                            If lineMulti Then
                                'OUコネクトの縦座標（縦座標である）場合
                                grp.ConnectVertices(New SdoPoint(ouShape.Pin.X, ouRect.Bottom), New SdoPoint(SpgGlobalModule.GetBlockRect(leftTopIuShape.Pin).Left, ouRect.Bottom))
                            Else
                                ' When the right-most lookup returns (0,0), the shape's own pin is
                                ' used as the start.
                                Dim rOulastVertices As SdoPoint = getUnitRightMostRangeRect(ouRectList, ouShape.Pin)

                                If rOulastVertices.X = 0 AndAlso rOulastVertices.Y = 0 Then
                                    rOulastVertices = ouShape.Pin
                                End If
                                grp.ConnectVertices(New SdoPoint(rOulastVertices.X, ouRect.Bottom + stepVert), New SdoPoint(SpgGlobalModule.GetBlockRect(leftTopIuShape.Pin).Left, ouRect.Bottom + stepVert))
                            End If
                        ElseIf ouShape.Pin.Y = endOuShape.Pin.Y AndAlso ouLocation = UnitLocation.Right AndAlso linkLocation = UnitLocation.None Then
                            '縦OUコネクトとIUコネクトのx座標が異なる場合
                            multiUnitVmargin = 0
                            ' Right placement with no link, end shape: a stub to left + stepVert,
                            ' a rise to the block bottom, then a possible detour to the IU side, a
                            ' drop to the IU range bottom, and a run to the IU range left edge.
                            If ouShape.Equals(endOuShape) Then
                                'コネクトセットはOUコネクトの座標 + マージンをセット
                                grp.ConnectVertices(baseVertices, New SdoPoint(SpgGlobalModule.GetBlockRect(ouShape.Pin).Left + stepVert, ouRect.Bottom + stepVert))
                                grp.ConnectVertices(New SdoPoint(SpgGlobalModule.GetBlockRect(ouShape.Pin).Left + stepVert, ouRect.Bottom + stepVert), New SdoPoint(SpgGlobalModule.GetBlockRect(ouShape.Pin).Left + stepVert, ouRect.Bottom))

                                ' lOuVertices.X is reused here as the route's turning X. It starts
                                ' at left + stepVert and moves out to the IU range right edge when
                                ' that is farther right (510 becomes 700 when the IU right is
                                ' 700).
                                lOuVertices.X = SpgGlobalModule.GetBlockRect(ouShape.Pin).Left + stepVert
                                'IUコネクトの座標がOUコネクト座標 + マージンより右の場合
                                If (SpgGlobalModule.GetBlockRect(ouShape.Pin).Left + stepVert) < _iuRangeRect.Right Then
                                    'IUコネクトをセットする
                                    lOuVertices.X = _iuRangeRect.Right
                                End If
                                ' The back-run to the pin and the run along the block bottom are
                                ' drawn only when the turning X moved. The expression Bottom +
                                ' stepVert - stepVert is just ouRect.Bottom.
                                If lOuVertices.X <> SpgGlobalModule.GetBlockRect(ouShape.Pin).Left + stepVert Then
                                    grp.ConnectVertices(New SdoPoint(SpgGlobalModule.GetBlockRect(ouShape.Pin).Left + stepVert, ouRect.Bottom), New SdoPoint(ouShape.Pin.X, ouRect.Bottom))
                                    grp.ConnectVertices(New SdoPoint(ouShape.Pin.X, ouRect.Bottom + stepVert - stepVert), New SdoPoint(lOuVertices.X, ouRect.Bottom + stepVert - stepVert))
                                End If
                                ' When the IU range and the end block share a bottom, the final
                                ' level is lifted by stepVert, e.g. both at 800 gives 790.
                                If _iuRangeRect.Bottom = SpgGlobalModule.GetBlockRect(endOuShape.Pin).Bottom Then
                                    multiUnitVmargin = stepVert
                                End If
                                ' The vertical goes down to the IU range bottom level, then the
                                ' horizontal runs to the IU range left edge.
                                grp.ConnectVertices(New SdoPoint(lOuVertices.X, ouRect.Bottom + stepVert - stepVert), New SdoPoint(lOuVertices.X, _iuRangeRect.Bottom - multiUnitVmargin))
                                grp.ConnectVertices(New SdoPoint(lOuVertices.X, _iuRangeRect.Bottom - multiUnitVmargin), New SdoPoint(_iuRangeRect.Left, _iuRangeRect.Bottom - multiUnitVmargin))
                            Else
                                'IUコネクトが右側で通常のコネクト線を繋げる場合
                                'デフォルト：IUコネクトの座標
                                grp.ConnectVertices(New SdoPoint(ouShape.Pin.X, ouRect.Bottom + stepVert), New SdoPoint(rOuVertices.X, ouRect.Bottom + stepVert))
                            End If
                        ElseIf ouShape.Pin.Y = endOuShape.Pin.Y AndAlso ouLocation = UnitLocation.Left AndAlso linkLocation = UnitLocation.Top Then

                            ' Left placement with a Top link, end shape: a stub to left +
                            ' stepVert, a rise to the block bottom and a run back to the pin X. A
                            ' run along the block bottom then goes to the turning X chosen below.
                            If ouShape.Equals(endOuShape) Then
                                'コネクトセットはOUコネクトの座標 + マージンをセット
                                grp.ConnectVertices(baseVertices, New SdoPoint(SpgGlobalModule.GetBlockRect(ouShape.Pin).Left + stepVert, ouRect.Bottom + stepVert))
                                grp.ConnectVertices(New SdoPoint(SpgGlobalModule.GetBlockRect(ouShape.Pin).Left + stepVert, ouRect.Bottom + stepVert), New SdoPoint(SpgGlobalModule.GetBlockRect(ouShape.Pin).Left + stepVert, ouRect.Bottom))

                                grp.ConnectVertices(New SdoPoint(SpgGlobalModule.GetBlockRect(ouShape.Pin).Left + stepVert, ouRect.Bottom), New SdoPoint(ouShape.Pin.X, ouRect.Bottom))

                                '右側ユニットの右端がIUコネクトより右の場合
                                Dim rOuSdoRec As SpgGlobalModule.SdoRectangle = SpgGlobalModule.GetBlockRect(rOuVertices)
                                ' The turning X is the farther of the right neighbour's block
                                ' right and the IU range left edge (650 against 600 gives 650).
                                If rOuSdoRec.Right > _iuRangeRect.Left Then
                                    lOuVertices.X = SpgGlobalModule.GetBlockRect(rOuVertices).Right
                                Else
                                    'IUコネクトをセットする
                                    lOuVertices.X = _iuRangeRect.Left
                                End If
                                grp.ConnectVertices(New SdoPoint(ouShape.Pin.X, ouRect.Bottom + stepVert - stepVert), New SdoPoint(lOuVertices.X, ouRect.Bottom + stepVert - stepVert))
                            Else
                                'IUコネクトが右側で通常のコネクト線を繋げる場合
                                'デフォルト：IUコネクトの座標
                                grp.ConnectVertices(New SdoPoint(ouShape.Pin.X, ouRect.Bottom + stepVert), New SdoPoint(rOuVertices.X, ouRect.Bottom + stepVert))
                            End If
                        ElseIf ouShape.Pin.Y = endOuShape.Pin.Y AndAlso ouLocation = UnitLocation.Right AndAlso linkLocation <> UnitLocation.None Then
                            '縦座標が等しくコネクトが右側の場合（横コネクト線あり）

                            If ouShape.Equals(endOuShape) Then
                                '繋げる場合
                                'デフォルト：OUコネクト座標

                                grp.ConnectVertices(baseVertices, New SdoPoint(SpgGlobalModule.GetBlockRect(ouShape.Pin).Left, ouRect.Bottom + stepVert))
                            Else
                                'デフォルト：IUコネクト座標

                                grp.ConnectVertices(New SdoPoint(ouShape.Pin.X, ouRect.Bottom + stepVert), New SdoPoint(rOuVertices.X, ouRect.Bottom + stepVert))
                            End If

                        Else
                            'デフォルト：前ユニットコネクト座標(lOuVertices)

                            'コネクトの座標がユニットの左上座標と等しい場合（マージン0）
                            If lineMulti AndAlso ouShape.Pin.Y = endOuShape.Pin.Y Then

                                ' With lineMulti in the end shape's row, the run ends at the
                                ' smaller of the shape's own block left and the top-left IU block
                                ' left.
                                If SpgGlobalModule.GetBlockRect(ouShape.Pin).Left > SpgGlobalModule.GetBlockRect(leftTopIuShape.Pin).Left Then
                                    lOuVertices.X = SpgGlobalModule.GetBlockRect(leftTopIuShape.Pin).Left
                                Else
                                    lOuVertices.X = SpgGlobalModule.GetBlockRect(ouShape.Pin).Left
                                End If
                            Else
                                ' With lineMulti in another row, the run ends stepVert inside the
                                ' shape's own block left edge.
                                If lineMulti AndAlso ouShape.Pin.Y <> endOuShape.Pin.Y Then
                                    '最後の線と結ぶ

                                    lOuVertices.X = SpgGlobalModule.GetBlockRect(ouShape.Pin).Left
                                    lOuVertices.X = lOuVertices.X + stepVert
                                Else
                                    ' デフォルト：前ユニットコネクト座標をセットする
                                    If SpgGlobalModule.GetBlockRect(endOuShape.Pin).Left > SpgGlobalModule.GetBlockRect(leftTopIuShape.Pin).Left Then
                                        ' Otherwise the end X is the smaller of the end OU block
                                        ' left and the top-left IU block left.
                                        lOuVertices.X = SpgGlobalModule.GetBlockRect(leftTopIuShape.Pin).Left
                                    Else
                                        lOuVertices.X = SpgGlobalModule.GetBlockRect(endOuShape.Pin).Left
                                    End If
                                    If lineMulti Then
                                        lOuVertices.X = lOuVertices.X + stepVert
                                    End If

                                End If
                            End If

                            ' Draws from the stub corner to the chosen X along bottom + stepVert.
                            grp.ConnectVertices(baseVertices, New SdoPoint(lOuVertices.X, ouRect.Bottom + stepVert))

                        End If

                    End If
                ElseIf ouLocation = UnitLocation.Right AndAlso ouShape.Equals(endOuShape) AndAlso linkLocation = UnitLocation.None Then
                    'デフォルト：OUコネクト座標
                    If _ouRangeRect.Right > _iuRangeRect.Right Then
                        ' Right placement with no link for the end shape: the turning X is the
                        ' larger of the two range right edges. The route then runs horizontally,
                        ' drops to the IU range bottom and ends at the IU range left edge.
                        lOuVertices.X = _ouRangeRect.Right
                    Else
                        lOuVertices.X = _iuRangeRect.Right
                    End If
                    grp.ConnectVertices(New SdoPoint(ouShape.Pin.X, ouRect.Bottom + stepVert), New SdoPoint(lOuVertices.X, ouRect.Bottom + stepVert))
                    grp.ConnectVertices(New SdoPoint(lOuVertices.X, ouRect.Bottom + stepVert), New SdoPoint(lOuVertices.X, _iuRangeRect.Bottom))
                    grp.ConnectVertices(New SdoPoint(lOuVertices.X, _iuRangeRect.Bottom), New SdoPoint(_iuRangeRect.Left, _iuRangeRect.Bottom))

                ElseIf ouLocation = UnitLocation.Right AndAlso ouShape.Equals(endOuShape) AndAlso linkLocation <> UnitLocation.None Then
                    ' With a link, the end shape gets only one horizontal run, out to the larger
                    ' of the OU range right and the IU range left.
                    If _ouRangeRect.Right > _iuRangeRect.Left Then
                        lOuVertices.X = _ouRangeRect.Right
                    Else
                        lOuVertices.X = _iuRangeRect.Left
                    End If
                    grp.ConnectVertices(New SdoPoint(ouShape.Pin.X, ouRect.Bottom + stepVert), New SdoPoint(lOuVertices.X, ouRect.Bottom + stepVert))
                ElseIf ouLocation = UnitLocation.Left AndAlso linkLocation <> UnitLocation.None AndAlso ouShape.Equals(endOuShape) Then
                    ' Left placement with a link: the end shape runs straight to the IU range left
                    ' edge at its stub level.
                    grp.ConnectVertices(New SdoPoint(ouShape.Pin.X, ouRect.Bottom + stepVert), New SdoPoint(_iuRangeRect.Left, ouRect.Bottom + stepVert))
                Else
                    '条件を満たさない場合(通常コネクト設定）
                    '前ユニットコネクト座標に接続する
                    grp.ConnectVertices(baseVertices, New SdoPoint(lOuVertices.X, ouRect.Bottom + stepVert))
                End If
            End If

        Next

    End Sub

#End Region

#Region "配線ルート作成 - 軸OUユニット-IUユニットコネクト線作成処理"

    ''' <summary>
    ''' Draws the connection from the end OU shape to the top-left IU shape. Each placement and link
    ''' combination picks its start level and turning X, then finishes with a horizontal run ending
    ''' at the top-left IU pin's X. Bottom and Left links under Right placement have dedicated
    ''' routes, and Left placement ends at a level taken from the OU block's top rather than the
    ''' IU's.
    ''' </summary>
    Private Sub AutoControlWiringCreateOuIuLink(ByVal _ouRangeRect As SpgGlobalModule.SdoRectangle, ByVal _iuRangeRect As SpgGlobalModule.SdoRectangle, ByVal endOuShape As SdoShape, ByVal leftTopIuShape As SdoShape, ByVal ouLocation As UnitLocation, ByVal lineMulti As Boolean, Optional ByVal linkLocation As UnitLocation = UnitLocation.None)
        Const stepHori = 10.0 '横方向間隔
        Const stepVert = 10.0 '縦方向間隔
        Const stepOuVert = 20.0 'OU線間の縦方向間隔
        Const stepMargin = 30.0 '最右OU-IU線間の縦方向間隔
        Const deleteMargin = 40.0 '削除マージン

        ' orgVertex starts as the end OU pin. Only its Y is adjusted per branch.
        Dim orgVertex As New SdoPoint
        Dim ouRect As SpgGlobalModule.SdoRectangle
        Dim tempY As Double
        Dim vVertex As SdoPoint
        Dim tempVertex As SdoPoint
        Dim tmpVertex1 As SdoPoint
        Dim grp As TubingSystem = Me


        ' Right placement with a Bottom link: a short step left of the end OU block, a vertical to
        ' the lower range bottom, a horizontal to the IU range left edge, then up or down to the
        ' top-left IU block and across to its pin.
        If ouLocation = UnitLocation.Right AndAlso linkLocation = UnitLocation.Bottom Then
            '縦OUコネクトとIUコネクトのx座標が等しい場合（横コネクト線なし）

            ouRect = SpgGlobalModule.GetBlockRect(endOuShape.Pin)
            '縦OU〜下IU座標(通常配線）
            grp.ConnectVertices(New SdoPoint(ouRect.Left, ouRect.Bottom + stepVert), New SdoPoint(ouRect.Left - stepVert, ouRect.Bottom + stepVert))
            ' tempY takes the larger of the two range bottoms, e.g. OU 800 and IU 900 give 900.
            tempY = 0
            'もし、OUがIUより上ならOUとIUのx座標が一致する所,OUよりIUが上なら、OUのy座標が一致する所
            If _ouRangeRect.Bottom < _iuRangeRect.Bottom Then
                tempY = _iuRangeRect.Bottom
            Else
                tempY = _ouRangeRect.Bottom
            End If

            ' The vertical is drawn only when the stub level differs from tempY, which avoids a
            ' zero-length segment.
            If ouRect.Bottom + stepVert <> tempY Then
                '終点の取得のない場合
                grp.ConnectVertices(New SdoPoint(ouRect.Left - stepVert, ouRect.Bottom + stepVert), New SdoPoint(ouRect.Left - stepVert, tempY))
            End If
            '縦OU最下座標-iu左上座標を結ぶ
            grp.ConnectVertices(New SdoPoint(ouRect.Left - stepVert, tempY), New SdoPoint(_iuRangeRect.Left, tempY))
            ' The turning level is stepOuVert before the top-left IU block's top, e.g. a top of
            ' 300 gives 280.
            grp.ConnectVertices(New SdoPoint(_iuRangeRect.Left, tempY), New SdoPoint(_iuRangeRect.Left, SpgGlobalModule.GetBlockRect(leftTopIuShape.Pin).Top - stepOuVert))

            'OU-IU下側IUの上側に接続
            grp.ConnectVertices(New SdoPoint(_iuRangeRect.Left, SpgGlobalModule.GetBlockRect(leftTopIuShape.Pin).Top - stepOuVert), New SdoPoint(leftTopIuShape.Pin.X, SpgGlobalModule.GetBlockRect(leftTopIuShape.Pin).Top - stepOuVert))

        ElseIf ouLocation = UnitLocation.Right AndAlso linkLocation = UnitLocation.Left Then
            '通常配線
            grp.ConnectVertices(New SdoPoint(_iuRangeRect.Left, SpgGlobalModule.GetBlockRect(endOuShape.Pin).Bottom + stepVert), New SdoPoint(_iuRangeRect.Left, SpgGlobalModule.GetBlockRect(leftTopIuShape.Pin).Top - stepOuVert))
            ' Right placement with a Left link: a vertical at the IU range left edge from the end
            ' OU stub level to the IU approach level, then across to the IU pin.
            grp.ConnectVertices(New SdoPoint(_iuRangeRect.Left, SpgGlobalModule.GetBlockRect(leftTopIuShape.Pin).Top - stepOuVert), New SdoPoint(leftTopIuShape.Pin.X, SpgGlobalModule.GetBlockRect(leftTopIuShape.Pin).Top - stepOuVert))
        ElseIf ouLocation = UnitLocation.Left Then
            '縦座標の場合
            orgVertex = endOuShape.Pin

            '軸OU下配線
            If lineMulti = False Then
                '２つ目以降の配線が存在しない
                If linkLocation = UnitLocation.Top Then
                    '上側コネクトの場合

                    orgVertex.Y = SpgGlobalModule.GetBlockRect(endOuShape.Pin).Bottom
                Else
                    ' The start Y is the block bottom for a Top link or with lineMulti. Otherwise
                    ' it is the bottom plus stepHori.
                    orgVertex.Y = SpgGlobalModule.GetBlockRect(endOuShape.Pin).Bottom + stepHori
                End If
            Else
                '２つ目以降の配線が存在する
                orgVertex.Y = SpgGlobalModule.GetBlockRect(endOuShape.Pin).Bottom
            End If
            ' vVertex.X stays 0 unless the end OU pin is not above the top-left IU pin by Y.
            vVertex = New SdoPoint(0, orgVertex.Y)

            ' In that case X is the IU block left when the OU block's right edge lies short of the
            ' IU's right edge, else the OU block's right edge.
            If endOuShape.Pin.Y >= leftTopIuShape.Pin.Y Then

                'OU右側がIU右側より左の場合

                If SpgGlobalModule.GetBlockRect(endOuShape.Pin).Right < SpgGlobalModule.GetBlockRect(leftTopIuShape.Pin).Right Then
                    'IUの方が大きい場合

                    vVertex.X = SpgGlobalModule.GetBlockRect(leftTopIuShape.Pin).Left
                Else
                    'OUの方が大きい場合

                    vVertex.X = SpgGlobalModule.GetBlockRect(endOuShape.Pin).Right
                End If
            End If
            '縦座標の場合

            tempVertex = New SdoPoint(vVertex.X, SpgGlobalModule.GetBlockRect(endOuShape.Pin).Top - stepOuVert)

            ' The vertical ends stepOuVert before the end OU block's top, and the horizontal from
            ' there reaches the IU pin's X.
            ConnectVertices(vVertex, tempVertex)
            grp.ConnectVertices(tempVertex, New SdoPoint(leftTopIuShape.Pin.X, tempVertex.Y))
        Else

            '軸OUのIU座標取得

            orgVertex = endOuShape.Pin

            ' Under Right placement (any link other than Bottom or Left), the start level is the
            ' IU range bottom, lifted by stepVert when it equals the end OU block bottom.
            If ouLocation = UnitLocation.Right Then
                orgVertex.Y = _iuRangeRect.Bottom
                If _iuRangeRect.Bottom = SpgGlobalModule.GetBlockRect(endOuShape.Pin).Bottom Then
                    orgVertex.Y = orgVertex.Y - stepVert
                End If
            Else
                ' Any other placement starts stepHori past the end OU block bottom.
                orgVertex.Y = SpgGlobalModule.GetBlockRect(endOuShape.Pin).Bottom + stepHori
            End If

            vVertex = New SdoPoint(0, orgVertex.Y)

            ' The turning X is the smaller of the two block lefts when the end pin's Y is at or
            ' past the IU pin's Y, otherwise the smaller of the two range lefts.
            If endOuShape.Pin.Y >= leftTopIuShape.Pin.Y Then
                If SpgGlobalModule.GetBlockRect(endOuShape.Pin).Left > SpgGlobalModule.GetBlockRect(leftTopIuShape.Pin).Left Then
                    vVertex.X = SpgGlobalModule.GetBlockRect(leftTopIuShape.Pin).Left
                Else
                    vVertex.X = SpgGlobalModule.GetBlockRect(endOuShape.Pin).Left
                End If
            Else
                If _ouRangeRect.Left < _iuRangeRect.Left Then
                    vVertex.X = _ouRangeRect.Left
                Else
                    vVertex.X = _iuRangeRect.Left
                End If
            End If

            ' For Bottom placement with lineMulti, the turning X moves in by stepVert when the
            ' whole IU range lies left of the end OU block.
            If lineMulti AndAlso ouLocation = UnitLocation.Bottom Then
                If _iuRangeRect.Right < SpgGlobalModule.GetBlockRect(endOuShape.Pin).Left Then
                    vVertex.X = vVertex.X + stepVert
                End If
            End If

            ' The corner sits at the IU approach level, stepOuVert before the top-left IU block's
            ' top.
            tmpVertex1 = New SdoPoint(vVertex.X, SpgGlobalModule.GetBlockRect(leftTopIuShape.Pin).Top - stepOuVert)

            ' The vertical to the corner is drawn first, then the horizontal run to the top-left
            ' IU pin.
            ConnectVertices(vVertex, tmpVertex1)
            grp.ConnectVertices(tmpVertex1, New SdoPoint(leftTopIuShape.Pin.X, tmpVertex1.Y))

        End If

    End Sub
#End Region

#End Region

#End Region

End Class
End Namespace
