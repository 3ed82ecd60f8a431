Imports Talvato.SpgGlobalModule
Imports Belsara.FixedDataObjects

Namespace DocumentObjects

    ''' <summary>
    ''' 実能力計算。One tubing system's actual capacity, made by TubingSystem.Calculation and read by
    ''' the actual-capacity dialog, the calculation tables and the text export. Electric (PAC)
    ''' units are computed through the capacity calculation of TalvatoCalculationObjects, gas
    ''' (GHP) units through CalculationGHP. Every correction factor is held in percent (100 = no
    ''' correction); capacities in kW and kcal/h.
    ''' </summary>
    Friend Class CalculationActualCapacity

        ''' <summary>
        ''' Each kcal/h figure in this class is the matching kW figure times this constant, rounded
        ''' to a whole number. For example, 42.75 kW gives 36765 kcal/h.
        ''' </summary>
        Private Const KcalPerKw As Decimal = 860D

        ''' <summary>
        ''' Calculation reads the units from this tubing system. CalculatePAC and CalculateGHP read
        ''' the document frequency, the outdoor air conditions and the tube lengths through it.
        ''' </summary>
        Private _ts As TubingSystem = Nothing
        ''' <summary>
        ''' Entries are keyed by each unit's Key and are added only by Calculation, through
        ''' Dictionary.Add. A second Calculation on the same instance therefore throws on the first
        ''' key it repeats.
        ''' </summary>
        Private _indoorUnitCalcResults As New Dictionary(Of Integer, IndoorUnitCalcResult)
        ''' <summary>
        ''' Keyed the same way as the indoor results. After a hybrid run, some entries may be
        ''' objects taken from another instance rather than ones created here.
        ''' </summary>
        Private _outdoorUnitCalcResults As New Dictionary(Of Integer, OutdoorUnitCalcResult)
        ''' <summary>
        ''' Created by the constructor. Calculation fills its lengths, rated totals, capacity
        ''' ratios, correction factors and capacity totals.
        ''' </summary>
        Private _systemCalcResult As TubingSystemCalcResult = Nothing
        ''' <summary>
        ''' Holds the summed rated capacity of every outdoor unit taken into the run, plus the
        ''' system-wide correction factors. Those factors are then copied onto each outdoor unit
        ''' result.
        ''' </summary>
        Private _totalOutdoorUnitResult As OutdoorUnitCalcResult = Nothing

        ''' <summary>
        ''' Only creates the empty result holders. Nothing is computed until Calculation is called.
        ''' </summary>
        Public Sub New(ByVal ts As TubingSystem)
            _ts = ts
            _systemCalcResult = New TubingSystemCalcResult(ts)
            _totalOutdoorUnitResult = New OutdoorUnitCalcResult()
        End Sub

