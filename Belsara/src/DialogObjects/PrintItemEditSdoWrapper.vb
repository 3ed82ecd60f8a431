' Edits a print-item layout on a drawing page ruled into 200-unit square blocks, and passes the
' active page's events on as this class's own events. The background is square paper, BlockCount
' blocks per side, with locked grid lines and an optional centre cross. While shapes are dragged,
' one equipment shape can set a shared offset that moves the whole selection so it sits on a block
' centre; without one, each shape snaps to block centres or a 10-unit step. After a move, the
' block corner is written into the first shape's PrintItemDetail tag, with Y measured from the
' opposite paper edge.
Imports Talvato.SpgGlobalModule
Imports Belsara.DocumentObjects
Imports Belsara.DrawingObjects

Namespace DialogObjects
Friend Class PrintItemEditSdoWrapper
    Inherits SdoWrapperBase

    Public Event ShapeSelected(shape As Belsara.DrawingObjects.SdoShape)
    Public Event ShowPopupMenu(point As System.Drawing.Point)
    Public Event SystemPasted(point As SdoPoint)
    Public Event SystemRemoved()
    Public Event ZoomChanged(sender As Object, e As EventArgs)

    ''' <summary>
    ''' Number of 200-unit blocks along each side of the paper; the default of 10 gives 2000 x 2000
    ''' paper.
    ''' </summary>
    Private _blockCount As Integer = 10
    Public Sub New(root As Root)
        MyBase.New(root)
    End Sub

    Public Property BlockCount() As Integer
        Get
            Return Me._blockCount
        End Get
        Set(value As Integer)
            Me._blockCount = value
            ' Every assignment, even of an unchanged value, calls RefreshDrawArea.
            RefreshDrawArea(Nothing)
        End Set
    End Property

    ''' <summary>
    ''' Both axes use the same BlockCount, so the paper is always square: with the default of 10,
    ''' Width = Height = 2000.
    ''' </summary>
    Protected Overrides Sub InitializeSdoPageBackGround(ByVal page As SdoPage)
        Dim blockXCount As Integer = BlockCount
        Dim blockYCount As Integer = BlockCount
        Dim Width As Double
        Dim Height As Double
        Dim Line As SdoLineShape = Nothing
        Dim ShapeKey As Integer
        Dim ParentSystem As TubingSystem = Nothing

        '%==2012/05/02
        Width = 200 * blockXCount
        Height = 200 * blockYCount
        page.PaperOriginalSize = New Size(Width, Height)
        ' Grid-layer shapes from an earlier call are removed first, so a second build does not add
        ' a second set of lines.
        RemoveShapesByLayerKey(page, Talvato.SpgGlobalModule.ReservedLayerKeys.Grid)
        ' Grid lines take keys upward from Int32.MinValue, one per line added: with 10 blocks that
        ' is 2 centre lines plus 11 vertical and 11 horizontal lines, 24 keys in all.
        ShapeKey = Int32.MinValue

        ' The centre cross is drawn only when PageCenterColor is set: pass 0 is the vertical line
        ' at Width / 2 (x = 1000 by default), and pass 1 is the horizontal line at Height / 2.
        If SpgDrawingConfig.PageCenterColor <> Color.Empty Then '%==2012/05/02
            For i As Integer = 0 To 1
                Line = page.Shapes.Add(SdoShapeTypes.線分, ShapeKey, -1)
                If i = 0 And ParentSystem IsNot Nothing Then
                    ParentSystem.LastGridShape = Line
                End If
                With Line
                    .LayerKey = Talvato.SpgGlobalModule.ReservedLayerKeys.Grid
                    .Closed = False
                    .LineColor = Talvato.SpgGlobalModule.SpgDrawingConfig.PageCenterColor '%==2012/05/02
                    .Vertexes.Clear()
                    If i = 0 Then
                        .Vertexes.Add(New SdoPoint(Width / 2, 0))
                        .Vertexes.Add(New SdoPoint(Width / 2, Height))
                    Else
                        .Vertexes.Add(New SdoPoint(0, Height / 2))
                        .Vertexes.Add(New SdoPoint(Width, Height / 2))
                    End If
                    ' Locking the line's movement keeps the background from being dragged along
                    ' with editable shapes.
                    .MoveLocked = True
                    .ZOrder(1)
                    .Refresh()
                End With
                ShapeKey += 1
            Next
        End If
        '%==
        Dim gridSegment As Integer
        Dim Max As Double
        Dim Value As Double

        ' With j fixed at 0, gridSegment is 200 and every line uses GridColor.
        For j As Integer = 0 To 0
            gridSegment = If(j = 0, 200, 10)

            For i As Integer = 0 To 1
                Max = If(i = 0, Width, Height)

                ' The range includes both ends: with Max = 2000, lines fall at 0, 200, ..., 2000,
                ' eleven per axis, covering both paper edges.
                For Value = 0 To Max Step gridSegment
                    ' And binds tighter than Or, so this reads j = 0 Or (j = 1 And Value Mod 200 >
                    ' 0).
                    If j = 0 Or j = 1 And Value Mod 200 > 0 Then
                        Line = page.Shapes.Add(SdoShapeTypes.線分, ShapeKey, -1)
                        With Line
                            .LayerKey = Talvato.SpgGlobalModule.ReservedLayerKeys.Grid
                            .Closed = False
                            .LineColor = If(j = 0, Talvato.SpgGlobalModule.SpgDrawingConfig.GridColor, Talvato.SpgGlobalModule.SpgDrawingConfig.GridLightColor)
                            .Vertexes.Clear()
                            If i = 0 Then
                                .Vertexes.Add(New SdoPoint(Value, 0))
                                .Vertexes.Add(New SdoPoint(Value, Height))
                            Else
                                .Vertexes.Add(New SdoPoint(0, Value))
                                .Vertexes.Add(New SdoPoint(Width, Value))
                            End If
                            .MoveLocked = True
                            .ZOrder(1)
                            .Refresh()
                        End With
                        ShapeKey += 1
                    End If
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Creates a page in _sdo, binds it to the given control and turns its undo buffering off
    ''' before InitializeSdoPage builds the background.
    ''' </summary>
    Public Overloads Function AddSdoPage(ByVal container As Control) As SdoPage
        Dim page As SdoPage = Nothing
        page = _sdo.Pages.Add()
        page.Tag = Nothing
        page.OwnerContainer = container
        page.UndoBuffers.Enabled = False

        'ページ追加と同時に背景をセットする。
        InitializeSdoPage(page)
        'すべてのレイヤの機能点を非表示
        For Each layer As Belsara.DrawingObjects.SdoLayer In page.Layers
            ' Function points are hidden on every layer that exists after initialisation.
            layer.FunctionPointsVisible = False
        Next

        Return page
    End Function

    ''' <summary>
    ''' A right click raises ShowPopupMenu only in Shape operation mode with the selection action,
    ''' and only when the left button is not held down at the same time.
    ''' </summary>
    Private Sub _sdoActivePage_MouseDown(ByVal sender As Object, ByVal e As Belsara.DrawingObjects.SdoMouseEventArgs) Handles _sdoActivePage.MouseDown
        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.Right
                If _sdoActivePage.OperationMode = SdoOperationModes.Shape And _sdoActivePage.ActionMode = SdoActionModes.選択 Then
                    If (Control.MouseButtons And System.Windows.Forms.MouseButtons.Left) = 0 Then
                        RaiseEvent ShowPopupMenu(e.Location)
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Adding shapes switches the page back to the selection action and raises SystemPasted with
    ''' the corner of the block that holds the pasted shapes.
    ''' </summary>
    Private Sub _sdoActivePage_ShapeAdded(sender As Object, e As SdoShapesEventArgs) Handles _sdoActivePage.ShapeAdded
        _sdoActivePage.ActionMode = SdoActionModes.選択
        Dim region As New SdoRectRegion
        ' Item(0) seeds the bounding box, so the handler expects at least one shape in e.Shapes.
        region = e.Shapes.Item(0).RectRegion
        ' The remaining shapes widen the box to the union of all their rectangles.
        For i As Integer = 1 To e.Shapes.Count - 1
            Dim shape As SdoShape = e.Shapes.Item(i)
            With shape
                If .RectRegion.X1 < region.X1 Then region.X1 = .RectRegion.X1
                If .RectRegion.Y1 < region.Y1 Then region.Y1 = .RectRegion.Y1
                If .RectRegion.X2 > region.X2 Then region.X2 = .RectRegion.X2
                If .RectRegion.Y2 > region.Y2 Then region.Y2 = .RectRegion.Y2
            End With
        Next
        ' The block is looked up from the box's (X1, Y2) corner.
        Dim block As SdoRectangle = GetBlockRect(New SdoPoint(region.X1, region.Y2))
        '-- ブロック単位でサーチエリアを取得
        RaiseEvent SystemPasted(New SdoPoint(block.Left, block.Top))

    End Sub
    ''' <summary>
    ''' After a move, the union box of the moved shapes selects a block, and that block's position
    ''' is stored on the first shape's detail.
    ''' </summary>
    Private Sub _sdoActivePage_ShapeMoved(sender As Object, e As SdoShapesEventArgs) Handles _sdoActivePage.ShapeMoved
        Dim region As New SdoRectRegion
        region = e.Shapes.Item(0).RectRegion
        For i As Integer = 1 To e.Shapes.Count - 1
            Dim shape As SdoShape = e.Shapes.Item(i)
            With shape
                If .RectRegion.X1 < region.X1 Then region.X1 = .RectRegion.X1
                If .RectRegion.Y1 < region.Y1 Then region.Y1 = .RectRegion.Y1
                If .RectRegion.X2 > region.X2 Then region.X2 = .RectRegion.X2
                If .RectRegion.Y2 > region.Y2 Then region.Y2 = .RectRegion.Y2
            End With
        Next
        ' The sample point sits 10 units inside the box's (X1, Y2) corner: a box with X1 = 400 and
        ' Y2 = 600 is sampled at (410, 590).
        Dim block As SdoRectangle = GetBlockRect(New SdoPoint(region.X1 + 10, region.Y2 - 10))
        Dim focusedShape As SdoShape = e.Shapes.Item(0)
        Dim detail As PrintItemDetail
        If TypeOf (focusedShape.Tag) Is PrintItemDetail Then
            detail = DirectCast(focusedShape.Tag, PrintItemDetail)
            With detail
                ' X is stored as the block's Left, and Y as paper height minus block Top: with
                ' height 2000 and Top 600, Point.Y is 1400.
                .Point = New SdoPoint(block.Left, _sdoActivePage.PaperSize.Height - block.Top)
            End With
            focusedShape.Tag = detail
        End If

    End Sub
    ''' <summary>
    ''' Runs in two passes. The first pass looks for a 室外機, 室内機 or 氷蓄熱ユニット shape and computes its
    ''' pin's offset from the centre of its 200-unit block. The second pass either shifts every
    ''' shape by that one offset or snaps each shape on its own.
    ''' </summary>
    Private Sub _sdoActivePage_ShapeMoving(ByVal sender As Object, ByVal e As SdoCancelShapesEventArgs) Handles _sdoActivePage.ShapeMoving

        '-- ガス管弁キットのポイントずれ軽減

        Dim blockalignment As Boolean = False
        Dim MovePosition As New SdoPoint
        '室外機、室内機、氷蓄熱ユニットのブロック単位に移動及び上下左右混在の移動で内部図形の位置を補正
        For Each shape As SdoShape In e.Shapes
            Select Case shape.ShapeType
                Case SdoShapeTypes.グループ
                    ' For a group, the first image child of a matching type sets the offset. Exit
                    ' For leaves only the child loop, so a later group or image can still replace
                    ' MovePosition.
                    If shape.ChildShapeKeys.Count > 0 Then
                        Dim cshape As SdoShape
                        For i As Integer = 0 To shape.ChildShapeKeys.Count - 1
                            cshape = Me._sdoActivePage.Shapes(shape.ChildShapeKeys.Item(i))
                            If cshape.ShapeType = SdoShapeTypes.イメージ Then  '%==P80
                                Select Case Talvato.SpgGlobalModule.GetObjectType(cshape.Tag)
                                    Case ObjectTypeKeys.室外機, ObjectTypeKeys.室内機, ObjectTypeKeys.氷蓄熱ユニット  '%==P80
                                        'クリックした時マウスポイントの方は視覚床面中心付近だから配管中心にブロック単位に合わせる
                                        Dim SystemPin As SdoPoint = cshape.Pin
                                        '機器配置の場合、クリック用の四角の前に回転の四角が入っているため翻訳の原点は機器アンカーポイント
                                        MovePosition = New SdoPoint( _
                                                               SystemPin.X - ((CLng(SystemPin.X) \ 200) * 200 + 100), _
                                                               SystemPin.Y - ((CLng(SystemPin.Y) \ 200) * 200 + 100))
                                        ' Worked offset: a pin X of 530 gives 530 \ 200 = 2, and 2
                                        ' * 200 + 100 = 500, so the offset is 30 and the pin lands
                                        ' on 500.
                                        blockalignment = True '%==P80
                                        Exit For
                                    End Select
                                End If
                        Next
                    End If
                Case SdoShapeTypes.イメージ
                    ' Only images whose tag is not a ShapeTagItem are checked here; Exit For at
                    ' this point ends the whole first pass.
                    If TypeOf shape.Tag Is Talvato.SpgGlobalModule.ShapeTagItem = False Then
                        Select Case Talvato.SpgGlobalModule.GetObjectType(shape.Tag)
                            Case ObjectTypeKeys.室外機, ObjectTypeKeys.室内機, ObjectTypeKeys.氷蓄熱ユニット
                                '上下左右移動(クリックした時マウスポイントの方は視覚床面中心付近だから配管中心にブロック単位に合わせる
                                Dim SystemPin As SdoPoint = shape.Pin
                                '機器配置の場合、クリック用の四角の前に回転の四角が入っているため翻訳の原点は機器アンカーポイント
                                MovePosition = New SdoPoint( _
                                                                      SystemPin.X - ((CLng(SystemPin.X) \ 200) * 200 + 100), _
                                                                      SystemPin.Y - ((CLng(SystemPin.Y) \ 200) * 200 + 100))
                                blockalignment = True
                                Exit For
                        End Select
                    End If
                Case Else
            End Select

        Next


        'MovePositionの相対的位置を保つ方法に変更
        For Each shape As SdoShape In e.Shapes

            ' Once an offset is found, every shape moves by the same amount, which keeps their
            ' relative positions, and no shape is snapped on its own.
            If blockalignment = True Then   '%==P80
                shape.Pin = New SdoPoint(shape.Pin.X - MovePosition.X, shape.Pin.Y - MovePosition.Y)
                shape.Refresh()
                Continue For
            End If

            Select Case shape.ShapeType
                Case SdoShapeTypes.イメージ
                    If TypeOf (shape.Tag) Is Talvato.SpgGlobalModule.ShapeTagItem Then
                        ' For ShapeTagItem images, 室外機 and 室内機 go to their block centre, while
                        ' ヘッダー and the valve and kit types go to the nearest multiple of 10.
                        Select Case CType(shape.Tag, ShapeTagItem).ItemType  '%==
                            Case ObjectTypeKeys.室外機, ObjectTypeKeys.室内機
                                shape.Pin = New SdoPoint( _
                                    (CLng(shape.Pin.X) \ 200) * 200 + 100, _
                                    (CLng(shape.Pin.Y) \ 200) * 200 + 100)
                            Case ObjectTypeKeys.ヘッダー
                                ' Math.Round rounds halves to even by default: 1235 gives 123.5,
                                ' which becomes 124 and then 1240, but 1225 gives 122.5, which
                                ' becomes 122 and then 1220.
                                shape.Pin = New SdoPoint( _
                                    Math.Round(shape.Pin.X / 10) * 10, _
                                    Math.Round(shape.Pin.Y / 10) * 10)
                            Case ObjectTypeKeys.トリプル, ObjectTypeKeys.電磁弁, ObjectTypeKeys.ボールバルブ, ObjectTypeKeys.ガス管弁キット
                                shape.Pin = New SdoPoint(Math.Round(shape.Pin.X / 10) * 10, Math.Round(shape.Pin.Y / 10) * 10)
                            ' These types, and any not listed, keep the position the drag gave
                            ' them.
                            Case ObjectTypeKeys.氷蓄熱ユニット, ObjectTypeKeys.分岐菅, ObjectTypeKeys.集合電磁弁, ObjectTypeKeys.HRBox
                            Case Else
                        End Select
                    Else
                        Select Case Talvato.SpgGlobalModule.GetObjectType(shape.Tag)
                            Case ObjectTypeKeys.室外機, ObjectTypeKeys.室内機, ObjectTypeKeys.氷蓄熱ユニット
                                shape.Pin = New SdoPoint( _
                                    (CLng(shape.Pin.X) \ 200) * 200 + 100, _
                                    (CLng(shape.Pin.Y) \ 200) * 200 + 100)

                            Case Else
                                ' Other untyped images snap to the nearest 10 on each axis.
                                shape.Pin = New SdoPoint( _
            Math.Round(shape.Pin.X / 10) * 10, _
            Math.Round(shape.Pin.Y / 10) * 10)

                        End Select
                    End If
                    shape.Refresh()
                ' Lines and text are moved by their pin so that their first vertex lands on a
                ' multiple of 10, rounding half up for positive coordinates: a vertex at X = 1234
                ' gives (1239 \ 10) * 10 = 1230, a shift of 4.
                Case SdoShapeTypes.線分, SdoShapeTypes.テキスト, SdoShapeTypes.テキスト
                    Dim shift As New SdoPoint( _
                        shape.Vertexes.Item(0).X - (CLng(shape.Vertexes.Item(0).X + 5) \ 10) * 10, _
                        shape.Vertexes.Item(0).Y - (CLng(shape.Vertexes.Item(0).Y + 5) \ 10) * 10)
                    shape.Pin = New SdoPoint( _
                        shape.Pin.X - shift.X, _
                        shape.Pin.Y - shift.Y)
                    shape.Refresh()

            End Select
        Next


    End Sub


    ''' <summary>
    ''' Only the first selected shape is passed on; an empty selection raises nothing.
    ''' </summary>
    Private Sub _sdoActivePage_ShapeSelected(sender As Object, e As EventArgs) Handles _sdoActivePage.ShapeSelected
        For Each shape As SdoShape In _sdoActivePage.Selection
            RaiseEvent ShapeSelected(shape)
            Exit For
        Next
    End Sub
    Private Sub _sdoActivePage_ZoomChanged(sender As Object, e As EventArgs) Handles _sdoActivePage.ZoomChanged
        ' The page's own sender and arguments are passed through unchanged.
        RaiseEvent ZoomChanged(sender, e)
    End Sub
End Class
End Namespace
