' SdoPage holds one drawing page of a collection: its layers, shapes, shape selection and undo
' buffers, plus the paper, grid, zoom and mouse-action state used when it is shown in a window.
' The constructor creates the child collections with the page as their owner, fills in paper and
' grid defaults, and registers the default layer before making it active. ActiveLayerKey and
' ActiveLayer work as a pair: the key is stored freely, and the layer lookup checks it against the
' layer collection. Dispose detaches any window, disposes the child collections and clears the
' owner's active item if it points here. Two helpers report the single layer that all selected
' shapes share.
Imports System.Drawing
Imports System.Windows.Forms
Imports Belsara.DrawingObjects.BaseCollections
Imports System.ComponentModel

<Serializable()>
Partial Public Class SdoPage
    Inherits DataCountKeyObjectItemBase(Of SdoPages, SdoPage)
#Region " Fields "
    ''' <summary>
    ''' One instance is shared by every page and created once with the class; the field is
    ''' read-only, so the reference never changes, though its contents may.
    ''' </summary>
    <NonSerialized()>
    Public Shared ReadOnly ActionModeItems As New SdoActionModeItems
#End Region '/Fields

#Region " Events "
    ''' <summary>
    ''' ActiveLayerChanged is raised by OnActiveLayerChanged whenever ActiveLayerKey takes a new
    ''' value.
    ''' </summary>
    Public Event ZoomChanged As ZoomChangedEventHandler
    Public Event ActiveLayerChanged As ActiveLayerChangedEventHandler
    Public Event ActiveRegionFindLayersChanged As ActiveRegionFindLayersChangedEventHandler
    Public Event OperationModeChange As OperationModeChangeEventHandler
    Public Event ActionModeChanged As ActionModeChangedEventHandler
    Public Event WindowClientGotFocus As WindowClientGotFocusEventHandler
    Public Event WindowClientLostFocus As WindowClientLostFocusEventHandler
    Public Event ShapeAdding As ShapeAddingEventHandler
    Public Event ShapeAdded As ShapeAddedEventHandler
    Public Event ShapeAddOperated As ShapeAddOperatedEventHandler
    Public Event ShapeDeleting As ShapeDeletingEventHandler
    Public Event ShapeDeleted As ShapeDeletedEventHandler
    Public Event ShapeMoving As ShapeMovingEventHandler
    Public Event ShapeMoved As ShapeMovedEventHandler
    Public Event ShapeRestoring As ShapeRestoringEventHandler
    Public Event ShapeSelected As ShapeSelectedEventHandler
    Public Event ShapePointSearching As ShapePointSearchingEventHandler
    Public Event ShapeQueryContinueInput As ShapeQueryContinueInputEventHandler
    Public Event ShapeVertexEditing As ShapeVertexEditingEventHandler
    Public Event MouseDoubleClick As MouseDoubleClickEventHandler
    Public Event MouseDown As MouseDownEventHandler
    Public Event MouseMove As MouseMoveEventHandler
    Public Event MouseUp As MouseUpEventHandler
    Public Event MouseZoom As MouseZoomEventHandler
    Public Event PreviewKeyDown As PreviewKeyDownEventHandler
    Public Event ConnectPointHited As ConnectPointHitedEventHandler
    Public Event ConnectPointNon As ConnectPointNonEventHandler
    Public Event Resize As ResizeEventHandler
    Public Event ShowMessage As ShowMessageEventHandler
    Public Event Measuring As MeasuringEventHandler
    Public Event Progress As ProgressEventHandler
    Public Event PageScroll As PageScrollEventHandler
#End Region '/Events


