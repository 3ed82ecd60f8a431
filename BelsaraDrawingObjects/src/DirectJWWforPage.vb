Imports System.Drawing
Imports System.Windows.Forms
Imports System.Text
Imports System.IO

Partial Public Class DirectJWWforPage
    ' イベント
    Event Progress(sender As System.Object, e As SdoProgressEventArgs)

    ' メンバー変数（クラス内からのみアクセス可）
    Protected _page As SdoPage = Nothing
    ''' <summary>
    ''' The layer collection of the page given to the constructor. GetLayerObject adds new layers
    ''' here, and Load renumbers the ones it created once all items are read.
    ''' </summary>
    Protected _layers As SdoLayers = Nothing
    ''' <summary>
    ''' The shape collection of the same page. Every Add call during loading puts its shape here.
    ''' The final pass in Load walks the whole collection, so shapes that were already on a
    ''' background layer before this load are moved as well.
    ''' </summary>
    Protected _shapes As SdoShapes = Nothing
    ''' <summary>
    ''' The number of page layers before the current Load started. Layers created by this load get
    ''' indexes from this value upward, in sorted order.
    ''' </summary>
    Protected _layerIndex As Integer = 0
    ''' <summary>
    ''' Maps a key built from the group layer and layer numbers to the page layer already made for
    ''' that pair, so each pair gets exactly one layer per Load. For example, group 2 and layer 12
    ''' give the key "_2_C_". Load creates a new, empty dictionary every time.
    ''' </summary>
    Protected _jwwLayers As Dictionary(Of String, SdoLayer) = Nothing
    ''' <summary>
    ''' The running bounding box of every loaded shape. Each loader widens it with AddMaxMin, and
    ''' Load later subtracts its X1, Y1 corner to move the drawing. InitMaxMin resets it at the
    ''' start of every Load.
    ''' </summary>
    Protected _loadJWWDataRangeRect As SdoRectRegion = Nothing

    ''' <summary>
    ''' Holds the pen table built from the file header. PenStyle(n) supplies the colour and width of
    ''' every loaded item by pen number. It is a structure field, so calling Initialize on it
    ''' changes the field in place.
    ''' </summary>
    Protected _drawingObject As New DrawingObject

    ' 展開中のブロックリスト番号
    Private ReadOnly _expandingBlockLists As New HashSet(Of Integer)

    ''' <summary>
    ''' Decides whether caret sequences in text are treated as control codes. "^*" switches this off
    ''' and "^^" switches it back on in CheckControlCharacter. Because it is a field, its state
    ''' carries over from one text item to the next and from one Load to the next.
    ''' </summary>
    Protected _controlCharacter As Boolean = True

    ' コンストラクタ
    Public Sub New(page As SdoPage)
        ' 初期化
        _page = page
        ' Both collections come from the page passed here. Load and its helpers never look them up
        ' again, so the page must already own its layer and shape collections.
        _layers = page.Layers
        _shapes = page.Shapes

    End Sub

    ' JWWファイルのロード処理
    ' 戻り値：読込状態（true:成功 false:失敗）
    Public Function Load(workPageContainer As Control, directJWW As DirectJWWStream, Optional offset As Boolean = False, Optional offsetX As Double = 0.0, Optional offsetY As Double = 0.0, Optional lineWidth As Single = -1.0) As Boolean
        ' JWWファイルデータ
        Dim jwwData As DirectJWWConstants.JwwDataFile = directJWW.Items
        ' Load works in a fixed order. It builds the pens from the header, adds solid fills and
        ' bitmap texts, adds every item in draw order, renumbers the new layers, and finally moves
        ' the background shapes by the offset. The draw-order pass and the final pass each raise
        ' Progress from 0 upward. No path here returns False.
        Dim layer As SdoLayer = Nothing

        Dim i As Integer
        Dim j As Integer

        ' レイヤー開始インデックスを保留
        _layerIndex = _layers.Count
        ' レイヤーオブジェクトリストを初期化
        _jwwLayers = New Dictionary(Of String, SdoLayer)
        ' 読込範囲を初期化
        _loadJWWDataRangeRect.InitMaxMin()

        ' Progress carries a percentage from 0 to 100, and this first report marks the start of
        ' the load.
        RaiseEvent Progress(Me, New SdoProgressEventArgs(0))

        ' 描画オブジェクト初期化
        _drawingObject.Initialize(jwwData.Header, workPageContainer)


        ' Solid fills are added to the page before any draw-order item. The data arrays are
        ' 1-based, so indexes 1 to the count cover every record. For this reason LoadObject adds
        ' nothing for type 5 entries.
        For i = 1 To directJWW.Items.DrawData.DataSet.SolidDataCount
            LoadObjectSolidData(directJWW, directJWW.Items.Header, directJWW.Items.DrawData.DataSet.SolidData(i))
        Next

        ' Every text record is passed here, but LoadObjectBmpData returns early unless the text
        ' starts with "^@BM". LoadObjectTextData skips exactly those texts, so each text is loaded
        ' once, either as an image or as a text shape.
        For i = 1 To directJWW.Items.DrawData.DataSet.TextDataCount
            LoadObjectBmpData(directJWW, directJWW.Items.Header, directJWW.Items.DrawData.DataSet.TextData(i))
        Next

        ' Counts the items already loaded, so each Progress value is the share finished before the
        ' current item.
        Dim offsetCount As Integer = 0

        ' 描画順に基づいて読み込み
        For j = 1 To jwwData.DrawData.DataSet.DrawOrderCount

            ' With 200 items, the report before the 51st item is 50 / 200 * 100 = 25. The final
            ' report in this loop is (n - 1) / n of 100, rounded by Convert.ToInt32.
            RaiseEvent Progress(Me, New SdoProgressEventArgs(Convert.ToInt32(CDbl(offsetCount) / CDbl(jwwData.DrawData.DataSet.DrawOrderCount) * 100.0)))

            ' JWWファイルのオブジェクトを読み込む
            LoadObject(directJWW, directJWW.Items.Header, directJWW.Items.DrawData.DataSet, j)

            offsetCount += 1

        Next

        ' The layers created by this load are sorted by their Text and given consecutive indexes
        ' after the layers that already existed. With 3 existing layers, the first sorted new
        ' layer gets index 3.
        Dim layers = sortByValue(_jwwLayers)
        For k = 0 To layers.Count - 1
            Dim val = layers(k)
            val.Value.SetIndex(k + _layerIndex)
        Next

        ' The counter is reused for the second Progress sweep, which runs over every shape on the
        ' page.
        offsetCount = 0

        ' レイヤー背景化
        For Each shape In _shapes

            ' Divides by the page's shape count. When the collection is empty the loop body never
            ' runs, so no division by zero happens.
            RaiseEvent Progress(Me, New SdoProgressEventArgs(Convert.ToInt32(CDbl(offsetCount) / CDbl(_shapes.Count) * 100.0)))
            offsetCount += 1

            ' Only shapes on background layers are touched. Every layer made by GetLayerObject is
            ' marked background, so all newly loaded shapes qualify, and so does any earlier shape
            ' whose layer is background.
            If shape.Layer.Background Then
                ' Only top-level shapes are moved. Shapes that have a parent key are not offset
                ' here, but they can still receive the line width below.
                If shape.ParentShapeKey = SdoShapeKeys.None Then
                    ' Shifts each shape so the X1, Y1 corner of the loaded range lands on
                    ' (offsetX, offsetY). With X1 = 120 and offsetX = 0, every shape moves 120
                    ' units left. This runs even when offset is False, using the default offsets
                    ' of zero.
                    shape.MoveOffset(offsetX - _loadJWWDataRangeRect.X1, offsetY - _loadJWWDataRangeRect.Y1)
                    shape.Refresh()
                End If
                ' The width override needs both offset True and a non-negative lineWidth. The
                ' default of -1 keeps the widths taken from the pen table. When it applies, it
                ' sets every background shape, child shapes included.
                If offset AndAlso lineWidth >= 0.0F Then
                    shape.LineWidth = lineWidth
                End If
            End If
        Next

        Return True

    End Function

    ' オブジェクト読込
    Protected Sub LoadObject(directJWW As DirectJWWStream, header As DirectJWWConstants.DirectJWWHeader, dataSet As DirectJWWConstants.DataSet, selectIndex As Integer)
        ' Each draw-order entry gives a data type and a 1-based position in that type's own array.
        ' DataTypeOrder holds the position, and DataType picks which array it indexes.
        Dim index As Integer = 0

        ' 現在のタイプの配列の要素数を取得
        index = CInt(dataSet.DrawOrder(selectIndex).DataTypeOrder)

        ' データタイプによって分岐
        Select Case dataSet.DrawOrder(selectIndex).DataType
            ' Type 1 reads LineData. Any type without a case here, such as 6, adds no shape.
            Case 1
                ' データが線分の場合
                LoadObjectLineData(directJWW, header, dataSet.LineData(index))
            ' For type 2, an arc record whose ZenEnFlg is 1 is drawn as a full circle or ellipse.
            ' Any other flag value takes the arc path.
            Case 2
                ' データが円弧の場合
                If dataSet.CircleArcData(index).ZenEnFlg <> 1 Then
                    LoadObjectCircleArcData(directJWW, header, dataSet.CircleArcData(index))
                Else
                    ' データが円の場合
                    LoadObjectCircleData(directJWW, header, dataSet.CircleArcData(index))
                End If
            Case 3
                ' データが点の場合
                LoadObjectPointData(directJWW, header, dataSet.PointData(index))
            Case 4
                ' データが文字の場合
                LoadObjectTextData(directJWW, header, dataSet.TextData(index))
            ' Type 5 adds nothing because Load already added every solid record before the
            ' draw-order pass. Type 7 blocks are expanded and loaded recursively through
            ' LoadObjectBlockData.
            Case 5
                ' データがベタの場合
            Case 7
                ' データがブロックの場合
                LoadObjectBlockData(directJWW, header, dataSet.BlockData(index), selectIndex)
        End Select
    End Sub

    ' オブジェクト読込（ベタデータ）
    Protected Sub LoadObjectSolidData(directJWW As DirectJWWStream, header As DirectJWWConstants.DirectJWWHeader, solidData As DirectJWWConstants.SolidData)
        ' The layer is looked up first, so the shape is created directly on the layer for this
        ' record's group layer and layer pair.
        Dim layerObj As SdoLayer = GetLayerObject(directJWW, solidData.GLayer, solidData.Layer)
        Dim shapeObj As SdoShape = Nothing

        ' Pen styles 105 and 106 are round fills. Their sweep angle is in X3 and their flatness
        ' ratio in EndY, following the mapping in ConvertSolidDataToCircleArcData. Style 111 adds
        ' no shape. Every other style, including 101, goes through AddOtherSolidData.
        Select Case solidData.PenStyle
            Case 105, 106
                ' A sweep whose magnitude differs from 2π by more than 0.00001 makes a partial
                ' ring. Because of the outer Abs, X3 = -2π also counts as a full turn.
                If System.Math.Abs(System.Math.Abs(solidData.X3) - (2.0 * System.Math.PI)) > 0.00001 Then
                    ' A ratio of exactly 1 with a sweep above 0.1 radians is treated as circular.
                    ' A ratio other than 1, or a sweep of 0.1 or less, uses the ellipse builder.
                    If solidData.EndY = 1.0 AndAlso System.Math.Abs(solidData.X3) > 0.1 Then
                        shapeObj = AddCircleArcSolidData(header, solidData, layerObj)
                    Else
                        shapeObj = AddEllipseArcSolidData(header, solidData, layerObj)
                    End If
                Else
                    ' In the full-turn branch |X3| is close to 2π, so this test reduces to EndY =
                    ' 1.
                    If solidData.EndY = 1.0 AndAlso System.Math.Abs(solidData.X3) > 0.1 Then
                        shapeObj = AddCircleSolidData(header, solidData, layerObj)
                    Else
                        shapeObj = AddEllipseSolidData(header, solidData, layerObj)
                    End If
                End If
            Case 111
            Case Else
                shapeObj = AddOtherSolidData(header, solidData, layerObj)
        End Select


        ' This block runs only when a shape was made, which excludes style 111. The shape is
        ' filled with the pen colour at PenColor, refreshed so its region is current, and then
        ' added to the loaded range.
        If Not shapeObj Is Nothing Then
            shapeObj.FillColor = _drawingObject.PenStyle(solidData.PenColor).Color
            shapeObj.Refresh()
            _loadJWWDataRangeRect.AddMaxMin(shapeObj.RectRegion)

        End If
    End Sub

    ' ベタデータを円弧データに変換し円弧を追加
    Protected Function AddCircleArcSolidData(header As DirectJWWConstants.DirectJWWHeader, solidData As DirectJWWConstants.SolidData, layerObj As SdoLayer) As SdoShape
        Dim startAngle As Double = 0.0
        Dim endAngle As Double = 0.0
        Dim outerPoints(0) As SdoPoints
        Dim outerRadius As Double

        ' The centre, the inner radius (EndX) and the outer radius (Y3) are all file values
        ' multiplied by Scale(0).
        Dim centerX As Double = solidData.StartX * header.Scale(0)
        Dim centerY As Double = solidData.StartY * header.Scale(0)
        Dim centerPoint As New SdoPoint(centerX, centerY)

        ' 内側要素
        Dim innerRadius As Double = solidData.EndX * header.Scale(0)
        Dim startRotePoint As SdoPoint
        Dim endRotePoint As SdoPoint
        Dim outerPoint As SdoPoints

        ' ベタの開始、終了を設定
        If solidData.X3 < 0.0 Then
            ' The angles are ordered so that start is below end. Start is Y2 + X2, and the X3
            ' sweep is added to the end when positive or to the start when negative. With Y2 =
            ' 0.5, X2 = 0.2 and X3 = -1, start is -0.3 and end is 0.7.
            startAngle = solidData.Y2 + solidData.X2 + solidData.X3
            endAngle = solidData.Y2 + solidData.X2
        Else
            startAngle = solidData.Y2 + solidData.X2
            endAngle = solidData.Y2 + solidData.X2 + solidData.X3
        End If
        ' ベタの開始、終了ポイントを計算
        startRotePoint = SdoTools.GetRotationPoint(New SdoPoint(centerX + innerRadius, centerY), New SdoPoint(centerX, centerY), startAngle)
        endRotePoint = SdoTools.GetRotationPoint(New SdoPoint(centerX + innerRadius, centerY), New SdoPoint(centerX, centerY), endAngle)
        ' This first point list is the arc at the inner radius. AddRegion receives it as its first
        ' argument.
        outerPoint = SdoTools.CreateArcPoints(centerPoint, innerRadius, startRotePoint, endRotePoint, _page.Root.CircleDivMinCount, _page.Root.CircleDivMaxLineLength)

        ' The single-element array holds the arc at the Y3 radius. It goes to AddRegion as the
        ' second argument, with its length of 1.
        outerRadius = solidData.Y3 * header.Scale(0)
        outerPoints(0) = SdoTools.CreateArcPoints(centerPoint, outerRadius, startRotePoint, endRotePoint, _page.Root.CircleDivMinCount, _page.Root.CircleDivMaxLineLength)

        ' 円弧を追加
        Return _shapes.AddRegion(outerPoint, outerPoints, outerPoints.Length, layerObj.Key)
    End Function

    ' ベタデータを楕円弧データに変換し円弧を追加
    Protected Function AddEllipseArcSolidData(header As DirectJWWConstants.DirectJWWHeader, solidData As DirectJWWConstants.SolidData, layerObj As SdoLayer) As SdoShape
        ' Converts the record so that Hankei is the inner radius (EndX) and GetEllipsePoints can
        ' trace it. Hankei stays in file units because GetEllipsePoints applies Scale(0) itself.
        Dim circleArcData As DirectJWWConstants.CircleArcData = ConvertSolidDataToCircleArcData(solidData)

        Dim drawPoint() As SdoPoint
        Dim outerRadius As Double
        Dim outerShape As SdoShape

        ' The polyline is built in a scratch collection created with no page. Only the finished
        ' outline is copied into the page collection at the end.
        Dim work As New SdoShapes(Nothing)
        Dim workShape As SdoShape = work.AddPolyline(layerObj.Key)

        drawPoint = GetEllipsePoints(header, circleArcData)

        ' The inner arc points are added in order from start to end.
        For i = 0 To drawPoint.Length - 1
            workShape.Vertexes.Add(drawPoint(i).X, drawPoint(i).Y)
        Next

        ' The outer radius is Y3 in file units, for the same reason Hankei is left unscaled above.
        outerRadius = solidData.Y3
        ' For style 106 the ratio is recomputed so the band has the same width on both axes. With
        ' inner radius 10, ratio 0.5 and outer radius 15, the new ratio is (10 * -0.5 + 15) / 15 =
        ' 0.667. That gives minor semi-axes of 5 and 10, a width of 5, matching the major axis.
        ' Style 105 keeps the ratio, so its outer edge is a scaled copy of the inner one.
        If circleArcData.PenStyle = 106 Then
            circleArcData.Henpeiritsu = (circleArcData.Hankei * (circleArcData.Henpeiritsu - 1.0) + outerRadius) / outerRadius
        End If

        circleArcData.Hankei = outerRadius
        drawPoint = GetEllipsePoints(header, circleArcData)

        ' The outer arc points are added from end to start. The polygon therefore runs out along
        ' one arc and back along the other, closing into a band without crossing itself.
        For i = drawPoint.Length - 1 To 0 Step -1
            workShape.Vertexes.Add(drawPoint(i).X, drawPoint(i).Y)
        Next

        ' The tilt is assigned to Angle and the pin is centred before Closed and Refresh finish
        ' the outline.
        workShape.Angle = circleArcData.KatamukiKaku
        workShape.PinType = SdoShapePinTypes.CenterMiddle
        workShape.Closed = True
        workShape.Refresh()

        ' Import copies the scratch outline into a new polyline on the target layer. That polyline
        ' is the shape returned and filled by the caller.
        outerShape = _shapes.AddPolyline(layerObj.Key)
        outerShape.Import(workShape, False)

        Return outerShape
    End Function

    ' ベタデータを円データに変換し円を追加
    Protected Function AddCircleSolidData(header As DirectJWWConstants.DirectJWWHeader, solidData As DirectJWWConstants.SolidData, layerObj As SdoLayer) As SdoShape
        ' Builds a full ring around the scaled start point. A circle of radius EndX is the first
        ' point list, and a circle of radius Y3 is the single entry of the second. Both are
        ' divided using the page's circle division settings.
        Dim outerPoints(0) As SdoPoints
        Dim outerRadius As Double
        Dim centerPoint As New SdoPoint(solidData.StartX * header.Scale(0), solidData.StartY * header.Scale(0))
        Dim innerRadius = solidData.EndX * header.Scale(0)
        Dim innerPoints = SdoTools.CreateCirclePoints(centerPoint, innerRadius, _page.Root.CircleDivMinCount, _page.Root.CircleDivMaxLineLength)

        outerRadius = solidData.Y3 * header.Scale(0)
        outerPoints(0) = SdoTools.CreateCirclePoints(centerPoint, outerRadius, _page.Root.CircleDivMinCount, _page.Root.CircleDivMaxLineLength)

        ' 円を追加
        Return _shapes.AddRegion(innerPoints, outerPoints, outerPoints.Length, layerObj.Key)
    End Function

    ' ベタデータを楕円に変換し楕円を追加
    Protected Function AddEllipseSolidData(header As DirectJWWConstants.DirectJWWHeader, solidData As DirectJWWConstants.SolidData, layerObj As SdoLayer) As SdoShape
        ' Both ellipses are created axis-aligned from GetEllipseInf boxes in a scratch collection.
        ' They are then rotated about the shared centre, and their computed outline points are
        ' passed to AddRegion.
        Dim centerX As Double = solidData.StartX * header.Scale(0)
        Dim centerY As Double = solidData.StartY * header.Scale(0)
        Dim centerPoint As New SdoPoint(centerX, centerY)

        Dim left As Double
        Dim top As Double
        Dim right As Double
        Dim bottom As Double

        Dim circleData As DirectJWWConstants.CircleArcData = ConvertSolidDataToCircleArcData(solidData)
        Dim ellipseRect() As Point = New Point(1) {}
        Dim innerShape As SdoShape
        Dim outerShape As SdoShape
        Dim work As New SdoShapes(Nothing)

        ' GetEllipseInf rounds to whole units. With centre 10.4 and radius 3, for example, the box
        ' runs from 7 to 13.
        ellipseRect = GetEllipseInf(header, circleData)

        left = ellipseRect(0).X
        top = ellipseRect(0).Y
        right = ellipseRect(1).X
        bottom = ellipseRect(1).Y
        innerShape = work.AddEllipse(left, top, right, bottom, layerObj.Key)

        ' Only the radius changes for the outer ellipse, so the two ellipses share their centre
        ' and ratio.
        circleData.Hankei = solidData.Y3
        ellipseRect = GetEllipseInf(header, circleData)

        left = ellipseRect(0).X
        top = ellipseRect(0).Y
        right = ellipseRect(1).X
        bottom = ellipseRect(1).Y
        outerShape = work.AddEllipse(left, top, right, bottom, layerObj.Key)

        ' X2 is the tilt in radians, while shape angles here are in degrees, hence the conversion.
        innerShape.Angle = SdoMath.Degrees(solidData.X2)
        outerShape.Angle = SdoMath.Degrees(solidData.X2)

        ' Pinning each ellipse at the file centre before Refresh makes the rotation turn it about
        ' that point.
        innerShape.Pin = centerPoint

        innerShape.PinType = SdoShapePinTypes.CenterMiddle
        outerShape.Pin = centerPoint
        outerShape.PinType = SdoShapePinTypes.CenterMiddle

        innerShape.Refresh()
        outerShape.Refresh()

        Dim innerPoints As SdoPoints = New SdoPoints
        Dim outerPoints(0) As SdoPoints

        ' WorkDatas is read after Refresh, so the imported points already include the rotation.
        innerPoints.Import(innerShape.WorkDatas)
        outerPoints(0) = New SdoPoints
        outerPoints(0).Import(outerShape.WorkDatas)

        ' 楕円を追加
        Return _shapes.AddRegion(innerPoints, outerPoints, outerPoints.Length, layerObj.Key)
    End Function

    ' ベタデータを線データに変換し多角形を追加
    Protected Function AddOtherSolidData(header As DirectJWWConstants.DirectJWWHeader, solidData As DirectJWWConstants.SolidData, layerObj As SdoLayer) As SdoShape
        ' Turns the list from GetSolidPoints into a closed polygon. Styles below 101 give four
        ' corners, and style 101 gives a traced ellipse outline. Any other style that reaches here
        ' yields a single default point.
        Dim solidPoint() As SdoPoint
        Dim retShape As SdoShape
        Dim work As New SdoShapes(Nothing)
        Dim workShape As SdoShape = work.AddPolyline(layerObj.Key)

        Dim drawPoint() As DirectJWWConstants.JWWPoint = GetSolidPoints(header, solidData)
        Dim i As Integer
        Dim j As Integer

        ' The array gets one entry per point, copying each JWWPoint into an SdoPoint.
        ReDim solidPoint(drawPoint.Length - 1)

        For i = 0 To drawPoint.Length - 1
            solidPoint(i).X = drawPoint(i).X
            solidPoint(i).Y = drawPoint(i).Y
        Next

        ' ベタデータを線データに変換して多角形を作成
        For j = 0 To solidPoint.Length - 1
            workShape.Vertexes.Add(solidPoint(j).X, solidPoint(j).Y)
        Next

        ' Closed joins the last vertex back to the first, so a four-corner fill needs no repeated
        ' point.
        workShape.Closed = True
        workShape.Refresh()

        retShape = _shapes.AddPolyline(layerObj.Key)
        retShape.Import(workShape, False)

        ' ベタを追加
        Return retShape
    End Function

    ' ベタデータを楕円・円弧データに変換
    Protected Function ConvertSolidDataToCircleArcData(ByRef solidData As DirectJWWConstants.SolidData) As DirectJWWConstants.CircleArcData
        ' Maps fill fields to arc fields: StartX and StartY are the centre, EndX the radius, EndY
        ' the ratio, X2 the tilt, Y2 the start angle and X3 the sweep. ModifySolid uses the same
        ' mapping in both directions.
        Dim circleArcData As New DirectJWWConstants.CircleArcData
        ' 円弧データに変換
        circleArcData.GroupNo = solidData.GroupNo
        circleArcData.PenStyle = solidData.PenStyle
        circleArcData.PenColor = solidData.PenColor
        circleArcData.PenWidth = solidData.PenWidth
        circleArcData.Layer = solidData.Layer
        circleArcData.GLayer = solidData.GLayer
        circleArcData.Flg = solidData.Flg
        circleArcData.StartX = solidData.StartX
        circleArcData.StartY = solidData.StartY
        circleArcData.Hankei = solidData.EndX
        circleArcData.KaishiKaku = solidData.Y2
        circleArcData.EnkoKaku = solidData.X3
        circleArcData.KatamukiKaku = solidData.X2
        circleArcData.Henpeiritsu = solidData.EndY
        ' A Y3 of exactly 100 marks a full circle. Any other value leaves ZenEnFlg at its default.
        If solidData.Y3 = 100.0 Then
            circleArcData.ZenEnFlg = 1
        End If

        Return circleArcData
    End Function

    ' ベタデータから JWWPointの配列を取得
    Protected Function GetSolidPoints(header As DirectJWWConstants.DirectJWWHeader, solidData As DirectJWWConstants.SolidData) As DirectJWWConstants.JWWPoint()

        ' Starts as a one-element array, so styles above 101 return a single default point.
        Dim solidPoint() As DirectJWWConstants.JWWPoint = New DirectJWWConstants.JWWPoint(0) {}
        Dim circleArcData As DirectJWWConstants.CircleArcData
        Dim drawPoint() As SdoPoint

        If solidData.PenStyle < 101 Then
            ' 通常のベタデータの場合

            ' JWWPoint配列初期化
            ReDim solidPoint(3)

            ' For styles below 101, the four corners are StartX/StartY, EndX/EndY, X2/Y2 and
            ' X3/Y3, each multiplied by Scale(0).
            solidPoint(0).X = solidData.StartX * header.Scale(0)
            solidPoint(0).Y = solidData.StartY * header.Scale(0)
            solidPoint(1).X = solidData.EndX * header.Scale(0)
            solidPoint(1).Y = solidData.EndY * header.Scale(0)
            solidPoint(2).X = solidData.X2 * header.Scale(0)
            solidPoint(2).Y = solidData.Y2 * header.Scale(0)
            solidPoint(3).X = solidData.X3 * header.Scale(0)
            solidPoint(3).Y = solidData.Y3 * header.Scale(0)
        ElseIf solidData.PenStyle = 101 Then
            ' 楕円・弧の場合

            circleArcData = ConvertSolidDataToCircleArcData(solidData)
            ' SdoPointの配列で受け取る
            drawPoint = GetEllipsePoints(header, circleArcData)

            ' JWWPointの配列に変換
            ReDim solidPoint(drawPoint.Length - 1)
            ' Copies the traced ellipse points one by one into the JWWPoint array.
            For i = 0 To drawPoint.Length - 1
                solidPoint(i).X = drawPoint(i).X
                solidPoint(i).Y = drawPoint(i).Y
            Next

            ' For style 101, Y3 decides what closes the outline. A value of 0 adds the centre,
            ' giving a sector. Values 5 and 100 add nothing. A value of -1 adds the point where
            ' the tangents at both ends meet. Any other value also adds nothing.
            Dim solidVal = solidData.Y3
            If solidVal = 0.0 Then
                ' 楕円
                ReDim Preserve solidPoint(UBound(solidPoint) + 1)
                ' Appending the scaled centre after the arc turns the closed polygon into a pie
                ' slice.
                solidPoint(UBound(solidPoint)).X = solidData.StartX * header.Scale(0)
                solidPoint(UBound(solidPoint)).Y = solidData.StartY * header.Scale(0)
            ElseIf solidVal <> 5.0 Then
                If solidVal = 100.0 Then
                    ' 始点・終点が一致した全円
                ElseIf solidVal = -1.0 Then
                    ' j is the index of the last arc point.
                    Dim j As Integer = UBound(solidPoint)
                    ' Each end's direction from the centre, with the tilt removed, is mapped onto
                    ' the unit circle by scaling y by 1 / ratio. A quarter turn then gives the
                    ' tangent direction there. Mapping back by the ratio and restoring the tilt
                    ' gives the ellipse's tangent direction at that end.
                    Dim baseAngleStart = GetAngle(circleArcData.StartX * header.Scale(0), circleArcData.StartY * header.Scale(0), solidPoint(0).X, solidPoint(0).Y) - circleArcData.KatamukiKaku
                    Dim baseAngleEnd = GetAngle(circleArcData.StartX * header.Scale(0), circleArcData.StartY * header.Scale(0), solidPoint(j).X, solidPoint(j).Y) - circleArcData.KatamukiKaku

                    baseAngleStart = ChangeAngle(baseAngleStart, 1.0, 1 / circleArcData.Henpeiritsu) + System.Math.PI / 2.0
                    baseAngleEnd = ChangeAngle(baseAngleEnd, 1.0, 1 / circleArcData.Henpeiritsu) + System.Math.PI / 2.0

                    baseAngleStart = ChangeAngle(baseAngleStart, 1.0, circleArcData.Henpeiritsu) + circleArcData.KatamukiKaku
                    baseAngleEnd = ChangeAngle(baseAngleEnd, 1.0, circleArcData.Henpeiritsu) + circleArcData.KatamukiKaku

                    ' 配列拡張
                    ReDim Preserve solidPoint(j + 1)
                    ' Intersects the tangent lines through the first and last arc points. When
                    ' they are parallel, as at the ends of a half ellipse, GetCrossPoint sets
                    ' Infomation to 0 and computes no coordinates.
                    solidPoint(UBound(solidPoint)) = GetCrossPoint(solidPoint(0).X, solidPoint(0).Y, solidPoint(0).X + System.Math.Cos(baseAngleStart), solidPoint(0).Y + System.Math.Sin(baseAngleStart), solidPoint(j).X, solidPoint(j).Y, solidPoint(j).X + System.Math.Cos(baseAngleEnd), solidPoint(j).Y + System.Math.Sin(baseAngleEnd))

                End If
            End If
        Else
            ' 上記以外のケースでは戻り用配列となる
        End If

        Return solidPoint
    End Function

    ' オブジェクト読込（画像）
    Protected Sub LoadObjectBmpData(directJWW As DirectJWWStream, header As DirectJWWConstants.DirectJWWHeader, textData As DirectJWWConstants.TextData)
        Dim layerObj As SdoLayer
        Dim fileName As String
        Dim sizeY As Double
        Dim width As Double
        Dim bmp As Image

        Dim shapeObj As SdoShape
        ' Only texts starting with "^@BM" are images. All other texts return here and are loaded
        ' by LoadObjectTextData instead.
        If textData.Text.Length < 4 OrElse textData.Text.Substring(0, 4) <> "^@BM" Then
            Exit Sub
        End If
        layerObj = GetLayerObject(directJWW, textData.GLayer, textData.Layer)

        ' The image is placed at the text start point multiplied by Scale(0).
        Dim point As New SdoPoint(textData.StartX * header.Scale(0), textData.StartY * header.Scale(0))
        Dim text As String = textData.Text
        ' The file name is the text after the four-character prefix, minus its last character. It
        ' is cut at the first comma when that comma is past position 0.
        fileName = text.Substring(4, text.Length - 5)
        If fileName.IndexOf(",") > 0 Then
            fileName = fileName.Substring(0, fileName.IndexOf(","))
        End If

        ' The width is read from just after the first comma found from index 2 up to the last
        ' comma, and the height from after the last comma. Both are multiplied by Scale(0). Text
        ' with no comma gives an empty substring, and CDbl throws on it.
        width = CDbl(text.Substring(text.IndexOf(",", 2) + 1, text.LastIndexOf(",") - text.IndexOf(",", 2))) * header.Scale(0)
        sizeY = CDbl(text.Substring(text.LastIndexOf(",") + 1)) * header.Scale(0)

        Dim size As New SdoSize(width, sizeY)

        bmp = Nothing
        ' When the name is empty or no such file exists, a 16 by 16 black bitmap is used, so the
        ' image shape is still created at the given size.
        If fileName <> "" AndAlso System.IO.File.Exists(fileName) Then
            bmp = New Bitmap(fileName)
        Else
            bmp = New Bitmap(16, 16)
            Dim g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.Black)
            g.Dispose()
        End If

        ' 画像を追加
        shapeObj = _shapes.AddImage(point, size, bmp, layerObj.Key)
        shapeObj.Refresh()

        _loadJWWDataRangeRect.AddMaxMin(shapeObj.RectRegion)
    End Sub

    ' オブジェクト読込（線分）
    Protected Sub LoadObjectLineData(directJWW As DirectJWWStream, header As DirectJWWConstants.DirectJWWHeader, lineData As DirectJWWConstants.LineData)
        ' Coordinates are file values multiplied by Scale(0). Colour and width both come from the
        ' pen table entry at PenColor, while the dash style comes from PenStyle.
        Dim layerObj As SdoLayer = GetLayerObject(directJWW, lineData.GLayer, lineData.Layer)
        Dim shapeObj As SdoShape
        Dim x1 = lineData.StartX * header.Scale(0)
        Dim y1 = lineData.StartY * header.Scale(0)
        Dim x2 = lineData.EndX * header.Scale(0)
        Dim y2 = lineData.EndY * header.Scale(0)

        shapeObj = _shapes.AddLine(x1, y1, x2, y2, layerObj.Key)

        shapeObj.LineColor = _drawingObject.PenStyle(lineData.PenColor).Color
        shapeObj.LineStyle = GetDrawStyle(lineData.PenStyle)
        ' GetLineWidth converts the table width from the pen entry chosen by PenColor.
        shapeObj.LineWidth = CSng(GetLineWidth(lineData.PenColor))
        shapeObj.Refresh()

        _loadJWWDataRangeRect.AddMaxMin(shapeObj.RectRegion)
    End Sub

    ' オブジェクト読込（円弧）
    Protected Sub LoadObjectCircleArcData(directJWW As DirectJWWStream, header As DirectJWWConstants.DirectJWWHeader, circleArcData As DirectJWWConstants.CircleArcData)
        Dim layerObj As SdoLayer = GetLayerObject(directJWW, circleArcData.GLayer, circleArcData.Layer)
        Dim shapeObj As SdoShape = Nothing
        Dim drawPoint() As SdoPoint

        ' Only a ratio of exactly 1 with a sweep above 0.1 radians becomes a true arc. Flattened
        ' arcs and very small sweeps are traced as polylines instead.
        If circleArcData.Henpeiritsu = 1.0 AndAlso System.Math.Abs(circleArcData.EnkoKaku) > 0.1 Then
            ' 通常の円弧の場合

            Dim centerX = circleArcData.StartX * header.Scale(0)
            Dim centerY = circleArcData.StartY * header.Scale(0)
            Dim radius = circleArcData.Hankei * header.Scale(0)
            Dim angleStart As Double = 0.0
            Dim angleEnd As Double = 0.0
            ' 開始点、終点を計算
            If circleArcData.EnkoKaku < 0.0 Then
                angleStart = circleArcData.KaishiKaku + circleArcData.KatamukiKaku + circleArcData.EnkoKaku
                angleEnd = circleArcData.KaishiKaku + circleArcData.KatamukiKaku
            Else
                angleStart = circleArcData.KaishiKaku + circleArcData.KatamukiKaku
                angleEnd = circleArcData.KaishiKaku + circleArcData.KatamukiKaku + circleArcData.EnkoKaku
            End If
            ' The end points come from rotating the point one radius to the right of the centre,
            ' so both lie on the circle.
            Dim startPoint = SdoTools.GetRotationPoint(New SdoPoint(centerX + radius, centerY), New SdoPoint(centerX, centerY), angleStart)
            Dim endPoint = SdoTools.GetRotationPoint(New SdoPoint(centerX + radius, centerY), New SdoPoint(centerX, centerY), angleEnd)
            ' 円弧を追加
            shapeObj = _shapes.AddArc(centerX, centerY, startPoint.X, startPoint.Y, endPoint.X, endPoint.Y, radius, layerObj.Key)

        Else
            ' 楕円弧の場合

            shapeObj = _shapes.AddPolyline(layerObj.Key)
            ' In the polyline branch, the pin type is set before the traced points are added and
            ' Angle is assigned.
            shapeObj.PinType = SdoShapePinTypes.CenterMiddle
            drawPoint = GetEllipsePoints(header, circleArcData)
            For i = 0 To drawPoint.Length - 1
                shapeObj.Vertexes.Add(drawPoint(i).X, drawPoint(i).Y)
            Next

            shapeObj.Angle = circleArcData.KatamukiKaku
        End If
        ' Both branches share these style settings, which are applied before the single Refresh.
        shapeObj.LineColor = _drawingObject.PenStyle(circleArcData.PenColor).Color
        shapeObj.LineStyle = GetDrawStyle(circleArcData.PenStyle)
        shapeObj.LineWidth = CSng(GetLineWidth(circleArcData.PenColor))
        ' Shape座標・データを更新
        shapeObj.Refresh()

        _loadJWWDataRangeRect.AddMaxMin(shapeObj.RectRegion)
    End Sub

    ' オブジェクト読込（円）
    Protected Sub LoadObjectCircleData(directJWW As DirectJWWStream, header As DirectJWWConstants.DirectJWWHeader, circleData As DirectJWWConstants.CircleArcData)
        ' Called for arc records whose ZenEnFlg is 1. A ratio of exactly 1 with |EnkoKaku| above
        ' 0.1 gives a circle. Anything else gives an ellipse built from its GetEllipseInf box and
        ' rotated by the tilt about its centre.
        Dim layerObj As SdoLayer = GetLayerObject(directJWW, circleData.GLayer, circleData.Layer)

        Dim left As Double = 0.0
        Dim top As Double = 0.0
        Dim right As Double
        Dim bottom As Double
        Dim ellipseRect() As Point = New Point(1) {}

        Dim shapeObj As SdoShape = Nothing

        If circleData.Henpeiritsu = 1.0 AndAlso System.Math.Abs(circleData.EnkoKaku) > 0.1 Then
            ' 通常の円の場合

            Dim curX = circleData.StartX * header.Scale(0)
            Dim curY = circleData.StartY * header.Scale(0)
            Dim curRadius = circleData.Hankei * header.Scale(0)

            ' 円を追加
            shapeObj = _shapes.AddCircle(curX, curY, curRadius, layerObj.Key)
        Else
            ' 楕円の場合

            ' 楕円を追加
            ellipseRect = GetEllipseInf(header, circleData)

            left = ellipseRect(0).X
            top = ellipseRect(0).Y
            right = ellipseRect(1).X
            bottom = ellipseRect(1).Y
            shapeObj = _shapes.AddEllipse(left, top, right, bottom, layerObj.Key)
            ' Setting the pin at the centre before Angle makes the tilt rotate the ellipse about
            ' its own centre. The tilt is stored in radians and converted to degrees here.
            shapeObj.Pin = New SdoPoint(circleData.StartX * header.Scale(0), circleData.StartY * header.Scale(0))
            shapeObj.PinType = SdoShapePinTypes.CenterMiddle
            shapeObj.Angle = SdoMath.Degrees(circleData.KatamukiKaku)
        End If
        ' オブジェクトの各種プロパティを設定
        shapeObj.LineColor = _drawingObject.PenStyle(circleData.PenColor).Color
        shapeObj.LineStyle = GetDrawStyle(circleData.PenStyle)
        shapeObj.LineWidth = CSng(GetLineWidth(circleData.PenColor))
        ' Shape座標・データを更新
        shapeObj.Refresh()

        _loadJWWDataRangeRect.AddMaxMin(shapeObj.RectRegion)
    End Sub

    ' オブジェクト読込（点）
    Protected Sub LoadObjectPointData(directJWW As DirectJWWStream, header As DirectJWWConstants.DirectJWWHeader, pointData As DirectJWWConstants.PointData)
        ' A point record becomes a single point shape at its scaled position. Colour and width
        ' come from the pen entry at PenColor, and the dash style from PenStyle.
        Dim layerObj As SdoLayer = GetLayerObject(directJWW, pointData.GLayer, pointData.Layer)

        Dim shapeObj As SdoShape = _shapes.AddPoint(pointData.StartX * header.Scale(0), pointData.StartY * header.Scale(0), layerObj.Key)
        ' オブジェクトの各種プロパティを設定
        shapeObj.LineColor = _drawingObject.PenStyle(pointData.PenColor).Color
        shapeObj.LineStyle = GetDrawStyle(pointData.PenStyle)
        shapeObj.LineWidth = CSng(GetLineWidth(pointData.PenColor))
        ' Shape座標・データを更新
        shapeObj.Refresh()

        _loadJWWDataRangeRect.AddMaxMin(shapeObj.RectRegion)
    End Sub

    ' オブジェクト読込（文字）
    Protected Sub LoadObjectTextData(directJWW As DirectJWWStream, header As DirectJWWConstants.DirectJWWHeader, textData As DirectJWWConstants.TextData)
        Dim textValue As String

        ' Image texts are skipped here because LoadObjectBmpData already created them before the
        ' draw-order pass.
        If textData.Text.Length > 3 AndAlso textData.Text.Substring(0, 4) = "^@BM" Then
            ' BMP図形の場合、文字ではなく図形で表現
            Exit Sub
        End If

        Dim sizeY As Double
        Dim sinKatamukiKaku As Double
        Dim cosKatamukiKaku As Double
        Dim layerObj As SdoLayer = GetLayerObject(directJWW, textData.GLayer, textData.Layer)
        Dim iniTextAlign As SdoShapePinTypes
        Dim shapeObj As SdoShape

        ' Kakudo is the text angle in degrees, converted to radians before taking sine and cosine.
        sinKatamukiKaku = Math.Sin(SdoMath.Radians(textData.Kakudo))
        cosKatamukiKaku = Math.Cos(SdoMath.Radians(textData.Kakudo))

        ' Moves the anchor up from the baseline start by the text height, along the text's own up
        ' direction, to match the LeftTop pin set below. At 0 degrees with height 3, (x, y)
        ' becomes (x, y + 3). At 90 degrees it becomes (x - 3, y).
        Dim startX = (textData.StartX - textData.SizeY * sinKatamukiKaku) * header.Scale(0)
        Dim startY = (textData.StartY + textData.SizeY * cosKatamukiKaku) * header.Scale(0)

        shapeObj = _shapes.AddText(startX, startY, textData.Text, layerObj.Key)
        Dim textshapeObj As SdoTextShape = shapeObj

        ' SetTextStyle sets bold and italic from MojiShu before the text content is replaced.
        textshapeObj = SetTextStyle(textData, textshapeObj)

        ' JWW制御文字を削除し、オブジェクトとして設定
        textValue = RemoveControlCharacter(textData)

        ' The shape is created with the raw text and then given the text with its caret codes
        ' removed.
        textshapeObj.Text = textValue

        ' Text shapes get no outline colour. The pen colour goes to TextColor instead.
        shapeObj.LineColor = Color.Empty
        textshapeObj.TextColor = _drawingObject.PenStyle(textData.PenColor).Color
        shapeObj.LineStyle = GetDrawStyle(textData.PenStyle)
        shapeObj.LineWidth = CSng(GetLineWidth(textData.PenColor))
        ' 文字高さ設定
        sizeY = textData.SizeY * header.Scale(0)
        textshapeObj.TextFontHeight = sizeY

        ' Flag bit 32 marks vertical text, which is turned a further 90 degrees.
        textshapeObj.TextOrientation = If((textData.Flg And 32) = 32, SdoTextOrientationTypes.Vertical, SdoTextOrientationTypes.Horizontal)
        If textshapeObj.TextOrientation = SdoTextOrientationTypes.Horizontal Then
            shapeObj.Angle = textData.Kakudo
        Else
            shapeObj.Angle = textData.Kakudo + 90.0
        End If

        ' The pin is set to LeftTop before Refresh, so the adjusted start point becomes the
        ' top-left corner. SetPinAndPinType then switches to the alignment chosen below.
        textshapeObj.PinType = SdoShapePinTypes.LeftTop
        shapeObj.Refresh()

        ' PenStyle 1 to 9 selects one of nine anchors, bottom row first and left to right. Style 1
        ' and any value outside 2 to 9 give LeftBottom.
        iniTextAlign = SdoShapePinTypes.LeftBottom
        Select Case textData.PenStyle
            Case 2
                iniTextAlign = SdoShapePinTypes.CenterBottom
            Case 3
                iniTextAlign = SdoShapePinTypes.RightBottom
            Case 4
                iniTextAlign = SdoShapePinTypes.LeftMiddle
            Case 5
                iniTextAlign = SdoShapePinTypes.CenterMiddle
            Case 6
                iniTextAlign = SdoShapePinTypes.RightMiddle
            Case 7
                iniTextAlign = SdoShapePinTypes.LeftTop
            Case 8
                iniTextAlign = SdoShapePinTypes.CenterTop
            Case 9
                iniTextAlign = SdoShapePinTypes.RightTop
            Case Else
        End Select

        textshapeObj.SetPinAndPinType(iniTextAlign)

        _loadJWWDataRangeRect.AddMaxMin(shapeObj.RectRegion)
    End Sub

    ' オブジェクト読込（ブロック）
    Protected Sub LoadObjectBlockData(directJWW As DirectJWWStream, header As DirectJWWConstants.DirectJWWHeader, blockData As DirectJWWConstants.BlockData, startIndex As Integer)
        ' A block is loaded by expanding it into a plain data set with all of its transforms
        ' already applied. Each draw-order entry of that set then goes through LoadObject, like a
        ' top-level item.
        Dim mblData As DirectJWWConstants.DataSet = ExpandBlockDataToDataSet(directJWW.Items, blockData)
        Dim i As Integer

        For i = 1 To mblData.DrawOrderCount
            LoadObject(directJWW, header, mblData, i)
        Next
    End Sub

    ' レイヤーオブジェクト取得
    Protected Function GetLayerObject(directJWW As DirectJWWStream, gLayer As Short, layer As Short) As SdoLayer
        ' The key writes both numbers in hexadecimal between underscores. When the key is new, the
        ' page layer is named with the key followed by the header's layer name, and the load's
        ' file title becomes its group name.
        Dim key As String = "_" + gLayer.ToString("X") + "_" + layer.ToString("X") + "_"

        Dim layerObj As SdoLayer = Nothing

        ' 既に作成済みか辞書に存在するかを確認
        If _jwwLayers.ContainsKey(key) Then
            ' 存在する場合は辞書より取得
            layerObj = _jwwLayers.Item(key)
        Else
            ' レイヤー名としてグループ名を含める
            layerObj = _layers.Add(key & directJWW.Items.Header.StrLayName(gLayer, layer))
            ' グループコードを作成
            layerObj.GroupName = directJWW.LoadFileTitle

            ' 表示ステータスに反映するかを確認
            layerObj.Visible = CBool(directJWW.Items.Header.Glay(gLayer)) AndAlso CBool(directJWW.Items.Header.Lay(gLayer, layer))
            ' A layer is visible only when both the group-layer flag and the layer flag in the
            ' header are non-zero. Every created layer is enabled and marked background, which the
            ' final pass in Load relies on when it offsets shapes.
            layerObj.Enabled = True
            layerObj.Background = True

            ' 辞書に追加
            _jwwLayers.Add(key, layerObj)

        End If

        ' レイヤーオブジェクトを戻り値として返す
        Return layerObj
    End Function

    ''' <summary>
    ''' Copies the pairs into a new list and sorts that list with sortLayers. The dictionary itself
    ''' is left unchanged.
    ''' </summary>
    Protected Function sortByValue(layers As Dictionary(Of String, SdoLayer)) As List(Of KeyValuePair(Of String, SdoLayer))

        Dim l = New List(Of KeyValuePair(Of String, SdoLayer))(layers)

        l.Sort(AddressOf sortLayers)

        Return l
    End Function

    ''' <summary>
    ''' Orders layers by their Text using String.CompareTo, which compares culture-sensitively.
    ''' </summary>
    Protected Function sortLayers(kvp1 As KeyValuePair(Of String, SdoLayer), kvp2 As KeyValuePair(Of String, SdoLayer)) As Integer

        Return kvp1.Value.Text.CompareTo(kvp2.Value.Text)

    End Function

    ' JWW描画スタイルからPen描画スタイルに変換
    Protected Function GetDrawStyle(drawStyle As Byte) As System.Drawing.Drawing2D.DashStyle
        ' Maps file line types to GDI+ dash styles. Type 1 is solid, 2 and 9 dotted, 3 and 4
        ' dashed, 5 and 6 dash-dot, and 7 and 8 dash-dot-dot. Type 0 and any value above 9 fall
        ' back to solid.
        Dim dashStyle As System.Drawing.Drawing2D.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid

        Select Case drawStyle
            Case 1
                dashStyle = System.Drawing.Drawing2D.DashStyle.Solid
            Case 2
                dashStyle = System.Drawing.Drawing2D.DashStyle.Dot
            Case 3
                dashStyle = System.Drawing.Drawing2D.DashStyle.Dash
            Case 4
                dashStyle = System.Drawing.Drawing2D.DashStyle.Dash
            Case 5
                dashStyle = System.Drawing.Drawing2D.DashStyle.DashDot
            Case 6
                dashStyle = System.Drawing.Drawing2D.DashStyle.DashDot
            Case 7
                dashStyle = System.Drawing.Drawing2D.DashStyle.DashDotDot
            Case 8
                dashStyle = System.Drawing.Drawing2D.DashStyle.DashDotDot
            Case 9
                dashStyle = System.Drawing.Drawing2D.DashStyle.Dot
            Case Else
                ' 上記以外は実線に設定
                dashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        End Select

        Return dashStyle
    End Function

    ' ペンの太さから線幅を取得
    Protected Function GetLineWidth(penColor As Short) As Double
        ' The pen table width is multiplied by DrawScaleX, which Initialize sets to 1, and divided
        ' by 25.4. A screen pen stored with width 25 gives about 0.984.
        Return _drawingObject.PenStyle(penColor).Width * _drawingObject.DrawScaleX / 25.4
    End Function

    ' 文字幅変換
    Protected Function CheckCharacterWidth(character As String) As Boolean
        ' A character counts as full width when Shift_JIS encodes it in two bytes. ASCII letters
        ' take one byte and return False. GetTextLength uses this to decide between a full and a
        ' half character cell.
        Dim jwwEncoding = Encoding.GetEncoding("Shift_JIS")
        Dim byteLen As Integer = jwwEncoding.GetByteCount(character)

        If byteLen = 2 Then
            Return True
        End If

        Return False
    End Function

    ' 角度の変換
    Protected Function ChangeAngle(ByRef angle As Double, ByRef scaleX As Double, ByRef scaleY As Double) As Double
        ' Returns the direction of the unit vector at the given angle after scaling its x and y.
        ' For π/4 with scaleY 0.5, the vector (0.707, 0.354) gives atan(0.5) = 0.464. This moves
        ' angles between an ellipse and its unit circle.
        Return GetAngle(0.0, 0.0, Math.Cos(angle) * scaleX, Math.Sin(angle) * scaleY)
    End Function

    ' 2点間の角度を座標の正方向を0として時計回りに算出
    Protected Function GetAngle(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Double
        ' Gives the same result as Atan2(deltaY, deltaX), shifted into the range 0 to 2π and
        ' counted from +x toward +y. (1, 1) gives π/4, (-1, -1) gives 5π/4 and (0, -1) gives 3π/2.
        ' Returns -1 when the two points coincide.
        Dim deltaX As Double
        Dim deltaY As Double
        Dim retValue As Double = -1.0

        deltaX = x2 - x1
        deltaY = y2 - y1

        If deltaX <> 0.0 OrElse deltaY <> 0.0 Then
            Select Case deltaY
                Case Is >= 0.0
                    Select Case deltaX
                        Case Is > 0.0
                            retValue = Math.Atan(deltaY / deltaX)
                        Case Is < 0.0
                            retValue = Math.Atan(deltaY / deltaX) + Math.PI
                        Case Else
                            retValue = Math.PI / 2.0
                    End Select
                Case Else
                    Select Case deltaX
                        Case Is > 0.0
                            retValue = Math.Atan(deltaY / deltaX) + 2.0 * Math.PI
                        Case Is < 0.0
                            retValue = Math.Atan(deltaY / deltaX) + Math.PI
                        Case Else
                            retValue = 3.0 * Math.PI / 2.0
                    End Select
            End Select
        End If

        Return retValue
    End Function

    ' 楕円の外接矩形（回転前）。(0) が左上、(1) が右下
    Protected Function GetEllipseInf(header As DirectJWWConstants.DirectJWWHeader, circleData As DirectJWWConstants.CircleArcData) As Point()
        ' The box corners are rounded to integers by CInt. Element (0) has the smaller x and the
        ' larger y. With centre (10, 20), radius 4 and ratio 0.5, the corners are (6, 22) and (14,
        ' 18).
        Dim centerX As Double = circleData.StartX * header.Scale(0)
        Dim centerY As Double = circleData.StartY * header.Scale(0)
        Dim radiusX As Double = Math.Abs(circleData.Hankei * header.Scale(0))
        Dim radiusY As Double = Math.Abs(radiusX * circleData.Henpeiritsu)
        Return New Point() {New Point(CInt(centerX - radiusX), CInt(centerY + radiusY)), _
                            New Point(CInt(centerX + radiusX), CInt(centerY - radiusY))}
    End Function

    ' 座標の変換
    Protected Function GetEllipsePoints(header As DirectJWWConstants.DirectJWWHeader, circleData As DirectJWWConstants.CircleArcData) As SdoPoint()
        ' Traces the ellipse from the start angle to the end angle in the ellipse's own parameter.
        ' Each point is scaled and tilted, and the points are returned in order.
        Dim startAngle = 0.0
        Dim endAngle = 2.0 * System.Math.PI

        ' A positive sweep starts at KaishiKaku. A zero or negative sweep ends there instead, so
        ' the range always runs upward.
        If circleData.EnkoKaku > 0.0 Then
            startAngle = circleData.KaishiKaku
            endAngle = startAngle + circleData.EnkoKaku
        Else
            endAngle = circleData.KaishiKaku
            startAngle = endAngle + circleData.EnkoKaku
        End If

        ' Int floors, so both angles move into the range 0 to 2π. For example, -1 becomes 5.283.
        startAngle -= Int(startAngle / (2.0 * System.Math.PI)) * 2.0 * System.Math.PI
        endAngle -= Int(endAngle / (2.0 * System.Math.PI)) * 2.0 * System.Math.PI

        ' When end is not after start, start steps back a full turn. This handles arcs that cross
        ' zero. It also turns a zero sweep or a full 2π sweep into a whole ellipse: start 0.5 with
        ' sweep 2π reduces to equal angles and becomes -5.783 to 0.5.
        If endAngle <= startAngle Then
            startAngle -= (2.0 * System.Math.PI)
        End If

        Dim drawPoint() As SdoPoint = {New SdoPoint}
        ' A ratio of 0 returns the single default point.
        If circleData.Henpeiritsu <> 0.0 Then
            Dim r As Double
            Dim p As Double
            Dim pointIndex As Integer

            Dim radius As Double
            Dim sinKatamukiKaku As Double = System.Math.Sin(circleData.KatamukiKaku)
            Dim cosKatamukiKaku As Double = System.Math.Cos(circleData.KatamukiKaku)
            Dim centerX As Double
            Dim centerY As Double
            Dim diffAngle As Double

            ' The step is a tenth of the ratio or its reciprocal, whichever is at most 1, so
            ' flatter ellipses get finer steps. A ratio of 0.5 or 2 gives 0.05 radians.
            diffAngle = circleData.Henpeiritsu
            If 1.0 < diffAngle Then
                diffAngle = 1.0 / diffAngle
            End If

            diffAngle /= 10.0
            r = startAngle
            pointIndex = 0

            ' The array is sized for the stepped points plus the clamped end point. A full turn at
            ' step 0.05 gives Int(6.283 / 0.05) + 1 = 126 as the upper bound, which is 127 slots.
            ReDim drawPoint(Int((endAngle - startAngle) / diffAngle) + 1)

            Do While True
                Dim rx As Double
                Dim ry As Double

                radius = circleData.Hankei * header.Scale(0)

                ' Each point starts on the untilted ellipse, with x radius Hankei and y radius
                ' Hankei times the ratio, both scaled.
                rx = radius * Math.Cos(r)
                ry = radius * circleData.Henpeiritsu * System.Math.Sin(r)

                centerX = circleData.StartX * header.Scale(0)
                centerY = circleData.StartY * header.Scale(0)

                ' 座標を変換
                drawPoint(pointIndex).X = rx * cosKatamukiKaku - ry * sinKatamukiKaku + centerX
                drawPoint(pointIndex).Y = rx * sinKatamukiKaku + ry * cosKatamukiKaku + centerY

                ' The last step is clamped to exactly endAngle, so the final point is the arc's
                ' end and this equality test stops the loop.
                If r = endAngle Then
                    Exit Do
                End If
                pointIndex += 1
                r = r + diffAngle
                If r > endAngle Then
                    r = endAngle
                End If

            Loop
        End If

        Return drawPoint
    End Function

    ' テキストオブジェクトを設定
    Protected Function SetTextStyle(textData As DirectJWWConstants.TextData, textshapeObj As SdoTextShape) As SdoTextShape
        ' MojiShu divided by 10000 and rounded by CInt gives the style: 1 is bold, 2 italic and 3
        ' both, while anything else is neither. For example, 20003 gives 2, which is italic.
        Dim jwwFontStyle As Integer

        With textshapeObj
            ' フォントスタイルを抽出
            jwwFontStyle = CInt(textData.MojiShu / 10000.0)

            ' 太字を設定
            If jwwFontStyle = 1 OrElse jwwFontStyle = 3 Then
                .TextFontBold = True
            Else
                .TextFontBold = False
            End If

            ' 斜体を設定
            If jwwFontStyle = 2 OrElse jwwFontStyle = 3 Then
                .TextFontItalic = True
            Else
                .TextFontItalic = False
            End If
        End With
        Return textshapeObj
    End Function

    ' JWW制御文字を削除する
    Protected Function RemoveControlCharacter(textData As DirectJWWConstants.TextData) As String
        ' Builds the result one character at a time. The loop index is passed ByRef, so
        ' CheckControlCharacter can push it past a code's extra characters and the For loop
        ' carries on after them.
        Dim ret As String = ""

        For i = 0 To textData.Text.Length - 1
            ret = ret + CheckControlCharacter(textData, i)
        Next

        Return ret
    End Function

    Protected Function CheckControlCharacter(textData As DirectJWWConstants.TextData, ByRef position As Integer) As String
        ' Returns the character at position, or an empty string when that character starts a
        ' recognised code. In that case position is moved forward so the caller's Next skips the
        ' code letter too. For "A^!B" the calls return "A", "" and "B", giving "AB".
        Dim delFlg As Boolean = False
        Dim valueFlag As Integer

        ' A caret that is the last character never starts a code and is kept.
        If textData.Text.Substring(position, 1) = "^" AndAlso position + 1 < textData.Text.Length Then
            ' 制御文字開始を検出
            If _controlCharacter OrElse textData.Text.Substring(position + 1, 1) = "^" Then
                Select Case textData.Text.Substring(position + 1, 1)
                    ' "^*" switches codes off, and both of its characters are removed.
                    Case "*"
                        _controlCharacter = False
                        delFlg = True
                    Case "^"
                        _controlCharacter = True
                        delFlg = True
                    Case "!"
                        delFlg = True
                    Case "/"
                        delFlg = True
                    Case "_"
                        delFlg = True
                    Case "-"
                        delFlg = True
                    Case "#"
                        delFlg = True
                    Case "%"
                        delFlg = True
                    Case "\"
                        delFlg = True
                    Case "&"
                        delFlg = True
                    Case "u"
                        delFlg = True
                    Case "d"
                        delFlg = True
                    Case "c"
                        delFlg = True
                    Case "o"
                        delFlg = True
                    Case "b"
                        delFlg = True
                    Case "B"
                        delFlg = True
                    Case "n"
                        delFlg = True
                    Case "w"
                        delFlg = True
                    ' "^$" followed by a digit from 1 to 9 removes three characters. The extra
                    ' step here skips the $, and the step below skips the digit. In "^$3A" only
                    ' "A" remains. Any other character after the $ leaves the caret in place.
                    Case "$"
                        valueFlag = CInt(Val(textData.Text.Substring(position + 2, 1)))
                        Select Case valueFlag
                            Case 1
                                delFlg = True
                            Case 2
                                delFlg = True
                            Case 3
                                delFlg = True
                            Case 4
                                delFlg = True
                            Case 5
                                delFlg = True
                            Case 6
                                delFlg = True
                            Case 7
                                delFlg = True
                            Case 8
                                delFlg = True
                            Case 9
                                delFlg = True
                            Case Else
                                delFlg = False
                        End Select
                        If delFlg Then
                            position += 1
                        End If
                    ' "^m" is removed only when it ends the text.
                    Case "m"
                        If textData.Text.Length = position + 2 Then
                            delFlg = True
                        End If
                End Select
            End If
        End If

        Dim strVal As String = ""
        If delFlg Then
            position += 1
        Else
            strVal = textData.Text.Substring(position, 1)
        End If

        Return strVal
    End Function

    '表示座標変換
    Protected Function MovePoint(x As Double, y As Double, originX As Double, originY As Double, Optional offsetX As Double = 0.0, Optional offsetY As Double = 0.0, Optional scaleX As Double = 1.0, Optional scaleY As Double = 1.0, Optional angle As Double = 0.0, Optional infomation As Short = 0) As DirectJWWConstants.JWWPoint
        ' Scales about the origin, rotates about it by angle in radians, then adds the offset
        ' multiplied by the scale. For (2, 0) with origin 0, scale 2, angle π/2 and offset (1, 0):
        ' (4, 0) rotates to (0, 4), and adding (2, 0) gives (2, 4). When angle is 0, the rotation
        ' branch is skipped.
        Dim wSin As Double
        Dim wCos As Double
        Dim relativeX As Double
        Dim relativeY As Double
        Dim point As New DirectJWWConstants.JWWPoint

        relativeX = (x - originX) * scaleX
        relativeY = (y - originY) * scaleY
        If angle = 0.0 Then
            point.X = relativeX + originX + offsetX * scaleX
            point.Y = relativeY + originY + offsetY * scaleY
        Else
            wCos = Math.Cos(angle)
            wSin = Math.Sin(angle)

            point.X = relativeX * wCos - relativeY * wSin + originX + offsetX * scaleX
            point.Y = relativeX * wSin + relativeY * wCos + originY + offsetY * scaleY
        End If

        point.Infomation = infomation

        Return point

    End Function

    '-----------------------------------------------------------------------------
    '   機能      :ブロックデータをデータセットへ展開
    '   返り値    :展開したデータセット
    '-----------------------------------------------------------------------------
    Protected Function ExpandBlockDataToDataSet(jwwDataFile As DirectJWWConstants.JwwDataFile, blockData As DirectJWWConstants.BlockData) As DirectJWWConstants.DataSet

        ' Expansion works in order. Nested blocks are expanded first and block records are
        ' dropped. The set is then scaled, moved to the block's layer unless PenStyle bit 64 is
        ' set, and finally rotated and moved to BaseX, BaseY.
        Dim retDataSet As New DirectJWWConstants.DataSet
        Dim workDataSet As DirectJWWConstants.DataSet
        Dim i As Integer
        ' The list number identifies the block's definition and is also the key for the recursion
        ' guard.
        Dim listNumber As Integer = CInt(blockData.DataListNumber)

        ' 展開中のブロックを再び参照する場合は展開できない
        If Not _expandingBlockLists.Add(listNumber) Then
            ' HashSet.Add returns False when this number is already being expanded higher up the
            ' call chain. A block that contains itself, directly or through other blocks,
            ' therefore raises InvalidDataException instead of recursing forever.
            Throw New InvalidDataException("ブロックデータが自身を参照しています。")
        End If

        Try
            ' ListIndex turns the definition number into a position in ListData, and that entry's
            ' DataSetList is copied so the transforms below work on the copy.
            retDataSet = DirectJWWConstants.CopyToDataSet(jwwDataFile.DrawData.ListData(jwwDataFile.DrawData.ListIndex(blockData.DataListNumber)).DataSetList)

            ' Each nested block is expanded with its own scale, rotation and base point. The outer
            ' transforms below then apply to the combined result. The For bound is evaluated once,
            ' before any combining.
            For i = 1 To UBound(retDataSet.BlockData)
                workDataSet = ExpandBlockDataToDataSet(jwwDataFile, retDataSet.BlockData(i))

                ' ブロック内のブロック以外の回転角を考慮しない場合
                If (retDataSet.BlockData(i).PenStyle And 64) <> 64 Then
                    ' レイヤー情報を変更
                    workDataSet = ChangeDataSetLayer(workDataSet, retDataSet.BlockData(i).GLayer, retDataSet.BlockData(i).Layer)
                End If

                ' データセット結合
                retDataSet = DirectJWWConstants.CombineDataSet(retDataSet, workDataSet)
            Next

            ' ブロックデータは除外
            retDataSet = DirectJWWConstants.ClearTypeData(retDataSet, 7)

            ' 拡大率
            retDataSet = ModifyDataSet(retDataSet, jwwDataFile, 0.0, 0.0, 0.0, 0.0, blockData.ScaleX, blockData.ScaleY)

            ' ブロック内のブロック以外の回転角を考慮しない場合
            If (blockData.PenStyle And 64) <> 64 Then
                ' レイヤー情報を変更
                retDataSet = ChangeDataSetLayer(retDataSet, blockData.GLayer, blockData.Layer)
            End If

            ' 回転・移動
            retDataSet = ModifyDataSet(retDataSet, jwwDataFile, 0.0, 0.0, blockData.BaseX, blockData.BaseY, 1.0, 1.0, blockData.Rotation)
        Finally
            ' Removing the number in Finally ensures a failed expansion does not leave it marked,
            ' so later uses of the same block elsewhere in the drawing still expand.
            _expandingBlockLists.Remove(listNumber)
        End Try

        Return retDataSet
    End Function

    Protected Function ChangeDataSetLayer(ByRef dataSet As DirectJWWConstants.DataSet, ByRef gLayer As Short, ByRef layer As Short) As DirectJWWConstants.DataSet

        ' Writes the given group layer and layer into every element of the six element arrays,
        ' from index 1. This is how an expanded block's contents land on the block's own layer.
        Dim retDataSet As DirectJWWConstants.DataSet = dataSet

        ' レイヤーを変更
        For i = 1 To UBound(dataSet.LineData)
            retDataSet.LineData(i).GLayer = gLayer
            retDataSet.LineData(i).Layer = layer
        Next

        For i = 1 To UBound(dataSet.CircleArcData)
            retDataSet.CircleArcData(i).GLayer = gLayer
            retDataSet.CircleArcData(i).Layer = layer
        Next

        For i = 1 To UBound(dataSet.PointData)
            retDataSet.PointData(i).GLayer = gLayer
            retDataSet.PointData(i).Layer = layer
        Next

        For i = 1 To UBound(dataSet.TextData)
            retDataSet.TextData(i).GLayer = gLayer
            retDataSet.TextData(i).Layer = layer
        Next

        For i = 1 To UBound(dataSet.SunpouData)
            retDataSet.SunpouData(i).GLayer = gLayer
            retDataSet.SunpouData(i).Layer = layer
        Next

        For i = 1 To UBound(dataSet.SolidData)
            retDataSet.SolidData(i).GLayer = gLayer
            retDataSet.SolidData(i).Layer = layer
        Next

        Return retDataSet
    End Function

    Protected Function ModifyDataSet(dataSet As DirectJWWConstants.DataSet, jwwDataFile As DirectJWWConstants.JwwDataFile, originX As Double, originY As Double, Optional offsetX As Double = 0.0, Optional offsetY As Double = 0.0, Optional scaleX As Double = 1.0, Optional scaleY As Double = 1.0, Optional angle As Double = 0.0) As DirectJWWConstants.DataSet

        ' Transforms a copy of the data set element by element with the MovePoint parameters. Each
        ' element is read from the incoming dataSet and written to the same index in the result.
        Dim retDataSet As DirectJWWConstants.DataSet = DirectJWWConstants.CopyToDataSet(dataSet)
        Dim workDataSet As DirectJWWConstants.DataSet
        Dim i As Integer

        ' ブロックデータを後方から移動
        For i = UBound(dataSet.BlockData) To 1 Step -1
            ' A block keeps its record, with its base, scale and rotation adjusted, when it is
            ' unrotated or when both scales are 1. Otherwise it is expanded into elements,
            ' combined and deleted. ClearTypeData afterwards drops any remaining block records
            ' from the result.
            If retDataSet.BlockData(i).Rotation = 0.0 OrElse (scaleX = 1.0 AndAlso scaleY = 1.0) Then
                ' ブロックデータ移動・フラグ変更
                retDataSet.BlockData(i) = ModifyBlock(retDataSet.BlockData(i), originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
            Else
                ' ブロックデータを要素へ展開し結合
                workDataSet = ExpandBlockDataToDataSet(jwwDataFile, retDataSet.BlockData(i))
                ' データセット結合
                retDataSet = DirectJWWConstants.CombineDataSet(retDataSet, workDataSet)
                ' ブロックデータを削除
                DirectJWWConstants.DeleteBlockData(retDataSet, i)
            End If
        Next

        ' ブロックデータを除外
        retDataSet = DirectJWWConstants.ClearTypeData(retDataSet, 7)

        ' 線分オブジェクトを移動
        For i = 1 To UBound(dataSet.LineData)
            ' Each line's end points are moved with the same origin, offset, scale and angle.
            retDataSet.LineData(i) = ModifyLine(dataSet.LineData(i), originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
        Next

        ' 円弧オブジェクトを移動
        For i = 1 To UBound(dataSet.CircleArcData)
            retDataSet.CircleArcData(i) = ModifyCircleArc(dataSet.CircleArcData(i), originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
        Next

        ' 点オブジェクトを移動
        For i = 1 To UBound(dataSet.PointData)
            retDataSet.PointData(i) = ModifyPoint(dataSet.PointData(i), originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
        Next

        ' 文字オブジェクトを移動
        For i = 1 To UBound(dataSet.TextData)
            retDataSet.TextData(i) = ModifyText(dataSet.TextData(i), originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
        Next

        ' SXF図面枠・器具姿図図形データを移動
        Dim changeValueFlag As Boolean
        For i = 1 To UBound(dataSet.SunpouData)
            changeValueFlag = False
            ' SxfMode 0 tells ModifySunpou to also recompute the dimension text from the moved
            ' line's length.
            If dataSet.SunpouData(i).SxfMode = 0 Then
                changeValueFlag = True
            End If
            retDataSet.SunpouData(i) = ModifySunpou(dataSet.SunpouData(i), jwwDataFile.Header, originX, originY, offsetX, offsetY, scaleX, scaleY, angle, changeValueFlag)
        Next

        ' ベタデータを移動
        For i = 1 To UBound(dataSet.SolidData)
            retDataSet.SolidData(i) = ModifySolid(dataSet.SolidData(i), originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
        Next

        Return retDataSet
    End Function

    Protected Function ModifyBlock(blockData As DirectJWWConstants.BlockData, originX As Double, originY As Double, Optional offsetX As Double = 0.0, Optional offsetY As Double = 0.0, Optional scaleX As Double = 1.0, Optional scaleY As Double = 1.0, Optional angle As Double = 0.0) As DirectJWWConstants.BlockData

        Dim retBlockData As DirectJWWConstants.BlockData = blockData

        ' The base point moves like any other point, so the block's insertion position follows the
        ' transform.
        Dim basePoint = MovePoint(blockData.BaseX, blockData.BaseY, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
        retBlockData.BaseX = basePoint.X
        retBlockData.BaseY = basePoint.Y

        ' The block's scales are multiplied by a mix of the outer scales weighted by the block's
        ' own rotation. With scaleX and scaleY both 1 and rotation 0, they stay as they are.
        retBlockData.ScaleX = retBlockData.ScaleX * (scaleX * Math.Cos(retBlockData.Rotation) + scaleY * Math.Sin(retBlockData.Rotation))
        retBlockData.ScaleY = retBlockData.ScaleY * (-scaleX * Math.Sin(retBlockData.Rotation) + scaleY * Math.Cos(retBlockData.Rotation))
        retBlockData.Rotation = retBlockData.Rotation + angle

        ' Fix truncates toward zero, so the rotation ends up strictly between -2π and 2π and keeps
        ' its sign. For example, 7 becomes 0.717 and -7 becomes -0.717.
        retBlockData.Rotation = retBlockData.Rotation - Fix(retBlockData.Rotation / (2.0 * Math.PI)) * (2.0 * Math.PI)

        Return retBlockData
    End Function

    Protected Function ModifyLine(lineData As DirectJWWConstants.LineData, originX As Double, originY As Double, Optional offsetX As Double = 0.0, Optional offsetY As Double = 0.0, Optional scaleX As Double = 1.0, Optional scaleY As Double = 1.0, Optional angle As Double = 0.0) As DirectJWWConstants.LineData

        ' Both end points pass through MovePoint with the same parameters, and the other fields
        ' are kept.
        Dim retLineData As DirectJWWConstants.LineData = lineData

        Dim tmpPoint = MovePoint(lineData.StartX, lineData.StartY, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
        retLineData.StartX = tmpPoint.X
        retLineData.StartY = tmpPoint.Y

        tmpPoint = MovePoint(lineData.EndX, lineData.EndY, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
        retLineData.EndX = tmpPoint.X
        retLineData.EndY = tmpPoint.Y

        Return retLineData
    End Function

    Protected Function ModifyCircleArc(circleArcData As DirectJWWConstants.CircleArcData, originX As Double, originY As Double, Optional offsetX As Double = 0.0, Optional offsetY As Double = 0.0, Optional scaleX As Double = 1.0, Optional scaleY As Double = 1.0, Optional angle As Double = 0.0) As DirectJWWConstants.CircleArcData

        ' Under non-uniform scaling an ellipse stays an ellipse, so the new tilt, ratio and radius
        ' are found from the quadratic form of the scaled ellipse rather than by moving points. A
        ' ratio of 0 returns the record unchanged, centre included.
        Dim vecLen As Double
        Dim tmpPoint As DirectJWWConstants.JWWPoint
        Dim retCircleData As DirectJWWConstants.CircleArcData = circleArcData

        If circleArcData.Henpeiritsu <> 0.0 Then
            tmpPoint = MovePoint(circleArcData.StartX, circleArcData.StartY, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
            retCircleData.StartX = tmpPoint.X
            retCircleData.StartY = tmpPoint.Y

            Dim vecA As Double
            Dim vecB As Double
            Dim vecC As Double
            Dim cosKatamukiKaku As Double
            Dim sinKatamukiKaku As Double = Math.Sin(circleArcData.KatamukiKaku)
            cosKatamukiKaku = Math.Cos(circleArcData.KatamukiKaku)

            ' 変平率を求める、片向き角を求める
            vecA = (cosKatamukiKaku ^ 2 + sinKatamukiKaku ^ 2 / circleArcData.Henpeiritsu ^ 2) / scaleX ^ 2
            vecB = 2.0 * cosKatamukiKaku * sinKatamukiKaku * (1.0 - 1.0 / circleArcData.Henpeiritsu ^ 2) / (scaleX * scaleY)
            vecC = (sinKatamukiKaku ^ 2 + cosKatamukiKaku ^ 2 / circleArcData.Henpeiritsu ^ 2) / scaleY ^ 2

            ' Equal x² and y² coefficients leave the axis direction undefined in the formula
            ' below, so π/4 is used. For an unscaled circle this sets the tilt to π/4 and lowers
            ' the start angle below by π/4, which leaves the arc where it was.
            If vecA = vecC Then
                retCircleData.KatamukiKaku = Math.PI / 4.0
            Else
                ' Half the arctangent of vecB / (vecA - vecC) is the axis angle of the conic.
                retCircleData.KatamukiKaku = Math.Atan(vecB / (vecA - vecC)) / 2.0
            End If

            retCircleData.KatamukiKaku = retCircleData.KatamukiKaku + angle
            sinKatamukiKaku = Math.Sin(retCircleData.KatamukiKaku - angle)
            cosKatamukiKaku = Math.Cos(retCircleData.KatamukiKaku - angle)
            ' vecLen is the form's value along the new axis, and the denominator below is its
            ' value across that axis. The new ratio is the square root of their quotient, and the
            ' radius is Hankei over the square root of vecLen. In the 1, 0, 4 example, vecLen is
            ' 1, the ratio 0.5 and the radius unchanged.
            vecLen = vecA * cosKatamukiKaku ^ 2 + vecB * sinKatamukiKaku * cosKatamukiKaku + vecC * sinKatamukiKaku ^ 2

            retCircleData.Henpeiritsu = (vecLen / (vecA * sinKatamukiKaku ^ 2 - vecB * sinKatamukiKaku * cosKatamukiKaku + vecC * cosKatamukiKaku ^ 2)) ^ 0.5
            retCircleData.Hankei = (circleArcData.Hankei ^ 2 / vecLen) ^ 0.5

            Dim work_a As Double = circleArcData.KaishiKaku

            ' The start point on the old ellipse is tilted, scaled and turned into the new
            ' ellipse's frame. Its y is then divided by the new ratio to read its parameter angle.
            tmpPoint = MovePoint(Math.Cos(work_a), Math.Sin(work_a) * circleArcData.Henpeiritsu, 0, 0, 0, 0, 1, 1, circleArcData.KatamukiKaku)
            tmpPoint = MovePoint(tmpPoint.X, tmpPoint.Y, 0, 0, 0, 0, scaleX, scaleY, angle - retCircleData.KatamukiKaku)

            retCircleData.KaishiKaku = GetAngle(0, 0, tmpPoint.X, tmpPoint.Y / retCircleData.Henpeiritsu)

            ' 拡大縮小率を反映
            If scaleX * scaleY < 0.0 Then
                retCircleData.EnkoKaku = -retCircleData.EnkoKaku
            End If
        End If

        Return retCircleData
    End Function

    Protected Function ModifyPoint(pointData As DirectJWWConstants.PointData, originX As Double, originY As Double, Optional offsetX As Double = 0.0, Optional offsetY As Double = 0.0, Optional scaleX As Double = 1.0, Optional scaleY As Double = 1.0, Optional angle As Double = 0.0) As DirectJWWConstants.PointData

        ' Only style 100 points carry a rotation. It is increased by angle and normalised with
        ' Fix, in the same way as block rotations.
        Dim retPointData As DirectJWWConstants.PointData = pointData

        Dim tmpPoint = MovePoint(pointData.StartX, pointData.StartY, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
        retPointData.StartX = tmpPoint.X
        retPointData.StartY = tmpPoint.Y

        If 100 = pointData.PenStyle Then
            ' 記号の場合
            retPointData.KaitenKaku = retPointData.KaitenKaku + angle
            retPointData.KaitenKaku = retPointData.KaitenKaku - Fix(retPointData.KaitenKaku / (2.0 * Math.PI)) * (2.0 * Math.PI)
        End If

        Return retPointData
    End Function

    Protected Function ModifyText(textData As DirectJWWConstants.TextData, originX As Double, originY As Double, Optional offsetX As Double = 0.0, Optional offsetY As Double = 0.0, Optional scaleX As Double = 1.0, Optional scaleY As Double = 1.0, Optional angle As Double = 0.0) As DirectJWWConstants.TextData

        ' Moves a text by transforming its baseline and a parallel line one text height above it.
        ' It then squares the resulting box so it stays a rectangle after non-uniform scaling.
        Dim retTextData As DirectJWWConstants.TextData = textData

        Dim cos_ As Double
        Dim sin_ As Double
        Dim addX As Single
        Dim addY As Single

        sin_ = Math.Sin(SdoMath.Radians(textData.Kakudo))
        cos_ = Math.Cos(SdoMath.Radians(textData.Kakudo))

        ' 余白計算
        addX = 0.0F
        addY = 0.0F
        ' Vertical texts (flag bit 32) use SizeX as the distance to the parallel line, while
        ' horizontal texts use SizeY.
        If (retTextData.Flg And 32) = 32 Then
            addX = textData.SizeX * sin_
            addY = textData.SizeX * cos_
        Else
            addX = textData.SizeY * sin_
            addY = textData.SizeY * cos_
        End If

        ' 座標変換
        ' 終点を計算
        Dim startPoint = MovePoint(textData.StartX, textData.StartY, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
        Dim endPoint = MovePoint(textData.EndX, textData.EndY, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
        ' vetPoint and varPoint are the start and end moved by that height in the text's up
        ' direction, (x - h sin, y + h cos), and then transformed.
        Dim vetPoint = MovePoint(textData.StartX - addX, textData.StartY + addY, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
        Dim varPoint = MovePoint(textData.EndX - addX, textData.EndY + addY, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)

        ' This is the foot of the perpendicular from the upper start point onto the transformed
        ' baseline. After scaling, its distance from startPoint is how far the box has sheared.
        Dim tmpPoint = GetPointOnPerpendicular(vetPoint.X, vetPoint.Y, startPoint.X, startPoint.Y, endPoint.X, endPoint.Y)

        ' Moving the baseline forward by half the shear and the upper line back by half makes
        ' vetPoint minus startPoint equal vetPoint minus the foot. That difference is
        ' perpendicular to the baseline.
        addX = CSng((tmpPoint.X - startPoint.X) / 2.0)
        addY = CSng((tmpPoint.Y - startPoint.Y) / 2.0)

        ' 各値を設定
        startPoint.X = startPoint.X + addX
        startPoint.Y = startPoint.Y + addY
        endPoint.X = endPoint.X + addX
        endPoint.Y = endPoint.Y + addY
        vetPoint.X = vetPoint.X - addX
        vetPoint.Y = vetPoint.Y - addY
        varPoint.X = varPoint.X - addX
        varPoint.Y = varPoint.Y - addY

        ' フォント座標系の修正
        Dim tmpPoint1 As DirectJWWConstants.JWWPoint
        Dim tmpPoint2 As DirectJWWConstants.JWWPoint
        ' With a negative scaleY the upper line becomes the baseline, and with a negative scaleX
        ' start and end swap. The stored text therefore still runs in its reading direction.
        If 0.0 < scaleY Then
            If 0.0 < scaleX Then
                tmpPoint1 = startPoint
                tmpPoint2 = endPoint
            Else
                tmpPoint1 = endPoint
                tmpPoint2 = startPoint
            End If
        Else
            If 0.0 < scaleX Then
                tmpPoint1 = vetPoint
                tmpPoint2 = varPoint
            Else
                tmpPoint1 = varPoint
                tmpPoint2 = vetPoint
            End If
        End If

        retTextData.StartX = tmpPoint1.X
        retTextData.StartY = tmpPoint1.Y
        retTextData.EndX = tmpPoint2.X
        retTextData.EndY = tmpPoint2.Y
        ' The new angle is taken from the chosen start to end and stored in degrees.
        retTextData.Kakudo = SdoMath.Degrees(GetAngle(retTextData.StartX, retTextData.StartY, retTextData.EndX, retTextData.EndY))

        ' 拡大率変換
        tmpPoint = MovePoint(cos_, sin_, 0.0, 0.0, 0.0, 0.0, scaleX, scaleY, angle)
        ' The factor is the length of the transformed unit baseline direction, so text at 0
        ' degrees with scaleX 2 gets 2. It scales the spacing and the size along the baseline. The
        ' size across the baseline is measured from the squared box instead.
        Dim wkScale As Double = Math.Sqrt(tmpPoint.X ^ 2 + tmpPoint.Y ^ 2)

        retTextData.Kankaku = retTextData.Kankaku * wkScale

        If (retTextData.Flg And 32) = 32 Then
            retTextData.SizeY = retTextData.SizeY * wkScale
            retTextData.SizeX = GetDistancePoint(vetPoint.X, vetPoint.Y, startPoint.X, startPoint.Y)
        Else
            retTextData.SizeX = retTextData.SizeX * wkScale
            retTextData.SizeY = GetDistancePoint(vetPoint.X, vetPoint.Y, startPoint.X, startPoint.Y)
        End If

        Return retTextData
    End Function

    Protected Function ModifySunpou(sunpouData As DirectJWWConstants.SunpouData, header As DirectJWWConstants.DirectJWWHeader, originX As Double, originY As Double, Optional offsetX As Double = 0.0, Optional offsetY As Double = 0.0, Optional scaleX As Double = 1.0, Optional scaleY As Double = 1.0, Optional angle As Double = 0.0, Optional changeValue As Boolean = True) As DirectJWWConstants.SunpouData

        ' The dimension line is moved first, so the recomputed text can use its new length.
        Dim retSunpouData As DirectJWWConstants.SunpouData = sunpouData

        ' 寸法線を移動
        retSunpouData.LineMember = ModifyLine(retSunpouData.LineMember, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)

        ' 寸法文字も移動させる
        If changeValue Then

            ' The moved line's length is multiplied by Scale(0). ChangeSunpouText formats it into
            ' the text, using the text's PenWidth as its format flags.
            Dim length As Double = GetDistancePoint(retSunpouData.LineMember.StartX, retSunpouData.LineMember.StartY, retSunpouData.LineMember.EndX, retSunpouData.LineMember.EndY)
            length = length * header.Scale(0)

            ' 寸法文字の表現を置換し、更新
            retSunpouData.TextMember.Text = ChangeSunpouText(retSunpouData.TextMember.Text, length, retSunpouData.TextMember.PenWidth)

            ' textPoint is the point textLen from the text start toward its end.
            Dim textLen As Single = GetTextLength(retSunpouData.TextMember)
            Dim textPoint As DirectJWWConstants.JWWPoint

            textPoint = GetPointFromBase(retSunpouData.TextMember.StartX, retSunpouData.TextMember.StartY, retSunpouData.TextMember.EndX, retSunpouData.TextMember.EndY, textLen)

            ' 寸法文字をセンタリング
            Select Case retSunpouData.TextMember.PenStyle
                ' Left-aligned styles keep the start and set the end. Right-aligned styles keep
                ' the end and move the start back by the difference. All other styles keep the
                ' midpoint and move both ends by half. In every case the text spans textLen
                ' afterwards.
                Case 1, 4, 7
                    retSunpouData.TextMember.EndX = textPoint.X
                    retSunpouData.TextMember.EndY = textPoint.Y
                Case 3, 6, 9
                    retSunpouData.TextMember.StartX = retSunpouData.TextMember.StartX - (textPoint.X - retSunpouData.TextMember.EndX)
                    retSunpouData.TextMember.StartY = retSunpouData.TextMember.StartY - (textPoint.Y - retSunpouData.TextMember.EndY)
                Case Else
                    retSunpouData.TextMember.StartX = retSunpouData.TextMember.StartX - (textPoint.X - retSunpouData.TextMember.EndX) / 2.0
                    retSunpouData.TextMember.StartY = retSunpouData.TextMember.StartY - (textPoint.Y - retSunpouData.TextMember.EndY) / 2.0
                    retSunpouData.TextMember.EndX = (textPoint.X + retSunpouData.TextMember.EndX) / 2.0
                    retSunpouData.TextMember.EndY = (textPoint.Y + retSunpouData.TextMember.EndY) / 2.0
            End Select
        End If

        '文字を移動
        retSunpouData.TextMember = ModifyText(retSunpouData.TextMember, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)

        ' A non-zero SxfMode also moves the auxiliary lines and points. Such texts were not
        ' recomputed above.
        If sunpouData.SxfMode Then
            ' 製図データ
            retSunpouData.SenHo1 = ModifyLine(retSunpouData.SenHo1, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
            retSunpouData.SenHo2 = ModifyLine(retSunpouData.SenHo2, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)

            retSunpouData.Ten1 = ModifyPoint(retSunpouData.Ten1, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
            retSunpouData.Ten2 = ModifyPoint(retSunpouData.Ten2, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)

            retSunpouData.TenHo1 = ModifyPoint(retSunpouData.TenHo1, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
            retSunpouData.TenHo2 = ModifyPoint(retSunpouData.TenHo2, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
        End If

        Return retSunpouData
    End Function

    Protected Function ModifySolid(solidData As DirectJWWConstants.SolidData, originX As Double, originY As Double, Optional offsetX As Double = 0.0, Optional offsetY As Double = 0.0, Optional scaleX As Double = 1.0, Optional scaleY As Double = 1.0, Optional angle As Double = 0.0) As DirectJWWConstants.SolidData

        ' Styles below 101 move their four corners. Round styles are converted to arc form using
        ' the ConvertSolidDataToCircleArcData mapping, passed through ModifyCircleArc and written
        ' back, so Y3 is kept as it was.
        Dim retSolidData As DirectJWWConstants.SolidData = solidData

        ' ベタを移動
        If solidData.PenStyle < 101 Then
            Dim point = MovePoint(solidData.StartX, solidData.StartY, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
            retSolidData.StartX = point.X
            retSolidData.StartY = point.Y
            point = MovePoint(solidData.EndX, solidData.EndY, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
            retSolidData.EndX = point.X
            retSolidData.EndY = point.Y
            point = MovePoint(solidData.X2, solidData.Y2, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
            retSolidData.X2 = point.X
            retSolidData.Y2 = point.Y
            point = MovePoint(solidData.X3, solidData.Y3, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)
            retSolidData.X3 = point.X
            retSolidData.Y3 = point.Y
        Else
            Dim circleArcData As New DirectJWWConstants.CircleArcData

            ' ベタを円弧データに置き換え
            circleArcData.StartX = solidData.StartX
            circleArcData.StartY = solidData.StartY
            circleArcData.Hankei = solidData.EndX
            circleArcData.Henpeiritsu = solidData.EndY
            circleArcData.KatamukiKaku = solidData.X2
            circleArcData.KaishiKaku = solidData.Y2
            circleArcData.EnkoKaku = solidData.X3

            ' 円弧を更新
            circleArcData = ModifyCircleArc(circleArcData, originX, originY, offsetX, offsetY, scaleX, scaleY, angle)

            ' 再び円弧からベタに置き換え
            retSolidData.StartX = circleArcData.StartX
            retSolidData.StartY = circleArcData.StartY
            retSolidData.EndX = circleArcData.Hankei
            retSolidData.EndY = circleArcData.Henpeiritsu
            retSolidData.X2 = circleArcData.KatamukiKaku
            retSolidData.Y2 = circleArcData.KaishiKaku
            retSolidData.X3 = circleArcData.EnkoKaku

        End If

        Return retSolidData
    End Function

    ' 垂線の交点を算出
    ' @param lineX1 線分の始点ＸＹ
    ' @param lineY1 線分の始点ＸＹ
    ' @param lineX2 線分の終点ＸＹ
    ' @param lineY2 線分の終点ＸＹ
    ' @param pointX 点座標
    ' @param pointY 点座標
    Protected Function GetPointOnPerpendicular(pointX As Double, pointY As Double, lineX1 As Double, lineY1 As Double, lineX2 As Double, lineY2 As Double) As DirectJWWConstants.JWWPoint
        ' The second line runs from the point along the segment direction turned 90 degrees, so
        ' the crossing is the foot of the perpendicular. Infomation follows the rules of
        ' GetCrossPoint.
        Return GetCrossPoint(lineX1, lineY1, lineX2, lineY2, pointX, pointY, pointX - (lineY2 - lineY1), pointY + (lineX2 - lineX1))
    End Function

    ' 交点座標
    ' @param lineX1 交点を調べる線分の始点ＸＹ
    ' @param lineY1 交点を調べる線分の始点ＸＹ
    ' @param lineX2 交点を調べる線分の終点ＸＹ
    ' @param lineY2 交点を調べる線分の終点ＸＹ
    ' @param lineX3 線分の始点ＸＹ
    ' @param lineY3 線分の始点ＸＹ
    ' @param lineX4 線分の終点ＸＹ
    ' @param lineY4 線分の終点ＸＹ
    ' @return 交点情報(Infomation) 0を返した場合、線分同士は平行
    Protected Function GetCrossPoint(lineX1 As Double, lineY1 As Double, lineX2 As Double, lineY2 As Double, lineX3 As Double, lineY3 As Double, lineX4 As Double, lineY4 As Double) As DirectJWWConstants.JWWPoint
        ' Returns Infomation 0 for parallel lines. Otherwise it is 1, plus 1 when the crossing
        ' lies in the first segment's box and plus 2 when it lies in the second's, so 4 means the
        ' point is on both segments.
        Dim A1 As Double
        Dim B1 As Double
        Dim C1 As Double
        Dim A2 As Double
        Dim B2 As Double
        Dim C2 As Double
        Dim DoubleD As Double

        ' 線分を直線式に置き換える
        A1 = lineY1 - lineY2
        ' Each line is written as A x + B y + C = 0 through its two points.
        B1 = lineX2 - lineX1
        C1 = lineX1 * lineY2 - lineX2 * lineY1
        A2 = lineY3 - lineY4
        B2 = lineX4 - lineX3
        C2 = lineX3 * lineY4 - lineX4 * lineY3

        ' 行列式を計算
        DoubleD = A1 * B2 - A2 * B1

        ' 2直線が平行かどうか調べる
        Dim retPoint As New DirectJWWConstants.JWWPoint

        ' The parallel test compares the determinant directly with 0.00001, so it scales with the
        ' segment lengths. For (0,0)-(2,2) and (0,2)-(2,0), D is -8, the crossing is (1, 1), and
        ' it lies inside both boxes, so Infomation is 4.
        If Math.Abs(DoubleD) < 0.00001 Then
            ' 交点情報は無し
            retPoint.Infomation = 0
        Else
            ' 交点情報は両方の直線上

            retPoint.Infomation = 1
            ' 交点を求める
            retPoint.X = (B1 * C2 - B2 * C1) / DoubleD
            retPoint.Y = (A2 * C1 - A1 * C2) / DoubleD

        End If

        '2直線が点を含んでいるか調べる
        ' この関数にて直線を線分と仮定し交点を求める
        If retPoint.Infomation = 1 Then

            ' The box checks treat each line as the segment between its two given points.
            If CheckPointInRect(retPoint.X, retPoint.Y, lineX1, lineY1, lineX2, lineY2) Then
                retPoint.Infomation = retPoint.Infomation + 1
            End If
            If CheckPointInRect(retPoint.X, retPoint.Y, lineX3, lineY3, lineX4, lineY4) Then
                retPoint.Infomation = retPoint.Infomation + 2
            End If

        End If
        Return retPoint

    End Function

    ' 座標が矩形内かを取得
    ' @param  pointX 座標
    ' @param  pointY 座標
    ' @param  rectX1 矩形座標
    ' @param  rectY1 矩形座標
    ' @param  rectX2 矩形座標
    ' @param  rectY2 矩形座標
    ' @return true 矩形内の場合に返します。
    Protected Function CheckPointInRect(pointX As Double, pointY As Double, rectX1 As Double, rectY1 As Double, rectX2 As Double, rectY2 As Double) As Boolean

        ' Each axis accepts values between the two bounds in either order, inclusive. A zero-width
        ' axis also accepts values within 0.00001, while other axes have no tolerance. The Y check
        ' runs only if the X check passed.
        Dim retBool As Boolean = True

        Select Case pointX
            Case rectX1 To rectX2
            Case rectX2 To rectX1
            Case Else
                If rectX1 = rectX2 Then
                    If Math.Abs(rectX1 - pointX) < 0.00001 Then
                        Exit Select
                    End If
                End If
                retBool = False
        End Select

        If retBool Then
            Select Case pointY
                Case rectY1 To rectY2
                Case rectY2 To rectY1
                Case Else
                    If rectY1 = rectY2 Then
                        If Math.Abs(rectY1 - pointY) < 0.00001 Then
                            Exit Select
                        End If
                    End If
                    retBool = False
            End Select
        End If

        Return retBool
    End Function

    ' 2点間の距離を取得
    Protected Function GetDistancePoint(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Double

        ' Axis-aligned pairs skip the square root. Every branch returns the same Euclidean
        ' distance.
        Dim retValue As Double = 0.0

        If x1 = x2 Then
            retValue = Math.Abs(y1 - y2)
        ElseIf y1 = y2 Then
            retValue = Math.Abs(x1 - x2)
        Else
            retValue = Math.Sqrt((x1 - x2) ^ 2 + (y1 - y2) ^ 2)
        End If

        Return retValue

    End Function

    ' 寸法線文字列を変更
    Protected Function ChangeSunpouText(text As String, value As Double, flag As Short) As String

        ' Replaces the number in a dimension text with value, formatted according to the flag
        ' bits, keeping the text before and after the number.
        Dim tempFront As String
        Dim tempValue As String
        Dim GetPositionValue As Integer
        Dim tempValueFront As String
        Dim tempValueLater As String
        Dim frontString As String
        Dim laterString As String
        Dim valueString As String
        Dim retString As String
        Dim offsetValue As Double
        Dim addChar As String

        ' The grouping character follows the text: a space, a full-width space or a full-width
        ' comma found after position 0. If none is found, a comma is used.
        addChar = ","
        If text.IndexOf(" ") > 0 Then
            addChar = " "
        ElseIf text.IndexOf("　") > 0 Then
            addChar = "　"
        ElseIf text.IndexOf("，") > 0 Then
            addChar = "，"
        End If

        tempFront = ""
        GetPositionValue = 0
        tempValueFront = ""
        tempValueLater = ""
        frontString = ""
        laterString = ""
        valueString = ""
        retString = ""

        ' Characters are narrowed to half width before testing, so full-width digits count as
        ' digits. The prefix is everything before the first digit.
        For GetPositionValue = 1 To Len(text)

            tempValueFront = Mid(text, GetPositionValue, 1)

            If Val(StrConv(tempValueFront, vbNarrow)) <> 0 OrElse StrConv(tempValueFront, vbNarrow) = "0" Then
                Exit For
            Else
                tempFront = tempFront & tempValueFront
            End If
        Next

        ' The scan stops at the first character that is not a digit, point, comma or space. If it
        ' runs off the end, GetPositionValue is one past the length and the suffix is empty. In
        ' "L=1,200mm" the prefix is "L=" and the suffix is "mm".
        For GetPositionValue = Len(tempFront) + 1 To Len(text)

            ' 小数点,"." && ","チェック
            tempValueLater = StrConv(Mid(text, GetPositionValue, 1), vbNarrow)
            If Val(tempValueLater) = 0 AndAlso tempValueLater <> "0" AndAlso tempValueLater <> "." AndAlso tempValueLater <> "," AndAlso tempValueLater <> " " Then
                Exit For
            End If
        Next

        laterString = Mid(text, GetPositionValue)

        tempValue = ""
        ' Bit 64 selects a grouped pattern built with the chosen grouping character. Otherwise a
        ' plain digit pattern is used.
        Select Case flag And 64
            Case 64
                ' 3桁区切り(3桁区切りなし0、3桁区切り有1)
                tempValue = "###" & addChar & "###" & addChar & "###" & addChar & "###" & addChar & "##0"
            Case Else
                tempValue = "##############0"
        End Select

        ' 小数点表示桁
        offsetValue = 0.0
        ' Bits 4096, 8192 and 16384 add one, two or three decimals and set offsetValue to half a
        ' unit in the last place. Any other combination shows no decimals.
        Select Case flag And 28672
            Case 4096
                ' 小数点以下1桁
                tempValue = tempValue & ".#"
                offsetValue = 0.05
            Case 8192
                ' 小数点以下2桁
                tempValue = tempValue & ".##"
                offsetValue = 0.005
            Case 16384
                ' 小数点以下3桁
                tempValue = tempValue & ".###"
                offsetValue = 0.0005
            Case Else
                ' 小数点以下表示なし
                offsetValue = 0.0
        End Select

        ' 表示単位(小数点以下四捨五入)
        If (flag And 128) = 128 Then
            ' Bit 128 turns the last pattern character into 0. With two decimals, ".##" becomes
            ' ".#0", so the second decimal always shows.
            tempValue = Left(tempValue, Len(tempValue) - 1) & "0"
        End If

        '     単位
        If (flag And 16) = 16 Then
            ' Bit 16 divides the value by 1000.
            value = value / 1000.0
        End If

        ' 寸法オフセット種別による値の補正
        Select Case flag And 768
            ' Bit 256 subtracts and bit 512 adds the half unit before formatting. With one
            ' decimal, 12.34 becomes 12.29 and shows as 12.3, or becomes 12.39 and shows as 12.4.
            ' With both bits set, neither applies.
            Case 256
                value = value - offsetValue
            Case 512
                value = value + offsetValue
            Case Else
        End Select

        '計算値の設定
        valueString = Format(value, tempValue)
        ' A result that ends in a bare decimal point has the point dropped.
        If Right(valueString, 1) = "." Then valueString = Left(valueString, Len(valueString) - 1)
        ' 寸法文字数値の全角・半角の設定
        If (flag And 8) = 8 Then
            ' Bit 8 converts the formatted digits to full width.
            valueString = StrConv(valueString, vbWide)
        End If

        retString = tempFront & valueString & laterString

        Return retString

    End Function

    ' 基準点から値だけ離れた座標を取得
    ' @param baseX 基準点座標
    ' @param baseY 基準点座標
    ' @param x     前方にある点座標
    ' @param y     前方にある点座標
    ' @param distance 基準点から取得する座標の距離値
    ' @return 取得座標
    Protected Function GetPointFromBase(baseX As Double, baseY As Double, x As Double, y As Double, distance As Double) As DirectJWWConstants.JWWPoint

        ' Moves the given distance along the direction from the base toward (x, y). When the two
        ' points are equal, the base itself is returned. Infomation is always 1.
        Dim deltaX As Double
        Dim deltaY As Double
        Dim retPoint As New DirectJWWConstants.JWWPoint

        deltaX = x - baseX
        deltaY = y - baseY
        Select Case GetDistancePoint(baseX, baseY, x, y)
            Case 0.0
                retPoint.X = baseX
                retPoint.Y = baseY
            Case Else
                retPoint.X = baseX + deltaX * distance / GetDistancePoint(baseX, baseY, x, y)
                retPoint.Y = baseY + deltaY * distance / GetDistancePoint(baseX, baseY, x, y)
        End Select
        retPoint.Infomation = 1

        Return retPoint

    End Function

    ' テキストオブジェクトの長さを取得
    Protected Function GetTextLength(textData As DirectJWWConstants.TextData) As Single

        ' Adds a full cell (SizeX plus Kankaku) for each two-byte Shift_JIS character and half a
        ' cell for every other character, then removes the last spacing added. "AB" with SizeX 4
        ' and Kankaku 1 gives 2.5 + 2.5 - 0.5 = 4.5. Two full-width characters give 5 + 5 - 1 = 9.
        Dim textLength As Single = 0.0
        Dim first As Boolean = True
        Dim addKankaku As Double

        ' textIndex is changed inside the loop to skip the characters of a code, and Next then
        ' moves past them.
        For textIndex = 1 To textData.Text.Length
            Select Case Mid(textData.Text, textIndex, 1)
                Case "^"
                    ' 制御文字

                    If Len(textData.Text) = (textIndex + 1) Then
                        ' A caret that is second to last and followed by a digit from 1 to 9 ends
                        ' the measurement there.
                        Select Case Mid(textData.Text, textIndex + 1, 1)
                            Case "1"
                                Exit For
                            Case "2"
                                Exit For
                            Case "3"
                                Exit For
                            Case "4"
                                Exit For
                            Case "5"
                                Exit For
                            Case "6"
                                Exit For
                            Case "7"
                                Exit For
                            Case "8"
                                Exit For
                            Case "9"
                                Exit For
                            Case Else
                        End Select
                    End If

                    ' "^^" switches code handling back on and adds no width. After "^*" sets first
                    ' to False, a caret followed by anything else adds nothing, and the next
                    ' character is measured normally.
                    If Mid(textData.Text, textIndex + 1, 1) = "^" Then
                        first = True
                        textIndex = textIndex + 1
                    ElseIf first Then
                        ' まず半角チェック
                        Dim strCheck = Mid(textData.Text, textIndex + 1, 1)
                        Select Case strCheck
                            ' These codes use up the caret and one letter and add no width.
                            Case "!", "/", "_", "-", "#", "%", "\", "&"
                                textIndex = textIndex + 1
                                Continue For
                            Case "$"
                                ' $1 ～ $9
                                Select Case Mid(textData.Text, textIndex + 2, 1)
                                    ' "^$" followed by a digit adds nothing and skips that digit.
                                    ' Otherwise the code adds a full cell.
                                    Case 1 To 9
                                        textIndex = textIndex + 2
                                    Case Else
                                        textLength = textLength + textData.SizeX + textData.Kankaku
                                        addKankaku = textData.Kankaku
                                End Select
                            Case "*"
                                first = False
                                textIndex = textIndex + 1
                            Case "^"
                                first = True
                                textIndex = textIndex + 1
                            ' u, d and c use one more character after the letter and add half a
                            ' cell.
                            Case "u", "d", "c"
                                textIndex = textIndex + 2
                                textLength = textLength + (textData.SizeX + textData.Kankaku) / 2.0
                                addKankaku = textData.Kankaku / 2.0
                            ' At the start of the text these codes add a full cell and skip the
                            ' letter. Elsewhere they skip the letter and the next character
                            ' without adding width.
                            Case "b", "B", "n", "o"
                                If textIndex = 1 Then
                                    textLength = textLength + textData.SizeX + textData.Kankaku
                                    addKankaku = textData.Kankaku
                                    textIndex = textIndex + 1
                                Else
                                    textIndex = textIndex + 2
                                End If
                            ' At the start of the text, w adds a full cell. Elsewhere it skips up
                            ' to two following characters while they are single-byte, and then the
                            ' letter.
                            Case "w"
                                If textIndex = 1 Then
                                    textLength = textLength + textData.SizeX + textData.Kankaku
                                    addKankaku = textData.Kankaku
                                Else
                                    If CheckCharacterWidth(Mid(textData.Text, textIndex + 2, 1)) = False Then
                                        textIndex = textIndex + 1
                                        If CheckCharacterWidth(Mid(textData.Text, textIndex + 2, 1)) = False Then
                                            textIndex = textIndex + 1
                                        End If
                                    End If
                                End If
                                textIndex = textIndex + 1
                            Case Else
                                ' Any other letter after a caret adds half a cell. The letter
                                ' itself is then measured again on the next pass.
                                textLength = textLength + (textData.SizeX + textData.Kankaku) / 2.0
                                addKankaku = textData.Kankaku / 2.0
                        End Select
                    End If
                Case Else
                    ' 文字の長さと間隔を保留
                    If CheckCharacterWidth(Mid(textData.Text, textIndex, 1)) Then
                        textLength = textLength + textData.SizeX + textData.Kankaku
                        addKankaku = textData.Kankaku
                    Else
                        textLength = textLength + (textData.SizeX + textData.Kankaku) / 2.0
                        addKankaku = textData.Kankaku / 2.0
                    End If
            End Select
        Next

        ' 最後の文字間隔は除く
        textLength = textLength - addKankaku

        ' An empty text returns 0, because addKankaku keeps its initial value of 0.
        Return textLength

    End Function

    ''' <summary>
    ''' Holds the pens and drawing scale for one load. Initialize fills a 357-entry pen table from
    ''' the header's colour and width arrays, and the loader reads colour and width from it by pen
    ''' number.
    ''' </summary>
    Public Structure DrawingObject
        Public DrawObject As Control
        ''' <summary>
        ''' The Graphics created from the target control in Initialize. A previous instance is
        ''' disposed before it is replaced.
        ''' </summary>
        Public DrawGraphics As Graphics
        Public DpiX As Single
        Public DpiY As Single
        Public PrintPageEventArgs As System.Drawing.Printing.PrintPageEventArgs
        Public hDC As IntPtr
        Public ReDrawDo As Boolean
        Public IncludeText As Boolean

        Public SizeX As Single
        Public SizeY As Single
        Public ViewPortScale As Single
        Public ViewPortOffsetX As Double
        Public ViewPortOffsetY As Double
        ''' <summary>
        ''' Set to 1 by Initialize. GetLineWidth multiplies by it, and InitializePenWidth divides by
        ''' it.
        ''' </summary>
        Public DrawScaleX As Single
        Public DrawScaleY As Single
        Public ViewPortScale2 As Single
        Public ViewPortOffsetX2 As Double
        Public ViewPortOffsetY2 As Double
        Public DrawScaleX2 As Single
        Public DrawScaleY2 As Single

        ''' <summary>
        ''' Indexed 0 to 356 by the file's pen or colour number.
        ''' </summary>
        Public PenStyle() As Pen

        ' 新しい描画オブジェクト
        ' @param objControl
        '            描画対象のコントロール
        Public Sub Initialize(ByRef header As DirectJWWConstants.DirectJWWHeader, ByRef objControl As Control)

            ' Graphics and DPI are taken from the control unless its type name is PrintDocument.
            ' DPI must be set before InitializePenWidth, which divides by DpiX.
            DrawObject = objControl

            If TypeName(objControl) <> "PrintDocument" Then
                If DrawGraphics IsNot Nothing Then
                    DrawGraphics.Dispose()
                End If
                DrawGraphics = objControl.CreateGraphics()
                DpiX = DrawGraphics.DpiX
                DpiY = DrawGraphics.DpiY
            End If

            ' All viewport offsets and scales are reset on every call, so nothing from an earlier
            ' load survives.
            ViewPortScale = 1
            ViewPortOffsetX = 0.0
            ViewPortOffsetY = 0.0

            ViewPortScale2 = 1
            ViewPortOffsetX2 = 0.0
            ViewPortOffsetY2 = 0.0

            ReDrawDo = False
            IncludeText = False

            DrawScaleX = 1
            DrawScaleY = 1

            DrawScaleX2 = 1
            DrawScaleY2 = 1

            ' ReDim makes 357 fresh pen slots on every call, and InitializePen then fills all of
            ' them.
            ReDim PenStyle(356)

            ' Screen pens use the control's back colour and the header's screen widths. The
            ' printer branch uses PrtPenColor and leaves the widths to InitializePrinter.
            If TypeName(objControl) <> "PrintDocument" Then
                InitializePen(header.PenColor, objControl.BackColor)
                InitializePenWidth(header.PenWidth)
            Else
                InitializePen(header.PrtPenColor, Color.White)
            End If

        End Sub

        ''' <summary>
        ''' Switches to the print page's Graphics and DPI and recomputes widths from PrtPenWidth.
        ''' PenStyle must already have been filled by Initialize.
        ''' </summary>
        Private Sub InitializePrinter(ByRef header As DirectJWWConstants.DirectJWWHeader, ByVal PrintPageEvent As System.Drawing.Printing.PrintPageEventArgs)

            PrintPageEventArgs = PrintPageEvent
            DrawGraphics = PrintPageEventArgs.Graphics
            DpiX = DrawGraphics.DpiX
            DpiY = DrawGraphics.DpiY
            InitializePenWidth(header.PrtPenWidth)

        End Sub

        ' ペンの初期化
        Private Sub InitializePen(ByRef intPenColor() As Integer, ByVal BackColor As Color)
            ' Each pen is created with the decoded colour and width 0. Widths are set separately
            ' by InitializePenWidth.
            For i = 0 To 356
                If BackColor.ToArgb() <> SetPenColor(intPenColor(i)).ToArgb() Then
                    PenStyle(i) = New Pen(SetPenColor(intPenColor(i)), 0.0F)
                Else
                    PenStyle(i) = New Pen(SetPenColor(intPenColor(i)), 0.0F)
                End If
            Next
        End Sub

        ' ペン幅の初期化
        Private Sub InitializePenWidth(ByRef penWidth() As Integer)
            ' Entries 0 to 16 convert the header width with SetPenWidth. Entries 100 to 356 take
            ' the width divided by DrawScaleX and by 100, so 150 becomes 1.5. Entries 17 to 99
            ' keep width 0.
            For i = 0 To 16
                PenStyle(i).Width = SetPenWidth(penWidth(i))
            Next
            For i = 100 To 356
                PenStyle(i).Width = penWidth(i) / DrawScaleX / 100.0F
            Next
        End Sub

        ' ペン色設定
        ' @param penColor 取得したい色
        ' @return 取得した色
        Private Function SetPenColor(penColor As Integer) As Color
            ' The integer packs red in the low byte, green in the next byte and blue in the third,
            ' as a Windows COLORREF does. So 255 gives pure red and 16711680 pure blue. Alpha is
            ' always 255.
            Return Color.FromArgb((penColor And 255), CInt((penColor And 65280) / 256.0), CInt((penColor And 16711680) / 65536.0))
        End Function

        ' ペン幅設定
        Private Function SetPenWidth(penWidth As Integer) As Integer
            ' The width is multiplied by 25.4, divided by DpiX and rounded by CInt. A width of 96
            ' at 96 DPI gives 25.4, stored as 25.
            Return CInt(penWidth * 25.4 / DpiX)
        End Function

    End Structure


End Class
