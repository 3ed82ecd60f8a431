' Wraps the drawing surface of the tubing detail dialog: it builds square pages with a two-level
' grid background and passes mouse, point-search and zoom activity from the active page on to the
' dialog as events. AddSdoPage creates a page, binds it to a control and initializes it.
' BlockCount sets the page size and grid, and changing it redraws the area. Point searches are
' rounded to 10 units, which is the minor grid spacing, so found points fall on grid crossings.
Imports Talvato
Imports Belsara.DrawingObjects
Imports Belsara.DocumentObjects
Imports Belsara.DialogObjects

Namespace DialogObjects
    Partial Friend Class TubingDetailDialogSdoWrapper
        Inherits SdoWrapperBase

        ''' <summary>
        ''' 描画エリアにShapeが選択されることで発生するイベント
        ''' </summary>
        ''' <param name="shape"></param>
        ''' <remarks></remarks>
        Public Event ShapeSelected(ByVal shape As Belsara.DrawingObjects.SdoShape)

        ''' <summary>
        ''' ポップアップメニュー表示時に発生するイベント
        ''' </summary>
        ''' <param name="point"></param>
        ''' <remarks></remarks>
        Public Event ShowPopupMenu(ByVal point As Drawing.Point)

        Public Event SystemPasted(ByVal point As SdoPoint)
        Public Event SystemRemoved()
        Public Event ZoomChanged(ByVal sender As Object, ByVal e As EventArgs)

        Public Sub New(ByVal root As Root)
            MyBase.New(root)
        End Sub

        ''' <summary>
        ''' ブロック数
        ''' </summary>
        ''' <remarks>3階層ごとにこの数だけのブロックができる</remarks>
        Private _blockCount As Integer = 10
        ''' <summary>
        ''' The page is a square whose side is 200 units per block, so this value sets both the page
        ''' size and the number of major grid cells.
        ''' </summary>
        Public Property BlockCount() As Integer
            Get
                Return _blockCount
            End Get
            Set(ByVal value As Integer)
                ' RefreshDrawArea runs on every assignment, even when the value is unchanged.
                _blockCount = value
                RefreshDrawArea(Nothing)
            End Set
        End Property

        ''' <summary>
        ''' Create And initialize SdoPage for this
        ''' </summary>
        ''' <param name="page">SdoPage to be initialized</param>
        ''' <remarks></remarks>
        Protected Overrides Sub InitializeSdoPageBackGround(ByVal page As Belsara.DrawingObjects.SdoPage)

            ' Each block is 200 by 200 units; for example, a BlockCount of 10 gives a 2000 by 2000
            ' page.
            Dim blockXCount As Integer = BlockCount
            Dim blockYCount As Integer = BlockCount

            Dim pageWidth As Double = 200 * blockXCount
            Dim pageHeight As Double = 200 * blockYCount

            Dim l As SdoLineShape = Nothing
            Dim shapeKey As Integer = Integer.MinValue
            Dim s As TubingSystem = Nothing

            page.PaperOriginalSize = New Size(pageWidth, pageHeight)

            ' 罫線の削除
            RemoveShapesByLayerKey(page, ReservedLayerKeys.Grid)

            ' Keys start at Integer.MinValue and go up by one for each line added, so the grid
            ' shapes get distinct keys in the order they are drawn.
            shapeKey = Integer.MinValue
            ' The first pass draws the vertical center line and the second the horizontal one.
            ' Both are skipped, and no key is used, when PageCenterColor is Color.Empty.
            For lv = 0 To 1
                If (SpgDrawingConfig.PageCenterColor <> Color.Empty) Then
                    l = CType(page.Shapes.Add(SdoShapeTypes.線分, shapeKey), SdoLineShape)
                    ' 最後の罫線を記憶
                    If lv = 0 And s IsNot Nothing Then s.LastGridShape = l
                    With l
                        .LayerKey = Talvato.SpgGlobalModule.ReservedLayerKeys.Grid
                        .Closed = False
                        .LineColor = SpgDrawingConfig.PageCenterColor
                        .Vertexes.Clear()
                        If lv = 0 Then
                            .Vertexes.Add(New SdoPoint(pageWidth / 2, 0))
                            .Vertexes.Add(New SdoPoint(pageWidth / 2, pageHeight))
                        Else
                            .Vertexes.Add(New SdoPoint(0, pageHeight / 2))
                            .Vertexes.Add(New SdoPoint(pageWidth, pageHeight / 2))
                        End If
                        .MoveLocked = True
                        .ZOrder(1)
                        .Refresh()
                    End With
                    l = Nothing
                    shapeKey = shapeKey + 1
                End If
            Next

            ' The first pass draws major lines every 200 units in GridColor and the second draws
            ' minor lines every 10 units in GridLightColor. Within each pass, vertical lines come
            ' first, then horizontal lines.
            For sc = 0 To 1
                Dim gridSegment As Integer = If(sc = 0, 200, 10)
                For tc = 0 To 1
                    Dim length As Double = If(tc = 0, pageWidth, pageHeight)
                    ' The range includes length, so lines are drawn on both page edges.
                    For p As Double = 0 To length Step gridSegment
                        ' The minor pass skips multiples of 200 so it does not draw over a major
                        ' line. On a 2000-unit side this gives 11 major lines and 190 minor lines
                        ' per direction.
                        If sc = 0 Or (sc = 1 And p Mod 200 > 0) Then
                            l = CType(page.Shapes.Add(SdoShapeTypes.線分, shapeKey), SdoLineShape)
                            With l
                                .LayerKey = Talvato.SpgGlobalModule.ReservedLayerKeys.Grid
                                .Closed = False
                                .LineColor = If(sc = 0, SpgDrawingConfig.GridColor, SpgDrawingConfig.GridLightColor)
                                .Vertexes.Clear()
                                If tc = 0 Then
                                    .Vertexes.Add(New SdoPoint(p, 0))
                                    .Vertexes.Add(New SdoPoint(p, pageHeight))
                                Else
                                    .Vertexes.Add(New SdoPoint(0, p))
                                    .Vertexes.Add(New SdoPoint(pageWidth, p))
                                End If
                                .MoveLocked = True
                                .ZOrder(1)
                                .Refresh()
                            End With
                            l = Nothing
                            shapeKey = shapeKey + 1
                        End If
                    Next
                Next

            Next

        End Sub

        ''' <summary>
        ''' ページを追加します
        ''' </summary>
        ''' <param name="container">ページの描画されるコンテナ</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Function AddSdoPage(ByVal container As Control) As Belsara.DrawingObjects.SdoPage

            Dim page As Belsara.DrawingObjects.SdoPage = Nothing

            ' The new page comes from the shared drawing object's page collection; Tag is cleared
            ' and the page is bound to the given control before initialization.
            page = _sdo.Pages.Add

            page.Tag = Nothing
            page.OwnerContainer = container

            'ＳＤＯの描画制御
            page.UndoBuffers.Enabled = False
            ' Undo recording is switched off before initialization runs, so undo stays disabled
            ' for the page from then on.
            InitializeSdoPage(page)

            'レイヤ編集のエンドユーザーによる操作を抑止
            For Each layer As Belsara.DrawingObjects.SdoLayer In page.Layers
                layer.FunctionPointsVisible = False
            Next

            Return page

        End Function

        Private Sub _sdoActivePage_MouseDown(ByVal sender As Object, ByVal e As SdoMouseEventArgs) Handles _sdoActivePage.MouseDown

            ' A left click needs no handling here; only a right click can open the menu.
            Select Case e.Button
                Case Windows.Forms.MouseButtons.Left
                Case Windows.Forms.MouseButtons.Right
                    ' The menu opens only in shape operation mode with the selection action
                    ' active, and only while the left button is not held down. This stops it from
                    ' opening in the middle of a left-button drag.
                    If _sdoActivePage.OperationMode = SdoOperationModes.Shape And _
                    _sdoActivePage.ActionMode = SdoActionModes.選択 AndAlso _
                    (Windows.Forms.Control.MouseButtons And Windows.Forms.MouseButtons.Left) = Nothing Then
                        RaiseEvent ShowPopupMenu(e.Location)
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' 配管ポイント検索イベントを処理します
        ''' </summary>
        ''' <param name="e">発生したイベントの情報</param>
        ''' <remarks></remarks>
        Private Sub _sdoActivePage_ShapePointSearching(ByVal sender As Object, ByVal e As SdoPointSearchingEventArgs) Handles _sdoActivePage.ShapePointSearching

            ' Each coordinate is rounded to the nearest multiple of 10, for example 123.4 becomes
            ' 120 and 127 becomes 130. Math.Round uses banker's rounding by default, so a midpoint
            ' such as 25 becomes 20 while 15 becomes 20.
            e.SearchFoundPointDatas.FoundPoint.X = Math.Round(e.SearchFoundPointDatas.FoundPoint.X / 10) * 10
            e.SearchFoundPointDatas.FoundPoint.Y = Math.Round(e.SearchFoundPointDatas.FoundPoint.Y / 10) * 10

        End Sub

        ''' <summary>
        ''' 図面拡大率を変更します
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub _sdoActivePage_ZoomChanged(sender As Object, e As System.EventArgs) Handles _sdoActivePage.ZoomChanged
            ' The zoom change of the active page is raised again unchanged, so the dialog can
            ' subscribe to the wrapper rather than to each page.
            RaiseEvent ZoomChanged(sender, e)
        End Sub
    End Class
End Namespace