#Region " Window Fields "
    ''' <summary>
    ''' Dispose calls DisposeWindow only when this is set, so a non-Nothing value marks a page that
    ''' currently has a window attached.
    ''' </summary>
    Protected WithEvents _ownerContainer As Control
    Protected _activating As Boolean
    Protected _windowPanel As Panel
    Protected WithEvents _windowPictureBox As PictureBox
    Public WindowPictureBoxFocus As Boolean
    Protected WithEvents _windowVScrollBar As VScrollBar
    Protected WithEvents _windowHScrollBar As HScrollBar
    Protected WithEvents _autoScrollTimer As Timer
    Protected _windowScrollbarVisible As Boolean
    Protected _screenGraphics As SdoGraphics
    Protected _windowGraphics As SdoGraphics
    Protected _screenDrawArgs As SdoShapeDrawArgs
    Protected _shapeSelectionDrawArgs As SdoShapeSelectionDrawArgs
    Protected _mouseActionDrawArgs As SdoMouseActionDrawArgs
    Protected _lineWidthDraw As Boolean
    Protected _lineWidthEdgeDraw As Boolean
#End Region '/Window Fields

    Protected _paper As SdoPaper
    Protected _paperScale As Double
    Protected _paperOrientation As SdoPaperOrientations

    Protected _paperMarginPixel As Point
    ''' <summary>
    ''' Taken from _paper for _paperOrientation in the constructor, so it depends on both of them.
    ''' </summary>
    Protected _paperOriginalSize As Size
    Protected _paperVisible As Boolean
    Protected _paperHeaderText As String
    Protected _paperAnchor As AnchorStyles

    Protected _gridVisible As Boolean
    Protected _gridHorizonInterval As Double
    Protected _gridVerticalInterval As Double
    Protected _gridLineColor As Color
    Protected _gridLineStyle As Drawing2D.DashStyle
    Protected _gridLineWidth As Double

    ''' <summary>
    ''' Held as a percentage, so the default is 100.0 rather than 1.0.
    ''' </summary>
    Protected _zoom As Double

    Protected _operationMode As SdoOperationModes
    Protected _operationModeOfMouseDownTime As SdoOperationModes
    Protected _handScrolling As Boolean 'Action mode is Hand scrolling
    Protected _areaZooming As Boolean  'Action mode is Area Zoom
    Protected _areaZoomFirstLocation As SdoPoint
    Protected _activeActionShapes As SdoShapes
    Protected _activeActionShape As SdoShape
    Protected _activeActionArgument As Object
    Protected _mouseDownButton As MouseButtons
    Protected _mouseDownLocation As SdoPoint
    Protected _mouseDownShape As SdoShape
    Protected _mouseDownShapeEditHandle As SdoShapeEditHandle
    Protected _mouseDownHitTestRect As SdoRectRegion
    Protected _mouseDownHitShapes As SdoShapeCollection
    Protected _mouseDownShapeFunctionPointIndex As Integer
    Protected _mouseMoveLocation As SdoPoint

    Protected _mouseDoubleClicked As Boolean

    Protected _actionMode As SdoActionModes
    Protected _actionModeOfMouseDownTime As SdoActionModes
    Protected _actionModeContinue As Boolean
    Protected _actionMouseDownButton As MouseButtons
    Protected _actionMouseDownLocation As SdoPoint
    Protected _actionMouseMoveLocation As SdoPoint
    Protected _actionMouseMovedShapeFunctionPointStatus As Boolean
    Protected _actionMouseSaveCursor As Cursor
    Protected _actionSelectionMouseDownd As Boolean
    Protected _actionSelectionMouseMoving As Boolean
    Protected _actionSelectionMouseMoved As Boolean

    Protected _pasteShapesPin As SdoPoint
    Protected _pasteShapesExtensionOperationX As Boolean
    Protected _pasteShapesExtensionOperationY As Boolean
    Protected _pasteShapesIntervalX As Double
    Protected _pasteShapesIntervalY As Double
    Protected _pasteShapesCountX As Integer
    Protected _pasteShapesCountY As Integer
    Protected _pasteShapesStepX As Double
    Protected _pasteShapesStepY As Double
    Protected _undoBuffers As SdoUndoBuffers
    Protected _windowEnterFocus As Boolean
    Protected _tag As Object

    ''' <summary>
    ''' Fields marked NonSerialized are not written when the page is serialized. Deserialization
    ''' does not run the constructor, so a deserialized page holds Nothing, or 0 for the key, in
    ''' these fields.
    ''' </summary>
    <NonSerialized()>
    Protected WithEvents _layers As SdoLayers
    <NonSerialized()>
    Protected _activeLayerKey As Integer
    <NonSerialized()>
    Protected _activeRegionFindLayerKeys As List(Of Integer)
    <NonSerialized()>
    Protected WithEvents _shapes As SdoShapes
    <NonSerialized()>
    Protected _selection As SdoShapeSelection

#Region " Thumbs Cache "
#End Region '/Thumbs Cache

#Region " New "
    ''' <summary>
    ''' A page starts on A4 portrait at scale 1 and 100% zoom, in 選択 mode, with the "#General"
    ''' layer as its active layer. The owner may be Nothing, as for the clipboard page.
    ''' </summary>
    Public Sub New(ByVal ownerCollection As SdoPages, ByVal key As Integer)
        MyBase.New(ownerCollection, key)

        ' These collections are built first because the layer registration at the end of the
        ' constructor needs _layers to exist. Each one receives Me as its owning page.
        _layers = New SdoLayers(Me)
        _shapes = New SdoShapes(Me)
        _selection = New SdoShapeSelection(Me)
        _undoBuffers = New SdoUndoBuffers(Me)
        _activeActionShapes = New SdoShapes(Me)
        _activeRegionFindLayerKeys = New List(Of Integer)

        _paper = SdoConstants.Papers.Item(SdoPaperKeys.A4)
        _paperOrientation = SdoPaperOrientations.Portrait
        _paperScale = 1.0
        _paperMarginPixel = SdoConstants.PaperMarginPixel
        ' This must come after the orientation is set, because the size is read for that
        ' orientation.
        _paperOriginalSize = _paper.GetSize(_paperOrientation)
        _paperVisible = True
        _paperHeaderText = ""
        _paperAnchor = AnchorStyles.None

        _gridVisible = False
        _gridHorizonInterval = 10.0
        _gridVerticalInterval = 10.0
        _gridLineColor = Color.LightGray
        _gridLineStyle = Drawing2D.DashStyle.Dot
        _gridLineWidth = 0.0

        _zoom = 100.0
        _windowScrollbarVisible = True
        _operationMode = SdoOperationModes.Shape
        _actionMode = SdoActionModes.選択

        ' The field is assigned directly rather than through ActiveLayerKey, so no
        ' ActiveLayerChanged event fires during construction. The layer is added before it is made
        ' active, so ActiveLayer finds it right away.
        _layers.Add(SdoLayers.GeneralKey, SdoConstants.DefaultLayerName)
        _activeLayerKey = SdoLayers.GeneralKey
    End Sub

    ''' <summary>用紙の描画先での大きさ（PaperDeviceSize と同じ）。</summary>
    Default Public ReadOnly Property Item(ByVal g As SdoGraphics) As Size
        Get
            Return PaperDeviceSize(g)
        End Get
    End Property
