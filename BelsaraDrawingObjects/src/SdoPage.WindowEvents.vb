' Turns mouse, focus, scroll-bar, resize and timer events from the page's editing window into
' drawing actions, then handles XML loading and saving, z-order selection cycling, polyline and
' spline vertex editing, and finishing a shape being drawn. Each press runs in three steps.
' MouseDown records the button, the world location and the operation and action modes. MouseMove
' and MouseUp dispatch on those saved values. MouseUp then resets the press flags. In selection
' mode the press work runs late: on the first drag move, or on release if there was no drag. Hand
' scrolling, area zoom and auto-scroll keep their own state in fields that these handlers share,
' so the flags must be set and cleared in the order the handlers use.
#Region "Imports"

Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml
Imports Belsara.DrawingObjects.Utilitys

#End Region

Partial Public Class SdoPage
    Inherits BaseCollections.DataCountKeyObjectItemBase(Of SdoPages, SdoPage)

#Region "部品ページ図形位置修正共有メソッド"
    ''' <summary>
    ''' Aligns every other page in the owner collection with the given starting point. It moves all
    ''' of a page's shapes by the offset between the point and the centre of that page's first
    ''' starting-point shape. For example, point (10,5) and centre (7,9) give an offset of (3,-4).
    ''' The startingPoint argument is only read here.
    ''' </summary>
    Protected Sub MoveStartingPoint(ByVal startingPointPageKey As Integer, ByRef startingPoint As SdoPoint)
        For Each parentPage As SdoPage In _ownerCollection
            ' The page whose key matches is the source of the point and is left unmoved.
            If parentPage.Key <> startingPointPageKey Then
                ' Pages without a starting-point shape are skipped, and only the first key is used
                ' when there are several.
                If parentPage.Shapes.StartingPointShapeKeys.Count <> 0 Then
                    Dim startingPointShapeKey As SdoShapeKeys = parentPage.Shapes.StartingPointShapeKeys(0)
                    Dim parentStartingPointShapeCenterPoint As SdoPoint = parentPage.Shapes(startingPointShapeKey).Center
                    ' No offset is applied when the centre already equals the point.
                    If Not (startingPoint.Identical(parentStartingPointShapeCenterPoint)) Then
                        parentPage.Shapes.MoveOffset(startingPoint.X - parentStartingPointShapeCenterPoint.X, startingPoint.Y - parentStartingPointShapeCenterPoint.Y)
                    End If
                End If
            End If
        Next
    End Sub

#End Region

