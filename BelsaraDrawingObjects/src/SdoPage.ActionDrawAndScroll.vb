' Draws the temporary feedback that SdoPage shows during mouse actions, and keeps the scroll bars
' in step with the view. DrawMovingPasteShapes collects snap candidates from the shapes being
' moved and asks SearchPoint for a match for each. It picks one winner, shifts the whole move by
' that winner's correction, and writes the snapped position back to the caller before drawing the
' shapes and their snap marks. The rubber-band, pole-line and snap-mark helpers draw in device
' pixels, while WindowClear and WindowRefresh restore the window from the screen image and repaint
' it. AdjustScrollBarPos and the two scroll setters convert between scroll-bar pixels and the
' view's world position, redrawing after each scroll.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Xml.XPath

Partial Public Class SdoPage
    Inherits BaseCollections.DataCountKeyObjectItemBase(Of SdoPages, SdoPage)

#Region "新ツール時プロパティがリセットされない"
#End Region

#Region "カレントページ処理"
    ''' <summary>
    '''     移動中のコピー図形の描画を行います
    ''' </summary>
    ''' <param name="shapes">コピー図形</param>
    Public Sub DrawMovingPasteShapes(ByVal d As SdoMouseActionDrawArgs, ByVal shapes As SdoShapes, ByVal mouseDownLocationSearch As Boolean, ByVal mouseDownLocation As SdoPoint, ByRef mouseMoveLocation As SdoPoint)
        ' The raw drag vector in world units. It is computed before the empty-input exit and is
        ' replaced by the snapped vector once a snap is chosen.
        Dim moveX As Double = mouseMoveLocation.X - mouseDownLocation.X
        Dim moveY As Double = mouseMoveLocation.Y - mouseDownLocation.Y
        If shapes Is Nothing OrElse shapes.Count = 0 Then Exit Sub
        Dim normalSearchData As SdoSearchPointDatas
        Dim connectPointSearchData As SdoSearchPointDatas
        ' The two search templates differ only in RightAngleNearConnectPointSearch. Points added
        ' through connectPointSearchData also look for right-angle near connect points; points
        ' added through normalSearchData do not. Each template is reused for every candidate, and
        ' only SearchPoint changes before each Add.
        normalSearchData = New SdoSearchPointDatas
        normalSearchData.SearchPrevPoint = New SdoPoint
        normalSearchData.SearchPrevPointFlag = False
        normalSearchData.SearchPoint = New SdoPoint
        normalSearchData.SourceShape = Nothing
        normalSearchData.RightAngleActionMode = False
        normalSearchData.NormalPointSearch = True
        normalSearchData.GridLineSearch = True
        normalSearchData.FunctionPointSearch = True
        normalSearchData.RightAngleNearConnectPointSearch = False
        normalSearchData.FunctionPointType = SdoFunctionPointTypes.ConnectPoint
        connectPointSearchData = New SdoSearchPointDatas
        connectPointSearchData.SearchPrevPoint = New SdoPoint
        connectPointSearchData.SearchPrevPointFlag = False
        connectPointSearchData.SearchPoint = New SdoPoint
        connectPointSearchData.SourceShape = Nothing
        connectPointSearchData.RightAngleActionMode = False
        connectPointSearchData.NormalPointSearch = True
        connectPointSearchData.GridLineSearch = True
        connectPointSearchData.FunctionPointSearch = True
        connectPointSearchData.RightAngleNearConnectPointSearch = True
        connectPointSearchData.FunctionPointType = SdoFunctionPointTypes.ConnectPoint

        ' snapSearchDatas and snapFoundDatas are parallel lists: entry k of one pairs with entry k
        ' of the other. The selection, re-search and mark-drawing loops all rely on that pairing.
        Dim snapSearchDatas As List(Of SdoSearchPointDatas) = New List(Of SdoSearchPointDatas)
        Dim snapFoundDatas As List(Of SdoSearchFoundPointDatas) = New List(Of SdoSearchFoundPointDatas)
        Dim shape As SdoShape
        Dim i, j As Integer, idx As Integer
        Dim shapePinType As SdoShapePinTypes
        Dim txtShape As SdoTextShape
        Dim functionPoint As SdoFunctionPoint
        Dim pointIdx As Integer
        Dim snapFoundData As SdoSearchFoundPointDatas
        Dim searchData As SdoSearchPointDatas
        Dim minimumSnapDistance As Double
        Dim minimumSnapIndex As Integer
        Dim minimumSnapRight As Boolean
        Dim minimumSnapType As SdoSnapTypes
        Dim snapIdx As Integer
        Dim minimumSnapFlag As Boolean
        Dim workDouble As Double
        Dim searchPointX, searchPointY As Double
        Dim foundPointX, foundPointY As Double
        Dim relativeX, relativeY As Double
        Dim z As Integer
        Dim movePoint As SdoPoint
        Dim snapFoundDataFlag As Boolean

        For Each shape In shapes
            Dim editHandle As SdoShapeEditHandle
            ' Geometry candidates come only from top-level shapes, or from ParentAsync children
            ' whose parent is not among the moved shapes. Connect points further down are gathered
            ' for every shape regardless of this test.
            If shape.ParentShapeKey = SdoShapeKeys.None OrElse (shape.ParentAsync AndAlso Not shapes.Contains(shape.ParentShapeKey)) Then

                Select Case shape.ShapeType
                    Case SdoShapeTypes.線分, SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン, SdoShapeTypes.領域
                        ' 端点・交点
                        If shape.WorkDatas.Count >= 2 Then
                            If (shape.NonSnapFlags And SdoShapeNonSnapFlags.端点) = 0 Then
                                ' Snapポイント追加(端点)
                                connectPointSearchData.SearchPoint = shape.WorkDatas.Item(0)
                                ' Each point is shifted by the current drag, so the search tests
                                ' where the point will sit after the move, not where it is now.
                                connectPointSearchData.SearchPoint.Offset(moveX, moveY)
                                snapSearchDatas.Add(connectPointSearchData)
                            End If
                            If (shape.NonSnapFlags And SdoShapeNonSnapFlags.交点) = 0 Then
                                ' Snapポイント追加(交点)
                                For idx = 1 To shape.WorkDatas.Count - 2
                                    connectPointSearchData.SearchPoint = shape.WorkDatas.Item(idx)
                                    connectPointSearchData.SearchPoint.Offset(moveX, moveY)
                                    snapSearchDatas.Add(connectPointSearchData)
                                Next
                            End If
                            If (shape.NonSnapFlags And SdoShapeNonSnapFlags.端点) = 0 Then
                                ' Snapポイント追加(端点)
                                connectPointSearchData.SearchPoint = shape.WorkDatas.Item(shape.WorkDatas.Count - 1)
                                connectPointSearchData.SearchPoint.Offset(moveX, moveY)
                                snapSearchDatas.Add(connectPointSearchData)
                            End If

                            ' 子シェイプのWorkData対応
                            If (shape.NonSnapFlags And SdoShapeNonSnapFlags.端点) = 0 Then
                                ' Child work-data points are gated by the tip flag, not the
                                ' intersection flag.
                                For i = 0 To shape.WorkDataChildCount - 1
                                    For j = 0 To shape.WorkDataChilds(i).Count - 1
                                        connectPointSearchData.SearchPoint = shape.WorkDataChilds(i).Item(j)
                                        connectPointSearchData.SearchPoint.Offset(moveX, moveY)
                                        snapSearchDatas.Add(connectPointSearchData)
                                    Next
                                Next
                            End If
                        End If
                    Case SdoShapeTypes.スプライン
                        If (shape.NonSnapFlags And SdoShapeNonSnapFlags.端点) = 0 Then
                            ' A step of Count-1 visits only the first and last points. With one
                            ' point the step becomes 1 and only index 0 is visited; with no points
                            ' the loop does not run.
                            For idx = 0 To shape.WorkDatas.Count - 1 Step Math.Max(1, shape.WorkDatas.Count - 1)
                                ' Snapポイント追加(端点)
                                connectPointSearchData.SearchPoint = shape.WorkDatas.Item(idx)
                                connectPointSearchData.SearchPoint.Offset(moveX, moveY)
                                snapSearchDatas.Add(connectPointSearchData)
                            Next
                        End If
                    Case SdoShapeTypes.円弧
                        ' For arcs, the centre handle goes through normalSearchData and every
                        ' other handle through connectPointSearchData, each gated by its own
                        ' NonSnap flag.
                        For idx = 0 To shape.EditHandles.Count - 1
                            editHandle = shape.EditHandles.Item(idx)
                            If editHandle.HandleType = SdoShapeEditHandleTypes.中心点 Then
                                ' Snapポイント追加(中心点/中間点)
                                If (shape.NonSnapFlags And SdoShapeNonSnapFlags.中心点) = 0 Then
                                    editHandle = shape.EditHandles.Item(idx)
                                    normalSearchData.SearchPoint = editHandle.Point
                                    normalSearchData.SearchPoint.Offset(moveX, moveY)
                                    snapSearchDatas.Add(normalSearchData)
                                End If
                            Else
                                If (shape.NonSnapFlags And SdoShapeNonSnapFlags.中間点) = 0 Then
                                    editHandle = shape.EditHandles.Item(idx)
                                    connectPointSearchData.SearchPoint = editHandle.Point
                                    connectPointSearchData.SearchPoint.Offset(moveX, moveY)
                                    snapSearchDatas.Add(connectPointSearchData)
                                End If
                            End If
                        Next
                    Case SdoShapeTypes.円
                        If (shape.NonSnapFlags And SdoShapeNonSnapFlags.中心点) = 0 Then
                            ' A circle's centre comes from Center and uses the connect-point
                            ' template, while its outline points use the normal template.
                            connectPointSearchData.SearchPoint = shape.Center
                            connectPointSearchData.SearchPoint.Offset(moveX, moveY)
                            snapSearchDatas.Add(connectPointSearchData)
                        End If
                        If (shape.NonSnapFlags And SdoShapeNonSnapFlags.中間点) = 0 Then
                            ' Steps through the outline work points in eighths. For 32 points the
                            ' step is 4, which adds indices 0, 4, and so on up to 28.
                            For idx = 0 To shape.WorkDatas.Count - 1 Step shape.WorkDatas.Count \ 8
                                ' Snapポイント追加(中間点)
                                normalSearchData.SearchPoint = shape.WorkDatas.Item(idx)
                                normalSearchData.SearchPoint.Offset(moveX, moveY)
                                snapSearchDatas.Add(normalSearchData)
                            Next
                        End If
                    Case SdoShapeTypes.楕円
                        If (shape.NonSnapFlags And SdoShapeNonSnapFlags.中心点) = 0 Then
                            ' Snapポイント追加(中心点)
                            connectPointSearchData.SearchPoint = shape.Pin
                            ' The ellipse centre is Pin plus the CenterMiddle pin offset rather
                            ' than Center.
                            connectPointSearchData.SearchPoint.Offset(shape.GetPinOffset(SdoShapePinTypes.CenterMiddle))
                            connectPointSearchData.SearchPoint.Offset(moveX, moveY)
                            snapSearchDatas.Add(connectPointSearchData)
                        End If
                        If (shape.NonSnapFlags And SdoShapeNonSnapFlags.中間点) = 0 Then
                            For idx = 0 To shape.WorkDatas.Count - 1 Step shape.WorkDatas.Count \ 8
                                ' Snapポイント追加(中間点)
                                normalSearchData.SearchPoint = shape.WorkDatas.Item(idx)
                                normalSearchData.SearchPoint.Offset(moveX, moveY)
                                snapSearchDatas.Add(normalSearchData)
                            Next
                        End If
                    Case SdoShapeTypes.長方形, SdoShapeTypes.テキスト, SdoShapeTypes.イメージ, SdoShapeTypes.グループ
                        ' 四隅、各辺の中点
                        For idx = 0 To 8
                            shapePinType = SdoShapePinTypes.LeftBottom
                            ' idx walks around the border starting at the bottom-left corner and
                            ' ends with the centre at 8.
                            Select Case idx
                                Case 0
                                    shapePinType = SdoShapePinTypes.LeftBottom
                                Case 1
                                    shapePinType = SdoShapePinTypes.CenterBottom
                                Case 2
                                    shapePinType = SdoShapePinTypes.RightBottom
                                Case 3
                                    shapePinType = SdoShapePinTypes.RightMiddle
                                Case 4
                                    shapePinType = SdoShapePinTypes.RightTop
                                Case 5
                                    shapePinType = SdoShapePinTypes.CenterTop
                                Case 6
                                    shapePinType = SdoShapePinTypes.LeftTop
                                Case 7
                                    shapePinType = SdoShapePinTypes.LeftMiddle
                                Case 8
                                    shapePinType = SdoShapePinTypes.CenterMiddle
                            End Select

                            Select Case shapePinType
                                Case SdoShapePinTypes.CenterMiddle
                                    If (shape.NonSnapFlags And SdoShapeNonSnapFlags.中心点) = 0 Then
                                        connectPointSearchData.SearchPoint = shape.Pin
                                        connectPointSearchData.SearchPoint.Offset(shape.GetPinOffset(shapePinType))
                                        connectPointSearchData.SearchPoint.Offset(moveX, moveY)
                                        snapSearchDatas.Add(connectPointSearchData)
                                    End If
                                Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightMiddle
                                    If (shape.NonSnapFlags And SdoShapeNonSnapFlags.中間点) = 0 Then
                                        normalSearchData.SearchPoint = shape.Pin
                                        normalSearchData.SearchPoint.Offset(shape.GetPinOffset(shapePinType))
                                        normalSearchData.SearchPoint.Offset(moveX, moveY)
                                        snapSearchDatas.Add(normalSearchData)
                                    End If
                                Case Else
                                    If (shape.NonSnapFlags And SdoShapeNonSnapFlags.交点) = 0 Then
                                        normalSearchData.SearchPoint = shape.Pin
                                        normalSearchData.SearchPoint.Offset(shape.GetPinOffset(shapePinType))
                                        normalSearchData.SearchPoint.Offset(moveX, moveY)
                                        snapSearchDatas.Add(normalSearchData)
                                    End If
                            End Select
                        Next

                        If shape.ShapeType = SdoShapeTypes.テキスト Then
                            txtShape = DirectCast(shape, SdoTextShape)
                            ' A text shape adds the first point of its drawer line only when that
                            ' base point is not locked, the line has a colour, and the line has at
                            ' least one point.
                            If Not txtShape.TextDrawerLineBasePointMoveLock AndAlso txtShape.TextDrawerLineColor <> Color.Empty AndAlso txtShape.TextDrawerLinePoints.Count > 0 Then
                                ' Snapポイント追加(文字枠基点)
                                If (shape.NonSnapFlags And SdoShapeNonSnapFlags.端点) = 0 Then
                                    normalSearchData.SearchPoint = txtShape.TextDrawerLinePoints.Item(0)
                                    normalSearchData.SearchPoint.Offset(moveX, moveY)
                                    snapSearchDatas.Add(normalSearchData)
                                End If
                            End If
                        End If
                    Case SdoShapeTypes.点, SdoShapeTypes.図面基準点
                        If (shape.NonSnapFlags And SdoShapeNonSnapFlags.中心点) = 0 Then
                            ' Point shapes and the drawing reference point offer only their
                            ' centre.
                            connectPointSearchData.SearchPoint = shape.Center
                            connectPointSearchData.SearchPoint.Offset(moveX, moveY)
                            snapSearchDatas.Add(connectPointSearchData)
                        End If
                    Case Else
                        ' Snapポイントなし
                End Select
            End If

            ' Snapポイント追加(接続点)
            If (shape.NonSnapFlags And SdoShapeNonSnapFlags.接続点) = 0 Then
                ' Every ConnectPoint-type function point of every moved shape becomes a candidate
                ' unless the shape suppresses connect-point snapping. This includes child shapes
                ' that were skipped above.
                For pointIdx = 0 To shape.FunctionPoints.Count - 1
                    functionPoint = shape.FunctionPoints.Item(pointIdx)
                    If functionPoint.Type = SdoFunctionPointTypes.ConnectPoint Then
                        connectPointSearchData.SearchPoint = functionPoint.Location
                        connectPointSearchData.SearchPoint.Offset(moveX, moveY)
                        snapSearchDatas.Add(connectPointSearchData)
                    End If
                Next
            End If
        Next

        snapFoundDataFlag = False
        ' Searches each candidate once. A found-data entry is stored even when the search fails,
        ' which keeps both lists aligned, and the flag records whether any search succeeded.
        For Each searchData In snapSearchDatas
            snapFoundData = New SdoSearchFoundPointDatas
            If Me.SearchPoint(searchData, snapFoundData) Then
                snapFoundDataFlag = True
            End If
            snapFoundDatas.Add(snapFoundData)
        Next

        If snapFoundDataFlag Then
            ' Winner selection: a lower FoundSnapType value always beats a higher one. Within the
            ' same type, a candidate with right-angle near connect points wins while the current
            ' winner has none, and a strictly closer candidate also wins. For example, two tip
            ' candidates at distances 3 and 2, neither with right-angle points, leave the second
            ' as the winner.
            minimumSnapDistance = Double.MaxValue
            minimumSnapIndex = -1
            minimumSnapType = SdoSnapTypes.MaxValue
            minimumSnapRight = False
            For snapIdx = 0 To snapSearchDatas.Count - 1
                If snapFoundDatas(snapIdx).FoundSnapType <> SdoSnapTypes.None Then
                    minimumSnapFlag = False
                    ' Distance between where the shifted point would land and where the search
                    ' snapped it.
                    workDouble = SdoTools.GetPointDistance(snapSearchDatas(snapIdx).SearchPoint, snapFoundDatas(snapIdx).FoundPoint)
                    ' The first candidate with any snap is taken unconditionally.
                    If minimumSnapIndex < 0 Then
                        minimumSnapFlag = True
                    Else
                        If snapFoundDatas(snapIdx).FoundSnapType < minimumSnapType Then
                            minimumSnapFlag = True
                        ElseIf snapFoundDatas(snapIdx).FoundSnapType = minimumSnapType Then
                            If Not minimumSnapRight Then
                                If snapFoundDatas(snapIdx).FoundRightAngleNearConnectPoints IsNot Nothing Then
                                    If snapFoundDatas(snapIdx).FoundRightAngleNearConnectPoints.Count Then
                                        minimumSnapFlag = True
                                    End If
                                End If
                            End If
                            ' The distance test applies even when the current winner has
                            ' right-angle points, so a strictly closer candidate of the same type
                            ' still replaces it.
                            If Not SdoPoint.IdenticalPointValue(workDouble, minimumSnapDistance) AndAlso workDouble < minimumSnapDistance Then minimumSnapFlag = True
                        End If
                    End If
                    If minimumSnapFlag Then
                        minimumSnapIndex = snapIdx
                        minimumSnapDistance = workDouble
                        minimumSnapType = snapFoundDatas(snapIdx).FoundSnapType
                        ' minimumSnapRight remembers whether the current winner carries
                        ' right-angle near connect points; Continue For skips the reset below.
                        If snapFoundDatas(snapIdx).FoundRightAngleNearConnectPoints IsNot Nothing Then
                            If snapFoundDatas(snapIdx).FoundRightAngleNearConnectPoints.Count Then
                                minimumSnapRight = True
                                Continue For
                            End If
                        End If
                        minimumSnapRight = False
                    End If
                End If
            Next
            ' The correction is the winner's found point minus its search point. Example: with a
            ' raw drag of (10, 5) and a winner searched at (12, 7) and found at (13, 7), movePoint
            ' is (1, 0) and the snapped drag becomes (11, 5).
            searchPointX = snapSearchDatas(minimumSnapIndex).SearchPoint.X
            searchPointY = snapSearchDatas(minimumSnapIndex).SearchPoint.Y
            foundPointX = snapFoundDatas(minimumSnapIndex).FoundPoint.X
            foundPointY = snapFoundDatas(minimumSnapIndex).FoundPoint.Y
            relativeX = foundPointX - searchPointX
            relativeY = foundPointY - searchPointY
            movePoint = New SdoPoint(relativeX, relativeY)

            ' The snapped drag is rebuilt from the original mouse positions plus the correction.
            moveX = mouseMoveLocation.X - mouseDownLocation.X + movePoint.X
            moveY = mouseMoveLocation.Y - mouseDownLocation.Y + movePoint.Y

            ' When the snapped drag is not zero, every other candidate is shifted by the same
            ' correction and searched again. A new result is kept only if its found point
            ' coincides with the shifted point, so marks appear only where the winning correction
            ' itself lands a point on a snap; otherwise the entry becomes an empty result.
            If Not SdoPoint.IdenticalPointValue(moveX, 0) OrElse Not SdoPoint.IdenticalPointValue(moveY, 0) Then
                For snapIdx = 0 To snapSearchDatas.Count - 1
                    ' The winner keeps its original search and found data.
                    If snapIdx <> minimumSnapIndex Then
                        ' Read, shift and write back, so the list holds the moved search point
                        ' that the marks use later.
                        searchData = snapSearchDatas(snapIdx)
                        searchData.SearchPoint.Offset(movePoint)
                        snapSearchDatas(snapIdx) = searchData

                        snapFoundData = New SdoSearchFoundPointDatas
                        If Me.SearchPoint(snapSearchDatas(snapIdx), snapFoundData) Then
                            If Not snapFoundData.FoundPoint.Identical(snapSearchDatas(snapIdx).SearchPoint) Then
                                snapFoundData = New SdoSearchFoundPointDatas
                            End If
                        End If
                        snapFoundDatas(snapIdx) = snapFoundData
                    End If
                Next

                ' mouseMoveLocation is ByRef, so the caller receives the snapped cursor: the
                ' mouse-down point plus the snapped drag.
                mouseMoveLocation.X = mouseDownLocation.X + moveX
                mouseMoveLocation.Y = mouseDownLocation.Y + moveY
            Else
                ' A snap that cancels the drag entirely leaves the cursor unchanged and no marks
                ' to draw.
                snapFoundDataFlag = False
            End If
        End If

        ' コピー図形の描画
        If SdoPoint.IdenticalPointValue(moveX, 0) AndAlso SdoPoint.IdenticalPointValue(moveY, 0) AndAlso shapes.Page Is Me Then
        Else
            ' Reached when the drag is non-zero or the shapes belong to another page. At zero drag
            ' on their own page, nothing is drawn.
            shapes.DrawMoving(d, moveX, moveY)
            If snapFoundDataFlag Then
                ' Two passes: connect-point marks are drawn last, so they lie over any other mark
                ' at the same spot.
                For z = 0 To snapFoundDatas.Count - 1
                    If snapFoundDatas(z).FoundSnapType <> SdoSnapTypes.None AndAlso snapFoundDatas(z).FoundSnapType <> SdoSnapTypes.接続点 Then
                        DrawSearchPointSnapMark(snapSearchDatas(z), snapFoundDatas(z))
                    End If
                Next
                For z = 0 To snapFoundDatas.Count - 1
                    If snapFoundDatas(z).FoundSnapType = SdoSnapTypes.接続点 Then
                        DrawSearchPointSnapMark(snapSearchDatas(z), snapFoundDatas(z))
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    '''     マウスアクション中の選択範囲枠描画
    ''' </summary>
    Protected Sub DrawSelectionRect(ByVal d As SdoMouseActionDrawArgs, ByRef p1 As SdoPoint, ByRef p2 As SdoPoint)
        ' Copying the screen image over the window erases the previous rubber-band frame before
        ' the new one is drawn.
        WindowClear()
        Dim d1 As Point
        Dim d2 As Point
        With d.Graphics
            ' The corners may be given in any order, since the four lines are built from their X
            ' and Y values alone.
            d1 = .GetDevicePoint(p1)
            d2 = .GetDevicePoint(p2)
            With .Device
                ' ２点を対角とする矩形を描く
                .DrawLine(d.SelectionRectPen, d1.X, d2.Y, d2.X, d2.Y)
                .DrawLine(d.SelectionRectPen, d1.X, d1.Y, d1.X, d2.Y)
                .DrawLine(d.SelectionRectPen, d2.X, d1.Y, d2.X, d2.Y)
                .DrawLine(d.SelectionRectPen, d1.X, d1.Y, d2.X, d1.Y)
            End With
        End With
        WindowRefresh()
    End Sub
    ''' <summary>
    '''     極線の描画
    ''' </summary>
    Protected Sub DrawPoleLine(ByVal d As SdoMouseActionDrawArgs, ByRef startp As SdoPoint, ByRef endp As SdoPoint)
        With d.Graphics
            Dim dsp As Point = .GetDevicePoint(startp)
            Dim dep As Point = .GetDevicePoint(endp)
            Dim epos As New Point
            ' A pole line runs from the start to the edge of the view, in the direction of the end
            ' point. Equal device Y means a horizontal line, to the right edge when the end is to
            ' the right, otherwise to X = 0. Any other pair is drawn vertically at the start's X.
            ' Example: start (100, 50) and end (100, 20) give a line from (100, 50) to (100, 0).
            If dsp.Y = dep.Y Then
                If dsp.X < dep.X Then
                    epos = New Point(.ViewDeviceWidth, dsp.Y)
                Else
                    epos = New Point(0, dsp.Y)
                End If
            Else
                If dsp.Y < dep.Y Then
                    epos = New Point(dsp.X, .ViewDeviceHeight)
                Else
                    epos = New Point(dsp.X, 0)
                End If
            End If
            .Device.DrawLine(d.PoleLinePen, dsp, epos)
        End With
    End Sub
    ''' <summary>
    '''     色々なツールの 極線 の描画
    ''' </summary>
    Protected Sub DrawConnectPointGuideLine(ByVal d As SdoMouseActionDrawArgs, ByRef startp As SdoPoint, ByVal endps As List(Of SdoPoint))
        ' Draws one straight guide from the start to each listed point; a null or empty list draws
        ' nothing.
        If endps IsNot Nothing Then
            With d.Graphics
                Dim dsp As Point = .GetDevicePoint(startp)
                Dim dep As Point
                For Each refep As SdoPoint In endps
                    dep = .GetDevicePoint(refep)
                    .Device.DrawLine(d.PoleLinePen, dsp, dep)
                Next
            End With
        End If
    End Sub
    ''' <summary>
    '''     Snapマーク描画
    ''' </summary>
    ''' <param name="poleContact">極線に接触している場合</param>
    Protected Sub DrawSnapMark(ByVal d As SdoMouseActionDrawArgs, ByRef searchFoundPointDatas As SdoSearchFoundPointDatas, ByVal poleContact As Boolean)
        Dim devicePoint As Point
        Dim deviceGraphics As Graphics
        deviceGraphics = d.Graphics.Device
        ' Marks are centred on the found point in device pixels. The square and circle marks span
        ' 15 pixels, beginning 7 pixels left of and above that point.
        devicePoint = d.Graphics.GetDevicePoint(searchFoundPointDatas.FoundPoint)
        Dim snapType As SdoSnapTypes
        snapType = searchFoundPointDatas.FoundSnapType
        Dim markPen As Pen
        Select Case snapType
            Case SdoSnapTypes.交点
                markPen = d.SnapIntersectPointPen
                ' The intersection mark is an X whose arms reach 7 pixels from the point.
                deviceGraphics.DrawLine(markPen, devicePoint.X - 7, devicePoint.Y - 7, devicePoint.X + 7, devicePoint.Y + 7)
                deviceGraphics.DrawLine(markPen, devicePoint.X - 7, devicePoint.Y + 7, devicePoint.X + 7, devicePoint.Y - 7)
            Case SdoSnapTypes.端点
                markPen = d.SnapTipPointPen
                deviceGraphics.DrawRectangle(markPen, devicePoint.X - 7, devicePoint.Y - 7, 15, 15)
            Case SdoSnapTypes.中間点
                markPen = d.SnapMiddlePointPen
                ' The middle-point mark is a triangle with its apex 8 pixels above the point and a
                ' 16-pixel base 8 pixels below it.
                Dim snapMarkX As Integer = 8
                Dim snapMarkY As Integer = 8
                deviceGraphics.DrawLine(markPen, devicePoint.X, devicePoint.Y - snapMarkY, devicePoint.X - snapMarkX, devicePoint.Y + snapMarkY)
                deviceGraphics.DrawLine(markPen, devicePoint.X - snapMarkX, devicePoint.Y + snapMarkY, devicePoint.X + snapMarkX, devicePoint.Y + snapMarkY)
                deviceGraphics.DrawLine(markPen, devicePoint.X + snapMarkX, devicePoint.Y + snapMarkY, devicePoint.X, devicePoint.Y - snapMarkY)
            Case SdoSnapTypes.中心点
                markPen = d.SnapMiddlePointPen
                deviceGraphics.DrawEllipse(markPen, devicePoint.X - 7, devicePoint.Y - 7, 15, 15)
            Case SdoSnapTypes.線上点
                markPen = d.SnapOnLinePointPen
                ' The on-line mark is an X with a bar along its bottom and another along its top,
                ' moved down one pixel.
                deviceGraphics.DrawLine(markPen, devicePoint.X - 7, devicePoint.Y - 7, devicePoint.X + 7, devicePoint.Y + 7)
                deviceGraphics.DrawLine(markPen, devicePoint.X - 7, devicePoint.Y + 7, devicePoint.X + 7, devicePoint.Y - 7)
                deviceGraphics.DrawLine(markPen, devicePoint.X - 7, devicePoint.Y + 7, devicePoint.X + 7, devicePoint.Y + 7)
                deviceGraphics.DrawLine(markPen, devicePoint.X - 7, devicePoint.Y - 7 + 1, devicePoint.X + 7 + 1, devicePoint.Y - 7 + 1)
            Case SdoSnapTypes.接続点
                ' A connect-point snap also outlines the bounding rectangle of the found shape's
                ' TopMost shape. The outline is widened by 7 pixels on the left and top and by 8
                ' on the right and bottom.
                If searchFoundPointDatas.FoundShape IsNot Nothing Then
                    Dim topMostShape As SdoShape = searchFoundPointDatas.FoundShape.TopMost
                    Dim deviceRect As Rectangle = d.Graphics.GetDeviceRectangle(topMostShape.RectRegion)
                    deviceRect.X -= 7
                    deviceRect.Y -= 7
                    deviceRect.Width += 15
                    deviceRect.Height += 15
                    deviceGraphics.DrawRectangle(d.SnapConnectPointShapePen, deviceRect)
                End If
                markPen = d.SnapConnectPointPen
                deviceGraphics.DrawRectangle(markPen, devicePoint.X - 7, devicePoint.Y - 7, 15, 15)
            Case SdoSnapTypes.所属点
                markPen = d.SnapRightAngleNearConnectPointPen
                deviceGraphics.DrawRectangle(markPen, devicePoint.X - 7, devicePoint.Y - 7, 15, 15)
        End Select
        ' Each right-angle near connect point gets its own square. The cross at the found point is
        ' drawn here only without poleContact, because the block below draws the same cross
        ' otherwise; either way it appears once.
        If searchFoundPointDatas.FoundRightAngleNearConnectPoints IsNot Nothing Then
            If searchFoundPointDatas.FoundRightAngleNearConnectPoints.Count Then
                markPen = d.SnapRightAngleNearConnectPointPen
                Dim refp As Point
                For Each refPoint As SdoPoint In searchFoundPointDatas.FoundRightAngleNearConnectPoints
                    refp = d.Graphics.GetDevicePoint(refPoint)
                    deviceGraphics.DrawRectangle(markPen, refp.X - 7, refp.Y - 7, 15, 15)
                Next
                If Not poleContact Then
                    markPen = d.SnapPoleLineOnPointPen
                    deviceGraphics.DrawLine(markPen, devicePoint.X - 7, devicePoint.Y - 7, devicePoint.X + 7, devicePoint.Y + 7)
                    deviceGraphics.DrawLine(markPen, devicePoint.X - 7, devicePoint.Y + 7, devicePoint.X + 7, devicePoint.Y - 7)
                End If
            End If
        End If
        ' The cross marks contact with a pole line and is drawn whatever the snap type.
        If poleContact Then
            markPen = d.SnapPoleLineOnPointPen
            deviceGraphics.DrawLine(markPen, devicePoint.X - 7, devicePoint.Y - 7, devicePoint.X + 7, devicePoint.Y + 7)
            deviceGraphics.DrawLine(markPen, devicePoint.X - 7, devicePoint.Y + 7, devicePoint.X + 7, devicePoint.Y - 7)
        End If
    End Sub
