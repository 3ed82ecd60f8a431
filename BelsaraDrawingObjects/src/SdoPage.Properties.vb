' Partial SdoPage members that hold the page's display state and the WinForms window it draws
' into. Setting OwnerContainer builds a panel holding two scroll bars and a picture box, sizes it,
' and ResizeWindow flows through ResizeWindowPictureBox into AllocateGraphics and
' AllocateDrawArgs, which rebuild the screen and window SdoGraphics and the pens and brushes taken
' from the paper colour. Activate makes this page the collection's ActiveItem, copying the view
' position from the previously active page when SyncViewLocation is set. The action-mode members
' and the SetPasteAction overloads prepare a paste, and the paper properties resolve sizes and the
' matching printer PaperSize.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Partial Public Class SdoPage
    Inherits BaseCollections.DataCountKeyObjectItemBase(Of SdoPages, SdoPage)

#Region "アクティブ領域として選択列の図形を表示するレイヤーキー群"
    Public Property ActiveRegionFindLayerKeys() As Integer()
        Get
            ' ToArray returns a new array, so callers cannot change the stored key list through
            ' the result.
            Return _activeRegionFindLayerKeys.ToArray
        End Get
        Set(ByVal value As Integer())
            ' Stays False unless the incoming keys differ from the stored ones, so
            ' ActiveRegionFindLayersChanged is raised only for a real change.
            Dim modified As Boolean = False
            ' Nothing and an empty array are handled the same way: both clear the list.
            If value IsNot Nothing AndAlso 0 < value.Length Then
                ' The comparison is by position, so order counts: stored {1,2} and new {2,1}
                ' differ at index 0, set modified, and replace the list.
                If _activeRegionFindLayerKeys.Count = value.Length Then
                    For index As Integer = 0 To _activeRegionFindLayerKeys.Count - 1
                        If _activeRegionFindLayerKeys(index) <> value(index) Then
                            modified = True
                            Exit For
                        End If
                    Next
                Else
                    modified = True
                End If
                If modified Then
                    _activeRegionFindLayerKeys.Clear()
                    _activeRegionFindLayerKeys.AddRange(value)
                End If
            Else
                ' Clearing an already empty list is not a change and raises no event.
                If 0 < _activeRegionFindLayerKeys.Count Then
                    _activeRegionFindLayerKeys.Clear()
                    modified = True
                End If
            End If
            If modified Then
                OnActiveRegionFindLayersChanged(New EventArgs)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Resolves each stored key against _layers in key order and skips any key with no matching
    ''' layer, so the result can be shorter than ActiveRegionFindLayerKeys.
    ''' </summary>
    Public ReadOnly Property ActiveRegionFindLayers() As SdoLayer()
        Get
            Dim result As New Generic.List(Of SdoLayer)
            For Each layerKey As Integer In _activeRegionFindLayerKeys
                If _layers.Contains(layerKey) Then
                    result.Add(_layers.Item(layerKey))
                End If
            Next
            Return result.ToArray
        End Get
    End Property
    ''' <summary>
    ''' Raised only from the ActiveRegionFindLayerKeys setter after the stored list has been
    ''' updated.
    ''' </summary>
    Protected Sub OnActiveRegionFindLayersChanged(ByVal e As EventArgs)
        RaiseEvent ActiveRegionFindLayersChanged(Me, e)
    End Sub
#End Region

#Region "図形コレクション"
    Public ReadOnly Property Shapes() As SdoShapes
        Get
            Return _shapes
        End Get
    End Property
#End Region

#Region "画面選択オブジェクト"
    Public ReadOnly Property Selection() As SdoShapeSelection
        Get
            Return _selection
        End Get
    End Property
#End Region

#Region "アンドゥーバッファー"
    Public ReadOnly Property UndoBuffers() As SdoUndoBuffers
        Get
            Return _undoBuffers
        End Get
    End Property
#End Region

#Region "表示領域・オーナーコントロール"
    ''' <summary>
    ''' Reassigning the container tears down the old window and builds a new one. Assigning the same
    ''' control does nothing.
    ''' </summary>
    Public Property OwnerContainer() As Control
        Get
            Return _ownerContainer
        End Get
        Set(ByVal Value As Control)
            If Not Value Is _ownerContainer Then
                If Not _ownerContainer Is Nothing Then
                    ' DisposeWindow removes the panel from _ownerContainer, so it must run while
                    ' the field still refers to the old container, before the new value is stored.
                    DisposeWindow()
                End If
                _ownerContainer = Value
                If Not Value Is Nothing Then
                    ' The window is built, laid out to the container's client area, zoomed to fit
                    ' and its scroll bars positioned, in that order, before any drawing.
                    CreateWindow(_ownerContainer)
                    ResizeWindow(_ownerContainer.ClientRectangle.Location, _ownerContainer.ClientRectangle.Size)
                    ZoomAll()
                    AdjustScrollBarPos()
                    ' Only the active page draws right away. Inactive pages keep a hidden panel
                    ' until Activate.
                    If _ownerCollection.ActiveItem Is Me Then
                        Draw()
                    End If
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns Nothing when no container is set. Otherwise it gives the form that hosts the
    ''' container, if any.
    ''' </summary>
    Public ReadOnly Property OwnerForm() As Form
        Get
            If _ownerContainer Is Nothing Then
                Return Nothing
            End If
            Return _ownerContainer.FindForm()
        End Get
    End Property
#End Region