#Region "ページ編集ウィンドウイベントハンドラ"

    ''' <summary>
    ''' ページ編集ウィンドウコンテナ　リサイズイベント
    ''' </summary>
    ''' <param name="sender">イベント元オブジェクト</param>
    ''' <param name="e">イベントパラメータ</param>
    Private Sub _ownerContainer_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles _ownerContainer.Resize
        ' Only the active page reacts, even though every page's handler receives the container's
        ' resize.
        If _ownerCollection.ActiveItem Is Me Then
            ' A zero width or height skips the whole update, so the window is never resized to an
            ' empty area.
            If _ownerContainer.ClientRectangle.Size.Width <> 0 Then
                If _ownerContainer.ClientRectangle.Size.Height <> 0 Then
                    ' The window is resized first, then the view scale is recomputed at the
                    ' current zoom for the new size, then the scroll bars are adjusted to it, then
                    ' the page redraws and listeners are notified.
                    ResizeWindow(_ownerContainer.ClientRectangle.Location, _ownerContainer.ClientRectangle.Size)
                    RefreshViewScale(_zoom)
                    AdjustScrollBarPos()
                    Draw()
                    RaiseEvent Resize(Me, New EventArgs())
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' ページ編集ウィンドウピクチャーボックス　フォーカス取得
    ''' </summary>
    ''' <param name="sender">イベント元オブジェクト</param>
    ''' <param name="e">イベントパラメータ</param>
    Private Sub _windowPictureBox_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles _windowPictureBox.GotFocus
        ' This flag is read by MouseEnter, MouseMove and the auto-scroll timer.
        WindowPictureBoxFocus = True
        RaiseEvent WindowClientGotFocus(Me, New EventArgs())
    End Sub


    ''' <summary>
    ''' ページ編集ウィンドウピクチャーボックス　フォーカス消失
    ''' </summary>
    ''' <param name="sender">イベント元オブジェクト</param>
    ''' <param name="e">イベントパラメータ</param>
    Private Sub _windowPictureBox_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles _windowPictureBox.LostFocus
        WindowPictureBoxFocus = False
        RaiseEvent WindowClientLostFocus(Me, New EventArgs())
    End Sub

    ''' <summary>
    ''' ポインタがコントロールに入ったときに発生
    ''' </summary>
    ''' <param name="sender">イベント元オブジェクト</param>
    ''' <param name="e">イベントパラメータ</param>
    Private Sub _windowPictureBox_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles _windowPictureBox.MouseEnter
        ' When _windowEnterFocus is set, focus follows the pointer onto the drawing surface.
        If _windowEnterFocus Then
            If Not WindowPictureBoxFocus Then
                _windowPictureBox.Select()
            End If
        End If
    End Sub

    ''' <summary>
    ''' ペイント
    ''' </summary>
    ''' <param name="sender">イベント元オブジェクト</param>
    ''' <param name="e">イベントパラメータ</param>
    Private Sub _windowPictureBox_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles _windowPictureBox.Paint
        With Me
            ' Copies the image held by _windowGraphics onto the control at the origin, at its own
            ' size and without scaling.
            e.Graphics.DrawImage(._windowGraphics.Image, 0, 0, ._windowGraphics.Image.Width, ._windowGraphics.Image.Height)
        End With
    End Sub

    ''' <summary>
    ''' 水平スクロールバー　フォーカス取得
    ''' </summary>
    ''' <param name="sender">イベント元オブジェクト</param>
    ''' <param name="e">イベントパラメータ</param>
    Private Sub _windowHScrollBar_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles _windowHScrollBar.GotFocus
        ' Focus is handed straight back to the picture box, so keyboard input stays with the
        ' drawing surface.
        _windowPictureBox.Select()
    End Sub

    ''' <summary>
    ''' 水平スクロールバー　値変更
    ''' </summary>
    ''' <param name="sender">イベント元オブジェクト</param>
    ''' <param name="e">イベントパラメータ</param>
    Private Sub _windowHScrollBar_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _windowHScrollBar.ValueChanged
        Dim scrollBar As HScrollBar = CType(sender, HScrollBar)
        ' A non-empty Tag suppresses the scroll update, and a Tag of Nothing has length 0. This
        ' lets the value be changed without scrolling the view.
        If Len(scrollBar.Tag) = 0 Then
            SetWindowHScrollBarScroll(scrollBar, scrollBar.Value)
        End If
    End Sub

    ''' <summary>
    ''' 水平スクロールバー　スクロール
    ''' </summary>
    ''' <param name="sender">イベント元オブジェクト</param>
    ''' <param name="e">イベントパラメータ</param>
    Private Sub _windowHScrollBar_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles _windowHScrollBar.Scroll
        ' PageScroll is raised for every scroll message, including suppressed ones, and reports
        ' whether this is the final EndScroll.
        RaiseEvent PageScroll(Me, New SdoPageScrollEventArgs(e.Type = ScrollEventType.EndScroll))
        Dim scrollBar As HScrollBar = CType(sender, HScrollBar)
        If Len(scrollBar.Tag) = 0 Then
            ' Scroll fires before the bar commits e.NewValue, so the view follows the thumb
            ' immediately. It is skipped when the value would not change.
            If scrollBar.Value <> e.NewValue Then
                SetWindowHScrollBarScroll(scrollBar, e.NewValue)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 垂直スクロールバー　フォーカス取得
    ''' </summary>
    ''' <param name="sender">イベント元オブジェクト</param>
    ''' <param name="e">イベントパラメータ</param>
    Private Sub _windowVScrollBar_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles _windowVScrollBar.GotFocus
        _windowPictureBox.Select()
    End Sub

    ''' <summary>
    ''' 垂直スクロールバー　値変更
    ''' </summary>
    ''' <param name="sender">イベント元オブジェクト</param>
    ''' <param name="e">イベントパラメータ</param>
    Private Sub _windowVScrollBar_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _windowVScrollBar.ValueChanged
        Dim scrollBar As VScrollBar = CType(sender, VScrollBar)
        ' This uses the same Tag suppression as the horizontal bar.
        If Len(scrollBar.Tag) = 0 Then
            SetWindowVScrollBarScroll(scrollBar, scrollBar.Value)
        End If
    End Sub

    ''' <summary>
    ''' 垂直スクロールバー　スクロール
    ''' </summary>
    ''' <param name="sender">イベント元オブジェクト</param>
    ''' <param name="e">イベントパラメータ</param>
    Private Sub _windowVScrollBar_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles _windowVScrollBar.Scroll
        ' This mirrors the horizontal Scroll handler: notify first, then apply e.NewValue unless
        ' Tag suppresses it or the value is unchanged.
        RaiseEvent PageScroll(Me, New SdoPageScrollEventArgs(e.Type = ScrollEventType.EndScroll))

        Dim scrollBar As VScrollBar = CType(sender, VScrollBar)
        If Len(scrollBar.Tag) = 0 Then
            If scrollBar.Value <> e.NewValue Then
                SetWindowVScrollBarScroll(scrollBar, e.NewValue)
            End If
        End If
    End Sub

#End Region

#Region "自動スクロールタイマータスク"

    ''' <summary>
    ''' 自動スクロールタイマーのタイム到達処理
    ''' </summary>
    ''' <param name="eventSender">イベント発生元オブジェクト</param>
    ''' <param name="eventArgs">イベントパラメータ</param>
    Private Sub _autoScrollTimer_Tick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles _autoScrollTimer.Tick
        ' Auto-scroll runs only while AutoScroll is set and the picture box has focus. MouseDown
        ' sets AutoScroll in selection mode, and MouseUp, double click and area zoom clear it.
        If AutoScroll Then
            If WindowPictureBoxFocus Then
                ' The pointer can lie outside the client area during a drag, and each tick scrolls
                ' toward the edge it has passed.
                Dim windowPos As Point = _windowPictureBox.PointToClient(Control.MousePosition)

                Dim scrollPosX As Integer
                Dim scrollPosY As Integer
                With _windowHScrollBar
                    ' A hidden bar leaves that axis alone.
                    If .Visible Then
                        scrollPosX = .Value
                        ' Past the right edge, the view scrolls forward by SmallChange, but only
                        ' while Value + LargeChange is below Maximum. It is then clamped to
                        ' Maximum - LargeChange. For example, Maximum 100, LargeChange 20,
                        ' SmallChange 5 and Value 78 give 83, which clamps to 80.
                        If windowPos.X > _windowPictureBox.ClientSize.Width Then
                            If scrollPosX + .LargeChange < .Maximum Then
                                scrollPosX += _windowHScrollBar.SmallChange
                                If scrollPosX + .LargeChange > .Maximum Then
                                    scrollPosX = .Maximum - .LargeChange
                                End If
                            End If
                        ElseIf windowPos.X <= 0 Then
                            If scrollPosX > .Minimum Then
                                scrollPosX -= .SmallChange
                                If scrollPosX < .Minimum Then
                                    scrollPosX = .Minimum
                                End If
                            End If
                        End If
                        ' Value is assigned only when it changed. The assignment raises
                        ' ValueChanged, which performs the actual view scroll.
                        If scrollPosX <> .Value Then
                            .Value = scrollPosX
                        End If
                    End If
                End With

                ' The vertical axis uses the same rules, with Y and the client height.
                With _windowVScrollBar
                    If .Visible Then
                        scrollPosY = .Value
                        If windowPos.Y > _windowPictureBox.ClientSize.Height Then
                            If scrollPosY + .LargeChange < .Maximum Then
                                scrollPosY += .SmallChange
                                If scrollPosY + .LargeChange > .Maximum Then
                                    scrollPosY = .Maximum - .LargeChange
                                End If
                            End If
                        ElseIf windowPos.Y <= 0 Then
                            If scrollPosY > .Minimum Then
                                scrollPosY -= .SmallChange
                                If scrollPosY < .Minimum Then
                                    scrollPosY = .Minimum
                                End If
                            End If
                        End If
                        If scrollPosY <> .Value Then
                            .Value = scrollPosY
                        End If
                    End If
                End With
            End If
        End If

    End Sub