#Region "結果"

        Public ReadOnly Property TubingSystem() As TubingSystem
            Get
                Return _ts
            End Get
        End Property

        Public ReadOnly Property IndoorUnitCalcResult(ByVal key As Integer) As IndoorUnitCalcResult
            Get
                ' The Dictionary indexer throws KeyNotFoundException for a key with no result.
                ' That happens for a unit without a Master, or for an outdoor unit left out by the
                ' energy type.
                Return _indoorUnitCalcResults(key)
            End Get
        End Property

        Public ReadOnly Property IndoorUnitCalcResults() As Dictionary(Of Integer, IndoorUnitCalcResult)
            Get
                ' The live dictionary is returned, not a copy, so callers share its entries with
                ' this instance.
                Return _indoorUnitCalcResults
            End Get
        End Property

        Public ReadOnly Property OutdoorUnitCalcResult(ByVal key As Integer) As OutdoorUnitCalcResult
            Get
                Return _outdoorUnitCalcResults(key)
            End Get
        End Property

        Public ReadOnly Property OutdoorUnitCalcResults() As Dictionary(Of Integer, OutdoorUnitCalcResult)
            Get
                ' Returned without copying. The hybrid step at the end of Calculation reads the
                ' earlier electric run's results through this property.
                Return _outdoorUnitCalcResults
            End Get
        End Property

        ''' <summary>系統の結果 (outdoor and indoor totals; Length = the longest run)</summary>
        Public ReadOnly Property SystemCalcResult() As TubingSystemCalcResult
            Get
                Return _systemCalcResult
            End Get
        End Property

        ''' <summary>室外機合計の結果 (the system's correction factors and capacities)</summary>
        Public ReadOnly Property TotalOutdoorUnitResult() As OutdoorUnitCalcResult
            Get
                Return _totalOutdoorUnitResult
            End Get
        End Property

#End Region

#Region "計算"

        ''' <summary>
        ''' type PAC takes only the electric outdoor units (the first run of a hybrid system);
        ''' calcEHP hands the electric results of that run to the second run.
        ''' </summary>
        Public Sub Calculation(ByVal mode As CalculatingExceptionMode, ByVal type As EnergyTypes, ByVal calcEHP As CalculationActualCapacity)
            ' Read once, before anything else. When it is Nothing, the method still fills rated
            ' totals, lengths and ratios, but it stops before any correction factor is computed.
            Dim division As FixedOutdoorUnitDivision = _ts.OutdoorUnitDivision

            '室外機
            For Each ou As OutdoorUnit In _ts.OutdoorUnits
                ' Units without a Master get no result entry, so looking them up later throws.
                If ou.Master Is Nothing Then Continue For
                ' With type All, every unit is taken. Otherwise a unit whose MasterDivision has a
                ' different type is left out, while a unit with no MasterDivision is kept. For
                ' example, type PAC skips the gas units of a hybrid system.
                If type <> EnergyTypes.All AndAlso ou.MasterDivision IsNot Nothing AndAlso ou.MasterDivision.Type <> type Then Continue For
                Dim our As New OutdoorUnitCalcResult(ou)
                _outdoorUnitCalcResults.Add(ou.Key, our)
                ' The loop covers every CoolHeatKeys value from 冷房 to 暖房, so cooling and heating
                ' totals are summed separately.
                For ch As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                    _totalOutdoorUnitResult.RatedCapacity(ch) += our.RatedCapacity(ch)
                Next
            Next

            '室内機（相当長は室外機からの実長×係数）
            Dim longest As Decimal = 0D
            For Each iu As IndoorUnit In _ts.IndoorUnits
                If iu.Master Is Nothing Then Continue For
                Dim iur As New IndoorUnitCalcResult(iu)
                ' Each indoor result takes the system's LengthCoef before its lengths are set.
                iur.LengthCoef = _systemCalcResult.LengthCoef
                ' The tube length traced up from the indoor unit is used for both cooling and
                ' heating.
                Dim len As Decimal = CDec(_ts.GetTopConnectedTubeLength(iu))
                iur.Length(CoolHeatKeys.冷房) = len
                iur.Length(CoolHeatKeys.暖房) = len
                ' longest keeps the greatest length. Units at 35.2 and 48.0 give 48.0, which
                ' becomes the system length and the outdoor total length below.
                If len > longest Then longest = len
                _indoorUnitCalcResults.Add(iu.Key, iur)
            Next

            '系統
            _systemCalcResult.Length(CoolHeatKeys.冷房) = longest
            _systemCalcResult.Length(CoolHeatKeys.暖房) = longest
            _totalOutdoorUnitResult.LengthCoef = _systemCalcResult.LengthCoef
            _totalOutdoorUnitResult.Length(CoolHeatKeys.冷房) = longest
            _totalOutdoorUnitResult.Length(CoolHeatKeys.暖房) = longest
            ' The outdoor total takes the system's coefficient, longest length and elevation.
            ' CopyFactors later passes these to each outdoor unit result.
            _totalOutdoorUnitResult.Elevation = _systemCalcResult.Elevation
            For ch As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                Dim indoorTotal As Decimal = 0D
                For Each iur As IndoorUnitCalcResult In _indoorUnitCalcResults.Values
                    indoorTotal += iur.RatedCapacity(ch)
                Next
                ' The system result's default property holds the outdoor rated total for this
                ' mode.
                _systemCalcResult(ch) = _totalOutdoorUnitResult.RatedCapacity(ch)
                _systemCalcResult.IndoorUnitRatedCacityTotal(ch) = indoorTotal
                ' The capacity ratio is the indoor total over the outdoor total, in percent,
                ' rounded to two places. For example, 28.0 over 25.0 gives 112.00. With an outdoor
                ' total of zero the ratio is not written.
                If _totalOutdoorUnitResult.RatedCapacity(ch) > 0 Then
                    _systemCalcResult.CapacityRatio(ch) = Math.Round(indoorTotal / _totalOutdoorUnitResult.RatedCapacity(ch) * 100D, 2)
                End If
            Next

            ' Leaving here keeps rated totals and ratios but produces no correction factors and no
            ' actual capacities. Passing this check also means CalculateGHP always finds at least
            ' one outdoor result.
            If division Is Nothing OrElse _outdoorUnitCalcResults.Count = 0 OrElse _indoorUnitCalcResults.Count = 0 Then Exit Sub

            '補正係数
            Dim byLength As New Dictionary(Of Integer, Decimal())
            For Each key As Integer In _indoorUnitCalcResults.Keys
                byLength.Add(key, New Decimal() {100D, 100D})
            Next
            ' A gas division runs the gas correction only when type is not PAC. The first,
            ' electric run of a hybrid system therefore uses CalculatePAC even when the division
            ' is gas.
            If division.Type = EnergyTypes.GHP AndAlso type <> EnergyTypes.PAC Then
                CalculateGHP(division, byLength)
            Else
                CalculatePAC(division)
            End If

            '補正後の能力
            For ch As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                With _totalOutdoorUnitResult
                    ' The corrected outdoor capacity is the rated total times each percent factor.
                    ' For example, rated 50.0 with factors 100, 95 and 90 gives 50 × 1.00 × 0.95 ×
                    ' 0.90 = 42.75 kW.
                    Dim kw As Decimal = .RatedCapacity(ch) * .ContainingCapacityRatio(ch) / 100D _
                                        * .CapaEstimationByTemp(ch) / 100D * .CapaEstimationByLength(ch) / 100D
                    ' The frost and defrost factor applies only to heating. SetFactors always sets
                    ' it to 100, so here it leaves the value unchanged.
                    If ch = CoolHeatKeys.暖房 Then kw = kw * .CapaEstimationByFrostDefrost(ch) / 100D
                    kw = Math.Round(kw, 2)
                    ' TempCapacity applies only the air-condition factor. For example, 50.0 at 95
                    ' gives 47.50.
                    .TempCapacity(ch) = Math.Round(.RatedCapacity(ch) * .CapaEstimationByTemp(ch) / 100D, 2)
                    .TempCapacity2(ch) = .TempCapacity(ch)
                    ' The estimated and actual outdoor capacities get the same value, and the
                    ' system's outdoor totals repeat it.
                    .EstimationCapa_kw(ch) = kw
                    .EstimationCapa_kcal(ch) = Math.Round(kw * KcalPerKw, 0)
                    .ActualCapacity_kw(ch) = kw
                    .ActualCapacity_kcal(ch) = .EstimationCapa_kcal(ch)
                    _systemCalcResult.OutdoorUnitEstimationCacityTotal(ch) = kw
                    _systemCalcResult.OutdoorUnitActualCacityTotal(ch) = kw
                End With

                '室外機ごと（定格能力の比で按分）
                For Each our As OutdoorUnitCalcResult In _outdoorUnitCalcResults.Values
                    ' Each outdoor result first takes the system factors for this mode, so its
                    ' percentages match those of the total.
                    CopyFactors(_totalOutdoorUnitResult, our, ch)
                    ' Each unit gets the corrected total in proportion to its rated capacity.
                    ' Units rated 28.0 and 22.0 out of 50.0 get 42.75 × 0.56 = 23.94 kW and 42.75
                    ' × 0.44 = 18.81 kW. Because each part is rounded separately, the parts can
                    ' differ from the total by 0.01.
                    Dim share As Decimal = If(_totalOutdoorUnitResult.RatedCapacity(ch) > 0, our.RatedCapacity(ch) / _totalOutdoorUnitResult.RatedCapacity(ch), 0D)
                    our.TempCapacity(ch) = Math.Round(our.RatedCapacity(ch) * our.CapaEstimationByTemp(ch) / 100D, 2)
                    our.TempCapacity2(ch) = our.TempCapacity(ch)
                    our.EstimationCapa_kw(ch) = Math.Round(_totalOutdoorUnitResult.EstimationCapa_kw(ch) * share, 2)
                    our.EstimationCapa_kcal(ch) = Math.Round(our.EstimationCapa_kw(ch) * KcalPerKw, 0)
                    our.ActualCapacity_kw(ch) = our.EstimationCapa_kw(ch)
                    our.ActualCapacity_kcal(ch) = our.EstimationCapa_kcal(ch)
                Next

                '室内機（空気条件・配管長で補正した能力の比で室外機能力を配分）
                Dim tempTotal As Decimal = 0D
                For Each kv As KeyValuePair(Of Integer, IndoorUnitCalcResult) In _indoorUnitCalcResults
                    Dim iur As IndoorUnitCalcResult = kv.Value
                    ' Every indoor unit shares the system air-condition factor, but takes its own
                    ' length factor from byLength.
                    iur.CapaEstimationByTemp(ch) = _totalOutdoorUnitResult.CapaEstimationByTemp(ch)
                    iur.CapaEstimationByLength(ch) = byLength(kv.Key)(ch)
                    ' TempNouryoku is the rated capacity times both factors. For example, 5.6 kW
                    ' at 95 and 98 gives 5.2136, rounded to 5.21.
                    iur.TempNouryoku(ch) = Math.Round(iur.RatedCapacity(ch) * iur.CapaEstimationByTemp(ch) / 100D * iur.CapaEstimationByLength(ch) / 100D, 2)
                    tempTotal += iur.TempNouryoku(ch)
                Next
                Dim indoorActualTotal As Decimal = 0D
                For Each iur As IndoorUnitCalcResult In _indoorUnitCalcResults.Values
                    ' Haibunritu is this unit's share of the corrected indoor total, rounded to
                    ' four places. For example, 5.21 of 41.00 gives 0.1271. With a zero total,
                    ' every share is 0.
                    iur.Haibunritu(ch) = If(tempTotal > 0, Math.Round(iur.TempNouryoku(ch) / tempTotal, 4), 0D)
                    ' The unit's part of the corrected outdoor capacity. With the numbers above,
                    ' 42.75 × 0.1271 = 5.433525, rounded to 5.43 kW.
                    iur.TempNouryoku3(ch) = Math.Round(_totalOutdoorUnitResult.EstimationCapa_kw(ch) * iur.Haibunritu(ch), 2)
                    iur.EstimationCapa_kw(ch) = iur.TempNouryoku3(ch)
                    iur.EstimationCapa_kcal(ch) = Math.Round(iur.TempNouryoku3(ch) * KcalPerKw, 0)
                    iur.RevisionCapacity(ch) = iur.TempNouryoku(ch)
                    ' The actual capacity is the smaller of what the indoor unit can deliver and
                    ' what the outdoor unit supplies to it. In the example, min(5.21, 5.43) =
                    ' 5.21.
                    iur.ActualCapacity_kw(ch) = Math.Min(iur.TempNouryoku(ch), iur.TempNouryoku3(ch))
                    iur.ActualCapacity_kcal(ch) = Math.Round(iur.ActualCapacity_kw(ch) * KcalPerKw, 0)
                    indoorActualTotal += iur.ActualCapacity_kw(ch)
                Next
                ' The indoor estimated total is the sum of the corrected indoor capacities, not of
                ' the distributed outdoor shares.
                _systemCalcResult.IndoorUnitEstimationCacityTotal(ch) = tempTotal
                _systemCalcResult.IndoorUnitActualCacityTotal(ch) = indoorActualTotal
            Next

            'ハイブリッド：電気式室外機は先の計算の結果を使う
            If calcEHP IsNot Nothing Then
                ' Entries from the earlier electric run replace or add results by key. The objects
                ' are then shared with that run, and the totals computed above are left as they
                ' were.
                For Each kv As KeyValuePair(Of Integer, OutdoorUnitCalcResult) In calcEHP.OutdoorUnitCalcResults
                    _outdoorUnitCalcResults(kv.Key) = kv.Value
                Next
            End If
        End Sub

        ''' <summary>
        ''' Called once per mode for each outdoor result. LengthCoef and Elevation do not depend on
        ''' the mode, so the second call writes the same values again.
        ''' </summary>
        Private Shared Sub CopyFactors(ByVal source As OutdoorUnitCalcResult, ByVal target As OutdoorUnitCalcResult, ByVal ch As CoolHeatKeys)
            target.CapaEstimationByTemp(ch) = source.CapaEstimationByTemp(ch)
            target.CapaEstimationByLength(ch) = source.CapaEstimationByLength(ch)
            target.ContainingCapacityRatio(ch) = source.ContainingCapacityRatio(ch)
            target.CapaEstimationByFrostDefrost(ch) = source.CapaEstimationByFrostDefrost(ch)
            target.LengthCoef = source.LengthCoef
            target.Length(ch) = source.Length(ch)
            target.Elevation = source.Elevation
        End Sub

        ''' <summary>
        ''' 電気式：能力計算（PACCalculation）の能力比を空気条件による補正とする。
        ''' </summary>
        Private Sub CalculatePAC(ByVal division As FixedOutdoorUnitDivision)
            ' The document frequency selects either the 50 Hz or the 60 Hz ratings of each master
            ' for capacity, surplus energy and circulation.
            Dim cycle50 As Boolean = (_ts.Document.Properties.Cycle = CycleKeys.Hz50)
            ' A new calculator is built on every call and receives every outdoor unit taken into
            ' this run.
            Dim calc As New Talvato.CalculationObjects.PACCalculation()
            calc.CalculationMode = GetPACCalculationMode(division)
            For Each our As OutdoorUnitCalcResult In _outdoorUnitCalcResults.Values
                Dim m As FixedOutdoorUnit = our.OutdoorUnit.Master
                Dim u As New Talvato.CalculationObjects.PACOutdoorUnit()
                u.HorsePower = CDec(m.HorsePower)
                u.CoolRatedCapacity = If(cycle50, m.Cool50Hz, m.Cool60Hz)
                u.HeatRatedCapacity = If(cycle50, m.Hot50Hz, m.Hot60Hz)
                u.CoolHighPressure = m.CoolHighPressure
                u.CoolLowPressure = m.CoolLowPressure
                u.HeatHighPressure = m.HeatHighPressure
                u.HeatLowPressure = m.HeatLowPressure
                u.CoolFanCount = m.CoolFanCount
                u.HeatFanCount = m.HeatFanCount
                u.CoolFanRPM = m.CoolFanRPM
                u.HeatFanRPM = m.HeatFanRPM
                u.ToRatedCapacitySurplusEnergy = If(cycle50, m.ToRatedCapacitySurplusEnergy50Hz, m.ToRatedCapacitySurplusEnergy60Hz)
                u.RatedCirculation = If(cycle50, m.RatedCirculation50Hz, m.RatedCirculation60Hz)
                u.MaxCirculation = If(cycle50, m.MaxCirculation50Hz, m.MaxCirculation60Hz)
                u.PiRatio = m.PiRatio
                u.PiRatioH = m.PiRatioH
                u.MaxPressure = m.MaxPressure
                calc.AddOutdoorUnit(u)
            Next

            Dim outside As Temperature = _ts.Temperature
            Dim inside As Temperature = GetIndoorTemperature()
            ' Outdoor wet bulbs are derived from dry bulb and humidity when they are not given.
            ' The indoor values arrive already averaged and derived by GetIndoorTemperature.
            calc.OutsideTemperature = New Talvato.CalculationObjects.Temperature(CDec(outside.DB.Summer), CDec(WetBulb(outside.DB.Summer, outside.WB.Summer, outside.RH.Summer)),
                                                                                CDec(outside.DB.Winter), CDec(WetBulb(outside.DB.Winter, outside.WB.Winter, outside.RH.Winter)))
            calc.InsideTemperature = New Talvato.CalculationObjects.Temperature(CDec(inside.DB.Summer), CDec(inside.WB.Summer),
                                                                               CDec(inside.DB.Winter), CDec(inside.WB.Winter))
            calc.CoolCapacityRatioIndoorAndOutdoorUnits = _systemCalcResult.CapacityRatio(CoolHeatKeys.冷房)
            ' A cooling-only division passes 0 as the heating capacity ratio.
            calc.HeatCapacityRatioIndoorAndOutdoorUnits = If(division.CoolOnly, 0D, _systemCalcResult.CapacityRatio(CoolHeatKeys.暖房))

            ' If StartCalculation returns False, both factors become 0. Every corrected and actual
            ' capacity of the run then becomes 0 as well.
            Dim ok As Boolean = calc.StartCalculation()
            For ch As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                Dim ratio As Decimal = 0D
                If ok Then ratio = If(ch = CoolHeatKeys.冷房, calc.CoolCapacityRatio, calc.HeatCapacityRatio)
                ' The calculator's ratio becomes a percent rounded to two places, so 0.9532 gives
                ' 95.32. The length and model factors stay at 100 on this path.
                SetFactors(ch, Math.Round(ratio * 100D, 2), 100D, 100D)
            Next
        End Sub

        ''' <summary>
        ''' 能力計算のモード：シリーズの計算があるものはそのモード、それ以外は通常/リニューアル。
        ''' </summary>
        Private Shared Function GetPACCalculationMode(ByVal division As FixedOutdoorUnitDivision) As Talvato.CalculationObjects.PACCalculation.PACCalculationModeKeys
            ' The listed series map to their own mode, renewal variants included, before the
            ' Renewal flag is checked. A renewal UX5 division therefore gets Ux5vrf, not Renewal.
            Select Case division.GroupKey
                Case OutdoorUnitGroupKeys.PAC_UX5_2WAY, OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル
                    Return Talvato.CalculationObjects.PACCalculation.PACCalculationModeKeys.Ux5vrf
                Case OutdoorUnitGroupKeys.PAC_UXPR5_2WAY, OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル
                    Return Talvato.CalculationObjects.PACCalculation.PACCalculationModeKeys.Uxpr5vrf
                Case OutdoorUnitGroupKeys.PAC_ULR5_2WAY, OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル
                    Return Talvato.CalculationObjects.PACCalculation.PACCalculationModeKeys.Ulr5vrf
            End Select
            If division.Renewal Then Return Talvato.CalculationObjects.PACCalculation.PACCalculationModeKeys.Renewal
            Return Talvato.CalculationObjects.PACCalculation.PACCalculationModeKeys.Normal
        End Function

        ''' <summary>
        ''' ガス式：CalculationGHP の温湿度条件補正値と相当長補正値（室内機ごとは各室内機の相当長）。
        ''' </summary>
        Private Sub CalculateGHP(ByVal division As FixedOutdoorUnitDivision, ByVal byLength As Dictionary(Of Integer, Decimal()))
            ' A single CalculationGHP is reused for the system run and for every indoor unit, in
            ' both modes.
            Dim ghp As New CalculationGHP()
            ' Parameters come from the first outdoor result's master. Calculation has already left
            ' when there are no outdoor results, so First finds an element here.
            Dim master As FixedOutdoorUnit = _outdoorUnitCalcResults.Values.First().OutdoorUnit.Master
            Dim outside As Temperature = _ts.Temperature
            Dim inside As Temperature = GetIndoorTemperature()
            For ch As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                Dim p As GHP_CalcParameterType = Nothing
                Dim cool As Boolean = (ch = CoolHeatKeys.冷房)
                p.OUT_CAP = CDbl(_totalOutdoorUnitResult.RatedCapacity(ch))
                p.IN_CAP = CDbl(_systemCalcResult.IndoorUnitRatedCacityTotal(ch))
                p.OUT_CAP_TRUE = p.OUT_CAP * 1000
                p.IN_CAP_TRUE = p.IN_CAP * 1000
                ' Cooling uses the outdoor summer dry bulb and the indoor summer wet bulb. Heating
                ' uses the outdoor winter wet bulb and the indoor winter dry bulb.
                p.OUT_TEMP = If(cool, outside.DB.Summer, WetBulb(outside.DB.Winter, outside.WB.Winter, outside.RH.Winter))
                p.IN_TEMP = If(cool, inside.WB.Summer, inside.DB.Winter)
                p.UNTEN_MODE = If(cool, CalcUntenModeEnum.gcum冷房, CalcUntenModeEnum.gcum暖房)
                p.CalcPatternKey = master.GHPTempCalcPatternID
                p.GHPIndoorCoefPattern = (master.GHPTempCalcPatternID = CalcPatternKeys.能力計算DLL)
                ' The system run uses the system elevation and equivalent length, together with
                ' the pipe pattern chosen for that length.
                p.PIPE_LEN_H = _systemCalcResult.Elevation
                p.PIPE_LEN_L = _systemCalcResult.EquivLength(ch)
                p.PipeCalcPatternID = GetPipeCalcPattern(master, ch, _systemCalcResult.EquivLength(ch))
                ghp.SetParameter(p)
                ghp.Reset()
                ghp.CalcMain()
                ' The gas factors become percents without rounding, unlike the electric path. The
                ' model factor stays at 100.
                SetFactors(ch, CDec(ghp.OndoHoseiKeisuu * 100), CDec(ghp.SoutoutyouHoseiKeisuu * 100), 100D)

                ' For each indoor unit, only the pipe fields of p change, and only Calc_3 is
                ' called, after the system run's Reset and CalcMain. Its value becomes that unit's
                ' length factor in byLength, which Calculation applies to the unit's corrected
                ' capacity.
                For Each kv As KeyValuePair(Of Integer, IndoorUnitCalcResult) In _indoorUnitCalcResults
                    p.PIPE_LEN_H = kv.Value.Elevation
                    p.PIPE_LEN_L = kv.Value.EquivLength(ch)
                    p.PipeCalcPatternID = GetPipeCalcPattern(master, ch, kv.Value.EquivLength(ch))
                    ghp.SetParameter(p)
                    byLength(kv.Key)(ch) = CDec(ghp.Calc_3() * 100)
                Next
            Next
        End Sub

        ''' <summary>相当長補正のパターン：室外機の冷暖別、相当長90m超/以下のパターン。</summary>
        Private Shared Function GetPipeCalcPattern(ByVal master As FixedOutdoorUnit, ByVal ch As CoolHeatKeys, ByVal equivLength As Double) As Integer
            ' The switch is strictly above 90. A length of exactly 90 uses the Under90 pattern,
            ' while 90.5 uses the Over90 pattern.
            Return If(equivLength > 90, master.GHP_PipeCalcPatternID_Over90(ch), master.GHP_PipeCalcPatternID_Under90(ch))
        End Function

        ''' <summary>
        ''' Writes the factors for one mode onto both the outdoor total and the system result. Both
        ''' callers pass 100 as byModel.
        ''' </summary>
        Private Sub SetFactors(ByVal ch As CoolHeatKeys, ByVal byTemp As Decimal, ByVal byLength As Decimal, ByVal byModel As Decimal)
            With _totalOutdoorUnitResult
                .CapaEstimationByTemp(ch) = byTemp
                .CapaEstimationByLength(ch) = byLength
                .ContainingCapacityRatio(ch) = byModel
                .CapaEstimationByFrostDefrost(ch) = 100D
                ' byModel fills both ContainingCapacityRatio and CapaEstimationByInOut.
                .CapaEstimationByInOut(ch) = byModel
            End With
            _systemCalcResult.CapaEstimationByTemp(ch) = byTemp
            _systemCalcResult.CapaEstimationByLength(ch) = byLength
            _systemCalcResult.CapaEstimationByFrostDefrost = 100D
        End Sub

        ''' <summary>室内側の空気条件：室内機の平均（湿球温度が無ければ乾球温度と相対湿度から）。</summary>
        Private Function GetIndoorTemperature() As Temperature
            Dim t As New Temperature()
            Dim n As Integer = 0
            ' Wet bulbs are derived for each unit before averaging, so a unit that gives only
            ' humidity still contributes a wet bulb.
            For Each iur As IndoorUnitCalcResult In _indoorUnitCalcResults.Values
                Dim it As Temperature = iur.IndoorUnit.Temperature
                t.DB.Summer += it.DB.Summer
                t.DB.Winter += it.DB.Winter
                t.WB.Summer += WetBulb(it.DB.Summer, it.WB.Summer, it.RH.Summer)
                t.WB.Winter += WetBulb(it.DB.Winter, it.WB.Winter, it.RH.Winter)
                n += 1
            Next
            ' Summer dry bulbs of 27 and 25 average to 26. This is only called after Calculation
            ' has checked that indoor results exist, so n is above zero there.
            If n > 0 Then
                t.DB.Summer /= n
                t.DB.Winter /= n
                t.WB.Summer /= n
                t.WB.Winter /= n
            End If
            Return t
        End Function

        Private Shared Function WetBulb(ByVal db As Double, ByVal wb As Double, ByVal rh As Double) As Double
            ' A given wet bulb is returned as is. With no wet bulb and no humidity, the zero wet
            ' bulb is returned. Otherwise the value is computed from dry bulb and humidity and
            ' rounded to one decimal.
            If wb <> 0 OrElse rh = 0 Then Return wb
            Return Math.Round(New CalcTemperature().GetWB(db, wb, rh), 1)
        End Function

#End Region

    End Class

End Namespace