#Region "アクティブ化"
    ''' <summary>
    ''' Returns early if this page is already active, and also when called again while an activation
    ''' is still running.
    ''' </summary>
    Public Sub Activate()
        If _ownerCollection.ActiveItem Is Me Then
            Exit Sub
        End If
        If _activating Then
            Exit Sub
        End If
        _activating = True
        If Not _ownerContainer Is Nothing Then
            ' ResizeWindow returns True only when the panel's location or size actually changed,
            ' so the view scale and scroll bars are recalculated only then.
            If ResizeWindow(_ownerContainer.ClientRectangle.Location, _ownerContainer.ClientRectangle.Size) Then
                RefreshViewScale(_zoom)
                AdjustScrollBarPos()
            End If
            ' ActiveItem still refers to the previously active page here, because it is reassigned
            ' only further down. That is why the view location can be copied from it.
            If _ownerCollection.SyncViewLocation AndAlso Not _ownerCollection.ActiveItem Is Nothing Then
                ImportViewLocation(_ownerCollection.ActiveItem)
                AdjustScrollBarPos()
            End If
            Draw()
        End If
        ' Set after drawing. Code running during Draw therefore still sees the previous
        ' ActiveItem.
        _ownerCollection.ActiveItem = Me
        If Not _windowPanel Is Nothing Then
            _windowPanel.Visible = True
        End If
        ' Both events fire on every successful activation, even if mode and zoom did not change,
        ' so listeners can refresh for the newly active page.
        RaiseEvent ActionModeChanged(Me, New EventArgs)
        RaiseEvent ZoomChanged(Me, New EventArgs)
        _activating = False
    End Sub
#End Region

