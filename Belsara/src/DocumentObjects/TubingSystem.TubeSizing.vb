' Chooses pipe sizes for tubes and compound solenoid valves in a tubing system by walking the
' connection graph. SetTubeSize classifies a tube by the object types at its two ends. It then
' either takes fixed sizes from a connected unit's master data or picks a row from one of the
' FixedDatas tube size tables by capacity and table key, and resolves that row through
' FixedDatas.Tubes.Find into tb.BaseMaster. The capacity it sizes against comes from two recursive
' walkers: GetTopConnectedOutdoorUnitsCapacity climbs InItems toward outdoor units, and
' GetBottomConnectedIndoorUnitsCapacity descends OutItems toward indoor units. Both read cooling
' capacity for the document's 50 Hz or 60 Hz cycle, and SetCompoundSolenoidValveSize reuses the
' downward walk to pick a valve master.
Imports Talvato.SpgGlobalModule

Namespace DocumentObjects
    Partial Friend Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)


        ''' <summary>
        ''' 電磁弁自動選定
        ''' </summary>
        Private Sub SetCompoundSolenoidValveSize(ByVal csv As CompoundSolenoidValve)
            ' The sizing load is the summed cooling capacity of every indoor unit reachable below
            ' the valve, each unit counted once.
            Dim capa As Double = GetBottomConnectedIndoorUnitsCapacity(csv)
            Dim master As Belsara.FixedDataObjects.FixedCompoundSolenoidValve
            ' Takes the first master, in FixedDatas enumeration order, from the division's valve
            ' group whose Capacity reaches the load. With capacities 28, 56 and 90 listed in that
            ' order, a load of 40 selects 56, so the order of the fixed list decides the result.
            For Each master In Belsara.FixedDataObjects.FixedDatas.CompoundSolenoidValves
                If master.GroupID = OutdoorUnitDivision.CompoundSolenoidValveGroupKey Then
                    If capa <= master.Capacity Then
                        csv.Master = master
                        Return
                    End If
                End If
            Next
            ' No master in the group is large enough, or the group has no entries, so any master
            ' assigned earlier is cleared rather than left in place.
            csv.Master = Nothing
        End Sub

        ''' <summary>
        ''' 配管のサイズを設定する
        ''' </summary>
        ''' <param name="tb">サイズを設定する配管オブジェクト</param>
        Friend Sub SetTubeSize(ByVal tb As Tube)
            ' Both end types stay None when the tube has no item on that side, which makes every
            ' type-specific branch below fall through.
            Dim startObjectTypeKey As ObjectTypeKeys = ObjectTypeKeys.None
            Dim endObjectTypeKey As ObjectTypeKeys = ObjectTypeKeys.None
            Dim master As Belsara.FixedDataObjects.FixedTubeSizeTableItem = Nothing
            Dim sizeTable As SortedDictionary(Of Integer, Belsara.FixedDataObjects.FixedTubeSizeTableItem) = Nothing
            Dim outdoorUnitConnected As Boolean = False
            Dim capa As Double = 0.0
            ' Cleared first so that a size from an earlier run is never carried over; every later
            ' path either assigns a new size or leaves this unset.
            tb.BaseMaster = Nothing

            '始点終点のタイプ
            If tb.InItems.Count > 0 Then
                ' Only the first item on each side is classified; further connections on that side
                ' are ignored here.
                startObjectTypeKey = GetObjectType(tb.InItems.Item(0))
            End If
            If tb.OutItems.Count > 0 Then
                endObjectTypeKey = GetObjectType(tb.OutItems.Item(0))
            End If

            '***************************
            '始点が氷蓄熱ユニットの場合
            '***************************
            If startObjectTypeKey = ObjectTypeKeys.氷蓄熱ユニット Then
                ' With several ice storage units, the unit master's own pipe sizes are used: the
                ' larger pair once the system's TotalHorsePower reaches the master's HPBorder, the
                ' smaller pair otherwise, and a successful lookup ends sizing. With a single unit,
                ' the main tube table is chosen and capacity sizing follows below.
                If _iceThermalStorageUnits.Count > 1 Then
                    '複数台の場合にはユーザ設定サイズを優先して採用する
                    Dim sts As IceThermalStorageUnit = tb.InItems.Item(0)
                    If sts.Master IsNot Nothing Then
                        Dim gas As Decimal = 0
                        Dim liq As Decimal = 0
                        If TotalHorsePower >= Convert.ToDouble(sts.Master.HPBorder) Then

                            gas = sts.Master.GasPipeSizeMax
                            liq = sts.Master.LiquidPipeSizeMax
                        Else
                            gas = sts.Master.GasPipeSizeMin
                            liq = sts.Master.LiquidPipeSizeMin
                        End If
                        ' A zero in either size skips the lookup. If the lookup fails or is
                        ' skipped, sizeTable stays Nothing, and because this start type matches no
                        ' case in the Select below, the tube is left unsized.
                        If gas > 0 And liq > 0 Then
                            tb.BaseMaster = Belsara.FixedDataObjects.FixedDatas.Tubes.Find(Convert.ToDouble(gas), Convert.ToDouble(liq), 0.0)
                            If tb.BaseMaster IsNot Nothing Then
                                Exit Sub
                            End If
                        End If
                    End If
                Else
                    sizeTable = Belsara.FixedDataObjects.FixedDatas.TubeSizeTable_MainTube
                End If
            End If

            '**************************************
            '始点、終点が分岐管のダブルツインの場合
            '**************************************
            If _indoorUnits.Count = 4 AndAlso startObjectTypeKey = ObjectTypeKeys.分岐菅 And endObjectTypeKey = ObjectTypeKeys.分岐菅 Then
                If OutdoorUnitDivision.DoubleTwinGasPipeSize > 0 And OutdoorUnitDivision.DoubleTwinLiquidPipeSize > 0 Then
                    tb.BaseMaster = Belsara.FixedDataObjects.FixedDatas.Tubes.Find(Convert.ToDouble(OutdoorUnitDivision.DoubleTwinGasPipeSize), Convert.ToDouble(OutdoorUnitDivision.DoubleTwinLiquidPipeSize), 0.0)
                    If tb.BaseMaster IsNot Nothing Then
                        Exit Sub
                    End If
                End If
            End If

            '*****************************************
            'テーブルキー五九あるいは終点五九
            '*****************************************
            Dim tableKey As Integer = If(OutdoorUnitDivision Is Nothing, 0, OutdoorUnitDivision.TubingTableKey)
            If OutdoorUnits.Typical.Master IsNot Nothing AndAlso OutdoorUnits.Typical.Master.TubingTableKey > 0 Then tableKey = OutdoorUnits.Typical.Master.TubingTableKey

            If tb.Key = 9 Then Beep()

            ' sizeTable is already set only for a tube starting at a single ice storage unit; in
            ' every other case the table is chosen here from the start and end types.
            If sizeTable Is Nothing Then
                Select Case startObjectTypeKey
                    Case ObjectTypeKeys.室外機
                        ' An outdoor unit start uses the unit master's sizes directly: reducer
                        ' sizes when a reducer is attached, otherwise gas, liquid and discharge
                        ' for a three way unit, or gas and liquid for a two way unit. Outside the
                        ' reducer case, the lookup runs only when all needed sizes are positive.
                        Dim ou As OutdoorUnit = tb.InItems.Item(0)
                        If ou.Master IsNot Nothing Then
                            If ou.ReducerConnected Then
                                tb.BaseMaster = Belsara.FixedDataObjects.FixedDatas.Tubes.Find(Convert.ToDouble(ou.Master.ReducerGasPipeSize), Convert.ToDouble(ou.Master.ReducerLiquidPipeSize), 0.0)
                            Else
                                If ou.Master.Is3Way Then
                                    If ou.Master.GasPipeSize > 0 And ou.Master.LiquidPipeSize > 0 And ou.Master.DischargePipeSize > 0 Then
                                        tb.BaseMaster = Belsara.FixedDataObjects.FixedDatas.Tubes.Find(Convert.ToDouble(ou.Master.GasPipeSize), Convert.ToDouble(ou.Master.LiquidPipeSize), Convert.ToDouble(ou.Master.DischargePipeSize))
                                    End If
                                Else
                                    If ou.Master.GasPipeSize > 0 And ou.Master.LiquidPipeSize > 0 Then
                                        tb.BaseMaster = Belsara.FixedDataObjects.FixedDatas.Tubes.Find(Convert.ToDouble(ou.Master.GasPipeSize), Convert.ToDouble(ou.Master.LiquidPipeSize), 0.0)
                                    End If
                                End If
                            End If
                        End If
                        ' When no size resulted, falls back to a table chosen by the end type and
                        ' sized on the outdoor capacity above the tube. A tube running straight to
                        ' an indoor unit instead takes that unit's own pipe sizes.
                        If tb.Master Is Nothing Then
                            capa = GetTopConnectedOutdoorUnitsCapacity(tb)
                            Select Case endObjectTypeKey
                                Case ObjectTypeKeys.分岐菅
                                    sizeTable = Belsara.FixedDataObjects.FixedDatas.TubeSizeTable_OutdoorToBranch
                                Case ObjectTypeKeys.ヘッダー
                                    sizeTable = Belsara.FixedDataObjects.FixedDatas.TubeSizeTable_OutdoorToHeader
                                Case ObjectTypeKeys.室内機
                                    Dim iu As IndoorUnit = tb.OutItems.Item(0)
                                    If iu.Master IsNot Nothing Then
                                        If iu.Master.GasPipeSize > 0 And iu.Master.LiquidPipeSize > 0 Then
                                            tb.BaseMaster = Belsara.FixedDataObjects.FixedDatas.Tubes.Find(Convert.ToDouble(iu.Master.GasPipeSize), Convert.ToDouble(iu.Master.LiquidPipeSize), 0.0)
                                        End If
                                    End If
                            End Select
                        End If
                    ' Every connector-type start, such as branch, triple, header, valves, HR box
                    ' and reducer, is handled alike: capa is fixed first, then the table is chosen
                    ' by the end type.
                    Case ObjectTypeKeys.分岐菅, ObjectTypeKeys.トリプル, ObjectTypeKeys.ヘッダー,
                         ObjectTypeKeys.電磁弁, ObjectTypeKeys.集合電磁弁, ObjectTypeKeys.HRBox,
                         ObjectTypeKeys.レデューサー
                        ' A main tube is sized on outdoor capacity. That comes from
                        ' SetOutdoorUnit's cooling value for the active document's cycle when
                        ' SetOutdoorUnit is set, and from the upward walk otherwise; capa stays 0
                        ' if there is no active document. Other tubes are sized on the indoor
                        ' capacity below them.
                        If tb.IsMainTube Then
                            If SetOutdoorUnit IsNot Nothing Then
                                If _root.ActiveDocument IsNot Nothing Then
                                    capa = If(_root.ActiveDocument.Properties.Cycle = CycleKeys.Hz50, SetOutdoorUnit.Cool50Hz, SetOutdoorUnit.Cool60Hz)
                                End If
                            Else
                                capa = GetTopConnectedOutdoorUnitsCapacity(tb)
                            End If
                        Else
                            capa = GetBottomConnectedIndoorUnitsCapacity(tb)
                        End If
                        Select Case endObjectTypeKey
                            Case ObjectTypeKeys.分岐菅
                                ' The main tube table is used only when it holds at least one row
                                ' for the current table key; otherwise sizing falls through to the
                                ' branch tables.
                                If tb.IsMainTube = True Then
                                    For Each master In Belsara.FixedDataObjects.FixedDatas.TubeSizeTable_MainTube.Values
                                        If master.TableKey = tableKey Then
                                            sizeTable = Belsara.FixedDataObjects.FixedDatas.TubeSizeTable_MainTube
                                            Exit For
                                        End If
                                    Next
                                End If
                                If sizeTable Is Nothing Then
                                    Dim br As Branch = tb.OutItems.Item(0)
                                    ' A downstream branch that connects an outdoor unit switches
                                    ' to the outdoor to branch table and upstream capacity.
                                    ' Otherwise capacity is recounted from that branch downward
                                    ' and the branch to branch table applies.
                                    If br.IsConnectOutdoorUnit Then
                                        capa = GetTopConnectedOutdoorUnitsCapacity(tb)
                                        sizeTable = Belsara.FixedDataObjects.FixedDatas.TubeSizeTable_OutdoorToBranch
                                    Else
                                        capa = GetBottomConnectedIndoorUnitsCapacity(br)
                                        sizeTable = Belsara.FixedDataObjects.FixedDatas.TubeSizeTable_BranchToBranch
                                    End If
                                    '2006.12.05
                                    '氷蓄熱ユニットとの接続本数によっては親管とする
                                    If _iceThermalStorageUnits.Count > 0 AndAlso TypeOf tb.InItems.Item(0) Is Branch Then
                                        Dim tbinbrOut As Branch = tb.InItems.Item(0)
                                        If tbinbrOut.InItems.Count = 2 AndAlso _
                                           TypeOf tbinbrOut.InItems.Item(0) Is Tube AndAlso _
                                           TypeOf tbinbrOut.InItems.Item(1) Is Tube Then

                                            Dim tbinbrOutpSide As Tube = tbinbrOut.InItems.Item(0)
                                            Dim tbinbrOutsSide As Tube = tbinbrOut.InItems.Item(1)
                                            If tbinbrOutpSide.InItems.Count > 0 AndAlso TypeOf tbinbrOutpSide.InItems(0) Is IceThermalStorageUnit AndAlso _
                                               tbinbrOutsSide.InItems.Count > 0 AndAlso TypeOf tbinbrOutsSide.InItems(0) Is IceThermalStorageUnit Then
                                                sizeTable = Belsara.FixedDataObjects.FixedDatas.TubeSizeTable_MainTube
                                            Else
                                                If tbinbrOutpSide.IsMainTube OrElse tbinbrOutsSide.IsMainTube Then
                                                    sizeTable = Belsara.FixedDataObjects.FixedDatas.TubeSizeTable_MainTube
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            ' Toward a reducer the same main tube check applies, with the branch
                            ' to branch table as fallback and capa kept as computed above.
                            Case ObjectTypeKeys.レデューサー
                                If tb.IsMainTube Then
                                    For Each master In Belsara.FixedDataObjects.FixedDatas.TubeSizeTable_MainTube.Values
                                        If master.TableKey = tableKey Then
                                            sizeTable = Belsara.FixedDataObjects.FixedDatas.TubeSizeTable_MainTube
                                            Exit For
                                        End If
                                    Next
                                End If
                                If sizeTable Is Nothing Then
                                    sizeTable = Belsara.FixedDataObjects.FixedDatas.TubeSizeTable_BranchToBranch
                                End If
                            Case ObjectTypeKeys.室内機
                                ' An indoor unit end prefers the unit master's own gas and liquid
                                ' sizes. Only when those give no result does the table depend on
                                ' whether the tube starts at a solenoid valve or a compound
                                ' solenoid valve.
                                Dim iu As IndoorUnit = tb.OutItems.Item(0)
                                '2006.1.10
                                If iu.Master IsNot Nothing Then
                                    If iu.Master.GasPipeSize > 0 And iu.Master.LiquidPipeSize > 0 Then
                                        tb.BaseMaster = Belsara.FixedDataObjects.FixedDatas.Tubes.Find(Convert.ToDouble(iu.Master.GasPipeSize), Convert.ToDouble(iu.Master.LiquidPipeSize), 0.0)
                                    End If
                                End If
                                If tb.Master Is Nothing Then
                                    If startObjectTypeKey = ObjectTypeKeys.電磁弁 Or startObjectTypeKey = ObjectTypeKeys.集合電磁弁 Then
                                        sizeTable = Belsara.FixedDataObjects.FixedDatas.TubeSizeTable_SolenoidToIndoor
                                    Else
                                        sizeTable = Belsara.FixedDataObjects.FixedDatas.TubeSizeTable_BranchToIndoor
                                    End If
                                End If
                            ' Header, solenoid valve and compound solenoid valve ends each map to
                            ' one fixed table; any other end type leaves sizeTable Nothing and the
                            ' tube unsized.
                            Case ObjectTypeKeys.ヘッダー
                                sizeTable = Belsara.FixedDataObjects.FixedDatas.TubeSizeTable_BranchToHeader
                            Case ObjectTypeKeys.電磁弁
                                sizeTable = Belsara.FixedDataObjects.FixedDatas.TubeSizeTable_BranchToSolenoid
                            Case ObjectTypeKeys.集合電磁弁
                                sizeTable = Belsara.FixedDataObjects.FixedDatas.TubeSizeTable_BranchToCompound
                        End Select
                End Select
            End If

            ' In systems with ice storage units, choosing the main tube table always means sizing
            ' on outdoor capacity, which replaces the indoor total that a non-main tube or a
            ' branch end may have set above.
            If tb.Master Is Nothing AndAlso sizeTable IsNot Nothing Then
                If _iceThermalStorageUnits.Count > 0 Then
                    If sizeTable Is Belsara.FixedDataObjects.FixedDatas.TubeSizeTable_MainTube Then
                        If SetOutdoorUnit IsNot Nothing Then
                            If _root.ActiveDocument IsNot Nothing Then
                                capa = If(_root.ActiveDocument.Properties.Cycle = CycleKeys.Hz50, SetOutdoorUnit.Cool50Hz, SetOutdoorUnit.Cool60Hz)
                            End If
                        Else
                            capa = GetTopConnectedOutdoorUnitsCapacity(tb)
                        End If
                    End If
                End If
            End If

            If tb.Master Is Nothing AndAlso sizeTable IsNot Nothing Then
                master = Nothing
                outdoorUnitConnected = False
                ' SortedDictionary yields rows in ascending key order. Rows with other table keys
                ' before the first match are skipped, and the first non-matching row after a
                ' usable match ends the scan. Rows lacking a gas size for this tube's way are
                ' ignored. The result is the last usable row whose Capacity does not exceed capa,
                ' or the first usable row when capa is below all of them.
                For Each item As Belsara.FixedDataObjects.FixedTubeSizeTableItem In sizeTable.Values
                    If item.TableKey = tableKey Then
                        If (tb.Type = TubeTypes._3Way And item.GasPipeSize3Way > 0) Or _
                            (tb.Type = TubeTypes._2Way And item.GasPipeSize > 0) Then
                            outdoorUnitConnected = True
                            ' With usable rows of Capacity 10, 20 and 30: capa 15 keeps row 10 and
                            ' stops at row 20; capa 20 keeps row 20; capa 5 takes row 10 as the
                            ' first row; capa 35 keeps row 30 when the matching rows run out.
                            If capa < item.Capacity Then
                                If master Is Nothing Then master = item
                                Exit For
                            End If
                            master = item
                        End If
                    ElseIf outdoorUnitConnected Then
                        Exit For
                    End If
                Next
                If master IsNot Nothing Then
                    With master
                        ' The row's two way or three way columns are used to match the tube's
                        ' type; a zero in any needed column leaves the tube unsized.
                        If tb.Type = TubeTypes._2Way Then
                            If .GasPipeSize > 0 And .LiquidPipeSize > 0 Then
                                tb.BaseMaster = Belsara.FixedDataObjects.FixedDatas.Tubes.Find(.GasPipeSize, .LiquidPipeSize, 0.0)
                            End If
                        Else
                            If .GasPipeSize3Way > 0 And .LiquidPipeSize3Way > 0 And .DischargePipeSize3Way > 0 Then
                                tb.BaseMaster = Belsara.FixedDataObjects.FixedDatas.Tubes.Find(.GasPipeSize3Way, .LiquidPipeSize3Way, .DischargePipeSize3Way)
                            End If
                        End If
                    End With
                End If
            End If
        End Sub

        ''' <summary>
        ''' Climbs from startObj toward outdoor units, following the first input item at most node
        ''' types, and sums the cooling capacity of each outdoor unit master reached for the owning
        ''' document's cycle. Unhandled types, and the compound solenoid valve case, contribute 0.
        ''' </summary>
        Public Function GetTopConnectedOutdoorUnitsCapacity(ByVal startObj As Object) As Double
            Dim capa As Double = 0.0

            Select Case GetObjectType(startObj)
                Case ObjectTypeKeys.室外機
                    Dim ou As OutdoorUnit = startObj
                    If ou.Master IsNot Nothing Then
                        capa += If(_ownerCollection.Document.Properties.Cycle = CycleKeys.Hz50, ou.Master.Cool50Hz, ou.Master.Cool60Hz)
                    End If
                Case ObjectTypeKeys.配管
                    Dim tb As Tube = startObj
                    If tb.InItems.Count > 0 Then
                        If tb.InItems.Item(0) IsNot Nothing Then
                            capa += GetTopConnectedOutdoorUnitsCapacity(tb.InItems.Item(0))
                        End If
                    End If
                ' Branches are the only fan-in point: every input is summed except tubes connected
                ' to an ice storage unit, so storage unit feeds add nothing to outdoor capacity.
                Case ObjectTypeKeys.分岐菅
                    Dim br As Branch = startObj
                    Dim obj As Object
                    Dim isIceTbTube As Boolean
                    For Each obj In br.InItems
                        isIceTbTube = False
                        If TypeOf obj Is Tube AndAlso CType(obj, Tube).IsConnectIceThermalStorageUnit Then isIceTbTube = True
                        If Not isIceTbTube Then
                            capa += GetTopConnectedOutdoorUnitsCapacity(obj)
                        End If
                    Next

                Case ObjectTypeKeys.ヘッダー
                    Dim hj As HeaderJoint = startObj
                    If hj.InItems.Count > 0 Then
                        capa += GetTopConnectedOutdoorUnitsCapacity(hj.InItems.Item(0))
                    End If
                Case ObjectTypeKeys.電磁弁
                    Dim sv As SolenoidValve = startObj
                    If sv.InItems.Count > 0 Then
                        capa += GetTopConnectedOutdoorUnitsCapacity(sv.InItems.Item(0))
                    End If
                Case ObjectTypeKeys.レデューサー
                    Dim rd As Reducer = startObj
                    If rd.InItems.Count > 0 Then
                        capa += GetTopConnectedOutdoorUnitsCapacity(rd.InItems.Item(0))
                    End If
                Case ObjectTypeKeys.集合電磁弁
                    '2006.12.19
                    'このオブジェクトタイプはおそらく呼ばれない
                Case ObjectTypeKeys.氷蓄熱ユニット
                    Dim its As IceThermalStorageUnit = startObj
                    If its.InItems.Count > 0 Then
                        capa += GetTopConnectedOutdoorUnitsCapacity(its.InItems.Item(0))
                    End If
                Case ObjectTypeKeys.室内機
                    Dim iu As IndoorUnit = startObj
                    If iu.InItems.Count > 0 Then
                        capa += GetTopConnectedOutdoorUnitsCapacity(iu.InItems.Item(0))
                    End If
                Case ObjectTypeKeys.トリプル
                    Dim tb As TripleBranch = startObj
                    If tb.InItems.Count > 0 Then
                        capa += GetTopConnectedOutdoorUnitsCapacity(tb.InItems.Item(0))
                    End If
            End Select
            ' Rounded to one decimal at every recursion level. Two leaf units of 5.04 each return
            ' 5.0, so their branch sums to 10.0 rather than 10.1.
            Return Math.Round(capa, 1)
        End Function

        ''' <summary>
        ''' Descends from startObj through output items and sums the cooling capacity of every
        ''' indoor unit master reached for the owning document's cycle. Branches, headers, triple
        ''' branches and compound solenoid valves fan out to all outputs, while the other handled
        ''' node types follow only their first output. byBTU and checkedList are passed unchanged
        ''' into every recursive call.
        ''' </summary>
        Public Function GetBottomConnectedIndoorUnitsCapacity(ByVal startObj As Object, Optional ByVal byBTU As Boolean = False, Optional ByVal checkedList As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = Nothing) As Double
            Dim capa As Double = 0.0
            ' Created once at the top call and then shared by reference through the whole walk, so
            ' a caller may pass its own dictionary to exclude units it has already counted.
            If checkedList Is Nothing Then checkedList = New Dictionary(Of ObjectTypeKeys, List(Of Integer))

            Dim ots As ObjectTypeKeys = GetObjectType(startObj)
            Select Case ots
                Case ObjectTypeKeys.室外機
                    Dim ou As OutdoorUnit = startObj
                    If ou.OutItems.Count > 0 Then
                        capa += GetBottomConnectedIndoorUnitsCapacity(ou.OutItems.Item(0), byBTU, checkedList)
                    End If
                Case ObjectTypeKeys.配管
                    Dim tb As Tube = startObj
                    If tb.OutItems.Count > 0 Then
                        capa += GetBottomConnectedIndoorUnitsCapacity(tb.OutItems.Item(0), byBTU, checkedList)
                    End If
                Case ObjectTypeKeys.分岐菅
                    Dim br As Branch = startObj
                    Dim obj As Object
                    Dim isIceTbTube As Boolean
                    ' Tubes connected to an ice storage unit are skipped, so the descent never
                    ' follows into storage unit circuits.
                    For Each obj In br.OutItems
                        isIceTbTube = False
                        If TypeOf obj Is Tube AndAlso CType(obj, Tube).IsConnectIceThermalStorageUnit Then isIceTbTube = True
                        If Not isIceTbTube Then
                            capa += GetBottomConnectedIndoorUnitsCapacity(obj, byBTU, checkedList)
                        End If
                    Next
                Case ObjectTypeKeys.ヘッダー
                    Dim hj As HeaderJoint = startObj
                    Dim obj As Object
                    For Each obj In hj.OutItems
                        capa += GetBottomConnectedIndoorUnitsCapacity(obj, byBTU, checkedList)
                    Next
                Case ObjectTypeKeys.電磁弁
                    Dim sv As SolenoidValve = startObj
                    If sv.OutItems.Count > 0 Then
                        capa += GetBottomConnectedIndoorUnitsCapacity(sv.OutItems.Item(0), byBTU, checkedList)
                    End If
                Case ObjectTypeKeys.レデューサー
                    Dim rd As Reducer = startObj
                    If rd.OutItems.Count > 0 Then
                        capa += GetBottomConnectedIndoorUnitsCapacity(rd.OutItems.Item(0), byBTU, checkedList)
                    End If
                Case ObjectTypeKeys.集合電磁弁
                    Dim csv As CompoundSolenoidValve = startObj
                    Dim obj As Object
                    For Each obj In csv.OutItems
                        capa += GetBottomConnectedIndoorUnitsCapacity(obj, byBTU, checkedList)
                    Next
                    ' The compound valve's three way outlet tube is walked in addition to its
                    ' OutItems; an indoor unit reachable by both paths is still counted once
                    ' through checkedList.
                    If csv.Out3WayTube IsNot Nothing Then
                        capa += GetBottomConnectedIndoorUnitsCapacity(csv.Out3WayTube, byBTU, checkedList)
                    End If
                Case ObjectTypeKeys.氷蓄熱ユニット
                    Dim its As IceThermalStorageUnit = startObj
                    If its.OutItems.Count > 0 Then
                        capa += GetBottomConnectedIndoorUnitsCapacity(its.OutItems.Item(0), byBTU, checkedList)
                    End If
                Case ObjectTypeKeys.室内機
                    Dim iu As IndoorUnit = startObj
                    If iu.Master IsNot Nothing Then
                        '2007.3.14
                        If Not checkedList.ContainsKey(ots) Then
                            checkedList.Add(ots, New List(Of Integer))
                        End If
                        If Not checkedList(ots).Contains(iu.Key) Then
                            checkedList(ots).Add(iu.Key)
                            If byBTU Then
                                capa += If(_ownerCollection.Document.Properties.Cycle = CycleKeys.Hz50, iu.Master.Cool50Hz, iu.Master.Cool60Hz)
                            Else
                                capa += If(_ownerCollection.Document.Properties.Cycle = CycleKeys.Hz50, iu.Master.Cool50Hz, iu.Master.Cool60Hz)
                            End If
                        End If
                    End If
                Case ObjectTypeKeys.トリプル
                    Dim tb As TripleBranch = startObj
                    Dim obj As Object
                    For Each obj In tb.OutItems
                        capa += GetBottomConnectedIndoorUnitsCapacity(obj, byBTU, checkedList)
                    Next
            End Select
            ' Same per-level rounding as the upward walk, so deep trees round their subtotals
            ' repeatedly.
            Return Math.Round(capa, 1)

        End Function
    End Class
End Namespace