#End Region

#Region " Public Properties "
#Region " Reference "
    Public ReadOnly Property Root As SdoRoot
        Get
            ' A page without an owner collection, such as the clipboard page, has no root, and
            ' this returns Nothing instead of throwing.
            If _ownerCollection Is Nothing Then Return Nothing
            Return _ownerCollection.Root
        End Get
    End Property

    Public ReadOnly Property EnvironmentColors As SdoEnvironmentColors
        Get
            ' Unlike Root, this dereferences the owner collection without a check, so it needs a
            ' page that belongs to a collection.
            Return _ownerCollection.Root.EnvironmentColors
        End Get
    End Property
#End Region '/Reference

#Region " Layers "
    Public ReadOnly Property Layers As SdoLayers
        Get
            Return _layers
        End Get
    End Property

    Public Property ActiveLayerKey As Integer
        Get
            Return _activeLayerKey
        End Get

        Set(ByVal value As Integer)
            ' Assigning the current key again raises nothing. The new key is not checked against
            ' _layers, so ActiveLayer may return Nothing afterwards.
            If value <> _activeLayerKey Then
                _activeLayerKey = value
                OnActiveLayerChanged(New EventArgs())
            End If
        End Set
    End Property

    Public ReadOnly Property ActiveLayer As SdoLayer
        Get
            ' This guard turns a key with no matching layer into Nothing instead of a failed
            ' lookup.
            If Not _layers.Contains(_activeLayerKey) Then Return Nothing
            Return _layers(_activeLayerKey)
        End Get
    End Property
