' Estimates cooling capacity ratio, input ratio and COP for a set of outdoor units by chaining
' refrigeration-cycle estimates (airflow, saturation temperatures, pressures, compression ratio,
' compressor and fan input). Calculation_Mini2fanb is the entry path: it normalises the capacity
' ratio, creates per-unit result entries, and then runs the standard-condition pass into
' _resultBase1, an optional nested run at indoor WB 19, the preparation of the _pre fields, the
' 35°C pass and the final pass. Each later step reads fields written by an earlier one, so the
' call order matters. CalculationFinal_A2W is a separate final pass over _result. It reads
' _resultBase1, _resultBase3 and the _pre fields, so it is meaningful only after those have been
' filled.
Option Strict On
Option Explicit On


Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

#Region "プライベートフィールド定数 - ResultBase1"

#End Region

#Region "プライベート変数定数 - CalculationFinal"

#End Region

#Region "プライベートメソッド"
#Region "CalculationFinal_A2W"
    ''' <summary>
    ''' 最終計算(Add2wayまたはRenewalでA2Wの計算)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculationFinal_A2W()

        ' All writes in this routine go to _result. Values read from _resultBase1, _resultBase3
        ' and the _pre fields must already hold the standard and preparation results.
        With _result

            '風量比
            .AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.CoolDB)

            '室外側風量
            .OutsideVolumeWindQuantity = 0
            ' Volume airflow is summed unit by unit at the rated cool fan speed. Each unit keeps
            ' its own value, which later becomes the denominator-side share when airflow is scaled
            ' back.
            For Each result As PACResultOutdoorUnit In .OutdoorUnitResults
                result.VolumeWindQuantity = Formula_VolumeWindQuantity( _
                    result.OutdoorUnit.CoolFanRPM, _
                    result.OutdoorUnit.CoolFanCount, _
                    result.OutdoorUnit.HorsePower, _
                    _parent.CalculationMode)
                .OutsideVolumeWindQuantity += result.VolumeWindQuantity
            Next

            '室外側質量風量
            If .AirRatioCapacity <> 0 Then
                ' Mass airflow is volume divided by the air ratio for the actual outside DB. If
                ' that ratio is zero, the previous OutsideMassQuantity is kept.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If

            '高圧温度差
            If .OutsideMassQuantity <> 0 And _resultBase1.OutsideMassQuantity <> 0 Then
                ' The pre-calculated condensing rise is scaled inversely by the airflow ratio to
                ' the standard run. For example, with preHPST 53.9 and default DB 35, the rise is
                ' 18.9; at 1.25 times the standard mass it becomes 18.9 / 1.25 = 15.12.
                .DeltaTc = _
                    (_preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB) _
                    / (.OutsideMassQuantity / _resultBase1.OutsideMassQuantity)
            End If

            '低圧温度差
            .DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature

            '⊿Tc/⊿Te
            If .DeltaTe <> 0 Then
                ' This ratio is fixed here and reused later to rebuild DeltaTe whenever DeltaTc is
                ' changed, so the two differences keep this proportion.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If

            '★11 3回目以降
            '高圧飽和温度
            .HighPressureSaturationTemperature = _
                _parent.OutsideTemperature.CoolDB + .DeltaTc


            '高圧飽和温度１
            Dim _highPressureSaturationTemperature1 As Decimal
            _highPressureSaturationTemperature1 = _
                .HighPressureSaturationTemperature

            '高圧圧力
            .HighPressure = Formula_HighPressure( _
                .HighPressureSaturationTemperature)

            '圧縮比
            If _preLowPressure + 0.1D <> 0 Then
                ' The +0.1 offsets match the rest of the file. Pressures are not compared raw, and
                ' the offset also keeps a zero low pressure from producing a zero divisor.
                .CompressionRatio = (.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
            End If


            '圧縮機COP
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            '圧縮機入力
            If .CompCOP <> 0 Then
                ' This first compressor input uses the pre-calculated running capacity and not the
                ' rated one. It is compared later with _preCompInput to decide whether the
                ' compression ratio must be limited.
                .CompInput = _preCapacity / .CompCOP
            End If

            '室外機ファン入力(KW)
            .FanInput = 0
            For Each result As PACResultOutdoorUnit In .OutdoorUnitResults
                result.FanInput = Formula_FanInput( _
                result.OutdoorUnit.CoolFanRPM, _
                    result.OutdoorUnit.CoolFanCount, _
                    result.OutdoorUnit.HorsePower, _
                    _parent.CalculationMode)
                .FanInput += result.FanInput
            Next

            '室外側入力
            .OutsideInput = .CompInput + .FanInput

            ' The input ratio is taken against the standard A2W outside input. When that input is
            ' zero, the ratio keeps its earlier value.
            If _resultBase1.OutSideInput_ST_forA2W <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutSideInput_ST_forA2W
            End If

            'Ｐo フローチャート7
            If .HighPressure < _preHighPressure_Ratio2point1 Then
                ' The high pressure is raised to the pressure that gives a compression ratio of
                ' 2.1 against _preLowPressure, so the ratio below can never fall under 2.1.
                .HighPressure = _preHighPressure_Ratio2point1
            End If

            ' The clamped pressure is kept so that the airflow step further down can tell whether
            ' the 2.1 floor was reached (SaveHighPressure ≤ floor).
            .SaveHighPressure = .HighPressure

            '圧縮比
            If _preLowPressure + 0.1D <> 0 Then
                ' The ratio is recomputed because HighPressure may have just been raised by the
                ' floor.
                .CompressionRatio = (.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
            End If

            ' Both branches currently call the same formula, so the saturation temperature is
            ' rebuilt from the clamped pressure in every mode.
            If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
                '高圧時飽和温度(フローチャート5)
                .HighPressureSaturationTemperature = _
                    Formula_HighPressureSaturationTemperature( _
                    .HighPressure)

            Else
                '高圧飽和温度(高圧依存)
                .HighPressureSaturationTemperature = _
                    Formula_HighPressureSaturationTemperature( _
                    .HighPressure)
            End If

            '高圧温度差(間違っていたけどオリジナルに合わせる)
            Dim deltaTc As Decimal
            ' The local holds outside DB plus DeltaTc, which is the pre-clamp saturation
            ' temperature and not a difference. It is passed as the sixth argument of the
            ' under-130-percent routine.
            deltaTc = _parent.OutsideTemperature.CoolDB + .DeltaTc

            ' This is a snapshot taken after the clamp. Both change checks below compare against
            ' this same value, not against the value after the second flowchart call.
            Dim highPressureSaturationTemperature As Decimal
            highPressureSaturationTemperature = _
                .HighPressureSaturationTemperature

            '圧縮比が指定値を超えている場合圧縮比を圧縮比基準値に変更
            If .DeltaTc <> 0 And .DeltaTe <> 0 Then
                ' The ratio is saved before any limiting, so the Renewal/changed test below can
                ' detect whether the limiter altered it.
                Dim compressionRatio As Decimal
                compressionRatio = .CompressionRatio

                'インプット制限でオーバーしている場合は圧縮比は下がらない
                If .CompInput > _preCompInput Then
                    ' The limiter takes the low-side difference from _resultBase3, not from the
                    ' current pass.
                    Dim deltaTe As Decimal
                    deltaTe = _resultBase3.DeltaTe

                    ' The limiter runs only when the compressor input exceeds the pre-calculated
                    ' limit. In that case the compression ratio is recalculated against the
                    ' limited input and the capacity scaled by _forCalcCapacityRatio.
                    .CompressionRatio = CDec( _
                        Calculation_CompressionRatioUnder130Percent( _
                            _parent.OutsideTemperature.CoolDB, _
                            _parent.InsideTemperature.CoolWB, _
                            .DeltaTc, _
                            .DeltaTe, _
                            deltaTe, _
                            deltaTc, _
                            _preLowPressureSaturationTemperature, _
                            _preCompInput, _
                            _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))

                End If

                ' In Renewal mode the saturation temperature is always re-derived through the
                ' flowchart. In other modes it is re-derived only when the limiter actually
                ' changed the compression ratio.
                If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.Renewal Or .CompressionRatio <> compressionRatio Then
                    .HighPressureSaturationTemperature = _
                        Flowchart_HighPressureSaturationTemperature( _
                            _parent.OutsideTemperature.CoolDB, _
                            _parent.InsideTemperature.CoolWB, _
                            .DeltaTc, _
                            .DeltaTe, _
                            .HighPressureSaturationTemperature, _
                            _preLowPressureSaturationTemperature, _
                            .CompressionRatio)
                End If
            End If

            '高圧飽和温度1と異なっている場合、改めて高圧圧力を算出
            If .HighPressureSaturationTemperature <> highPressureSaturationTemperature Then
                '高圧温度差算出
                .DeltaTc = _
                    .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            End If

            ' DeltaTe follows DeltaTc through the stored ratio. For example, DeltaTc 18 with a
            ' ratio of 2 gives DeltaTe 9, and so LPST = inside WB − 9.
            If .DeltaTcDivideDeltaTe <> 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If

            '低圧飽和温度(本計算に使用する低圧温度で逆算)
            .LowPressureSaturationTemperature = _
                _parent.InsideTemperature.CoolWB - .DeltaTe
            '高圧圧力(高圧飽和温度より逆算)
            .HighPressure = Formula_HighPressure( _
                .HighPressureSaturationTemperature)
            Dim highPressure As Decimal = .HighPressure

            '低圧圧力(新低圧飽和温度より逆算)
            .LowPressure = Formula_LowPressure( _
                .LowPressureSaturationTemperature)
            '圧縮比
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' A second flowchart pass adjusts the saturation temperature using the newly derived
            ' low-side temperature. The derive-DeltaTc, DeltaTe, pressures and ratio sequence is
            ' then repeated once.
            .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature2( _
                _parent.OutsideTemperature.CoolDB, _
                _parent.InsideTemperature.CoolWB, _
                .DeltaTc, _
                .DeltaTe, _
                .HighPressureSaturationTemperature, _
                .LowPressureSaturationTemperature)

            '高圧飽和温度1と異なっている場合、改めて高圧圧力を算出
            If .HighPressureSaturationTemperature <> highPressureSaturationTemperature Then
                '高圧温度差算出
                .DeltaTc = _
                    .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            End If

            ' The same proportional rebuild of DeltaTe as above, now based on the temperature from
            ' the second flowchart pass.
            If .DeltaTcDivideDeltaTe <> 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If

            '低圧飽和温度(本計算に使用する低圧温度で逆算)
            .LowPressureSaturationTemperature = _
                _parent.InsideTemperature.CoolWB - .DeltaTe
            '高圧圧力(高圧飽和温度より逆算)
            .HighPressure = Formula_HighPressure( _
                .HighPressureSaturationTemperature)
            '低圧圧力(新低圧飽和温度より逆算)
            .LowPressure = Formula_LowPressure( _
                .LowPressureSaturationTemperature)
            '圧縮比
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            '能力比(能力比が変更されていた場合、一番最初の標準条件の低圧温度差を使って算出する)
            '標準条件計算結果の⊿Teが0ならば計算しない
            If Not _parent.StCalc Is Nothing Then
                'ADD-2WAY時
                'ADD-2WAYの場合以外はすべてStCalc~使用
                If _forCalcCapacityRatio = 1 Then
                    ' With an unmodified ratio of 1, capacity is the evaporating difference
                    ' relative to the stored standard run's base result. Otherwise it is taken
                    ' relative to that run's final result. When no branch assigns, CapacityRatio
                    ' keeps its prior value.
                    If _parent.StCalc.Cool.ResultBase1.DeltaTe <> 0 And _forCalcCapacityRatio <> 0 Then
                        .CapacityRatio = (.DeltaTe / _parent.StCalc.Cool.ResultBase1.DeltaTe) * _forCalcCapacityRatio
                    End If
                Else
                    If _parent.StCalc.Cool.ResultFinal.DeltaTe <> 0 And _forCalcCapacityRatio <> 0 Then
                        .CapacityRatio = (.DeltaTe / _parent.StCalc.Cool.ResultFinal.DeltaTe) * _forCalcCapacityRatio
                    End If
                End If
            Else
                If _resultBase1.DeltaTe <> 0 And _forCalcCapacityRatio <> 0 Then
                    ' Without a stored standard run, capacity is the ratio of this DeltaTe to
                    ' _resultBase3.DeltaTe, scaled by _forCalcCapacityRatio.
                    .CapacityRatio = (.DeltaTe / _resultBase3.DeltaTe) * _forCalcCapacityRatio
                End If

            End If


            '高低圧力差(高圧飽和温度ー室外温度)
            .DeltaT = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB

            ' The mass airflow from before the fallback step is kept, because each unit's airflow
            ' is rescaled by new mass divided by this old mass.
            Dim outMassQuantity As Decimal
            outMassQuantity = .OutsideMassQuantity

            Dim outside As Decimal

            outside = .OutsideMassQuantity

            Dim temp As Decimal
            temp = 0


            '室内入力外揺れ戻し
            '３－２：2-(1) , 1-(1) => 流量・プレート式外クーラーの一元管理。
            '★ 処理：以下の計算を2-(1)と1-(1)だけで実施する。
            '計算方法の差異がなくなった(1)を流用する。
            If .SaveHighPressure <= _preHighPressure_Ratio2point1 Then
                ' The standard mass is scaled only when the 2.1 floor was reached and the standard
                ' condensing difference is not above the current one. For example, ST 15, DeltaT
                ' 20 and base mass 100 give 0.75 ≤ 1, so temp = 75.
                If _resultBase1.DeltaT_ST_forA2W / .DeltaT <= 1 Then
                    temp = _resultBase1.DeltaT_ST_forA2W * _resultBase1.OutsideMassQuantity / .DeltaT

                Else
                    temp = .OutsideMassQuantity

                End If

            Else
                temp = .OutsideMassQuantity

            End If

            ' The mass airflow is capped at the standard-condition mass, so the result can only
            ' keep or lower the airflow relative to standard.
            If temp > _resultBase1.OutsideMassQuantity Then
                temp = _resultBase1.OutsideMassQuantity
            End If

            .OutsideMassQuantity = temp

            'S-3-30
            '室外側風量
            .OutsideVolumeWindQuantity = .OutsideMassQuantity * .AirRatioCapacity

            For Each resultOutdoorUnit As PACResultOutdoorUnit In .OutdoorUnitResults
                ' Each unit's airflow is scaled by the same factor. For example, unit volume 150,
                ' new mass 80 and old mass 100 give 120, and the fan speed is then solved back
                ' from that airflow.
                resultOutdoorUnit.WindQuantity = resultOutdoorUnit.VolumeWindQuantity * .OutsideMassQuantity / outMassQuantity
                resultOutdoorUnit.FanRPM = Formula_FanRPM(resultOutdoorUnit.WindQuantity, resultOutdoorUnit.OutdoorUnit.CoolFanCount, _
                                                          resultOutdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
            Next

            '圧縮機COP
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            '圧縮機入力
            If .CompCOP <> 0 Then
                ' Compressor input is now based on rated capacity times the final capacity ratio,
                ' not on _preCapacity as in the first pass.
                .CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity * .CapacityRatio / .CompCOP
            End If

            '室外機ファン入力(KW)
            .FanInput = 0
            ' Fan input is recomputed from the solved FanRPM instead of the rated cool fan speed.
            For Each result As PACResultOutdoorUnit In .OutdoorUnitResults
                result.FanInput = Formula_FanInput( _
                result.FanRPM, _
                    result.OutdoorUnit.CoolFanCount, _
                    result.OutdoorUnit.HorsePower, _
                    _parent.CalculationMode)
                .FanInput += result.FanInput
            Next

            '室外側入力(KW)
            .OutsideInput = .CompInput + .FanInput

            If _resultBase1.OutSideInput_ST_forA2W <> 0 Then
                '入力比
                .InputRatio = .OutsideInput / _resultBase1.OutSideInput_ST_forA2W
            End If


            ' The denominator equals the standard input times the input ratio, which is just
            ' OutsideInput. COP is therefore delivered capacity over total outside input.
            If _resultBase1.OutSideInput_ST_forA2W * .InputRatio <> 0 Then
                'COP
                .COP = (_parent.WholeOutdoorUnits.CoolRatedCapacity * .CapacityRatio) / _
                    (_resultBase1.OutSideInput_ST_forA2W * .InputRatio)
            End If

            '最終計算前の能力比の保存
            _beforeRevisionCapacityRatio = ResultFinal.CapacityRatio

        End With
    End Sub
#End Region
#End Region

#Region "Calculationメソッド - Mini2fanb"

    ''' <summary>
    ''' Returns False only when the nested indoor-temperature run throws. Every other path returns
    ''' True after copying the ratios and COP of the last pass that ran.
    ''' </summary>
    Private Function Calculation_Mini2fanb() As Boolean

        '能力比
        _forCalcCapacityRatio = _parent.CoolCapacityRatioIndoorAndOutdoorUnits

        ' The ratio is capped at 130. Above 100 it is compressed to a quarter slope, so 120
        ' becomes 105 and 130 becomes 107.5, before conversion to a fraction.
        If _forCalcCapacityRatio > 130 Then
            _forCalcCapacityRatio = 130
        End If

        If _forCalcCapacityRatio > 100 Then
            _forCalcCapacityRatio = CDec(0.25 * CDbl(_forCalcCapacityRatio) + 75)
        End If
        _forCalcCapacityRatio /= 100

        ' One result entry per outdoor unit is added to each of the three result sets, in the same
        ' order. Repeated calls would keep appending to lists that are already filled.
        For Each outdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits
            Dim resultBase1OutdoorUnit As New PACResultOutdoorUnit()
            resultBase1OutdoorUnit.OutdoorUnit = outdoorUnit
            _resultBase1.OutdoorUnitResults.Add(resultBase1OutdoorUnit)
            Dim resultBase2OutdoorUnit As New PACResultOutdoorUnit()
            resultBase2OutdoorUnit.OutdoorUnit = outdoorUnit
            _resultBase2.OutdoorUnitResults.Add(resultBase2OutdoorUnit)
            Dim resultOutdoorUnit As New PACResultOutdoorUnit()
            resultOutdoorUnit.OutdoorUnit = outdoorUnit
            _result.OutdoorUnitResults.Add(resultOutdoorUnit)
        Next


        ' The indoor correction uses 4 as its zero point. For example, WB 22 against default 19
        ' gives (22−4)/(19−4) = 1.2. A default of exactly 4 leaves the previous value in place.
        If _defaultInsideTemperature.CoolWB - 4 <> 0 Then
            _preCapacityRatioQi = _
                (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
        End If


        '標準条件計算
        Me.CalculationST_Mini2fanb()

        ' At full 100 ratio and default temperatures, the standard result is the answer: ratios of
        ' 1 and the standard COP.
        If (_parent.CoolCapacityRatioIndoorAndOutdoorUnits = 100 AndAlso _
            _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB AndAlso _
            _parent.InsideTemperature.CoolWB = _defaultInsideTemperature.CoolWB) Then

            _inputRatio = 1
            _capacityRatio = 1
            _COP = _resultBase1.COP
            Return True
        End If

        '室内温度の違いによる補正
        Dim preCapacityRatio As Decimal = 0
        Dim preCapacityRatio2 As Decimal = 0
        Dim preInputRatio As Decimal = 0

        ' When the indoor WB differs from the default, a nested calculation is run first. Its
        ' capacity and input ratios are passed to both later passes, and they stay 0 if
        ' StartCalculation returns False.
        If _parent.InsideTemperature.CoolWB <> _defaultInsideTemperature.CoolWB Then
            '前計算
            Dim pac As New PACCalculation(_parent)
            ' The nested run fixes indoor WB at 19 and heating ratio at 0, so only the cooling
            ' side of that run contributes.
            pac.InsideTemperature.CoolWB = 19
            pac.CalculationMode = PACCalculation.PACCalculationModeKeys.Mini2fanb
            pac.HeatCapacityRatioIndoorAndOutdoorUnits = 0

            Try
                If pac.StartCalculation() Then
                    preCapacityRatio = pac.Cool.BeforeRevisionCapacityRatio
                    preCapacityRatio2 = pac.Cool._capacityRatio
                    preInputRatio = pac.Cool._inputRatio
                End If
            Catch ex As Exception
                ' Any exception from the nested run aborts the whole calculation with False, and
                ' the later passes do not run.
                Return False
            End Try
        End If


        '計算準備
        Me.CalculationPreparation_Mini2fanb()

        'ＯＵ温度35℃のパターンの計算(Ａ)
        Me.CalculationOutsideTemperature35_Mini2fanb(preCapacityRatio, preCapacityRatio2, preInputRatio)

        ' When the outside DB is the default, the 35°C pass already gives the final values, and
        ' the final pass is skipped.
        If _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB Then
            _inputRatio = _resultBase2.InputRatio
            _capacityRatio = _resultBase2.CapacityRatio
            _COP = _resultBase2.COP
            Return True
        End If

        '最終計算
        Me.CalculationFinal_Mini2fanb(preCapacityRatio, preCapacityRatio2, preInputRatio)

        ' These fields carry the outcome of the last pass that ran.
        _inputRatio = _result.InputRatio
        _capacityRatio = _result.CapacityRatio
        _COP = _result.COP

        Return True
    End Function

#End Region

#Region "１：標準条件計算メソッド - Mini2fanb"
    ''' <summary>
    ''' 標準条件計算(Mini2fanb)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculationST_Mini2fanb()

        '風量比
        _resultBase1.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)

        ' The sum is reset before accumulation because OutsideVolumeWindQuantity is additive
        ' across units.
        _resultBase1.OutsideVolumeWindQuantity = 0
        For Each outdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits
            '室外機風量
            Dim temp As Decimal
            temp = Formula_VolumeWindQuantity( _
                outdoorUnit.CoolFanRPM, _
                outdoorUnit.CoolFanCount, _
                outdoorUnit.HorsePower, _
                _parent.CalculationMode)

            ' A non-zero fan speed replaces the formula value with a linear fit per fan. For
            ' example, 800 rpm and 2 fans give (0.1026·800 − 9.208)·2 = 145.744.
            If outdoorUnit.CoolFanRPM <> 0 Then
                temp = (1026D * 0.0001D * outdoorUnit.CoolFanRPM - 9208D * 0.001D) * _
                        CDec(outdoorUnit.CoolFanCount)
            End If

            _resultBase1.OutsideVolumeWindQuantity += temp
        Next


        '室外機質量
        If _resultBase1.AirRatioCapacity <> 0 Then
            ' The standard mass airflow is the reference for the mass ratio and the cap used in
            ' the final pass.
            _resultBase1.OutsideMassQuantity = _
                _resultBase1.OutsideVolumeWindQuantity / _
                _resultBase1.AirRatioCapacity
        End If

        Dim highPressureSaturationTemperature As Decimal
        '高圧飽和温度1
        highPressureSaturationTemperature = _
            _defaultOutsideTemperature.CoolDB + _resultBase1.DeltaTc

        '高圧飽和温度（標準、Mini2fanb）
        _resultBase1.HighPressureSaturationTemperature = _
            Formula_HighPressureSaturationTemperature( _
            _parent.WholeOutdoorUnits.CoolHighPressure)

        '高低圧力差（標準、Mini2fanb）
        _resultBase1.DeltaTc = _
            _resultBase1.HighPressureSaturationTemperature - _
            _defaultOutsideTemperature.CoolDB

        '低圧飽和温度（標準、Mini2fanb）
        _resultBase1.LowPressureSaturationTemperature = _
            Formula_LowPressureSaturationTemperature( _
            _parent.WholeOutdoorUnits.CoolLowPressure)

        '低圧温度差（標準、Mini2fanb）
        _resultBase1.DeltaTe = _defaultInsideTemperature.CoolWB - _
            _resultBase1.LowPressureSaturationTemperature

        ' A zero DeltaTe leaves the ratio unset. The next lines rebuild HPST as default DB plus
        ' DeltaTc, which gives back the value derived from CoolHighPressure.
        If _resultBase1.DeltaTe <> 0 Then

            '⊿Tc/⊿Te
            _resultBase1.DeltaTcDivideDeltaTe = _resultBase1.DeltaTc / _resultBase1.DeltaTe
        End If

        '高圧飽和温度1
        _resultBase1.HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase1.DeltaTc


        '高圧飽和温度１
        highPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase1.DeltaTc

        '高圧圧力（標準、Mini2fanb）
        _resultBase1.HighPressure = _
            Formula_HighPressure(highPressureSaturationTemperature)

        '圧縮比（標準、Mini2fanb）
        _resultBase1.CompressionRatio = _
            (_resultBase1.HighPressure + 0.1D) / _
            (Formula_LowPressure(_resultBase1.LowPressureSaturationTemperature) + 0.1D)

        '圧縮機COP（標準、Mini2fanb）
        _resultBase1.CompCOP = _
            Formula_CompCOP(_resultBase1.CompressionRatio, _parent.CalculationMode)

        '圧縮機入力（標準、Mini2fanb）
        If _resultBase1.CompCOP <> 0 Then
            ' Standard compressor input is rated capacity divided by compressor COP. It remains at
            ' its prior value when the COP is zero.
            _resultBase1.CompInput = _
                _parent.WholeOutdoorUnits.CoolRatedCapacity / _
                _resultBase1.CompCOP
        End If


        '室外機ファン入力(KW)【Base1】
        _resultBase1.FanInput = 0
        ' Fan input uses each unit's rated cool fan speed, with the sum reset first.
        For Each outdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits
            Dim temp As Decimal
            temp = Formula_FanInput( _
            outdoorUnit.CoolFanRPM, _
            outdoorUnit.CoolFanCount, _
            outdoorUnit.HorsePower, _
            _parent.CalculationMode)

            _resultBase1.FanInput += temp
        Next


        '室外側入力（標準、Mini2fanb）
        _resultBase1.OutsideInput = _resultBase1.CompInput + _resultBase1.FanInput

        'COP（標準、Mini2Fanb）
        If _resultBase1.OutsideInput <> 0 Then
            ' The standard COP is rated capacity over total standard input, and it is returned
            ' unchanged on the all-default path.
            _resultBase1.COP = _
                _parent.WholeOutdoorUnits.CoolRatedCapacity / _
                _resultBase1.OutsideInput
        End If

    End Sub
#End Region

#Region "２－１：室内温度、室外温度35℃のパターンの計算準備 - Mini2fanb"

    ''' <summary>
    ''' 計算準備(Mini2fanb)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculationPreparation_Mini2fanb()

        ' The same indoor correction as in Calculation_Mini2fanb is recomputed here, with 4 as the
        ' zero point, before the pre-calculated values are built from it.
        If _defaultInsideTemperature.CoolWB - 4 <> 0 Then
            ' Qi and _forCalcCapacityRatio together scale the standard rise above 35. For example,
            ' HPST 50, Qi 1.2 and ratio 1.05 give 15·1.2·1.05 + 35 = 53.9. The ratio-2.1 pressure
            ' follows from preLowPressure; for example, 0.9 gives 2.1·1.0 − 0.1 = 2.0.
            _preCapacityRatioQi = _
                (_parent.InsideTemperature.CoolWB - 4) / _
                (_defaultInsideTemperature.CoolWB - 4)
        End If

        '前計算運転容量（前計算、計算条件）
        _preCapacity = _
            _parent.WholeOutdoorUnits.CoolRatedCapacity * _preCapacityRatioQi * _
            _forCalcCapacityRatio

        '前計算高圧温度（前計算、計算条件）
        _preHighPressureSaturationTemperature = _
            (_resultBase1.HighPressureSaturationTemperature - 35) * _preCapacityRatioQi * _
            _forCalcCapacityRatio + 35
        '前計算高圧圧力（前計算、計算条件）
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)

        '前計算低圧飽和温度（前計算、計算条件）
        _preLowPressureSaturationTemperature = _
            _parent.InsideTemperature.CoolWB - _
                (19 - _resultBase1.LowPressureSaturationTemperature) * _preCapacityRatioQi

        '前計算低圧圧力（前計算、計算条件）
        _preLowPressure = Formula_LowPressure(_preLowPressureSaturationTemperature)

        '室外側入力(前計算、計算条件)（★3～6回の計算で使用）
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatio

        '前計算圧縮機入力（前計算、計算条件）
        _preCompInput = _
            _preOutsideInput - _resultBase1.FanInput

        '圧縮比が2.1となる高圧
        _preHighPressure_Ratio2point1 = (2.1D) * (_preLowPressure + 0.1D) - 0.1D

    End Sub

#End Region

End Class
