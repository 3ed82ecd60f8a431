' Builds control-wiring line segments on the drawing page for a tubing system by laying out
' right-angle paths between unit shapes, whose blocks are looked up by pin position.
' AutoControlWiringCreateItsuLink routes from the end outdoor unit to the indoor group, choosing a
' path from where the outdoor units sit. AutoControlWiringCreateIu chains each indoor row left to
' right, then drops from each row's last unit to the row below. Both rely on neighbour searches
' that match shapes in a row by exact pin Y and return the point (0,0) when nothing matches. Every
' segment goes through ConnectVertices, which creates one ControlWire and one two-vertex polyline
' per call, and range tops hold the largest Y while bottoms hold the smallest.
Option Explicit On
Option Strict Off

Imports C1.Win.C1FlexGrid
Imports Talvato.SpgGlobalModule
Imports Belsara.DrawingObjects

Namespace DocumentObjects

    Partial Friend Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

        ' 親オブジェクトへの参照

        ''' <summary>
        ''' 制御配線自動生成 室内～糸リン
        ''' </summary>
        Private Sub AutoControlWiringCreateItsuLink(ByVal ouRectList As List(Of SdoShape),
                                              ByVal _ouRangeRect As SdoRectangle,
                                              ByVal endOuShape As SdoShape, ByVal ouShape As SdoShape, ByVal rightBottomOuShape As SdoShape,
                                              ByVal _iuRangeRect As SdoRectangle,
                                              ByVal leftTopIuShape As SdoShape, ByVal rightTopIuShape As SdoShape,
                                              ByVal ouLocation As UnitLocation, ByVal o2Location As UnitLocation)
            ' Fixed offsets in page units that place each run a set distance from a block edge, so
            ' runs at different levels do not overlap.
            Dim lineMargin As Double = 10
            Dim linetopMargin As Double = 10
            Dim linetopMargin2 As Double = 20
            Dim linetopMargin3 As Double = 30
            Dim plusNum As Double = 40
            If ouLocation = UnitLocation.Right Then
                '室外位置は右の場合
                Dim maxOuWidth As Double = 0

                ' endOuRect is the block of the last outdoor unit and iuRectangle the block of the
                ' top-right indoor unit; every point in this branch is derived from their edges.
                Dim endOuRect As SdoRectangle = GetBlockRect(endOuShape.Pin)

                Dim iuRectangle As SdoRectangle = GetBlockRect(rightTopIuShape.Pin)

                '水平方向直線
                ConnectVertices(New SdoPoint(endOuRect.Left, iuRectangle.Bottom + linetopMargin), New SdoPoint(rightTopIuShape.Pin.X, iuRectangle.Bottom + linetopMargin))
                ' The vertical joiner links endOuRect.Bottom+10 to iuRectangle.Bottom+10 and is
                ' drawn only when the two pins lie at different Y.
                If endOuShape.Pin.Y <> rightTopIuShape.Pin.Y Then
                    '垂直方向直線
                    ConnectVertices(New SdoPoint(endOuRect.Left, endOuRect.Bottom + linetopMargin), New SdoPoint(endOuRect.Left, iuRectangle.Bottom + linetopMargin))
                End If
            ElseIf ouLocation = UnitLocation.Bottom Then
                Dim maxOuWidth As Double = 0

                Dim endOuRect As SdoRectangle = GetBlockRect(endOuShape.Pin)

                Dim iuRectangle As SdoRectangle = GetBlockRect(rightTopIuShape.Pin)

                ' The vertical trunk uses whichever left edge is smaller, the indoor range or the
                ' outdoor block, so it clears both; e.g. range left 50 and block left 120 give X
                ' 50.
                If _iuRangeRect.Left < endOuRect.Left Then
                    maxOuWidth = _iuRangeRect.Left
                Else
                    maxOuWidth = endOuRect.Left
                End If

                ' Four runs follow: the trunk from endOuRect.Bottom+10 to iuRectangle.Bottom-20,
                ' across to that block's right edge, back to iuRectangle.Bottom+10, then in to the
                ' top-right indoor pin X, going round the block's lower-right corner.
                ConnectVertices(New SdoPoint(maxOuWidth, endOuRect.Bottom + linetopMargin), New SdoPoint(maxOuWidth, iuRectangle.Bottom - linetopMargin2))

                '水平方向直線
                ConnectVertices(New SdoPoint(maxOuWidth, iuRectangle.Bottom - linetopMargin2), New SdoPoint(iuRectangle.Right, iuRectangle.Bottom - linetopMargin2))

                ConnectVertices(New SdoPoint(iuRectangle.Right, iuRectangle.Bottom - linetopMargin2), New SdoPoint(iuRectangle.Right, iuRectangle.Bottom + linetopMargin))

                ConnectVertices(New SdoPoint(iuRectangle.Right, iuRectangle.Bottom + linetopMargin), New SdoPoint(rightTopIuShape.Pin.X, iuRectangle.Bottom + linetopMargin))

            ElseIf ouLocation = UnitLocation.Left AndAlso o2Location <> UnitLocation.None Then
                Dim maxOuWidth As Double = 0

                ' Only one run is drawn in this branch, horizontally at endOuRect.Bottom+10 from
                ' the top-left indoor block's left edge to its pin X.
                Dim endOuRect As SdoRectangle = GetBlockRect(endOuShape.Pin)

                Dim iuRectangle As SdoRectangle = GetBlockRect(rightTopIuShape.Pin)

                '水平方向直線
                ConnectVertices(New SdoPoint(GetBlockRect(leftTopIuShape.Pin).Left, endOuRect.Bottom + linetopMargin), New SdoPoint(leftTopIuShape.Pin.X, endOuRect.Bottom + linetopMargin))
            Else
                ' Reached for every other combination, including Top, and Left when o2Location is
                ' None.
                Dim maxOuWidth As Double = 0

                Dim endOuRect As SdoRectangle = GetBlockRect(endOuShape.Pin)

                ' The pin X is always overwritten just below by the smaller left edge of the end
                ' outdoor block and the top-left indoor block.
                maxOuWidth = endOuShape.Pin.X
                If GetBlockRect(endOuShape.Pin).Left > GetBlockRect(leftTopIuShape.Pin).Left Then
                    maxOuWidth = GetBlockRect(leftTopIuShape.Pin).Left
                Else
                    maxOuWidth = GetBlockRect(endOuShape.Pin).Left
                End If

                '室外最左位設置
                Dim ouleftTopPoint As New SdoPoint(maxOuWidth, 0)
                Dim ouBottomRangeRect As SdoPoint
                ' Nearest outdoor row below the end outdoor pin; Y 0 means none, so the level
                ' falls back to _ouRangeRect.Bottom-210, otherwise it is that row's pin Y+80, e.g.
                ' 400 gives 480.
                ouBottomRangeRect = getUnitBottomRangeRect(ouRectList, endOuShape.Pin)
                If ouBottomRangeRect.Y = 0 Then
                    ouleftTopPoint.Y = _ouRangeRect.Bottom - 200 - lineMargin
                Else
                    ouleftTopPoint.Y = ouBottomRangeRect.Y + 100 - linetopMargin2
                End If
                '点セット
                Dim ouLeftBottomPoint As New SdoPoint(0, ouleftTopPoint.Y)

                Dim iuLeft As Double
                Dim iuTop As Double
                Dim iuCY As Double
                iuLeft = _ouRangeRect.Left
                ' Level-100+20 recovers the row-below pin Y (480 gives 400), so the right-most
                ' search below scans that same row, starting from the outdoor range's left edge.
                iuTop = ouleftTopPoint.Y - 100 + linetopMargin2

                Dim _iuRightMostPosition As Double = 0
                Dim _iuRightMostPoint As New SdoPoint(iuLeft, iuTop)
                Dim iuRightMostRangRect As SdoPoint = getUnitRightMostRangeRect(ouRectList, _iuRightMostPoint)
                ' (0,0) is the helper's not-found value; then _iuRightMostPosition stays 0 and the
                ' run ends at X 0.
                If iuRightMostRangRect.X <> 0 OrElse iuRightMostRangRect.Y <> 0 Then
                    iuLeft = iuRightMostRangRect.X
                    _iuRightMostPosition = GetBlockRect(iuRightMostRangRect).Right
                End If
                '室内頂上
                iuTop = lineMargin
                iuCY = lineMargin * 3

                ' Pulled in 10 from the right-most block's right edge only for the Top with Left
                ' placement; otherwise the run ends exactly on that edge.
                If ouLocation = UnitLocation.Top AndAlso o2Location = UnitLocation.Left Then
                    ouLeftBottomPoint.X = _iuRightMostPosition - linetopMargin
                Else
                    ouLeftBottomPoint.X = _iuRightMostPosition
                End If

                ' Both points share the level's Y, so equal X would give a zero-length run.
                If ouleftTopPoint.X <> ouLeftBottomPoint.X Then
                    ConnectVertices(ouleftTopPoint, ouLeftBottomPoint)
                End If
                ConnectVertices(New SdoPoint(maxOuWidth, endOuRect.Bottom + linetopMargin), ouleftTopPoint)
                ' Drops from the level to the row-below pin Y-90 (Y-100+10); e.g. 400 gives 310,
                ' and with no row below it ends at -90.
                ConnectVertices(ouLeftBottomPoint, New SdoPoint(ouLeftBottomPoint.X, ouBottomRangeRect.Y - 100 + linetopMargin))

                '水平方向直線(室内)
                Dim Rightend As Double
                Dim Leftend As Double
                Dim iuRightEndY As Double
                Dim topMargin As Double
                '基準点 (0,0)
                Rightend = ouLeftBottomPoint.X
                Leftend = 0

                iuRightEndY = ouBottomRangeRect.Y - 100 + linetopMargin
                ' -300 is the not-found sentinel for the best pin X, so a pin lying exactly at X
                ' -300 reads as not found.
                topMargin = -300

                For Each rect As SdoShape In ouRectList
                    ' Matches blocks whose top edge is exactly level+20, keeping the largest pin
                    ' X; the Double equality is exact, so blocks off by any fraction are passed
                    ' over.
                    If GetBlockRect(rect.Pin).Top = ouLeftBottomPoint.Y + linetopMargin2 Then
                        If topMargin = -300 Then
                            topMargin = rect.Pin.X
                        Else
                            If rect.Pin.X > topMargin Then
                                topMargin = rect.Pin.X
                            End If
                        End If
                    End If
                Next
                If topMargin <> -300 Then
                    Leftend = topMargin
                    If Rightend <> Leftend Then
                        ' The final horizontal runs along the drop's end level, from the drop to
                        ' the right-most matching pin, and only when a block matched and the ends
                        ' differ.
                        ConnectVertices(New SdoPoint(Rightend, iuRightEndY), New SdoPoint(Leftend, iuRightEndY))
                    End If
                End If

            End If
        End Sub

        ''' <summary>
        ''' 制御配線自動生成  室内～同一室内
        ''' </summary>
        Private Sub AutoControlWiringCreateIu(ByVal iuRectList As List(Of SdoShape), ByVal _iuRangeRect As SdoRectangle, ByVal leftTopIuShape As SdoShape, ByVal rightBottomIuShape As SdoShape, ByVal _ouRangeRect As SdoRectangle, ByVal endOuShape As SdoShape, ByVal ouLocation As UnitLocation)
            Dim lineMargin As Double = 10
            Dim linetopMargin As Double = 10
            Dim linetopMargin2 As Double = 20
            Dim linetopMargin3 As Double = 30
            Dim plusNum As Double = 40
            ' Each indoor shape gets a stub from its pin to its block's Top-20 level; the
            ' right-bottom shape gets only that stub, while every other shape also links along its
            ' row.
            For Each rectShape As SdoShape In iuRectList
                Dim unitRect As SdoRectangle = GetBlockRect(rectShape.Pin)
                If rectShape.Equals(rightBottomIuShape) Then
                    ConnectVertices(rectShape.Pin, New SdoPoint(rectShape.Pin.X, unitRect.Top - linetopMargin2))
                Else
                    ConnectVertices(rectShape.Pin, New SdoPoint(rectShape.Pin.X, unitRect.Top - linetopMargin2))
                    Dim iuLeftBottomPoint As New SdoPoint(rectShape.Pin.X, unitRect.Top - linetopMargin2)
                    ' Nearest shape to the right in the same row; X 0 means none, which makes this
                    ' shape the last in its row.
                    Dim iuRightRangRect As SdoPoint = Me.getUnitRightRangeRect(iuRectList, rectShape.Pin)
                    If iuRightRangRect.X = 0 Then
                        Dim iuLeft As Double
                        iuLeft = 0
                        Dim rectangle As SdoRectangle = GetBlockRect(rectShape.Pin)
                        iuLeft = rectangle.Right
                        ' At a row end the row level is extended to the block's own right edge
                        ' before turning toward the next row.
                        ConnectVertices(iuLeftBottomPoint, New SdoPoint(iuLeft, unitRect.Top - linetopMargin2))

                        Dim iuLeftTopPoint As New SdoPoint(iuLeft, 0)
                        Dim iuBottomRangeRect As SdoPoint
                        ' Next indoor row below this pin; with none (Y 0) the turn level is
                        ' _iuRangeRect.Bottom+210, otherwise that row's pin Y+100, e.g. 400 gives
                        ' 500.
                        iuBottomRangeRect = Me.getUnitBottomRangeRect(iuRectList, rectShape.Pin)
                        If iuBottomRangeRect.Y = 0 Then
                            iuLeftTopPoint.Y = _iuRangeRect.Bottom + 200 + lineMargin
                        Else
                            iuLeftTopPoint.Y = iuBottomRangeRect.Y + 100
                        End If
                        Dim iuLeftBottomPoint1 As New SdoPoint(0, iuLeftTopPoint.Y)

                        Dim iuRight As Double
                        Dim iuBottom As Double
                        Dim iuCY As Double
                        iuRight = _iuRangeRect.Right
                        ' Level-100 recovers the row-below pin Y, so the left-most search scans
                        ' that row for the smallest pin X below _iuRangeRect.Right.
                        iuBottom = iuLeftTopPoint.Y - 100
                        Dim _ouLeftMostPosition As Double = 0
                        Dim _ouLeftMostPoint As New SdoPoint(iuRight, iuBottom)
                        Dim ouLeftMostRangRect As SdoPoint = getUnitLeftMostRangeRect(iuRectList, _ouLeftMostPoint)
                        ' When a shape is found, the crossing ends 10 right of its block's left
                        ' edge; when not, _ouLeftMostPosition stays 0 and the crossing ends at X
                        ' 10.
                        If ouLeftMostRangRect.X <> 0 OrElse ouLeftMostRangRect.Y <> 0 Then
                            iuRight = ouLeftMostRangRect.X
                            rectangle = GetBlockRect(ouLeftMostRangRect)
                            _ouLeftMostPosition = rectangle.Left
                        End If
                        iuBottom = 0
                        iuCY = lineMargin * 2
                        iuLeftBottomPoint1.X = _ouLeftMostPosition + lineMargin

                        If iuLeftTopPoint.X <> iuLeftBottomPoint1.X Then
                            ConnectVertices(iuLeftTopPoint, iuLeftBottomPoint1)
                        End If
                        ' Vertical from the row end at Top-20 to the turn level, then a 20-unit
                        ' drop from the crossing's far end.
                        ConnectVertices(New SdoPoint(iuLeft, unitRect.Top - linetopMargin2), iuLeftTopPoint)
                        ConnectVertices(iuLeftBottomPoint1, New SdoPoint(iuLeftBottomPoint1.X, iuLeftBottomPoint1.Y - linetopMargin2))
                        '水平方向線
                        Dim iuRightEndX As Double
                        Dim iuLeftEndX As Double
                        Dim iuRightEndY As Double
                        Dim topMargin As Double
                        '基準点 (0,0)
                        iuRightEndX = iuLeftBottomPoint1.X
                        iuLeftEndX = 0

                        ' iuCY is 20, so this level equals the end of that drop and the next run
                        ' continues from it.
                        iuRightEndY = iuLeftBottomPoint1.Y - iuCY
                        topMargin = -300

                        For Each rect As SdoShape In iuRectList
                            ' With iuBottom now 0, this tests for a block top equal to the turn
                            ' level itself and keeps the smallest pin X; -300 again marks not
                            ' found.
                            If GetBlockRect(rect.Pin).Top = iuLeftBottomPoint1.Y - iuBottom Then
                                If topMargin = -300 Then
                                    topMargin = rect.Pin.X
                                Else
                                    If rect.Pin.X < topMargin Then
                                        topMargin = rect.Pin.X
                                    End If
                                End If
                            End If
                        Next
                        If topMargin <> -300 Then
                            iuLeftEndX = topMargin
                            If iuRightEndX <> iuLeftEndX Then
                                ConnectVertices(New SdoPoint(iuRightEndX, iuRightEndY), New SdoPoint(iuLeftEndX, iuRightEndY))
                            End If
                        End If
                    Else
                        ' Not a row end: the run goes from this stub across to the neighbour's pin
                        ' X at this block's Top-20 level.
                        ConnectVertices(iuLeftBottomPoint, New SdoPoint(iuRightRangRect.X, unitRect.Top - linetopMargin2))
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' 左上辺と右下辺の点をget
        ''' </summary>
        ''' <param name="rectList">室内または室外(List型)</param>
        Private Function getUnitRangeRect(ByVal rectList As List(Of SdoShape)) As SdoRectangle

            ' Left and Bottom shrink toward the smallest values seen, Top and Right grow toward
            ' the largest, so Top ends numerically above Bottom; an empty list returns the
            ' rectangle exactly as constructed.
            Dim rangeRect As New SdoRectangle(Double.MaxValue, 0, 0, Double.MaxValue)

            '範囲探す
            For Each sdoShape As SdoShape In rectList
                Dim unitRect As SdoRectangle = GetBlockRect(sdoShape.Pin)
                If unitRect.Left < rangeRect.Left Then
                    rangeRect.Left = unitRect.Left
                End If
                If unitRect.Top > rangeRect.Top Then
                    rangeRect.Top = unitRect.Top
                End If
                If unitRect.Right > rangeRect.Right Then
                    rangeRect.Right = unitRect.Right
                End If
                If unitRect.Bottom < rangeRect.Bottom Then
                    rangeRect.Bottom = unitRect.Bottom
                End If
            Next

            Return rangeRect
        End Function

        ''' <summary>
        ''' 範囲隅取得
        ''' </summary>
        ''' <param name="rectList">室内または室外(List型)</param>
        ''' <param name="rangeRect">左上辺と右下辺の点</param>
        ''' <param name="leftTopShape">〇</param>
        ''' <param name="leftBottomShape">〇</param>
        ''' <param name="rightTopOuShape">〇</param>
        ''' <param name="rightBottomShape">〇</param>
        ''' <param name="ouShapelineMulti">〇</param>
        Private Sub getUnitRangeRectMostPoint(ByVal rectList As List(Of SdoShape), ByVal rangeRect As SdoRectangle, ByRef leftTopShape As SdoShape, ByRef leftBottomShape As SdoShape, ByRef rightTopOuShape As SdoShape, ByRef rightBottomShape As SdoShape, ByRef ouShapelineMulti As Boolean)

            ' rightTopOuShape is not cleared here, so a non-Nothing value passed in competes as a
            ' starting candidate.
            leftTopShape = Nothing
            leftBottomShape = Nothing
            rightBottomShape = Nothing

            ouShapelineMulti = False
            Dim flg As Boolean

            ' tmpTop holds the first shape's top; any later shape with a different top sets
            ' ouShapelineMulti, so it is True only when the shapes have more than one top level.
            Dim tmpTop As Double = 0
            flg = False

            '範囲探す
            For Each sdoShape As SdoShape In rectList
                Dim unitRect As SdoRectangle = GetBlockRect(sdoShape.Pin)
                If flg = False Then
                    flg = True
                    tmpTop = unitRect.Top
                End If
                ' Matching uses exact equality with the range edges from getUnitRangeRect; strict
                ' comparisons mean ties on pin X keep the earlier shape in the list.
                If unitRect.Top = rangeRect.Top Then
                    If leftTopShape Is Nothing Then
                        leftTopShape = sdoShape
                    Else
                        If sdoShape.Pin.X < leftTopShape.Pin.X Then
                            leftTopShape = sdoShape
                        End If
                    End If
                    If rightTopOuShape Is Nothing Then
                        rightTopOuShape = sdoShape
                    Else
                        If sdoShape.Pin.X > rightTopOuShape.Pin.X Then
                            rightTopOuShape = sdoShape
                        End If
                    End If
                End If

                If unitRect.Bottom = rangeRect.Bottom Then
                    If rightBottomShape Is Nothing Then
                        rightBottomShape = sdoShape
                    Else
                        If sdoShape.Pin.X > rightBottomShape.Pin.X Then
                            rightBottomShape = sdoShape
                        End If
                    End If
                    If leftBottomShape Is Nothing Then
                        leftBottomShape = sdoShape
                    Else
                        If sdoShape.Pin.X < leftBottomShape.Pin.X Then
                            leftBottomShape = sdoShape
                        End If
                    End If
                End If
                If tmpTop <> unitRect.Top Then
                    ouShapelineMulti = True
                End If
            Next

        End Sub

        ''' <summary>
        ''' 室内の場合、室内左端設置
        ''' </summary>
        Private Function getUnitLeftRangeRect(ByVal rectList As List(Of SdoShape), ByVal un As SdoPoint) As SdoPoint
            '0座標
            Dim maxLeftPoint As New SdoPoint(0, 0)

            ' Keeps the largest pin X below un.X in the same row, the nearest left neighbour; pins
            ' 100, 300, 500 with un.X 500 give 300. A stored X of 0 counts as empty, so (0,0)
            ' means not found.
            For Each sdoShape As SdoShape In rectList
                If sdoShape.Pin.Y = un.Y Then
                    If sdoShape.Pin.X < un.X Then
                        If maxLeftPoint.X <> 0 AndAlso sdoShape.Pin.X <= maxLeftPoint.X Then
                        Else
                            maxLeftPoint = sdoShape.Pin
                        End If
                    End If
                End If
            Next

            Return maxLeftPoint
        End Function

        ''' <summary>
        ''' 配線の左  室外～糸リン
        ''' </summary>
        Private Function getUnitLeftMostRangeRect(ByVal rectList As List(Of SdoShape), ByVal un As SdoPoint) As SdoPoint
            '0座標
            Dim maxLeftPoint As New SdoPoint(0, 0)

            ' Keeps the smallest pin X below un.X, the farthest-left shape in the row; pins 100
            ' and 300 with un.X 500 give 100 in either list order.
            For Each sdoShape As SdoShape In rectList
                If sdoShape.Pin.Y = un.Y Then
                    If sdoShape.Pin.X < un.X Then
                        If maxLeftPoint.X <> 0 AndAlso sdoShape.Pin.X > maxLeftPoint.X Then
                        Else
                            maxLeftPoint = sdoShape.Pin
                        End If
                    End If
                End If
            Next

            Return maxLeftPoint
        End Function

        ''' <summary>
        ''' 室内の場合、室内右端設置
        ''' </summary>
        Private Function getUnitRightRangeRect(ByVal rectList As List(Of SdoShape), ByVal un As SdoPoint) As SdoPoint
            '0座標
            Dim maxRightPoint As New SdoPoint(0, 0)

            ' Keeps the smallest pin X above un.X, the nearest right neighbour; pins 100, 300, 500
            ' with un.X 100 give 300 in either order.
            For Each sdoShape As SdoShape In rectList
                If sdoShape.Pin.Y = un.Y Then
                    If sdoShape.Pin.X > un.X Then
                        If maxRightPoint.X <> 0 AndAlso sdoShape.Pin.X >= maxRightPoint.X Then
                        Else
                            maxRightPoint = sdoShape.Pin
                        End If
                    End If
                End If
            Next

            Return maxRightPoint
        End Function

        ''' <summary>
        ''' 配線の右 室外～糸リン
        ''' </summary>
        Private Function getUnitRightMostRangeRect(ByVal rectList As List(Of SdoShape), ByVal un As SdoPoint) As SdoPoint
            '0座標
            Dim maxRightPoint As New SdoPoint(0, 0)

            ' Keeps the largest pin X above un.X, the farthest-right shape in the row; the same
            ' pins with un.X 100 give 500.
            For Each sdoShape As SdoShape In rectList
                If sdoShape.Pin.Y = un.Y Then
                    If sdoShape.Pin.X > un.X Then
                        If maxRightPoint.X <> 0 AndAlso sdoShape.Pin.X < maxRightPoint.X Then
                        Else
                            maxRightPoint = sdoShape.Pin
                        End If
                    End If
                End If
            Next

            Return maxRightPoint
        End Function

        ''' <summary>
        ''' 室内の場合、室内最上再位設置
        ''' </summary>
        Private Function getUnitBottomRangeRect(ByVal rectList As List(Of SdoShape), ByVal un As SdoPoint) As SdoPoint
            '0座標
            Dim maxTopPoint As New SdoPoint(0, 0)
            ' Across all shapes, keeps the largest pin Y below un.Y, the closest lower row; e.g.
            ' pins at Y 400 and 200 under un.Y 600 give 400, and (0,0) comes back when no pin lies
            ' lower.
            For Each sdoShape As SdoShape In rectList
                If sdoShape.Pin.Y < un.Y Then
                    If maxTopPoint.X <> 0 AndAlso sdoShape.Pin.Y <= maxTopPoint.Y Then
                    Else
                        maxTopPoint = sdoShape.Pin
                    End If
                End If
            Next

            Return maxTopPoint
        End Function

        ''' <summary>
        ''' 頂点間の線を結ぶ
        ''' </summary>
        ''' <param name="startPin">開始頂</param>
        ''' <param name="endPin">終点頂</param>
        Private Sub ConnectVertices(ByVal startPin As Belsara.DrawingObjects.SdoPoint, ByVal endPin As Belsara.DrawingObjects.SdoPoint)

            ' Equal start and end points would make a zero-length wire, so no wire or shape is
            ' created.
            If startPin.Equals(endPin) Then Exit Sub

            '制御配線初期化
            Dim shape As SdoPolylineShape = Nothing
            ' The wire and its shape exist before the vertices are added, and the polyline is
            ' refreshed only once both points are in.
            InitialControlWiring(shape)
            shape.Vertexes.Add(startPin)
            shape.Vertexes.Add(endPin)
            shape.Refresh()


        End Sub

        ''' <summary>
        ''' Adds a ControlWire to _controlWires, creates a right-angle polyline on _sdoPage, links
        ''' the two both ways through Tag and wire.Shape, then initializes the shape in the 操作配線
        ''' input mode through the main window's wrapper; the shape is handed back through the ByRef
        ''' parameter.
        ''' </summary>
        Private Sub InitialControlWiring(ByRef shape As SdoPolylineShape)
            Dim wire As ControlWire = _controlWires.Add()
            shape = _sdoPage.Shapes.AddRightAnglePolylineShape(2)

            shape.Tag = wire
            wire.Shape = shape
            Me._root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(shape, InputModeTypes.操作配線, 0)
        End Sub

    End Class

End Namespace