#Region "ウインドウ設定・キャンバス設定"
    ''' <summary>
    ''' Creates the controls only. Their sizes and positions are left to ResizeWindow, which callers
    ''' run next.
    ''' </summary>
    Protected Sub CreateWindow(ByVal ownerContainer As Control)
        _windowPanel = New Panel
        With _windowPanel
            .BackColor = SystemColors.Control
            ' Only the active page's panel starts visible, so several pages can share one
            ' container.
            .Visible = _ownerCollection.ActiveItem Is Me
        End With
        ownerContainer.Controls.Add(_windowPanel)
        _windowVScrollBar = New VScrollBar
        With _windowVScrollBar
            ' The vertical bar runs from -32767 up to 0 and the horizontal bar from 0 to 32767.
            ' Tag is "1" only while Value is assigned and empty afterwards, which marks that
            ' assignment as made by this code.
            .Minimum = -32767
            .Tag = "1"
            .Value = .Minimum
            .Tag = ""
            .Maximum = 0
        End With
        _windowPanel.Controls.Add(_windowVScrollBar)
        _windowHScrollBar = New HScrollBar
        With _windowHScrollBar
            .Minimum = 0
            .Tag = "1"
            .Value = .Minimum
            .Tag = ""
            .Maximum = 32767
        End With
        _windowPanel.Controls.Add(_windowHScrollBar)
        _windowPictureBox = New PictureBox
        With _windowPictureBox
        End With
        _windowPanel.Controls.Add(_windowPictureBox)
        ' The timer is created with a 50 ms interval and left disabled. It is disposed with the
        ' window in DisposeWindow.
        _autoScrollTimer = New Timer
        With _autoScrollTimer
            .Interval = 50
            .Enabled = False
        End With
    End Sub
    ''' <summary>
    ''' Lays out the panel, both scroll bars and the picture box only when the location or size
    ''' differs from the panel's current ones, and reports whether it did so.
    ''' </summary>
    Protected Function ResizeWindow(ByRef location As Point, ByRef size As Size) As Boolean
        Dim result As Boolean = False
        If _windowPanel.Location <> location OrElse _windowPanel.Size <> size Then
            With _windowPanel
                .Location = location
                .Size = size
                .TabStop = False
            End With
            With _windowVScrollBar
                ' The vertical bar spans the client height minus the horizontal bar's height,
                ' leaving the bottom-right corner free. It is clamped to at least 1: a client
                ' height of 10 with a 17-pixel bar gives -7, which becomes 1.
                Dim vScrollBarHeight As Integer = _windowPanel.ClientSize.Height - SystemInformation.HorizontalScrollBarHeight
                If vScrollBarHeight <= 0 Then
                    vScrollBarHeight = 1
                End If
                .Size = New Size(SystemInformation.VerticalScrollBarWidth, vScrollBarHeight)
                ' Placed flush with the panel's right edge, starting at the top.
                .Location = New Point(_windowPanel.ClientSize.Width - .Width, 0)
                .Visible = _windowScrollbarVisible
                .TabStop = False
            End With
            With _windowHScrollBar
                ' The horizontal bar spans the client width minus the vertical bar's width, with
                ' the same clamp to 1.
                Dim hScrollBarWidth As Integer = _windowPanel.ClientSize.Width - SystemInformation.VerticalScrollBarWidth
                If hScrollBarWidth <= 0 Then
                    hScrollBarWidth = 1
                End If
                .Size = New Size(hScrollBarWidth, SystemInformation.HorizontalScrollBarHeight)
                .Location = New Point(0, _windowPanel.ClientSize.Height - .Height)
                .Visible = _windowScrollbarVisible
                .TabStop = False
            End With
            ' Resizing the picture box also reallocates the drawing surfaces, so every real layout
            ' change rebuilds the graphics and draw args.
            ResizeWindowPictureBox()
            result = True
        End If
        Return result
    End Function
    ''' <summary>
    ''' The picture box fills the panel's client area, less one bar thickness on each axis when
    ''' scroll bars are shown. For a 400x300 client with 17-pixel bars it becomes 383x283.
    ''' </summary>
    Protected Sub ResizeWindowPictureBox()
        With _windowPictureBox
            .Location = New Point(0, 0)
            Dim pictureBoxWidth As Integer = _windowPanel.ClientSize.Width
            Dim pictureBoxHeight As Integer = _windowPanel.ClientSize.Height
            If _windowScrollbarVisible Then
                pictureBoxWidth = pictureBoxWidth - _windowVScrollBar.Width
                pictureBoxHeight = pictureBoxHeight - _windowHScrollBar.Height
            End If
            ' Kept at least 1x1 so the graphics allocation below never gets a zero or negative
            ' size.
            If pictureBoxWidth <= 0 Then
                pictureBoxWidth = 1
            End If
            If pictureBoxHeight <= 0 Then
                pictureBoxHeight = 1
            End If
            .Size = New Size(pictureBoxWidth, pictureBoxHeight)
        End With
        ' The surfaces take the picture box's client size, so they follow its size exactly.
        AllocateGraphics(_windowPictureBox.ClientSize)
    End Sub
    ''' <summary>
    ''' The draw args hold the two SdoGraphics objects, so they are disposed before the surfaces are
    ''' reallocated and rebuilt afterwards.
    ''' </summary>
    Protected Sub AllocateGraphics(ByVal size As Size)
        DisposeDrawArgs()

        ' Existing SdoGraphics objects are reused through Allocate. New ones are created only the
        ' first time or after DisposeCanvas set them to Nothing.
        If _screenGraphics Is Nothing Then
            _screenGraphics = New SdoGraphics(size)
        Else
            _screenGraphics.Allocate(size)
        End If
        If _windowGraphics Is Nothing Then
            _windowGraphics = New SdoGraphics(size)
        Else
            _windowGraphics.Allocate(size)
        End If

        AllocateDrawArgs()
    End Sub
    ''' <summary>
    ''' Builds three sets of pens and brushes from the current paper colour. It does nothing until
    ''' the screen graphics exist, and it disposes any earlier set first, so it can be called again
    ''' at any time, as RefreshEnvironmentColors does.
    ''' </summary>
    Protected Sub AllocateDrawArgs()
        If Not _screenGraphics Is Nothing Then
            DisposeDrawArgs()

            With EnvironmentColors
                Dim paperColor As Color = .Paper

                ' 新表示
                _screenDrawArgs = New SdoShapeDrawArgs(_screenGraphics)
                With _screenDrawArgs
                    ' Connect points are erased by painting with the paper colour, so the clear
                    ' brush must match the paper.
                    .ConnectPointClearBrash = New SolidBrush(paperColor)
                    ' Pens of width 0 draw one device pixel wide whatever the world transform is,
                    ' so these markers keep the same thickness at every zoom.
                    .ConnectPointDrawPen = New Pen(System.Drawing.Color.Blue, 0F)
                    .ConnectPointFillBrash = New SolidBrush(System.Drawing.Color.Blue)
                    .LocationPointDrawPen = New Pen(System.Drawing.Color.Red, 0F)
                    .LocationPointFillBrash = New SolidBrush(System.Drawing.Color.Red)

                    ' Copied from the page fields here. The matching property setters also push
                    ' later changes straight into _screenDrawArgs.
                    .PaperDraw = _paperVisible
                    .GridDraw = _gridVisible
                    .LineWidthDraw = _lineWidthDraw ' 線幅描画
                    .LineWidthEdgeDraw = _lineWidthEdgeDraw ' 線端処理
                    .FillDraw = True ' 画面表示は塗りつぶし
                    .StartingPointDraw = True   ' 画面表示は始点を強調
                    .FunctionPointsDraw = True  ' 画面表示は所在、接続を表示
                    .ShapeColor = System.Drawing.Color.Empty ' 図形色を規定色にするにはメンバを空に設定する
                    ' A paper brightness of 0.5 or more counts as Light. White (1.0) is
                    ' Light and black (0.0) is Dark. The selection base pen below depends on
                    ' this choice.
                    .PaperColorRightDarkMode = (If(paperColor.GetBrightness >= 0.5, SdoColorRightDarkModes.Light, SdoColorRightDarkModes.Dark))
                End With

                ' The selection args are built from the screen args, so they must be created after
                ' them.
                _shapeSelectionDrawArgs = New SdoShapeSelectionDrawArgs(_screenDrawArgs)
                With _shapeSelectionDrawArgs
                    If _screenDrawArgs.PaperColorRightDarkMode = SdoColorRightDarkModes.Dark Then
                        .DrawPenOfBase = New Pen(System.Drawing.Color.LightBlue, 0F)
                    Else
                        .DrawPenOfBase = New Pen(System.Drawing.Color.DarkBlue, 0F)
                    End If
                    ' The dashed pen uses the paper colour with 3-on, 3-off dashes, drawn over the
                    ' base pen chosen above.
                    .DrawPen = New Pen(paperColor, 0F)
                    .DrawPen.DashStyle = DashStyle.Custom
                    .DrawPen.DashPattern = New Single() {3, 3}
                    ' The hatch colour is the inverse of the paper at half opacity: white paper
                    ' (255,255,255) gives black with alpha 128. Its background is Color.Empty.
                    .RegionBrush = New HatchBrush(HatchStyle.BackwardDiagonal, System.Drawing.Color.FromArgb(128, 255 - paperColor.R, 255 - paperColor.G, 255 - paperColor.B), System.Drawing.Color.Empty)
                    .EditHandleOuterPen = New Pen(paperColor, 0F)
                    .EditHandlePinPen = New Pen(System.Drawing.Color.Red, 0F)
                    .EditHandleMovePen = New Pen(System.Drawing.Color.FromArgb(128, 128, 128))
                    .EditHandleNormalPen = New Pen(System.Drawing.Color.Blue, 0F)
                    .EditHandleLockedBrush = New SolidBrush(System.Drawing.Color.FromArgb(192, 192, 192))
                End With
                ' The mouse-action args draw on _windowGraphics, the second surface, not on the
                ' screen surface used by the other two sets.
                _mouseActionDrawArgs = New SdoMouseActionDrawArgs(_windowGraphics)
                ' XOR with &HFF on a byte equals 255 minus the value, the same inversion as the
                ' region brush. White paper gives bg (0,0,0) and a half-transparent black fg.
                Dim bgR As Integer = (paperColor.R Xor &HFF) And &HFF
                Dim bgG As Integer = (paperColor.G Xor &HFF) And &HFF
                Dim bgB As Integer = (paperColor.B Xor &HFF) And &HFF
                With _mouseActionDrawArgs

                    Dim bgColor As Color = Color.FromArgb(bgR, bgG, bgB)
                    Dim fgColor As Color = Color.FromArgb(128, bgR, bgG, bgB)

                    .DrawPen = New Pen(fgColor, 0F)
                    .SupportDrawPen = New Pen(fgColor, 0F)
                    .SupportDrawPen.DashStyle = DashStyle.Dash
                    .PoleLinePen = New Pen(fgColor, 0F)
                    .PoleLinePen.DashStyle = DashStyle.Dot
                    .SelectionRectPen = New Pen(fgColor, 0F)
                    .SelectionRectPen.DashStyle = DashStyle.Dash
                    ' The snap pens have fixed colours and widths of 1 or 2, so unlike the width-0
                    ' pens their thickness depends on the transform in use.
                    .SnapGridPen = New Pen(System.Drawing.Color.DarkBlue, 1F)

                    .SnapIntersectPointPen = New Pen(System.Drawing.Color.Blue, 2.0F)
                    .SnapTipPointPen = New Pen(System.Drawing.Color.Blue, 2.0F)
                    .SnapMiddlePointPen = New Pen(System.Drawing.Color.Blue, 2.0F)
                    .SnapOnLinePointPen = New Pen(System.Drawing.Color.Blue, 2.0F)
                    .SnapConnectPointPen = New Pen(System.Drawing.Color.Red, 2.0F)
                    .SnapConnectPointShapePen = New Pen(System.Drawing.Color.LightCoral, 2.0F)
                    .SnapRightAngleNearConnectPointPen = New Pen(System.Drawing.Color.LightSkyBlue, 2.0F)
                    .SnapLineIntervalPointPen = New Pen(System.Drawing.Color.Blue, 1.0F)
                    .SnapPoleLineOnPointPen = New Pen(bgColor, 0F)

                    .FitConnectPointBrush = New SolidBrush(System.Drawing.Color.Red)
                    .ActiveEditHandleBrush = New SolidBrush(System.Drawing.Color.Red)
                    ' These reuse the same object references, not copies: the clear brush is the
                    ' screen args' brush, and the fill brushes and draw pens are shared within
                    ' this set.
                    .ConnectPointClearBrash = _screenDrawArgs.ConnectPointClearBrash
                    .ConnectPointDrawPen = .DrawPen
                    .ConnectPointFillBrash = .ConnectPointClearBrash
                    .LocationPointDrawPen = .DrawPen
                    .LocationPointFillBrash = .ConnectPointClearBrash
                End With
            End With
        End If

    End Sub
    ''' <summary>
    ''' Tears down the window in this order: draw args and surfaces, then the child controls
    ''' (removed, then disposed), then the timer, and last the panel, removed from the current
    ''' _ownerContainer.
    ''' </summary>
    Protected Sub DisposeWindow()
        DisposeCanvas()
        _windowPanel.Controls.Remove(_windowVScrollBar)
        _windowPanel.Controls.Remove(_windowHScrollBar)
        _windowPanel.Controls.Remove(_windowPictureBox)
        _windowVScrollBar.Dispose()
        _windowVScrollBar = Nothing
        _windowHScrollBar.Dispose()
        _windowHScrollBar = Nothing
        _windowPictureBox.Dispose()
        _windowPictureBox = Nothing
        ' The focus flag is reset because the picture box it referred to no longer exists.
        Me.WindowPictureBoxFocus = False
        _autoScrollTimer.Dispose()
        _autoScrollTimer = Nothing
        _ownerContainer.Controls.Remove(_windowPanel)
        _windowPanel.Dispose()
        _windowPanel = Nothing
    End Sub
    ''' <summary>
    ''' Draw args are disposed before the surfaces they were built on. Each step checks for Nothing,
    ''' so calling this again is harmless.
    ''' </summary>
    Protected Sub DisposeCanvas()
        DisposeDrawArgs()
        If Not _windowGraphics Is Nothing Then
            _windowGraphics.Dispose()
            _windowGraphics = Nothing
        End If
        If Not _screenGraphics Is Nothing Then
            _screenGraphics.Dispose()
            _screenGraphics = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Disposes and clears each of the three draw-arg sets that exists. Callers rebuild them with
    ''' AllocateDrawArgs.
    ''' </summary>
    Protected Sub DisposeDrawArgs()
        If Not _screenDrawArgs Is Nothing Then
            _screenDrawArgs.Dispose()
            _screenDrawArgs = Nothing
        End If
        If Not _shapeSelectionDrawArgs Is Nothing Then
            _shapeSelectionDrawArgs.Dispose()
            _shapeSelectionDrawArgs = Nothing
        End If
        If Not _mouseActionDrawArgs Is Nothing Then
            _mouseActionDrawArgs.Dispose()
            _mouseActionDrawArgs = Nothing
        End If
    End Sub