#End Region

#Region "レイヤーコレクション操作イベントハンドラ"

    Private Sub _layers_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles _layers.Changed
        ' If the active layer no longer exists, the page falls back to key -1 and reports the
        ' change.
        If Not _layers.Contains(_activeLayerKey) Then
            _activeLayerKey = -1
            OnActiveLayerChanged(New EventArgs)
        End If

        Dim changeStatus As Boolean = False
        ' The loop runs backwards, so RemoveAt does not shift entries that have not been checked
        ' yet.
        For i As Integer = _activeRegionFindLayerKeys.Count - 1 To 0 Step -1
            If Not _layers.Contains(_activeRegionFindLayerKeys(i)) Then
                _activeRegionFindLayerKeys.RemoveAt(i)
                changeStatus = True
            End If
        Next
        ' The change event is raised once, and only when at least one key was removed.
        If changeStatus Then
            OnActiveRegionFindLayersChanged(New EventArgs)
        End If
    End Sub


#End Region

    ''' <summary>
    ''' 選択モードでのマウス押下処理
    ''' </summary>
    ''' <remarks>
    ''' Runs once per press: on the first move of a drag (isMouseUp False) or, without a drag, on
    ''' the release (isMouseUp True). A handle of a selected shape is taken first. Otherwise the
    ''' top-most hit is taken; without Ctrl or Shift it replaces the selection unless it is already
    ''' selected (a drag then moves the whole selection; a plain click selects it alone). With Ctrl
    ''' or Shift a click adds the hit or, when it is selected, removes it. A press on empty space
    ''' clears the selection (unless Ctrl or Shift is held) and leaves _mouseDownShape Nothing, so
    ''' the release selects by rectangle.
    ''' </remarks>
    Protected Sub ActionMouseDownSelection(ByVal e As MouseEventArgs, ByVal isMouseUp As Boolean)
        ' Either Ctrl or Shift turns the press into an additive selection.
        Dim addSelect As Boolean = (Control.ModifierKeys And (Keys.Control Or Keys.Shift)) <> Keys.None
        ' This uses the press location recorded in MouseDown, which was taken from the last move
        ' position rather than from e.
        Dim location As SdoPoint = _actionMouseDownLocation

        ' This flag lets MouseMove start moving the selection. MouseUp clears it.
        _actionSelectionMouseDownd = True
        ' The press state is cleared first, so a miss leaves no stale shape or handle from an
        ' earlier press.
        _mouseDownShape = Nothing
        _mouseDownShapeEditHandle = New SdoShapeEditHandle(SdoShapeEditHandleTypes.None)
        _mouseDownShapeFunctionPointIndex = -1

        '選択中の図形の編集ハンドル
        If Not addSelect Then
            Dim handle As New SdoShapeEditHandle(SdoShapeEditHandleTypes.None)
            Dim handleShape As SdoShape = _selection.SearchEditHandle(location, handle)
            If handleShape IsNot Nothing Then
                _mouseDownShape = handleShape
                _mouseDownShapeEditHandle = handle
                If handle.FunctionPointStatus Then
                    ' Records which function point sits under the handle. The index stays -1 if no
                    ' point matches exactly.
                    For index As Integer = 0 To handleShape.FunctionPoints.Count - 1
                        If handleShape.FunctionPoints.Item(index).Location.Identical(handle.Point) Then
                            _mouseDownShapeFunctionPointIndex = index
                            Exit For
                        End If
                    Next
                End If
                ' A handle hit wins over any shape beneath it, and the selection is left
                ' unchanged.
                Exit Sub
            End If
        End If

        '図形のヒットテスト
        Dim lenW As Double = _screenGraphics.GetWorldWidth(SdoConstants.HitTestShapeMarginPixel)
        Dim lenH As Double = Math.Abs(_screenGraphics.GetWorldHeight(SdoConstants.HitTestShapeMarginPixel))
        _mouseDownHitTestRect = New SdoRectRegion(location.X - lenW, location.Y - lenH, location.X + lenW, location.Y + lenH)
        ' The hit list is kept in _mouseDownHitShapes so the z-order methods below can cycle
        ' through it later.
        _mouseDownHitShapes = _shapes.HitTestShapes(_mouseDownHitTestRect, False)

        Dim hitShape As SdoShape = Nothing
        ' A hit whose top parent is already selected is preferred. Pressing on a selected shape
        ' that overlaps others therefore keeps the current selection, for dragging.
        For Each shape As SdoShape In _mouseDownHitShapes
            If _selection.Contains(shape.TopParent) Then
                hitShape = shape.TopParent
                Exit For
            End If
        Next
        ' Otherwise the first hit is taken, promoted to its top parent, so groups are always
        ' selected as a whole.
        If hitShape Is Nothing AndAlso _mouseDownHitShapes.Count > 0 Then
            hitShape = _mouseDownHitShapes.Item(0).TopParent
        End If

        If hitShape Is Nothing Then
            ' An empty-space press clears the selection only without a modifier and only when
            ' something is selected, which avoids a needless redraw and event.
            If Not addSelect AndAlso _selection.Count > 0 Then
                _selection.Clear()
                Draw()
                OnShapeSelected(New EventArgs())
            End If
            Exit Sub
        End If

        If addSelect Then
            If _selection.Contains(hitShape) Then
                ' With a modifier, a selected hit is removed only on release. A modifier-drag of a
                ' selected shape therefore does not drop it first.
                If isMouseUp Then
                    _selection.Remove(hitShape)
                End If
            Else
                hitShape.Select()
            End If
        ElseIf Not _selection.Contains(hitShape) OrElse (isMouseUp AndAlso _selection.Count > 1) Then
            _selection.Clear()
            hitShape.Select()
        End If
        ' The hit is recorded even after a modifier-click removed it, so MouseUp calls
        ' ActionMouseUpSelection rather than rectangle selection.
        _mouseDownShape = hitShape
        Draw()
        OnShapeSelected(New EventArgs())
    End Sub