#End Region

#Region "Window処理"
    ''' <summary>
    '''     ドラッグ中の矩形をクリア
    ''' </summary>
    Protected Sub WindowClear()
        ' Copies the whole screen image onto the window graphics at the origin, removing any
        ' overlay drawn on the window since the last copy.
        _windowGraphics.Device.DrawImage(_screenGraphics.Image, 0, 0, _screenGraphics.Image.Width, _screenGraphics.Image.Height)
    End Sub
    ''' <summary>
    '''     更新
    ''' </summary>
    Protected Sub WindowRefresh()
        ' Invalidate marks the picture box for repaint and Update processes that paint at once, so
        ' the overlay is visible before this returns.
        _windowPictureBox.Invalidate()
        _windowPictureBox.Update()
    End Sub
    ''' <summary>
    '''     ピクセル数で指定された半径の円形の検索用範囲矩形の作成
    ''' </summary>
    ''' <param name="point">中心ポイント</param>
    ''' <param name="pixelMargin">ピクセル数</param>
    Public Function CreateSearchRect(ByRef point As SdoPoint, ByVal pixelMargin As Integer) As SdoRectRegion
        ' Converts the pixel margin into world units separately on each axis and builds an
        ' axis-aligned box around the point. With a 5-pixel margin and 0.5 world units per pixel,
        ' the box extends 2.5 units on each side.
        Dim worldOffsetX As Double = _screenGraphics.GetWorldWidth(pixelMargin)
        Dim worldOffsetY As Double = _screenGraphics.GetWorldHeight(pixelMargin)
        Dim searchRect As New SdoRectRegion(point.X - worldOffsetX, point.Y - worldOffsetY, point.X + worldOffsetX, point.Y + worldOffsetY)
        Return searchRect
    End Function
    ''' <summary>
    '''     極線オブジェクトを検索
    ''' </summary>
    Protected Function SearchPoleLine(ByRef searchStartPoint As SdoPoint, ByRef searchEndPoint As SdoPoint, ByRef foundPoint As SdoPoint) As Boolean
        Dim result As Boolean = False

        ' foundPoint starts as the end point, so a False result still hands back the unchanged end
        ' point.
        foundPoint = searchEndPoint

        ' An end within 10 pixels of the start on both axes is too close to give a direction, so
        ' no pole line is reported.
        If Math.Abs(searchStartPoint.X - searchEndPoint.X) <= _screenGraphics.GetWorldWidth(10) AndAlso Math.Abs(searchStartPoint.Y - searchEndPoint.Y) <= _screenGraphics.GetWorldHeight(10) Then
            Return result
        End If

        Dim offsetWorldWidth As Double = Math.Abs(_screenGraphics.GetWorldWidth(10))
        Dim offsetWorldHeight As Double = Math.Abs(_screenGraphics.GetWorldHeight(10))

        ' y records which axis was snapped: 1 for horizontal, 2 for vertical. Horizontal is tried
        ' first. Example: at 1 world unit per pixel, start (0, 0) and end (50, 4) give foundPoint
        ' (50, 0) and True.
        Dim y As Integer = 0
        If Not SdoPoint.IdenticalPointValue(searchStartPoint.X, searchEndPoint.X) Then
            If Math.Abs(searchStartPoint.Y - searchEndPoint.Y) < offsetWorldHeight Then
                foundPoint.Y = searchStartPoint.Y
                y = 1
                result = True
            End If
        End If
        ' The vertical test runs only when the horizontal one did not succeed.
        If y = 0 Then
            If Not SdoPoint.IdenticalPointValue(searchStartPoint.Y, searchEndPoint.Y) Then
                If Math.Abs(searchStartPoint.X - searchEndPoint.X) < offsetWorldWidth Then
                    foundPoint.X = searchStartPoint.X
                    y = 2
                    result = True
                End If
            End If
        End If

        Return result
    End Function
    ''' <summary>
    ''' Unlike SearchPoleLine, which accepts ends within 10 pixels of an axis, this returns True
    ''' only for ends exactly aligned with the start on X or Y, again excluding ends inside the
    ''' 10-pixel box.
    ''' </summary>
    Protected Function IsPoleLine(ByRef searchStartPoint As SdoPoint, ByRef searchEndPoint As SdoPoint) As Boolean
        If Math.Abs(searchStartPoint.X - searchEndPoint.X) <= _screenGraphics.GetWorldWidth(10) AndAlso Math.Abs(searchStartPoint.Y - searchEndPoint.Y) <= _screenGraphics.GetWorldHeight(10) Then
            Return False
        End If

        If Not SdoPoint.IdenticalPointValue(searchStartPoint.X, searchEndPoint.X) AndAlso Not SdoPoint.IdenticalPointValue(searchStartPoint.Y, searchEndPoint.Y) Then
            Return False
        End If

        Return True
    End Function
    Protected Sub AdjustScrollBarPos()
        ' Me(_screenGraphics) gives the page size in pixels. The scroll range spans X from minus
        ' the margin to Width plus the margin, and Y from -Height minus the margin to plus the
        ' margin. For an 800 by 600 page with margin (50, 40), that is X -50 to 850 and Y -640 to
        ' 40.
        Dim currentPageSize As Size = Me(_screenGraphics)
        Dim pageMinMin As Point = New Point(0 - _paperMarginPixel.X, 0 - currentPageSize.Height - _paperMarginPixel.Y)
        Dim pageMaxMax As Point = New Point(currentPageSize.Width + _paperMarginPixel.X, _paperMarginPixel.Y)

        Dim viewMinMin As Point = New Point(_screenGraphics.ViewPixelLeft, _screenGraphics.ViewPixelTop)
        Dim viewMaxMax As Point = New Point(_screenGraphics.ViewPixelLeft + _screenGraphics.ViewDeviceWidth, _screenGraphics.ViewPixelTop + _screenGraphics.ViewDeviceHeight)

        ' The range is widened to cover the current view, so a view scrolled past the paper still
        ' lies inside it.
        If viewMinMin.X < pageMinMin.X Then pageMinMin.X = viewMinMin.X
        If viewMinMin.Y < pageMinMin.Y Then pageMinMin.Y = viewMinMin.Y
        If viewMaxMax.X > pageMaxMax.X Then pageMaxMax.X = viewMaxMax.X
        If viewMaxMax.Y > pageMaxMax.Y Then pageMaxMax.Y = viewMaxMax.Y

        Dim hsbMinimum As Integer = 0
        Dim hsbMaximum As Integer = 0
        Dim hsbValue As Integer = 0
        Dim hsbSmallChange As Integer = 16
        Dim hsbLargeChange As Integer = 0

        hsbMinimum = pageMinMin.X
        hsbMaximum = pageMaxMax.X
        hsbValue = _screenGraphics.ViewPixelLeft
        ' LargeChange is the visible width, so the thumb size matches the view.
        hsbLargeChange = _screenGraphics.ViewDeviceWidth
        ' Value is clamped because a ScrollBar rejects a Value outside Minimum to Maximum.
        If hsbValue < hsbMinimum Then hsbValue = hsbMinimum
        If hsbValue > hsbMaximum Then hsbValue = hsbMaximum

        Dim vsbMinimum As Integer = 0
        Dim vsbMaximum As Integer = 0
        Dim vsbValue As Integer = 0
        Dim vsbSmallChange As Integer = 16
        Dim vsbLargeChange As Integer = 0

        vsbMinimum = pageMinMin.Y
        vsbMaximum = pageMaxMax.Y
        vsbValue = _screenGraphics.ViewPixelTop
        vsbLargeChange = _screenGraphics.ViewDeviceHeight
        If vsbValue < vsbMinimum Then vsbValue = vsbMinimum
        If vsbValue > vsbMaximum Then vsbValue = vsbMaximum

        ' Tag holds "1" only while these properties are assigned and is emptied afterwards. The
        ' range is set before Value, so Value is checked against the new limits.
        With _windowHScrollBar
            .Tag = "1"
            .Minimum = hsbMinimum
            .Maximum = hsbMaximum
            .Value = hsbValue
            .SmallChange = hsbSmallChange
            .LargeChange = hsbLargeChange
            .Tag = ""
        End With
        With _windowVScrollBar
            .Tag = "1"
            .Minimum = vsbMinimum
            .Maximum = vsbMaximum
            .Value = vsbValue
            .SmallChange = vsbSmallChange
            .LargeChange = vsbLargeChange
            .Tag = ""
        End With
    End Sub
    ''' <summary>
    '''     スクロール中を示す
    ''' </summary>
    Public Property AutoScroll() As Boolean
        Get
            ' Scrolling is reported as on while the auto-scroll timer runs.
            Return _autoScrollTimer.Enabled
        End Get
        Set(ByVal Value As Boolean)
            ' A change applies only when Root allows auto-scroll; otherwise the timer keeps
            ' whatever state it had, running or not.
            If Me.Root.AutoScroll Then
                _autoScrollTimer.Enabled = Value
            End If
        End Set
    End Property
    ''' <summary>
    '''     入力フォーカスを受け取ります
    ''' </summary>
    Public Property WindowEnterFocus() As Boolean
        Get
            Return _windowEnterFocus
        End Get
        Set(ByVal Value As Boolean)
            ' Setting True also moves input focus to the picture box; setting False only clears
            ' the flag.
            _windowEnterFocus = Value
            If _windowEnterFocus Then
                _windowPictureBox.Select()
            End If
        End Set
    End Property

    Protected Sub SetWindowHScrollBarScroll(ByVal hsb As HScrollBar, ByVal newValue As Integer)
        With hsb
            ' A bar whose Minimum equals its Maximum has no range, so the view is left alone and
            ' nothing is redrawn.
            If .Maximum <> .Minimum Then
                ' The pixel value is converted to a world left edge, and Draw repaints with the
                ' new view.
                Me.ScreenViewWorldLeft = _screenGraphics.GetWorldWidth(newValue)
                Draw()
            End If
        End With
    End Sub
    Protected Sub SetWindowVScrollBarScroll(ByVal vsb As VScrollBar, ByVal newValue As Integer)
        With vsb
            If .Maximum <> .Minimum Then
                ' The world top is the negated world height of the pixel value, matching the
                ' negative vertical range built in AdjustScrollBarPos.
                Me.ScreenViewWorldTop = -_screenGraphics.GetWorldHeight(newValue)
                Draw()
            End If
        End With
    End Sub
#End Region
End Class
