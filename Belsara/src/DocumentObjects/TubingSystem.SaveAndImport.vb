' Saves a tubing system to XML and copies another tubing system into this one. AppendXml first
' writes the scalar settings, then one wrapper element per child collection in a fixed order.
' Before the control wires and comments are written, it removes dummy control wires and empty
' comments from both their collections and the drawing page. Import copies the scalar settings
' from the source. It then either updates existing children by key or clears and rebuilds each
' collection under the same keys. Comments are rebuilt last so their owners can be pointed at the
' newly created units and tubes through a comment-to-owner map.
Imports Talvato.SpgGlobalModule.OperationModeKeys
Imports Talvato.SpgGlobalModule.PowerSupplyWiringTypeKeys
Imports Talvato.SpgGlobalModule.JisTreeNodeKeys
Imports Belsara.Utilitys
Imports Belsara.FixedDataObjects


Namespace DocumentObjects
    Partial Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

        'SDO

        'System Child
        'リンク方式
        'メニュー読み込み時の設備ツリー表示更新判定用

        Public Overrides Sub AppendXml(ByVal parent As Xml.XmlElement)
            ' The base class writes its own values first, so the system's values follow them
            ' inside the same parent element.
            MyBase.AppendXml(parent)
            'System
            XmlTools.AppendValue(parent, "Elevation", _elevation.ToString)
            ' Each scalar is written with ToString, so numbers and Booleans are stored in the
            ' current culture's text form under these fixed element names.
            XmlTools.AppendValue(parent, "MeasureCoefficient", _measureCoefficient.ToString)
            ' Temperature writes its own child values into the parent rather than into a wrapper
            ' element.
            _temperature.AppendXml(parent)
            ' Water temperature is split into separate summer and winter values instead of being
            ' written as one pair.
            XmlTools.AppendValue(parent, "WaterTemperatureSummer", _waterTemp.Summer.ToString)
            XmlTools.AppendValue(parent, "WaterTemperatureWinter", _waterTemp.Winter.ToString)
            XmlTools.AppendValue(parent, "AntiFreezeSolution", _antiFreezeSolution.ToString)
            XmlTools.AppendValue(parent, "WaterFlow", _waterFlow.ToString)
            XmlTools.AppendValue(parent, "MinRoomDimensionWidth", _minRoomDimensionWidth.ToString)
            XmlTools.AppendValue(parent, "MinRoomDimensionLength", _minRoomDimensionLength.ToString)
            XmlTools.AppendValue(parent, "MinRoomDimensionHeight", _minRoomDimensionHeight.ToString)
            XmlTools.AppendValue(parent, "MinBottomFloorRoomDimensionWidth", _minBottomFloorRoomDimensionWidth.ToString)
            XmlTools.AppendValue(parent, "MinBottomFloorRoomDimensionLength", _minBottomFloorRoomDimensionLength.ToString)
            XmlTools.AppendValue(parent, "MinBottomFloorRoomDimensionHeight", _minBottomFloorRoomDimensionHeight.ToString)
            XmlTools.AppendValue(parent, "CanvasBlockCount", _canvasBlockCount.ToString)
            ' A selected outdoor unit is stored only by its key, and the element is left out
            ' entirely when none is set.
            If Not _setOutdoorUnit Is Nothing Then
                XmlTools.AppendValue(parent, "SetOutdoorUnitMasterKey", _setOutdoorUnit.Key.ToString)
            End If
            XmlTools.AppendValue(parent, "LinkSystemNumber", _linkSystemNumber.ToString)
            ' The wiring type enum is stored as its integer value, not as its name.
            XmlTools.AppendValue(parent, "PowerSupplyWiringTypeKey", CInt(_powerSupplyWiringTypeKey).ToString)
            XmlTools.AppendValue(parent, "UseNewBranchFlag", _useNewBranchFlag.ToString)
            '----------System配下
            Dim element As Xml.XmlElement
            'OutdoorUnits
            element = XmlTools.AppendElement(parent, "OutdoorUnits")
            ' Each collection writes its members into its own wrapper element, so a reader can
            ' find each kind of child by these element names.
            _outdoorUnits.AppendXml(element)
            'IndoorUnits
            element = XmlTools.AppendElement(parent, "IndoorUnits")
            _indoorUnits.AppendXml(element)
            'IceThermalStorageUnits
            element = XmlTools.AppendElement(parent, "IceThermalStorageUnits")
            _iceThermalStorageUnits.AppendXml(element)
            'Tubes
            element = XmlTools.AppendElement(parent, "Tubes")
            _tubes.AppendXml(element)
            'Branches
            element = XmlTools.AppendElement(parent, "Branches")
            _branches.AppendXml(element)
            'HeaderJoints
            element = XmlTools.AppendElement(parent, "HeaderJoints")
            _headerJoints.AppendXml(element)
            'SolenoidValves
            element = XmlTools.AppendElement(parent, "SolenoidValves")
            _solenoidValves.AppendXml(element)
            'CompoundSolenoidValves
            element = XmlTools.AppendElement(parent, "CompoundSolenoidValves")
            _compoundSolenoidValves.AppendXml(element)
            'TripleBranches
            element = XmlTools.AppendElement(parent, "TripleBranches")
            _tripleBranches.AppendXml(element)
            'Reducers
            element = XmlTools.AppendElement(parent, "Reducers")
            _reducers.AppendXml(element)
            'ControlWires
            'ダミーを削除
            Dim delFlag As Boolean
            ' A control wire whose shape has zero or one vertex cannot form a line, so it is
            ' treated as a dummy and removed before saving. Wires with no shape are kept.
            Do
                delFlag = False
                For Each cw As ControlWire In _controlWires
                    If cw.Shape IsNot Nothing AndAlso cw.Shape.Vertexes.Count <= 1 Then
                        ' The shape is taken off the page first, so the drawing is not left
                        ' holding a shape whose wire no longer exists.
                        _sdoPage.Shapes.Remove(cw.Shape, True)
                        _controlWires.Remove(cw)
                        delFlag = True
                        ' The scan restarts after each removal because removing from the
                        ' collection during For Each would invalidate the enumerator. For example,
                        ' with three wires where the second has one vertex, the first pass removes
                        ' it and the second pass finds nothing.
                        Exit For
                    End If
                Next
                ' The loop ends only after a full pass removes nothing, so several dummies are
                ' removed one per pass.
                If delFlag = False Then Exit Do
            Loop
            ' The ControlWires element is written only after the pruning loop, so the saved file
            ' holds only wires with real shapes.
            element = XmlTools.AppendElement(parent, "ControlWires")
            _controlWires.AppendXml(element)
            'LinkSystems
            element = XmlTools.AppendElement(parent, "LinkSystems")
            _linkSystems.AppendXml(element)
            'PowerWires
            element = XmlTools.AppendElement(parent, "PowerWires")
            _powerWires.AppendXml(element)
            'PowerSwitches
            element = XmlTools.AppendElement(parent, "PowerSwitches")
            _powerSwitches.AppendXml(element)
            'Comments
            'ダミーを削除する処理を追加
            Dim delete_Flag As Boolean = False
            ' The same restart-on-removal pattern is used for comments, because removing one
            ' inside the For Each ends that enumeration.
            Do
                delete_Flag = False
                For Each c As Comment In _comments
                    If c.Shape IsNot Nothing Then
                        ' An empty-text comment is removed only while its shape is still on the
                        ' page. If the shape has already left the page, the comment is kept and
                        ' the flag stays False.
                        If c.Shape.Text.Length = 0 AndAlso _sdoPage.Shapes.Contains(c.Shape) Then
                            _sdoPage.Shapes.Remove(c.Shape, True)
                            delete_Flag = True
                        End If
                    Else
                        ' A comment with no shape at all is always dropped from the collection; no
                        ' page removal is needed.
                        delete_Flag = True
                    End If
                    If delete_Flag = True Then
                        _comments.Remove(c)
                        ' Leaving the For Each right after Remove lets Loop While start a fresh
                        ' enumeration.
                        Exit For
                    End If
                Next c
            Loop While delete_Flag
            ' Comments are saved under the element name FreeTexts, not Comments, so readers must
            ' look for that name.
            element = XmlTools.AppendElement(parent, "FreeTexts")
            _comments.AppendXml(element)
        End Sub
        'Order、Elevation、MeasureCoefficient、MinRoomDimensionWidth、MinRoomDimensionLength、MinRoomDimensionHeight
        'MinBottomFloorRoomDimensionWidth、MinBottomFloorRoomDimensionLength、MinBottomFloorRoomDimensionHeight
        'Temperature、WaterTempSummer、WaterTempWinter
        'AntiFreezeSolution、WaterFlow、SetOutdoorUnitMasterKey、IceThermalStorageUnits
        Public Overloads Sub Import(ByVal item As TubingSystem, ByVal attributeOnly As Boolean, ByVal shapeImport As Boolean)
            ' The base import runs before anything else, so the key-based lookups below work on an
            ' object whose base state already matches item.
            MyBase.Import(item)

            ' The scalar settings are copied first. AppendXml in this file does not write _order
            ' or _loadSystemFlag, but Import does copy them.
            _order = item.Order
            _elevation = item.Elevation
            _measureCoefficient = item.MeasureCoefficient
            _minRoomDimensionWidth = item.MinRoomDimensionWidth
            _minRoomDimensionLength = item.MinRoomDimensionLength
            _minRoomDimensionHeight = item.MinRoomDimensionHeight
            _minBottomFloorRoomDimensionWidth = item.MinBottomFloorRoomDimensionWidth
            _minBottomFloorRoomDimensionLength = item.MinBottomFloorRoomDimensionLength
            _minBottomFloorRoomDimensionHeight = item.MinBottomFloorRoomDimensionHeight
            _antiFreezeSolution = item.AntiFreezeSolution
            _waterFlow = item.WaterFlow
            ' New Temperature and TemperaturePair objects are built from the source values, so
            ' this system keeps its own instances instead of item's objects.
            _temperature = New Temperature(item.Temperature.DB.Summer, item.Temperature.DB.Winter, item.Temperature.WB.Summer, item.Temperature.WB.Winter, item.Temperature.RH.Summer, item.Temperature.RH.Winter)
            _waterTemp = New Talvato.SpgGlobalModule.TemperaturePair(item.WaterTemp.Summer, item.WaterTemp.Winter)
            _powerSupplyWiringTypeKey = item.PowerSupplyWiringType
            _useNewBranchFlag = item.UseNewBranchFlag
            _loadSystemFlag = item.LoadSystemFlag

            _canvasBlockCount = item.CanvasBlockCount

            '下でRemoveで外した要素を[_sdoPage.Shapes.Remove(shape, False)]してshape.syncをFalseにするので、
            'syncがFalseのものを戻す
            _root.MainWindow.SdoWrapper.RefreshDrawArea(_sdoPage)

            '室外機設定
            _setOutdoorUnit = item.SetOutdoorUnit

            ' Maps each source comment to the new object that should own it. It is filled only by
            ' the full-rebuild branches for outdoor units, indoor units and tubes, and read only
            ' when comments are rebuilt. In attribute-only mode it stays empty, so comment owners
            ' are left as they are.
            Dim newOwnerDic As New Dictionary(Of Comment, Object)
            '-----System配下
            'OutdoorUnits===============================================================================================================
            If attributeOnly Then
                ' Attribute-only mode looks up each child by the source key and imports into it in
                ' place. Every key in item must already exist here, and the existing child objects
                ' and their references are kept.
                For Each originItem As OutdoorUnit In item.OutdoorUnits
                    _outdoorUnits(originItem.Key).Import(originItem, shapeImport)
                Next
            Else
                ' A full rebuild clears the collection and re-adds each child under the source
                ' key. Keys stay identical, so later lookups by key and the saved XML keys match
                ' the source.
                _outdoorUnits.Clear()
                For Each originItem As OutdoorUnit In item.OutdoorUnits
                    Dim newItem As OutdoorUnit = _outdoorUnits.Add(originItem.Key)
                    newItem.Import(originItem, shapeImport)
                    'ShapeOwnerをセットするため、Dictionatyに追加
                    For Each originComment As Comment In item.Comments
                        If originComment.OwnerObject Is originItem Then
                            ' Dictionary.Add throws on a duplicate key. It is reached at most once
                            ' per comment because a comment has a single OwnerObject.
                            newOwnerDic.Add(originComment, newItem)
                        End If
                    Next
                Next
            End If
            'IndoorUnits===============================================================================================================
            If attributeOnly Then
                For Each originItem As IndoorUnit In item.IndoorUnits
                    _indoorUnits(originItem.Key).Import(originItem, shapeImport)
                Next
            Else
                _indoorUnits.Clear()
                For Each originItem As IndoorUnit In item.IndoorUnits
                    Dim newItem As IndoorUnit = _indoorUnits.Add(originItem.Key)
                    newItem.Import(originItem, shapeImport)
                    'ShapeOwnerをセットするため、Dictionatyに追加
                    For Each originComment As Comment In item.Comments
                        If originComment.OwnerObject Is originItem Then
                            newOwnerDic.Add(originComment, newItem)
                        End If
                    Next
                Next
            End If
            'IceThermalStorageUnits===============================================================================================================
            If attributeOnly Then
                For Each originItem As IceThermalStorageUnit In item.IceThermalStorageUnits
                    _iceThermalStorageUnits(originItem.Key).Import(originItem, shapeImport)
                Next
            Else
                _iceThermalStorageUnits.Clear()
                For Each originItem As IceThermalStorageUnit In item.IceThermalStorageUnits
                    ' Ice thermal storage units, branches, header joints, valves, reducers and the
                    ' other collections below do not take part in comment ownership, so they are
                    ' rebuilt without touching newOwnerDic.
                    _iceThermalStorageUnits.Add(originItem.Key).Import(originItem, shapeImport)
                Next
            End If
            'Tubes===============================================================================================================
            If attributeOnly Then
                For Each originItem As Tube In item.Tubes
                    _tubes(originItem.Key).Import(originItem, shapeImport)
                Next
            Else
                _tubes.Clear()
                For Each originItem As Tube In item.Tubes
                    Dim newItem As Tube = _tubes.Add(originItem.Key)
                    newItem.Import(originItem, shapeImport)
                    ' In renewal mode the renewal pipe values are copied onto the new tube after
                    ' its general Import.
                    If Me.OperationMode = リニューアル Then
                        ' 201401 配管図に数値を表示  START
                        newItem.RenewalGazPipe = originItem.RenewalGazPipe
                        newItem.RenewalLiquidPipe = originItem.RenewalLiquidPipe
                        ' The discharge pipe value is copied only when the source system's outdoor
                        ' unit division is three-way; otherwise the new tube keeps the value it
                        ' got from Import.
                        If item.OutdoorUnitDivision.Is3way Then
                            newItem.RenewalDischargePipe = originItem.RenewalDischargePipe
                        End If
                        ' 201401 配管図に数値を表示  END
                    End If

                    'ShapeOwnerをセットするため、Dictionatyに追加
                    For Each originComment As Comment In item.Comments
                        'リニューアルのときはShape.Tagで判断
                        If Me.OperationMode = リニューアル Then
                            ' In renewal mode, comments whose shape is tagged with one of this
                            ' tube's size-text objects are skipped, so no owner is recorded for
                            ' them.
                            If originComment.Shape.Tag Is originItem.GazSizeText Then Continue For
                            If originComment.Shape.Tag Is originItem.LiquidSizeText Then Continue For
                            If originComment.Shape.Tag Is originItem.DischargeText Then Continue For
                        End If
                        ' A comment's OwnerObject is matched by reference against the source tube,
                        ' and the new tube is stored as its owner.
                        If originComment.OwnerObject Is originItem Then
                            newOwnerDic.Add(originComment, newItem)
                        End If
                    Next
                Next
            End If
            'Branches===============================================================================================================
            If attributeOnly Then
                For Each originItem As Branch In item.Branches
                    _branches(originItem.Key).Import(originItem, shapeImport)
                Next
            Else
                _branches.Clear()
                For Each originItem As Branch In item.Branches
                    _branches.Add(originItem.Key).Import(originItem, shapeImport)
                Next
            End If
            'HeaderJoints===============================================================================================================
            If attributeOnly Then
                For Each originItem As HeaderJoint In item.HeaderJoints
                    _headerJoints(originItem.Key).Import(originItem, shapeImport)
                Next
            Else
                _headerJoints.Clear()
                For Each originItem As HeaderJoint In item.HeaderJoints
                    _headerJoints.Add(originItem.Key).Import(originItem, shapeImport)
                Next
            End If
            'SolenoidValves===============================================================================================================
            If attributeOnly Then
                For Each originItem As SolenoidValve In item.SolenoidValves
                    _solenoidValves(originItem.Key).Import(originItem, shapeImport)
                Next
            Else
                _solenoidValves.Clear()
                For Each originItem As SolenoidValve In item.SolenoidValves
                    _solenoidValves.Add(originItem.Key).Import(originItem, shapeImport)
                Next
            End If
            'CompoundSolenoidValves===============================================================================================================
            If attributeOnly Then
                For Each originItem As CompoundSolenoidValve In item.CompoundSolenoidValves
                    _compoundSolenoidValves(originItem.Key).Import(originItem, shapeImport)
                Next
            Else
                _compoundSolenoidValves.Clear()
                For Each originItem As CompoundSolenoidValve In item.CompoundSolenoidValves
                    _compoundSolenoidValves.Add(originItem.Key).Import(originItem, shapeImport)
                Next
            End If
            'TripleBranches===============================================================================================================
            If attributeOnly Then
                For Each originItem As TripleBranch In item.TripleBranches
                    _tripleBranches(originItem.Key).Import(originItem, shapeImport)
                Next
            Else
                _tripleBranches.Clear()
                For Each originItem As TripleBranch In item.TripleBranches
                    _tripleBranches.Add(originItem.Key).Import(originItem, shapeImport)
                Next
            End If
            'Reducers===============================================================================================================
            If attributeOnly Then
                For Each originItem As Reducer In item.Reducers
                    _reducers(originItem.Key).Import(originItem, shapeImport)
                Next
            Else
                _reducers.Clear()
                For Each originItem As Reducer In item.Reducers
                    _reducers.Add(originItem.Key).Import(originItem, shapeImport)
                Next
            End If
            'ControlWires===============================================================================================================
            If attributeOnly Then
                For Each originItem As ControlWire In item.ControlWires
                    _controlWires(originItem.Key).Import(originItem, shapeImport)
                Next
            Else
                _controlWires.Clear()
                For Each originItem As ControlWire In item.ControlWires
                    _controlWires.Add(originItem.Key).Import(originItem, shapeImport)
                Next
            End If
            'LinkSystems===============================================================================================================
            If attributeOnly Then
                For Each originItem As LinkSystem In item.LinkSystems
                    _linkSystems(originItem.Key).Import(originItem, shapeImport)
                Next
            Else
                _linkSystems.Clear()
                For Each originItem As LinkSystem In item.LinkSystems
                    Dim newItem As LinkSystem = _linkSystems.Add(originItem.Key)
                    newItem.Import(originItem, shapeImport)
                Next
            End If
            'PowerWires===============================================================================================================
            If attributeOnly Then
                For Each originItem As PowerWire In item.PowerWires
                    _powerWires(originItem.Key).Import(originItem, shapeImport)
                Next
            Else
                _powerWires.Clear()
                For Each originItem As PowerWire In item.PowerWires
                    _powerWires.Add(originItem.Key).Import(originItem, shapeImport)
                Next
            End If
            'PowerSwitches===============================================================================================================
            If attributeOnly Then
                For Each originItem As PowerSwitch In item.PowerSwitches
                    _powerSwitches(originItem.Key).Import(originItem, shapeImport)
                Next
            Else
                _powerSwitches.Clear()
                For Each originItem As PowerSwitch In item.PowerSwitches
                    _powerSwitches.Add(originItem.Key).Import(originItem, shapeImport)
                Next
            End If
            '_nameCommentはコメントの中に含まれる。Dim名称コメント As Comment = Nothing「_nameCommentセットするので宣言だけ」
            'Comments===============================================================================================================
            Dim 名称コメント As Comment = Nothing
            ' Attribute-only mode imports comments in place by key and leaves their owners
            ' unchanged. A TS_Name comment is still tracked, so _nameComment can be filled below.
            If attributeOnly Then
                For Each originItem As Comment In item.Comments
                    _comments(originItem.Key).Import(originItem, shapeImport)
                    If originItem.Status = CommentStatusKeys.TS_Name Then
                        名称コメント = _comments(originItem.Key)
                    End If
                Next
            Else
                ' Comments are rebuilt after all the owning collections, so newOwnerDic already
                ' holds the new units and tubes when owners are assigned.
                _comments.Clear()
                For Each originItem As Comment In item.Comments
                    '[リニューアル]配管名称表示チェックがONなら新しい吹出しを作らない
                    If Me.OperationMode = リニューアル Then
                        Select Case originItem.Status
                            ' Comments with renewal tube statuses are never added to _comments in
                            ' renewal mode, so they are not carried into this system or written by
                            ' AppendXml.
                            Case CommentStatusKeys.Tube_RenewalGaz, CommentStatusKeys.Tube_RenewalLiquid, CommentStatusKeys.Tube_RenewalDischarge
                                Continue For
                        End Select
                    End If
                    Dim newItem As Comment = _comments.Add(originItem.Key)
                    ' Import runs before the owner is assigned, so the owner set on the next lines
                    ' replaces any owner the comment picks up from the source.
                    newItem.Import(originItem, shapeImport)
                    'OwnerObjectは先にAddしていると上流階層(Tube)が取ってこれないため、後からセット
                    If newOwnerDic.ContainsKey(originItem) Then
                        newItem.OwnerObject = newOwnerDic(originItem)
                        'ExtendSizeText(TubeShape)の更新
                        If TypeOf newOwnerDic(originItem) Is Tube Then
                            ' When the owner is a tube, the tube's SizeText is pointed at the new
                            ' comment, so it refers to this system's comment rather than item's.
                            CType(newOwnerDic(originItem), Tube).SizeText = newItem
                        End If
                    End If

                    ' If several comments have the TS_Name status, the last one found in item's
                    ' order is the one kept.
                    If originItem.Status = CommentStatusKeys.TS_Name Then
                        名称コメント = newItem
                    End If
                Next
            End If
            ' _nameComment is filled only when it is still Nothing, so a name comment already set
            ' on this system is kept even after a full rebuild.
            If _nameComment Is Nothing And Not 名称コメント Is Nothing Then
                _nameComment = 名称コメント
            End If

            'CleanlessPipingKits===============================================================================================================
            If attributeOnly Then
                ' Cleanless piping kits are imported with the same two modes as the other
                ' collections, but AppendXml in this file does not write them.
                For Each originItem As CleanlessPipingKit In item.CleanlessPipingKits
                    _cleanlessPipingKits(originItem.Key).Import(originItem, shapeImport)
                Next
            Else
                _cleanlessPipingKits.Clear()
                For Each originItem As CleanlessPipingKit In item.CleanlessPipingKits
                    _cleanlessPipingKits.Add(originItem.Key).Import(originItem, shapeImport)
                Next
            End If
        End Sub
    End Class
End Namespace
