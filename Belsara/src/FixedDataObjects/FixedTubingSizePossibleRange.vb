' Loads the TubeUsableRange table into memory and uses it to pick, for each tube of a renewal
' tubing system, the row of allowed existing-pipe sizes that applies to it. The constructor calls
' ReadData once, which fills a dictionary keyed by division and position whose values are lists
' sorted by capacity. GetPossibleRange works out the tube's division from the system's
' outdoor-unit group and its position from its connections. It then computes a capacity to check
' and returns the first row whose capacity covers it. GetAddOilQuty and GetPipeErrorCounts walk
' the system's tubes and call GetPossibleRange for each, deriving an additional oil amount and a
' count of tubes whose recorded existing pipe sizes fall outside the returned row.
Imports Talvato.SpgGlobalModule
Imports Belsara.DocumentObjects

Namespace FixedDataObjects
    Public Class FixedTubingSizePossibleRange
        ''' <summary>
        ''' Table read by ReadData; it also names the DataSet and the DataTable inside it.
        ''' </summary>
        Private Const _tableName As String = "TubeUsableRange"

        Structure DivisionType
            Dim Position() As PositionType
        End Structure
        Structure PositionType
            Dim Spec() As SpecType
            Dim count As Integer
        End Structure

        ''' <summary>
        ''' Numeric values are significant: ReadData reads the Division column as a number and
        ''' GetPossibleRange builds lookup keys from these values, so they must match the numbers
        ''' stored in the table.
        ''' </summary>
        Enum DivisionEnum
            none = 0
            gcdPAC_multi = 1
            gcdGHP_multi = 2
            gcdGHP_Wmulti = 3
            gcdPAC_GreenMulti = 4
            gcdGHP_Renewal3Way = 5
            PAC設備用 = 6
            PAC既設UL = 7
        End Enum
        ''' <summary>
        ''' Values fall in separate bands (0 to 4 general, 10 to 16 for the 3-way case, 20 to 22 for
        ''' PAC設備用). All are below 1000, so division times 1000 plus position gives a distinct key
        ''' for each pair.
        ''' </summary>
        Enum PositionEnum
            none = 0
            gcp主管 = 1
            gcp分岐後 = 2
            gcp室内機 = 3
            gcp室内機sp = 4

            GHP3way_室外機接続 = 10
            GHP3way_主配管 = 11
            GHP3way_分岐to電磁弁 = 12
            GHP3way_電磁弁to室内機 = 13
            GHP3way_分岐to集合電磁弁 = 14
            GHP3way_集合電磁弁to室内機 = 15
            GHP3way_電磁弁to分岐or分岐to分岐2WAY = 16

            PAC設備用_主管or室外機接続 = 20
            PAC設備用_室外間接続 = 21
            PAC設備用_室内機接続 = 22

        End Enum



        ''' <summary>
        ''' One row of the table. Spec comes from the Capacity column and is the upper capacity
        ''' bound that GetPossibleRange compares against. The Min, Max and Over90m fields are the
        ''' size limits GetPipeErrorCounts checks against the recorded existing pipe sizes.
        ''' </summary>
        Structure SpecType
            Dim Division As DivisionEnum
            Dim Position As PositionEnum
            Dim Spec As Double
            Dim GasMin As Double
            Dim GasMax As Double
            Dim LiquidMin As Double
            Dim LiquidMax As Double
            Dim GasOver90m As Double
            Dim LiquidOver90m As Double
            Dim AddOilMinSize As Double
            Dim DischargeMin As Double
            Dim DischargeMax As Double
        End Structure


        ''' <summary>
        ''' Key is Division * 1000 + Position, for example gcdGHP_Renewal3Way (5) with
        ''' GHP3way_分岐to電磁弁 (12) gives 5012. Each value is a list of rows sorted ascending by Spec,
        ''' so a forward scan finds the smallest capacity bound first.
        ''' </summary>
        Private _specDic As New Dictionary(Of Integer, SortedList(Of Double, SpecType))

        ''' <summary>
        ''' The whole table is loaded here once; every lookup after this reads only the in-memory
        ''' dictionary and never touches the connection again.
        ''' </summary>
        Public Sub New(cn As OleDb.OleDbConnection)

            ReadData(cn)
        End Sub

        Private Sub ReadData(cn As OleDb.OleDbConnection)
            Dim ds As New DataSet(_tableName)
            Dim dt As New DataTable
            Dim dr As DataRow = Nothing

            Dim da As New OleDb.OleDbDataAdapter("SELECT * FROM " & _tableName, cn)

            ' OleDbDataAdapter.Fill opens the connection itself if it is closed and closes it
            ' again afterwards, so the caller may pass the connection in either state.
            da.Fill(ds, _tableName)

            dt = ds.Tables(_tableName)

            For index = 0 To dt.Rows.Count - 1

                dr = dt.Rows(index)


                ' Rows lacking either Division or Position cannot form a key and are silently
                ' skipped.
                If IsDBNull(dr("Division")) = False AndAlso _
                    IsDBNull(dr("Position")) = False Then


                    Dim div As Integer = CInt(dr("Division"))
                    Dim pos As Integer = CInt(dr("Position"))

                    ' Same key formula that GetPossibleRange uses for its lookups; the two must
                    ' stay in step or no row will ever be found.
                    Dim i As Integer = div * 1000 + pos

                    Dim temp As New SpecType

                    temp.Division = div
                    temp.Position = pos
                    temp.Spec = DoubleConv(dr("Capacity"))
                    temp.GasMin = DoubleConv(dr("GasMin"))
                    temp.GasMax = DoubleConv(dr("GasMax"))
                    temp.LiquidMin = DoubleConv(dr("LiquidMin"))
                    temp.LiquidMax = DoubleConv(dr("LiquidMax"))
                    temp.GasOver90m = DoubleConv(dr("GasOver90m"))
                    temp.LiquidOver90m = DoubleConv(dr("LiquidOver90m"))
                    temp.AddOilMinSize = DoubleConv(dr("AddOilMinSize"))
                    ' Discharge limits are read only for the 3-way division; for every other
                    ' division they stay 0.
                    If temp.Division = DivisionEnum.gcdGHP_Renewal3Way Then
                        temp.DischargeMin = DoubleConv(dr("DischargeMin"))
                        temp.DischargeMax = DoubleConv(dr("DischargeMax"))
                    End If

                    ' The first row for a key creates that key's sorted list; later rows with the
                    ' same division and position join it.
                    If _specDic.ContainsKey(i) = False Then
                        _specDic.Add(i, New SortedList(Of Double, SpecType))
                    End If

                    ' SortedList.Add throws ArgumentException on a duplicate key, so two rows with
                    ' the same Division, Position and Capacity stop loading with an exception.
                    _specDic(i).Add(temp.Spec, temp)


                End If

            Next

        End Sub

        Private Sub ReadData_old(cn As OleDb.OleDbConnection)

        End Sub


        ''' <summary>
        ''' Turns a database or text value into a Double. DBNull gives 0, and a non-numeric value
        ''' also gives 0 because the function result is never assigned in that case. For example, an
        ''' empty string or "abc" returns 0, while "12.7" returns 12.7.
        ''' </summary>
        Private Function DoubleConv(ob As Object) As Double

            If IsDBNull(ob) Then Return 0

            If IsNumeric(ob) Then DoubleConv = CDbl(ob)

        End Function
        ''' <summary>
        ''' Returns the table row that applies to one tube. If nothing matches, the caller gets a
        ''' SpecType with every field 0: this happens when the tube lacks in or out items, the
        ''' system has no outdoor-unit division, the group is not listed, the key is absent, or the
        ''' check value exceeds every Spec. Callers rely on those zeros, for example a zero
        ''' AddOilMinSize skips the tube when oil is summed.
        ''' </summary>
        Friend Function GetPossibleRange(TbSys As Belsara.DocumentObjects.TubingSystem, _
                                         Tb As Belsara.DocumentObjects.Tube) As SpecType

            Dim positionWork As PositionEnum
            Dim divWork As DivisionEnum
            Dim st As New SpecType

            divWork = DivisionEnum.none
            positionWork = PositionEnum.none

            Dim checkvalue As Double = 0

            ' Guarantees later code may read InItems(0) and OutItems(0) without a count check.
            If Tb.OutItems.Count = 0 OrElse Tb.InItems.Count = 0 Then Return st

            If TbSys.OutdoorUnitDivision Is Nothing Then Return st

            ' Step one: map the outdoor-unit group to a division; any group not listed returns the
            ' all-zero row.
            Select Case TbSys.OutdoorUnitDivision.GroupKey
                Case OutdoorUnitGroupKeys.PAC_E形グリーンマルチ_リニューアル, _
                OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル, OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用, OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル, _
                OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ, OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル, _
                OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル, OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル, OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル, _
                OutdoorUnitGroupKeys.PAC_ULR5_2WAY, OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル

                    divWork = DivisionEnum.gcdPAC_GreenMulti
                Case OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル
                    divWork = DivisionEnum.PAC設備用

                Case OutdoorUnitGroupKeys.GHP_マルチ_リニューアル, OutdoorUnitGroupKeys.GHP_マルチ_リニューアル32HP
                    divWork = DivisionEnum.gcdGHP_multi
                Case OutdoorUnitGroupKeys.GHP_Wマルチ_リニューアル, OutdoorUnitGroupKeys.GHP_Wマルチ_リニューアル60HP _
                     , OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル
                    divWork = DivisionEnum.gcdGHP_Wmulti
                ' For these groups the division depends on the first outdoor unit whose master
                ' allows 1 unit (gcdGHP_multi) or 2 units (gcdGHP_Wmulti). If no unit matches,
                ' divWork stays none and the lookup key carries division 0.
                Case OutdoorUnitGroupKeys.GHP_T1マルチ_リニューアル, OutdoorUnitGroupKeys.GHP_S3エクセルプラス_リニューアル, _
                OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_リニューアル, _
                OutdoorUnitGroupKeys.GHP_T2マルチ_リニューアル, OutdoorUnitGroupKeys.GHP_U1マルチ_リニューアル, _
                OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ_リニューアル

                    If TbSys.OutdoorUnits.Count > 0 Then
                        For Each ou As OutdoorUnit In TbSys.OutdoorUnits

                            If ou.Master.MaxOutdoorUnits = 1 Then
                                divWork = DivisionEnum.gcdGHP_multi
                                Exit For
                            ElseIf ou.Master.MaxOutdoorUnits = 2 Then
                                divWork = DivisionEnum.gcdGHP_Wmulti
                                Exit For
                            End If
                        Next
                    End If



                ' Same scan as above but with thresholds 2 and 4: a master allowing 2 units maps
                ' to gcdGHP_multi and one allowing 4 maps to gcdGHP_Wmulti.
                Case OutdoorUnitGroupKeys.GHP_T1大容量_リニューアル, OutdoorUnitGroupKeys.GHP_T2大容量_リニューアル, OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_大容量ダクト_リニューアル, _
                OutdoorUnitGroupKeys.GHP_U1大容量_リニューアル, OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量_リニューアル

                    If TbSys.OutdoorUnits.Count > 0 Then
                        For Each ou As OutdoorUnit In TbSys.OutdoorUnits

                            If ou.Master.MaxOutdoorUnits = 2 Then
                                divWork = DivisionEnum.gcdGHP_multi
                                Exit For

                            ElseIf ou.Master.MaxOutdoorUnits = 4 Then
                                divWork = DivisionEnum.gcdGHP_Wmulti
                                Exit For
                            End If
                        Next
                    End If


                Case OutdoorUnitGroupKeys.GHP_T1シングル_リニューアル, OutdoorUnitGroupKeys.GHP_T2シングル_リニューアル, _
                    OutdoorUnitGroupKeys.GHP_U1シングル_リニューアル, OutdoorUnitGroupKeys.GHP_U1ハイパワープラスシングル_リニューアル
                    divWork = DivisionEnum.gcdGHP_multi

                Case OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ_リニューアル
                    divWork = DivisionEnum.gcdGHP_Renewal3Way

                Case OutdoorUnitGroupKeys.GHP_T2大空間_リニューアル
                    ' Decided by how many outdoor units are placed, not by their masters: exactly
                    ' 2 gives gcdGHP_Wmulti, and any other count, including 0, gives gcdGHP_multi.
                    If TbSys.OutdoorUnits.Count = 2 Then
                        divWork = DivisionEnum.gcdGHP_Wmulti
                    Else
                        divWork = DivisionEnum.gcdGHP_multi
                    End If

                Case OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル
                    divWork = DivisionEnum.PAC既設UL

                Case Else
                    Return st

            End Select

            ' Step two splits by group: the 3-way group has its own position rules and capacity
            ' source, and every other group goes to the Else branch.
            If TbSys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ_リニューアル Then

                ' Select Case True takes the first case that holds, so the order of cases decides
                ' overlaps. A tube that is both a main tube and feeds a SolenoidValve is classed
                ' by the first case.
                Select Case True

                    Case Tb.IsConnectOutdoorUnit = True OrElse Tb.IsMainTube = True
                        '主管or室外機接続

                        positionWork = PositionEnum.GHP3way_室外機接続

                        ' Tubes on the outdoor side are checked against the capacity of the
                        ' outdoor units above them; every other 3-way position below uses the
                        ' capacity of the indoor units below the tube.
                        checkvalue = TbSys.GetTopConnectedOutdoorUnitsCapacity(Tb)

                    Case Tb.OutItems.Count > 0 AndAlso TypeOf (Tb.OutItems(0)) Is Belsara.DocumentObjects.SolenoidValve
                        '分岐to電磁弁

                        positionWork = PositionEnum.GHP3way_分岐to電磁弁

                        checkvalue = TbSys.GetBottomConnectedIndoorUnitsCapacity(Tb, False, Nothing)

                    Case Tb.InItems.Count > 0 AndAlso TypeOf (Tb.InItems(0)) Is Belsara.DocumentObjects.SolenoidValve AndAlso _
                            Tb.OutItems.Count > 0 AndAlso TypeOf (Tb.OutItems(0)) Is Belsara.DocumentObjects.IndoorUnit
                        '電磁弁to室内機

                        positionWork = PositionEnum.GHP3way_電磁弁to室内機

                        checkvalue = TbSys.GetBottomConnectedIndoorUnitsCapacity(Tb, False, Nothing)

                    ' A tube feeding a CompoundSolenoidValve is looked up under GHP3way_主配管, not
                    ' under a separate position.
                    Case Tb.OutItems.Count > 0 AndAlso TypeOf (Tb.OutItems(0)) Is Belsara.DocumentObjects.CompoundSolenoidValve
                        '分岐to集合電磁弁

                        positionWork = PositionEnum.GHP3way_主配管

                        checkvalue = TbSys.GetBottomConnectedIndoorUnitsCapacity(Tb, False, Nothing)

                    Case Tb.InItems.Count > 0 AndAlso TypeOf (Tb.InItems(0)) Is Belsara.DocumentObjects.CompoundSolenoidValve AndAlso _
                            Tb.OutItems.Count > 0 AndAlso TypeOf (Tb.OutItems(0)) Is Belsara.DocumentObjects.IndoorUnit
                        '集合電磁弁to室内機

                        positionWork = PositionEnum.GHP3way_電磁弁to室内機

                        checkvalue = TbSys.GetBottomConnectedIndoorUnitsCapacity(Tb, False, Nothing)


                    ' Both this case and the two valve-to-indoor cases above share the
                    ' GHP3way_電磁弁to室内機 position.
                    Case Tb.InItems.Count > 0 AndAlso TypeOf (Tb.InItems(0)) Is Belsara.DocumentObjects.Branch AndAlso _
                           Tb.OutItems.Count > 0 AndAlso TypeOf (Tb.OutItems(0)) Is Belsara.DocumentObjects.IndoorUnit
                        '分岐to室内機

                        positionWork = PositionEnum.GHP3way_電磁弁to室内機

                        checkvalue = TbSys.GetBottomConnectedIndoorUnitsCapacity(Tb, False, Nothing)

                    Case Tb.InItems.Count > 0 AndAlso TypeOf (Tb.InItems(0)) Is Belsara.DocumentObjects.SolenoidValve AndAlso _
                            Tb.OutItems.Count > 0 AndAlso TypeOf (Tb.OutItems(0)) Is Belsara.DocumentObjects.Branch
                        '電磁弁to分岐

                        positionWork = PositionEnum.GHP3way_電磁弁to分岐or分岐to分岐2WAY
                        checkvalue = TbSys.GetBottomConnectedIndoorUnitsCapacity(Tb, False, Nothing)

                    ' A branch-to-branch tube gets the 2-way position only when its Type is _2Way;
                    ' otherwise it falls to Case Else and is treated as GHP3way_主配管.
                    Case Tb.InItems.Count > 0 AndAlso TypeOf (Tb.InItems(0)) Is Belsara.DocumentObjects.Branch AndAlso _
                            Tb.OutItems.Count > 0 AndAlso TypeOf (Tb.OutItems(0)) Is Belsara.DocumentObjects.Branch AndAlso _
                            Tb.Type = TubeTypes._2Way
                        '分岐to分岐

                        positionWork = PositionEnum.GHP3way_電磁弁to分岐or分岐to分岐2WAY
                        checkvalue = TbSys.GetBottomConnectedIndoorUnitsCapacity(Tb, False, Nothing)

                    Case Else
                        positionWork = PositionEnum.GHP3way_主配管
                        checkvalue = TbSys.GetBottomConnectedIndoorUnitsCapacity(Tb, False, Nothing)
                End Select

                ' Worked key: gcdGHP_Renewal3Way (5) * 1000 + GHP3way_電磁弁to室内機 (13) = 5013.
                Dim div As Integer = CInt(divWork) * 1000 + CInt(positionWork)

                If _specDic.ContainsKey(div) Then

                    ' The list is sorted by Spec, so the first row with Spec at or above
                    ' checkvalue is the smallest bound that covers it. With bounds 28, 45 and 56
                    ' and a check value of 40, the row for 45 is returned.
                    For Each st In _specDic(div).Values

                        If checkvalue <= st.Spec Then

                            GetPossibleRange = st
                            Exit For

                        End If
                    Next
                End If

            Else

                ' Non-3-way groups: first choose the position from the group and the tube's
                ' connections, then, after this Select, choose the capacity to check.
                Select Case TbSys.OutdoorUnitDivision.GroupKey

                    Case OutdoorUnitGroupKeys.GHP_マルチ_リニューアル32HP
                        '分岐後 GHP_マルチ_リニューアル32HP
                        positionWork = PositionEnum.gcp分岐後

                    Case OutdoorUnitGroupKeys.GHP_Wマルチ_リニューアル60HP
                        ' Safe to index because the early return guarantees at least one out item.
                        ' A tube ending at an indoor unit counts as after-branch, and anything
                        ' else counts as main.
                        If TypeOf (Tb.OutItems(0)) Is Belsara.DocumentObjects.IndoorUnit Then
                            positionWork = PositionEnum.gcp分岐後
                        Else
                            positionWork = PositionEnum.gcp主管
                        End If

                    Case OutdoorUnitGroupKeys.GHP_T1大容量_リニューアル, OutdoorUnitGroupKeys.GHP_T2大容量_リニューアル _
                     , OutdoorUnitGroupKeys.GHP_U1大容量_リニューアル, OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量_リニューアル
                        ' With 2 outdoor units every tube is after-branch. With 4, only tubes
                        ' ending at an indoor unit are, and the rest are main. With any other
                        ' count positionWork stays none.
                        If TbSys.OutdoorUnits.Count = 2 Then
                            positionWork = PositionEnum.gcp分岐後
                        ElseIf TbSys.OutdoorUnits.Count = 4 Then
                            If TypeOf (Tb.OutItems(0)) Is Belsara.DocumentObjects.IndoorUnit Then
                                positionWork = PositionEnum.gcp分岐後
                            Else
                                positionWork = PositionEnum.gcp主管
                            End If
                        End If


                    Case OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル
                        ' A tube counts as the main tube here if it is one itself, or if a Reducer
                        ' directly upstream is fed by a main tube. A reducer on the main run
                        ' therefore does not end it.
                        Dim temp As Boolean = Tb.IsMainTube

                        If temp = False AndAlso Tb.InItems.Count > 0 _
                            AndAlso TypeOf Tb.InItems(0) Is Reducer Then

                            Dim rd As Reducer = CType(Tb.InItems(0), Reducer)

                            If rd.InItems.Count > 0 AndAlso TypeOf rd.InItems(0) Is Tube Then

                                Dim preTb As Tube = CType(rd.InItems(0), Tube)
                                temp = preTb.IsMainTube

                            End If

                        End If

                        If temp Then
                            'pac設備用で主管
                            positionWork = PositionEnum.PAC設備用_主管or室外機接続


                            ' Without a set outdoor unit, the main-tube capacity is the sum of
                            ' every placed outdoor unit's cooling capacity. With one, its rated
                            ' cooling value for the document's 50 Hz or 60 Hz cycle is used
                            ' instead.
                            If TbSys.SetOutdoorUnit Is Nothing Then

                                For Each ou As OutdoorUnit In TbSys.OutdoorUnits
                                    checkvalue += CDbl(ou.GetCapacity(CoolHeatKeys.冷房))
                                Next
                            Else

                                If TbSys.Document.Properties.Cycle = CycleKeys.Hz50 Then
                                    checkvalue = CDbl(TbSys.SetOutdoorUnit.Cool50Hz)
                                Else
                                    checkvalue = CDbl(TbSys.SetOutdoorUnit.Cool60Hz)
                                End If

                            End If


                        ElseIf Tb.InItems.Count = 1 _
                        AndAlso TypeOf (Tb.InItems(0)) Is Belsara.DocumentObjects.OutdoorUnit Then
                            '室外機接続

                            positionWork = PositionEnum.PAC設備用_主管or室外機接続
                            checkvalue = TbSys.GetTopConnectedOutdoorUnitsCapacity(Tb)


                        ElseIf Tb.OutItems.Count = 1 _
                        AndAlso TypeOf (Tb.OutItems(0)) Is Belsara.DocumentObjects.IndoorUnit Then
                            '室内機接続

                            Select Case CType(Tb.OutItems(0), Belsara.DocumentObjects.IndoorUnit).Master.UnitSize
                                ' Only indoor units with UnitSize 850, 1120 or 1400 get the
                                ' dedicated indoor-connection position. Other sizes are checked
                                ' like the main tube, against the outdoor capacity above.
                                Case 850, 1120, 1400
                                    positionWork = PositionEnum.PAC設備用_室内機接続
                                Case Else
                                    positionWork = PositionEnum.PAC設備用_主管or室外機接続
                                    checkvalue = TbSys.GetTopConnectedOutdoorUnitsCapacity(Tb)
                            End Select
                        Else

                            ' Anything not main, outdoor-connected or indoor-connected is treated
                            ' as a connection between outdoor units; its check value is set after
                            ' this Select.
                            positionWork = PositionEnum.PAC設備用_室外間接続

                        End If

                    Case Else
                        '通常機

                        If Tb.IsConnectOutdoorUnit Then

                            '室外機接続は主管(単機主管のため)
                            positionWork = PositionEnum.gcp主管

                        ElseIf Tb.IsMainTube Then
                            '主管

                            positionWork = PositionEnum.gcp主管

                        Else
                            '主管以外(分岐、変径、主管ならざる立管等)

                            If positionWork = PositionEnum.none Then

                                ' Only the first out item that is an IndoorUnit decides the
                                ' position; the loop exits after it.
                                For Each uu In Tb.OutItems

                                    If TypeOf (uu) Is Belsara.DocumentObjects.IndoorUnit Then
                                        '室内機に行くチューブ

                                        If TbSys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル Then
                                            Select Case CType(uu, Belsara.DocumentObjects.IndoorUnit).Master.UnitSize
                                                Case 850, 1120, 1400
                                                    positionWork = PositionEnum.gcp室内機sp
                                                Case Else
                                                    positionWork = PositionEnum.gcp室内機
                                            End Select

                                        Else
                                            ' A tube to an indoor unit is promoted to main when
                                            ' any Reducer feeding it has a main tube upstream,
                                            ' matching how the main run is followed through
                                            ' reducers above.
                                            Dim temp As Boolean = False

                                            For Each uu2 In Tb.InItems

                                                If TypeOf (uu2) Is Belsara.DocumentObjects.Reducer Then

                                                    Dim rd As Belsara.DocumentObjects.Reducer = CType(uu2, Belsara.DocumentObjects.Reducer)

                                                    For Each uu3 In rd.InItems
                                                        If TypeOf (uu3) Is Belsara.DocumentObjects.Tube Then
                                                            If CType(uu3, Belsara.DocumentObjects.Tube).IsMainTube Then
                                                                temp = True
                                                            End If
                                                        End If
                                                    Next

                                                End If
                                            Next

                                            If temp Then
                                                positionWork = PositionEnum.gcp主管
                                            Else
                                                positionWork = PositionEnum.gcp室内機
                                            End If

                                        End If

                                        Exit For
                                    End If
                                Next
                            End If

                            ' Tubes that end at no indoor unit (branches, reducers, risers) fall
                            ' back to after-branch.
                            If positionWork = PositionEnum.none Then positionWork = PositionEnum.gcp分岐後

                        End If

                End Select


                ' Step three: choose the capacity to check. For PAC設備用 the main/outdoor case was
                ' already filled in above, so only the other two positions are handled here.
                If divWork = DivisionEnum.PAC設備用 Then
                    Select Case positionWork

                        Case PositionEnum.PAC設備用_主管or室外機接続
                            'これは最後でチェック
                        Case PositionEnum.PAC設備用_室外間接続


                            checkvalue = TbSys.GetTopConnectedOutdoorUnitsCapacity(Tb)
                        Case PositionEnum.PAC設備用_室内機接続


                            checkvalue = TbSys.GetBottomConnectedIndoorUnitsCapacity(Tb, False, Nothing)
                    End Select

                Else
                    ' Set for the listed PAC renewal groups; it enables the promotion of
                    ' after-branch tubes to main further down.
                    Dim over10yen As Boolean = False

                    Select Case TbSys.OutdoorUnitDivision.GroupKey
                        Case OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル, OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル _
                                , OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル, OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル _
                                , OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル, OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル _
                                , OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル, OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル
                            over10yen = True
                    End Select

                    ' The second test uses And, which evaluates both sides, but both are plain
                    ' comparisons, so the result matches OrElse logic.
                    If positionWork = PositionEnum.gcp主管 OrElse _
                              (positionWork = PositionEnum.gcp分岐後 And Tb.IsMainTube) Then

                        ' A main tube with a set outdoor unit uses that unit's rated cooling for
                        ' the document's cycle. Any other case, or a rating of 0, falls through to
                        ' the upstream outdoor capacity below.
                        If Tb.IsMainTube AndAlso TbSys.SetOutdoorUnit IsNot Nothing Then
                            checkvalue = CDbl(If(Tb.Document.Properties.Cycle = CycleKeys.Hz50, _
                                               TbSys.SetOutdoorUnit.Cool50Hz, TbSys.SetOutdoorUnit.Cool60Hz))
                        End If

                        If checkvalue = 0 Then
                            '主管
                            'Pac普通の10円以外の場合　主管の能力をConnectedOut
                            checkvalue = TbSys.GetTopConnectedOutdoorUnitsCapacity(Tb)
                        End If

                    ElseIf over10yen AndAlso _
                        Not TbSys.MainTube Is Nothing AndAlso _
                       (positionWork = PositionEnum.gcp分岐後 And Tb.BaseMaster Is TbSys.MainTube.BaseMaster) Then
                        '最初のUXJ5ーマルチ600通過後の分岐後につながるTubeは10円以外でも主管扱い
                        positionWork = PositionEnum.gcp主管

                        checkvalue = TbSys.GetTopConnectedOutdoorUnitsCapacity(Tb)

                    Else

                        If TbSys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_マルチ_リニューアル32HP _
                                OrElse TbSys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_Wマルチ_リニューアル60HP Then

                            ' Only with exactly one indoor unit: the check value becomes half that
                            ' unit's Cool50Hz rating, for example 56 gives 28. With more indoor
                            ' units checkvalue stays 0, so the first row of the sorted list is
                            ' returned.
                            If TbSys.IndoorUnits.Count = 1 Then

                                Select Case TbSys.Document.Properties.Cycle
                                    Case CycleKeys.Hz50
                                        checkvalue = CDbl(Decimal.Divide(TbSys.IndoorUnits.ItemAt(0).Master.Cool50Hz, 2))
                                    Case CycleKeys.Hz60
                                        checkvalue = CDbl(Decimal.Divide(TbSys.IndoorUnits.ItemAt(0).Master.Cool50Hz, 2))

                                End Select

                            End If

                        ElseIf TbSys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_T1大容量_リニューアル OrElse _
                            TbSys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_T2大容量_リニューアル OrElse _
                                    TbSys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_U1大容量_リニューアル OrElse _
                                            TbSys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量_リニューアル Then

                            If TbSys.IndoorUnits.Count = 1 Then

                                Select Case TbSys.Document.Properties.Cycle
                                    Case CycleKeys.Hz50
                                        checkvalue = CDbl(Decimal.Divide(TbSys.IndoorUnits.ItemAt(0).Master.Cool50Hz, 2))
                                    Case CycleKeys.Hz60
                                        checkvalue = CDbl(Decimal.Divide(TbSys.IndoorUnits.ItemAt(0).Master.Cool50Hz, 2))
                                End Select

                            End If
                        Else

                            ' Default for ordinary positions: the total capacity of the indoor
                            ' units below the tube.
                            checkvalue = TbSys.GetBottomConnectedIndoorUnitsCapacity(Tb, False, Nothing)
                        End If

                    End If

                End If

                ' Same key and smallest-covering-bound lookup as in the 3-way branch. A check
                ' value above every Spec leaves the function result unassigned, so the all-zero
                ' row is returned.
                Dim div As Integer = CInt(divWork) * 1000 + CInt(positionWork)


                If _specDic.ContainsKey(div) Then

                    For Each st In _specDic(div).Values

                        If checkvalue <= st.Spec Then

                            GetPossibleRange = st
                            Exit For

                        End If
                    Next
                End If
            End If

        End Function

        ''' <summary>
        ''' Recursively totals the cooling capacity of every indoor unit downstream of a tube, using
        ''' Cool60Hz for a 60 Hz cycle and Cool50Hz otherwise. It passes through Branch,
        ''' HeaderJoint, TripleBranch and Reducer fittings by recursing into each out item that is a
        ''' Tube. Out items of any other type add nothing.
        ''' </summary>
        Private Function CalcTotalCapa(tb As Tube, cycle As CycleKeys) As Double

            CalcTotalCapa = 0

            For Each tube_temp In tb.OutItems

                Select Case True

                    Case TypeOf (tube_temp) Is IndoorUnit
                        Dim indWork As IndoorUnit = CType(tube_temp, IndoorUnit)

                        CalcTotalCapa += CDbl(If(cycle = CycleKeys.Hz60, _
                                                indWork.Master.Cool60Hz, indWork.Master.Cool50Hz))

                    Case TypeOf (tube_temp) Is Branch
                        Dim BrWork As Branch = CType(tube_temp, Branch)

                        For Each tubeBr In BrWork.OutItems
                            If TypeOf (tubeBr) Is Tube Then

                                CalcTotalCapa += CalcTotalCapa(CType(tubeBr, Tube), cycle)

                            End If
                        Next

                    Case TypeOf (tube_temp) Is HeaderJoint
                        Dim HJWork As HeaderJoint = CType(tube_temp, HeaderJoint)

                        For Each tubeBr In HJWork.OutItems
                            If TypeOf (tubeBr) Is Tube Then

                                CalcTotalCapa += CalcTotalCapa(CType(tubeBr, Tube), cycle)

                            End If
                        Next

                    Case TypeOf (tube_temp) Is TripleBranch
                        Dim Tpbr As TripleBranch = CType(tube_temp, TripleBranch)

                        For Each tubeTpbr In Tpbr.OutItems
                            If TypeOf (tubeTpbr) Is Tube Then

                                CalcTotalCapa += CalcTotalCapa(CType(tubeTpbr, Tube), cycle)

                            End If
                        Next


                    Case TypeOf (tube_temp) Is Reducer

                        Dim rd As Reducer = CType(tube_temp, Reducer)

                        For Each uu In rd.OutItems
                            If TypeOf (uu) Is Belsara.DocumentObjects.Tube Then
                                Dim BrTBWork As Tube = CType(uu, Tube)

                                CalcTotalCapa += CalcTotalCapa(BrTBWork, cycle)

                            End If
                        Next

                End Select
            Next
        End Function
        ''' <summary>
        ''' Computes extra oil for renewal systems from the lengths of existing pipes large enough
        ''' to need it. Tubes are grouped by their recorded gas and liquid size pair before the
        ''' per-length rate is applied. dispNumber matters only in the UX equipment 1600 case, where
        ''' 2 selects the second tube set and any other value the first.
        ''' </summary>
        Friend Function GetAddOilQuty(TbSys As Belsara.DocumentObjects.TubingSystem, Optional dispNumber As Integer = 1) As Double
            GetAddOilQuty = 0

            Dim sp As SpecType = Nothing

            Dim RenewalAddOilDic As New Dictionary(Of String, Double)
            Dim pipeSize As String = ""
            Dim sumDic As Double

            ' Runs only when the system has a division flagged as renewal; otherwise the result
            ' stays 0 unless the 1600 block below applies.
            If TbSys.OutdoorUnitDivision IsNot Nothing AndAlso TbSys.OutdoorUnitDivision.Renewal Then

                For Each tb As Tube In TbSys.Tubes

                    '既設管のサイズが記入されていなければ次へ
                    If tb.RenewalGazPipe.Length = 0 OrElse tb.RenewalLiquidPipe.Length = 0 Then Continue For

                    ' The row's AddOilMinSize decides eligibility: 0 means no extra oil for this
                    ' position. Otherwise the existing gas pipe must be at least that size.
                    sp = GetPossibleRange(TbSys, tb)

                    '追加油量の対象外ならば次へ
                    If sp.AddOilMinSize <= 0 Then Continue For

                    Dim gazVal As Double = DoubleConv(tb.RenewalGazPipe)

                    '対象パイプでなければ次へ
                    If sp.AddOilMinSize > gazVal Then Continue For

                    ' The key joins the recorded gas and liquid size strings, so tubes with the
                    ' same size pair have their lengths summed into one entry.
                    pipeSize = tb.RenewalGazPipe & tb.RenewalLiquidPipe

                    If RenewalAddOilDic.Count > 0 Then
                        If RenewalAddOilDic.ContainsKey(pipeSize) Then
                            RenewalAddOilDic(pipeSize) += tb.Length
                        Else
                            RenewalAddOilDic.Add(pipeSize, tb.Length)
                        End If
                    Else
                        RenewalAddOilDic.Add(pipeSize, tb.Length)
                    End If

                Next


                ' Sum of all eligible lengths; used only to decide the short-run rule for non-PAC
                ' groups below.
                Dim totalLength As Double
                Dim kvp As KeyValuePair(Of String, Double)

                totalLength = 0
                For Each kvp In RenewalAddOilDic
                    totalLength += kvp.Value
                Next kvp


                If RenewalAddOilDic.Count > 0 Then
                    For Each keyVal As KeyValuePair(Of String, Double) In RenewalAddOilDic
                        If keyVal.Value > 0 Then

                            If TbSys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_E形グリーンマルチ_リニューアル OrElse _
                                TbSys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル OrElse _
                                TbSys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル OrElse _
                                TbSys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル OrElse _
                                TbSys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル OrElse _
                                TbSys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル OrElse _
                                TbSys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル OrElse _
                                TbSys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル OrElse _
                                TbSys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル OrElse _
                                TbSys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル Then

                                ' The listed PAC renewal groups charge 30 per unit length, for
                                ' example 4 and 5 length units give 270.
                                GetAddOilQuty += keyVal.Value * 30

                            Else
                                ' Other groups: when all eligible tubes total 10 or less, each
                                ' size group with positive length adds a flat 1000. Groups of 4
                                ' and 5 therefore give 2000, while longer totals charge 100 per
                                ' length unit.
                                If totalLength <= 10 Then
                                    GetAddOilQuty += 1000
                                Else
                                    GetAddOilQuty += keyVal.Value * 100
                                End If
                            End If

                        End If
                    Next
                End If

            End If

            ' For UX equipment 1600 systems the result is recomputed from scratch, discarding the
            ' total above. Only the chosen tube set is used, at 30 per unit length with no
            ' short-run rule.
            If TbSys.IsUXEquipment1600 AndAlso TbSys.OutdoorUnitDivision.Renewal Then
                GetAddOilQuty = 0
                RenewalAddOilDic.Clear()

                Dim tmpTubes As Tubes = TbSys.Eq1600Tubes1
                If dispNumber = 2 Then
                    tmpTubes = TbSys.Eq1600Tubes2
                End If

                For Each tb As Tube In tmpTubes

                    '既設管のサイズが記入されていなければ次へ
                    If tb.RenewalGazPipe.Length = 0 OrElse tb.RenewalLiquidPipe.Length = 0 Then Continue For

                    sp = GetPossibleRange(TbSys, tb)

                    '追加油量の対象外ならば次へ
                    If sp.AddOilMinSize <= 0 Then Continue For

                    Dim gazVal As Double = DoubleConv(tb.RenewalGazPipe)

                    '対象パイプでなければ次へ
                    If sp.AddOilMinSize > gazVal Then Continue For

                    pipeSize = tb.RenewalGazPipe & tb.RenewalLiquidPipe

                    If RenewalAddOilDic.Count > 0 Then
                        If RenewalAddOilDic.ContainsKey(pipeSize) Then
                            RenewalAddOilDic(pipeSize) += tb.Length
                        Else
                            RenewalAddOilDic.Add(pipeSize, tb.Length)
                        End If
                    Else
                        RenewalAddOilDic.Add(pipeSize, tb.Length)
                    End If

                Next

                Dim totalLength As Double
                Dim kvp As KeyValuePair(Of String, Double)

                totalLength = 0
                For Each kvp In RenewalAddOilDic
                    totalLength += kvp.Value
                Next kvp


                If RenewalAddOilDic.Count > 0 Then
                    For Each keyVal As KeyValuePair(Of String, Double) In RenewalAddOilDic
                        If keyVal.Value > 0 Then
                            GetAddOilQuty += keyVal.Value * 30
                        End If
                    Next
                End If
            End If

        End Function
        ''' <summary>
        ''' Counts tubes whose recorded existing pipe sizes fall outside the allowed row. A tube
        ''' with no recorded gas or liquid size always counts. Each tube adds at most 1 no matter
        ''' how many of its sizes are out of range.
        ''' </summary>
        Friend Function GetPipeErrorCounts(TbSys As Belsara.DocumentObjects.TubingSystem) As Integer

            GetPipeErrorCounts = 0

            Dim Sp As SpecType

            Sp = Nothing

            ' Length-check results are needed by the three judgments below, so they are
            ' recalculated first when none exist yet.
            If TbSys.LengthCheckItems.Count = 0 Then
                TbSys.RefreshResult()
            End If

            ' All three system-wide judgments are computed once before the loop, and the ElseIf
            ' chain below gives them priority in this order: Judge_Equiv, then Judge_Main50, then
            ' Judge_LDelta.
            Dim Judge_Equiv As Boolean = Not TbSys.ErrorCheck_EquivTubingLength(False)
            Dim Judge_Main50 As Boolean = TbSys.Check_MainLength50mOver()
            Dim Judge_LDelta As Boolean = TbSys.CheckLength_DeltaLOver40m()
            For Each tb As Tube In TbSys.Tubes
                Sp = GetPossibleRange(TbSys, tb)
                Dim workpipe As Double = 0

                Dim GasMinValue As Double = Sp.GasMin
                Dim LiquidMinValue As Double = Sp.LiquidMin


                ' A size-upped tube raises its minimums to the Over90m values. Under Judge_Main50
                ' both minimums rise only if the tube was also upped by delta; otherwise only the
                ' gas minimum rises.
                If Judge_Equiv Then

                    If tb.SizeUpped Then
                        GasMinValue = Sp.GasOver90m
                        LiquidMinValue = Sp.LiquidOver90m
                    End If

                ElseIf Judge_Main50 Then

                    If tb.SizeUpedByDelta Then

                        If tb.SizeUpped Then
                            GasMinValue = Sp.GasOver90m
                            LiquidMinValue = Sp.LiquidOver90m
                        End If
                    Else
                        If tb.SizeUpped Then
                            GasMinValue = Sp.GasOver90m
                        End If
                    End If

                ElseIf Judge_LDelta Then

                    If tb.SizeUpped Then
                        GasMinValue = Sp.GasOver90m
                        LiquidMinValue = Sp.LiquidOver90m
                    End If
                End If

                ' For tubes ending at an indoor unit, except in PAC設備用, this block overrides the
                ' minimums chosen above. Longer than 30 and size-upped takes the larger of the
                ' normal and Over90m values; every other such tube is reset to the plain minimums.
                If TbSys.OutdoorUnitDivision.GroupKey <> OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル Then

                    If tb.OutItems.Count > 0 AndAlso TypeOf tb.OutItems(0) Is IndoorUnit Then
                        If tb.Length > 30 AndAlso tb.SizeUpped Then
                            If Sp.GasMin < Sp.GasOver90m Then
                                GasMinValue = Sp.GasOver90m
                            End If

                            If Sp.LiquidMin < Sp.LiquidOver90m Then
                                LiquidMinValue = Sp.LiquidOver90m
                            End If

                        Else

                            GasMinValue = Sp.GasMin
                            LiquidMinValue = Sp.LiquidMin
                        End If

                    End If

                End If

                Dim errFlg As Boolean = False

                ' Gas is checked first and liquid only if gas passed; either outside its minimum
                ' to maximum range marks the tube. For example, with GasMin 10, GasMax 20 and a
                ' recorded gas size of 9, the tube counts.
                If tb.RenewalGazPipe.Length > 0 AndAlso tb.RenewalLiquidPipe.Length > 0 Then

                    workpipe = DoubleConv(tb.RenewalGazPipe)
                    If workpipe > Sp.GasMax OrElse workpipe < GasMinValue Then
                        errFlg = True
                    Else
                        workpipe = DoubleConv(tb.RenewalLiquidPipe)
                        If workpipe > Sp.LiquidMax OrElse workpipe < LiquidMinValue Then
                            errFlg = True
                        End If
                    End If

                Else
                    errFlg = True
                End If

                ' 3-way tubes must also have a discharge size inside the row's discharge range; a
                ' missing discharge size counts as an error too. Outside gcdGHP_Renewal3Way both
                ' discharge limits are 0.
                If tb.Type = TubeTypes._3Way Then
                    If tb.RenewalDischargePipe.Length > 0 Then
                        workpipe = DoubleConv(tb.RenewalDischargePipe)
                        If workpipe > Sp.DischargeMax OrElse workpipe < Sp.DischargeMin Then
                            If Not errFlg Then
                                errFlg = True
                            End If
                        End If
                    Else
                        If Not errFlg Then
                            errFlg = True
                        End If
                    End If
                End If

                If errFlg Then GetPipeErrorCounts += 1

            Next

        End Function

        ''' <summary>
        ''' Classifies a tube's position without looking at the 3-way or PAC設備用 rules, using the
        ''' outdoor-unit count and the tube's first in and out items. The result is none when there
        ''' are no outdoor units, or when the tube does not have exactly one in and one out item
        ''' where that is required.
        ''' </summary>
        Private Function GetTubePosition(Tbsys As Belsara.DocumentObjects.TubingSystem, _
                                        tb As Belsara.DocumentObjects.Tube) As PositionEnum

            GetTubePosition = PositionEnum.none


            If Tbsys.OutdoorUnits.Count = 0 Then Exit Function

            ' The 32HP group treats every tube as after-branch; the 60HP group and the 4-unit
            ' large-capacity groups split on whether the single out item is an indoor unit.
            If Tbsys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_マルチ_リニューアル32HP Then

                GetTubePosition = PositionEnum.gcp分岐後

            ElseIf Tbsys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_Wマルチ_リニューアル60HP Then

                If tb.OutItems.Count = 1 Then

                    If TypeOf (tb.OutItems(0)) Is IndoorUnit Then
                        GetTubePosition = PositionEnum.gcp分岐後
                    Else
                        GetTubePosition = PositionEnum.gcp主管
                    End If
                End If


            ElseIf Tbsys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_T1大容量_リニューアル OrElse _
                Tbsys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_T2大容量_リニューアル OrElse _
                    Tbsys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_U1大容量_リニューアル OrElse _
                            Tbsys.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量_リニューアル Then

                If Tbsys.OutdoorUnits.Count = 2 Then
                    GetTubePosition = PositionEnum.gcp分岐後
                ElseIf Tbsys.OutdoorUnits.Count = 4 Then
                    If tb.OutItems.Count = 1 Then

                        If TypeOf (tb.OutItems(0)) Is IndoorUnit Then
                            GetTubePosition = PositionEnum.gcp分岐後
                        Else
                            GetTubePosition = PositionEnum.gcp主管
                        End If
                    End If
                End If

            Else

                ' Default groups: only tubes with exactly one in item and one out item are
                ' classified; others stay none.
                If tb.InItems.Count = 1 AndAlso tb.OutItems.Count = 1 Then

                    ' With a single outdoor unit, a tube leaving the outdoor unit is main, one
                    ' reaching an indoor unit is indoor, and any other tube is after-branch.
                    If Tbsys.OutdoorUnits.Count = 1 Then
                        '単独チューブ

                        If TypeOf tb.InItems(0) Is OutdoorUnit _
                        Then
                            GetTubePosition = PositionEnum.gcp主管
                        ElseIf TypeOf tb.OutItems(0) Is IndoorUnit Then
                            GetTubePosition = PositionEnum.gcp室内機
                        Else
                            GetTubePosition = PositionEnum.gcp分岐後
                        End If

                    Else
                        ' With several outdoor units the default is after-branch. A tube from an
                        ' outdoor unit whose Key is not 0 becomes main. Otherwise a tube into a
                        ' Branch, HeaderJoint, TripleBranch or Reducer that is flagged as
                        ' connected to an outdoor unit also becomes main.
                        GetTubePosition = PositionEnum.gcp分岐後
                        '複数台チューブ
                        If TypeOf tb.InItems(0) Is OutdoorUnit _
                        Then
                            Dim ou As OutdoorUnit = CType(tb.InItems(0), OutdoorUnit)
                            Select Case True

                                Case ou.Key <> 0
                                    GetTubePosition = PositionEnum.gcp主管
                            End Select
                        Else


                            Dim checkFlg As Boolean = False

                            Select Case True


                                Case TypeOf (tb.OutItems(0)) Is Branch

                                    checkFlg = True

                                Case TypeOf (tb.OutItems(0)) Is HeaderJoint

                                    checkFlg = True

                                Case TypeOf (tb.OutItems(0)) Is TripleBranch

                                    checkFlg = True

                                Case TypeOf (tb.OutItems(0)) Is Reducer

                                    checkFlg = True

                            End Select

                            If checkFlg Then

                                Select Case True


                                    Case tb.IsConnectOutdoorUnit

                                        GetTubePosition = PositionEnum.gcp主管

                                End Select
                            End If


                        End If


                    End If
                End If

            End If

        End Function


    End Class
End Namespace
