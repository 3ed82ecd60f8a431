Imports Talvato.SpgGlobalModule
Imports Belsara.DocumentObjects
Imports Belsara.FixedDataObjects

Partial Friend Class MainWindow
    Inherits Form


#Region "ツリービュー再構築でとーぐるをかけない"

#End Region


#Region "機器ツリーの哀れな生き様"

    ''' <summary>
    ''' 全てを突っ込む
    ''' </summary>
    Protected Sub RefreshComponentTreeView()
#Region "構造"
        ' These four references hold the current level of the tree as it is built: node is a
        ' top-level section or the PAC/GHP group, maintainNode below is the outdoor-unit node,
        ' horizontalNode is a category under it, designationNode is a division or kind, and
        ' itemNode is a selectable leaf.
        Dim node As TreeNode = Nothing
        Dim designationNode As TreeNode = Nothing
        Dim horizontalNode As TreeNode = Nothing
        Dim itemNode As TreeNode = Nothing
        ' Holds the full paths of nodes that were expanded before the rebuild. Each path is both
        ' the item and its key, so the restore at the end can look paths up with Contains.
        Dim expandList As New Collection

        ' It is never reassigned in this method, so every check of it below takes its True branch.
        Dim firstFlg As Boolean = True

#End Region


#Region "起動時のみノードの構成を記憶しない"
        ' Expanded paths are captured only when the flag is clear. When it is set, capture is
        ' skipped once and the flag is reset, so the next rebuild captures again. On a skipped
        ' capture expandList stays empty, and only the explicit Expand calls below decide what is
        ' open.
        If _treeViewRestoreCancel = False Then
            SaveExpandListViewItemPath(equipmentTreeView.Nodes, expandList)
        Else
            _treeViewRestoreCancel = False
        End If

#End Region

#Region "汎用品"
        ' Redrawing is suspended while the whole tree is cleared and refilled. Every way out of
        ' this method must reach a matching EndUpdate, as the early exit below and the final call
        ' both do.
        equipmentTreeView.BeginUpdate()
        equipmentTreeView.Nodes.Clear()

#End Region

#Region "ドキュメントが無いならなんもしない"
        If _root.ActiveDocument Is Nothing OrElse
           _root.ActiveDocument.ActiveSystem Is Nothing Then

            ' EndUpdate must come before the early exit, or the control would keep its drawing
            ' suspended. The tree is left empty when there is no document or system.
            equipmentTreeView.EndUpdate()
            Exit Sub
        End If
#End Region

#Region "PAC/GHP"

        ' A division ID above zero means the system already has an outdoor-unit division chosen.
        ' Only then is the piping and wiring section placed first. Its leaves carry InputModeTypes
        ' values as Tag, unlike the equipment leaves below, which carry fixed-data objects or
        ' ShapeTagItem instances.
        If _activeSystem.OutdoorUnitDivisionID > 0 Then
            '冷媒配管

            node = equipmentTreeView.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.モード_冷媒配管, TestResourceOffsetKeys.Base, 1))
            node.ImageKey = "toolbox_drawline"
            node.SelectedImageKey = node.ImageKey

            '冷媒配管
            itemNode = node.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.オブジェクト_配管))
            itemNode.ImageKey = "input_tube"
            itemNode.SelectedImageKey = itemNode.ImageKey
            itemNode.Tag = InputModeTypes.冷媒配管

            '操作配線
            itemNode = node.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.オブジェクト_操作配線))
            itemNode.ImageKey = "input_controlwire"
            itemNode.SelectedImageKey = itemNode.ImageKey
            itemNode.Tag = InputModeTypes.操作配線

            '電源配線
            itemNode = node.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.オブジェクト_電源配線))
            itemNode.ImageKey = "input_powersupplywire"
            itemNode.SelectedImageKey = itemNode.ImageKey
            itemNode.Tag = InputModeTypes.電源配線

            ' The section is expanded explicitly. The later restore step can only add expansions;
            ' it never collapses anything.
            node.Expand()
        End If

        '室外機

        Dim maintainNode As TreeNode = Nothing

        ' The outer loop builds the PAC half (energy 1) and then the GHP half (energy 2) of the
        ' outdoor and indoor sections. Each pass filters divisions by comparing their Type with
        ' the EnergyTypes value chosen for that pass.
        For energy = 1 To 2
            ' Both nodes are cleared for each energy pass, so PAC and GHP each get their own group
            ' node and their own outdoor-unit node.
            node = Nothing
            maintainNode = Nothing

            ' The middle loop buckets outdoor divisions by category: 1 office/store, 2 building
            ' multi, 3 old models. The horizontalNode for each bucket is created only when the
            ' bucket gets its first unit, so empty buckets produce no node.
            For multiType = 1 To 3
                horizontalNode = Nothing
                '設定機器
                '   ●PAC/GHP
                '   　○オフィス・店舗用
                '   　○ビル用マルチ
                '   　○旧機種

                For Each division As FixedOutdoorUnitDivision In FixedDatas.OutdoorUnitDivisions
                    '重いっす
                    Dim passwordManaged As Boolean = division.PasswordManegement
                    If division.Key = 149 Then
                        Dim i As Integer = 0
                    End If
                    ' Divisions of the other energy type are skipped entirely in this pass.
                    If CType(division.Type, Integer) = If(energy = 1, EnergyTypes.PAC, EnergyTypes.GHP) Then
                        ' Visibility depends on whether a division is chosen. With none chosen (ID
                        ' 0), every division that is not hidden and has no MainUnitKey is shown.
                        ' Otherwise the chosen division is shown, along with any division whose
                        ' MainUnitKey points at it.
                        Dim visible As Boolean = False
                        If _activeSystem.OutdoorUnitDivisionID = 0 Then
                            If division.HideFlg = False And division.MainUnitKey = 0 Then
                                visible = True
                            End If
                        ElseIf division.Key = _activeSystem.OutdoorUnitDivisionID Then
                            visible = True
                        ElseIf division.MainUnitKey = _activeSystem.OutdoorUnitDivisionID Then
                            visible = True
                        Else
                            ' The listed key pairs are treated as interchangeable. For example,
                            ' with the chosen ID 10018, the divisions keyed 10018 and 10026 both
                            ' pass, and ID 15015 admits 15008 and 15015.
                            Select Case _activeSystem.OutdoorUnitDivisionID
                                Case 10018, 10026
                                    If division.Key = 10018 OrElse division.Key = 10026 Then
                                        visible = True
                                    End If
                                Case 15008, 15015
                                    If division.Key = 15008 OrElse division.Key = 15015 Then
                                        visible = True
                                    End If
                                Case 10031, 10032
                                    If division.Key = 10031 OrElse division.Key = 10032 Then
                                        visible = True
                                    End If
                                Case 15020, 15021
                                    If division.Key = 15020 OrElse division.Key = 15021 Then
                                        visible = True
                                    End If
                            End Select
                        End If

                        ' This check comes after all the rules above and can only turn visibility
                        ' off. A password-managed division is hidden whenever the active item's
                        ' properties are not in manager mode, even if it is the chosen division.
                        If division.PasswordManegement AndAlso Not _documents.ActiveItem.Properties.ManagerMode Then
                            visible = False
                        End If

                        If visible Then
                            ' The division node is created lazily by the first unit that passes
                            ' the filter below. Later units of the same division reuse it, and a
                            ' division with no passing units gets no node.
                            designationNode = Nothing


                            If division.Usable(_activeSystem) Then
                                ' Despite its name, isMulti means "this division belongs to the
                                ' current multiType bucket". A PAC division that is not old and
                                ' has IsMulti set is True only at multiType 2. At multiType 3 the
                                ' Select has no case, so isMulti stays False.
                                Dim isMulti As Boolean = False
                                If energy = EnergyTypes.PAC Then
                                    'オフィスビル用マルチ旧機種
                                    'オフィス=１　ビル=２　旧機種=３
                                    If division.IsOldProducts Then
                                        isMulti = multiType = 3
                                    Else
                                        Select Case multiType
                                            Case 1
                                                'オフィスｏｒ店舗
                                                isMulti = Not division.IsMulti
                                            Case 2
                                                'ビル用
                                                isMulti = division.IsMulti
                                        End Select

                                    End If

                                Else
                                    'GHPは詰め込み
                                    If division.IsOldProducts Then
                                        isMulti = multiType = 3
                                    Else
                                        If multiType = 1 Then
                                            isMulti = True
                                        Else
                                            isMulti = False
                                        End If
                                    End If
                                End If

                                ' A unit is offered when all of these hold: its frequency is 0
                                ' (any) or equals the document's cycle; it is not marked Unselect;
                                ' it belongs to this division; and it either may stand alone or
                                ' the system already has outdoor units.
                                If isMulti Then
                                    For Each unit As FixedOutdoorUnit In FixedDatas.OutdoorUnits
                                        '周波数
                                        '型式区分
                                        If (
                                            unit.FrequencyKey = 0 _
                                        Or
                                            unit.FrequencyKey = CType(_root.ActiveDocument.Properties.Cycle, Integer)
                                        ) AndAlso
                                            Not unit.Unselect AndAlso
                                            unit.DivisionKey = division.Key AndAlso
                                            (
                                            unit.ForbidStandAlone = False Or _activeSystem.OutdoorUnits.Count > 0
                                            ) Then

                                            ' Parent nodes are created only for the first passing
                                            ' unit of a division. When designationNode is already
                                            ' set, only the leaf below is added.
                                            If designationNode Is Nothing Then
                                                If firstFlg Then

                                                    ' The PAC/GHP group node is added only when no
                                                    ' division is chosen. With a division chosen, node
                                                    ' stays Nothing and the outdoor-unit node goes
                                                    ' straight to the root.
                                                    If _activeSystem.OutdoorUnitDivisionID = 0 Then
                                                        'PAC
                                                        If node Is Nothing Then
                                                            If energy = EnergyTypes.PAC Then
                                                                node = equipmentTreeView.Nodes.Add("PAC")
                                                                node.ImageKey = "toolbox_outdoorunit_pac"
                                                            Else
                                                                node = equipmentTreeView.Nodes.Add("GHP")
                                                                node.ImageKey = "toolbox_outdoorunit_ghp"
                                                            End If
                                                            node.SelectedImageKey = node.ImageKey
                                                        End If

                                                        node.Expand()
                                                    End If
                                                Else
                                                    node = Nothing
                                                End If
                                                If horizontalNode Is Nothing Then

                                                    '室外機
                                                    If maintainNode Is Nothing Then
                                                        If node IsNot Nothing And _activeSystem.OutdoorUnitDivisionID = 0 Then
                                                            maintainNode = node.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.オブジェクト_室外機))
                                                            maintainNode.ImageKey = node.ImageKey
                                                        Else
                                                            maintainNode = equipmentTreeView.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.オブジェクト_室外機))
                                                            maintainNode.ImageKey = If(energy = 1, "toolbox_outdoorunit_pac", "toolbox_outdoorunit_ghp")
                                                        End If
                                                        maintainNode.SelectedImageKey = maintainNode.ImageKey
                                                    End If


                                                    ' For GHP, bucket 1 reuses the outdoor-unit node
                                                    ' itself, so current GHP divisions hang directly
                                                    ' under it. Bucket 3 adds an old-models child.
                                                    If energy = 2 Then
                                                        'ＧＨＰは室外機配下に展開

                                                        If horizontalNode Is Nothing Then
                                                            If multiType = 1 Then
                                                                horizontalNode = maintainNode
                                                            ElseIf multiType = 3 Then
                                                                horizontalNode = maintainNode.Nodes.Add("旧機種")
                                                                horizontalNode.ImageKey = "toolbox_outdoorunit_ghp"
                                                                horizontalNode.SelectedImageKey = horizontalNode.ImageKey
                                                            End If

                                                        End If
                                                    Else
                                                        'PACは １代、ビル、ビル旧型で
                                                        If energy = 1 Then

                                                            If horizontalNode Is Nothing Then

                                                                ' For PAC, each bucket gets a labelled child of the
                                                                ' outdoor-unit node. It takes its icon from the
                                                                ' division that first filled the bucket.
                                                                Dim menuName As String = ""
                                                                Select Case multiType
                                                                    Case 1
                                                                        menuName = "オフィス・店舗用"
                                                                    Case 2
                                                                        menuName = "ビル用マルチ"
                                                                    Case 3
                                                                        menuName = "旧機種"
                                                                End Select

                                                                horizontalNode = maintainNode.Nodes.Add(menuName)
                                                                horizontalNode.ImageKey = division.ImageKey
                                                                horizontalNode.SelectedImageKey = horizontalNode.ImageKey
                                                            End If
                                                        End If

                                                    End If

                                                End If

                                                ' This relies on the branches above having set
                                                ' horizontalNode for this energy and bucket. The
                                                ' division node's Tag holds the
                                                ' FixedOutdoorUnitDivision itself.
                                                designationNode = horizontalNode.Nodes.Add(division.Text)
                                                designationNode.Tag = division

                                                designationNode.ImageKey = division.ImageKey
                                                designationNode.SelectedImageKey = designationNode.ImageKey
                                            End If

                                            ' Each passing unit becomes a leaf tagged with its
                                            ' FixedOutdoorUnit record.
                                            itemNode = designationNode.Nodes.Add(unit.Text)
                                            itemNode.Tag = unit

                                            itemNode.ImageKey = unit.ImageKey
                                            itemNode.SelectedImageKey = itemNode.ImageKey
                                        End If


                                    Next

                                End If 'IsMulti
                            End If

                        End If
                    End If
                Next


                ' Expansion happens once per bucket, after all divisions are placed.
                If maintainNode IsNot Nothing Then
                    maintainNode.Expand()
                End If

                ' Category nodes for buckets 1 and 2 are always expanded. The old-models bucket is
                ' expanded only when a division is chosen. With ID 0, the old-models node stays
                ' closed unless its path was saved as expanded before the rebuild.
                If horizontalNode IsNot Nothing AndAlso (multiType < 3 Or _activeSystem.OutdoorUnitDivisionID <> 0) Then
                    horizontalNode.Expand()
                End If

                '旧機種
                If multiType = 3 Then
                    If energy = EnergyTypes.PAC Then
                        '室外機室内機
                        horizontalNode = Nothing
                        ' Ice-storage units are listed only for a chosen division with a nonzero
                        ' bit flag. Each unit's Key acts as a mask: with flag 6, a unit keyed 2
                        ' gives 6 And 2 = 2 and is listed, while a unit keyed 1 gives 0 and is
                        ' skipped.
                        If _activeSystem.OutdoorUnitDivisionID > 0 AndAlso
                    _activeSystem.OutdoorUnitDivision.IceThermalStorageUnitBitFlg > 0 Then

                            Dim withIceUnit As Boolean = False
                            'オリジナル
                            For Each unit As FixedIceThermalStorageUnit In FixedDatas.IceThermalStorageUnits
                                If (_activeSystem.OutdoorUnitDivision.IceThermalStorageUnitBitFlg And unit.Key) > 0 Then

                                    '蓄熱槽
                                    If firstFlg Then
                                        ' Inside this branch the division ID is nonzero, so no
                                        ' group node is created here. Node is still Nothing from
                                        ' the start of the energy pass, and the storage-tank node
                                        ' therefore goes at the root.
                                        If node Is Nothing And _activeSystem.OutdoorUnitDivisionID = 0 Then
                                            'PAC
                                            If energy = EnergyTypes.PAC Then
                                                node = equipmentTreeView.Nodes.Add("PAC")
                                            Else
                                                node = equipmentTreeView.Nodes.Add("GHP")
                                            End If
                                        End If
                                    Else
                                        node = Nothing
                                    End If
                                    If horizontalNode Is Nothing Then

                                        If node Is Nothing Then
                                            horizontalNode = equipmentTreeView.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.オブジェクト_蓄熱槽))
                                        Else
                                            horizontalNode = node.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.オブジェクト_蓄熱槽))
                                        End If
                                        horizontalNode.ImageKey = "toolbox_iceunit"
                                    End If

                                    ' Each matching storage unit is tagged with its
                                    ' FixedIceThermalStorageUnit record and listed under the
                                    ' storage-tank node by model name.
                                    designationNode = horizontalNode.Nodes.Add(unit.ModelName)
                                    designationNode.Tag = unit
                                    designationNode.ImageKey = unit.ImageKey
                                    designationNode.SelectedImageKey = designationNode.ImageKey
                                End If
                            Next

                        End If
                        If horizontalNode IsNot Nothing Then
                            horizontalNode.Expand()
                        End If
                    End If
                    ' Cleared so the indoor section gets its own parent node instead of reusing
                    ' the storage-tank or outdoor category node.
                    horizontalNode = Nothing

                    '能力のリミットがあるなら
                    Dim limitCapacity As Integer = 0
                    ' A value of zero means "no limit". Limits come first from the master of the
                    ' system's typical outdoor unit. If those give zero, they come from
                    ' SetOutdoorUnit when it exists.
                    Dim maxindoorCapacity As Integer = 0


                    If _activeSystem.OutdoorUnits.Count > 0 Then
                        limitCapacity = _activeSystem.OutdoorUnits.Typical.Master.LimitedCapacity
                        maxindoorCapacity = _activeSystem.OutdoorUnits.Typical.Master.MaxIndoorUnitCapacity

                    End If
                    If limitCapacity = 0 AndAlso _activeSystem.SetOutdoorUnit IsNot Nothing Then
                        limitCapacity = _activeSystem.SetOutdoorUnit.LimitedCapacity
                    End If

                    If maxindoorCapacity = 0 AndAlso _activeSystem.SetOutdoorUnit IsNot Nothing Then
                        maxindoorCapacity = _activeSystem.SetOutdoorUnit.MaxIndoorUnitCapacity
                    End If


                    '旧室内機　旧機種は親を禁じ手にて
                    Dim oldIndoorDic As New Dictionary(Of FixedIndoorUnitDivision, List(Of FixedIndoorUnit))
                    Dim oldMaintainNode As TreeNode = Nothing

                    For Each division As FixedIndoorUnitDivision In FixedDatas.IndoorUnitDivisons
                        If CType(division.Type, Integer) = If(energy = 1, EnergyTypes.PAC, EnergyTypes.GHP) _
                                AndAlso division.Usable(_activeSystem) Then


                            designationNode = Nothing

                            ' A unit must match the frequency rule used for outdoor units, belong
                            ' to this division and not be hidden. If limitCapacity is set, its
                            ' size must equal it; if maxindoorCapacity is set, its size must not
                            ' exceed it. For example, with no limit and a maximum of 80, sizes 56
                            ' and 80 pass and 112 is dropped.
                            For Each unit As FixedIndoorUnit In FixedDatas.IndoorUnits
                                '周波数
                                '型式区分
                                If (
                                        unit.FrequencyKey = 0 _
                                    Or
                                        unit.FrequencyKey = CType(_root.ActiveDocument.Properties.Cycle, Integer)
                                    ) AndAlso
                                    (
                                        unit.DivisionKey = division.Key _
                                    And
                                        unit.HideFlg = False
                                    ) AndAlso
                                    (
                                        (
                                        limitCapacity = 0 Or unit.UnitSize = limitCapacity
                                        ) And
                                        (
                                        maxindoorCapacity = 0 Or unit.UnitSize <= maxindoorCapacity
                                        )
                                    ) Then

                                    ' The indoor-unit node is created by the first passing unit of
                                    ' this energy pass. Each division node is created by that
                                    ' division's first passing unit.
                                    If designationNode Is Nothing Then
                                        If firstFlg Then
                                            If node Is Nothing And _activeSystem.OutdoorUnitDivisionID = 0 Then
                                                'PAC
                                                If energy = EnergyTypes.PAC Then
                                                    node = equipmentTreeView.Nodes.Add("PAC")
                                                Else
                                                    node = equipmentTreeView.Nodes.Add("GHP")
                                                End If
                                            End If
                                        Else
                                            node = Nothing
                                        End If


                                        If horizontalNode Is Nothing Then

                                            If node Is Nothing Then
                                                horizontalNode = equipmentTreeView.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.オブジェクト_室内機))
                                            Else
                                                horizontalNode = node.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.オブジェクト_室内機))
                                            End If
                                            horizontalNode.ImageKey = "toolbox_indoorunit"
                                            horizontalNode.SelectedImageKey = horizontalNode.ImageKey

                                        End If
                                        ' Units are held back when the division is GHP and marked
                                        ' IsOldGHP while the system's own outdoor division is not
                                        ' old.
                                        Dim pushbackOldPac As Boolean = False
                                        '室内機室外機が新機種（マルチのみ＝ＳＨＰ以外）対象系統が有る場合だけ持ち上げます。
                                        '近い将来ならなくなるかも
                                        If division.Type = EnergyTypes.GHP AndAlso
                                           _activeSystem.OutdoorUnitDivision.IsOldProducts = False AndAlso
                                           division.IsOldGHP Then
                                            pushbackOldPac = True
                                        End If

                                        ' Held-back units never set designationNode. Every later
                                        ' unit of that division therefore returns to this branch
                                        ' and is appended to the list instead of creating nodes.
                                        If pushbackOldPac Then
                                            If oldIndoorDic.ContainsKey(division) Then
                                                oldIndoorDic(division).Add(unit)
                                            Else
                                                Dim li As New List(Of FixedIndoorUnit)
                                                oldIndoorDic.Add(division, li)
                                                oldIndoorDic(division).Add(unit)
                                            End If
                                            ' The indoor-unit node is remembered as the parent for
                                            ' the old-models subtree built after the loop.
                                            If oldMaintainNode Is Nothing Then
                                                '旧機種ノード
                                                oldMaintainNode = horizontalNode

                                            End If

                                        Else

                                            ' On the normal path the division node is made
                                            ' together with its first unit leaf. The division's
                                            ' other units go through the Else branch below.
                                            designationNode = horizontalNode.Nodes.Add(division.Text)
                                            designationNode.Tag = division

                                            designationNode.ImageKey = division.ImageKey
                                            designationNode.SelectedImageKey = designationNode.ImageKey

                                            '室内機
                                            itemNode = designationNode.Nodes.Add(unit.Text)
                                            itemNode.Tag = unit

                                            itemNode.ImageKey = unit.ImageKey
                                            itemNode.SelectedImageKey = itemNode.ImageKey
                                        End If


                                    Else
                                        itemNode = designationNode.Nodes.Add(unit.Text)
                                        itemNode.Tag = unit
                                        itemNode.ImageKey = unit.ImageKey
                                        itemNode.SelectedImageKey = itemNode.ImageKey
                                    End If

                                End If
                            Next
                        End If
                    Next

                    ' The old-models subtree is a child of the indoor-unit node. Its division
                    ' nodes carry no Tag, unlike the inline division nodes, and only the unit
                    ' leaves are tagged with their FixedIndoorUnit.
                    If oldIndoorDic.Count > 0 Then
                        If oldMaintainNode IsNot Nothing Then

                            Dim oldMulti As TreeNode
                            oldMulti = oldMaintainNode.Nodes.Add("旧機種")
                            oldMulti.ImageKey = oldMaintainNode.ImageKey
                            oldMulti.SelectedImageKey = oldMaintainNode.ImageKey

                            For Each p As KeyValuePair(Of FixedIndoorUnitDivision, List(Of FixedIndoorUnit)) In oldIndoorDic
                                '室外機
                                Dim menuDivisionNode As TreeNode
                                menuDivisionNode = oldMulti.Nodes.Add(p.Key.Text)
                                menuDivisionNode.ImageKey = p.Key.ImageKey
                                menuDivisionNode.SelectedImageKey = p.Key.ImageKey
                                For Each indoor As FixedIndoorUnit In p.Value

                                    '機種
                                    Dim menuUnitNode As TreeNode
                                    menuUnitNode = menuDivisionNode.Nodes.Add(indoor.Text)
                                    menuUnitNode.Tag = indoor

                                    menuUnitNode.ImageKey = indoor.ImageKey
                                    menuUnitNode.SelectedImageKey = indoor.ImageKey
                                Next
                            Next
                        End If
                    End If

                End If
                ' With a chosen division, this expands the category node of buckets 1 and 2. After
                ' bucket 3 it expands the indoor-unit node, which is what horizontalNode refers to
                ' at that point.
                If _activeSystem.OutdoorUnitDivisionID <> 0 AndAlso
                horizontalNode IsNot Nothing Then
                    horizontalNode.Expand()

                End If

            Next
        Next


#End Region

        ' All remaining sections are offered only once the system has a chosen outdoor division,
        ' because their content depends on that division's settings.
        If _activeSystem.OutdoorUnitDivisionID <> 0 Then

#Region "ヘッダー、電磁弁"

            node = equipmentTreeView.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, 460))
            node.ImageKey = "toolbox_branch"
            node.SelectedImageKey = node.ImageKey

            ' Only the first HeaderJoint whose GroupID matches the division's group is used (Exit
            ' For). A zero group key adds no header entry.
            If _activeSystem.OutdoorUnitDivision.HeaderBranchGroupKey > 0 Then
                For Each unit As FixedHeaderJoint In FixedDatas.HeaderJoints
                    If unit.GroupID = _activeSystem.OutdoorUnitDivision.HeaderBranchGroupKey Then
                        designationNode = node.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.オブジェクト_ヘッダー))
                        designationNode.ImageKey = "toolbox_header"
                        designationNode.SelectedImageKey = designationNode.ImageKey
                        designationNode.Tag = FixedDatas.HeaderJoints.ItemAt(0)
                        ' The header node and its first child share this ShapeTagItem. The second
                        ' child gets its own instance with Count 2, so the two leaves place one or
                        ' two headers.
                        Dim sttagitem As New ShapeTagItem(ObjectTypeKeys.ヘッダー, unit)
                        designationNode.Tag = sttagitem

                        itemNode = designationNode.Nodes.Add(designationNode.Text)
                        itemNode.ImageKey = designationNode.ImageKey
                        itemNode.SelectedImageKey = itemNode.ImageKey
                        itemNode.Tag = sttagitem

                        itemNode = designationNode.Nodes.Add(designationNode.Text + "x2")
                        itemNode.ImageKey = designationNode.ImageKey
                        itemNode.SelectedImageKey = itemNode.ImageKey
                        sttagitem = New ShapeTagItem(ObjectTypeKeys.ヘッダー, unit)
                        sttagitem.Count = 2
                        itemNode.Tag = sttagitem

                        designationNode.Expand()

                        Exit For
                    End If
                Next

            End If

            ' Solenoid valves are offered only for three-way divisions. The entry is tagged with
            ' the first solenoid valve record.
            If _activeSystem.OutdoorUnitDivision.Is3way Then
                designationNode = node.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.オブジェクト_電磁弁))
                designationNode.ImageKey = "toolbox_svkit"
                designationNode.SelectedImageKey = designationNode.ImageKey
                designationNode.Tag = FixedDatas.SolenoidValves.ItemAt(0)
            End If

            ' As with the header, only the first branch that is in the division's group and is a
            ' triple is used. The parent's tag has no Count set, while the four children carry
            ' Counts 1 to 4 for the left, top, right and bottom orientations.
            If _activeSystem.OutdoorUnitDivision.AllowTriple Then
                For Each unit As FixedBranch In FixedDatas.Branches
                    'グループ
                    '個別ヘッダー（トリプル）
                    If unit.GroupKey = _activeSystem.OutdoorUnitDivision.BranchGroupKey And
                        unit.IsTriple Then

                        designationNode = node.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, 464))
                        designationNode.ImageKey = "toolbox_triple_left"
                        designationNode.SelectedImageKey = designationNode.ImageKey
                        Dim stTagItem As New ShapeTagItem(ObjectTypeKeys.トリプル, unit)
                        designationNode.Tag = stTagItem

                        ' A new instance is made for each child so that each node keeps its own
                        ' Count. Reusing one object would leave every child with the last value
                        ' set.
                        stTagItem = New ShapeTagItem(ObjectTypeKeys.トリプル, unit)
                        stTagItem.Count = 1

                        itemNode = designationNode.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, 465))
                        itemNode.ImageKey = "toolbox_triple_left"
                        itemNode.SelectedImageKey = itemNode.ImageKey
                        itemNode.Tag = stTagItem

                        stTagItem = New ShapeTagItem(ObjectTypeKeys.トリプル, unit)
                        stTagItem.Count = 2
                        itemNode = designationNode.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, 466))
                        itemNode.ImageKey = "toolbox_triple_top"
                        itemNode.SelectedImageKey = itemNode.ImageKey
                        itemNode.Tag = stTagItem

                        stTagItem = New ShapeTagItem(ObjectTypeKeys.トリプル, unit)
                        stTagItem.Count = 3
                        itemNode = designationNode.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, 467))
                        itemNode.ImageKey = "toolbox_triple_right"
                        itemNode.SelectedImageKey = itemNode.ImageKey
                        itemNode.Tag = stTagItem

                        stTagItem = New ShapeTagItem(ObjectTypeKeys.トリプル, unit)
                        stTagItem.Count = 4
                        itemNode = designationNode.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, 468))
                        itemNode.ImageKey = "toolbox_triple_bottom"
                        itemNode.SelectedImageKey = itemNode.ImageKey
                        itemNode.Tag = stTagItem

                        Exit For
                    End If
                Next

            End If

            'ボールバルブ系
            designationNode = node.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.オブジェクト_ボールバルブ))
            designationNode.ImageKey = "toolbox_ballvalve"
            designationNode.SelectedImageKey = designationNode.ImageKey
            designationNode.Tag = New ShapeTagItem(ObjectTypeKeys.ボールバルブ, Nothing)


            If _activeSystem.OutdoorUnitDivision.Is3way = False Then

                designationNode = node.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.オブジェクト_ガス管弁キット))
                designationNode.ImageKey = "rap_valve"
                designationNode.SelectedImageKey = designationNode.ImageKey
                designationNode.Tag = New ShapeTagItem(ObjectTypeKeys.ガス管弁キット, Nothing)

            End If
            node.Expand()


#End Region


#Region "コントローラ類"

            node = equipmentTreeView.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.オブジェクト_コントローラ))
            node.ImageKey = "toolbox_controller"
            node.SelectedImageKey = node.ImageKey

            designationNode = node.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.オブジェクト_通信アダプタ))
            designationNode.ImageKey = "toolbox_ca"
            designationNode.SelectedImageKey = designationNode.ImageKey
            designationNode.Tag = New ShapeTagItem(ObjectTypeKeys.通信アダプタ, Nothing)

            designationNode = node.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.オブジェクト_インテリジェントコントローラ))
            designationNode.ImageKey = "toolbox_ic"
            designationNode.SelectedImageKey = designationNode.ImageKey
            designationNode.Tag = New ShapeTagItem(ObjectTypeKeys.インテリジェントコントローラ, Nothing)

            Dim withMC As Boolean = False
            ' The whole collection is scanned without stopping early. withMC becomes True when any
            ' multi controller of type MultiController belongs to this system, and it never goes
            ' back to False.
            For Each mc As MultiController In _activeSystem.Document.MultiControllers
                If mc.Type = MultiControllerKeys.MultiController _
            AndAlso mc.TubingSystem Is _activeSystem Then
                    withMC = True

                End If

            Next

            ' Exactly one of the two is offered: the multi controller when this system has one,
            ' otherwise the ON/OFF central controller.
            If withMC Then

                designationNode = node.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.オブジェクト_マルチコントローラ))
                designationNode.ImageKey = "toolbox_mc"
                designationNode.SelectedImageKey = designationNode.ImageKey
                designationNode.Tag = New ShapeTagItem(ObjectTypeKeys.マルチコントローラ, Nothing)

            Else
                designationNode = node.Nodes.Add("ON/OFF集中コントローラ－")
                designationNode.ImageKey = "toolbox_oc"
                designationNode.SelectedImageKey = designationNode.ImageKey
                designationNode.Tag = New ShapeTagItem(ObjectTypeKeys.ONOFF集中コントローラ, Nothing)

            End If
            designationNode = node.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.オブジェクト_システムコントローラ))
            designationNode.ImageKey = "toolbox_sc"
            designationNode.SelectedImageKey = designationNode.ImageKey
            designationNode.Tag = New ShapeTagItem(ObjectTypeKeys.システムコントローラ, Nothing)

            designationNode = node.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.オブジェクト_スケジュールタイマー))
            designationNode.ImageKey = "toolbox_st"
            designationNode.SelectedImageKey = designationNode.ImageKey
            designationNode.Tag = New ShapeTagItem(ObjectTypeKeys.スケジュールタイマー, Nothing)

            node.Expand()
#End Region

#Region "その他"

            ' Link and comment carry InputModeTypes values like the piping leaves. The power
            ' switch carries a ShapeTagItem like the other equipment.
            node = equipmentTreeView.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.オブジェクト_リンク))
            node.Tag = InputModeTypes.リンク
            node.ImageKey = "toolbox_link"
            node.SelectedImageKey = node.ImageKey


            node = equipmentTreeView.Nodes.Add("電源開閉器・ELB")
            node.Tag = New ShapeTagItem(ObjectTypeKeys.電源開閉器, Nothing)
            node.ImageKey = "toolbox_elb"
            node.SelectedImageKey = node.ImageKey

            node = equipmentTreeView.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.オブジェクト_コメント))
            node.Tag = InputModeTypes.テキスト
            node.ImageKey = "toolbox_text"
            node.SelectedImageKey = node.ImageKey

#End Region
        End If

#Region "機器ツリーを元通りの構造に"

        ' Nodes are matched by FullPath, which is built from node texts. A node whose text changed
        ' since the save will not re-expand, and nodes with identical paths share one saved state.
        RestoreExpandListViewItemPath(equipmentTreeView.Nodes, expandList)


#End Region
        ' Pairs the BeginUpdate above, so the rebuilt tree is drawn once.
        equipmentTreeView.EndUpdate()


    End Sub


    ''' <summary>
    ''' Walks the tree depth first and records the FullPath of every expanded node. It also descends
    ''' into collapsed nodes, so expanded descendants of closed parents are saved as well.
    ''' </summary>
    Private Sub SaveExpandListViewItemPath(ByVal nodes As TreeNodeCollection, ByVal pathCollection As Collection)

        Dim node As TreeNode
        Dim strNode As String

        For Each node In nodes
            '開いているノード
            If node.IsExpanded Then
                strNode = node.FullPath
                ' The path is also used as the Collection key. Adding a key that is already
                ' present would raise an error, which can happen when two siblings share the same
                ' text.
                If Not pathCollection.Contains(strNode) Then
                    pathCollection.Add(strNode, node.FullPath)
                End If

            End If

            '子ノード呼び出し
            If node.Nodes.Count > 0 Then
                SaveExpandListViewItemPath(node.Nodes, pathCollection)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Restores expansion depth first, visiting only nodes that have children, since leaves cannot
    ''' expand. Expanding a node under a collapsed parent takes effect once that parent is opened.
    ''' </summary>
    Private Sub RestoreExpandListViewItemPath(ByVal nodes As TreeNodeCollection, ByVal pathCollection As Collection)

        Dim node As TreeNode
        Dim strNode As String


        For Each node In nodes
            '子ノードがあるならとーぐる
            If node.Nodes.Count > 0 Then
                strNode = node.FullPath

                If pathCollection.Contains(strNode) Then
                    node.Expand()

                End If
                RestoreExpandListViewItemPath(node.Nodes, pathCollection)

            End If

        Next

    End Sub

#End Region

#Region "その他"
    Protected Sub InitializeToolButtons()
    End Sub

    Protected Sub MenuClickPreRoutine()

        ' Refresh invalidates the form and its child controls and repaints them immediately, so
        ' pending drawing is finished before the caller continues.
        Me.Refresh()


    End Sub

#End Region
End Class
