' Keeps the drawing's model in step with the active page when shapes are deleted or moved, through
' three page event handlers. ShapeDeleting runs before removal: it may cancel the whole deletion,
' either for a partial change to a hybrid outdoor-unit set or for a guarded label, and otherwise
' removes each shape's tagged object from the collection of the system or document that holds it.
' ShapeDeleted and ShapeMoved run afterwards: they classify the affected shapes, recollect polygon
' shapes for the current input mode and set the shared _refresh flags. Both then call
' AfterEditProcedure; ShapeDeleted follows with a capacity-ratio size-up and a toolbox refresh
' event, and ShapeMoved follows with a selection event and a redraw.
Option Explicit On

Imports System.Drawing.Drawing2D
Imports Belsara.DrawingObjects
Imports Belsara.DocumentObjects
Imports Belsara.CoreObjects
Imports Talvato.SpgGlobalModule
Imports C1.Win.C1FlexGrid
Imports Belsara.eben3Connector

Partial Friend Class SPGDSSdoWrapper
    Inherits SdoWrapperBase

    'ShapeDeleted
    Private Sub _sdoActivePage_ShapeDeleted(sender As Object, e As SdoShapesEventArgs) Handles _sdoActivePage.ShapeDeleted
        ' These three flags are gathered over the whole deleted set, so each follow-up step runs
        ' at most once however many shapes were removed.
        Dim toolBoxRefresh As Boolean = False
        Dim branchRefresh As Boolean = False
        Dim mainSizeUpRefresh As Boolean = False

        For Each s As SdoShape In e.Shapes
            If s.LayerKey = ReservedLayerKeys.Unit AndAlso s.ShapeType = SdoShapeTypes.イメージ Then
                toolBoxRefresh = True
                ' Deleting any outdoor-unit image on the unit layer clears the system's
                ' SetOutdoorUnit, whether or not that unit was a member of the set.
                If TypeOf s.Tag Is OutdoorUnit Then
                    If _activeSystem.SetOutdoorUnit IsNot Nothing Then
                        _activeSystem.SetOutdoorUnit = Nothing
                    End If
                End If
            ElseIf s.LayerKey = ReservedLayerKeys.RefrigerantTubing AndAlso s.ShapeType = SdoShapeTypes.直角ポリライン Then
                branchRefresh = True
            ElseIf TypeOf (s.Tag) Is Reducer Then
                Dim r As Reducer = DirectCast(s.Tag, Reducer)
                ' Only the reducer's first inbound item is examined; a reducer with no inbound
                ' items, or with a first item that is not a Tube, leaves the flag unchanged.
                If r.InItems.Count > 0 AndAlso TypeOf (r.InItems(0)) Is Tube Then
                    Dim tube As Tube = DirectCast(r.InItems(0), Tube)
                    ' Example: a feeding tube with SizeUpedByMain50 = False and SizeUpedByDeltaL =
                    ' False sets the flag; if either of them is True, the flag keeps its earlier
                    ' value.
                    If tube.SizeUpedByMain50 = False AndAlso tube.SizeUpedByDeltaL = False Then
                        mainSizeUpRefresh = True
                    End If
                End If
            End If
        Next

        ' Polygon shapes are recollected only for non-Edit actions, and only for these three input
        ' modes; any other mode collects nothing. No undo buffer is passed here.
        If e.ActionType <> ShapeEventActionTypes.Edit Then
            Select Case _inputMode
                Case InputModeTypes.冷媒配管
                    CollectPolygonShapes(_sdoActivePage.Shapes, Talvato.SpgGlobalModule.ReservedLayerKeys.RefrigerantTubing, Nothing)
                Case InputModeTypes.操作配線
                    CollectPolygonShapes(_sdoActivePage.Shapes, Talvato.SpgGlobalModule.ReservedLayerKeys.ControlWiring, Nothing)
                    ' Each wiring mode refreshes its matching wiring decoration only after its
                    ' layer has been recollected.
                    _activeSystem.RefreshControlWiringDecoration()
                Case InputModeTypes.電源配線
                    CollectPolygonShapes(_sdoActivePage.Shapes, Talvato.SpgGlobalModule.ReservedLayerKeys.PowerSupplyWiring, Nothing)
                    _activeSystem.RefreshPowerSupplyWiringDecoration()
            End Select
        End If

        ' The page's undo buffers are cleared when such a reducer was deleted, before the flags
        ' are set and AfterEditProcedure runs.
        If mainSizeUpRefresh Then
            _sdoActivePage.UndoBuffers.Clear()
        End If

        ' _refreshBranch is only ever set here, never cleared, so a branch refresh that is already
        ' pending survives a deletion that contains no tubing.
        If branchRefresh Then
            _refreshBranch = True
        End If
        ' These flags are set on every deletion regardless of what was removed, ahead of the call
        ' to AfterEditProcedure.
        _refreshConnection = True
        _refreshModelName = True
        _refreshErrorList = True
        _refreshResult = True
        _refreshGenerateAccessories = True
        _refreshCleanlessPipingKit = True
        _refreshMainTubeSizeUp = True

        ' False is passed here, whereas ShapeMoved passes _directShapeMoved.
        Me.AfterEditProcedure(False)

        ' Capacity-ratio size-up runs after AfterEditProcedure, and only while a system is active.
        If _activeSystem IsNot Nothing Then
            _activeSystem.AutoSizeUpByCapacityRatio()
        End If

        ' RefreshToolBox is raised last, once, and only if a unit-layer image was among the
        ' deleted shapes.
        If toolBoxRefresh Then
            RaiseEvent RefreshToolBox()
        End If
    End Sub

    'ShapeDeleting
    Private Sub _sdoActivePage_ShapeDeleting(ByVal sender As Object, ByVal e As SdoCancelShapesEventArgs) Handles _sdoActivePage.ShapeDeleting
        ' The hybrid guard applies only when the system's outdoor unit division has one of the two
        ' GHP_EP hybrid group keys and a SetOutdoorUnit exists.
        If _activeSystem IsNot Nothing Then
            If _activeSystem.OutdoorUnitDivision IsNot Nothing Then
                If _activeSystem.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム _
                    OrElse _activeSystem.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル Then
                    If _activeSystem.SetOutdoorUnit IsNot Nothing Then
                        ' i counts the deleted outdoor-unit images that are members of the current
                        ' set. Example: with 3 units in the set, deleting 1 or 2 of them gives i
                        ' <> 3 and cancels the deletion; deleting all 3, or none, lets it
                        ' continue.
                        Dim i As Integer = 0
                        For Each s As SdoShape In e.Shapes
                            If s.ShapeType = SdoShapeTypes.イメージ AndAlso TypeOf s.Tag Is OutdoorUnit Then
                                If _activeSystem.SetOutdoorUnit.SetOutdoorUnits.Contains(DirectCast(s.Tag, OutdoorUnit).Key) Then
                                    i += 1
                                End If
                            End If
                        Next
                        If i > 0 Then
                            If _activeSystem.SetOutdoorUnit.SetOutdoorUnits.Count <> i Then
                                ' The message is shown and the method returns before any model
                                ' collection is touched, so nothing in the selection is removed.
                                MessageBox.Show("ハイブリッド空調システムは、組合せを変更できません。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                e.Cancel = True
                                Return
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' A label on layer 102 cannot be deleted on its own while its tube is still in the
        ' system. Selecting it together with its tube's shape allows it. Cancelling refuses the
        ' whole deletion; the labels are checked before anything is removed, so a refused
        ' deletion leaves the model untouched.
        For Each s As SdoShape In e.Shapes
            If s.ShapeType = SdoShapeTypes.テキスト AndAlso TypeOf (s.Tag) Is Comment AndAlso s.LayerKey = 102 Then
                Dim c As Comment = CType(s.Tag, Comment)
                ' Only these five statuses are guarded. A layer-102 comment with any other status,
                ' or one whose owner is not a Tube listed in _activeSystem.Tubes, passes this
                ' check.
                Select Case c.Status
                    Case CommentStatusKeys.Normal, _
                     CommentStatusKeys.Tube_LengthText, _
                     CommentStatusKeys.Tube_RenewalGaz, _
                     CommentStatusKeys.Tube_RenewalLiquid, _
                     CommentStatusKeys.Tube_RenewalDischarge
                        If c.OwnerObject IsNot Nothing AndAlso TypeOf c.OwnerObject Is Tube Then
                            If _activeSystem.Tubes.Contains(DirectCast(c.OwnerObject, Tube).Key) Then
                                If Not e.Shapes.Contains(DirectCast(c.OwnerObject, Tube).Shape) Then
                                    e.Cancel = True
                                    Return
                                End If
                            End If
                        End If
                End Select
            End If
        Next

        ' Each shape is dispatched by shape type and then by the runtime type of its Tag. Contains
        ' is checked before every Remove, so a key already absent from its collection is skipped
        ' quietly.
        For Each s As SdoShape In e.Shapes
            Select Case s.ShapeType
                Case SdoShapeTypes.イメージ
                    If TypeOf (s.Tag) Is OutdoorUnit Then
                        Dim o As OutdoorUnit = DirectCast(s.Tag, OutdoorUnit)
                        If _activeSystem.OutdoorUnits.Contains(o.Key) Then
                            _activeSystem.OutdoorUnits.Remove(o.Key)
                        End If
                    ElseIf TypeOf (s.Tag) Is IndoorUnit Then
                        ' Before the indoor unit leaves the system, each controller and adapter in
                        ' the document has at most one address removed: the one that Search finds
                        ' for this system key and unit key.
                        Dim i As IndoorUnit = DirectCast(s.Tag, IndoorUnit)
                        Dim aObj As ControllerAddress

                        ' The same search-and-remove step is repeated for intelligent controllers,
                        ' multi controllers, system controllers and communication adapters. The
                        ' order of these loops does not matter, because each one touches only its
                        ' own Addresses.
                        For Each ic As IntelligentController In _activeSystem.Document.IntelligentControllers
                            aObj = ic.Addresses.Search(_activeSystem.Key, i.Key)
                            If aObj IsNot Nothing Then
                                ic.Addresses.Remove(aObj)
                            End If
                        Next

                        For Each mc As MultiController In _activeSystem.Document.MultiControllers
                            aObj = mc.Addresses.Search(_activeSystem.Key, i.Key)
                            If aObj IsNot Nothing Then
                                mc.Addresses.Remove(aObj)
                            End If
                        Next

                        For Each sc As SystemController In _activeSystem.Document.SystemControllers
                            aObj = sc.Addresses.Search(_activeSystem.Key, i.Key)
                            If aObj IsNot Nothing Then
                                sc.Addresses.Remove(aObj)
                            End If
                        Next

                        For Each ca As ComunicationAdapter In _activeSystem.Document.ComunicationAdapters
                            aObj = ca.Addresses.Search(_activeSystem.Key, i.Key)
                            If aObj IsNot Nothing Then
                                ca.Addresses.Remove(aObj)
                            End If
                        Next

                        ' The unit is removed from IndoorUnits only after its addresses have been
                        ' stripped from every controller type.
                        If _activeSystem.IndoorUnits.Contains(i.Key) Then
                            _activeSystem.IndoorUnits.Remove(i.Key)
                        End If
                        '室内機であったら、アドレスを削除してアドレス帳のアドレスを空にする必要がある

                    ElseIf TypeOf (s.Tag) Is IceThermalStorageUnit Then
                        Dim i As IceThermalStorageUnit = DirectCast(s.Tag, IceThermalStorageUnit)
                        If _activeSystem.IceThermalStorageUnits.Contains(i.Key) Then
                            _activeSystem.IceThermalStorageUnits.Remove(i.Key)
                        End If
                    ElseIf TypeOf (s.Tag) Is HeaderJoint Then
                        Dim h As HeaderJoint = DirectCast(s.Tag, HeaderJoint)
                        If _activeSystem.HeaderJoints.Contains(h.Key) Then
                            _activeSystem.HeaderJoints.Remove(h.Key)
                        End If
                    ElseIf TypeOf (s.Tag) Is SolenoidValve Then
                        Dim sv As SolenoidValve = DirectCast(s.Tag, SolenoidValve)
                        If _activeSystem.SolenoidValves.Contains(sv.Key) Then
                            _activeSystem.SolenoidValves.Remove(sv.Key)
                        End If
                    ElseIf TypeOf (s.Tag) Is CompoundSolenoidValve Then
                        Dim csv As CompoundSolenoidValve = DirectCast(s.Tag, CompoundSolenoidValve)
                        If _activeSystem.CompoundSolenoidValves.Contains(csv.Key) Then
                            _activeSystem.CompoundSolenoidValves.Remove(csv.Key)
                        End If
                    ElseIf TypeOf (s.Tag) Is TripleBranch Then
                        Dim t As TripleBranch = DirectCast(s.Tag, TripleBranch)
                        If _activeSystem.TripleBranches.Contains(t.Key) Then
                            _activeSystem.TripleBranches.Remove(t.Key)
                        End If
                    ElseIf TypeOf (s.Tag) Is Reducer Then
                        Dim r As Reducer = DirectCast(s.Tag, Reducer)
                        If _activeSystem.Reducers.Contains(r.Key) Then
                            _activeSystem.Reducers.Remove(r.Key)
                        End If
                    ElseIf TypeOf (s.Tag) Is IntelligentController Then
                        Dim ic As IntelligentController = DirectCast(s.Tag, IntelligentController)
                        ' Controllers, gateways, schedule timers and communication adapters are
                        ' removed from _root.ActiveDocument rather than from the active system.
                        If _root.ActiveDocument.IntelligentControllers.Contains(ic.Key) Then
                            _root.ActiveDocument.IntelligentControllers.Remove(ic.Key)
                        End If
                    ElseIf TypeOf (s.Tag) Is MultiController Then
                        Dim c As MultiController = DirectCast(s.Tag, MultiController)
                        If _root.ActiveDocument.MultiControllers.Contains(c.Key) Then
                            _root.ActiveDocument.MultiControllers.Remove(c.Key)
                        End If
                    ElseIf TypeOf (s.Tag) Is SystemController Then
                        Dim c As SystemController = DirectCast(s.Tag, SystemController)
                        If _root.ActiveDocument.SystemControllers.Contains(c.Key) Then
                            _root.ActiveDocument.SystemControllers.Remove(c.Key)
                        End If
                    ElseIf TypeOf (s.Tag) Is GateWay Then
                        Dim g As GateWay = DirectCast(s.Tag, GateWay)
                        If _root.ActiveDocument.GateWays.Contains(g.Key) Then
                            _root.ActiveDocument.GateWays.Remove(g.Key)
                        End If
                    ElseIf TypeOf (s.Tag) Is ScheduleTimer Then
                        Dim t As ScheduleTimer = DirectCast(s.Tag, ScheduleTimer)
                        If _root.ActiveDocument.ScheduleTimers.Contains(t.Key) Then
                            _root.ActiveDocument.ScheduleTimers.Remove(t.Key)
                        End If
                    ElseIf TypeOf (s.Tag) Is ComunicationAdapter Then
                        Dim cm As ComunicationAdapter = DirectCast(s.Tag, ComunicationAdapter)
                        If _root.ActiveDocument.ComunicationAdapters.Contains(cm.Key) Then
                            _root.ActiveDocument.ComunicationAdapters.Remove(cm.Key)
                        End If
                    ElseIf TypeOf (s.Tag) Is PowerSwitch Then
                        Dim ps As PowerSwitch = DirectCast(s.Tag, PowerSwitch)
                        ' Power switches and cleanless piping kits are removed from collections
                        ' held by the system, like the other equipment above.
                        If _activeSystem.PowerSwitches.Contains(ps.Key) Then
                            _activeSystem.PowerSwitches.Remove(ps.Key)
                        End If
                    ElseIf TypeOf (s.Tag) Is CleanlessPipingKit Then
                        Dim cpk As CleanlessPipingKit = DirectCast(s.Tag, CleanlessPipingKit)
                        If _activeSystem.CleanlessPipingKits.Contains(cpk.Key) Then
                            _activeSystem.CleanlessPipingKits.Remove(cpk.Key)
                        End If
                    End If
                Case SdoShapeTypes.テキスト
                    If TypeOf (s.Tag) Is Comment Then
                        Dim c As Comment = CType(s.Tag, Comment)
                        Select Case c.Status
                            ' Deleting the system-name comment also clears the system's
                            ' NameComment reference, before the comment itself is removed from
                            ' Comments.
                            Case CommentStatusKeys.TS_Name
                                _activeSystem.NameComment = Nothing
                        End Select
                        ' Labels refused before the loop never get here, so the model keeps
                        ' the comment whenever its shape stays.
                        If _activeSystem.Comments.Contains(c.Key) Then
                            _activeSystem.Comments.Remove(c.Key)
                        End If
                    End If
                Case SdoShapeTypes.直角ポリライン, SdoShapeTypes.直角ポリライン
                    ' Polyline shapes hand their model cleanup to RemoveLineConnectedObject.
                    RemoveLineConnectedObject(s)
            End Select
        Next

    End Sub

    'ShapeMoved
    Private Sub _sdoActivePage_ShapeMoved(sender As Object, e As SdoShapesEventArgs) Handles _sdoActivePage.ShapeMoved
        ' Unlike ShapeDeleted, only unit-layer images and refrigerant-tubing polylines are
        ' classified here; reducers are not inspected.
        Dim equipmentMoved As Boolean = False
        Dim tubeMoved As Boolean = False
        For Each shape As SdoShape In e.Shapes
            If shape.LayerKey = ReservedLayerKeys.Unit AndAlso shape.ShapeType = SdoShapeTypes.イメージ Then
                equipmentMoved = True
            ElseIf shape.LayerKey = ReservedLayerKeys.RefrigerantTubing AndAlso shape.ShapeType = SdoShapeTypes.直角ポリライン Then
                tubeMoved = True
            End If
        Next
        ' Recollection runs on every move, whatever the action type. Only the refrigerant-tubing
        ' mode passes the move's undo buffer on.
        Select Case _inputMode
            Case InputModeTypes.冷媒配管
                CollectPolygonShapes(_sdoActivePage.Shapes, Talvato.SpgGlobalModule.ReservedLayerKeys.RefrigerantTubing, e.UndoBuffer)
            Case InputModeTypes.操作配線
                CollectPolygonShapes(_sdoActivePage.Shapes, Talvato.SpgGlobalModule.ReservedLayerKeys.ControlWiring, Nothing)
            Case InputModeTypes.電源配線
                CollectPolygonShapes(_sdoActivePage.Shapes, Talvato.SpgGlobalModule.ReservedLayerKeys.PowerSupplyWiring, Nothing)
        End Select

        ' As in ShapeDeleted, _refreshBranch is only set and never cleared here.
        If tubeMoved Then
            _refreshBranch = True
        End If

        ' _refreshMainTubeSizeUp is kept out of this unconditional group; it is set only when
        ' equipment or tubing moved.
        _refreshConnection = True
        _refreshModelName = True
        _refreshErrorList = True
        _refreshResult = True
        _refreshGenerateAccessories = True
        _refreshCleanlessPipingKit = True

        If equipmentMoved OrElse tubeMoved Then
            _refreshMainTubeSizeUp = True
        End If

        ' The control-wiring decoration follows moved equipment in every input mode except the
        ' control-wiring mode.
        If equipmentMoved And Not _inputMode = InputModeTypes.操作配線 Then
            _activeSystem.RefreshControlWiringDecoration()
        End If

        ' _directShapeMoved is passed in and then reset to False at the end of the handler, so its
        ' value applies to this one move event only.
        Me.AfterEditProcedure(_directShapeMoved)

        ' ShapeSelected is raised with the move's own sender and arguments, and the page is
        ' redrawn afterwards.
        RaiseEvent ShapeSelected(sender, e)
        _sdoActivePage.Draw()
        _directShapeMoved = False

    End Sub

End Class
