' Draws two page decorations for a tubing system and keeps the indoor units' control-wiring group
' keys consistent. The first decoration is a border rectangle around the drawn shapes, snapped to
' a 200-unit grid. The second is a set of group control wires joining indoor units that share a
' key. UpdateSystemBorder stores the border in _borderRect, and RefreshGroupControlWires reads it
' to limit which blocks it scans, so the border should be updated before the wires are redrawn.
' Both redraw routines first remove the shapes on their reserved layer, so calling them again
' replaces the old drawing instead of stacking a new one on top. The key-editing routines end with
' CorrectControlWireGroupKey, which renumbers keys so they run 1..n with no gaps.
Option Explicit On
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports Talvato.SpgGlobalModule
Imports Belsara.DrawingObjects
Imports Belsara.DrawingObjects.SdoGlobalModule

Namespace DocumentObjects
    Partial Friend Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "プロパティ定義"

#End Region


        ''' <summary>
        ''' Measures the bounding box of the counted page shapes, snaps it outward to multiples of
        ''' 200, and draws it as a rectangle on the SystemBorder layer. The box is kept in
        ''' _borderRect, which is set to Nothing when no border is drawn.
        ''' </summary>
        Public Sub UpdateSystemBorder()
            Dim pageShape As SdoShape
            Dim rect As New SdoRectRegion(0, 0, 0, 0)
            Dim count As Integer = 0

            ' Removing the old border first keeps it out of the measurement below and leaves only
            ' one border after the call.
            _root.MainWindow.SdoWrapper.RemoveShapesByLayerKey(_sdoPage, ReservedLayerKeys.SystemBorder)

            ' The fallbacks after the loop test for Double.MaxValue and Double.MinValue, which are
            ' the starting corners this call is expected to set.
            rect.InitMaxMin()

            For Each pageShape In _sdoPage.Shapes
                With pageShape
                    ' Shapes on layer keys 255 and 5 play no part in the bounds, and count only
                    ' counts the shapes that pass this filter.
                    If Not .LayerKey = 255 And Not .LayerKey = 5 Then

                        ' Each edge is tested on its own. An edge outside the paper (X1 below 0,
                        ' X2 beyond the width, and so on) is ignored, but the same shape's other
                        ' edges can still widen the box.
                        If .RectRegion.X1 < rect.X1 And .RectRegion.X1 >= 0 Then
                            rect.X1 = .RectRegion.X1
                        End If
                        If .RectRegion.Y1 < rect.Y1 And .RectRegion.Y1 >= 0 Then
                            rect.Y1 = .RectRegion.Y1
                        End If
                        If .RectRegion.X2 > rect.X2 And .RectRegion.X2 <= _sdoPage.PaperSize.Width Then
                            rect.X2 = .RectRegion.X2
                        End If
                        If .RectRegion.Y2 > rect.Y2 And .RectRegion.Y2 <= _sdoPage.PaperSize.Height Then
                            rect.Y2 = .RectRegion.Y2
                        End If
                        count += 1
                    End If
                End With
            Next pageShape
            ' An edge that no shape supplied falls back to the paper's origin or size, so a page
            ' with no counted shapes yields the whole paper.
            If rect.X1 = Double.MaxValue Then rect.X1 = 0
            If rect.Y1 = Double.MaxValue Then rect.Y1 = 0
            If rect.X2 = Double.MinValue Then rect.X2 = _sdoPage.PaperSize.Width
            If rect.Y2 = Double.MinValue Then rect.Y2 = _sdoPage.PaperSize.Height

            rect.Optimize()

            ' A border is drawn only when at least one counted shape and at least one outdoor unit
            ' exist.
            If count > 0 And OutdoorUnits.Count > 0 Then
                ' Low edges round down and high edges round up to the 200 grid. For example,
                ' X1=130 gives 0. X2=430 gives (429\200)*200+200=600, while X2=400 gives
                ' 399\200=1, so 400. Subtracting 1 keeps an exact multiple where it is. CLng
                ' rounds to the nearest integer before the integer division.
                rect.X1 = CLng(rect.X1) \ 200L * 200L
                rect.Y2 = (CLng(rect.Y2 - 1) \ 200L) * 200L + 200L
                rect.X2 = (CLng(rect.X2 - 1) \ 200L) * 200L + 200L
                rect.Y1 = CLng(rect.Y1) \ 200L * 200L

                Dim shape As SdoShape = _sdoPage.Shapes.AddRectangle(rect.X1, rect.Y1, rect.X2, rect.Y2, ReservedLayerKeys.SystemBorder)
                shape.LineColor = SpgDrawingConfig.SystemBorderColor

                ' The border's drawing order is set against the last grid shape, but only when
                ' that shape is still on the page.
                If Not LastGridShape Is Nothing Then
                    If _sdoPage.Shapes.Contains(LastGridShape) Then
                        _sdoPage.Shapes.SetOrderFront(shape, LastGridShape)
                    End If
                End If

                shape.Refresh()

                ' RefreshGroupControlWires turns this rectangle into the row and column range it
                ' scans.
                _borderRect = rect
            Else
                _borderRect = Nothing
            End If
        End Sub

        ''' <summary>
        ''' 選択されている室内機の群制御線グループキーをくっつけてグループにする
        ''' </summary>
        Public Sub SetControlWiringGroupKey()
            Dim seleList As New List(Of IndoorUnit)
            Dim shape As SdoShape
            Dim unit As IndoorUnit
            Dim groupKey As Integer
            Dim newKey As Integer
            Dim u As IndoorUnit

            'まずは選択されている室内機のリストを取得
            For Each shape In _sdoPage.Selection
                If shape.ShapeType = SdoShapeTypes.イメージ AndAlso TypeOf shape.Tag Is IndoorUnit Then
                    unit = DirectCast(shape.Tag, IndoorUnit)

                    seleList.Add(unit)
                End If
            Next shape

            'リストにある室内機にグループキーが設定された場合、そのグループキーは単体のみで使われていたら、削除する
            For Each u In seleList
                ' Keys are compared against 0 because 0 means the unit is in no group.
                groupKey = u.ControlWiringGroupKey

                ' A count of 2 means this unit plus one other. Once the selected unit moves to a
                ' new group, that other unit would be left alone, so every unit with the key is
                ' cleared.
                If groupKey > 0 AndAlso _indoorUnits.GetControlWiringGroupKeyUsedCount(groupKey) = 2 Then
                    '単体であれば、削除する
                    For Each t As IndoorUnit In _indoorUnits
                        If t.ControlWiringGroupKey = groupKey Then
                            t.ControlWiringGroupKey = 0
                        End If
                    Next t
                End If
            Next u

            '選択されているリストのユニットの設定をクリアする
            For Each u In seleList
                ' Clearing comes before the free-key lookup so the selection's old keys are no
                ' longer set on any unit when the new key is chosen.
                u.ControlWiringGroupKey = 0
            Next u

            newKey = _indoorUnits.GetFreeControlWiringGroupKey

            '新しい群制御線グループキーを設定する
            For Each u In seleList
                u.ControlWiringGroupKey = newKey
            Next u

            ' Earlier steps can leave gaps in the numbering, for example when a pair's key is
            ' dropped, and this call closes them.
            CorrectControlWireGroupKey()
        End Sub

        ''' <summary>
        ''' Clears the keys of the selected indoor units, then clears any key still held by exactly
        ''' one unit. A lone key is pointless because RefreshGroupControlWires draws only between
        ''' two or more units with the same key.
        ''' </summary>
        Public Sub ResetControlWiringGroupKey()
            Dim seleList As New List(Of IndoorUnit)
            Dim shape As SdoShape
            Dim unit As IndoorUnit

            'まずは選択されている室内機のリストを取得
            For Each shape In _sdoPage.Selection
                If shape.ShapeType = SdoShapeTypes.イメージ AndAlso TypeOf shape.Tag Is IndoorUnit Then
                    unit = DirectCast(shape.Tag, IndoorUnit)

                    unit.ControlWiringGroupKey = 0
                End If
            Next shape

            '単体で残っているユニットをさがし、もし単体であれば、削除する
            For Each u As IndoorUnit In _indoorUnits
                If u.ControlWiringGroupKey > 0 Then
                    If _indoorUnits.GetControlWiringGroupKeyUsedCount(u.ControlWiringGroupKey) = 1 Then
                        u.ControlWiringGroupKey = 0
                    End If
                End If
            Next u

            CorrectControlWireGroupKey()
        End Sub

        ''' <summary>
        ''' Renumbers keys so that the used keys run 1..max with no gaps. For example, keys {1,3,4}:
        ''' key 1 is used, so check 2. Key 2 is unused, so 3→2 and 4→3, and maxKey becomes 3. Keys 2
        ''' and 3 are now used, and the loop ends with {1,2,3}.
        ''' </summary>
        Private Sub CorrectControlWireGroupKey()
            Dim groupKey, maxKey As Integer
            Dim sameFlag As Boolean

            '一度、群制御線全体を見て、存在しないグループキーを削除して、詰める（中間キーが飛んていれば詰める）
            maxKey = _indoorUnits.GetMaxControlWiringGroupKey : groupKey = 1

            ' groupKey does not advance after a shift, because the shifted key now occupies
            ' groupKey and must be checked again.
            Do Until groupKey > maxKey
                If _indoorUnits.GetControlWiringGroupKeyUsedCount(groupKey) = 0 Then
                    sameFlag = False
                    'この場合は、キーを削除して詰める
                    For Each u As IndoorUnit In _indoorUnits
                        If u.ControlWiringGroupKey > groupKey Then
                            u.ControlWiringGroupKey -= 1
                            sameFlag = True
                        End If
                    Next u

                    ' maxKey drops only when some unit was shifted, since the largest key goes
                    ' down by one only then.
                    If sameFlag Then maxKey -= 1
                Else
                    groupKey += 1
                End If
            Loop
        End Sub

        ''' <summary>
        ''' 群制御線グループキーに対応する群制御線を描く
        ''' </summary>
        Public Sub RefreshGroupControlWires()
            'まず、前に生成された群制御線を削除する
            _root.MainWindow.SdoWrapper.RemoveShapesByLayerKey(_sdoPage, ReservedLayerKeys.GroupControlWire)

            '群制御線が存在する範囲を求める（上限、右限、左限、下限）、さらにコントロールコードの最大数
            Dim topBlockIndex, rightBlockIndex, maxRightBlockIndex, leftBlockIndex, bottomBlockIndex As Integer
            Dim maxControlCode As Integer

            ' _canvasBlockCount is grown to cover the largest X or Y block index of any grouped
            ' unit, because the square map below is indexed by both.
            maxRightBlockIndex = _canvasBlockCount - 1

            For Each unit As IndoorUnit In _indoorUnits
                If unit.ControlWiringGroupKey > 0 Then
                    If maxRightBlockIndex >= unit.BlockIndex.X AndAlso maxRightBlockIndex >= unit.BlockIndex.Y Then
                        Continue For
                    End If

                    maxRightBlockIndex = Math.Max(unit.BlockIndex.X, unit.BlockIndex.Y)
                End If
            Next unit

            If maxRightBlockIndex > _canvasBlockCount - 1 Then _canvasBlockCount = maxRightBlockIndex + 1

            ' Block b spans coordinates b*200 to b*200+199, with its centre at b*200+100.
            ' Offsetting by 100 keeps the top and bottom rows inside the border. For example,
            ' Y2=1000 gives (900)\200=4, and Y1=200 gives (300)\200=1. The right and bottom
            ' indices are clamped to the map size.
            bottomBlockIndex = CInt(_borderRect.Y2 - 100) \ 200
            If bottomBlockIndex > _canvasBlockCount - 1 Then bottomBlockIndex = _canvasBlockCount - 1

            topBlockIndex = CInt(_borderRect.Y1 + 100) \ 200
            leftBlockIndex = CInt(_borderRect.X1) \ 200
            rightBlockIndex = CInt(_borderRect.X2) \ 200
            If rightBlockIndex > _canvasBlockCount - 1 Then rightBlockIndex = _canvasBlockCount - 1

            '群制御線が存在するブロック範囲のみでマップする（２元配列、値にコントロールコードを代入）
            Dim controlCodeMap(_canvasBlockCount - 1, _canvasBlockCount - 1) As Integer
            Dim i, j, t As Integer

            For i = 0 To _canvasBlockCount - 1
                For j = 0 To _canvasBlockCount - 1
                    controlCodeMap(i, j) = 0
                Next j
            Next i

            maxControlCode = _indoorUnits.GetMaxControlWiringGroupKey

            ' Each map cell holds one key. If two grouped units share a block, the one enumerated
            ' later overwrites the other.
            For Each u As IndoorUnit In _indoorUnits
                If u.ControlWiringGroupKey > 0 Then
                    controlCodeMap(u.BlockIndex.X, u.BlockIndex.Y) = u.ControlWiringGroupKey
                End If
            Next u

            Dim preUniPos As New SdoPoint
            Dim preUniBlock As New Point

            Dim shape As SdoShape = Nothing
            Dim textShape As SdoTextShape = Nothing
            Dim slushPos As New SdoPoint(0, 0)

            ' For each key, cells are scanned from the bottom row upward and left to right within
            ' a row. Every matching cell after the first is wired to the previous match, so a
            ' group is drawn as a chain in scan order.
            For t = 1 To maxControlCode
                Dim firstFlag As Boolean = False

                textShape = Nothing

                For j = bottomBlockIndex To topBlockIndex Step -1
                    For i = leftBlockIndex To rightBlockIndex
                        If controlCodeMap(i, j) = t Then
                            Dim uniPos As New SdoPoint(i * 200 + 100, j * 200 + 100)
                            ' The block is recomputed from the cell centre, which gives back (i,
                            ' j).
                            Dim uniBlock As New Point(CInt(uniPos.X) \ 200, CInt(uniPos.Y) \ 200)

                            If Not firstFlag Then
                                firstFlag = True
                            Else
                                'すでに前があった場合
                                'Line用の傾斜線
                                shape = _sdoPage.Shapes.AddLine(preUniPos.X, preUniPos.Y, preUniPos.X + 40, preUniPos.Y - 40, ReservedLayerKeys.GroupControlWire)
                                shape.LineColor = SpgDrawingConfig.GroupingWire
                                shape.LineWidth = 1
                                Dim p2 As New SdoPoint(preUniPos.X + 100, preUniPos.Y - 40)
                                If uniBlock.X <> preUniBlock.X + 1 Then
                                    p2.X = p2.X - 10
                                End If
                                shape = _sdoPage.Shapes.AddLine(p2.X, p2.Y, preUniPos.X + 40, preUniPos.Y - 40, ReservedLayerKeys.GroupControlWire)
                                shape.LineColor = SpgDrawingConfig.GroupingWire
                                shape.LineWidth = 1

                                ' The slash mark and its "*key" label sit at the midpoint of that
                                ' horizontal run, with the label 5 units above it and pinned at
                                ' its left-bottom corner.
                                slushPos.X = (preUniPos.X + 40 + preUniPos.X + 100) / 2
                                slushPos.Y = preUniPos.Y - 40

                                ' For right-hand neighbours in the same row, the two horizontal
                                ' runs meet. With centres (500,1100) and (700,1100), both runs end
                                ' at x=600 and y=1060. The slash is moved from 570 to 600 so it
                                ' sits on the joint, and the second label is skipped at the check
                                ' further down.
                                If uniBlock.Y = preUniBlock.Y And uniBlock.X = preUniBlock.X + 1 Then
                                    slushPos.X = slushPos.X + 30
                                End If
                                AddSlush(slushPos, 2, ReservedLayerKeys.GroupControlWire, Color.Empty)
                                slushPos.Y = slushPos.Y - 5

                                textShape = _sdoPage.Shapes.AddText(slushPos.X, slushPos.Y, "*" & t.ToString, ReservedLayerKeys.GroupControlWire)
                                textShape.TextFontName = SpgDrawingConfig.InformationFontName
                                textShape.TextFontHeight = 18
                                textShape.PinType = SdoShapePinTypes.LeftBottom
                                textShape.Refresh()

                                'Line用の傾斜線
                                shape = _sdoPage.Shapes.AddLine(uniPos.X, uniPos.Y, uniPos.X - 40, uniPos.Y - 40, ReservedLayerKeys.GroupControlWire)
                                shape.LineColor = SpgDrawingConfig.GroupingWire
                                shape.LineWidth = 1
                                Dim p1 As New SdoPoint(uniPos.X - 100, uniPos.Y - 40)
                                If uniBlock.X <> preUniBlock.X + 1 Then
                                    p1.X = p1.X + 10
                                End If
                                shape = _sdoPage.Shapes.AddLine(p1.X, p1.Y, uniPos.X - 40, uniPos.Y - 40, ReservedLayerKeys.GroupControlWire)
                                shape.LineColor = SpgDrawingConfig.GroupingWire
                                shape.LineWidth = 1

                                If Not uniBlock.Y = preUniBlock.Y Or Not uniBlock.X = preUniBlock.X + 1 Then
                                    slushPos.X = (uniPos.X - 40 + uniPos.X - 100) / 2
                                    slushPos.Y = uniPos.Y - 40
                                    AddSlush(slushPos, 2, ReservedLayerKeys.GroupControlWire, Color.Empty)
                                    slushPos.Y = slushPos.Y - 5

                                    textShape = _sdoPage.Shapes.AddText(slushPos.X, slushPos.Y, "*" & t.ToString, ReservedLayerKeys.GroupControlWire)
                                    textShape.TextFontName = SpgDrawingConfig.InformationFontName
                                    textShape.TextFontHeight = 18
                                    textShape.PinType = SdoShapePinTypes.LeftBottom
                                    textShape.Refresh()
                                End If

                            End If
                            ' The previous position is updated on every match, including the
                            ' first, so the next match connects to it.
                            preUniPos = uniPos
                            preUniBlock = uniBlock
                        End If
                    Next i
                Next j
            Next t
        End Sub

        ''' <summary>
        ''' Draws count short diagonal strokes centred on pt. With horizontal, count=2 and pt.X=600,
        ''' the padding is 10 and the first centre is 597.5. The strokes are then centred at 597.5
        ''' and 602.5 and together span 595 to 605.
        ''' </summary>
        Private Sub AddSlush(ByVal pt As SdoPoint, ByVal count As Integer, ByVal layerKey As ReservedLayerKeys, ByVal lineColor As Color,
            Optional horizontal As Boolean = True)
            Dim x, y As Double
            Dim shape As SdoLineShape = Nothing
            Dim slushWidth, slushHeight, padding As Double

            If horizontal Then
                slushHeight = 10 : slushWidth = 5 : padding = slushWidth * count
                x = pt.X - padding / 2 + slushWidth / 2
                y = pt.Y
            Else
                slushHeight = 5 : slushWidth = 10 : padding = slushHeight * count
                x = pt.X
                y = pt.Y - padding / 2 + slushWidth / 2
            End If

            For i As Integer = 0 To count - 1

                If horizontal Then
                    shape = _sdoPage.Shapes.AddLine(x - slushWidth / 2, y - slushHeight / 2, x + slushWidth / 2, y + slushHeight / 2, layerKey)
                    x += slushWidth
                Else
                    shape = _sdoPage.Shapes.AddLine(x - slushWidth / 2, y - slushHeight / 2, x + slushWidth / 2, y + slushHeight / 2, layerKey)
                    y += slushHeight
                End If

                ' Color.Empty means the colour is chosen from the layer. On layers other than the
                ' two listed, the line keeps its default colour.
                If lineColor = Color.Empty Then
                    Select Case layerKey
                        Case ReservedLayerKeys.ControlWiringDecoration
                            shape.LineColor = SpgDrawingConfig.ControlWire
                        Case ReservedLayerKeys.GroupControlWire
                            shape.LineColor = SpgDrawingConfig.GroupingWire
                    End Select
                Else
                    shape.LineColor = lineColor
                End If

                shape.LineWidth = 1
                shape.Refresh()
            Next i
        End Sub

        ''' <summary>
        ''' Returns True when an image shape found at either end of the wire (its first or last
        ''' vertex) is tagged with one of the six controller, timer, gateway or adapter object
        ''' types. It stops at the first end that matches.
        ''' </summary>
        Private Function IsConnectedControler(ByVal wire As ControlWire) As Boolean
            Dim ret As Boolean = False
            Dim shape As SdoShape
            For i As Integer = 0 To 1
                Dim pos As SdoPoint = If(i = 0, wire.Shape.Vertexes.Item(0), wire.Shape.Vertexes.Item(wire.Shape.Vertexes.Count - 1))
                shape = _root.MainWindow.SdoWrapper.SearchSdoShapeEx(SdoPage, pos, ReservedLayerKeys.None, SdoShapeTypes.イメージ, Nothing)

                If shape IsNot Nothing AndAlso shape.Tag IsNot Nothing Then
                    Select Case GetObjectType(shape.Tag)
                        Case ObjectTypeKeys.インテリジェントコントローラ, ObjectTypeKeys.マルチコントローラ,
                            ObjectTypeKeys.システムコントローラ, ObjectTypeKeys.スケジュールタイマー, ObjectTypeKeys.ゲートウェイ, ObjectTypeKeys.通信アダプタ
                            ret = True
                            Exit For
                    End Select
                End If
            Next
            Return ret
        End Function

    End Class

End Namespace