#Region "ページ図形データからのXMLデータロード"
    Public Overrides Sub LoadXml(ByVal parent As XmlElement)
        ' Passes a Nothing format provider to the full overload.
        LoadXml(parent, CType(Nothing, IFormatProvider))
    End Sub

    ''' <summary>
    ''' Reads what AppendXml writes. Missing grid attributes keep the current values.
    ''' </summary>
    Public Overloads Sub LoadXml(ByVal parent As XmlElement, ByVal provider As IFormatProvider)
        ' Base-class data is loaded before the page's own attributes.
        MyBase.LoadXml(parent)
        _lineWidthDraw = XmlTools.GetAttributeValueBoolean(parent, "LineWidthDraw")
        _lineWidthEdgeDraw = XmlTools.GetAttributeValueBoolean(parent, "LineWidthEdgeDraw")
        ' The stored paper key is cast to SdoPaperKeys and looked up in the shared paper table,
        ' which holds the values AppendXml writes from _paper.Key.
        _paper = SdoConstants.Papers.Item(CType(XmlTools.GetAttributeValueInteger(parent, "PaperKey"), SdoPaperKeys))
        ' Orientation and scale fall back to their current values when the attribute is absent.
        _paperOrientation = CType(XmlTools.GetAttributeValue(parent, "PaperOrientation", CInt(_paperOrientation)), SdoPaperOrientations)
        _paperScale = XmlTools.GetAttributeValue(parent, "PaperScale", _paperScale, provider)
        _paperOriginalSize = New Size(XmlTools.GetAttributeValueInteger(parent, "PaperOriginalWidth"), XmlTools.GetAttributeValueInteger(parent, "PaperOriginalHeight"))
        _paperVisible = XmlTools.GetAttributeValueBoolean(parent, "PaperVisible")
        _gridVisible = XmlTools.GetAttributeValue(parent, "GridVisible", _gridVisible)
        _gridHorizonInterval = XmlTools.GetAttributeValue(parent, "GridHorizonInterval", _gridHorizonInterval, provider)
        _gridVerticalInterval = XmlTools.GetAttributeValue(parent, "GridVerticalInterval", _gridVerticalInterval, provider)
        _gridLineColor = XmlTools.GetAttributeValue(parent, "GridLineColor", _gridLineColor)
        _gridLineStyle = CType(XmlTools.GetAttributeValue(parent, "GridLineStyle", CInt(_gridLineStyle)), Drawing2D.DashStyle)
        _gridLineWidth = XmlTools.GetAttributeValue(parent, "GridLineWidth", _gridLineWidth, provider)
        ' Layers are replaced only when a Layers element exists, and otherwise stay as they are.
        ' Layers load before shapes.
        If XmlTools.ContainsChildElement(parent, "Layers") Then
            _layers.LoadXml(XmlTools.GetChildElement(parent, "Layers"))
        End If
        ' AppendXml omits Shapes for an empty page, so a missing element empties the shape
        ' collection rather than keeping the old shapes.
        If XmlTools.ContainsChildElement(parent, "Shapes") Then
            _shapes.LoadXml(XmlTools.GetChildElement(parent, "Shapes"), provider)
        Else
            _shapes.Clear()
        End If
    End Sub

#End Region

#Region "ページ図形データのXML変換データ追加"

    ''' <summary>
    ''' Writes the attribute names that LoadXml reads. The grid attributes take an extra True
    ''' argument.
    ''' </summary>
    Public Overrides Sub AppendXml(ByVal parent As XmlElement)
        MyBase.AppendXml(parent)
        XmlTools.AppendAttribute(parent, "LineWidthDraw", _lineWidthDraw)
        XmlTools.AppendAttribute(parent, "LineWidthEdgeDraw", _lineWidthEdgeDraw)
        XmlTools.AppendAttribute(parent, "PaperKey", CInt(_paper.Key))
        XmlTools.AppendAttribute(parent, "PaperOrientation", CInt(_paperOrientation))
        XmlTools.AppendAttribute(parent, "PaperScale", _paperScale)
        XmlTools.AppendAttribute(parent, "PaperOriginalWidth", _paperOriginalSize.Width)
        XmlTools.AppendAttribute(parent, "PaperOriginalHeight", _paperOriginalSize.Height)
        XmlTools.AppendAttribute(parent, "PaperVisible", _paperVisible)
        XmlTools.AppendAttribute(parent, "GridVisible", _gridVisible, True)
        XmlTools.AppendAttribute(parent, "GridHorizonInterval", _gridHorizonInterval, True)
        XmlTools.AppendAttribute(parent, "GridVerticalInterval", _gridVerticalInterval, True)
        XmlTools.AppendAttribute(parent, "GridLineColor", _gridLineColor, True)
        XmlTools.AppendAttribute(parent, "GridLineStyle", CInt(_gridLineStyle), True)
        XmlTools.AppendAttribute(parent, "GridLineWidth", _gridLineWidth, True)
        ' Child elements are written only for non-empty collections. For shapes, LoadXml treats a
        ' missing element as empty.
        If _layers.Count <> 0 Then
            _layers.AppendXml(XmlTools.AppendElement(parent, "Layers"))
        End If
        If _shapes.Count <> 0 Then
            _shapes.AppendXml(XmlTools.AppendElement(parent, "Shapes"))
        End If
    End Sub

#End Region

#Region "マウスダウン"

    ''' <summary>
    ''' マウスボタン押下　イベントハンドラ
    ''' </summary>
    ''' <param name="sender">イベント元オブジェクト</param>
    ''' <param name="e">イベントパラメータ</param>
    Private Sub _windowPictureBox_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _windowPictureBox.MouseDown
        ' The pixel location is converted to world coordinates once, and later handlers compare
        ' against it.
        Dim mouseDownLocation As SdoPoint = _screenGraphics.GetWorldPoint(e.Location)

        ' The modes at press time are kept apart from the live modes, because the live modes can
        ' change before release. EditPolylineOrSplinePoint later rewrites
        ' _actionModeOfMouseDownTime.
        _operationModeOfMouseDownTime = _operationMode
        _actionModeOfMouseDownTime = _actionMode
        ' ActionMouseDownInputShape sets this after finishing a shape with the right button.
        ' MouseUp then keeps the drawing mode instead of returning to selection.
        _actionModeContinue = False

        _mouseDownButton = e.Button
        _mouseDownLocation = mouseDownLocation
        _mouseDownShape = Nothing
        _mouseDownHitShapes = Nothing

        ' The middle button always pans, and so does the left button in HandScroll mode. The
        ' cursor is saved for MouseUp, and the handler returns before MouseDown is raised, so
        ' listeners never see pan presses.
        If (e.Button = MouseButtons.Middle) OrElse (_operationMode = SdoOperationModes.HandScroll AndAlso e.Button = MouseButtons.Left) Then
            _handScrolling = True
            _actionMouseSaveCursor = _windowPictureBox.Cursor
            _windowPictureBox.Cursor = SdoConstants.HandCloseCursor
            Return
        End If

        RaiseEvent MouseDown(sender, New SdoMouseEventArgs(e, mouseDownLocation))

        Select Case _operationMode
            Case SdoOperationModes.Shape
                ' Press state is cleared only when no shape is being drawn, because an active
                ' input shape keeps its press data across clicks.
                If _activeActionShape Is Nothing Then
                    _mouseDownShape = Nothing
                    _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.None
                    _mouseDownShapeFunctionPointIndex = -1
                End If

                _actionMouseDownButton = _mouseDownButton
                ' Action routines work from the last move location rather than e.Location.
                _actionMouseDownLocation = _actionMouseMoveLocation

                Select Case _actionMode
                    Case SdoActionModes.選択
                        ' Turns on the timer-driven scrolling that lets a drag reach beyond the
                        ' window edges.
                        AutoScroll = True
                    Case SdoActionModes.折線, SdoActionModes.長方形の線分, SdoActionModes.長方形, SdoActionModes.円, SdoActionModes.楕円, SdoActionModes.円弧, SdoActionModes.ポリライン, SdoActionModes.直角ポリライン, SdoActionModes.スプライン, SdoActionModes.図面基準点, SdoActionModes.測定
                        ActionMouseDownInputShape(e)
                    Case SdoActionModes.領域
                        ActionMouseDownCreateRegion(e)
                    Case SdoActionModes.テキスト
                        ActionMouseDownText(e)
                    Case SdoActionModes.接続ポイント
                        ' Connection and location point modes act only when exactly one parent
                        ' shape is selected.
                        If _selection.IsParentShapeOne Then
                            ActionMouseDownConnectPoint(e)
                        End If
                    Case SdoActionModes.所在ポイント
                        If _selection.IsParentShapeOne Then
                            ActionMouseDownLocationPoint(e)
                        End If
                    Case SdoActionModes.貼り付け
                        ActionMouseDownPaste(e)
                End Select
            Case SdoOperationModes.AreaZoom
                If e.Button = MouseButtons.Left Then
                    ' The first left click stores a corner of the zoom area. The second zooms to
                    ' the rectangle between that corner and the current pointer. It does so only
                    ' if the pointer has moved off the corner; otherwise the page keeps waiting.
                    If Not _areaZooming Then
                        _areaZooming = True
                        _areaZoomFirstLocation = _mouseDownLocation
                    ElseIf Not _areaZoomFirstLocation.Identical(_mouseMoveLocation) Then
                        AutoScroll = False
                        ZoomArea(New SdoRectRegion(_areaZoomFirstLocation, _mouseMoveLocation))
                        Draw()
                        _areaZooming = False
                    End If
                End If
        End Select
    End Sub

