Option Explicit On
Imports System.Math


''' <summary>
''' Performance calculation for one system of outdoor units. StartCalculation validates the
''' inputs, combines the units into WholeOutdoorUnits, runs the cooling and heating calculations
''' for each side with a load above 0, then applies mode-specific post-processing. Results are
''' read back through the Cool and Heat properties.
''' </summary>
Public Class PACCalculation
    ''' <summary>
    ''' Clear sets these six back to 0. The result properties below read their values from the cool
    ''' and heat calculators instead.
    ''' </summary>
    Private _coolInputRatio As Decimal = 0
    Private _coolCapacityRatio As Decimal = 0
    Private _coolCop As Decimal = 0
    Private _heatInputRatio As Decimal = 0
    Private _heatCapacityRatio As Decimal = 0
    Private _heatCop As Decimal = 0
    ''' <summary>
    ''' Held as a ratio, not a percentage, and replaced from the units on each run.
    ''' </summary>
    Private _piRatio As Decimal = 1.3
    ''' <summary>
    ''' StartCalculation stores the smallest heating Pi among the units here, divided by 100.
    ''' Nothing else in this class writes it except the PiRatioH setter and Clear.
    ''' </summary>
    Private _piRatioH As Decimal = 0
    ''' <summary>
    ''' Only the Uxp6vrf horsepower tables in StartCalculation write this. Clear does not reset it,
    ''' so a value from an earlier run stays when a later run hits no table entry. CompressionRatio
    ''' exposes it read-only.
    ''' </summary>
    Private _compressionRatio As Decimal = 0

    ''' <summary>
    ''' StartCalculation reads this at run time. It chooses the model tables, the post-processing
    ''' branch, the MaxPressure overrides and which revised ratio the capacity properties return.
    ''' Clear does not reset it.
    ''' </summary>
    Private _calculationMode As PACCalculationModeKeys = PACCalculationModeKeys.Normal

    ''' <summary>
    ''' AddOutdoorUnit appends here without checking for duplicates. The same unit object added
    ''' twice is counted twice in the horsepower sum, the rated capacities and the weighting.
    ''' </summary>
    Private _outdoorUnits As List(Of PACOutdoorUnit) = Nothing

    ''' <summary>
    ''' Rebuilt from the unit list at the start of each run. The Asia7c tables may then overwrite
    ''' its cooling rated capacity. AfterCalc_OldProducts reads its rated capacities when it
    ''' rebuilds a capped COP.
    ''' </summary>
    Private _wholeOutdoorUnits As PACOutdoorUnit = Nothing

    ''' <summary>
    ''' Load percentages: 100 means 100%, and 0 switches that side off.
    ''' </summary>
    Private _coolCapacityRatioIndoorAndOutdoorUnits As Decimal = 0
    ''' <summary>
    ''' Uses the same percentage scale as the cooling value. Both setters also derive the matching
    ''' condition field below.
    ''' </summary>
    Private _heatCapacityRatioIndoorAndOutdoorUnits As Decimal = 0

    ''' <summary>
    ''' The property setters replace these objects outright rather than copying values. A caller
    ''' that keeps a reference to the same Temperature therefore shares it with this calculation.
    ''' </summary>
    Private _outsideTemperature As Temperature = Nothing
    Private _insideTemperature As Temperature = Nothing

    ''' <summary>
    ''' StartCalculation does not reset this at its start; only Clear and the setter do. A code left
    ''' by an earlier failed run stays visible after a later successful run, and the catch blocks
    ''' keep it instead of writing OtherErrors.
    ''' </summary>
    Private _lastErrorCode As PACCalculationErrorCodes = PACCalculationErrorCodes.None

    ''' <summary>
    ''' Written by the capacity-ratio setters: the raw percentage capped at 130, with values above
    ''' 100 compressed. Clear leaves these as they were.
    ''' </summary>
    Private _coolCapacityRatioCondition As Decimal = 0
    Private _heatCapacityRatioCondition As Decimal = 0

    ''' <summary>
    ''' Both calculators hold a reference back to this instance, not a snapshot. They read its
    ''' units, temperatures and Pi values when their Calculation runs. Clear and InitClasses replace
    ''' them, which discards earlier results.
    ''' </summary>
    Private _cool As PACCoolCalculation = Nothing
    Private _heat As PACHeatCalculation = Nothing
    Private _stCalc As PACCalculation = Nothing
    'A2W Calc use Var.
    Private _floodTemperatureCoolWB As Decimal = 1000
    Private _floodTemperatureHeatDB As Decimal = 1000
    'R32Calc use Var.
    Private _defaultCompression As Decimal = 1.9
    ''' <summary>
    ''' Set only by AfterCalc_OldProducts, and only on the path where the scaled cooling ratio is
    ''' kept. It then refers to the reference calculation made at the capped temperatures.
    ''' </summary>
    Private _subCalc As PACCalculation = Nothing

    ''' <summary>
    ''' Only stored and returned through OriginalOutTemp. The copy constructor does not copy it, so
    ''' a copy starts with an empty Temperature here.
    ''' </summary>
    Private _originalOutTemp As Temperature = Nothing

    ''' <summary>
    ''' Gives callers the reference calculation kept by AfterCalc_OldProducts, so its Cool and Heat
    ''' results can be compared with this run's.
    ''' </summary>
    Public ReadOnly Property SubCalc() As PACCalculation
        Get
            Return _subCalc
        End Get
    End Property
    Public Sub New()
        ' After this call every object-typed field used by StartCalculation exists. The validation
        ' then only has to guard against setters that assign Nothing.
        InitClasses()
    End Sub
    ''' <summary>
    ''' Builds an independent copy. Each outdoor unit is cloned and the temperatures are copied
    ''' value by value, so changing the copy's temperatures leaves the source untouched.
    ''' </summary>
    Public Sub New(ByVal calc As PACCalculation)
        ' Creates fresh Temperature objects first. The value copies below then fill this copy's
        ' own objects, so no Temperature is shared with calc.
        InitClasses()
        ' The list is rebuilt with cloned units, so the copy and calc hold different
        ' PACOutdoorUnit objects. Units added to calc later do not appear in the copy.
        For Each unit As PACOutdoorUnit In calc.OutdoorUnits
            Dim cloneUnit = New PACOutdoorUnit(unit)
            _outdoorUnits.Add(cloneUnit)
        Next

        _outsideTemperature.CoolDB = calc.OutsideTemperature.CoolDB
        _outsideTemperature.CoolWB = calc.OutsideTemperature.CoolWB
        _outsideTemperature.HeatDB = calc.OutsideTemperature.HeatDB
        _outsideTemperature.HeatWB = calc.OutsideTemperature.HeatWB
        _insideTemperature.CoolDB = calc.InsideTemperature.CoolDB
        _insideTemperature.CoolWB = calc.InsideTemperature.CoolWB
        _insideTemperature.HeatDB = calc.InsideTemperature.HeatDB
        _insideTemperature.HeatWB = calc.InsideTemperature.HeatWB

        ' Fields are assigned directly rather than through the properties. The copy's ratio
        ' condition values are therefore not recomputed and stay 0. Calculation mode, Pi
        ' values, flood temperatures and error code are not copied either.
        _coolCapacityRatioIndoorAndOutdoorUnits = calc.CoolCapacityRatioIndoorAndOutdoorUnits
        _heatCapacityRatioIndoorAndOutdoorUnits = calc.HeatCapacityRatioIndoorAndOutdoorUnits
    End Sub

    ''' <summary>
    ''' Every object-typed field is non-null after construction. The cool and heat calculators
    ''' receive this instance, not a copy.
    ''' </summary>
    Private Sub InitClasses()
        ' Called only from the constructors. Calling it later would drop all registered units,
        ' temperatures and results, because every object is replaced.
        _outdoorUnits = New List(Of PACOutdoorUnit)
        _outsideTemperature = New Temperature()
        _insideTemperature = New Temperature()
        _wholeOutdoorUnits = New PACOutdoorUnit()
        ' Me is passed so the calculators see later changes to this instance's inputs. A mode or
        ' Pi value set after construction is what they read when a run starts.
        _cool = New PACCoolCalculation(Me)
        _heat = New PACHeatCalculation(Me)
        _originalOutTemp = New Temperature()
    End Sub

    '**試験計算用
    Public ReadOnly Property StCalc() As PACCalculation
        Get
            Return _stCalc
        End Get
    End Property

    ''' <summary>
    ''' The unit is stored by reference. Changes made to that object after this call affect the next
    ''' StartCalculation.
    ''' </summary>
    Public Sub AddOutdoorUnit(ByVal outdoorUnit As PACOutdoorUnit)
        _outdoorUnits.Add(outdoorUnit)
    End Sub

    ''' <summary>
    ''' Resets the units, results and error code, and recreates the aggregate and the cool and
    ''' heat calculators. Temperatures, capacity ratios, mode and flood temperatures are kept.
    ''' StartCalculation replaces the Pi value set here whenever it passes its input checks.
    ''' </summary>
    Public Sub Clear()
        ' Only the unit list is emptied. The list object itself is kept, so references obtained
        ' from OutdoorUnits stay valid and see it empty.
        _outdoorUnits.Clear()
        _coolInputRatio = 0
        _coolCapacityRatio = 0
        _coolCop = 0
        _heatInputRatio = 0
        _heatCapacityRatio = 0
        _heatCop = 0
        _lastErrorCode = PACCalculationErrorCodes.None
        _piRatio = 130
        _piRatioH = 0

        ' The aggregate is replaced rather than zeroed. The next StartCalculation recomputes it
        ' from the units in any case.
        _wholeOutdoorUnits = New PACOutdoorUnit
        ' New calculators mean Cool, Heat and every result property read fresh, empty results
        ' until the next run.
        _cool = New PACCoolCalculation(Me)
        _heat = New PACHeatCalculation(Me)
    End Sub

    ''' <summary>
    ''' 1000 marks a flood temperature as unset. An unset side leaves the inside temperature as
    ''' the caller gave it.
    ''' </summary>
    Private Sub ConvertFloodToTemperatureA2W()
        If _floodTemperatureCoolWB <> 1000 Then
            ' Two linear pieces split at 20. For example, 18 gives about 19.0 and 20 gives
            ' 19.5.
            If _floodTemperatureCoolWB >= 20 Then
                ' For example, 24 gives 0.25 * 24 + 14.5 = 20.5.
                _insideTemperature.CoolWB = 0.25D * _floodTemperatureCoolWB + 14.5D
            Else
                ' For example, 10 gives 0.4545 * 10 + 10.818, about 15.36.
                _insideTemperature.CoolWB = 0.4545D * _floodTemperatureCoolWB + 10.818D
            End If
        End If
        If _floodTemperatureHeatDB <> 1000 Then
            ' Heating dry bulb sits 15 below the flood temperature, so 35 gives 20.
            _insideTemperature.HeatDB = _floodTemperatureHeatDB - 15
        End If
    End Sub
    ''' <summary>
    ''' 計算開始。変数の内容から計算を開始する。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function StartCalculation() As Boolean
        ' Each early exit below returns this False. Only the post-processing Select at the end of
        ' the Try can set it to True.
        Dim success As Boolean = False
        ' This is checked first, so an empty unit list reports code 100 even when the temperatures
        ' or loads are also missing.
        If _outdoorUnits.Count = 0 Then
            _lastErrorCode = PACCalculationErrorCodes.OutdoorUnit_NotRegistered
            Return success
        End If

        ' The temperature setters accept Nothing, so both objects are checked before IsEmpty
        ' is read.
        If _outsideTemperature Is Nothing Or _insideTemperature Is Nothing Then
            _lastErrorCode = PACCalculationErrorCodes.TemperatureSettings_NotRegisterd
            Return success
        End If
        ' Or evaluates both operands. This relies on the Nothing test above having already
        ' returned for a missing object.
        If _outsideTemperature.IsEmpty Or _insideTemperature.IsEmpty Then
            _lastErrorCode = PACCalculationErrorCodes.TemperatureSettings_NotRegisterd
            Return success
        End If

        ' Runs after the emptiness check, so the inside temperatures must already be set even
        ' in A2W mode. The converted values then overwrite them.
        If CalculationMode = PACCalculationModeKeys.A2W6N3Way Then
            Call ConvertFloodToTemperatureA2W()
        End If

        ' At least one side must be nonzero. Each side below runs only when its ratio is above
        ' 0, so a negative value passes here but calculates nothing.
        If _coolCapacityRatioIndoorAndOutdoorUnits = 0 AndAlso _heatCapacityRatioIndoorAndOutdoorUnits = 0 Then
            ' Reached only when both loads are exactly 0. The error code is set before any table
            ' or calculator runs, so earlier results stay in Cool and Heat.
            _lastErrorCode = PACCalculationErrorCodes.CapacityRatio_NotRegisterd
            Return success
        End If

        '定格Piの最小をセットする。
        Dim piRatioMin As Decimal = Decimal.MaxValue
        ' Both minima start at Decimal.MaxValue, so the first unit always replaces them. The list
        ' is known to be non-empty by this point.
        Dim piRatioHMin As Decimal = Decimal.MaxValue

        ' The smallest rated Pi among the units sets the value for the whole system. For example,
        ' units at 130 and 120 give 120, which becomes 1.2 after the division below.
        For Each outUnit As PACOutdoorUnit In _outdoorUnits
            If outUnit.PiRatio < piRatioMin Then
                piRatioMin = outUnit.PiRatio
            End If
            If outUnit.PiRatioH < piRatioHMin Then
                piRatioHMin = outUnit.PiRatioH
            End If
        Next
        ' Maps a MaxValue minimum to 0, which the PiRatioH getter treats as no heating Pi given.
        If piRatioHMin = Decimal.MaxValue Then
            piRatioHMin = 0
        End If
        ' Unit values are percentages, so dividing by 100 gives the ratio form: 130 becomes 1.3.
        ' Any value set through PiRatio before the run is overwritten here.
        _piRatio = piRatioMin / 100
        ' A minimum of 0 leaves _piRatioH at 0, and PiRatioH then returns the cooling value.
        _piRatioH = piRatioHMin / 100

        ' Aggregation, the tables, both calculators and post-processing all sit inside this Try.
        ' An exception from any of them becomes a False return with an error code instead of
        ' propagating to the caller.
        Try
            ' This must run before the model tables below. It resets and re-sums
            ' CoolRatedCapacity on the aggregate, which would erase a rated capacity the table
            ' had just written.
            Call CalculationOutdoorUnitsTotalAndWeightedAverage()
            ' StCalc reads Nothing after any run that gets this far.
            _stCalc = Nothing
            ' Cooling side. Model tables keyed on total horsepower run first, then the cooling
            ' calculator.
            If _coolCapacityRatioIndoorAndOutdoorUnits > 0 Then
                Select Case CalculationMode
                    Case PACCalculationModeKeys.Asia7c2wayHE, PACCalculationModeKeys.Asia7c2waySS, PACCalculationModeKeys.Uxp6vrf
                        ' The key is the summed horsepower of all units, matched exactly
                        ' against whole even numbers. A total such as 9 or 8.5 falls to Case
                        ' Else.
                        Dim odsKw As Decimal = 0
                        ' Sums the raw unit list rather than reading the aggregate's HorsePower.
                        ' The two hold the same total after the aggregation above.
                        For Each unit As PACOutdoorUnit In _outdoorUnits
                            odsKw += unit.HorsePower
                        Next
                        ' Both Asia7c modes override Pi and may override the rated capacity.
                        ' Uxp6vrf sets only the compression ratio.
                        Select Case CalculationMode
                            'Cシリーズの定格Piの値をセットする
                            Case PACCalculationModeKeys.Asia7c2wayHE
                                ' For example, units of 8 and 16 HP total 24. That gives Pi 1.28
                                ' and a rated capacity of 68.0 in place of the units' own sum.
                                Select Case odsKw
                                    Case 8
                                        ' Table values replace both the Pi minimum taken from
                                        ' the units and the summed rated capacity. Case Else
                                        ' sets only Pi, so the unit sum stays as the rated
                                        ' capacity.
                                        _piRatio = 1.5
                                        _wholeOutdoorUnits.CoolRatedCapacity = 22.4
                                    Case 10
                                        _piRatio = 1.5
                                        _wholeOutdoorUnits.CoolRatedCapacity = 28.0
                                    Case 12
                                        _piRatio = 1.28
                                        _wholeOutdoorUnits.CoolRatedCapacity = 33.5
                                    Case 14
                                        _piRatio = 1.5
                                        _wholeOutdoorUnits.CoolRatedCapacity = 40.0
                                    Case 16
                                        _piRatio = 1.5
                                        _wholeOutdoorUnits.CoolRatedCapacity = 45.0
                                    Case 18
                                        _piRatio = 1.5
                                        _wholeOutdoorUnits.CoolRatedCapacity = 50.0
                                    Case 20
                                        _piRatio = 1.5
                                        _wholeOutdoorUnits.CoolRatedCapacity = 56.0
                                    Case 22
                                        _piRatio = 1.38
                                        _wholeOutdoorUnits.CoolRatedCapacity = 61.5
                                    Case 24
                                        _piRatio = 1.28
                                        _wholeOutdoorUnits.CoolRatedCapacity = 68.0
                                    Case 26
                                        _piRatio = 1.5
                                        _wholeOutdoorUnits.CoolRatedCapacity = 73.0
                                    Case 28
                                        _piRatio = 1.41
                                        _wholeOutdoorUnits.CoolRatedCapacity = 78.5
                                    Case 30
                                        _piRatio = 1.5
                                        _wholeOutdoorUnits.CoolRatedCapacity = 85.0
                                    Case 32
                                        _piRatio = 1.5
                                        _wholeOutdoorUnits.CoolRatedCapacity = 90.0
                                    Case 34
                                        _piRatio = 1.35
                                        _wholeOutdoorUnits.CoolRatedCapacity = 96.0
                                    Case 36
                                        _piRatio = 1.28
                                        _wholeOutdoorUnits.CoolRatedCapacity = 101.0
                                    Case 38
                                        _piRatio = 1.43
                                        _wholeOutdoorUnits.CoolRatedCapacity = 107.0
                                    Case 40
                                        _piRatio = 1.37
                                        _wholeOutdoorUnits.CoolRatedCapacity = 113.0
                                    Case 42
                                        _piRatio = 1.5
                                        _wholeOutdoorUnits.CoolRatedCapacity = 118.0
                                    Case 44
                                        _piRatio = 1.44
                                        _wholeOutdoorUnits.CoolRatedCapacity = 124.0
                                    Case 46
                                        _piRatio = 1.5
                                        _wholeOutdoorUnits.CoolRatedCapacity = 130.0
                                    Case 48
                                        _piRatio = 1.5
                                        _wholeOutdoorUnits.CoolRatedCapacity = 135.0
                                    Case 50
                                        _piRatio = 1.4
                                        _wholeOutdoorUnits.CoolRatedCapacity = 140.0
                                    Case 52
                                        _piRatio = 1.35
                                        _wholeOutdoorUnits.CoolRatedCapacity = 145.0
                                    Case 54
                                        _piRatio = 1.45
                                        _wholeOutdoorUnits.CoolRatedCapacity = 151.0
                                    Case 56
                                        _piRatio = 1.41
                                        _wholeOutdoorUnits.CoolRatedCapacity = 156.0
                                    Case 58
                                        _piRatio = 1.5
                                        _wholeOutdoorUnits.CoolRatedCapacity = 162.0
                                    Case 60
                                        _piRatio = 1.46
                                        _wholeOutdoorUnits.CoolRatedCapacity = 168.0
                                    Case 62
                                        _piRatio = 1.5
                                        _wholeOutdoorUnits.CoolRatedCapacity = 174.0
                                    Case 64
                                        _piRatio = 1.5
                                        _wholeOutdoorUnits.CoolRatedCapacity = 180.0
                                    Case Else
                                        _piRatio = 1.5
                                End Select
                            Case PACCalculationModeKeys.Asia7c2waySS
                                ' This table runs to 96 HP, further than the HE table, which stops
                                ' at 64. A total of 66 gets Pi 1.2 and capacity 185.0 here, while
                                ' in HE mode it falls to Case Else.
                                Select Case odsKw
                                    Case 8
                                        _piRatio = 1.5
                                        _wholeOutdoorUnits.CoolRatedCapacity = 22.4
                                    Case 10
                                        _piRatio = 1.5
                                        _wholeOutdoorUnits.CoolRatedCapacity = 28.0
                                    Case 12
                                        _piRatio = 1.28
                                        _wholeOutdoorUnits.CoolRatedCapacity = 33.5
                                    Case 14
                                        _piRatio = 1.5
                                        _wholeOutdoorUnits.CoolRatedCapacity = 40.0
                                    Case 16
                                        _piRatio = 1.5
                                        _wholeOutdoorUnits.CoolRatedCapacity = 45.0
                                    Case 18
                                        _piRatio = 1.39
                                        _wholeOutdoorUnits.CoolRatedCapacity = 50.0
                                    Case 20
                                        _piRatio = 1.5
                                        _wholeOutdoorUnits.CoolRatedCapacity = 56.0
                                    Case 22
                                        _piRatio = 1.31
                                        _wholeOutdoorUnits.CoolRatedCapacity = 61.5
                                    Case 24
                                        _piRatio = 1.13
                                        _wholeOutdoorUnits.CoolRatedCapacity = 68.0
                                    Case 26
                                        _piRatio = 1.43
                                        _wholeOutdoorUnits.CoolRatedCapacity = 73.0
                                    Case 28
                                        _piRatio = 1.43
                                        _wholeOutdoorUnits.CoolRatedCapacity = 78.5
                                    Case 30
                                        _piRatio = 1.35
                                        _wholeOutdoorUnits.CoolRatedCapacity = 85.0
                                    Case 32
                                        _piRatio = 1.22
                                        _wholeOutdoorUnits.CoolRatedCapacity = 90.0
                                    Case 34
                                        _piRatio = 1.24
                                        _wholeOutdoorUnits.CoolRatedCapacity = 96.0
                                    Case 36
                                        _piRatio = 1.18
                                        _wholeOutdoorUnits.CoolRatedCapacity = 101.0
                                    Case 38
                                        _piRatio = 1.26
                                        _wholeOutdoorUnits.CoolRatedCapacity = 107.0
                                    Case 40
                                        _piRatio = 1.28
                                        _wholeOutdoorUnits.CoolRatedCapacity = 113.0
                                    Case 42
                                        _piRatio = 1.24
                                        _wholeOutdoorUnits.CoolRatedCapacity = 118.0
                                    Case 44
                                        _piRatio = 1.3
                                        _wholeOutdoorUnits.CoolRatedCapacity = 124.0
                                    Case 46
                                        _piRatio = 1.21
                                        _wholeOutdoorUnits.CoolRatedCapacity = 130.0
                                    Case 48
                                        _piRatio = 1.13
                                        _wholeOutdoorUnits.CoolRatedCapacity = 135.0
                                    Case 50
                                        _piRatio = 1.28
                                        _wholeOutdoorUnits.CoolRatedCapacity = 140.0
                                    Case 52
                                        _piRatio = 1.29
                                        _wholeOutdoorUnits.CoolRatedCapacity = 145.0
                                    Case 54
                                        _piRatio = 1.25
                                        _wholeOutdoorUnits.CoolRatedCapacity = 151.0
                                    Case 56
                                        _piRatio = 1.18
                                        _wholeOutdoorUnits.CoolRatedCapacity = 156.0
                                    Case 58
                                        _piRatio = 1.19
                                        _wholeOutdoorUnits.CoolRatedCapacity = 162.0
                                    Case 60
                                        _piRatio = 1.16
                                        _wholeOutdoorUnits.CoolRatedCapacity = 168.0
                                    Case 62
                                        _piRatio = 1.21
                                        _wholeOutdoorUnits.CoolRatedCapacity = 174.0
                                    Case 64
                                        _piRatio = 1.22
                                        _wholeOutdoorUnits.CoolRatedCapacity = 180.0
                                    Case 66
                                        _piRatio = 1.2
                                        _wholeOutdoorUnits.CoolRatedCapacity = 185.0
                                    Case 68
                                        _piRatio = 1.24
                                        _wholeOutdoorUnits.CoolRatedCapacity = 190.0
                                    Case 70
                                        _piRatio = 1.18
                                        _wholeOutdoorUnits.CoolRatedCapacity = 196.0
                                    Case 72
                                        _piRatio = 1.13
                                        _wholeOutdoorUnits.CoolRatedCapacity = 202.0
                                    Case 74
                                        _piRatio = 1.23
                                        _wholeOutdoorUnits.CoolRatedCapacity = 208.0
                                    Case 76
                                        _piRatio = 1.24
                                        _wholeOutdoorUnits.CoolRatedCapacity = 213.0
                                    Case 78
                                        _piRatio = 1.21
                                        _wholeOutdoorUnits.CoolRatedCapacity = 219.0
                                    Case 80
                                        _piRatio = 1.16
                                        _wholeOutdoorUnits.CoolRatedCapacity = 224.0
                                    Case 82
                                        _piRatio = 1.17
                                        _wholeOutdoorUnits.CoolRatedCapacity = 232.0
                                    Case 84
                                        _piRatio = 1.15
                                        _wholeOutdoorUnits.CoolRatedCapacity = 238.0
                                    Case 86
                                        _piRatio = 1.19
                                        _wholeOutdoorUnits.CoolRatedCapacity = 244.0
                                    Case 88
                                        _piRatio = 1.19
                                        _wholeOutdoorUnits.CoolRatedCapacity = 249.0
                                    Case 90
                                        _piRatio = 1.18
                                        _wholeOutdoorUnits.CoolRatedCapacity = 254.0
                                    Case 92
                                        _piRatio = 1.21
                                        _wholeOutdoorUnits.CoolRatedCapacity = 260.0
                                    Case 94
                                        _piRatio = 1.17
                                        _wholeOutdoorUnits.CoolRatedCapacity = 266.0
                                    Case 96
                                        _piRatio = 1.13
                                        _wholeOutdoorUnits.CoolRatedCapacity = 272.0
                                    Case Else
                                        _piRatio = 1.5
                                End Select
                            ' Unlike the Asia7c tables, this one leaves Pi and the rated capacity
                            ' as taken from the units.
                            Case PACCalculationModeKeys.Uxp6vrf
                                ' A total with no entry leaves _compressionRatio at whatever
                                ' it held before, which is 0 on a fresh instance.
                                Select Case odsKw
                                    Case 8
                                        _compressionRatio = 1.951
                                    Case 10
                                        _compressionRatio = 2.055
                                    Case 12
                                        _compressionRatio = 1.679
                                    Case 14
                                        _compressionRatio = 1.476
                                    Case 16
                                        _compressionRatio = 1.618
                                    Case 18
                                        _compressionRatio = 2.009
                                    Case 20
                                        _compressionRatio = 1.788
                                    Case 22
                                        _compressionRatio = 1.85
                                    Case 24
                                        _compressionRatio = 1.679
                                    Case 26
                                        _compressionRatio = 1.57
                                    Case 28
                                        _compressionRatio = 1.644
                                    Case 30
                                        _compressionRatio = 1.552
                                    Case 32
                                        _compressionRatio = 1.618
                                    Case 34
                                        _compressionRatio = 1.79
                                    Case 36
                                        _compressionRatio = 1.679
                                    Case 38
                                        _compressionRatio = 1.604
                                    Case 40
                                        _compressionRatio = 1.655
                                    Case 42
                                        _compressionRatio = 1.588
                                    Case 44
                                        _compressionRatio = 1.635
                                    Case 46
                                        _compressionRatio = 1.575
                                    Case 48
                                        _compressionRatio = 1.618
                                End Select
                        End Select
                End Select

                ' Runs after the table so the cooling calculation sees the overridden Pi,
                ' rated capacity and compression ratio.
                Call _cool.Calculation()
            End If

            ' Heating side. Only Uxp6vrf has a table, so every other mode runs the heating
            ' calculator with the Pi values taken from the units.
            If _heatCapacityRatioIndoorAndOutdoorUnits > 0 Then
                Select Case CalculationMode
                    ' This repeats the cooling table for Uxp6vrf with identical values, so
                    ' CompressionRatio is the same whichever side ran. Both copies must be
                    ' edited together.
                    Case PACCalculationModeKeys.Uxp6vrf
                        Dim odsKw As Decimal = 0
                        For Each unit As PACOutdoorUnit In _outdoorUnits
                            odsKw += unit.HorsePower
                        Next

                        ' This re-tests the mode the outer Select has already matched, so it
                        ' always takes the Uxp6vrf branch.
                        Select Case CalculationMode
                            Case PACCalculationModeKeys.Uxp6vrf
                                Select Case odsKw
                                    Case 8
                                        _compressionRatio = 1.951
                                    Case 10
                                        _compressionRatio = 2.055
                                    Case 12
                                        _compressionRatio = 1.679
                                    Case 14
                                        _compressionRatio = 1.476
                                    Case 16
                                        _compressionRatio = 1.618
                                    Case 18
                                        _compressionRatio = 2.009
                                    Case 20
                                        _compressionRatio = 1.788
                                    Case 22
                                        _compressionRatio = 1.85
                                    Case 24
                                        _compressionRatio = 1.679
                                    Case 26
                                        _compressionRatio = 1.57
                                    Case 28
                                        _compressionRatio = 1.644
                                    Case 30
                                        _compressionRatio = 1.552
                                    Case 32
                                        _compressionRatio = 1.618
                                    Case 34
                                        _compressionRatio = 1.79
                                    Case 36
                                        _compressionRatio = 1.679
                                    Case 38
                                        _compressionRatio = 1.604
                                    Case 40
                                        _compressionRatio = 1.655
                                    Case 42
                                        _compressionRatio = 1.588
                                    Case 44
                                        _compressionRatio = 1.635
                                    Case 46
                                        _compressionRatio = 1.575
                                    Case 48
                                        _compressionRatio = 1.618
                                End Select
                        End Select
                End Select
                ' Runs after the cooling side. When no heating Pi was given, PiRatioH returns the
                ' cooling Pi, including any value the Asia7c cooling table just set.
                Call _heat.Calculation()
            End If

            ' The listed modes take the sub-calculations' results as they are. A2W6N3Way adds
            ' an input-ratio correction. Every other mode goes through AfterCalc_OldProducts,
            ' which may run a second calculation.
            Select Case _calculationMode
                ' The table-driven modes Asia7c2wayHE, Asia7c2waySS and Uxp6vrf are all in this
                ' list. Their runs are never capped by a reference calculation.
                Case PACCalculationModeKeys.Oce7b2way,
                        PACCalculationModeKeys.Oce7capa2way,
                        PACCalculationModeKeys.Mini2fanb,
                        PACCalculationModeKeys.Eu7b2way,
                        PACCalculationModeKeys.Eu7capa2way,
                        PACCalculationModeKeys.KanF2way,
                        PACCalculationModeKeys.G1fanb,
                        PACCalculationModeKeys.Eu7b3way,
                        PACCalculationModeKeys.Eu7capa3way,
                        PACCalculationModeKeys.R32mini,
                        PACCalculationModeKeys.Ux5vrf,
                        PACCalculationModeKeys.Uxpr5vrf,
                        PACCalculationModeKeys.Ulr5vrf,
                        PACCalculationModeKeys.Uxpr5yvrf,
                        PACCalculationModeKeys.Asia7b2way,
                        PACCalculationModeKeys.Asia7c2wayHE,
                        PACCalculationModeKeys.Asia7c2waySS,
                        PACCalculationModeKeys.Uxkr5vrf,
                        PACCalculationModeKeys.Ux6vrf,
                        PACCalculationModeKeys.Mz1bvrf,
                        PACCalculationModeKeys.R32UL6mini,
                        PACCalculationModeKeys.Uxp6vrf

                    ' These modes report success even when one side was skipped because its load
                    ' was 0 or negative.
                    success = True
                ' Inside temperatures for this mode were already converted from the flood
                ' temperatures before the calculators ran.
                Case PACCalculationModeKeys.A2W6N3Way
                    Call AfterCalc_A2W6N3Way()
                    success = True
                ' Of the named modes, Normal, Renewal, MiniVRF, Nor6N3way, Ren6N3way and NorF2way
                ' reach this branch. So does any integer cast to the enum that matches no member.
                Case Else
                    ' Returns False when the reference calculation fails or throws. In both cases
                    ' this run's own results stay in Cool and Heat.
                    success = AfterCalc_OldProducts()

            End Select

        Catch ex As Exception
            ' Keeps a more specific code already recorded; OtherErrors is used only when none
            ' was set.
            If _lastErrorCode = PACCalculationErrorCodes.None Then
                _lastErrorCode = PACCalculationErrorCodes.OtherErrors
            End If
            success = False

        End Try
        Return success
    End Function

    ''' <summary>
    ''' Rated capacities and circulations are plain sums. Pressures and surplus energy are
    ''' horsepower-weighted averages. For example, 8 HP at 3.0 and 12 HP at 3.5 gives (24 + 42)
    ''' / 20 = 3.3. A single unit is copied with weight 1.
    ''' </summary>
    Private Sub CalculationOutdoorUnitsTotalAndWeightedAverage()

        ' Every summed field is zeroed first so repeated runs do not accumulate. Fields not listed
        ' here keep whatever the aggregate already held.
        _wholeOutdoorUnits.HorsePower = 0
        _wholeOutdoorUnits.CoolRatedCapacity = 0
        _wholeOutdoorUnits.CoolHighPressure = 0
        _wholeOutdoorUnits.CoolLowPressure = 0
        _wholeOutdoorUnits.HeatRatedCapacity = 0
        _wholeOutdoorUnits.HeatHighPressure = 0
        _wholeOutdoorUnits.HeatLowPressure = 0
        _wholeOutdoorUnits.ToRatedCapacitySurplusEnergy = 0
        _wholeOutdoorUnits.RatedCirculation = 0
        _wholeOutdoorUnits.MaxCirculation = 0

        For Each unit As PACOutdoorUnit In _outdoorUnits
            Dim weightValue As Decimal = 0
            ' Horsepower is always summed as is. Only the weight used for the averaged fields
            ' switches to 1 for a single unit.
            _wholeOutdoorUnits.HorsePower += unit.HorsePower
            ' With one unit, a horsepower of 0 would zero the weighted values, so its own
            ' values are taken directly.
            If _outdoorUnits.Count = 1 Then
                weightValue = 1.0
            Else
                weightValue = unit.HorsePower
            End If

            ' Rated capacities add directly, so two units rated 22.4 give 44.8.
            _wholeOutdoorUnits.CoolRatedCapacity += unit.CoolRatedCapacity
            _wholeOutdoorUnits.CoolHighPressure += unit.CoolHighPressure * weightValue
            _wholeOutdoorUnits.CoolLowPressure += unit.CoolLowPressure * weightValue
            _wholeOutdoorUnits.HeatRatedCapacity += unit.HeatRatedCapacity
            _wholeOutdoorUnits.HeatHighPressure += unit.HeatHighPressure * weightValue
            _wholeOutdoorUnits.HeatLowPressure += unit.HeatLowPressure * weightValue
            _wholeOutdoorUnits.ToRatedCapacitySurplusEnergy += unit.ToRatedCapacitySurplusEnergy * weightValue
            ' Circulations are plain sums like the rated capacities and are not divided
            ' afterwards.
            _wholeOutdoorUnits.RatedCirculation += unit.RatedCirculation
            _wholeOutdoorUnits.MaxCirculation += unit.MaxCirculation
        Next

        ' With one unit the weight was 1, so dividing by its horsepower would wrongly scale its
        ' values.
        If _outdoorUnits.Count > 1 Then
            ' Several units that all report 0 HP have all weights at zero, so the averaged
            ' fields stay 0 instead of dividing by zero.
            If _wholeOutdoorUnits.HorsePower > 0 Then
                ' Turns the horsepower-weighted sum into an average. Because the weights and the
                ' divisor come from the same HorsePower values, the result always lies between the
                ' smallest and largest unit values.
                _wholeOutdoorUnits.CoolHighPressure /= _wholeOutdoorUnits.HorsePower
                _wholeOutdoorUnits.CoolLowPressure /= _wholeOutdoorUnits.HorsePower
                _wholeOutdoorUnits.HeatHighPressure /= _wholeOutdoorUnits.HorsePower
                _wholeOutdoorUnits.HeatLowPressure /= _wholeOutdoorUnits.HorsePower
                _wholeOutdoorUnits.ToRatedCapacitySurplusEnergy /= _wholeOutdoorUnits.HorsePower
            End If
        End If

    End Sub

    ''' <summary>
    ''' Corrects the input ratio at part load and stores it in Result_ReviceInputRatio;
    ''' Result_InputRatio itself is not changed. The ^ operator works in Double, so those terms
    ''' pass through Double before returning to Decimal.
    ''' </summary>
    Private Sub AfterCalc_A2W6N3Way()
        ' Only a loaded side is corrected. A side at 0 leaves its calculator's
        ' Result_ReviceInputRatio untouched.
        If _coolCapacityRatioIndoorAndOutdoorUnits > 0 Then
            ' Starts as the uncorrected ratio, so cooling loads of 74.9% and above are stored
            ' unchanged.
            Dim reviceInputRatio As Decimal = _cool.Result_InputRatio
            ' Converts the percentage to a fraction, so 50 becomes 0.5. The Select below still
            ' tests the percentage.
            Dim temp_coolCapacityRatio As Decimal = _coolCapacityRatioIndoorAndOutdoorUnits / 100
            Select Case _coolCapacityRatioIndoorAndOutdoorUnits
                ' Below 74.9% cooling load. For example, at 50% the factor is 0.9906 * 0.25 -
                ' 0.0255 * 0.5 + 0.6348 = 0.8697.
                Case < 74.9D
                    reviceInputRatio = _cool.Result_InputRatio * (0.9906 * temp_coolCapacityRatio ^ 2 - 0.0255D * temp_coolCapacityRatio + 0.6348)
            End Select
            ' Stored in its own field, so the raw and corrected cooling ratios can both be read
            ' after the run.
            _cool.Result_ReviceInputRatio = reviceInputRatio
        End If
        If _heatCapacityRatioIndoorAndOutdoorUnits > 0 Then
            ' Starts uncorrected, which is the value kept when none of the bands below matches.
            Dim reviceInputRatio As Decimal = _heat.Result_InputRatio
            Dim temp_heatCapacityRatio As Decimal = _heatCapacityRatioIndoorAndOutdoorUnits / 100
            ' The Case tests are checked in order and the first match wins, so each band runs from
            ' the previous limit up to its own. For example, 40 fails the test against 30.1 and
            ' takes the line for 51.8.
            Select Case _heatCapacityRatioIndoorAndOutdoorUnits
                ' Heating factor by band: 30% gives 0.941, 50% gives 1.137, 60% gives about
                ' 1.155, and 80% gives about 1.091. Loads of 100% and above are left
                ' uncorrected.
                Case < 30.1D
                    ' At 20% the factor is 4.578 * 0.2 - 0.4324 = 0.4832.
                    reviceInputRatio = _heat.Result_InputRatio * (4.578D * temp_heatCapacityRatio - 0.4324D)
                Case < 51.8D
                    ' At 40% the factor is 0.9687 * 0.4 + 0.6527, about 1.040.
                    reviceInputRatio = _heat.Result_InputRatio * (0.9687D * temp_heatCapacityRatio + 0.6527D)
                Case < 66.7D
                    reviceInputRatio = _heat.Result_InputRatio * (-0.7551 * temp_heatCapacityRatio ^ 2 + 0.9153D * temp_heatCapacityRatio + 0.8774)
                Case < 100
                    ' At 90% the factor is about 1.046. At 100% it is exactly 1.0, so this band
                    ' meets the uncorrected range without a jump.
                    reviceInputRatio = _heat.Result_InputRatio * (-0.4564D * temp_heatCapacityRatio + 1.4564D)
            End Select
            ' The heating input ratio itself is not touched, so HeatInputRatio still returns the
            ' raw value.
            _heat.Result_ReviceInputRatio = reviceInputRatio
        End If
    End Sub

    ''' <summary>
    ''' Runs only when a side is loaded above 100% and its indoor temperature is past the
    ''' reference (cooling wet bulb below 19, heating dry bulb above 20). VB's And binds tighter
    ''' than Or, so the test reads (cool over 100 And CoolWB &lt; 19) Or (heat over 100 And
    ''' HeatDB &gt; 20). A second calculation at the reference temperatures then caps the scaled
    ''' result.
    ''' </summary>
    Private Function AfterCalc_OldProducts() As Boolean
        ' Stays Nothing unless the trigger test passes. Every branch that reads it sits inside
        ' that test.
        Dim subCalc As PACCalculation = Nothing
        ' True when no reference calculation is needed.
        Dim success As Boolean = True
        If (_coolCapacityRatioIndoorAndOutdoorUnits > 100) And (_insideTemperature.CoolWB < 19) _
            Or (_heatCapacityRatioIndoorAndOutdoorUnits > 100) And (_insideTemperature.HeatDB > 20) Then
            ' The copy gets both reference temperatures, even when only one side triggered.
            ' With CoolWB exactly 19 and HeatDB exactly 20, the copy's own test is false, so
            ' it never starts a further nested calculation.
            subCalc = New PACCalculation(Me)
            subCalc.InsideTemperature.CoolWB = 19.0
            subCalc.InsideTemperature.HeatDB = 20.0
            ' Set explicitly because the copy constructor does not carry the mode. Without this
            ' line the copy would run in Normal mode.
            subCalc.CalculationMode = _calculationMode
            Try
                ' The result becomes this method's return value, but the capping below still uses
                ' whatever results the copy produced, even if it returned False.
                success = subCalc.StartCalculation()
            Catch ex As Exception
                ' An exception here stops post-processing before either side is capped, so this
                ' run's scaled-up results stay in place.
                If _lastErrorCode = PACCalculationErrorCodes.None Then
                    _lastErrorCode = PACCalculationErrorCodes.OtherErrors
                End If
                Return False
            End Try
            Dim reviceValue As Decimal = 0.0
            If (_coolCapacityRatioIndoorAndOutdoorUnits > 100) And (_insideTemperature.CoolWB < 19) Then
                ' Scales this run's capacity ratio by the load percentage. For example, 0.9 at
                ' 120% gives 1.08. If that is above the reference run's ratio, the reference
                ' result is used instead.
                reviceValue = _cool.ResultFinal.CapacityRatio * _coolCapacityRatioIndoorAndOutdoorUnits / 100

                ' Compares with the reference run's final capacity ratio. If the scaled value is
                ' not larger, it is kept instead of the reference value.
                If reviceValue > subCalc.Cool.ResultFinal.CapacityRatio Then
                    ' Both ratios come from the reference run, while COP divides by this run's
                    ' outside input. For example, rated 28.0, capacity ratio 1.0, outside input
                    ' 7.0 and input ratio 1.0 give a COP of 4.0.
                    _cool.ResultFinal.InputRatio = subCalc._cool.ResultFinal.InputRatio
                    _cool.ResultFinal.CapacityRatio = subCalc._cool.ResultFinal.CapacityRatio
                    _cool.ResultFinal.COP = (WholeOutdoorUnits.CoolRatedCapacity * _cool.ResultFinal.CapacityRatio) _
                        / (_cool.ResultBase1.OutsideInput * _cool.ResultFinal.InputRatio)

                    ' The summary fields are overwritten too, because the public cooling result
                    ' properties read those rather than ResultFinal.
                    _cool.Result_CapacityRatio = _cool.ResultFinal.CapacityRatio
                    _cool.Result_InputRatio = _cool.ResultFinal.InputRatio
                    _cool.Result_COP = _cool.ResultFinal.COP
                Else
                    ' Only the capacity ratio is written here. Input ratio and COP are left to the
                    ' calculator call below.
                    _cool.ResultFinal.CapacityRatio = reviceValue
                    ' SubCalc is assigned only on this path and is not cleared elsewhere in
                    ' this class. After other paths it still holds whatever it held before.
                    _subCalc = subCalc
                    _cool.RecalcInputAndCop()

                End If
            End If
            ' These two modes return here, before the heating side is capped.
            Select Case _calculationMode
                ' For NorF2way the heating result stays uncapped even when its load and
                ' temperature meet the trigger.
                Case PACCalculationModeKeys.NorF2way, PACCalculationModeKeys.KanF2way
                    Return success
            End Select
            If (_heatCapacityRatioIndoorAndOutdoorUnits > 100) And (_insideTemperature.HeatDB > 20) Then
                ' For example, a capacity ratio of 0.95 at 110% load gives 1.045.
                reviceValue = _heat.ResultFinal.CapacityRatio * _heatCapacityRatioIndoorAndOutdoorUnits / 100
                If reviceValue > subCalc.Heat.ResultFinal.CapacityRatio Then

                    ' As in the cooling branch, CapacityRatio is replaced before COP is
                    ' computed. Here COP uses the reference run's capacity ratio.
                    _heat.ResultFinal.InputRatio = subCalc._heat.ResultFinal.InputRatio
                    _heat.ResultFinal.CapacityRatio = subCalc._heat.ResultFinal.CapacityRatio
                    _heat.ResultFinal.COP = (WholeOutdoorUnits.HeatRatedCapacity * _heat.ResultFinal.CapacityRatio) _
                        / (_heat.ResultBase1.OutsideInput * _heat.ResultFinal.InputRatio)

                    ' As on the cooling side, the summary fields are replaced so the public
                    ' heating result properties reflect the capped values.
                    _heat.Result_CapacityRatio = _heat.ResultFinal.CapacityRatio
                    _heat.Result_InputRatio = _heat.ResultFinal.InputRatio
                    _heat.Result_COP = _heat.ResultFinal.COP
                Else
                    ' Keeps the scaled heating ratio. Unlike the cooling path, SubCalc is not
                    ' updated here.
                    _heat.ResultFinal.CapacityRatio = reviceValue
                    _heat.RecalcInputAndCop()
                End If
            End If
        End If

        ' Reached with True when no trigger applied, or with the reference run's result after
        ' capping.
        Return success
    End Function

    ''' <summary>
    ''' StartCalculation reads the mode at run time, so it can be changed between runs without
    ''' rebuilding the instance.
    ''' </summary>
    Public Property CalculationMode() As PACCalculationModeKeys
        Get
            Return _calculationMode
        End Get
        Set(ByVal value As PACCalculationModeKeys)
            _calculationMode = value
        End Set
    End Property

    ''' <summary>
    ''' A value set here is overwritten by the next StartCalculation that passes its input checks.
    ''' In the Asia7c modes the cooling table may overwrite it again.
    ''' </summary>
    Public Property PiRatio() As Decimal
        Get
            Return _piRatio
        End Get
        Set(ByVal value As Decimal)
            _piRatio = value
        End Set
    End Property

    ''' <summary>
    ''' Holds a value from the tables only after a Uxp6vrf run with a tabled horsepower total.
    ''' Otherwise it keeps its earlier value.
    ''' </summary>
    Public ReadOnly Property CompressionRatio() As Decimal
        Get
            Return _compressionRatio
        End Get
    End Property

    ''' <summary>
    ''' A heating Pi of 0 or below means none was given, and the cooling Pi is returned in its
    ''' place.
    ''' </summary>
    Public Property PiRatioH() As Decimal
        Get
            '_piRatioH = 0である時は_piRatio（冷房定格Pi値を返す）
            If _piRatioH > 0 Then
                Return _piRatioH
            Else
                Return _piRatio
            End If
        End Get
        Set(ByVal value As Decimal)
            _piRatioH = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the cooling calculator's summary field, which AfterCalc_OldProducts may have replaced
    ''' with the reference run's value.
    ''' </summary>
    Public ReadOnly Property CoolInputRatio() As Decimal
        Get
            Return _cool.Result_InputRatio
        End Get
    End Property

    ''' <summary>
    ''' The Eu7capa modes report the second revised capacity ratio instead of the plain one.
    ''' </summary>
    Public ReadOnly Property CoolCapacityRatio() As Decimal
        Get
            ' The mode is read each time the property is accessed. Changing CalculationMode after
            ' a run therefore changes which stored result is returned.
            Select Case CalculationMode
                Case PACCalculationModeKeys.Eu7capa2way, PACCalculationModeKeys.Eu7capa3way
                    Return _cool.Result_CapacityRatio_Revice2
                Case Else
                    Return _cool.Result_CapacityRatio
            End Select
        End Get
    End Property

    Public ReadOnly Property CoolCOP() As Decimal
        Get
            Return _cool.Result_COP
        End Get
    End Property

    ''' <summary>
    ''' Returns the raw heating input ratio. The A2W6N3Way correction is stored separately on the
    ''' calculator.
    ''' </summary>
    Public ReadOnly Property HeatInputRatio() As Decimal
        Get
            Return _heat.Result_InputRatio
        End Get
    End Property

    ''' <summary>
    ''' KanF2way reports the second revised heating capacity ratio.
    ''' </summary>
    Public ReadOnly Property HeatCapacityRatio() As Decimal
        Get
            ' KanF2way uses the revised value only on the heating side; its cooling ratio is the
            ' plain one.
            Select Case CalculationMode
                Case PACCalculationModeKeys.KanF2way
                    Return _heat.Result_CapacityRatio_Revice2
                Case Else
                    Return _heat.Result_CapacityRatio
            End Select

        End Get
    End Property

    ''' <summary>
    ''' After capping this holds the COP rebuilt from the reference run's ratios.
    ''' </summary>
    Public ReadOnly Property HeatCOP() As Decimal
        Get
            Return _heat.Result_COP
        End Get
    End Property

    ''' <summary>
    ''' The condition value is capped at 130. Above 100 it is compressed to 0.25x + 75, so 120
    ''' gives 105 and 130 gives 107.5, and the mapping is continuous at 100.
    ''' </summary>
    Public Property CoolCapacityRatioIndoorAndOutdoorUnits() As Decimal
        Get
            Return _coolCapacityRatioIndoorAndOutdoorUnits
        End Get
        Set(ByVal value As Decimal)
            ' The raw value is stored unchanged and only the condition copy is limited.
            ' StartCalculation still sees, for example, 150 and treats it as over 100.
            _coolCapacityRatioIndoorAndOutdoorUnits = value
            _coolCapacityRatioCondition = _coolCapacityRatioIndoorAndOutdoorUnits
            If _coolCapacityRatioCondition > 130 Then
                _coolCapacityRatioCondition = 130
            End If
            If _coolCapacityRatioCondition > 100 Then
                _coolCapacityRatioCondition = 0.25 * _coolCapacityRatioCondition + 75
            End If
        End Set
    End Property

    Public Property HeatCapacityRatioIndoorAndOutdoorUnits() As Decimal
        Get
            Return _heatCapacityRatioIndoorAndOutdoorUnits
        End Get
        Set(ByVal value As Decimal)
            ' Same mapping as cooling: 110 gives 0.25 * 110 + 75 = 102.5.
            _heatCapacityRatioIndoorAndOutdoorUnits = value
            _heatCapacityRatioCondition = _heatCapacityRatioIndoorAndOutdoorUnits
            If _heatCapacityRatioCondition > 130 Then
                _heatCapacityRatioCondition = 130
            End If
            If _heatCapacityRatioCondition > 100 Then
                _heatCapacityRatioCondition = 0.25 * _heatCapacityRatioCondition + 75
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the live list, so callers can add or remove units directly. Those changes take
    ''' effect at the next StartCalculation.
    ''' </summary>
    Public ReadOnly Property OutdoorUnits() As List(Of PACOutdoorUnit)
        Get
            Return _outdoorUnits
        End Get
    End Property

    ''' <summary>
    ''' Holds the values from the last aggregation, plus any table overrides. Before any run it is a
    ''' freshly constructed unit.
    ''' </summary>
    Public ReadOnly Property WholeOutdoorUnits() As PACOutdoorUnit
        Get
            Return _wholeOutdoorUnits
        End Get
    End Property

    Public Property OutsideTemperature() As Temperature
        Get
            Return _outsideTemperature
        End Get
        Set(ByVal value As Temperature)
            ' Nothing is accepted here. The next StartCalculation then fails with code 101 instead
            ' of throwing.
            _outsideTemperature = value
        End Set
    End Property

    Public Property OriginalOutTemp() As Temperature
        Get
            Return _originalOutTemp
        End Get
        Set(ByVal value As Temperature)
            ' Stored and returned as given. The copy constructor does not copy it.
            _originalOutTemp = value
        End Set
    End Property

    Public Property InsideTemperature() As Temperature
        Get
            Return _insideTemperature
        End Get
        Set(ByVal value As Temperature)
            ' In A2W6N3Way runs the flood conversion writes into this object's fields, so a caller
            ' holding the same Temperature sees the converted values.
            _insideTemperature = value
        End Set
    End Property

    Public ReadOnly Property Cool() As PACCoolCalculation
        Get
            ' Exposes the calculator itself, so ResultFinal and the other results it holds can be
            ' read after a run.
            Return _cool
        End Get
    End Property

    Public ReadOnly Property Heat() As PACHeatCalculation
        Get
            Return _heat
        End Get
    End Property

    Public Property LastErrorCode() As PACCalculationErrorCodes
        Get
            Return _lastErrorCode
        End Get
        Set(ByVal value As PACCalculationErrorCodes)
            ' Writable, so a caller can reset the code between runs without calling Clear and
            ' losing the units.
            _lastErrorCode = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the lowest MaxPressure among the units. With no units this is Decimal.MaxValue
    ''' unless a model table below replaces it.
    ''' </summary>
    Public ReadOnly Property MaxPressure() As Decimal
        Get
            ' Starts at MaxValue, so any unit lowers it.
            Dim allPressureMin As Decimal = Decimal.MaxValue
            For Each unit As PACOutdoorUnit In _outdoorUnits

                If unit.MaxPressure < allPressureMin Then
                    allPressureMin = unit.MaxPressure
                End If

            Next
            ' A unit reporting 0 makes the minimum 0. Nor6N3way, Ren6N3way and A2W6N3Way then substitute
            ' a fixed value.
            If allPressureMin = 0 Then
                ' Modes not listed here return 0 when a unit reports 0.
                Select Case _calculationMode
                    Case PACCalculationModeKeys.Nor6N3way
                        allPressureMin = 3.5
                    Case PACCalculationModeKeys.Ren6N3way
                        allPressureMin = 3.1
                    Case PACCalculationModeKeys.A2W6N3Way
                        allPressureMin = 3.5
                End Select
            End If

            ' For these two models the table value replaces the unit minimum entirely. Totals
            ' without an entry get 3.33.
            If (_calculationMode = PACCalculationModeKeys.Asia7c2wayHE) OrElse (_calculationMode = PACCalculationModeKeys.Asia7c2waySS) Then
                ' For example, units of 10 and 14 HP total 24, giving 3.26 in HE mode and 3.25 in
                ' SS mode.
                Dim odsKw As Decimal = 0
                For Each unit As PACOutdoorUnit In _outdoorUnits
                    odsKw += unit.HorsePower
                Next
                Select Case _calculationMode
                    Case PACCalculationModeKeys.Asia7c2wayHE
                        Select Case odsKw
                            Case 8
                                allPressureMin = 3.33
                            Case 10
                                allPressureMin = 3.33
                            Case 12
                                allPressureMin = 3.26
                            Case 14
                                allPressureMin = 3.33
                            Case 16
                                allPressureMin = 3.33
                            Case 18
                                allPressureMin = 3.33
                            Case 20
                                allPressureMin = 3.33
                            Case 22
                                allPressureMin = 3.29
                            Case 24
                                allPressureMin = 3.26
                            Case 26
                                allPressureMin = 3.33
                            Case 28
                                allPressureMin = 3.3
                            Case 30
                                allPressureMin = 3.33
                            Case 32
                                allPressureMin = 3.33
                            Case 34
                                allPressureMin = 3.28
                            Case 36
                                allPressureMin = 3.26
                            Case 38
                                allPressureMin = 3.31
                            Case 40
                                allPressureMin = 3.29
                            Case 42
                                allPressureMin = 3.33
                            Case 44
                                allPressureMin = 3.33
                            Case 46
                                allPressureMin = 3.33
                            Case 48
                                allPressureMin = 3.33
                            Case 50
                                allPressureMin = 3.3
                            Case 52
                                allPressureMin = 3.28
                            Case 54
                                allPressureMin = 3.31
                            Case 56
                                allPressureMin = 3.3
                            Case 58
                                allPressureMin = 3.33
                            Case 60
                                allPressureMin = 3.32
                            Case 62
                                allPressureMin = 3.33
                            Case 64
                                allPressureMin = 3.33
                            Case Else
                                allPressureMin = 3.33
                        End Select

                    Case PACCalculationModeKeys.Asia7c2waySS
                        Select Case odsKw
                            Case 8
                                allPressureMin = 3.33
                            Case 10
                                allPressureMin = 3.33
                            Case 12
                                allPressureMin = 3.26
                            Case 14
                                allPressureMin = 3.33
                            Case 16
                                allPressureMin = 3.33
                            Case 18
                                allPressureMin = 3.29
                            Case 20
                                allPressureMin = 3.33
                            Case 22
                                allPressureMin = 3.29
                            Case 24
                                allPressureMin = 3.25
                            Case 26
                                allPressureMin = 3.3
                            Case 28
                                allPressureMin = 3.3
                            Case 30
                                allPressureMin = 3.28
                            Case 32
                                allPressureMin = 3.27
                            Case 34
                                allPressureMin = 3.27
                            Case 36
                                allPressureMin = 3.25
                            Case 38
                                allPressureMin = 3.28
                            Case 40
                                allPressureMin = 3.28
                            Case 42
                                allPressureMin = 3.27
                            Case 44
                                allPressureMin = 3.29
                            Case 46
                                allPressureMin = 3.27
                            Case 48
                                allPressureMin = 3.25
                            Case 50
                                allPressureMin = 3.28
                            Case 52
                                allPressureMin = 3.28
                            Case 54
                                allPressureMin = 3.26
                            Case 56
                                allPressureMin = 3.26
                            Case 58
                                allPressureMin = 3.26
                            Case 60
                                allPressureMin = 3.25
                            Case 62
                                allPressureMin = 3.27
                            Case 64
                                allPressureMin = 3.27
                            Case 66
                                allPressureMin = 3.26
                            Case 68
                                allPressureMin = 3.27
                            Case 70
                                allPressureMin = 3.26
                            Case 72
                                allPressureMin = 3.25
                            Case 74
                                allPressureMin = 3.27
                            Case 76
                                allPressureMin = 3.27
                            Case 78
                                allPressureMin = 3.26
                            Case 80
                                allPressureMin = 3.26
                            Case 82
                                allPressureMin = 3.26
                            Case 84
                                allPressureMin = 3.25
                            Case 86
                                allPressureMin = 3.26
                            Case 88
                                allPressureMin = 3.26
                            Case 90
                                allPressureMin = 3.26
                            Case 92
                                allPressureMin = 3.27
                            Case 94
                                allPressureMin = 3.26
                            Case 96
                                allPressureMin = 3.25
                            Case Else
                                allPressureMin = 3.33
                        End Select
                End Select

            End If

            Return allPressureMin
        End Get
    End Property

    ''' <summary>
    ''' Leave at 1000 to keep the inside cooling wet bulb given by the caller.
    ''' </summary>
    Public Property FloodTemperatureCoolWB() As Decimal
        Get
            Return _floodTemperatureCoolWB
        End Get
        Set(value As Decimal)
            ' The setter does no range check. Any value other than 1000, including 0, is converted
            ' in A2W6N3Way runs.
            _floodTemperatureCoolWB = value
        End Set
    End Property

    Public Property FloodTemperatureHeatDB() As Decimal
        Get
            Return _floodTemperatureHeatDB
        End Get
        Set(value As Decimal)
            ' For example, 40 gives an inside heating dry bulb of 25 in A2W6N3Way runs.
            _floodTemperatureHeatDB = value
        End Set
    End Property

    Public Property DefaultCompression() As Decimal
        Get
            Return _defaultCompression
        End Get
        Set(value As Decimal)
            ' The setter stores the value as given, with no range check.
            _defaultCompression = value
        End Set
    End Property

#Region "デバッグ用テキスト追加"
    ''' <summary>
    ''' Grows with each dbTxtMake call. Neither Clear nor StartCalculation empties it.
    ''' </summary>
    Private _debugText As String = ""
    Public ReadOnly Property debugText() As String
        Get
            Return _debugText
        End Get
    End Property
    ''' <summary>
    ''' Each call appends one line ending in CRLF.
    ''' </summary>
    Public Sub dbTxtMake(ByVal adStr As String)
        ' Each call builds a new string holding all the earlier text, so the cost grows with the
        ' text's length.
        _debugText &= adStr & vbCrLf
    End Sub
#End Region

    ''' <summary>
    ''' The 100-series codes are input checks made before calculation; 200 covers exceptions
    ''' raised during it.
    ''' </summary>
    Public Enum PACCalculationErrorCodes
        ''' <summary>
        ''' StartCalculation leaves this value in place after a successful run only when no earlier
        ''' code was set.
        ''' </summary>
        None = 0
        ''' <summary>
        ''' Set when StartCalculation finds the unit list empty; this is the first check made.
        ''' </summary>
        OutdoorUnit_NotRegistered = 100
        TemperatureSettings_NotRegisterd = 101
        CapacityRatio_NotRegisterd = 102
        ''' <summary>
        ''' Written only when no more specific code is already recorded.
        ''' </summary>
        OtherErrors = 200
    End Enum

    ''' <summary>
    ''' Values are explicit, so reordering members does not change the number any mode maps to.
    ''' </summary>
    Public Enum PACCalculationModeKeys
        ''' <summary>
        ''' The default mode, which falls into the reference-run capping of AfterCalc_OldProducts.
        ''' </summary>
        Normal = 0
        Renewal = 1
        MiniVRF = 2
        Nor6N3way = 3
        Ren6N3way = 4
        NorF2way = 5
        Oce7b2way = 6
        Oce7capa2way = 7
        ''' <summary>
        ''' The only mode with flood-temperature conversion and the part-load input-ratio
        ''' correction.
        ''' </summary>
        A2W6N3Way = 8
        Mini2fanb = 9
        Eu7b2way = 10
        Eu7capa2way = 11
        KanF2way = 12
        G1fanb = 13
        Eu7b3way = 14
        Eu7capa3way = 15
        R32mini = 16
        Ux5vrf = 17
        Uxpr5vrf = 18
        Ulr5vrf = 19
        Uxpr5yvrf = 20
        Asia7b2way = 21
        Asia7c2wayHE = 22
        Asia7c2waySS = 23
        Uxkr5vrf = 24
        Ux6vrf = 25
        Mz1bvrf = 26
        R32UL6mini = 27
        ''' <summary>
        ''' The only mode whose tables set the compression ratio, on both the cooling and heating
        ''' sides.
        ''' </summary>
        Uxp6vrf = 28
    End Enum

End Class