#End Region

#Region "ウインドウ(ビューを含む領域)"
    ''' <summary>
    ''' Nothing until OwnerContainer has been set, and again after the window is disposed.
    ''' </summary>
    Public ReadOnly Property Window() As Panel
        Get
            Return _windowPanel
        End Get
    End Property
    Public ReadOnly Property WindowClient() As PictureBox
        Get
            Return _windowPictureBox
        End Get
    End Property
    ''' <summary>
    ''' The value is stored even with no container and takes effect through ResizeWindow when the
    ''' window is next laid out. With a container, the bars and picture box are updated at once.
    ''' </summary>
    Public Property WindowScrollbarVisible() As Boolean
        Get
            Return _windowScrollbarVisible
        End Get
        Set(ByVal Value As Boolean)
            _windowScrollbarVisible = Value
            If Not _ownerContainer Is Nothing Then
                _windowHScrollBar.Visible = Value
                _windowVScrollBar.Visible = Value
                ' Resizing the picture box also reallocates the surfaces and rebuilds the draw
                ' args.
                ResizeWindowPictureBox()
            End If
        End Set
    End Property
#End Region

#Region "スクリーン表示上の描画領域"
    Public ReadOnly Property ScreenGraphics() As SdoGraphics
        Get
            Return _screenGraphics
        End Get
    End Property
#End Region

#Region "操作モード"
    ''' <summary>
    ''' On a real change, the hand-scroll and area-zoom progress flags are cleared, the picture box
    ''' cursor is set for the new mode (default for any other mode), and the window overlay is
    ''' cleared before the event fires.
    ''' </summary>
    Public Property OperationMode() As SdoOperationModes
        Get
            Return _operationMode
        End Get
        Set(ByVal Value As SdoOperationModes)
            If Value <> _operationMode Then
                _operationMode = Value
                _handScrolling = False
                _areaZooming = False
                If Not _windowPictureBox Is Nothing Then
                    Select Case _operationMode
                        Case SdoOperationModes.HandScroll
                            _windowPictureBox.Cursor = SdoConstants.HandOpenCursor
                        Case SdoOperationModes.AreaZoom
                            _windowPictureBox.Cursor = SdoConstants.AreaZoomCursor
                        Case Else
                            _windowPictureBox.Cursor = SdoConstants.DefaultCursor
                    End Select
                    WindowClear()
                End If
                RaiseEvent OperationModeChange(Me, New EventArgs)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns the stored mouse-down value. This part only reads it.
    ''' </summary>
    Public ReadOnly Property OperationModeOfMouseDownTime() As SdoOperationModes
        Get
            Return _operationModeOfMouseDownTime
        End Get
    End Property
#End Region

#Region "実務操作モード"
    ''' <summary>
    ''' The setter passes Nothing as the argument, which replaces any argument stored by an earlier
    ''' SetActionMode call.
    ''' </summary>
    Public Property ActionMode() As SdoActionModes
        Get
            Return _actionMode
        End Get
        Set(ByVal Value As SdoActionModes)
            SetActionMode(Value, Nothing)
        End Set
    End Property
    Public ReadOnly Property ActionModeOfMouseDownTime() As SdoActionModes
        Get
            Return _actionModeOfMouseDownTime
        End Get
    End Property
    ''' <summary>
    ''' Holds the argument from the latest SetActionMode call, including calls that did not change
    ''' the mode.
    ''' </summary>
    Public ReadOnly Property ActiveActionArgument() As Object
        Get
            Return _activeActionArgument
        End Get
    End Property
    ''' <summary>
    ''' The argument is stored even when the mode is unchanged. Everything else, including the
    ''' event, happens only on a real mode change.
    ''' </summary>
    Public Sub SetActionMode(ByVal actionMode As SdoActionModes, ByVal argument As Object)
        _activeActionArgument = argument
        If actionMode <> _actionMode Then
            ' Any in-progress action state is dropped, and the overlay is cleared and refreshed
            ' before the new mode starts.
            _actionSelectionMouseDownd = False
            _actionMode = actionMode
            _activeActionShape = Nothing
            _activeActionShapes.Clear()
            WindowClear()
            WindowRefresh()
            ' Auto-scroll is off only in the 選択 mode and on in every other mode.
            Select Case actionMode
                Case SdoActionModes.選択
                    Me.AutoScroll = False
                Case Else
                    Me.AutoScroll = True
            End Select
            If Not _windowPictureBox Is Nothing Then
                _windowPictureBox.Cursor = SdoConstants.DefaultCursor
            End If
            RaiseEvent ActionModeChanged(Me, New EventArgs)
            ' 測定 posts a prompt, 選択 posts an empty message to clear it, and other modes leave the
            ' last message in place.
            Select Case actionMode
                Case SdoActionModes.測定
                    RaiseEvent ShowMessage(Me, New SdoShowMessage("X方向を選択してください"))
                Case SdoActionModes.選択
                    RaiseEvent ShowMessage(Me, New SdoShowMessage(""))
            End Select
        End If
    End Sub
    ''' <summary>
    ''' 選択 is always allowed. Any other mode is refused while IsActionOperating is True.
    ''' </summary>
    Public Function CanActionMode(ByVal actionMode As SdoActionModes) As Boolean
        '処理の入り口
        Dim result As Boolean = False
        If actionMode = SdoActionModes.選択 Then
            result = True
        Else
            If Not IsActionOperating() Then
                Select Case actionMode
                    Case SdoActionModes.貼り付け
                        result = True
                    Case SdoActionModes.接続ポイント, SdoActionModes.所在ポイント
                        ' These two modes need exactly one selected shape. With zero or two
                        ' selected, the result stays False.
                        If _selection.Count <> 1 Then
                        Else

                            result = True
                        End If
                    Case Else

                        result = True
                End Select
            End If
        End If
        Return result
    End Function


    ''' <summary>
    ''' Takes the first key in StartingPointShapeKeys. It returns Nothing when the page has no
    ''' starting-point shape.
    ''' </summary>
    Public Function GetStartingPointShape() As SdoShape
        Dim startingPointShape As SdoShape = Nothing
        If 0 < _shapes.StartingPointShapeKeys.Count Then
            startingPointShape = _shapes.Item(_shapes.StartingPointShapeKeys.Item(0))
        End If
        Return startingPointShape

    End Function
    ''' <summary>
    ''' Gives the shift from this page's starting-point centre to the other page's. Source centre
    ''' (10,20) and target centre (15,5) give (5,-15).
    ''' </summary>
    Public Function GetPageOffset(ByVal page As SdoPage) As SdoPoint
        Dim offset As New SdoPoint(0, 0)
        ' The offset stays (0,0) for the same page, when either page has no starting-point shape,
        ' or when the two centres are identical.
        If Not page Is Me Then
            Dim sourceStartingPointShape As SdoShape = GetStartingPointShape()
            Dim targetStartingPointShape As SdoShape = page.GetStartingPointShape()
            If sourceStartingPointShape IsNot Nothing AndAlso targetStartingPointShape IsNot Nothing AndAlso _
                Not sourceStartingPointShape.Center.Identical(targetStartingPointShape.Center) Then
                offset.X = targetStartingPointShape.Center.X - sourceStartingPointShape.Center.X
                offset.Y = targetStartingPointShape.Center.Y - sourceStartingPointShape.Center.Y
            End If
        End If
        Return offset
    End Function
    ''' <summary>
    ''' The overloads without a pin use the top-most pin of the first pasted shape, and the ones
    ''' without intervals pass -1 for both. That default pin is read before the full overload's own
    ''' checks run.
    ''' </summary>
    Public Sub SetPasteAction(ByVal pasteShapes As SdoShapes)
        SetPasteAction(pasteShapes, pasteShapes.First.TopMost.Pin, False, False, -1, -1, Nothing)
    End Sub
    Public Sub SetPasteAction(ByVal pasteShapes As SdoShapes, ByVal argument As Object)
        SetPasteAction(pasteShapes, pasteShapes.First.TopMost.Pin, False, False, -1, -1, argument)
    End Sub
    Public Sub SetPasteAction(ByVal pasteShapes As SdoShapes, ByVal extensionOperationX As Boolean, ByVal extensionOperationY As Boolean)
        SetPasteAction(pasteShapes, pasteShapes.First.TopMost.Pin, extensionOperationX, extensionOperationY, -1, -1, Nothing)
    End Sub
    Public Sub SetPasteAction(ByVal pasteShapes As SdoShapes, ByVal extensionOperationX As Boolean, ByVal extensionOperationY As Boolean, ByVal argument As Object)
        SetPasteAction(pasteShapes, pasteShapes.First.TopMost.Pin, extensionOperationX, extensionOperationY, -1, -1, argument)
    End Sub
    Public Sub SetPasteAction(ByVal pasteShapes As SdoShapes, ByVal pasteShapesPin As SdoPoint, ByVal extensionOperationX As Boolean, ByVal extensionOperationY As Boolean)
        SetPasteAction(pasteShapes, pasteShapesPin, extensionOperationX, extensionOperationY, -1, -1, Nothing)
    End Sub
    Public Sub SetPasteAction(ByVal pasteShapes As SdoShapes, ByVal pasteShapesPin As SdoPoint, ByVal extensionOperationX As Boolean, ByVal extensionOperationY As Boolean, ByVal argument As Object)
        SetPasteAction(pasteShapes, pasteShapesPin, extensionOperationX, extensionOperationY, -1, -1, argument)
    End Sub
    Public Sub SetPasteAction(ByVal pasteShapes As SdoShapes, ByVal pasteShapesPin As SdoPoint, ByVal extensionOperationX As Boolean, ByVal extensionOperationY As Boolean, ByVal intervalX As Double, ByVal intervalY As Double)
        SetPasteAction(pasteShapes, pasteShapesPin, extensionOperationX, extensionOperationY, intervalX, intervalY, Nothing)
    End Sub
    Public Sub SetPasteAction(ByVal pasteShapes As SdoShapes, ByVal pasteShapesPin As SdoPoint, ByVal extensionOperationX As Boolean, ByVal extensionOperationY As Boolean, ByVal intervalX As Double, ByVal intervalY As Double, ByVal argument As Object)
        '処理の入り口
        If Not pasteShapes Is Nothing AndAlso 0 < pasteShapes.Count AndAlso Not IsActionOperating() Then
            ' SetActionMode clears _activeActionShapes, which is then replaced below by a new
            ' collection.
            SetActionMode(SdoActionModes.貼り付け, argument)   'ここでモード種別を保持
            If 0 < _selection.Count Then      '選択がある場合
                ' An existing selection is cleared and redrawn so it is not shown while the pasted
                ' shapes are being placed.
                _selection.Clear()      '解除
                Draw()
            End If

            _activeActionShape = Nothing
            ' The copy is built for the page the pasted shapes came from, and _activeActionShape
            ' stays Nothing. IsActionOperating therefore returns False right after this call.
            _activeActionShapes = New SdoShapes(pasteShapes.Page)
            _activeActionShapes.Import(pasteShapes)     '選択されている図形の複製作成

            '貼り付け関連情報の保持
            _pasteShapesPin = pasteShapesPin
            _pasteShapesExtensionOperationX = extensionOperationX
            _pasteShapesExtensionOperationY = extensionOperationY
            _pasteShapesIntervalX = intervalX
            _pasteShapesIntervalY = intervalY

            ' The cursor is mapped from screen to picture-box client coordinates and then to world
            ' coordinates, so this needs an existing window and screen graphics.
            Dim pointInSdoshape As SdoPoint = _screenGraphics.GetWorldPoint(_windowPictureBox.PointToClient(Control.MousePosition))

            ' The preview is drawn shifted by the cursor minus the pin. A cursor at world (100,50)
            ' with pin (20,10) draws the shapes moved by (80,40).
            _activeActionShapes.DrawMoving(_mouseActionDrawArgs, pointInSdoshape.X - _pasteShapesPin.X, pointInSdoshape.Y - _pasteShapesPin.Y)

        End If
    End Sub
    ''' <summary>
    ''' True only when all three hold: the mode is not 選択, an active action shape is set, and the
    ''' active action shape list is not empty.
    ''' </summary>
    Public Function IsActionOperating() As Boolean
        Dim result As Boolean = False
        If Not _actionMode = SdoActionModes.選択 AndAlso _
        Not _activeActionShape Is Nothing AndAlso Not _activeActionShapes.Count = 0 Then
            result = True
        End If
        Return result
    End Function
#End Region

#Region "用紙"
    ''' <summary>
    ''' _paper is replaced from SdoConstants.Papers only when the key changes.
    ''' </summary>
    Public Property PaperKey() As SdoPaperKeys
        Get
            Return _paper.Key
        End Get
        Set(ByVal Value As SdoPaperKeys)
            If _paper.Key <> Value Then
                _paper = SdoConstants.Papers.Item(Value)
            End If
        End Set
    End Property
    Public ReadOnly Property Paper() As SdoPaper
        Get
            Return _paper
        End Get
    End Property
    ''' <summary>
    ''' All shape text is refreshed only when the scale actually changes.
    ''' </summary>
    Public Property PaperScale() As Double
        Get
            Return _paperScale
        End Get
        Set(ByVal Value As Double)
            If _paperScale <> Value Then
                _paperScale = Value
                _shapes.RefreshAllText()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The Original key uses the stored custom size. Every other key asks the paper for its size in
    ''' the current orientation.
    ''' </summary>
    Public ReadOnly Property PaperSize() As Size
        Get
            If _paper.Key = SdoPaperKeys.Original Then
                Return _paperOriginalSize
            Else
                Return _paper.GetSize(_paperOrientation)
            End If
        End Get
    End Property
    Public Property PaperOriginalSize() As Size
        Get
            Return _paperOriginalSize
        End Get
        Set(ByVal Value As Size)
            _paperOriginalSize = Value
        End Set
    End Property
    ''' <summary>
    ''' Scales the paper size by PaperScale: 210x297 at scale 2 gives 420x594.
    ''' </summary>
    Public ReadOnly Property PaperWorldSize() As SdoSize
        Get
            With PaperSize
                Return New SdoSize(.Width * _paperScale, .Height * _paperScale)
            End With
        End Get
    End Property
    ''' <summary>
    ''' Converts the world size to device pixels through the given graphics, so the result depends
    ''' on that graphics' scale.
    ''' </summary>
    Public ReadOnly Property PaperDeviceSize(ByVal g As SdoGraphics) As Size
        Get
            With PaperWorldSize
                Return New Size(g.GetDeviceWidth(.Width), g.GetDeviceHeight(.Height))
            End With
        End Get
    End Property
    Public Property PaperOrientation() As SdoPaperOrientations
        Get
            Return _paperOrientation
        End Get
        Set(ByVal Value As SdoPaperOrientations)
            ' Changing orientation swaps the custom size's width and height, turning 210x297 into
            ' 297x210. This goes through the PaperOriginalSize setter.
            If _paperOrientation <> Value Then
                _paperOrientation = Value
                PaperOriginalSize = New Size(_paperOriginalSize.Height, _paperOriginalSize.Width)
            End If
        End Set
    End Property
    Public Property PaperVisible() As Boolean
        Get
            Return _paperVisible
        End Get
        Set(ByVal Value As Boolean)
            ' The value is always stored. It reaches the screen draw args now if they exist, or
            ' when AllocateDrawArgs next builds them.
            _paperVisible = Value
            If Not _screenDrawArgs Is Nothing Then
                _screenDrawArgs.PaperDraw = Value
            End If
        End Set
    End Property
    Public Property PaperAnchor() As System.Windows.Forms.AnchorStyles
        Get
            Return _paperAnchor
        End Get
        Set(ByVal Value As System.Windows.Forms.AnchorStyles)
            If _paperAnchor <> Value Then
                _paperAnchor = Value
            End If
        End Set
    End Property
    Public Property PaperHeaderText() As String
        Get
            Return _paperHeaderText
        End Get
        Set(ByVal Value As String)
            _paperHeaderText = Value
        End Set
    End Property
    Public Property PaperMarginPixel() As Point
        Get
            Return _paperMarginPixel
        End Get
        Set(ByVal Value As Point)
            _paperMarginPixel = Value
        End Set
    End Property
    ''' <summary>
    ''' Restores the margin from SdoConstants.PaperMarginPixel.
    ''' </summary>
    Public Sub ResetPaperMargin()
        _paperMarginPixel = SdoConstants.PaperMarginPixel
    End Sub
    ''' <summary>
    ''' Chooses a printer PaperSize in three steps: a Kind equal to the paper key's value (skipped
    ''' for Original and A1), then a size match in either orientation, and last a custom size named
    ''' after the page text.
    ''' </summary>
    Public Function GetPaperSize(ByVal paperSizes As PrinterSettings.PaperSizeCollection) As PaperSize
        Dim pageSize As Size = PaperSize
        ' PaperSize is converted from millimetres to hundredths of an inch: 210x297 becomes
        ' 8.27x11.69 inches, and CInt rounds them to 827x1169.
        Dim defaultPaperSize As PaperSize = New PaperSize(_text, CInt(ConvertMilliToInch(pageSize.Width) * 100), CInt(ConvertMilliToInch(pageSize.Height) * 100))
        Dim printPaperSize As PaperSize = Nothing
        Select Case _paper.Key
            Case SdoPaperKeys.Original, SdoPaperKeys.A1
            Case Else
                For Each candidate As PaperSize In paperSizes
                    If candidate.Kind = _paper.Key Then
                        printPaperSize = candidate
                        Exit For
                    End If
                Next
        End Select
        If printPaperSize Is Nothing Then
            For Each candidate As PaperSize In paperSizes
                ' Width and height are also compared swapped, so a landscape entry matches a
                ' portrait page of the same dimensions.
                If (candidate.Width = defaultPaperSize.Width AndAlso _
                 candidate.Height = defaultPaperSize.Height) OrElse _
                (candidate.Width = defaultPaperSize.Height AndAlso _
                candidate.Height = defaultPaperSize.Width) Then
                    printPaperSize = candidate
                    Exit For
                End If
            Next
        End If
        If printPaperSize Is Nothing Then
            printPaperSize = defaultPaperSize
        End If
        Return printPaperSize
    End Function
    ''' <summary>
    ''' One inch is 25.4 mm: 297 mm gives about 11.69.
    ''' </summary>
    Public Function ConvertMilliToInch(ByVal milli As System.Single) As System.Single
        Return CSng(milli / 25.4)
    End Function
#End Region

#Region "グリッド"
    ''' <summary>
    ''' The value is always stored. It is pushed to the screen draw args now if they exist, or
    ''' picked up when they are next built.
    ''' </summary>
    Public Property GridVisible() As Boolean
        Get
            Return _gridVisible
        End Get
        Set(ByVal Value As Boolean)
            _gridVisible = Value
            If Not _screenDrawArgs Is Nothing Then
                _screenDrawArgs.GridDraw = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The grid interval and line settings are only stored here, with no redraw.
    ''' </summary>
    Public Property GridHorizonInterval() As Double
        Get
            Return _gridHorizonInterval
        End Get
        Set(ByVal Value As Double)
            _gridHorizonInterval = Value
        End Set
    End Property
    Public Property GridVerticalInterval() As Double
        Get
            Return _gridVerticalInterval
        End Get
        Set(ByVal Value As Double)
            _gridVerticalInterval = Value
        End Set
    End Property
    Public Property GridLineColor() As Color
        Get
            Return _gridLineColor
        End Get
        Set(ByVal Value As Color)
            _gridLineColor = Value
        End Set
    End Property
    Public Property GridLineStyle() As DashStyle
        Get
            Return _gridLineStyle
        End Get
        Set(ByVal Value As DashStyle)
            _gridLineStyle = Value
        End Set
    End Property
    Public Property GridLineWidth() As Double
        Get
            Return _gridLineWidth
        End Get
        Set(ByVal Value As Double)
            _gridLineWidth = Value
        End Set
    End Property