#End Region

#Region "マウスムーブ"

    ''' <summary>
    ''' マウス移動　イベントハンドラ
    ''' </summary>
    ''' <param name="sender">イベント元オブジェクト</param>
    ''' <param name="e">イベントパラメータ</param>
    Private Sub _windowPictureBox_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _windowPictureBox.MouseMove
        ' The world location is updated on every move, even when the method returns early below.
        _mouseMoveLocation = _screenGraphics.GetWorldPoint(e.Location)
        If e.Button <> MouseButtons.None Then
            ' With a button held, a move that lands on the exact press point is ignored. A
            ' zero-distance move therefore never starts a drag.
            If _mouseMoveLocation.X = _mouseDownLocation.X AndAlso _mouseMoveLocation.Y = _mouseDownLocation.Y Then
                Return
            End If
        End If

        If _windowEnterFocus Then
            If Not WindowPictureBoxFocus Then
                _windowPictureBox.Select()
            End If
        End If
        If _handScrolling Then
            ' Panning shifts the view opposite to the pointer's offset from the press point. For
            ' example, pressing at world X 100 and moving to 110 lowers ViewWorldLeft by 10, so
            ' the content follows the pointer.
            Me.ScreenViewWorldLeft = _screenGraphics.ViewWorldLeft - (_mouseMoveLocation.X - _mouseDownLocation.X)
            Me.ScreenViewWorldTop = _screenGraphics.ViewWorldTop - (_mouseMoveLocation.Y - _mouseDownLocation.Y)
            AdjustScrollBarPos()
            Draw()
        End If
        RaiseEvent MouseMove(sender, New SdoMouseEventArgs(e, _mouseMoveLocation))

        Select Case _operationMode
            Case SdoOperationModes.Shape
                _actionMouseMoveLocation = _mouseMoveLocation
                ' Cleared on each move so that only the current move can report a function-point
                ' hit.
                _actionMouseMovedShapeFunctionPointStatus = False
                Select Case e.Button
                    Case MouseButtons.Left, MouseButtons.Right
                        Select Case _actionMode
                            Case SdoActionModes.選択
                                ' Drags count only when the press went through Shape processing.
                                If _actionMouseDownButton <> MouseButtons.None Then
                                    If Not _actionSelectionMouseMoving Then
                                        ' This is the delayed press step. The first real drag move
                                        ' selects with isMouseUp False, unless a shape or handle
                                        ' is already recorded.
                                        If _mouseDownShape Is Nothing Then
                                            ActionMouseDownSelection(e, False)
                                        End If
                                    End If
                                    ' Once set, later moves skip the press step, and MouseUp knows
                                    ' that a drag took place.
                                    If _actionSelectionMouseDownd Then
                                        _actionSelectionMouseMoving = True
                                        ActionMouseMoveSelection(e)
                                    End If
                                End If
                            Case SdoActionModes.接続ポイント, SdoActionModes.所在ポイント
                                ActionMouseMovePoint(e)
                            Case SdoActionModes.貼り付け
                                ActionMouseMovePaste(e)
                        End Select
                    ' Moves with no left or right button held, including middle-button moves, are
                    ' treated as hover.
                    Case Else
                        ActionMouseMoveButtonNone(e)
                End Select
            Case SdoOperationModes.AreaZoom
                If _areaZooming Then
                    ' While the second corner is pending, the zoom rectangle is drawn as the
                    ' pointer moves.
                    DrawSelectionRect(_mouseActionDrawArgs, _areaZoomFirstLocation, _mouseMoveLocation)
                End If
        End Select
    End Sub

#End Region

#Region "マウスアップ"

    ''' <summary>
    ''' マウスボタン開放　イベントハンドラ
    ''' </summary>
    ''' <param name="sender">イベント元オブジェクト</param>
    ''' <param name="e">イベントパラメータ</param>
    Private Sub _windowPictureBox_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _windowPictureBox.MouseUp

        ' Ending a pan restores the saved cursor and replays the move so hover state matches the
        ' pointer. MouseUp is not raised, but the press flags below are still reset.
        If _handScrolling Then
            _windowPictureBox.Cursor = _actionMouseSaveCursor
            _handScrolling = False
            Me._windowPictureBox_MouseMove(sender, e)
        Else
            Dim mouseUpLocation As SdoPoint = _screenGraphics.GetWorldPoint(e.Location)
            Dim isRaiseMouseUpEvent As Boolean = True

            Select Case _operationMode
                Case SdoOperationModes.Shape
                    ' Shape processing runs only for a release that pairs with a recorded press.
                    If _mouseDownButton <> MouseButtons.None Then
                        If _actionMode = SdoActionModes.選択 Then
                            AutoScroll = False
                            ' After a double click, the release neither selects again nor finishes
                            ' a shape action.
                            If Not _mouseDoubleClicked Then
                                ' A click without a drag does its press selection here, with
                                ' isMouseUp True, so that a plain click can narrow a
                                ' multi-selection.
                                If Not _actionSelectionMouseMoving Then
                                    If _mouseDownShape Is Nothing Then
                                        ActionMouseDownSelection(e, True)
                                    End If
                                End If
                            End If
                            ' With no shape under the press, the release selects by rectangle.
                            ' With a shape, it completes the move or edit, except after a double
                            ' click.
                            If _mouseDownShape Is Nothing Then
                                ActionMouseUpSelectionNonActiveShapes(e)
                            Else
                                If Not _mouseDoubleClicked Then
                                    ActionMouseUpSelection(e)
                                End If
                            End If
                            ' A right-button drag in selection mode suppresses the MouseUp event.
                            If _actionMouseDownButton = MouseButtons.Right Then
                                If _actionSelectionMouseMoving Then
                                    isRaiseMouseUpEvent = False
                                End If
                            End If
                        ElseIf _actionMouseDownButton = MouseButtons.Left Then
                            Select Case _actionMode
                                Case SdoActionModes.接続ポイント, SdoActionModes.所在ポイント
                                    ActionMouseUpFunctionPoint(e)
                                Case SdoActionModes.貼り付け
                                    ActionMouseUpPaste(e)
                            End Select
                        End If
                    End If
            End Select

            If _mouseDownButton <> MouseButtons.None Then
                If isRaiseMouseUpEvent Then
                    RaiseEvent MouseUp(sender, New SdoMouseEventArgs(e, mouseUpLocation))
                End If
            End If

            Select Case _operationMode
                Case SdoOperationModes.Shape
                    ' A right release in a drawing mode returns to selection, unless this press
                    ' has just finished a shape.
                    If e.Button = MouseButtons.Right Then
                        If _mouseDownButton <> MouseButtons.None Then
                            If _actionMode <> SdoActionModes.選択 Then
                                If Not _actionModeContinue Then
                                    ActionMode = SdoActionModes.選択
                                End If
                            End If
                        End If
                    End If
                Case SdoOperationModes.HandScroll
                    If e.Button = MouseButtons.Right Then
                        OperationMode = SdoOperationModes.Shape
                    End If
                ' In area zoom, a right release cancels the zoom. A left release after the second
                ' corner has applied the zoom returns to Shape mode.
                Case SdoOperationModes.AreaZoom
                    If e.Button = MouseButtons.Right Then
                        OperationMode = SdoOperationModes.Shape
                        _areaZooming = False
                    ElseIf Not _areaZooming Then
                        OperationMode = SdoOperationModes.Shape
                    End If
            End Select
        End If

        ' These flags are reset after every release, including pans, so that the next press starts
        ' clean.
        _mouseDownButton = MouseButtons.None
        _mouseDoubleClicked = False
        _actionMouseDownButton = MouseButtons.None
        _actionSelectionMouseDownd = False
        _actionSelectionMouseMoving = False
        _actionSelectionMouseMoved = False
    End Sub


