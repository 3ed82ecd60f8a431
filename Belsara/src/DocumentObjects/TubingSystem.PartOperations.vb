' Walks the connection graph of a tubing system and clears its parts and wiring. Refrigerant parts
' are followed downstream through OutItems and upstream through InItems, and power wiring is
' followed through PWOutItems. These walks search for a part type, recolour downstream tubes as
' 3-way, and find or count what lies at the end of the power wiring. The clear methods remove each
' part's shape from _sdoPage before emptying the part collection. The post-open routine runs a
' fixed sequence of refresh calls. SetSdoPageReadOnly and ReleaseSdoPageReadOnly share
' _layerEnabledList to disable every layer and later restore it.
Option Strict Off
Option Explicit On

Imports System.Math
Imports Talvato.SpgGlobalModule
Imports Belsara.DrawingObjects
Imports C1.C1Pdf
Imports Belsara.StringOperation
Imports Talvato.ObjectOperation
Imports Belsara.FileOperation

Namespace DocumentObjects
    Partial Friend Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "部材操作"
        ''' <summary>
        ''' 対象の部材から下流方向に指定の対象部材が存在するか確認する
        ''' </summary>
        ''' <param name="startObj">対象の部材</param>
        ''' <param name="objectType">指定する対象の種類</param>
        ''' <returns>存在する場合 True を返す。</returns>
        Public Function GetBottomConnectedObjectType(ByVal startObj As Object, _
                                                     ByVal objectType As ObjectTypeKeys) As Boolean
            ' The start part is checked first, so a start of the requested type returns True
            ' without any traversal.
            Dim currentObjectType As ObjectTypeKeys = Talvato.SpgGlobalModule.GetObjectType(startObj)
            If currentObjectType = objectType Then Return True

            ' Tubes, solenoid valves, reducers and ice thermal storage units follow only their
            ' first output. Branches and header joints try each output and stop at the first True.
            ' An outdoor unit ends the walk, and types with no case here, such as indoor units,
            ' fall through to False.
            Select Case currentObjectType
                Case ObjectTypeKeys.室外機
                    ' 何もしない
                Case ObjectTypeKeys.配管
                    Dim tube As Tube = CType(startObj, Tube)
                    If tube.OutItems.Count > 0 Then
                        If Me.GetBottomConnectedObjectType(tube.OutItems(0), objectType) Then Return True
                    End If
                Case ObjectTypeKeys.分岐菅
                    Dim branch As Branch = CType(startObj, Branch)
                    For Each o As Object In branch.OutItems
                        If Me.GetBottomConnectedObjectType(o, objectType) Then Return True
                    Next
                Case ObjectTypeKeys.ヘッダー
                    Dim headerJoint As HeaderJoint = CType(startObj, HeaderJoint)
                    For Each o As Object In headerJoint.OutItems
                        If Me.GetBottomConnectedObjectType(o, objectType) Then Return True
                    Next
                Case ObjectTypeKeys.電磁弁
                    Dim solenoidValve As SolenoidValve = CType(startObj, SolenoidValve)
                    If solenoidValve.OutItems.Count > 0 Then
                        If Me.GetBottomConnectedObjectType(solenoidValve.OutItems(0), objectType) Then Return True
                    End If
                Case ObjectTypeKeys.レデューサー
                    Dim reducer As Reducer = CType(startObj, Reducer)
                    If reducer.OutItems.Count > 0 Then
                        If Me.GetBottomConnectedObjectType(reducer.OutItems(0), objectType) Then Return True
                    End If
                Case ObjectTypeKeys.集合電磁弁
                    Dim compoundSolenoidValve As CompoundSolenoidValve = CType(startObj, CompoundSolenoidValve)
                    ' A compound solenoid valve is followed by geometry, not through OutItems.
                    ' This happens only when it has exactly one input and that input is a Tube.
                    ' Whichever function point the input tube touches at either end is taken as
                    ' the entry, and the walk continues from the tube shape found at the other
                    ' point.
                    If compoundSolenoidValve.InItems.Count = 1 AndAlso TypeOf compoundSolenoidValve.InItems(0) Is Tube Then
                        Dim tube As Tube = CType(compoundSolenoidValve.InItems(0), Tube)
                        ' For example, if the input tube's last vertex matches function point 0,
                        ' the search looks for a refrigerant-tubing polyline at function point 1
                        ' and recurses into its Tube.
                        If tube.Shape.Vertexes.Item(0).Identical(compoundSolenoidValve.Shape.FunctionPoints.Item(0).Location) _
                            Or tube.Shape.Vertexes.Item(tube.Shape.Vertexes.Count - 1).Identical(compoundSolenoidValve.Shape.FunctionPoints.Item(0).Location) Then
                            Dim p As SdoPoint = compoundSolenoidValve.Shape.FunctionPoints.Item(1).Location
                            Dim s As SdoShape = _root.MainWindow.SdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, p, ReservedLayerKeys.RefrigerantTubing, Nothing, Nothing)
                            ' If no shape is found at the opposite point, or its Tag is not a
                            ' Tube, this path yields nothing and the method returns False.
                            If s IsNot Nothing AndAlso TypeOf s.Tag Is Tube Then
                                tube = CType(s.Tag, Tube)
                                If Me.GetBottomConnectedObjectType(tube, objectType) Then Return True
                            End If
                        ElseIf tube.Shape.Vertexes.Item(0).Identical(compoundSolenoidValve.Shape.FunctionPoints.Item(1).Location) _
                            Or tube.Shape.Vertexes.Item(tube.Shape.Vertexes.Count - 1).Identical(compoundSolenoidValve.Shape.FunctionPoints.Item(1).Location) Then
                            Dim p As SdoPoint = compoundSolenoidValve.Shape.FunctionPoints.Item(0).Location
                            Dim s As SdoShape = _root.MainWindow.SdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, p, ReservedLayerKeys.RefrigerantTubing, Nothing, Nothing)
                            If s IsNot Nothing AndAlso TypeOf s.Tag Is Tube Then
                                tube = CType(s.Tag, Tube)
                                If Me.GetBottomConnectedObjectType(tube, objectType) Then Return True
                            End If
                        End If
                    End If
                Case ObjectTypeKeys.氷蓄熱ユニット
                    Dim iceThermalStorageUnit As IceThermalStorageUnit = CType(startObj, IceThermalStorageUnit)
                    If iceThermalStorageUnit.OutItems.Count > 0 Then
                        If Me.GetBottomConnectedObjectType(iceThermalStorageUnit.OutItems(0), objectType) Then Return True
                    End If

            End Select
            ' Reached only when no followed path hit the requested type.
            Return False
        End Function

        ''' <summary>
        ''' 対象の部材から上流方向に指定の対象部材が存在するか確認する
        ''' </summary>
        ''' <param name="startObj">対象の部材</param>
        ''' <param name="objectType">指定する対象の種類</param>
        ''' <param name="foundObject">存在する場合、その部材が返る。存在しない場合は Nothing が返る。</param>
        ''' <returns>存在する場合 True を返す。</returns>
        Public Function GetTopConnectedObjectType(ByVal startObj As Object, _
                                                  ByVal objectType As ObjectTypeKeys, _
                                                  Optional ByRef foundObject As Object = Nothing) As Boolean
            ' foundObject is assigned only when a match is made. It is passed ByRef through every
            ' recursive call, so the matching upstream part reaches the original caller.
            Dim currentObjectType As ObjectTypeKeys = Talvato.SpgGlobalModule.GetObjectType(startObj)
            If currentObjectType = objectType Then
                foundObject = startObj
                Return True
            End If
            ' Upstream, only a branch tries every input. Header joints, tubes, valves, reducers,
            ' ice thermal storage units and indoor units follow just InItems(0). Unlike the
            ' downstream search, a compound solenoid valve here follows its first input directly,
            ' and indoor units are traversed.
            Select Case currentObjectType
                Case ObjectTypeKeys.室外機
                    ' 何もしない
                Case ObjectTypeKeys.配管
                    Dim tube As Tube = CType(startObj, Tube)
                    If tube.InItems.Count > 0 Then
                        If Me.GetTopConnectedObjectType(tube.InItems(0), objectType, foundObject) Then Return True
                    End If
                Case ObjectTypeKeys.分岐菅
                    Dim branch As Branch = CType(startObj, Branch)
                    For Each o As Object In branch.InItems
                        If Me.GetTopConnectedObjectType(o, objectType, foundObject) Then Return True
                    Next
                Case ObjectTypeKeys.ヘッダー
                    Dim headerJoint As HeaderJoint = CType(startObj, HeaderJoint)
                    If headerJoint.InItems.Count > 0 Then
                        If Me.GetTopConnectedObjectType(headerJoint.InItems(0), objectType, foundObject) Then Return True
                    End If
                Case ObjectTypeKeys.電磁弁
                    Dim solenoidValve As SolenoidValve = CType(startObj, SolenoidValve)
                    If solenoidValve.InItems.Count > 0 Then
                        If Me.GetTopConnectedObjectType(solenoidValve.InItems(0), objectType, foundObject) Then Return True
                    End If
                Case ObjectTypeKeys.レデューサー
                    Dim reducer As Reducer = CType(startObj, Reducer)
                    If reducer.InItems.Count > 0 Then
                        If Me.GetTopConnectedObjectType(reducer.InItems(0), objectType, foundObject) Then Return True
                    End If
                Case ObjectTypeKeys.集合電磁弁
                    Dim compoundSolenoidValve As CompoundSolenoidValve = CType(startObj, CompoundSolenoidValve)
                    If compoundSolenoidValve.InItems.Count > 0 Then
                        If Me.GetTopConnectedObjectType(compoundSolenoidValve.InItems(0), objectType, foundObject) Then Return True
                    End If
                Case ObjectTypeKeys.氷蓄熱ユニット
                    Dim iceThermalStorageUnit As IceThermalStorageUnit = CType(startObj, IceThermalStorageUnit)
                    If iceThermalStorageUnit.InItems.Count > 0 Then
                        If Me.GetTopConnectedObjectType(iceThermalStorageUnit.InItems(0), objectType, foundObject) Then Return True
                    End If
                Case ObjectTypeKeys.室内機
                    Dim indoorUnit As IndoorUnit = CType(startObj, IndoorUnit)
                    If indoorUnit.InItems.Count > 0 Then
                        If Me.GetTopConnectedObjectType(indoorUnit.InItems(0), objectType, foundObject) Then Return True
                    End If
            End Select
            Return False
        End Function

        ''' <summary>
        ''' 対象部材から下流方向の配管の種類をリフレッシュする
        ''' </summary>
        ''' <param name="startObj">対象部材</param>
        Public Sub RefreshTubeType(ByVal startObj As Object)
            Dim angle As Double = 0.0
            ' Only the tubes are changed. Other parts just pass the walk on downstream.
            Select Case Talvato.SpgGlobalModule.GetObjectType(startObj)
                Case ObjectTypeKeys.室外機
                    ' 何もしない
                Case ObjectTypeKeys.配管
                    Dim tube As Tube = CType(startObj, Tube)
                    ' The type and the line colour are set together, so the drawn colour matches
                    ' the 3-way type of each tube reached.
                    tube.Type = TubeTypes._3Way
                    tube.Shape.LineColor = SpgDrawingConfig.RefrigerantTube_3way
                    If tube.OutItems.Count > 0 Then
                        RefreshTubeType(tube.OutItems(0))
                    End If
                Case ObjectTypeKeys.分岐菅
                    Dim branch As Branch = CType(startObj, Branch)
                    For Each o As Object In branch.OutItems
                        RefreshTubeType(o)
                    Next
                Case ObjectTypeKeys.ヘッダー
                    Dim headerJoint As HeaderJoint = CType(startObj, HeaderJoint)
                    For Each o As Object In headerJoint.OutItems
                        RefreshTubeType(o)
                    Next
                Case ObjectTypeKeys.レデューサー
                    Dim reducer As Reducer = CType(startObj, Reducer)
                    If reducer.OutItems.Count > 0 Then
                        RefreshTubeType(reducer.OutItems(0))
                    End If
                ' A solenoid valve ends the walk, so tubes beyond it keep their current type. The
                ' same holds after an outdoor unit or any type not listed.
                Case ObjectTypeKeys.電磁弁
                    ' 何もしない
                Case ObjectTypeKeys.集合電磁弁
                    Dim compoundSolenoidValve As CompoundSolenoidValve = CType(startObj, CompoundSolenoidValve)
                    ' A compound solenoid valve continues only through Out3WayTube, not through
                    ' its general outputs.
                    If compoundSolenoidValve.Out3WayTube IsNot Nothing Then
                        RefreshTubeType(compoundSolenoidValve.Out3WayTube)
                    End If
                Case ObjectTypeKeys.氷蓄熱ユニット
                    Dim iceThermalStorageUnit As IceThermalStorageUnit = CType(startObj, IceThermalStorageUnit)
                    If iceThermalStorageUnit.OutItems.Count > 0 Then
                        RefreshTubeType(iceThermalStorageUnit.OutItems(0))
                    End If
            End Select

        End Sub

#End Region

#Region "電源配線操作"
        ''' <summary>
        ''' 対象の部材から結線されている一番下流の部材の種類を返す
        ''' </summary>
        ''' <param name="startObj">対象部材</param>
        ''' <returns>一番下流に結線されている部材の種類</returns>
        Public Function GetPowerSupplyWiringBottomConnectedObjectType(ByVal startObj As Object) As ObjectTypeKeys
            ' The function follows the first PWOutItem of each unit or switch until a part has no
            ' outputs, and it returns that last part's type. An outdoor unit that still has
            ' outputs is passed through rather than returned. An ice thermal storage unit returns
            ' its own type.
            Dim ot As ObjectTypeKeys = Talvato.SpgGlobalModule.GetObjectType(startObj)
            Select Case ot
                Case ObjectTypeKeys.室外機
                    Dim outdoorUnit As OutdoorUnit = CType(startObj, OutdoorUnit)
                    If outdoorUnit.PWOutItems.Count > 0 Then
                        Return GetPowerSupplyWiringBottomConnectedObjectType(outdoorUnit.PWOutItems(0))
                    End If
                Case ObjectTypeKeys.室内機
                    Dim indoorUnit As IndoorUnit = CType(startObj, IndoorUnit)
                    If indoorUnit.PWOutItems.Count > 0 Then
                        Return GetPowerSupplyWiringBottomConnectedObjectType(indoorUnit.PWOutItems(0))
                    End If
                Case ObjectTypeKeys.氷蓄熱ユニット
                    ' 下流に結線は無い
                Case ObjectTypeKeys.電源配線
                    Dim powerWire As PowerWire = CType(startObj, PowerWire)
                    ' A power wire tries each output in order and returns at once when one leads
                    ' to an outdoor unit. Otherwise ot keeps the type from the last output tried.
                    ' If the wire has no outputs, the power wire's own type is returned.
                    For i As Integer = 0 To powerWire.PWOutItems.Count - 1
                        ot = GetPowerSupplyWiringBottomConnectedObjectType(powerWire.PWOutItems(i))
                        ' For example, with outputs [indoor unit with no outputs, switch leading
                        ' to an outdoor unit], the first gives the indoor unit type and the second
                        ' returns the outdoor unit type.
                        If ot = ObjectTypeKeys.室外機 Then Return ot
                    Next
                Case ObjectTypeKeys.電源開閉器
                    Dim powerSwitch As PowerSwitch = CType(startObj, PowerSwitch)
                    If powerSwitch.PWOutItems.Count > 0 Then
                        Return GetPowerSupplyWiringBottomConnectedObjectType(powerSwitch.PWOutItems(0))
                    End If
            End Select
            Return ot
        End Function

        ''' <summary>
        ''' 対象の部材から下流方向の室外機の数を返す
        ''' </summary>
        ''' <param name="startObj">対象部材</param>
        ''' <returns>下流側の室外機の数</returns>
        Public Function GetPowerSupplyWiringBottomConnectedOutdoorUnitCount(ByVal startObj As Object) As Integer
            ' The function sums the outdoor units reached downstream. Types with no case here
            ' contribute 0.
            Dim w As Integer = 0
            Select Case Talvato.SpgGlobalModule.GetObjectType(startObj)
                Case ObjectTypeKeys.室外機
                    Dim outdoorUnit As OutdoorUnit = CType(startObj, OutdoorUnit)
                    ' An outdoor unit counts as 1 and is not followed further, unlike in
                    ' GetPowerSupplyWiringBottomConnectedObjectType.
                    w += 1
                Case ObjectTypeKeys.室内機
                    Dim indoorUnit As IndoorUnit = CType(startObj, IndoorUnit)
                    If indoorUnit.PWOutItems.Count > 0 Then
                        w += GetPowerSupplyWiringBottomConnectedOutdoorUnitCount(indoorUnit.PWOutItems(0))
                    End If
                Case ObjectTypeKeys.氷蓄熱ユニット
                    ' 下流に結線は無い
                Case ObjectTypeKeys.電源配線
                    Dim powerWire As PowerWire = CType(startObj, PowerWire)
                    ' A power wire adds up the counts of every output, while indoor units and
                    ' switches follow only their first output. For example, outputs [outdoor unit,
                    ' switch leading to an outdoor unit, indoor unit with no outputs] give 1 + 1 +
                    ' 0 = 2.
                    For i As Integer = 0 To powerWire.PWOutItems.Count - 1
                        w += GetPowerSupplyWiringBottomConnectedOutdoorUnitCount(powerWire.PWOutItems(i))
                    Next
                Case ObjectTypeKeys.電源開閉器
                    Dim powerSwitch As PowerSwitch = CType(startObj, PowerSwitch)
                    If powerSwitch.PWOutItems.Count > 0 Then
                        w += GetPowerSupplyWiringBottomConnectedOutdoorUnitCount(powerSwitch.PWOutItems(0))
                    End If
            End Select
            Return w
        End Function

#End Region

#Region "配管の削除"
        ''' <summary>
        ''' 冷媒管系の部材、コメント（ラベル）、クリーンレス配管キットを全て削除する
        ''' </summary>
        Public Sub ClearTubingObjects()
            ' Each part type has its shapes removed from the page first, and then its collection
            ' is cleared, so no part is left pointing at a removed shape.
            For Each obj As Branch In _branches
                If obj.Shape IsNot Nothing Then
                    _sdoPage.Shapes.Remove(obj.Shape, True)
                End If
            Next
            _branches.Clear()
            For Each obj As Tube In _tubes
                If obj.Shape IsNot Nothing Then
                    ' Tubes are checked with Contains before removal, and reducers are checked by
                    ' shape key, so shapes already gone from the page are skipped.
                    If _sdoPage.Shapes.Contains(obj.Shape) = True Then
                        _sdoPage.Shapes.Remove(obj.Shape, True)
                    End If
                End If
            Next
            _tubes.Clear()
            For Each obj As SolenoidValve In _solenoidValves
                If obj.Shape IsNot Nothing Then
                    _sdoPage.Shapes.Remove(obj.Shape, True)
                End If
            Next
            _solenoidValves.Clear()
            For Each obj As HeaderJoint In _headerJoints
                If obj.Shape IsNot Nothing Then
                    _sdoPage.Shapes.Remove(obj.Shape, True)
                End If
            Next
            _headerJoints.Clear()
            For Each obj As CompoundSolenoidValve In _compoundSolenoidValves
                If obj.Shape IsNot Nothing Then
                    _sdoPage.Shapes.Remove(obj.Shape, True)
                End If
            Next
            _compoundSolenoidValves.Clear()
            For Each obj As TripleBranch In _tripleBranches
                If obj.Shape IsNot Nothing Then
                    _sdoPage.Shapes.Remove(obj.Shape, True)
                End If
            Next
            _tripleBranches.Clear()
            For Each obj As Reducer In _reducers
                If obj.Shape IsNot Nothing Then
                    If _sdoPage.Shapes.Contains(obj.Shape.Key) = True Then
                        _sdoPage.Shapes.Remove(obj.Shape, True)
                    End If
                End If
            Next
            _reducers.Clear()

            ' Removing from _comments inside a For Each would break the enumeration. So each pass
            ' removes one Label-layer comment, exits, and rescans until a full pass removes
            ' nothing. Comments on other layers are kept.
            Dim isContinue As Boolean = False
            Do
                isContinue = False
                For Each obj As Comment In _comments
                    If obj.Shape.LayerKey = ReservedLayerKeys.Label Then
                        If _sdoPage.Shapes.Contains(obj.Shape.Key) = True Then
                            _sdoPage.Shapes.Remove(obj.Shape, True)
                        End If
                        _comments.Remove(obj)
                        isContinue = True
                        Exit For
                    End If
                Next
            Loop Until isContinue = False

            ' Cleanless piping kits are cleared last, after the tubing parts and label comments.
            For Each obj As CleanlessPipingKit In _cleanlessPipingKits
                If obj.Shape IsNot Nothing Then
                    _sdoPage.Shapes.Remove(obj.Shape, True)
                End If
            Next
            _cleanlessPipingKits.Clear()
        End Sub

        ''' <summary>
        ''' 制御配線を全て削除する（SDO部材 及び TubingSystem配下の部材）
        ''' </summary>
        Public Sub ClearControlWiringObjects()
            ' The Contains check skips control wire shapes that are no longer on the page before
            ' the list is emptied.
            For Each obj As ControlWire In _controlWires
                If obj.Shape IsNot Nothing Then
                    If _sdoPage.Shapes.Contains(obj.Shape) = True Then
                        _sdoPage.Shapes.Remove(obj.Shape, True)
                    End If
                End If
            Next
            _controlWires.Clear()
        End Sub

        ''' <summary>
        ''' 電源配線を全て削除する（SDO部材 及び TubingSystem配下の部材）
        ''' </summary>
        Public Sub ClearPowerWiringObjects()
            ' Power wires are cleared first and power switches second. Both are guarded by the
            ' same Contains check.
            For Each obj As PowerWire In _powerWires
                If obj.Shape IsNot Nothing Then
                    If _sdoPage.Shapes.Contains(obj.Shape) = True Then
                        _sdoPage.Shapes.Remove(obj.Shape, True)
                    End If

                End If
            Next
            _powerWires.Clear()
            For Each obj As PowerSwitch In _powerSwitches
                If obj.Shape IsNot Nothing Then
                    If _sdoPage.Shapes.Contains(obj.Shape) = True Then
                        _sdoPage.Shapes.Remove(obj.Shape, True)
                    End If
                End If
            Next
            _powerSwitches.Clear()
        End Sub

