' Builds a block-based drawing page and relays the drawing component's page events as this class's
' own events. The paper size and a two-level grid of locked lines are derived from BlockCount.
' Shapes are held to a 10-unit grid while they are dragged or snapped. When shapes are added or
' moved, their combined bounds are mapped to a block through GetBlockRect. For a moved shape whose
' Tag is a PrintItemDetail, that block position is written back into the item.
Imports Belsara.DrawingObjects
Imports Belsara.DocumentObjects
Imports Talvato.SpgGlobalModule

Namespace DialogObjects
    '--------------------------------------------------------------------------------
    '   Class   :   CommentSettingsSdoWrapper
    '   Purpose :   Version up DrawingObjects
    '=================================================================================
    Friend Class CommentSettingsSdoWrapper : Inherits SdoWrapperBase


#Region " Variables Declaration "
        ' Nothing
#End Region


#Region " Constructors (Do not make another constructor here) "
        '*********************************************************************************
        '   Purpose: Initialize
        '   Inputs:  Root
        '   Outputs: 
        '*********************************************************************************
        Public Sub New(ByVal root As Root)
            MyBase.New(root)
        End Sub
        ''' <summary>
        ''' Raised from the page handlers below: ShapeSelected with the first selected shape,
        ''' ShowPopupMenu on a right click, SystemPasted after shapes are added, and ZoomChanged
        ''' with the page's own sender and arguments.
        ''' </summary>
        Public Event ShapeSelected(ByVal shape As SdoShape)
        Public Event ShowPopupMenu(ByVal point As Point)
        Public Event SystemPasted(ByVal point As SdoPoint)
        Public Event SystemRemoved()
        Public Event ZoomChanged(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region

#Region " Properties "
        ''' <summary>
        ''' Number of 200-unit blocks along each side of the page; the default of 10 gives a 2000 by
        ''' 2000 page.
        ''' </summary>
        Private _blockCount As Integer = 10
        Public Property BlockCount() As Integer
            Get
                Return _blockCount
            End Get
            Set(ByVal value As Integer)
                _blockCount = value
                ' Runs on every assignment, even when the new value equals the old one.
                RefreshDrawArea(Nothing)
            End Set
        End Property

#End Region

#Region " Methods "
#Region "Initialization "
        '*********************************************************************************
        '　Ｄｏ Ａｃｔｉｏｎ
        '　機能：ページの初期化
        '　　　：ページの基本的な定義を実行する
        '　引数：Page		：DrawingObjects.SdoPage
        '　戻値：なし
        '**********************************************************************************
        Protected Overrides Sub InitializeSdoPageBackGround(ByVal page As SdoPage)

            ' The comment preview draws its outlines and labels on layers of its own.
            For Each key As LayerConstants.LayerKeys In [Enum].GetValues(GetType(LayerConstants.LayerKeys))
                ' Only missing layers are added, so running this again does not duplicate layers.
                If page.Layers.Contains(key) = False Then page.Layers.Add(key, key.ToString)
            Next

            ' Set width and height according to the block
            Dim width As Double = 200 * BlockCount
            ' Width and height always come out equal, since both are derived from BlockCount.
            Dim height As Double = 200 * BlockCount
            Dim i2 As Integer = Integer.MinValue             'ＳＤＯシェイプスの直線用オブジェクト
            Dim shape2 As SdoLineShape = Nothing    '表示する直線オブジェクト
            Dim targetSystem As TubingSystem = Nothing

            '---用紙サイズ
            page.PaperOriginalSize = New Size(width, height)

            ' Clearing the grid layer first means a repeated call replaces the grid lines instead
            ' of stacking new ones over old ones.
            RemoveShapesByLayerKey(page, ReservedLayerKeys.Grid)

            i2 = Integer.MinValue
            ' The center cross is drawn only when a center color is configured; Color.Empty turns
            ' it off.
            If SpgDrawingConfig.PageCenterColor <> Color.Empty Then
                For i As Integer = 0 To 1
                    shape2 = CType(page.Shapes.Add(SdoShapeTypes.線分, i2, -1), SdoLineShape)
                    If i = 0 And Not targetSystem Is Nothing Then
                        targetSystem.LastGridShape = shape2
                    End If

                    With shape2
                        .LayerKey = ReservedLayerKeys.Grid
                        .Closed = False
                        .LineColor = SpgDrawingConfig.PageCenterColor
                        .Vertexes.Clear()
                        ' Pass 0 draws the vertical line through width / 2 and pass 1 the
                        ' horizontal line through height / 2; on a 2000 by 2000 page both cross at
                        ' 1000.
                        If i = 0 Then
                            'Vertical
                            .Vertexes.Add(New SdoPoint(width / 2, 0))
                            .Vertexes.Add(New SdoPoint(width / 2, height))
                        Else
                            'Horizon
                            .Vertexes.Add(New SdoPoint(0, height / 2))
                            .Vertexes.Add(New SdoPoint(width, height / 2))
                        End If
                        ' Grid and center lines are move-locked so the user cannot drag them.
                        .MoveLocked = True
                        .ZOrder(1)
                        .Refresh()
                    End With

                    i2 += 1
                Next
            End If

            '各グリッド線を表示する-------------------------------------
            For j As Integer = 0 To 1       '0 = 大線、1 = 小線
                '縦線、横線
                Dim gridSize As Integer = If(j = 0, 200, 10)

                For k As Integer = 0 To 1
                    Dim length As Double = If(k = 0, width, height)
                    ' The range includes length itself, so the far edge of the page also gets a
                    ' line.
                    For i As Double = 0 To length Step gridSize
                        ' Minor lines skip multiples of 200 so they are not drawn over major
                        ' lines. With a 2000-unit side this makes 11 major lines and 190 minor
                        ' lines per direction.
                        If j = 0 Or (j = 1 And i Mod 200 > 0) Then
                            shape2 = CType(page.Shapes.Add(SdoShapeTypes.線分, i2, -1), SdoLineShape)

                            With shape2
                                .LayerKey = ReservedLayerKeys.Grid
                                .Closed = False
                                ' Major lines use GridColor and minor lines use GridLightColor.
                                .LineColor = If(j = 0, SpgDrawingConfig.GridColor, SpgDrawingConfig.GridLightColor)
                                .Vertexes.Clear()
                                If k = 0 Then
                                    '縦線
                                    .Vertexes.Add(New SdoPoint(i, 0))
                                    .Vertexes.Add(New SdoPoint(i, height))
                                Else
                                    '横線
                                    .Vertexes.Add(New SdoPoint(0, i))
                                    .Vertexes.Add(New SdoPoint(width, i))
                                End If
                                .MoveLocked = True
                                .ZOrder(1)
                                .Refresh()
                            End With

                            i2 += 1
                        End If
                    Next i
                Next
            Next

            '------------------------------------------------------------
        End Sub
        Public Overloads Function AddSdoPage(ByVal container As Control) As SdoPage

            Dim newPage As SdoPage = Nothing
            ' Creates the page on the wrapper's drawing object; it is set up here and returned to
            ' the caller.
            newPage = _sdo.Pages.Add()

            newPage.Tag = Nothing

            newPage.OwnerContainer = container
            ' Undo is turned off before InitializeSdoPage runs.
            newPage.UndoBuffers.Enabled = False

            '---ページ初期設定処理
            InitializeSdoPage(newPage)

            '---ファンクションポイント表示OFF
            For Each layer As SdoLayer In newPage.Layers
                ' Function points are hidden on every layer that exists once initialization has
                ' finished.
                layer.FunctionPointsVisible = False
            Next layer

            Return newPage

        End Function
#End Region

#Region "Sdo Event"
        '--------------------------------------------------------------------------------
        '   Do nothing when right clicking an area between shapes.
        '--------------------------------------------------------------------------------
        Private Sub _sdoActivePage_MouseDown(ByVal sender As Object, _
           ByVal e As SdoMouseEventArgs) Handles _sdoActivePage.MouseDown
            Select Case e.Button
                Case MouseButtons.Right
                    ' The popup is offered only in shape operation mode with the selection action
                    ' active.
                    If _sdoActivePage.OperationMode = SdoOperationModes.Shape And _
                       _sdoActivePage.ActionMode = SdoActionModes.選択 Then
                        ' Control.MouseButtons reads the live button state, so no menu is raised
                        ' while the left button is also held down.
                        If (System.Windows.Forms.Control.MouseButtons And MouseButtons.Left) = 0 Then
                            RaiseEvent ShowPopupMenu(e.Location)
                        End If
                    End If

            End Select
        End Sub
        '--------------------------------------------------------------------------------
        '　　　　：枠の追加が終了した時に発生します。枠がそのままになっているのを解消
        '--------------------------------------------------------------------------------
        Private Sub _sdoActivePage_ShapeAdded(ByVal sender As Object, _
                                              ByVal e As SdoShapesEventArgs) Handles _sdoActivePage.ShapeAdded

            ' Puts the page back into selection mode as soon as the add finishes.
            _sdoActivePage.ActionMode = SdoActionModes.選択

            '---枠内がブロックの位置にどうかは、左上、右上（左下、右上）座標で判断する

            '---シェイプの四隅の座標を取得する
            Dim shapeR As New SdoRectRegion
            ' Starts from the first shape's bounds, so the event must carry at least one shape.
            ' The loop then lowers X1/Y1 and raises X2/Y2 until the region encloses every added
            ' shape.
            shapeR = e.Shapes(0).RectRegion

            For i As Integer = 1 To e.Shapes.Count - 1
                With CType(e.Shapes(i), SdoShape)
                    If .RectRegion.X1 < shapeR.X1 Then shapeR.X1 = .RectRegion.X1
                    If .RectRegion.Y1 < shapeR.Y1 Then shapeR.Y1 = .RectRegion.Y1
                    If .RectRegion.X2 > shapeR.X2 Then shapeR.X2 = .RectRegion.X2
                    If .RectRegion.Y2 > shapeR.Y2 Then shapeR.Y2 = .RectRegion.Y2
                End With
            Next i


            ' The block is looked up at the region's (X1, Y2) corner. SystemPasted reports that
            ' block's left/top, not the shapes' own position.
            Dim newBlockRect As SdoRectangle = GetBlockRect(New SdoPoint(shapeR.X1, shapeR.Y2))

            RaiseEvent SystemPasted(New SdoPoint(newBlockRect.Left, newBlockRect.Top))

        End Sub
        '--------------------------------------------------------------------------------
        '　　　　：シェイプの移動終了時に発生するイベント
        '--------------------------------------------------------------------------------
        Private Sub _sdoActivePage_ShapeMoved(ByVal sender As Object, _
                                              ByVal e As SdoShapesEventArgs) Handles _sdoActivePage.ShapeMoved

            Dim shapeR As New SdoRectRegion                 'シェイプの座標
            Dim shape As SdoShape

            '---シェイプの四隅の座標を取得する
            shapeR = e.Shapes(0).RectRegion
            For i As Integer = 1 To e.Shapes.Count - 1
                With CType(e.Shapes(i), SdoShape)
                    If .RectRegion.X1 < shapeR.X1 Then shapeR.X1 = .RectRegion.X1
                    If .RectRegion.Y1 < shapeR.Y1 Then shapeR.Y1 = .RectRegion.Y1
                    If .RectRegion.X2 > shapeR.X2 Then shapeR.X2 = .RectRegion.X2
                    If .RectRegion.Y2 > shapeR.Y2 Then shapeR.Y2 = .RectRegion.Y2
                End With
            Next i

            ' Probing 10 units inside the (X1, Y2) corner, rather than at it as ShapeAdded does,
            ' keeps the probe point within the shapes' bounds.
            Dim newBlockRect As SdoRectangle = GetBlockRect(New SdoPoint(shapeR.X1 + 10, shapeR.Y2 - 10))

            shape = e.Shapes(0)

            ' Only the first moved shape's Tag is updated, and only when it holds a
            ' PrintItemDetail.
            If TypeOf shape.Tag Is PrintItemDetail Then
                Dim label As PrintItemDetail = CType(shape.Tag, PrintItemDetail)
                ' Y is stored as PaperSize.Height minus the block top, measured from the opposite
                ' edge: with a height of 2000 and a top of 400, Point.Y becomes 1600.
                label.Point = New SdoPoint(newBlockRect.Left, _sdoActivePage.PaperSize.Height - newBlockRect.Top)
                shape.Tag = label
            End If
        End Sub

        '--------------------------------------------------------------------------------
        '　　　　：コメント選択時に発生します
        '--------------------------------------------------------------------------------
        Private Sub _sdoActivePage_ShapeSelected(ByVal sender As Object, _
                                                 ByVal e As System.EventArgs) Handles _sdoActivePage.ShapeSelected
            Dim shape As SdoShape
            For Each shape In _sdoActivePage.Selection
                RaiseEvent ShapeSelected(shape)
                ' Exit For limits the event to the first shape in the selection, even when several
                ' shapes are selected.
                Exit For
            Next shape
        End Sub
        '--------------------------------------------------------------------------------
        '   Evnet ShapeMoving
        '--------------------------------------------------------------------------------
        Private Sub _sdoActivePage_ShapeMoving(ByVal sender As Object, ByVal e As SdoCancelShapesEventArgs) Handles _sdoActivePage.ShapeMoving

            For Each singleShape As SdoShape In e.Shapes
                ' Snaps each pin to the nearest multiple of 10. For a pin of (123, 47),
                ' (123+5)\10*10 is 120 and (47+5)\10*10 is 50, so the offsets are 3 and -3.
                ' Subtracting these offsets leaves the pin at (120, 50).
                Dim top_left As New SdoPoint(singleShape.Pin.X - ((singleShape.Pin.X + 5) \ 10) * 10, _
                        singleShape.Pin.Y - ((singleShape.Pin.Y + 5) \ 10) * 10)
                singleShape.Pin = New SdoPoint(singleShape.Pin.X - top_left.X, singleShape.Pin.Y - top_left.Y)
                singleShape.Refresh()
            Next
        End Sub

        '--------------------------------------------------------------------------------
        '   Event ShapePointSearching
        '--------------------------------------------------------------------------------
        Private Sub _sdoActivePage_ShapePointSearching(ByVal sender As Object, ByVal e As SdoPointSearchingEventArgs) Handles _sdoActivePage.ShapePointSearching
            ' Found points are rounded to multiples of 10 with Math.Round, whose default midpoint
            ' rule rounds to even: 25 becomes 20 and 35 becomes 40. This differs from the +5
            ' rounding used while a shape is moving.
            e.SearchFoundPointDatas.FoundPoint.X = Math.Round(e.SearchFoundPointDatas.FoundPoint.X / 10) * 10
            e.SearchFoundPointDatas.FoundPoint.Y = Math.Round(e.SearchFoundPointDatas.FoundPoint.Y / 10) * 10
        End Sub

        '--------------------------------------------------------------------------------
        '　　　　：ズームが変更された時に発生します
        '--------------------------------------------------------------------------------
        Private Sub _sdoActivePage_ZoomChanged(ByVal sender As Object, _
                                               ByVal e As EventArgs) Handles _sdoActivePage.ZoomChanged
            ' Passes the page's sender and arguments through unchanged.
            RaiseEvent ZoomChanged(sender, e)
        End Sub

#End Region

#End Region

    End Class

End Namespace