#End Region

#Region "アプリケーション保持情報"
    ''' <summary>
    ''' An object kept for the calling application. The page itself does not use it here.
    ''' </summary>
    Public Property Tag() As Object
        Get
            Return _tag
        End Get
        Set(ByVal Value As Object)
            _tag = Value
        End Set
    End Property
#End Region

#Region "環境色"
    ''' <summary>
    ''' Rebuilds all draw args from the current EnvironmentColors.Paper and redraws, but only when
    ''' the screen graphics exist.
    ''' </summary>
    Public Sub RefreshEnvironmentColors()
        AllocateDrawArgs()
        If Not _screenGraphics Is Nothing Then
            Draw()
        End If
    End Sub
#End Region

#Region "描画プロパティー"
    ''' <summary>
    ''' Stored always and pushed to the screen draw args when they exist, as for PaperVisible and
    ''' GridVisible.
    ''' </summary>
    Public Property LineWidthDraw() As Boolean
        Get
            Return _lineWidthDraw
        End Get
        Set(ByVal Value As Boolean)
            _lineWidthDraw = Value
            If Not _screenDrawArgs Is Nothing Then
                _screenDrawArgs.LineWidthDraw = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stored and pushed to the screen draw args in the same way as LineWidthDraw.
    ''' </summary>
    Public Property LineWidthEdgeDraw() As Boolean
        Get
            Return _lineWidthEdgeDraw
        End Get
        Set(ByVal Value As Boolean)
            _lineWidthEdgeDraw = Value
            If Not _screenDrawArgs Is Nothing Then
                _screenDrawArgs.LineWidthEdgeDraw = Value
            End If
        End Set
    End Property
#End Region

End Class
