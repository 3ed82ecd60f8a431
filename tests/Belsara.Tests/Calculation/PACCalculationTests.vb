Imports Talvato.CalculationObjects
Imports Talvato.CalculationObjects.PACCalculation
Imports Xunit

''' <summary>
''' The capacity calculation of one refrigerant system, driven through PACCalculation the way a
''' caller does: outdoor units, temperatures and load in, StartCalculation, ratios and COP out.
''' </summary>
Public Class PACCalculationTests

    Private Shared Function NewUnit(horsePower As Decimal, Optional piRatio As Decimal = 130, Optional piRatioH As Decimal = 130, Optional maxPressure As Decimal = 4.15D) As PACOutdoorUnit
        Dim unit As New PACOutdoorUnit()
        unit.HorsePower = horsePower
        unit.CoolRatedCapacity = 2.8D * horsePower
        unit.HeatRatedCapacity = 3.15D * horsePower
        unit.CoolHighPressure = 2.9D
        unit.CoolLowPressure = 0.85D
        unit.HeatHighPressure = 2.6D
        unit.HeatLowPressure = 0.65D
        unit.CoolFanCount = 1
        unit.HeatFanCount = 1
        unit.CoolFanRPM = 800
        unit.HeatFanRPM = 800
        unit.ToRatedCapacitySurplusEnergy = 1.2D
        unit.PiRatio = piRatio
        unit.PiRatioH = piRatioH
        unit.MaxPressure = maxPressure
        unit.RatedCirculation = 300
        unit.MaxCirculation = 400
        Return unit
    End Function

    ''' <summary>One 10 HP system; outdoor cooling DB / heating WB, indoor cooling WB / heating DB.</summary>
    Private Shared Function NewCalculation(mode As PACCalculationModeKeys, load As Decimal,
                                           outCoolDB As Decimal, outHeatWB As Decimal,
                                           inCoolWB As Decimal, inHeatDB As Decimal) As PACCalculation
        Dim calc As New PACCalculation()
        calc.CalculationMode = mode
        calc.AddOutdoorUnit(NewUnit(10))
        calc.OutsideTemperature = New Temperature(outCoolDB, outCoolDB - 11, outHeatWB + 1, outHeatWB)
        calc.InsideTemperature = New Temperature(27, inCoolWB, inHeatDB, 14.5D)
        calc.CoolCapacityRatioIndoorAndOutdoorUnits = load
        calc.HeatCapacityRatioIndoorAndOutdoorUnits = load
        Return calc
    End Function

    <Fact>
    Public Sub StartCalculation_PartLoadOnCoolDay_GivesRatiosAndCop()
        Dim rated = NewCalculation(PACCalculationModeKeys.Ux5vrf, 100, 35, 6, 19, 20)
        Assert.True(rated.StartCalculation())
        Dim calc = NewCalculation(PACCalculationModeKeys.Ux5vrf, 80, 30, 2, 19, 20)

        Assert.True(calc.StartCalculation())

        Assert.Equal(PACCalculationErrorCodes.None, calc.LastErrorCode)
        ' Cooling: the load is met, at less input and a better COP than rated.
        Assert.Equal(0.8D, Math.Round(calc.CoolCapacityRatio, 4))
        Assert.InRange(calc.CoolInputRatio, 0.3D, 0.8D)
        Assert.True(calc.CoolCOP > rated.CoolCOP)
        ' Heating at 2 °C WB outside: the load is met, and COP is capacity over input.
        Assert.Equal(0.8D, Math.Round(calc.HeatCapacityRatio, 4))
        Assert.InRange(calc.HeatInputRatio, 0.5D, 1D)
        Assert.Equal(Math.Round(rated.HeatCOP * calc.HeatCapacityRatio / calc.HeatInputRatio, 6), Math.Round(calc.HeatCOP, 6))
        Assert.Equal(28D, calc.WholeOutdoorUnits.CoolRatedCapacity)
    End Sub

    ''' <summary>
    ''' Heating at 120 % load and the rated temperatures, on units with no surplus energy above the
    ''' rated frequency: the low evaporating enthalpy holds the capacity below the flattened 1.05.
    ''' </summary>
    <Theory>
    <InlineData(PACCalculationModeKeys.Ux5vrf)>
    <InlineData(PACCalculationModeKeys.Uxpr5vrf)>
    <InlineData(PACCalculationModeKeys.Ulr5vrf)>
    <InlineData(PACCalculationModeKeys.Uxpr5yvrf)>
    <InlineData(PACCalculationModeKeys.Uxkr5vrf)>
    <InlineData(PACCalculationModeKeys.Ux6vrf)>
    <InlineData(PACCalculationModeKeys.Uxp6vrf)>
    Public Sub StartCalculation_HeatingOverloadWithoutSurplus_IsLimited(mode As PACCalculationModeKeys)
        Dim calc = NewCalculation(mode, 120, 35, 6, 19, 20)
        calc.OutdoorUnits(0).ToRatedCapacitySurplusEnergy = 1D

        Assert.True(calc.StartCalculation())

        Assert.InRange(calc.HeatCapacityRatio, 1D, 1.04D)
    End Sub

    ''' <summary>
    ''' Heating capacity rises with the outside wet bulb, also across the rated 6 °C WB, where
    ''' the older models return their intermediate stage instead of the final one.
    ''' </summary>
    <Theory>
    <InlineData(PACCalculationModeKeys.MiniVRF)>
    <InlineData(PACCalculationModeKeys.Ren6N3way)>
    Public Sub StartCalculation_HeatingAtRatedOutsideWB_LiesBetweenNeighbours(mode As PACCalculationModeKeys)
        Dim ratios As New List(Of Decimal)
        For Each wb In {5.9D, 6D, 6.1D}
            Dim calc = NewCalculation(mode, 100, 35, wb, 19, 16)
            calc.OutdoorUnits(0).ToRatedCapacitySurplusEnergy = 1D
            Assert.True(calc.StartCalculation())
            ratios.Add(calc.HeatCapacityRatio)
        Next

        Assert.InRange(ratios(1), ratios(0), ratios(2))
    End Sub

    ''' <summary>
    ''' Ux6vrf heating between -2.5 and 4 °C outside WB takes a low-temperature coefficient listed
    ''' by total horsepower; a total past the list (4 × 14 = 56 HP) stays uncorrected.
    ''' </summary>
    <Theory>
    <InlineData(1)>
    <InlineData(3)>
    Public Sub StartCalculation_Ux6vrfHeatingUnlistedHorsePower_IsUncorrected(outHeatWB As Integer)
        Dim calc = NewCalculation(PACCalculationModeKeys.Ux6vrf, 100, 35, outHeatWB, 19, 20)
        calc.OutdoorUnits.Clear()
        For i = 1 To 4
            calc.AddOutdoorUnit(NewUnit(14))
        Next

        Assert.True(calc.StartCalculation())

        Dim cop = calc.WholeOutdoorUnits.HeatRatedCapacity * calc.HeatCapacityRatio / (calc.Heat.ResultBase1.OutsideInput * calc.HeatInputRatio)
        Assert.Equal(Math.Round(cop, 6), Math.Round(calc.HeatCOP, 6))
    End Sub

    <Fact>
    Public Sub StartCalculation_A2WHeatingAt7WB_IsNotTheRatedPoint()
        ' 7 °C is the rated outside dry bulb, not the rated wet bulb: full load needs less input.
        Dim calc = NewCalculation(PACCalculationModeKeys.A2W6N3Way, 100, 35, 7, 19, 20)

        Assert.True(calc.StartCalculation())

        Assert.Equal(1D, calc.HeatCapacityRatio)
        Assert.InRange(calc.HeatInputRatio, 0.5D, 0.99D)
    End Sub

    <Fact>
    Public Sub StartCalculation_MissingInput_SetsLastErrorCode()
        Dim noUnit = NewCalculation(PACCalculationModeKeys.Ux5vrf, 100, 35, 6, 19, 20)
        noUnit.OutdoorUnits.Clear()
        Assert.False(noUnit.StartCalculation())
        Assert.Equal(PACCalculationErrorCodes.OutdoorUnit_NotRegistered, noUnit.LastErrorCode)

        Dim noTemperature = NewCalculation(PACCalculationModeKeys.Ux5vrf, 100, 35, 6, 19, 20)
        noTemperature.InsideTemperature = New Temperature()
        Assert.False(noTemperature.StartCalculation())
        Assert.Equal(PACCalculationErrorCodes.TemperatureSettings_NotRegisterd, noTemperature.LastErrorCode)

        Dim noLoad = NewCalculation(PACCalculationModeKeys.Ux5vrf, 0, 35, 6, 19, 20)
        Assert.False(noLoad.StartCalculation())
        Assert.Equal(PACCalculationErrorCodes.CapacityRatio_NotRegisterd, noLoad.LastErrorCode)
    End Sub

    ''' <summary>
    ''' At full load and the standard temperatures every model's routine reports the rated
    ''' point: both ratios 1 and the rated COP (rated capacity over rated input).
    ''' </summary>
    <Theory>
    <InlineData(PACCalculationModeKeys.Normal)>
    <InlineData(PACCalculationModeKeys.Oce7b2way)>
    <InlineData(PACCalculationModeKeys.Oce7capa2way)>
    <InlineData(PACCalculationModeKeys.Mini2fanb)>
    <InlineData(PACCalculationModeKeys.KanF2way)>
    <InlineData(PACCalculationModeKeys.G1fanb)>
    <InlineData(PACCalculationModeKeys.R32mini)>
    <InlineData(PACCalculationModeKeys.Ux5vrf)>
    <InlineData(PACCalculationModeKeys.Uxpr5vrf)>
    <InlineData(PACCalculationModeKeys.Ulr5vrf)>
    <InlineData(PACCalculationModeKeys.Uxpr5yvrf)>
    <InlineData(PACCalculationModeKeys.Asia7c2wayHE)>
    <InlineData(PACCalculationModeKeys.Uxkr5vrf)>
    <InlineData(PACCalculationModeKeys.Ux6vrf)>
    <InlineData(PACCalculationModeKeys.Mz1bvrf)>
    <InlineData(PACCalculationModeKeys.R32UL6mini)>
    <InlineData(PACCalculationModeKeys.Uxp6vrf)>
    Public Sub StartCalculation_RatedConditions_GiveRatedPoint(mode As PACCalculationModeKeys)
        Dim calc = NewCalculation(mode, 100, 35, 6, 19, 20)

        Assert.True(calc.StartCalculation())

        Assert.Equal(1D, calc.CoolCapacityRatio)
        Assert.Equal(1D, calc.CoolInputRatio)
        Assert.Equal(Math.Round(calc.WholeOutdoorUnits.CoolRatedCapacity / calc.Cool.ResultBase1.OutsideInput, 6), Math.Round(calc.CoolCOP, 6))
        Assert.Equal(1D, calc.HeatCapacityRatio)
        Assert.Equal(1D, calc.HeatInputRatio)
        Assert.Equal(Math.Round(calc.WholeOutdoorUnits.HeatRatedCapacity / calc.Heat.ResultBase1.OutsideInput, 6), Math.Round(calc.HeatCOP, 6))
    End Sub

    ''' <summary>
    ''' Off the rated point each model goes through its own 35 °C and final steps; at part load on
    ''' a cooler day the load is met with less input, and COP is capacity over input.
    ''' </summary>
    <Theory>
    <InlineData(PACCalculationModeKeys.Normal)>
    <InlineData(PACCalculationModeKeys.Oce7b2way)>
    <InlineData(PACCalculationModeKeys.Mini2fanb)>
    <InlineData(PACCalculationModeKeys.R32mini)>
    <InlineData(PACCalculationModeKeys.Uxpr5vrf)>
    <InlineData(PACCalculationModeKeys.Uxpr5yvrf)>
    <InlineData(PACCalculationModeKeys.Uxkr5vrf)>
    <InlineData(PACCalculationModeKeys.Ux6vrf)>
    <InlineData(PACCalculationModeKeys.Mz1bvrf)>
    <InlineData(PACCalculationModeKeys.R32UL6mini)>
    <InlineData(PACCalculationModeKeys.Uxp6vrf)>
    Public Sub StartCalculation_CoolingPartLoad_MeetsLoadWithLessInput(mode As PACCalculationModeKeys)
        Dim calc = NewCalculation(mode, 90, 30, 2, 19, 20)

        Assert.True(calc.StartCalculation())

        Assert.Equal(0.9D, Math.Round(calc.CoolCapacityRatio, 4))
        Assert.InRange(calc.CoolInputRatio, 0.5D, 0.9D)
        Dim cop = calc.WholeOutdoorUnits.CoolRatedCapacity * calc.CoolCapacityRatio / (calc.Cool.ResultBase1.OutsideInput * calc.CoolInputRatio)
        Assert.Equal(Math.Round(cop, 6), Math.Round(calc.CoolCOP, 6))
    End Sub

    ''' <summary>
    ''' A2W cooling counts the cooling fans, whatever the heating fan count; at its standard
    ''' temperatures (flood 18 gives WB 18.999) a part load's final result carries its COP.
    ''' </summary>
    <Fact>
    Public Sub StartCalculation_A2WCooling_CountsCoolingFansAndKeepsCop()
        Dim rated = NewCalculation(PACCalculationModeKeys.A2W6N3Way, 100, 35, 6, 19, 20)
        rated.FloodTemperatureCoolWB = 18
        Assert.True(rated.StartCalculation())
        Dim twoHeatFans = NewCalculation(PACCalculationModeKeys.A2W6N3Way, 100, 35, 6, 19, 20)
        twoHeatFans.FloodTemperatureCoolWB = 18
        twoHeatFans.OutdoorUnits.Clear()
        Dim unit = NewUnit(10)
        unit.HeatFanCount = 2
        twoHeatFans.AddOutdoorUnit(unit)
        Assert.True(twoHeatFans.StartCalculation())
        Assert.Equal(rated.CoolInputRatio, twoHeatFans.CoolInputRatio)

        Dim partLoad = NewCalculation(PACCalculationModeKeys.A2W6N3Way, 80, 35, 6, 19, 20)
        partLoad.FloodTemperatureCoolWB = 18
        Assert.True(partLoad.StartCalculation())
        Assert.Equal(partLoad.CoolCOP, partLoad.Cool.ResultFinal.COP)
    End Sub

    <Fact>
    Public Sub StartCalculation_LoadAbove100Percent_IsCappedOrRefused()
        ' Older models: the load above 100 % counts a quarter (120 % gives 105 %), and a run at
        ' an indoor WB below 19 is capped by a reference run at WB 19 / DB 20 on a copy of the
        ' inputs, which leaves the caller's temperatures as they were.
        Dim reference = NewCalculation(PACCalculationModeKeys.Normal, 120, 35, 6, 19, 20)
        Assert.True(reference.StartCalculation())
        Dim calc = NewCalculation(PACCalculationModeKeys.Normal, 120, 35, 6, 17, 22)
        Assert.True(calc.StartCalculation())
        Assert.Equal(1.05D, Math.Round(calc.CoolCapacityRatio, 4))
        Assert.Equal(reference.CoolCapacityRatio, calc.CoolCapacityRatio)
        Assert.Equal(reference.CoolInputRatio, calc.CoolInputRatio)
        Assert.Equal(reference.CoolCOP, calc.CoolCOP)
        Assert.Equal(reference.HeatInputRatio, calc.HeatInputRatio)
        Assert.Equal(17D, calc.InsideTemperature.CoolWB)
        Assert.Equal(22D, calc.InsideTemperature.HeatDB)

        ' The "capa" models do not calculate above 100 %.
        Dim capa = NewCalculation(PACCalculationModeKeys.Oce7capa2way, 120, 35, 6, 17, 22)
        Assert.True(capa.StartCalculation())
        Assert.Equal(0D, capa.CoolCapacityRatio)
        Assert.Equal(0D, capa.CoolCOP)
        Assert.Equal(0D, capa.HeatCapacityRatio)
    End Sub

    <Fact>
    Public Sub StartCalculation_SeveralUnits_AreCombined()
        Dim calc = NewCalculation(PACCalculationModeKeys.Nor6N3way, 100, 35, 6, 19, 20)
        calc.OutdoorUnits.Clear()
        Dim unit8 = NewUnit(8, 140, 0, 0)
        unit8.CoolHighPressure = 3D
        Dim unit12 = NewUnit(12, 125, 0, 4.15D)
        unit12.CoolHighPressure = 3.5D
        calc.AddOutdoorUnit(unit8)
        calc.AddOutdoorUnit(unit12)

        Assert.True(calc.StartCalculation())

        ' Capacities add up; pressures are averaged by horsepower: (8 × 3.0 + 12 × 3.5) / 20.
        Assert.Equal(20D, calc.WholeOutdoorUnits.HorsePower)
        Assert.Equal(56D, calc.WholeOutdoorUnits.CoolRatedCapacity)
        Assert.Equal(3.3D, calc.WholeOutdoorUnits.CoolHighPressure)
        ' The lowest rated Pi of the units, as a ratio; without a heating Pi the cooling one serves.
        Assert.Equal(1.25D, calc.PiRatio)
        Assert.Equal(1.25D, calc.PiRatioH)
        ' A unit without a maximum pressure takes the model's fixed value.
        Assert.Equal(3.5D, calc.MaxPressure)
        calc.CalculationMode = PACCalculationModeKeys.Ren6N3way
        Assert.Equal(3.1D, calc.MaxPressure)
    End Sub

    <Fact>
    Public Sub StartCalculation_A2WFloodTemperatures_SetIndoorConditions()
        Dim calc = NewCalculation(PACCalculationModeKeys.A2W6N3Way, 100, 35, 6, 19, 20)
        calc.FloodTemperatureCoolWB = 18
        calc.FloodTemperatureHeatDB = 35

        Assert.True(calc.StartCalculation())

        Assert.Equal(19.0D, Math.Round(calc.InsideTemperature.CoolWB, 1))
        Assert.Equal(20D, calc.InsideTemperature.HeatDB)

        Dim warm = NewCalculation(PACCalculationModeKeys.A2W6N3Way, 100, 35, 6, 19, 20)
        warm.FloodTemperatureCoolWB = 22
        Assert.True(warm.StartCalculation())
        Assert.Equal(20D, warm.InsideTemperature.CoolWB)
        Assert.Equal(20D, warm.InsideTemperature.HeatDB)
    End Sub
End Class