#End Region

#Region "マウスダブルクリック"

    ''' <summary>
    ''' マウスボタン　ダブルクリック　イベントハンドラ
    ''' </summary>
    ''' <param name="sender">イベント元オブジェクト</param>
    ''' <param name="e">イベントパラメータ</param>
    Private Sub _windowPictureBox_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _windowPictureBox.MouseDoubleClick
        AutoScroll = False
        RaiseEvent MouseDoubleClick(Me, New SdoMouseEventArgs(e, _screenGraphics.GetWorldPoint(e.Location)))
        ' The flag is read and then cleared by the MouseUp that follows the double click.
        _mouseDoubleClicked = True
    End Sub

#End Region

#Region "マウスホイール"

    ''' <summary>
    ''' マウスホイール 操作　イベントハンドラ
    ''' </summary>
    ''' <param name="sender">イベント元オブジェクト</param>
    ''' <param name="e">イベントパラメータ</param>
    Private Sub _windowPictureBox_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _windowPictureBox.MouseWheel
        ' Listeners can cancel the wheel zoom through this event.
        Dim mouseCancelEventArgs As New SdoCancelMouseEventArgs(e, _screenGraphics.GetWorldPoint(e.Location))
        RaiseEvent MouseZoom(Me, mouseCancelEventArgs)
        If mouseCancelEventArgs.Cancel Then
            Exit Sub
        End If
        If _windowPictureBox.ClientRectangle.Contains(e.Location) Then
            ' A positive delta zooms in at the pointer pixel. A zero or negative delta zooms out.
            ' Wheel events with the pointer outside the client area do not zoom.
            If e.Delta > 0 Then
                ZoomIn(e.Location, 0.0)
            Else
                ZoomOut(e.Location, 0.0)
            End If
        End If
        ' Replays a move so the stored world pointer and hover state match the new scale.
        Me._windowPictureBox_MouseMove(sender, e)
    End Sub