#End Region

#Region " オープン後処理（OpenオブジェクトのAfterOpenProcedure）"
        ''' <summary>
        ''' オープン後処理
        ''' </summary>
        Public Sub AfterOpenProcedure()
            ' The refresh calls run in a fixed order. Connections and model numbers are handled
            ' before tube judgement, accessories, control and power wiring, and the cleanless kit.
            ' Shape order is collected only after all of these have added their shapes.
            RefreshBranch()
            RefreshConnections()
            RefreshModelNumbers()
            TubeJudgement()
            GenerateTubingAccessories()
            RefreshControlWire()
            RefreshGroupControlWires()
            RefreshPowerSupplyWiringDecoration()
            RefreshPowerSupplyWiringConnection()
            AutoCreateCleanlessPipingKit()
            RefreshInformationLayer(SPGDSSdoWrapper.SdoWrapperActionModeKeys.Normal)
            _root.MainWindow.SdoWrapper.CollectShapeOrder(_sdoPage.Shapes)

            ' The title, result, error check, automatic size-up and system border are refreshed
            ' after the drawing content is rebuilt.
            RefreshPageTitle()
            RefreshResult()
            ErrorCheck(ErrorCheckRangeKeys.All)
            RefreshAllAutoSizeUp(True)
            UpdateSystemBorder()

            ' The read-only layer lock is applied only after every refresh above has run.
            If Me.IsReadOnly Then Me.SetSdoPageReadOnly()

            RefreshInformationLayer(SPGDSSdoWrapper.SdoWrapperActionModeKeys.Normal)
            Dim tube As Tube
            If _tubes IsNot Nothing Then
                For Each tube In _tubes
                    ' A manual size-up index is copied only when SizeUpIndex is still 0. For
                    ' example, SizeUpIndex 0 with ManualSizeUpIndex 2 becomes 2, while an existing
                    ' SizeUpIndex of 1 is kept.
                    If tube.SizeUpIndex = 0 AndAlso tube.ManualSizeUpIndex <> 0 Then
                        tube.SizeUpIndex = tube.ManualSizeUpIndex
                    End If
                Next
            End If
            ' This second RefreshModelNumbers call runs after the copy, so it sees the updated
            ' SizeUpIndex values.
            RefreshModelNumbers()
        End Sub
#End Region

#Region "参照モードオープンで編集許容範囲を読込専用のように見せる操作"
        ''' <summary>
        ''' The method records each layer's Enabled state under its key, cast to ReservedLayerKeys,
        ''' and then disables the layer. The saved states are the ones current at the moment of this
        ''' call, and ReleaseSdoPageReadOnly restores from them.
        ''' </summary>
        Public Sub SetSdoPageReadOnly()
            If _layerEnabledList Is Nothing Then
                _layerEnabledList = New Dictionary(Of ReservedLayerKeys, Boolean)
            End If
            ' Clearing the list first means only the states from the latest call are kept.
            _layerEnabledList.Clear()
            For Each layer As SdoLayer In _sdoPage.Layers
                _layerEnabledList.Add(CType(layer.Key, ReservedLayerKeys), layer.Enabled)
                layer.Enabled = False
            Next
        End Sub

        ''' <summary>
        ''' The method restores every recorded layer to its saved Enabled value, and layers not in
        ''' the list are left as they are. It does nothing if SetSdoPageReadOnly was never called.
        ''' The list is not cleared, so calling it again reapplies the same states.
        ''' </summary>
        Public Sub ReleaseSdoPageReadOnly()
            If _layerEnabledList IsNot Nothing Then
                For Each vKVP As KeyValuePair(Of ReservedLayerKeys, Boolean) In _layerEnabledList
                    _sdoPage.Layers.Item(vKVP.Key).Enabled = vKVP.Value
                Next
            End If
        End Sub
#End Region

    End Class

End Namespace