#End Region '/Layers

#Region " Shapes "
#Region " Selection "
#Region " Condition - Any Shape "
#End Region '/Condition - Any Shape
#End Region '/Selection

#End Region '/Shapes

#Region " Window "
#End Region '/Window

#End Region '/Public Properties

#Region " Methods "
#Region " Protected Methods "
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The _disposed flag makes repeated Dispose calls do nothing after the first.
        If Not _disposed Then
            ' Child objects are disposed only on the explicit Dispose path, not when called from a
            ' finalizer.
            If disposing Then
                'Remove Window Control Handler
                If _ownerContainer IsNot Nothing Then DisposeWindow()

                _selection.Dispose()
                _shapes.Dispose()
                _layers.Dispose()
                _undoBuffers.Dispose()

                ' This keeps the owner collection from keeping a disposed page as its active item.
                ' The check on Me leaves another active page untouched.
                If _ownerCollection IsNot Nothing AndAlso _ownerCollection.ActiveItem Is Me Then _ownerCollection.ActiveItem = Nothing
            End If

            ' These references are cleared on both the disposing and the finalizer path, so the
            ' page no longer holds on to them either way.
            _activeActionShapes = Nothing
            _activeActionShape = Nothing
            _activeActionArgument = Nothing
            _ownerContainer = Nothing

            _selection = Nothing
            _shapes = Nothing
            _layers = Nothing
            _undoBuffers = Nothing
            _paper = Nothing

            ' The base class is disposed last and only once, inside the same guard.
            MyBase.Dispose(disposing)
        End If
    End Sub
#End Region '/Protected Methods

#Region " Protected Events "

    Protected Sub OnActiveLayerChanged(ByVal e As EventArgs)
        RaiseEvent ActiveLayerChanged(Me, e)
    End Sub

#End Region '/Protected Events

#End Region '/Methods

#Region " Public Function "
    ''' <summary>
    ''' The result is the layer key shared by every selected shape, or -1 when nothing is selected
    ''' or the shapes sit on different layers. For example, shapes on layers 3, 3, 5: the key starts
    ''' at 3, index 1 matches, and index 2 differs, so the result is -1. For 3, 3, 3 the loop ends
    ''' with 3.
    ''' </summary>
    Public Function GetSelectedShapeLayerKey() As Integer
        Dim layerKey As Integer
        If _selection.Count = 0 Then
            layerKey = -1
        Else
            Dim shapes As SdoShapeCollection = _selection.ToShapeCollection
            layerKey = shapes.Item(0).LayerKey
            Dim si As Integer
            ' The loop starts at index 1 because index 0 set the reference key. It stops at the
            ' first mismatch, since one mismatch already decides the result.
            For si = 1 To shapes.Count - 1
                If shapes.Item(si).LayerKey <> layerKey Then
                    layerKey = -1
                    Exit For
                End If
            Next
        End If
        Return layerKey
    End Function
    Public Function GetSelectedShapeLayer() As SdoLayer
        Dim layerKey As Integer = GetSelectedShapeLayerKey()
        ' Both an empty and a mixed selection give -1, which ends here as Nothing as long as no
        ' layer uses -1 as its key.
        If Not _layers.Contains(layerKey) Then Return Nothing
        Return _layers(layerKey)
    End Function
#End Region '/Public Function
End Class
