' Works out refrigerant charge figures for one tubing system and picks the fixed branch fitting
' for a branch. GetRefrigerantAmount builds a whole-system charge from several parts: initial
' charge of the outdoor and ice storage units, per-length pipe charge, extra charge per outdoor
' unit, an indoor cooling-capacity term for listed groups, and GetSystemRefrigerantAddCharge. When
' IsUXEquipment1600 is set and sysNumber is nonzero, it recomputes that charge for one of two
' subsystems from _eq1600Ous1, _eq1600Tubes1 and _eq1600Tubes2. CalcAddChargeResults sends GHP
' divisions to CalcAddChargeResultsGHP and all others to CalcAddChargeResultsPAC, which calls
' GetRefrigerantAmount(True, sysNumber) to derive the outdoor-unit share as a remainder.
' OperationMode decides throughout whether pipe data comes from the master tables or from the
' renewal text fields, and most rules read OutdoorUnitDivision and OutdoorUnits.Typical.Master.
Imports Belsara.FixedDataObjects
Imports Talvato.SpgGlobalModule

Namespace DocumentObjects
#Region "配管系統クラス"
    ''' <summary>
    ''' 配管系統クラス
    ''' </summary>
    ''' <remarks></remarks>
    Friend Partial Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

        '室外機コレクション
        '室内機コレクション
        '蓄熱ユニットコレクション
        '管コレクション

        '管コレクション（イコール16・00専用）１系統用
        '管コレクション（イコール16・00専用）２系統用

        '室外機リスト（イコール16・00専用）

        ''' <summary>
        ''' 冷媒封入量を返します。
        ''' </summary>
        ''' <param name="lessInitialCharge">初期充填量を含めない場合はTrue</param>
        ''' <param name="sysNumber">系統番号</param>
        ''' <returns>冷媒封入量</returns>
        ''' <remarks></remarks>
        Public Function GetRefrigerantAmount(Optional ByVal lessInitialCharge As Boolean = False, _
            Optional ByVal sysNumber As Integer = 0) As Double
            ' With no division or no model, 0 is returned before OutdoorUnits.Typical.Master is read.
            If Me.OutdoorUnitDivision Is Nothing OrElse Me.OutdoorUnits.Typical.Master Is Nothing Then
                Return 0
            End If

            '冷媒封入量を返します
            GetRefrigerantAmount = 0.0

            ' dblAddCharge gathers the piping charge and then the per-unit extras, and
            ' sngInitialCharge holds the initial charge. Both are Double despite the sng prefix.
            Dim dblAddCharge As Double '追加充填量
            Dim sngInitialCharge As Double = 0 '初期充填量
            Dim sngRoomCapacity As Double = Me.RoomCapacity 'A
            Dim sngLineLength As Double '充填区間長さ

            ' When lessInitialCharge is True, only the outdoor units' InitialCharge is left out;
            ' the ice storage loop below still adds its InitialRefrigerant.
            If Not lessInitialCharge Then
                ' 初期充填量
                For Each tgtOU As OutdoorUnit In _outdoorUnits
                    If Not tgtOU.Master Is Nothing Then sngInitialCharge += tgtOU.Master.InitialCharge
                Next
            End If

            '製氷ユニット追加冷媒
            ' 2014/04/09 追加冷媒量に製氷ユニットの初期冷媒量を足す
            For Each sii As IceThermalStorageUnit In _iceThermalStorageUnits
                ' This runs whatever lessInitialCharge is, so even the "less initial charge"
                ' result used by CalcAddChargeResultsPAC contains the ice storage units' initial
                ' refrigerant.
                sngInitialCharge += sii.Master.InitialRefrigerant
            Next

            '充填量計算  
            dblAddCharge = 0
            Dim sngTotalPiping As Double = 0

            ' In renewal mode the charge per tube comes from the RenewalLiquidPipe text, parsed
            ' and looked up through GetAddChargeValue, times the unrounded Length. A tube whose
            ' text is not numeric adds nothing to the charge but still counts toward the total
            ' length.
            If OperationMode = OperationModeKeys.リニューアル Then
                '追加充填量計算  
                For Each tgtTb As Tube In _tubes
                    '液管（リニューアル液管）
                    If IsNumeric(tgtTb.RenewalLiquidPipe) Then
                        dblAddCharge += GetAddChargeValue(CDec(tgtTb.RenewalLiquidPipe)) * tgtTb.Length
                    End If

                    ' 配管延長に加算
                    sngTotalPiping += tgtTb.Length
                Next

            Else

                '追加充填量計算  
                For Each tgtTb As Tube In _tubes

                    ' In normal mode each length is rounded to one decimal (midpoints go to even)
                    ' before it feeds both the charge and the total length. For example, 12.34 m
                    ' counts as 12.3 m.
                    sngLineLength = Math.Round(tgtTb.Length, 1)

                    '1m当たり追加充填量（Kg/10m単位の数値）
                    If Not tgtTb.Master Is Nothing Then
                        ' The per-length charge comes from the tube master's AddCharge entry at
                        ' the division's AddChargeIndex. A tube with no Master adds length but no
                        ' charge.
                        dblAddCharge += sngLineLength * tgtTb.Master.AddCharge(OutdoorUnitDivision.AddChargeIndex)
                    End If
                    sngTotalPiping += sngLineLength
                Next
            End If

            ' For non-multi divisions whose typical master has NonFillupLength 0, BasicRefrigerant
            ' is deducted from the piping charge, with a floor of 0. For example, a charge of 1.2
            ' with BasicRefrigerant 1.5 gives 0, and 2.0 gives 0.5.
            If OutdoorUnitDivision.IsMulti = False Then
                If Me.OutdoorUnits.Typical.Master.NonFillupLength = 0 Then
                    ' セパレート式を子機10㎡以下で接続した場合、非充填区間0で計算を行う。三菱以外の場合は、10㎡以下の配管時に追加充填量0にする。
                    If dblAddCharge < Me.OutdoorUnits.Typical.Master.BasicRefrigerant Then
                        dblAddCharge = 0
                    Else
                        dblAddCharge = dblAddCharge - Me.OutdoorUnits.Typical.Master.BasicRefrigerant
                    End If
                End If
            End If

            '総配管長が非充填区間以下の場合、追加冷媒量0
            If sngTotalPiping <= Me.OutdoorUnits.Typical.Master.NonFillupLength Then
                ' If the total length is within NonFillupLength, the piping charge is cleared, and
                ' so is the BasicRefrigerant deduction above. With NonFillupLength 0 and no tubes,
                ' 0 <= 0 also clears it.
                dblAddCharge = 0
            Else
                ' A positive AdditionalCharge on the typical master replaces the per-tube sum with
                ' a flat rate over the excess length, divided by 1000. For example, a total of 45
                ' m, NonFillupLength 30 and AdditionalCharge 20 give 15 * 20 / 1000 = 0.3.
                If Me.OutdoorUnits.Typical.Master.AdditionalCharge > 0 Then
                    If sngTotalPiping > Me.OutdoorUnits.Typical.Master.NonFillupLength Then
                        dblAddCharge = (sngTotalPiping - Me.OutdoorUnits.Typical.Master.NonFillupLength) * Me.OutdoorUnits.Typical.Master.AdditionalCharge / 1000
                    Else
                        dblAddCharge = 0
                    End If

                End If
            End If

            '室外機毎の追加冷媒量計算  
            For Each tgtOU As OutdoorUnit In _outdoorUnits
                ' The per-unit extras are added after the non-fill checks, so NonFillupLength
                ' never clears them. Each unit with a master adds its positive
                ' AdditionalChargeEveryOutdoorUnit and its positive AddRefrigerant.
                If Not tgtOU.Master Is Nothing Then
                    ' 室外機台数による追加冷媒がある場合
                    If tgtOU.Master.AdditionalChargeEveryOutdoorUnit > 0 Then
                        dblAddCharge += tgtOU.Master.AdditionalChargeEveryOutdoorUnit
                    End If

                    ' 台数に関係なく追加冷媒
                    If tgtOU.Master.AddRefrigerant > 0 Then
                        dblAddCharge += tgtOU.Master.AddRefrigerant
                    End If
                End If
            Next

            ' URマルチ全室内機超え
            Select Case Me.OutdoorUnitDivision.GroupKey
                ' Eマルチ UX2WAY UX2WAY設備用
                Case OutdoorUnitGroupKeys.PAC_E形グリーンマルチ, OutdoorUnitGroupKeys.PAC_UX4_2WAY, _
                     OutdoorUnitGroupKeys.PAC_E形グリーンマルチ_リニューアル, OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル, _
                     OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム, OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル,
                     OutdoorUnitGroupKeys.PAC_UX4_設備用, OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル,
                     OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用, OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル, OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル,
                     OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル, OutdoorUnitGroupKeys.PAC_UX5_2WAY, OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル, OutdoorUnitGroupKeys.PAC_UXPR5_2WAY, OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル
                    ' For the listed groups, each indoor unit adds 0.1 times its cooling capacity,
                    ' and 0.3 is added once. For example, capacities 5 and 8 give 1.3 + 0.3 = 1.6.
                    ' The 0.3 is added even when there are no indoor units.
                    For Each tgtIU As IndoorUnit In _indoorUnits
                        '冷房の値を加算
                        dblAddCharge += Convert.ToDouble(tgtIU.GetCapacity(CoolHeatKeys.冷房)) * 0.1
                    Next
                    dblAddCharge += 0.3
            End Select

            'A + B + C/2  
            GetRefrigerantAmount = sngInitialCharge + dblAddCharge + GetSystemRefrigerantAddCharge()

            '2系統追加冷媒量
            If IsUXEquipment1600 AndAlso sysNumber <> 0 Then
                ' With IsUXEquipment1600, any nonzero sysNumber throws away the whole-system sum
                ' just built and rebuilds the figure for one subsystem.
                GetRefrigerantAmount = 0

                ' The initial charge is rebuilt from outdoor units only, so the ice storage
                ' refrigerant is not part of a subsystem result.
                sngInitialCharge = 0
                If Not lessInitialCharge Then
                    ' 初期充填量
                    For Each tgtOU As OutdoorUnit In _outdoorUnits
                        ' The empty If and ElseIf bodies act as a filter. sysNumber 1 keeps units
                        ' in _eq1600Ous1, sysNumber 2 keeps the rest, and any other value skips
                        ' every unit.
                        If sysNumber = 1 AndAlso _eq1600Ous1.Contains(tgtOU) Then
                        ElseIf sysNumber = 2 AndAlso Not _eq1600Ous1.Contains(tgtOU) Then
                        Else
                            Continue For
                        End If

                        If Not tgtOU.Master Is Nothing Then sngInitialCharge += tgtOU.Master.InitialCharge
                    Next
                End If

                '充填量計算  
                dblAddCharge = 0
                sngTotalPiping = 0

                ' sysNumber 2 reads _eq1600Tubes2, and every other nonzero value, 3 included,
                ' reads _eq1600Tubes1.
                Dim tgtTbs As Tubes = _eq1600Tubes1
                If sysNumber = 2 Then
                    tgtTbs = _eq1600Tubes2
                End If

                ' The subsystem path repeats the same two tube loops as above, but it applies no
                ' BasicRefrigerant deduction, no NonFillupLength clearing and no flat
                ' AdditionalCharge rate.
                If OperationMode = OperationModeKeys.リニューアル Then
                    '追加充填量計算  
                    For Each tgtTb As Tube In tgtTbs
                        '液管（リニューアル液管）
                        If IsNumeric(tgtTb.RenewalLiquidPipe) Then
                            dblAddCharge += GetAddChargeValue(CDec(tgtTb.RenewalLiquidPipe)) * tgtTb.Length
                        End If

                        sngTotalPiping += tgtTb.Length
                    Next
                Else
                    '追加充填量計算  
                    For Each tgtTb As Tube In tgtTbs
                        sngLineLength = Math.Round(tgtTb.Length, 1)

                        '1m当たり追加充填量（Kg/10m単位の数値）
                        If Not tgtTb.Master Is Nothing Then
                            dblAddCharge += sngLineLength * tgtTb.Master.AddCharge(OutdoorUnitDivision.AddChargeIndex)
                        End If
                        sngTotalPiping += sngLineLength
                    Next
                End If

                '室外機毎の追加冷媒量計算  
                For Each tgtOU As OutdoorUnit In _outdoorUnits
                    If Not tgtOU.Master Is Nothing Then
                        ' This is the same subsystem filter as for the initial charge, applied
                        ' here to the per-unit extras.
                        If sysNumber = 1 AndAlso _eq1600Ous1.Contains(tgtOU) Then
                        ElseIf sysNumber = 2 AndAlso Not _eq1600Ous1.Contains(tgtOU) Then
                        Else
                            Continue For
                        End If

                        ' 室外機台数による追加冷媒がある場合
                        If tgtOU.Master.AdditionalChargeEveryOutdoorUnit > 0 Then
                            dblAddCharge += tgtOU.Master.AdditionalChargeEveryOutdoorUnit
                        End If

                        ' 台数に関係なく追加冷媒
                        If tgtOU.Master.AddRefrigerant > 0 Then
                            dblAddCharge += tgtOU.Master.AddRefrigerant
                        End If
                    End If
                Next

                ' URマルチ全室内機超え
                Dim dblTotalCooling As Double = 0
                ' Here the indoor term is applied for every division group, uses all indoor units
                ' and is halved together with the 0.3. For example, a cooling term of 1.3 gives
                ' (1.3 + 0.3) / 2 = 0.8. GetSystemRefrigerantAddCharge is halved too.
                For Each tgtIU As IndoorUnit In _indoorUnits
                    dblTotalCooling += Convert.ToDouble(tgtIU.GetCapacity(CoolHeatKeys.冷房)) * 0.1
                Next
                dblAddCharge += (dblTotalCooling + 0.3) / 2


                'A + B + C/2  
                GetRefrigerantAmount = sngInitialCharge + dblAddCharge + GetSystemRefrigerantAddCharge() / 2
            End If

            ' With sysNumber 0, or when IsUXEquipment1600 is False, this returns the whole-system
            ' sum.
            Return GetRefrigerantAmount

        End Function

        ''' <summary>
        ''' 管径を返します
        ''' </summary>
        ''' <param name="capacity">系統容量</param>
        ''' <param name="br">分岐</param>
        ''' <returns>管径</returns>
        ''' <remarks></remarks>
        Public Function SetBranchSize(ByVal capacity As Double, ByVal br As Branch) As Belsara.FixedDataObjects.FixedBranch
            ' This stays Nothing, and is returned, when no table entry passes every test.
            Dim tgtFB As FixedBranch = Nothing
            Dim tgtGT As Integer

            ' tgtGT is a bit tested against each entry's InOutSwitch. It is 2 by default and 1 for
            ' a branch joined to an outdoor unit when the system has two or more outdoor units.
            ' InOutSwitch 0 accepts any branch, 3 accepts both cases and 2 accepts only the
            ' default case.
            tgtGT = 2
            If br.IsConnectOutdoorUnit And _outdoorUnits.Count > 1 Then '室外機接続の分岐で室外機が2台以上の場合
                tgtGT = 1
            End If

            ' 受け側と出側の管径の大きい方を適用する
            Dim For3Way As Boolean = False
            Dim Tb As Tube
            Dim Tb0 As Tube
            ' For3Way is taken from the first inlet item or, if there is none, the first outlet
            ' item. That item must be a Tube here, since DirectCast throws for any other type.
            If br.InItems.Count > 0 Then
                Tb = DirectCast(br.InItems.Item(0), Tube)
                If Tb.Type = TubeTypes._3Way Then For3Way = True
            ElseIf br.OutItems.Count > 0 Then
                Tb0 = DirectCast(br.OutItems.Item(0), Tube)
                If Tb0.Type = TubeTypes._3Way Then For3Way = True
            End If

            ' sngMaxGassize becomes the largest gas pipe size of the inlet tube and all outlet
            ' tubes. It comes from the master GasPipeSize in normal mode and from the parsed
            ' RenewalGazPipe text otherwise. A missing master or non-numeric text adds nothing, so
            ' with no usable tubes it stays 0.
            Dim sngMaxGassize As Decimal = 0
            Dim sngGassize As Decimal


            If br.InItems.Count > 0 AndAlso TypeOf br.InItems.Item(0) Is Tube Then
                Dim tgtTube As Tube
                tgtTube = DirectCast(br.InItems.Item(0), Tube)

                If OperationMode = OperationModeKeys.通常 Then
                    If Not tgtTube.Master Is Nothing Then
                        If tgtTube.Master.GasPipeSize > sngMaxGassize Then
                            sngMaxGassize = tgtTube.Master.GasPipeSize
                        End If
                    End If
                Else
                    If IsNumeric(tgtTube.RenewalGazPipe) Then
                        sngGassize = CDec(tgtTube.RenewalGazPipe)
                        If sngGassize > sngMaxGassize Then
                            sngMaxGassize = sngGassize
                        End If
                    End If
                End If
            End If

            If br.OutItems.Count > 0 Then
                For i As Integer = 0 To br.OutItems.Count - 1
                    If TypeOf br.OutItems.Item(i) Is Tube Then
                        Dim tgtTube As Tube
                        tgtTube = br.OutItems.Item(i)

                        If OperationMode = OperationModeKeys.通常 Then
                            If Not tgtTube.Master Is Nothing Then
                                If tgtTube.Master.GasPipeSize > sngMaxGassize Then
                                    sngMaxGassize = tgtTube.Master.GasPipeSize
                                End If
                            End If
                        Else
                            If IsNumeric(tgtTube.RenewalGazPipe) Then
                                sngGassize = CDec(tgtTube.RenewalGazPipe)
                                If sngGassize > sngMaxGassize Then
                                    sngMaxGassize = sngGassize
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            ' The result depends on table order: the earliest entry in FixedDatas.Branches that
            ' passes every test is returned.
            For Each tgtB1 As Belsara.FixedDataObjects.FixedBranch In Belsara.FixedDataObjects.FixedDatas.Branches
                Dim blnSSelect As Boolean = False
                Dim blnSSelect2 As Boolean = False
                '新型分岐に切り替える機種で新型分岐を選択した場合は新型分岐の中から選択
                If Me.OutdoorUnitDivision.NewBranchFlag AndAlso Me.UseNewBranchFlag Then
                    ' Generation 0 entries can be picked in both cases. Generation 2 is used only
                    ' when both NewBranchFlag and UseNewBranchFlag are set, and generation 1
                    ' otherwise.
                    If tgtB1.GenerationNumber = 0 OrElse tgtB1.GenerationNumber = 2 Then
                        blnSSelect = True
                    End If
                Else
                    If tgtB1.GenerationNumber = 0 OrElse tgtB1.GenerationNumber = 1 Then
                        blnSSelect = True
                    End If
                End If

                If blnSSelect Then
                    ' For 3-way divisions, a branch not on a 3-way tube must match
                    ' BranchGroupKey2, and every other branch must match BranchGroupKey.
                    If Me.OutdoorUnitDivision.Is3way And For3Way = False Then '3WAY機種、ただし室外機は除く
                        blnSSelect2 = tgtB1.GroupKey = Me.OutdoorUnitDivision.BranchGroupKey2
                    Else
                        blnSSelect2 = tgtB1.GroupKey = Me.OutdoorUnitDivision.BranchGroupKey
                    End If
                    'T2マルチのみの処理
                    If Not OutdoorUnitDivision Is Nothing Then
                        ' For division IDs 10038 and 15027, an entry in BranchGroupKey is judged
                        ' only by whether its For3Way equals the tube's. This replaces the group
                        ' result above, so such an entry can pass even when BranchGroupKey2 was
                        ' the group required.
                        Select Case OutdoorUnitDivisionID
                            Case 10038 '05形B1マルチT2
                                If tgtB1.GroupKey = Me.OutdoorUnitDivision.BranchGroupKey Then
                                    blnSSelect2 = tgtB1.For3Way = For3Way
                                End If
                            Case 15027 'U1マルチヒートテック(3WAY)
                                If tgtB1.GroupKey = Me.OutdoorUnitDivision.BranchGroupKey Then
                                    blnSSelect2 = tgtB1.For3Way = For3Way
                                End If
                        End Select
                    End If
                    If blnSSelect2 Then
                        ' Every condition must hold, and a MaxGasPipeSize of 0 means no gas limit.
                        ' For example, capacity 22.4 with an entry of Capacity 28 and
                        ' MaxGasPipeSize 19.05 is accepted when the largest gas size is 15.88.
                        If tgtB1.InOutSwitch = 0 Or (tgtB1.InOutSwitch And tgtGT) > 0 Then
                            If capacity <= tgtB1.Capacity Then
                                If tgtB1.MaxGasPipeSize = 0 Then
                                    Return tgtB1
                                Else
                                    If sngMaxGassize <= tgtB1.MaxGasPipeSize Then
                                        Return tgtB1
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            Return tgtFB

        End Function

        ''' <summary>
        ''' 追加冷媒量を算出します
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CalcAddChargeResults(Optional ByVal sysNumber As Integer = 0) As AddChargeResult
            ' With no division, an empty result is returned. The GHP path ignores sysNumber.
            Dim result As New AddChargeResult

            '機種情報を取得
            If OutdoorUnitDivision Is Nothing Then
                '後の処理は行わない
                Return result
            End If

            If OutdoorUnitDivision.Type = EnergyTypes.GHP Then
                Return CalcAddChargeResultsGHP()
            Else
                Return CalcAddChargeResultsPAC(sysNumber)
            End If
        End Function

        ''' <summary>
        ''' 追加冷媒量を算出します
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CalcAddChargeResultsGHP() As AddChargeResult
            ' The tube and outdoor shares come straight from AdditionalChargeAmount and
            ' AdditionalRefrigerantAmountOfOutdoorUnit. Each string is "-" unless its value is
            ' positive, and is printed with three decimals otherwise.
            Dim result As New AddChargeResult

            '配管の追加冷媒量
            result.TubeAddCharge = Me.AdditionalChargeAmount
            result.TubeAddChargeStr = "-"
            If result.TubeAddCharge > 0 Then result.TubeAddChargeStr = result.TubeAddCharge.ToString("#0.000")

            '室外機の追加冷媒量
            result.OutdoorUnitsAddCharge = Me.AdditionalRefrigerantAmountOfOutdoorUnit
            result.OutdoorUnitsAddChargeStr = "-"
            If result.OutdoorUnitsAddCharge > 0 Then result.OutdoorUnitsAddChargeStr = result.OutdoorUnitsAddCharge.ToString("#0.000")

            Select Case Me.OutdoorUnitDivision.GroupKey
                Case OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル, OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム
                    ' The indoor share is added only when the tube share is nonzero. It is rounded
                    ' to two decimals but printed with three. For example, a cooling total of 12.5
                    ' gives 0.1 * 12.5 + 0.3 = 1.55, shown as "1.550".
                    If result.TubeAddCharge <> 0 Then
                        Dim indoors As Decimal = 0
                        '室内機合計馬力
                        For Each tgtIU As IndoorUnit In Me.IndoorUnits
                            indoors += tgtIU.GetCapacity(CoolHeatKeys.冷房)
                        Next
                        '室内機の追加冷媒量
                        result.IndoorUnitsAddCharge = Math.Round(0.1 * indoors + 0.3, 2)
                        result.IndoorUnitsAddChargeStr = result.IndoorUnitsAddCharge.ToString("#0.000")
                    End If
                    '合計の追加冷媒量
                    result.TotalAddCharge = result.TubeAddCharge + result.OutdoorUnitsAddCharge + result.IndoorUnitsAddCharge
                Case Else
                    '合計の追加冷媒量
                    result.TotalAddCharge = result.TubeAddCharge + result.OutdoorUnitsAddCharge
            End Select

            ' A total of zero or below shows "-" but keeps its numeric value.
            result.TotalAddChargeStr = "-"
            If result.TotalAddCharge > 0 Then result.TotalAddChargeStr = result.TotalAddCharge.ToString("#0.000")

            '計算結果を返す
            Return result
        End Function

        ''' <summary>
        ''' 追加冷媒量を算出します
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CalcAddChargeResultsPAC(Optional ByVal sysNumber As Integer = 0) As AddChargeResult
            Dim result As New AddChargeResult

            '機種情報を取得
            If OutdoorUnitDivision Is Nothing Then Return result
            ' Renewal mode returns the empty result, so no PAC breakdown exists for renewal.
            If Me.OperationMode = OperationModeKeys.リニューアル Then Return result

            Dim dblAdditionalRefrigerantAmountOfOutdoorUnit As Double
            Dim dblAdditionalRefrigerantAmountOfIceThermalStorageUnit As Double

            '配管の追加冷媒量
            result.TubeAddCharge = Me.AdditionalChargeAmount

            '2系統追加冷媒量
            If IsUXEquipment1600 Then
                ' For IsUXEquipment1600 divisions, the tube share is replaced by the amount for
                ' the chosen subsystem.
                result.TubeAddCharge = Me.Eq1600AdditionalChargeAmount(sysNumber)
            End If

            '管の追加冷媒量のTooltip
            If result.TubeAddCharge = 0 Then
                result.TubeAddChargeStr = "-"
            Else
                result.TubeAddChargeStr = result.TubeAddCharge.ToString("#0.000")
            End If

            '室外機の追加冷媒量

            If result.TubeAddCharge = 0 OrElse Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ OrElse Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_ULR5_2WAY OrElse Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル Then
                ' The outdoor share is 0 when the tube share is 0 and for the UL4 and ULR5 groups.
                ' The later recalculation skips these same cases, so the 0 stays.
                result.OutdoorUnitsAddCharge = 0
            Else
                ' 無冷媒配管延長が適用する機器なら
                If Me.OutdoorUnits.Typical.Master.IsValidChargelessRerigerant = True Then

                    Select Case Me.IndoorUnits.Count
                        Case 1
                            result.OutdoorUnitsAddCharge = Me.OutdoorUnits.Typical.Master.ChargelessRefrigerantSingle
                        Case 2
                            result.OutdoorUnitsAddCharge = Me.OutdoorUnits.Typical.Master.ChargelessRefrigerantTwin
                        Case Else
                            result.OutdoorUnitsAddCharge = Me.OutdoorUnits.Typical.Master.ChargelessRefrigerantOverTriple
                    End Select

                    result.OutdoorUnitsAddCharge = result.OutdoorUnitsAddCharge / 1000 * -1

                Else
                    ' Otherwise a positive AdditionalRefrigerantAmountOfOutdoorUnit is used, and
                    ' InitialChargeAmount replaces it when it is 0 or negative.
                    dblAdditionalRefrigerantAmountOfOutdoorUnit = Me.AdditionalRefrigerantAmountOfOutdoorUnit

                    If dblAdditionalRefrigerantAmountOfOutdoorUnit > 0 Then
                        result.OutdoorUnitsAddCharge = dblAdditionalRefrigerantAmountOfOutdoorUnit
                    Else
                        result.OutdoorUnitsAddCharge = Me.InitialChargeAmount
                    End If
                End If
            End If

            Select Case Me.OutdoorUnitDivision.GroupKey
                Case OutdoorUnitGroupKeys.PAC_E形グリーンマルチ, OutdoorUnitGroupKeys.PAC_UX4_2WAY, _
                         OutdoorUnitGroupKeys.PAC_E形グリーンマルチ_リニューアル, OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル, _
                         OutdoorUnitGroupKeys.PAC_UX4_設備用, OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル,
                         OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用, OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル,
                         OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ, OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル, _
                         OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル, OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル, OutdoorUnitGroupKeys.PAC_UX5_2WAY, OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル, OutdoorUnitGroupKeys.PAC_UXPR5_2WAY, OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル
                    ' Division ID 92 gets no indoor share even in these groups. For
                    ' IsUXEquipment1600 the rounded share is halved, matching the halved indoor
                    ' term in the subsystem calculation.
                    If result.TubeAddCharge <> 0 AndAlso Not (OutdoorUnitDivisionID = 92) Then
                        Dim indoors As Decimal = 0
                        '室内機合計馬力
                        For Each tgtIU As IndoorUnit In Me.IndoorUnits
                            indoors += tgtIU.GetCapacity(CoolHeatKeys.冷房)
                        Next
                        '室内機の追加冷媒量
                        result.IndoorUnitsAddCharge = Math.Round(0.1 * indoors + 0.3, 2)
                        '2系統
                        If IsUXEquipment1600 Then
                            result.IndoorUnitsAddCharge = result.IndoorUnitsAddCharge / 2
                        End If
                    End If
            End Select

            '氷蓄熱ユニットの追加冷媒量
            result.StorageUnitsAddCharge = 0
            ' Only a positive storage amount is kept, and anything else leaves the share at 0.
            dblAdditionalRefrigerantAmountOfIceThermalStorageUnit = Me.AdditionalRefrigerantAmountOfIceThermalStorageUnit
            If dblAdditionalRefrigerantAmountOfIceThermalStorageUnit > 0 Then
                result.StorageUnitsAddCharge = dblAdditionalRefrigerantAmountOfIceThermalStorageUnit
            End If

            '室外機の追加冷媒量を再計算
            If result.TubeAddCharge <> 0 AndAlso Me.OutdoorUnits.Typical.Master.IsValidChargelessRerigerant = False AndAlso _
               Not (Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ OrElse Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_ULR5_2WAY OrElse Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル) Then

                ' For non-chargeless models outside UL4 and ULR5 with a nonzero tube share, the
                ' outdoor share is overwritten as a remainder, so the four shares add back to
                ' GetRefrigerantAmount(True, sysNumber). For example, an amount of 5.0 minus
                ' indoor 1.6, storage 0 and tube 2.4 gives an outdoor share of 1.0.
                Dim sankeyi As Decimal
                Dim additionalCharge As Decimal '管追加冷媒量
                '管の追加冷媒量
                sankeyi = GetRefrigerantAmount(True, sysNumber)           '三菱Uマルチ２系同時の場合置き換え1冷媒封入量

                '管追加冷媒量
                additionalCharge = AdditionalChargeAmount

                '2系統
                If IsUXEquipment1600 Then
                    additionalCharge = Eq1600AdditionalChargeAmount(sysNumber)
                End If

                '室外機の追加冷媒量
                result.OutdoorUnitsAddCharge = GetRefrigerantAmount(True, sysNumber) - result.IndoorUnitsAddCharge - result.StorageUnitsAddCharge - additionalCharge
            End If

            ' keySystemRAC is the sum of the outdoor, indoor and storage shares.
            Dim keySystemRAC As Double = 0
            keySystemRAC = result.OutdoorUnitsAddCharge + result.IndoorUnitsAddCharge + result.StorageUnitsAddCharge

            result.OutdoorUnitsAddChargeStr = "-"
            ' These strings test for <> 0, so negative chargeless or remainder shares are printed,
            ' for example as "-0.500".
            If result.OutdoorUnitsAddCharge <> 0 Then result.OutdoorUnitsAddChargeStr = result.OutdoorUnitsAddCharge.ToString("#0.000")

            result.IndoorUnitsAddChargeStr = "-"
            If result.IndoorUnitsAddCharge <> 0 Then result.IndoorUnitsAddChargeStr = result.IndoorUnitsAddCharge.ToString("#0.000")

            result.StorageUnitsAddChargeStr = "-"
            If result.StorageUnitsAddCharge <> 0 Then result.StorageUnitsAddChargeStr = result.StorageUnitsAddCharge.ToString("#0.000")

            ' SystemAddCharge is filled in only when the division has a SystemAddChargeList.
            ' Otherwise it stays 0.
            Dim blnDoubleAdd As Boolean = False
            '2系統追加冷媒量 対象外機種(室外機ボタンの追加冷媒ダイアログのEQ1600OUボタン)
            If Me.OutdoorUnitDivision.SystemAddChargeList IsNot Nothing Then
                blnDoubleAdd = True
            End If


            result.SystemAddCharge = 0
            '2017/02/15 OutdoorUnitDivision.SystemAddChargeListがある場合は２系統追加冷媒を加算する。
            If blnDoubleAdd Then
                result.SystemAddCharge = GetSystemRefrigerantAddCharge()
            End If

            result.TotalAddChargeStr = "-"
            ' The total is rounded to three decimals by formatting it and parsing the text back
            ' with CDec, both in the current culture. For example, 2.34567 becomes 2.346.
            result.TotalAddCharge = CDec((result.TubeAddCharge + keySystemRAC + result.SystemAddCharge).ToString("#0.000"))


            ' A positive total is shown as is. With a tube share of 0, "0.000" is shown but the
            ' value keeps any negative amount. With a nonzero tube share, a negative total is
            ' clamped to 0 and the string stays "-", as it does for an exact 0.
            If result.TotalAddCharge > 0 Then
                result.TotalAddChargeStr = result.TotalAddCharge.ToString("#0.000")
            Else
                '計算結果が0以下で管追加冷媒量が0の場合は0を表示する
                If result.TubeAddCharge = 0 Then
                    result.TotalAddChargeStr = 0.ToString("#0.000")
                ElseIf result.TotalAddCharge < 0 Then  ' 計算結果がマイナスならゼロにする。
                    result.TotalAddCharge = 0
                End If

            End If

            Return result
        End Function

        ''' <summary>
        ''' T1マルチ機種の冷房混在率を求めます。
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>冷房混在率=0.00～1.00</remarks>
        Public Function GetT1MultiMaxCapacityRatio() As Double
            ' The result stays 0 for divisions outside the listed groups and when there are no
            ' indoor units.
            Dim isT1Multi As Boolean

            '戻り値の初期化
            GetT1MultiMaxCapacityRatio = 0

            '最初にT1マルチ系かどうかを調べる
            Select Case Me.OutdoorUnitDivision.GroupKey
                Case OutdoorUnitGroupKeys.GHP_T1マルチ, OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ, OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル, OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ_リニューアル, _
                    OutdoorUnitGroupKeys.GHP_T2マルチ, OutdoorUnitGroupKeys.GHP_U1マルチ, OutdoorUnitGroupKeys.GHP_U1マルチ_リニューアル, OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ, _
                    OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ_リニューアル, OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム, OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル

                    isT1Multi = True
            End Select

            If isT1Multi Then
                If Me.IndoorUnits.Count > 0 Then
                    '冷房混在率の高い方をテーブルから引き当てるための作業準備

                    Dim blnIsOverCapaRatio40High As Boolean '冷房混在率が高いか
                    Dim blnHasKansentaku As Boolean '還気先室
                    Dim blnHasDx As Boolean 'DX
                    Dim blnHas140 As Boolean 'サイズ140の内機が存在する
                    Dim blnHas140Built As Boolean 'サイズ140で且つ壁ビルトイン形

                    blnHasKansentaku = False
                    blnHasDx = False
                    blnHas140 = False
                    blnIsOverCapaRatio40High = False
                    blnHas140Built = False

                    For Each tgtIU As IndoorUnit In Me.IndoorUnits
                        If tgtIU.MasterDivision.CategoryKey = IndoorUnitCategoryKeys.直膨コイル付外気処理ユニット Then
                            blnHasDx = True
                        End If

                        If tgtIU.MasterDivision.HighFreshFlg Then
                            blnHasKansentaku = True
                        End If

                        ' Once any DX or HighFreshFlg unit has been seen, later units are not
                        ' sorted by size, which does not matter because those two flags take
                        ' priority. Size 140 sets the built-in flag only for wall built-in units.
                        ' Sizes above 160 set the high flag, and every other size, including 150
                        ' or 160, sets blnHas140.
                        If blnHasDx = False AndAlso blnHasKansentaku = False Then
                            If tgtIU.Master.UnitSize = 140 Then
                                If tgtIU.MasterDivision.CategoryKey = IndoorUnitCategoryKeys.壁ビルトイン形 Then
                                    blnHas140Built = True
                                Else
                                    blnHas140 = True
                                End If
                            ElseIf tgtIU.Master.UnitSize > 160 Then
                                blnIsOverCapaRatio40High = True
                            Else
                                blnHas140 = True
                            End If
                        End If
                    Next

                    'T1マルチの冷房混在率を取得
                    Select Case True
                        Case blnHasKansentaku
                            Return Me.OutdoorUnits.Typical.Master.T1MaxRatioSystem6
                        Case blnHasDx
                            Return Me.OutdoorUnits.Typical.Master.T1MaxRatioSystem7
                        Case blnHas140Built
                            If blnHas140 Then
                                Return Me.OutdoorUnits.Typical.Master.T1MaxRatioSystem3
                            Else
                                Return Me.OutdoorUnits.Typical.Master.T1MaxRatioSystem2
                            End If
                        Case blnIsOverCapaRatio40High
                            If blnHas140 Then
                                Return Me.OutdoorUnits.Typical.Master.T1MaxRatioSystem3
                            Else
                                Return Me.OutdoorUnits.Typical.Master.T1MaxRatioSystem2
                            End If
                        Case blnHas140
                            Return Me.OutdoorUnits.Typical.Master.T1MaxRatioSystem1
                    End Select
                End If
            End If
        End Function

    End Class

#End Region

End Namespace