#End Region

#Region "前面へ"

    ''' <summary>
    ''' Returns True when the hits from the last selection press contain a shape behind the one that
    ''' is selected. The hits are cleared on each MouseDown until a hit test fills them.
    ''' </summary>
    Public Function CanSelectUnderZOrderShape() As Boolean
        Dim ret As Boolean = False
        Dim thisShape As SdoShape = GetSelectedUnderZOrderShape(_mouseDownHitShapes)
        If thisShape IsNot Nothing Then
            ret = True
        End If
        Return ret
    End Function


    Public Sub SelectUnderZOrderShape()
        Dim thisShape As SdoShape = GetSelectedUnderZOrderShape(_mouseDownHitShapes)
        If thisShape IsNot Nothing Then
            ' The selection is replaced by the next shape found, so repeated calls step through
            ' overlapping shapes.
            _selection.Clear()
            thisShape.Select()
            Draw()
            OnShapeSelected(New EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' 前面への図形を取得
    ''' </summary>
    ''' <param name="hitShapes">クリックで選択対象になったヒット図形一覧</param>
    ''' <returns>選択されている図形の前面の図形</returns>
    Public Function GetSelectedUnderZOrderShape(ByVal hitShapes As SdoShapeCollection) As SdoShape
        Dim ret As SdoShape = Nothing
        If hitShapes Is Nothing Then Return ret
        ' Fewer than two raw hits give Nothing.
        If hitShapes.Count >= 2 Then
            Dim parentSearchHitShapes As New SdoShapeCollection
            ' Hits are reduced to distinct top parents, kept in hit order.
            For Each hitShape As SdoShape In hitShapes
                Dim parentHitShape As SdoShape = hitShape.TopParent
                If Not parentSearchHitShapes.Contains(parentHitShape) Then
                    parentSearchHitShapes.Add(parentHitShape)
                End If
            Next
            ' Returns the shape after the first selected one. For example, hits a1(A), b(B), a2(A)
            ' and c(C) reduce to [A, B, C]: if B is selected the result is C, and if only C is
            ' selected the result is Nothing.
            For i As Integer = 0 To parentSearchHitShapes.Count - 2
                If _selection.Contains(parentSearchHitShapes(i)) Then
                    ret = parentSearchHitShapes.Item(i + 1)
                    Exit For
                End If
            Next
        End If
        Return ret
    End Function


#End Region

#Region "ポリライン・スプライン点の編集"

    Public Function IsPolylineOrSplineEditSelected() As Boolean
        ' The add-or-delete flag is discarded.
        Return IsPolylineOrSplineEditSelected(False)
    End Function

    ''' <summary>
    ''' Requires exactly one selected parent shape, and the press shape must be a selected polyline
    ''' or spline. A press away from any handle allows adding a vertex and sets addStatus. A press
    ''' on a handle allows deleting one only when more than two vertices remain.
    ''' </summary>
    Public Function IsPolylineOrSplineEditSelected(ByRef addStatus As Boolean) As Boolean
        Dim ret As Boolean = False
        addStatus = False
        If _selection.IsParentShapeOne Then
            If _mouseDownShape IsNot Nothing Then
                If _selection.Contains(_mouseDownShape) Then
                    Select Case _mouseDownShape.ShapeType
                        Case SdoShapeTypes.ポリライン, SdoShapeTypes.スプライン
                            Dim actionMouseDownLocationHandle As New SdoShapeEditHandle(SdoShapeEditHandleTypes.None)
                            _selection.SearchEditHandle(_actionMouseDownLocation, actionMouseDownLocationHandle)
                            If actionMouseDownLocationHandle.HandleType = SdoShapeEditHandleTypes.None Then
                                ret = True
                                addStatus = True
                            ElseIf _mouseDownShape.Vertexes.Count > 2 Then
                                ret = True
                            End If
                    End Select
                End If
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Assumes IsPolylineOrSplineEditSelected returned True, because it uses _mouseDownShape
    ''' without a null check.
    ''' </summary>
    Public Function EditPolylineOrSplinePoint() As SdoShape
        Dim shape As SdoShape = _mouseDownShape

        Dim shapeEditHandle As New SdoShapeEditHandle(SdoShapeEditHandleTypes.None)
        ' Uses the same handle search as the check above, so the add-or-delete decision is the
        ' same.
        _selection.SearchEditHandle(_actionMouseDownLocation, shapeEditHandle)

        ' The shape is saved to the undo buffer before it changes, so a cancel can restore it.
        Dim undoBuffer As SdoUndoBuffer = _undoBuffers.Create()
        undoBuffer.AddShape(SdoUndoActionTypes.Edit, shape.Key, True)

        ' 図形データの偏集
        If shapeEditHandle.HandleType = SdoShapeEditHandleTypes.None Then
            ' 追加
            shape.VertexPointNearInsert(_actionMouseMoveLocation)
        Else
            ' 削除
            Dim pointIndex As Integer = 0
            ' A start handle maps to vertex 0 and an end handle to the last vertex. Any other
            ' handle uses its own index. For example, with 5 vertices an end handle removes index
            ' 4.
            Select Case shapeEditHandle.HandleType
                Case SdoShapeEditHandleTypes.始点
                    pointIndex = 0
                Case SdoShapeEditHandleTypes.終点
                    pointIndex = shape.Vertexes.Count - 1
                Case Else
                    pointIndex = shapeEditHandle.VertexesPointIndex
            End Select
            shape.Vertexes.Remove(pointIndex)
            shape.Refresh()
        End If

        ' 頂点編集中イベント発生
        Dim shapeEventArgs As New SdoCancelShapeEventArgs(ShapeEventActionTypes.Edit, shape, _activeActionArgument)
        RaiseEvent ShapeVertexEditing(Me, shapeEventArgs)

        ' On cancel, each saved shape is deserialized and imported back over the edited one, and
        ' Nothing is returned. The undo buffer is then discarded.
        If shapeEventArgs.Cancel Then
            For Each undoBufferItem As SdoUndoBufferItem In undoBuffer
                Dim releaseShape As SdoShape = SdoShape.Deserialize(undoBufferItem.ShapeSerializeDatas)
                _shapes.Item(releaseShape.Key).Import(releaseShape, True)
                _shapes.Item(releaseShape.Key).Refresh()
            Next
            shape = Nothing
        Else
            ' On success the undo step is kept, and the press-time action mode is set to the
            ' matching drawing mode.
            _undoBuffers.Add(undoBuffer)
            Select Case shape.ShapeType
                Case SdoShapeTypes.ポリライン
                    _actionModeOfMouseDownTime = SdoActionModes.ポリライン
                Case SdoShapeTypes.スプライン
                    _actionModeOfMouseDownTime = SdoActionModes.スプライン
            End Select
        End If

        Draw()
        Return shape
    End Function


#End Region

#Region "作図操作(マウス押下時)"

    Protected Sub ActionMouseDownInputShape(ByVal e As MouseEventArgs)
        ' A left click first tries to finish the active shape, and the End call reports whether a
        ' new shape may start. A new shape starts only if none is active afterwards.
        If e.Button = MouseButtons.Left Then
            Dim createStart As Boolean = True
            If _activeActionShape IsNot Nothing Then
                createStart = ActionMouseDownInputShapeEnd(e)
            End If
            If _activeActionShape Is Nothing Then
                If createStart Then
                    ActionMouseDownInputShapeStart(e)
                End If
            End If
        ElseIf e.Button = MouseButtons.Right Then
            If _activeActionShape IsNot Nothing Then
                ' A right click commits polylines, right-angle polylines and splines that have at
                ' least two work points. Other modes, or fewer points, discard the shape being
                ' drawn.
                If _actionMode = SdoActionModes.ポリライン OrElse _actionMode = SdoActionModes.直角ポリライン OrElse _actionMode = SdoActionModes.スプライン Then
                    If _activeActionShape.WorkDatas.Count >= 2 Then
                        _activeActionShape.Refresh()
                        Dim undoBuffer As SdoUndoBuffer = _undoBuffers.Create()
                        Dim inputShape As SdoShapeCollection = _shapes.AddShape(_activeActionShape, ActiveLayer, Nothing)
                        ' The first shape returned by AddShape is treated as the parent for the
                        ' events and for the undo step.
                        Dim parentShape As SdoShape = inputShape.Item(0)
                        Dim shapeEventArgs As New SdoCancelShapesEventArgs(ShapeEventActionTypes.Input, undoBuffer, parentShape, _activeActionArgument)
                        RaiseEvent ShapeAdding(Me, shapeEventArgs)
                        If Not shapeEventArgs.Cancel Then
                            ' The undo step records every layer and shape listed in the event
                            ' arguments, including any that listeners add to them.
                            For Each layer As SdoLayer In shapeEventArgs.Layers
                                undoBuffer.AddLayer(SdoUndoActionTypes.Add, layer.Key)
                            Next
                            For Each shape As SdoShape In shapeEventArgs.Shapes
                                undoBuffer.AddShape(SdoUndoActionTypes.Add, shape.Key, False)
                            Next
                            _undoBuffers.Add(undoBuffer)
                            RaiseEvent ShapeAdded(Me, New SdoShapesEventArgs(ShapeEventActionTypes.Input, undoBuffer, parentShape, _activeActionArgument))
                        Else
                            ' A cancelled add removes the shape that AddShape had already
                            ' inserted.
                            _shapes.Remove(parentShape.Key, True)
                        End If
                    Else
                        _activeActionShapes.Remove(_activeActionShape, True)
                    End If
                Else
                    _activeActionShapes.Remove(_activeActionShape, True)
                End If
                ' The active shape and press state are cleared. _actionModeContinue is then set so
                ' the following MouseUp keeps the current drawing mode.
                _activeActionShape = Nothing
                _mouseDownShape = Nothing
                _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.None
                Draw()
                RaiseEvent ShapeAddOperated(Me, New EventArgs)
                _actionModeContinue = True
            End If
        End If
    End Sub

#End Region

End Class
