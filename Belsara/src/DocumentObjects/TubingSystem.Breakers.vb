' Works out the breaker and earth-leakage breaker size labels shown on each power switch of a
' tubing system. RefreshELBandPowerSwitchCapacity visits every switch in _powerSwitches and,
' depending on the outdoor unit group and the wiring type, copies size text from an outdoor unit
' master, an indoor unit master, FixedDatas.PowerSupplyTable or fixed literals. When nothing
' supplies a size, GetSyadankiKaiheikiSize computes one from the FixedDatas capacity tables, using
' the summed current below the switch and the largest compressor capacity. The helpers walk
' PWOutItems chains recursively from a switch downward through wires and units to collect outdoor
' units or indoor units, or to total current. The main indoor unit is chosen by its _ranks value,
' with ties broken by UnitSize.
Imports Talvato.SpgGlobalModule
Imports Belsara.DocumentObjects
Imports Belsara.FixedDataObjects

Namespace DocumentObjects
Partial Class TubingSystem
    Inherits Belsara.DocumentObjects.DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "ブレーカー関連"
    ''' <summary>
    ''' Overwrites SwitchText and ELBText on the power switches, and returns without touching them
    ''' when the system has no outdoor units, since the PAC_E形エスパシオ branch reads
    ''' _outdoorUnits.Typical.
    ''' </summary>
    Public Sub RefreshELBandPowerSwitchCapacity()
        If _outdoorUnits.Count = 0 Then Return
        'ブレーカー電流値表記はGUIブレーカー（感度別体型）のみ
        Dim ocnSwitchs As Integer = 0
        For Each ps As PowerSwitch In _powerSwitches
            If Me.GetPowerSupplyWiringBottomConnectedObjectType(ps) = ObjectTypeKeys.室外機 Then ocnSwitchs += 1
        Next


        ' The PAC_E形エスパシオ group takes labels from unit data or the power supply table by wiring
        ' type. Every other group blanks each switch first and then fills it from several sources,
        ' with a computed fallback.
        Select Case Me.OutdoorUnitDivision.GroupKey
            Case OutdoorUnitGroupKeys.PAC_E形エスパシオ '電源配線種類により分岐

                For Each ps As PowerSwitch In _powerSwitches
                    ' _powerSupplyWiringTypeKey belongs to the whole system, so the same case
                    ' applies to every switch in this loop.
                    Select Case _powerSupplyWiringTypeKey
                        Case PowerSupplyWiringTypeKeys.電源配線2線式 '室外機から延長されている場合・・・・ミニタイプや一台方式
                            '開閉器・漏電の容量表記
                            Select Case Me.GetPowerSupplyWiringBottomConnectedObjectType(ps)
                                ' A switch wired down to an outdoor unit gets the typical outdoor
                                ' unit's master sizes, not those of the particular unit below it.
                                Case ObjectTypeKeys.室外機
                                    '室外機に接続されている

                                    ps.SwitchText = _outdoorUnits.Typical.Master.PowerSwitchSizeText
                                    ps.ELBText = _outdoorUnits.Typical.Master.ELBSizeText

                                Case Else
                                    '室内機に接続されている
                                    Dim mainiudata As IndoorUnit = GetSwitchConnectedMainIndoorUnit(ps)

                                    '257 室内機両方接続時のブレーカー
                                    '室内機ブレーカーのみ、
                                    'かつ、"選択中の"配線が両方の室内機に接続
                                    'or 主従設定しており従機に接続 SpgGlobalModule.GetMainIndoorUnit

                                    If Not mainiudata Is Nothing Then
                                        '従機ブレーカー・漏電表記を登録
                                        ps.SwitchText = mainiudata.Master.PowerSwitchSizeText
                                        ps.ELBText = mainiudata.Master.ELBSizeText
                                    End If
                            End Select

                        ' Labels come from PowerSupplyTable, keyed by wiring type ID, typical
                        ' outdoor model name and indoor unit count. A missing key blanks both
                        ' texts rather than keeping the old ones.
                        Case Else '電源配線２線式でない場合

                            '室内機
                            '　台数に関わらず表示する
                            Dim mainiudata As IndoorUnit = GetSwitchConnectedMainIndoorUnit(ps)

                            ' When no ranked indoor unit is found below the switch, both texts are
                            ' left as they were.
                            If Not mainiudata Is Nothing Then
                                '従機ブレーカー・漏電表記を登録

                                Dim dvn As Integer = mainiudata.MasterDivision.PowerSupplyWiringTypeID
                                ' A positive wiring type ID on the unit master overrides the
                                ' division's ID. Zero or a negative value keeps the division
                                ' value.
                                If mainiudata.Master.PowerSupplyWiringTypeID > 0 Then dvn = mainiudata.Master.PowerSupplyWiringTypeID

                                Dim key As String = MakePowerSupplyTableKey(dvn, _outdoorUnits.Typical.Master.ModelName, _indoorUnits.Count)
                                If FixedDatas.PowerSupplyTable.ContainsKey(key) Then
                                    ps.SwitchText = FixedDatas.PowerSupplyTable(key).PowerSwitchSizeText
                                    ps.ELBText = FixedDatas.PowerSupplyTable(key).ELBSizeText
                                Else
                                    ps.SwitchText = "" : ps.ELBText = ""
                                End If
                            End If

                    End Select
                Next

            ' Each switch is blanked first so that the emptiness check at the end of the loop can
            ' tell whether any source supplied a size.
            Case Else

                '2012,10,25 その他形式→室外機ブレーカー記入時に室外機⇒開閉器の接続が反映されない

                For Each ps As PowerSwitch In _powerSwitches

                    ps.SwitchText = ""
                    ps.ELBText = ""

                    '室外機ブレーカー記入

                    Select Case Me.GetPowerSupplyWiringBottomConnectedObjectType(ps)
                        Case ObjectTypeKeys.室外機
                            ' The first choice comes from collecting every outdoor unit under the
                            ' switch. If that gives Nothing, the first-output chain is followed to
                            ' a single outdoor unit and its master is used.
                            Dim ou As FixedOutdoorUnit = Nothing
                            '電源配線経由で室外機がつながっていればその機種のデータを呼び出し開閉器の容量値を準備
                            ou = Me.GetOutdoorUnitConectedToPowerSwitch(ps)

                            If ou Is Nothing Then
                                Dim ou1 As OutdoorUnit = Me.GetPowerSupplyWiringBottomConnectedOutdoorUnit(ps)
                                If Not ou1 Is Nothing Then ou = ou1.Master
                            End If

                            If Not ou Is Nothing Then
                                ' Both texts must be non-empty to be copied. If either is blank,
                                ' the switch stays empty and later receives the computed sizes.
                                If ou.PowerSwitchSizeText.Length > 0 And ou.ELBSizeText.Length > 0 Then
                                    ps.SwitchText = ou.PowerSwitchSizeText
                                    ps.ELBText = ou.ELBSizeText
                                End If
                            End If

                        Case Else
                            '室外機が下につながっていない・・・GHPマルチの考慮が必要

                            Select Case Me.GroupKey
                                Case OutdoorUnitGroupKeys.GHP_M1_Wマルチ60馬力
                                    ' This group always gets the same fixed three-pole labels,
                                    ' whatever units are connected.
                                    ps.SwitchText = "3P100A/f100A"
                                    ps.ELBText = "3P100A/30mA"
                                    Exit Select

                                Case OutdoorUnitGroupKeys.GHP_T1大容量, OutdoorUnitGroupKeys.GHP_T2大容量, _
                                    OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_大容量, _
                                    OutdoorUnitGroupKeys.GHP_U1大容量, _
                                    OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量
                                    ' Only the four-unit configuration of these large-capacity
                                    ' groups gets the fixed labels. Any other count uses the sizes
                                    ' of the main indoor unit below the switch.
                                    If Me.OutdoorUnits.Count = 4 Then
                                        '4台構成のみ
                                        ps.SwitchText = "3P100A/f100A"
                                        ps.ELBText = "3P100A/30mA"
                                    Else
                                        '室内機主機の容量値を準備
                                        Dim iu As IndoorUnit = Me.GetSwitchConnectedMainIndoorUnit(ps)
                                        If Not iu Is Nothing Then
                                            If iu.Master.PowerSwitchSizeText.Length > 0 And iu.Master.ELBSizeText.Length > 0 Then
                                                ps.SwitchText = iu.Master.PowerSwitchSizeText
                                                ps.ELBText = iu.Master.ELBSizeText
                                            End If
                                        End If
                                    End If

                                Case OutdoorUnitGroupKeys.PAC_UX4_設備用, OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル
                                    If Me._indoorUnits.Count > 0 Then
                                        ' This reads the first indoor unit of the whole system,
                                        ' not a unit wired under this switch.
                                        Dim iu As FixedIndoorUnit = Me._indoorUnits.ItemAt(0).Master
                                        If iu.PowerSwitchSizeText.Length > 0 AndAlso _
                                            iu.ELBSizeText.Length > 0 Then
                                            ps.SwitchText = iu.PowerSwitchSizeText
                                            ps.ELBText = iu.ELBSizeText
                                        End If
                                    End If

                                Case Else

                                    Dim iu As IndoorUnit = Me.GetSwitchConnectedMainIndoorUnit(ps)
                                    If Not iu Is Nothing Then
                                        If iu.Master.PowerSwitchSizeText.Length > 0 And iu.Master.ELBSizeText.Length > 0 Then
                                            ps.SwitchText = iu.Master.PowerSwitchSizeText
                                            ps.ELBText = iu.Master.ELBSizeText
                                        End If

                                    End If
                            End Select

                    End Select

                    '室外機ブレーカーがまだ設定されていない場合、空調機開閉器情報を使う
                    If ps.SwitchText.Length = 0 And ps.ELBText.Length = 0 Then
                        ' Runs only when both texts are still empty, which happens when no case
                        ' above found a unit with both sizes filled in.
                        Me.GetSyadankiKaiheikiSize(ps)
                    End If
                Next
        End Select
    End Sub
    ''' <summary>
    ''' Returns the master of the single outdoor unit found under the switch. Several distinct units
    ''' give _setOutdoorUnit instead, and none gives Nothing.
    ''' </summary>
    Public Function GetOutdoorUnitConectedToPowerSwitch(ByVal ps As PowerSwitch) As FixedOutdoorUnit
        Dim ou As FixedOutdoorUnit = Nothing
        Dim ous As New List(Of OutdoorUnit)
        Me.GetPoweryWireConnectedOutdoorUnits(ps, ous)
        If ous.Count = 1 Then
            If ous(0).Master IsNot Nothing Then
                ou = ous(0).Master
            End If
        ElseIf ous.Count > 1 Then
            ou = _setOutdoorUnit
        End If
        Return ou
    End Function
    ''' <summary>
    ''' 「ブレーカー容量合計」を表示する
    ''' </summary>
    ''' <param name="ps"></param>
    ''' <remarks></remarks>
    Private Sub GetSyadankiKaiheikiSize(ByVal ps As PowerSwitch)
        'ブレーカー・漏電アンペアをはじき出す

        Dim sizeidx1, sizeidx2 As Integer
        Dim polePrefix As String = ""
        Dim sizetext As String = ""
        Dim currentofswitch As Double = 0
        Dim compressorFlc As Double = 0
        ' Stays single-phase when the switch has no outputs or its first output is not a
        ' PowerWire.
        Dim psTyoService As PowerWireTypeKeys = PowerWireTypeKeys.単相
        ps.ELBText = ""
        ps.SwitchText = ""

        If ps.PWOutItems.Count > 0 Then
            If TypeOf (ps.PWOutItems.Item(0)) Is PowerWire Then
                psTyoService = DirectCast(ps.PWOutItems.Item(0), PowerWire).Type
            End If

        End If

        ' Total current of everything below the switch, summed by
        ' GetBottomConnectedTotalElectricCurrent.
        currentofswitch = Me.GetBottomConnectedTotalElectricCurrent(ps)
        compressorFlc = 0
        ' Compressor capacity counts only when the switch leads to an outdoor unit. It is then the
        ' maximum over every outdoor unit in the system, not just the units under this switch.
        If Me.GetPowerSupplyWiringBottomConnectedObjectType(ps) = ObjectTypeKeys.室外機 Then
            For Each ou As OutdoorUnit In _outdoorUnits
                If ou.Master.MaxCompressorCapa > compressorFlc Then
                    compressorFlc = ou.Master.MaxCompressorCapa
                End If
            Next
        End If
        ' Single-phase gives the prefix 2P; any other wire type gives 3P.
        Select Case psTyoService
            Case PowerWireTypeKeys.単相
                polePrefix = "2P"
            Case Else
                polePrefix = "3P"
        End Select
        '回路判断(三菱の回路区分に乗っ取る)
        Dim switchdata As FixedPowerSupplyBreakerCapacity = Nothing
        ' The loop below scans the 1-based PowerSupplyBreakerCapacity rows for the first
        ' MaxElectricCurrent at or above the switch current. For example, 23.5 A against rows of
        ' 20 and 30 picks the 30 row. If no row qualifies, i ends one past the last row and is
        ' clamped to the last row.
        Dim i As Integer = 0
        sizeidx1 = 0

        '最大運転電流から空調機ブレーカーのデータを選別
        For i = 1 To FixedDatas.PowerSupplyBreakerCapacity.Count
            switchdata = FixedDatas.PowerSupplyBreakerCapacity.Item(i)
            If switchdata.MaxElectricCurrent >= currentofswitch Then Exit For
        Next
        If i > FixedDatas.PowerSupplyBreakerCapacity.Count Then i = FixedDatas.PowerSupplyBreakerCapacity.Count

        '圧縮機容量から空調機ブレーカーアンペアを選択
        For sizeidx1 = 1 To FixedDatas.PowerSupplyBreakerCompressorCapacity.Count
            ' Stops at the first threshold strictly above compressorFlc. With thresholds 3, 5 and
            ' 7 and a capacity of 4, sizeidx1 becomes 2, which reads the 0-based column 1.
            If FixedDatas.PowerSupplyBreakerCompressorCapacity.Item(sizeidx1) > compressorFlc Then Exit For
        Next

        While sizeidx1 > 0
            ' Steps back toward lower columns until it finds one where the switch or ELB capacity
            ' is non-zero, so that an empty table cell is never printed.
            If switchdata.SwitchCapa(sizeidx1 - 1) <> 0 Or switchdata.ELBCapa(sizeidx1 - 1) <> 0 Then Exit While
            sizeidx1 -= 1
        End While

        ' For example, SwitchCapa 60 and ELBCapa 50 under a 3P prefix give "3P60A/f50A".
        ps.SwitchText = polePrefix & switchdata.SwitchCapa(sizeidx1 - 1).ToString & "A/f" & switchdata.ELBCapa(sizeidx1 - 1).ToString & "A"

        '圧縮機容量から漏電区分を選択
        For sizeidx1 = 1 To FixedDatas.PowerSupplyELBCompressorCapacity.Count
            ' Uses >= rather than the strict > of the breaker search, so a capacity equal to a
            ' threshold selects that threshold's own column.
            If FixedDatas.PowerSupplyELBCompressorCapacity.Item(sizeidx1) >= compressorFlc Then Exit For
        Next
        While sizeidx1 > 0
            ' Reads row i of PowerSupplyELBCapacity, reusing the row index found in the breaker
            ' table, and skips back over zero cells.
            If FixedDatas.PowerSupplyELBCapacity.Item(i).ELBCapa(sizeidx1 - 1) <> 0 Then Exit While
            sizeidx1 -= 1
        End While

        ' For example, "2P" with a capacity of 30 gives "2P30A".
        ps.ELBText = polePrefix & FixedDatas.PowerSupplyELBCapacity.Item(i).ELBCapa(sizeidx1 - 1).ToString & "A"

        For sizeidx2 = 1 To FixedDatas.PowerSupplyELBLeakCurrent.Count
            ' Picks the first leak-current row whose Capacity exceeds the chosen ELB capacity; its
            ' mA value is then appended, giving for example "2P30A/30mA".
            If FixedDatas.PowerSupplyELBLeakCurrent(sizeidx2).Capacity > FixedDatas.PowerSupplyELBCapacity.Item(i).ELBCapa(sizeidx1 - 1) Then Exit For
        Next

        ps.ELBText += "/" & FixedDatas.PowerSupplyELBLeakCurrent.Item(sizeidx2).LeakElectricCurrent.ToString & "mA"

    End Sub
    ''' <summary>
    ''' Follows only the first output of each wire, starting from the switch, and returns the first
    ''' outdoor unit reached. It returns Nothing when the switch has no outputs, when a wire ends,
    ''' or when a non-wire object that is not an outdoor unit is met.
    ''' </summary>
    Private Function GetPowerSupplyWiringBottomConnectedOutdoorUnit(ByVal ps As PowerSwitch) As OutdoorUnit
        Dim startObj As Object = Nothing
        If ps.PWOutItems.Count > 0 Then
            startObj = ps.PWOutItems.Item(0)
            While Not TypeOf (startObj) Is OutdoorUnit
                If TypeOf (startObj) Is PowerWire Then
                    Dim pw As PowerWire = CType(startObj, PowerWire)
                    If pw.PWOutItems.Count > 0 Then
                        startObj = pw.PWOutItems.Item(0)
                    Else
                        startObj = Nothing
                    End If
                Else
                    startObj = Nothing
                End If
                If startObj Is Nothing Then Return Nothing
            End While
            If TypeOf (startObj) Is OutdoorUnit Then
                Return CType(startObj, OutdoorUnit)
            End If
            Return Nothing
        End If
        Return Nothing

    End Function
    ''' <summary>
    ''' 引数から送られてきた掃除Itemを起点に電源配線がつながっている室外機を検索し返す。
    ''' </summary>
    ''' <param name="item"></param>
    ''' <param name="ouList"></param>
    ''' <remarks>List(Of OuboorUnit)のObjectが返される</remarks>
    Private Sub GetPoweryWireConnectedOutdoorUnits(ByVal item As Object, ByRef ouList As List(Of OutdoorUnit))
        ' Recursion fans out through all outputs of switches and wires and stops at outdoor units;
        ' other object types end the walk. The Contains check stores a unit reached by two paths
        ' only once, so the count in GetOutdoorUnitConectedToPowerSwitch counts distinct units.
        Dim type = GetObjectType(item)
        If type = ObjectTypeKeys.電源開閉器 Then
            '電源開閉器
            Dim destPS As PowerSwitch = DirectCast(item, PowerSwitch)
            For Each obj As Object In destPS.PWOutItems
                GetPoweryWireConnectedOutdoorUnits(obj, ouList)
            Next

        ElseIf type = ObjectTypeKeys.電源配線 Then
            '電源配線
            Dim destPW As PowerWire = DirectCast(item, PowerWire)
            For Each obj As Object In destPW.PWOutItems
                GetPoweryWireConnectedOutdoorUnits(obj, ouList)
            Next
        ElseIf type = ObjectTypeKeys.室外機 Then
            Dim ou As OutdoorUnit = DirectCast(item, OutdoorUnit)
            If Not ouList.Contains(ou) Then
                ouList.Add(ou)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks at every indoor unit of the system. It keeps the unit with the highest _ranks value
    ''' for its category key and breaks ties by the larger UnitSize. On equal size the first unit
    ''' seen wins, units whose category is not in _ranks are ignored, and the result may be Nothing.
    ''' </summary>
    Public Function GetEtypeMainIndoorUnit() As IndoorUnit

        'エスパシオE形の場合 容量 - 馬力の大きい順の主機をえらぶ
        Dim rank As Integer = 0
        Dim mainIU As IndoorUnit = Nothing
        Dim maxUnitSize As Integer = 0
        Dim currentRank As Integer
        For Each iu As IndoorUnit In _indoorUnits
            If _ranks.ContainsKey(iu.MasterDivision.CategoryKey) Then

                '	1	乗用(馬力)
                '	2	壁掛(容量)
                '	3	天井カセッ
                '	4	天井ビルトイン
                '	5	床置

                currentRank = _ranks.Item(iu.MasterDivision.CategoryKey)


                If currentRank > rank Then
                    rank = currentRank
                    maxUnitSize = iu.Master.UnitSize
                    mainIU = iu
                ElseIf currentRank = rank AndAlso _
                    iu.Master.UnitSize > maxUnitSize Then
                    maxUnitSize = iu.Master.UnitSize
                    mainIU = iu
                End If
            End If
        Next
        Return mainIU
    End Function

    ''' <summary>
    ''' Applies the same rank and UnitSize rule as GetEtypeMainIndoorUnit, but only to the indoor
    ''' units wired below this switch.
    ''' </summary>
    Public Function GetSwitchConnectedMainIndoorUnit(ByVal ps As PowerSwitch) As IndoorUnit

        'エスパシオE形の場合 容量 - 馬力の大きい順の主機をえらぶ
        Dim rank As Integer = 0
        Dim mainIU As IndoorUnit = Nothing
        Dim maxUnitSize As Integer = 0
        Dim currentRank As Integer

        Dim iulist As New List(Of IndoorUnit)
        EnumSwitchConnectedIndoorUnits(ps, iulist)


        For Each iu As IndoorUnit In iulist
            If _ranks.ContainsKey(iu.MasterDivision.CategoryKey) Then

                '	1	乗用(馬力)
                '	2	壁掛(容量)
                '	3	天井カセッ
                '	4	天井ビルトイン
                '	5	床置

                currentRank = _ranks.Item(iu.MasterDivision.CategoryKey)

                If currentRank > rank Then
                    rank = currentRank
                    maxUnitSize = iu.Master.UnitSize
                    mainIU = iu
                ElseIf currentRank = rank AndAlso _
                    iu.Master.UnitSize > maxUnitSize Then
                    maxUnitSize = iu.Master.UnitSize
                    mainIU = iu
                End If
            End If
        Next
        Return mainIU
    End Function

    ''' <summary>
    ''' Appends indoor units in path order; the result is in list, and the return value is always
    ''' Nothing. Units pass the walk on through their first output only, while wires and switches
    ''' pass it on through all outputs. The empty 氷蓄熱ユニット case ends the walk there. There is no
    ''' duplicate check, which does not change the ranking in the callers.
    ''' </summary>
    Private Function EnumSwitchConnectedIndoorUnits(ByVal startObj As Object, ByVal list As List(Of IndoorUnit)) As IndoorUnit
        Select Case GetObjectType(startObj)
            Case ObjectTypeKeys.室外機
                Dim ou As OutdoorUnit = DirectCast(startObj, OutdoorUnit)
                If ou.PWOutItems.Count > 0 Then
                    EnumSwitchConnectedIndoorUnits(ou.PWOutItems.Item(0), list)
                End If
            Case ObjectTypeKeys.室内機
                Dim iu As IndoorUnit = DirectCast(startObj, IndoorUnit)
                list.Add(iu)
                If iu.PWOutItems.Count > 0 Then
                    EnumSwitchConnectedIndoorUnits(iu.PWOutItems.Item(0), list)
                End If
            Case ObjectTypeKeys.氷蓄熱ユニット
            Case ObjectTypeKeys.電源配線
                Dim pw As PowerWire = DirectCast(startObj, PowerWire)
                For i As Integer = 0 To pw.PWOutItems.Count - 1
                    EnumSwitchConnectedIndoorUnits(pw.PWOutItems.Item(i), list)
                Next
            Case ObjectTypeKeys.電源開閉器
                Dim ps As PowerSwitch = DirectCast(startObj, PowerSwitch)
                For i As Integer = 0 To ps.PWOutItems.Count - 1
                    EnumSwitchConnectedIndoorUnits(ps.PWOutItems.Item(i), list)
                Next
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' 電源開閉器下の室外機(室外機が下についている場合)、または配線からの電流値を計算する
    ''' </summary>
    ''' <param name="startObj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetBottomConnectedTotalElectricCurrent(ByVal startObj As Object) As Double
        ' Uses the same traversal as EnumSwitchConnectedIndoorUnits. Outdoor units add
        ' MaxElectricCurrent, and indoor units add their 50 Hz or 60 Hz maximum according to the
        ' active document's cycle. For example, a wire feeding indoor units of 5.2 A and 3.8 A at
        ' 50 Hz returns 9.0.
        Dim e As Double = 0.0
        Select Case GetObjectType(startObj)
            Case ObjectTypeKeys.室外機
                Dim ou As OutdoorUnit = DirectCast(startObj, OutdoorUnit)
                e += ou.Master.MaxElectricCurrent
                If ou.PWOutItems.Count > 0 Then
                    e += GetBottomConnectedTotalElectricCurrent(ou.PWOutItems.Item(0))
                End If
            Case ObjectTypeKeys.室内機
                Dim iu As IndoorUnit = DirectCast(startObj, IndoorUnit)
                e += If(Root.ActiveDocument.Properties.Cycle = CycleKeys.Hz50, iu.Master.MaxElectricCurrent50Hz, iu.Master.MaxElectricCurrent60Hz)
                If iu.PWOutItems.Count > 0 Then
                    e += GetBottomConnectedTotalElectricCurrent(iu.PWOutItems.Item(0))
                End If
            Case ObjectTypeKeys.氷蓄熱ユニット
            Case ObjectTypeKeys.電源配線
                Dim pw As PowerWire = DirectCast(startObj, PowerWire)
                For i As Integer = 0 To pw.PWOutItems.Count - 1
                    e += GetBottomConnectedTotalElectricCurrent(pw.PWOutItems.Item(i))
                Next
            Case ObjectTypeKeys.電源開閉器
                Dim ps As PowerSwitch = DirectCast(startObj, PowerSwitch)
                For i As Integer = 0 To ps.PWOutItems.Count - 1
                    e += GetBottomConnectedTotalElectricCurrent(ps.PWOutItems.Item(i))
                Next
        End Select
        Return e
    End Function

    ''' <summary>
    ''' Builds a new CalculationActualCapacity bound to this system, runs its Calculation with the
    ''' same arguments and returns it, so each call gives a fresh result object.
    ''' </summary>
    Public Function Calculation(Optional ByVal mode As CalculatingExceptionMode = CalculatingExceptionMode.None, _
                                Optional ByVal type As EnergyTypes = EnergyTypes.All, _
                                Optional ByVal calcEHP As CalculationActualCapacity = Nothing) As CalculationActualCapacity
        '集計集合クラス
        Dim ca As New CalculationActualCapacity(Me)
        '集計処理
        ca.Calculation(mode, type, calcEHP)

        Return ca
    End Function

#End Region

End Class
End Namespace
