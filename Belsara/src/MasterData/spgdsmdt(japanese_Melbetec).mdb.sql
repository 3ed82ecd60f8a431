-- Master data of the program (FixedDatas, print, tooltips, GHP calculation), read through the
-- OleDb stand-in (stubs/OleDb) as an SQLite database built from this script.
-- Column types follow Access: LONG = Int32, DOUBLE, CURRENCY = Decimal, BIT = Boolean, TEXT.
-- Key values of GroupKey, CategoryKey, DefaultRemoconKey, [Default Value], [Limit Value], Type and the
-- *BitFlg columns are those of the enums in Talvato/SpgGlobalModule.vb.

CREATE TABLE [Version] (
  [MasterVersion] TEXT NOT NULL DEFAULT ''
);
INSERT INTO [Version] ([MasterVersion]) VALUES ('3.0.0.33');

CREATE TABLE [OutdoorUnitDivision] (
  [Key] LONG NOT NULL DEFAULT 0,
  [Type] LONG NOT NULL DEFAULT 0,
  [Is3Way] BIT NOT NULL DEFAULT 0,
  [IsMulti] BIT NOT NULL DEFAULT 0,
  [IsSuperEspacio] BIT NOT NULL DEFAULT 0,
  [IsOldProducts] BIT NOT NULL DEFAULT 0,
  [Order] LONG NOT NULL DEFAULT 0,
  [DivisionName] TEXT NOT NULL DEFAULT '',
  [TubingTableKey] LONG NOT NULL DEFAULT 0,
  [MaxOutdoorUnits] LONG NOT NULL DEFAULT 0,
  [SetFlg] BIT NOT NULL DEFAULT 0,
  [MainUnitKey] TEXT,
  [ImageName] TEXT,
  [BranchGroupKey] TEXT,
  [BranchGroupKey2] TEXT,
  [HeaderBranchGroupKey] LONG NOT NULL DEFAULT 0,
  [SVGroupKey] LONG,
  [CSVGroupKey] LONG,
  [BallvalveGroupKey] LONG,
  [AllowTriple] BIT NOT NULL DEFAULT 0,
  [GroupKey] LONG NOT NULL DEFAULT 0,
  [ActualCapacityLayout] LONG,
  [ActualCapacityCancelFlg] BIT NOT NULL DEFAULT 0,
  [FrostHeatRevisionCategoryKey] LONG,
  [CalcPatternKey] LONG,
  [CoolOnly] BIT NOT NULL DEFAULT 0,
  [InverterFlg] BIT NOT NULL DEFAULT 0,
  [HideFlg] BIT NOT NULL DEFAULT 0,
  [MaxMainTubeLength] DOUBLE,
  [MaxFirstBranchLongestShortest] DOUBLE,
  [MaxBranchToIndoor] DOUBLE,
  [ShowTubingLengthOver90mMessage] BIT NOT NULL DEFAULT 0,
  [AttachedBranchIndex] LONG,
  [AttachedRAPValveIndex] LONG,
  [BalancePipeSize] TEXT,
  [Min_sDB] DOUBLE,
  [Min_sWB] DOUBLE,
  [Min_sRH] DOUBLE,
  [Min_wDB] DOUBLE,
  [Min_wWB] DOUBLE,
  [Min_wRH] DOUBLE,
  [Max_sDB] DOUBLE,
  [Max_sWB] DOUBLE,
  [Max_sRH] DOUBLE,
  [Max_wDB] DOUBLE,
  [Max_wWB] DOUBLE,
  [Max_wRH] DOUBLE,
  [AutoGrouping] BIT NOT NULL DEFAULT 0,
  [Renewal] BIT NOT NULL DEFAULT 0,
  [WaterHeatSource] BIT NOT NULL DEFAULT 0,
  [MaxRefrigerantAmount1] DOUBLE,
  [MaxRefrigerantAmount2] DOUBLE,
  [MaxRefrigerantAmount3] DOUBLE,
  [MaxRefrigerantAmount4] DOUBLE,
  [IceThermalStorageUnitBitFlg] LONG NOT NULL DEFAULT 0,
  [IceThemalStorageUnitModeKey] LONG,
  [GHPTempCalcPatternKey] LONG,
  [GHPLCCalcPatternKey1] LONG,
  [GHPLCCalcPatternKey2] LONG,
  [GHPLHCalcPatternKey1] LONG,
  [GHPLHCalcPatternKey2] LONG,
  [DoubleTwinGasPipeSize] CURRENCY,
  [DoubleTwinLiquidPipeSize] CURRENCY,
  [RefrigerantType] LONG,
  [ForbidAloneIndoorUnit] BIT,
  [PasswordManegement] BIT NOT NULL DEFAULT 0,
  [NewBranchFlag] BIT NOT NULL DEFAULT 0,
  [MainTubeLengthCheckCancelFlg] BIT NOT NULL DEFAULT 0,
  [LimitDensityDisableFlag] BIT NOT NULL DEFAULT 0
);
INSERT INTO [OutdoorUnitDivision] ([Key], [Type], [IsMulti], [Order], [DivisionName], [TubingTableKey], [MaxOutdoorUnits], [MainUnitKey], [ImageName], [BranchGroupKey], [BranchGroupKey2], [HeaderBranchGroupKey], [SVGroupKey], [CSVGroupKey], [BallvalveGroupKey], [GroupKey], [CalcPatternKey], [InverterFlg], [MaxMainTubeLength], [MaxFirstBranchLongestShortest], [MaxBranchToIndoor], [AttachedBranchIndex], [AttachedRAPValveIndex], [BalancePipeSize], [AutoGrouping], [MaxRefrigerantAmount1], [RefrigerantType], [IceThermalStorageUnitBitFlg]) VALUES (1, 1, 1, 1, 'UX 2WAY ビル用マルチ', 1, 3, '', 'outdoorunit_pac', '1', '', 1, 0, 0, 1, 106, 0, 1, 120, 40, 40, 0, 0, '', 1, 60, 1, 1);
INSERT INTO [OutdoorUnitDivision] ([Key], [Type], [IsMulti], [Order], [DivisionName], [TubingTableKey], [MaxOutdoorUnits], [MainUnitKey], [ImageName], [BranchGroupKey], [BranchGroupKey2], [HeaderBranchGroupKey], [BallvalveGroupKey], [GroupKey], [CalcPatternKey], [InverterFlg], [MaxMainTubeLength], [MaxFirstBranchLongestShortest], [MaxBranchToIndoor], [BalancePipeSize], [AutoGrouping], [Renewal], [MaxRefrigerantAmount1], [RefrigerantType]) VALUES (2, 1, 1, 2, 'UX 2WAY ビル用マルチ リニューアル', 1, 3, '', 'outdoorunit_pac', '1', '', 1, 1, 107, 0, 1, 120, 40, 40, '', 1, 1, 60, 1);
INSERT INTO [OutdoorUnitDivision] ([Key], [Type], [IsMulti], [Order], [DivisionName], [TubingTableKey], [MaxOutdoorUnits], [MainUnitKey], [ImageName], [BranchGroupKey], [BranchGroupKey2], [HeaderBranchGroupKey], [BallvalveGroupKey], [GroupKey], [CalcPatternKey], [MaxMainTubeLength], [MaxFirstBranchLongestShortest], [MaxBranchToIndoor], [BalancePipeSize], [MaxRefrigerantAmount1], [GHPTempCalcPatternKey], [GHPLCCalcPatternKey1], [GHPLCCalcPatternKey2], [GHPLHCalcPatternKey1], [GHPLHCalcPatternKey2], [RefrigerantType]) VALUES (3, 2, 1, 3, 'GHP T1 マルチ', 2, 1, '', 'outdoorunit_ghp', '2', '', 2, 1, 1, 0, 100, 40, 40, '', 60, 1, 1, 1, 1, 1, 1);
INSERT INTO [OutdoorUnitDivision] ([Key], [Type], [IsMulti], [Order], [DivisionName], [TubingTableKey], [MaxOutdoorUnits], [MainUnitKey], [ImageName], [BranchGroupKey], [BranchGroupKey2], [HeaderBranchGroupKey], [BallvalveGroupKey], [AllowTriple], [GroupKey], [CalcPatternKey], [InverterFlg], [MaxMainTubeLength], [MaxFirstBranchLongestShortest], [MaxBranchToIndoor], [BalancePipeSize], [RefrigerantType]) VALUES (4, 1, 0, 4, 'E形 エスパシオ', 3, 1, '', 'outdoorunit_pac', '3', '', 0, 0, 1, 101, 0, 1, 0, 0, 15, '', 2);

CREATE TABLE [OutdoorUnit] (
  [Key] LONG NOT NULL DEFAULT 0,
  [DivisionKey] LONG,
  [GroupKey] LONG,
  [Type] LONG,
  [Order] LONG,
  [ModelName] TEXT NOT NULL DEFAULT '',
  [UnitSize] LONG,
  [TubingSizeTableKey] LONG,
  [MaxIndoorUnits] LONG,
  [HorsePower] CURRENCY,
  [NeedIceThermalUnits] LONG,
  [Cool50Hz] CURRENCY,
  [Cool60Hz] CURRENCY,
  [Hot50Hz] CURRENCY,
  [Hot60Hz] CURRENCY,
  [FrequencyKey] LONG,
  [GasPipeSize] CURRENCY,
  [DischargePipeSize] CURRENCY,
  [LiquidPipeSize] CURRENCY,
  [UnitCoef] CURRENCY,
  [LimitedCapacity] LONG,
  [MaxIndoorUnitCapacity] LONG,
  [InitialCharge] DOUBLE,
  [AddChargeEveryOutdoorUnit] DOUBLE,
  [ChargelessRefrigerantSingle] LONG,
  [ChargelessRefrigerantTwin] LONG,
  [ChargelessRefrigerantOverTriple] LONG,
  [SpecialActionKey] LONG,
  [AddCharge] DOUBLE,
  [NonFillupLength] DOUBLE,
  [BasicRefrigerant] DOUBLE,
  [AddRefrigerant] DOUBLE,
  [MaxOutdoorUnits] LONG,
  [MaxTubeLength] DOUBLE,
  [MaxTubeLength2] DOUBLE,
  [MaxBranchToIndoor] DOUBLE,
  [MaxTotalTubeLength] DOUBLE,
  [MaxEquivLength] DOUBLE,
  [MinEquivLength] DOUBLE,
  [Upper2ndBranchToIndoorUnit] DOUBLE,
  [MinElevation] DOUBLE,
  [MaxElevation] DOUBLE,
  [MaxElevationMode] LONG,
  [MaxIndoorUnitsElevation] DOUBLE,
  [MinCapacityRatio] LONG,
  [MaxCapacityRatio] LONG,
  [GHPTempCalcPatternKey] LONG,
  [GHPLCCalcPatternKey1] LONG,
  [GHPLCCalcPatternKey2] LONG,
  [GHPLHCalcPatternKey1] LONG,
  [GHPLHCalcPatternKey2] LONG,
  [InitialWaterFlow] DOUBLE,
  [Comment] TEXT NOT NULL DEFAULT '',
  [CoolInput] CURRENCY,
  [CoolHighPressure] CURRENCY,
  [CoolLowPressure] CURRENCY,
  [CoolFanCount] LONG,
  [CoolFanRPM] CURRENCY,
  [HeatInput] CURRENCY,
  [HeatHighPressure] CURRENCY,
  [HeatLowPressure] CURRENCY,
  [HeatFanCount] LONG,
  [HeatFanRPM] CURRENCY,
  [HeatInvCompRatedCycle] CURRENCY,
  [HeatInvCompMaxCycle] CURRENCY,
  [HeatInvExclusionCapacity] CURRENCY,
  [HeatFixedVelocityExclusionCapacity1] CURRENCY,
  [HeatFixedVelocityExclusionCapacity2] CURRENCY,
  [ToRatedCapacitySurplusEnergy50Hz] CURRENCY,
  [ToRatedCapacitySurplusEnergy60Hz] CURRENCY,
  [RatedCirculation50Hz] CURRENCY,
  [MaxCirculation50Hz] CURRENCY,
  [RatedCirculation60Hz] CURRENCY,
  [MaxCirculation60Hz] CURRENCY,
  [MaxPressure] CURRENCY,
  [PiRatio] CURRENCY,
  [PiRatioH] CURRENCY,
  [Unselect] BIT NOT NULL DEFAULT 0,
  [MaxElectricCurrent] DOUBLE,
  [MaxCompressorCapa] DOUBLE,
  [PowerSwitchSizeText] TEXT NOT NULL DEFAULT '',
  [ELBSizeText] TEXT NOT NULL DEFAULT '',
  [PowerSourceMinWidth] TEXT,
  [PowerSourceWidth1] TEXT,
  [PowerSourceWidth2] TEXT,
  [PowerSourceWidth3] TEXT,
  [PowerSourceWidth4] TEXT,
  [PowerSourceWidth5] TEXT,
  [PowerSourceWidth6] TEXT,
  [PowerSupplyKey] LONG,
  [ImageName] TEXT,
  [TopRowUnitCount] LONG,
  [SetKey1] LONG,
  [SetKey2] LONG,
  [SetKey3] LONG,
  [SetKey4] LONG,
  [SetKey5] LONG,
  [SetKey6] LONG,
  [SingleInstallationLargeIndoorUnit] BIT NOT NULL DEFAULT 0,
  [CleanlessPipingKit] TEXT NOT NULL DEFAULT '',
  [T1MaxRatioSystem1] LONG,
  [T1MaxRatioSystem2] LONG,
  [T1MaxRatioSystem3] LONG,
  [T1MaxRatioSystem6] LONG,
  [T1MaxRatioSystem7] LONG,
  [PAC_SPAC_TableKey] LONG,
  [PAC_FHR_TypeKey] LONG,
  [PAC_Tube_CalcPatternKey1] LONG,
  [PAC_Tube_CalcPatternKey2] LONG,
  [AddChargeTwin] LONG,
  [AddChargeTriple] LONG,
  [AddChargeDT1st] LONG,
  [AddChargeDT2nd] LONG,
  [Max_sDB] DOUBLE,
  [GHPIndoorCoefPattern] BIT
);
INSERT INTO [OutdoorUnit] ([Key], [DivisionKey], [GroupKey], [Type], [Order], [ModelName], [UnitSize], [TubingSizeTableKey], [MaxIndoorUnits], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [FrequencyKey], [GasPipeSize], [DischargePipeSize], [LiquidPipeSize], [UnitCoef], [InitialCharge], [AddChargeEveryOutdoorUnit], [MaxOutdoorUnits], [MaxTubeLength], [MaxTubeLength2], [MaxBranchToIndoor], [MaxTotalTubeLength], [MaxEquivLength], [MinEquivLength], [Upper2ndBranchToIndoorUnit], [MinElevation], [MaxElevation], [MaxElevationMode], [MaxIndoorUnitsElevation], [MinCapacityRatio], [MaxCapacityRatio], [Comment], [PiRatio], [PiRatioH], [Unselect], [MaxElectricCurrent], [MaxCompressorCapa], [PowerSwitchSizeText], [ELBSizeText], [PowerSourceWidth1], [PowerSourceWidth2], [PowerSourceWidth3], [PowerSourceWidth4], [PowerSourceWidth5], [PowerSourceWidth6], [PowerSupplyKey], [ImageName], [TopRowUnitCount], [CleanlessPipingKit], [CoolHighPressure], [CoolLowPressure], [HeatHighPressure], [HeatLowPressure], [CoolFanCount], [HeatFanCount], [CoolFanRPM], [HeatFanRPM], [ToRatedCapacitySurplusEnergy50Hz], [ToRatedCapacitySurplusEnergy60Hz], [RatedCirculation50Hz], [RatedCirculation60Hz], [MaxCirculation50Hz], [MaxCirculation60Hz], [MaxPressure]) VALUES (1, 1, 106, 1, 1, 'PA-P280UX', 280, 0, 16, 10, 28.0, 28.0, 31.5, 31.5, 0, 22.22, 0, 9.52, 1, 9.3, 0, 1, 165, 0, 40, 500, 190, 0, 0, -40, 50, 0, 15, 50, 130, '', 130, 130, 0, 24.0, 19.2, '30A', '30A 100mA', '5.5', '8', '8', '14', '14', '38', 2, 'outdoorunit_pac', 0, '', 2.9, 0.85, 2.6, 0.65, 1, 1, 800, 800, 1.2, 1.2, 300, 300, 400, 400, 4.15);
INSERT INTO [OutdoorUnit] ([Key], [DivisionKey], [GroupKey], [Type], [Order], [ModelName], [UnitSize], [TubingSizeTableKey], [MaxIndoorUnits], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [FrequencyKey], [GasPipeSize], [DischargePipeSize], [LiquidPipeSize], [UnitCoef], [InitialCharge], [AddChargeEveryOutdoorUnit], [MaxOutdoorUnits], [MaxTubeLength], [MaxTubeLength2], [MaxBranchToIndoor], [MaxTotalTubeLength], [MaxEquivLength], [MinEquivLength], [Upper2ndBranchToIndoorUnit], [MinElevation], [MaxElevation], [MaxElevationMode], [MaxIndoorUnitsElevation], [MinCapacityRatio], [MaxCapacityRatio], [Comment], [PiRatio], [PiRatioH], [Unselect], [MaxElectricCurrent], [MaxCompressorCapa], [PowerSwitchSizeText], [ELBSizeText], [PowerSourceWidth1], [PowerSourceWidth2], [PowerSourceWidth3], [PowerSourceWidth4], [PowerSourceWidth5], [PowerSourceWidth6], [PowerSupplyKey], [ImageName], [TopRowUnitCount], [CleanlessPipingKit], [CoolHighPressure], [CoolLowPressure], [HeatHighPressure], [HeatLowPressure], [CoolFanCount], [HeatFanCount], [CoolFanRPM], [HeatFanRPM], [ToRatedCapacitySurplusEnergy50Hz], [ToRatedCapacitySurplusEnergy60Hz], [RatedCirculation50Hz], [RatedCirculation60Hz], [MaxCirculation50Hz], [MaxCirculation60Hz], [MaxPressure]) VALUES (2, 1, 106, 1, 2, 'PA-P335UX', 335, 0, 20, 12, 33.5, 33.5, 37.5, 37.5, 0, 28.58, 0, 12.7, 1, 11.2, 0, 1, 165, 0, 40, 500, 190, 0, 0, -40, 50, 0, 15, 50, 130, '', 130, 130, 0, 28.0, 22.4, '40A', '40A 100mA', '8', '8', '14', '14', '22', '38', 2, 'outdoorunit_pac', 0, '', 2.9, 0.85, 2.6, 0.65, 1, 1, 800, 800, 1.2, 1.2, 300, 300, 400, 400, 4.15);
INSERT INTO [OutdoorUnit] ([Key], [DivisionKey], [GroupKey], [Type], [Order], [ModelName], [UnitSize], [TubingSizeTableKey], [MaxIndoorUnits], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [FrequencyKey], [GasPipeSize], [DischargePipeSize], [LiquidPipeSize], [UnitCoef], [InitialCharge], [AddChargeEveryOutdoorUnit], [MaxOutdoorUnits], [MaxTubeLength], [MaxTubeLength2], [MaxBranchToIndoor], [MaxTotalTubeLength], [MaxEquivLength], [MinEquivLength], [Upper2ndBranchToIndoorUnit], [MinElevation], [MaxElevation], [MaxElevationMode], [MaxIndoorUnitsElevation], [MinCapacityRatio], [MaxCapacityRatio], [Comment], [PiRatio], [PiRatioH], [Unselect], [MaxElectricCurrent], [MaxCompressorCapa], [PowerSwitchSizeText], [ELBSizeText], [PowerSourceWidth1], [PowerSourceWidth2], [PowerSourceWidth3], [PowerSourceWidth4], [PowerSourceWidth5], [PowerSourceWidth6], [PowerSupplyKey], [ImageName], [TopRowUnitCount], [CleanlessPipingKit], [CoolHighPressure], [CoolLowPressure], [HeatHighPressure], [HeatLowPressure], [CoolFanCount], [HeatFanCount], [CoolFanRPM], [HeatFanRPM], [ToRatedCapacitySurplusEnergy50Hz], [ToRatedCapacitySurplusEnergy60Hz], [RatedCirculation50Hz], [RatedCirculation60Hz], [MaxCirculation50Hz], [MaxCirculation60Hz], [MaxPressure]) VALUES (3, 1, 106, 1, 3, 'PA-P450UX', 450, 0, 26, 16, 45.0, 45.0, 50.0, 50.0, 0, 28.58, 0, 12.7, 1, 15.0, 0, 1, 165, 0, 40, 500, 190, 0, 0, -40, 50, 0, 15, 50, 130, '', 130, 130, 0, 36.0, 28.8, '50A', '50A 100mA', '14', '14', '14', '14', '22', '38', 2, 'outdoorunit_pac', 0, '', 2.9, 0.85, 2.6, 0.65, 1, 1, 800, 800, 1.2, 1.2, 300, 300, 400, 400, 4.15);
INSERT INTO [OutdoorUnit] ([Key], [DivisionKey], [GroupKey], [Type], [Order], [ModelName], [UnitSize], [TubingSizeTableKey], [MaxIndoorUnits], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [FrequencyKey], [GasPipeSize], [DischargePipeSize], [LiquidPipeSize], [UnitCoef], [InitialCharge], [AddChargeEveryOutdoorUnit], [MaxOutdoorUnits], [MaxTubeLength], [MaxTubeLength2], [MaxBranchToIndoor], [MaxTotalTubeLength], [MaxEquivLength], [MinEquivLength], [Upper2ndBranchToIndoorUnit], [MinElevation], [MaxElevation], [MaxElevationMode], [MaxIndoorUnitsElevation], [MinCapacityRatio], [MaxCapacityRatio], [Comment], [PiRatio], [PiRatioH], [Unselect], [MaxElectricCurrent], [MaxCompressorCapa], [PowerSwitchSizeText], [ELBSizeText], [PowerSourceWidth1], [PowerSourceWidth2], [PowerSourceWidth3], [PowerSourceWidth4], [PowerSourceWidth5], [PowerSourceWidth6], [PowerSupplyKey], [ImageName], [TopRowUnitCount], [CleanlessPipingKit], [CoolHighPressure], [CoolLowPressure], [HeatHighPressure], [HeatLowPressure], [CoolFanCount], [HeatFanCount], [CoolFanRPM], [HeatFanRPM], [ToRatedCapacitySurplusEnergy50Hz], [ToRatedCapacitySurplusEnergy60Hz], [RatedCirculation50Hz], [RatedCirculation60Hz], [MaxCirculation50Hz], [MaxCirculation60Hz], [MaxPressure]) VALUES (11, 2, 107, 1, 1, 'PA-P280UXR', 280, 0, 16, 10, 28.0, 28.0, 31.5, 31.5, 0, 22.22, 0, 9.52, 1, 9.3, 0, 1, 165, 0, 40, 500, 190, 0, 0, -40, 50, 0, 15, 50, 130, '', 130, 130, 0, 24.0, 19.2, '30A', '30A 100mA', '5.5', '8', '8', '14', '14', '38', 2, 'outdoorunit_pac', 0, '', 2.9, 0.85, 2.6, 0.65, 1, 1, 800, 800, 1.2, 1.2, 300, 300, 400, 400, 4.15);
INSERT INTO [OutdoorUnit] ([Key], [DivisionKey], [GroupKey], [Type], [Order], [ModelName], [UnitSize], [TubingSizeTableKey], [MaxIndoorUnits], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [FrequencyKey], [GasPipeSize], [DischargePipeSize], [LiquidPipeSize], [UnitCoef], [InitialCharge], [AddChargeEveryOutdoorUnit], [MaxOutdoorUnits], [MaxTubeLength], [MaxTubeLength2], [MaxBranchToIndoor], [MaxTotalTubeLength], [MaxEquivLength], [MinEquivLength], [Upper2ndBranchToIndoorUnit], [MinElevation], [MaxElevation], [MaxElevationMode], [MaxIndoorUnitsElevation], [MinCapacityRatio], [MaxCapacityRatio], [Comment], [PiRatio], [PiRatioH], [Unselect], [MaxElectricCurrent], [MaxCompressorCapa], [PowerSwitchSizeText], [ELBSizeText], [PowerSourceWidth1], [PowerSourceWidth2], [PowerSourceWidth3], [PowerSourceWidth4], [PowerSourceWidth5], [PowerSourceWidth6], [PowerSupplyKey], [ImageName], [TopRowUnitCount], [CleanlessPipingKit], [CoolHighPressure], [CoolLowPressure], [HeatHighPressure], [HeatLowPressure], [CoolFanCount], [HeatFanCount], [CoolFanRPM], [HeatFanRPM], [ToRatedCapacitySurplusEnergy50Hz], [ToRatedCapacitySurplusEnergy60Hz], [RatedCirculation50Hz], [RatedCirculation60Hz], [MaxCirculation50Hz], [MaxCirculation60Hz], [MaxPressure]) VALUES (12, 2, 107, 1, 2, 'PA-P335UXR', 335, 0, 20, 12, 33.5, 33.5, 37.5, 37.5, 0, 28.58, 0, 12.7, 1, 11.2, 0, 1, 165, 0, 40, 500, 190, 0, 0, -40, 50, 0, 15, 50, 130, '', 130, 130, 0, 28.0, 22.4, '40A', '40A 100mA', '8', '8', '14', '14', '22', '38', 2, 'outdoorunit_pac', 0, '', 2.9, 0.85, 2.6, 0.65, 1, 1, 800, 800, 1.2, 1.2, 300, 300, 400, 400, 4.15);
INSERT INTO [OutdoorUnit] ([Key], [DivisionKey], [GroupKey], [Type], [Order], [ModelName], [UnitSize], [TubingSizeTableKey], [MaxIndoorUnits], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [FrequencyKey], [GasPipeSize], [DischargePipeSize], [LiquidPipeSize], [UnitCoef], [InitialCharge], [AddChargeEveryOutdoorUnit], [MaxOutdoorUnits], [MaxTubeLength], [MaxTubeLength2], [MaxBranchToIndoor], [MaxTotalTubeLength], [MaxEquivLength], [MinEquivLength], [Upper2ndBranchToIndoorUnit], [MinElevation], [MaxElevation], [MaxElevationMode], [MaxIndoorUnitsElevation], [MinCapacityRatio], [MaxCapacityRatio], [GHPTempCalcPatternKey], [GHPLCCalcPatternKey1], [GHPLCCalcPatternKey2], [GHPLHCalcPatternKey1], [GHPLHCalcPatternKey2], [Comment], [PiRatio], [PiRatioH], [Unselect], [MaxElectricCurrent], [MaxCompressorCapa], [PowerSwitchSizeText], [ELBSizeText], [PowerSourceWidth1], [PowerSourceWidth2], [PowerSourceWidth3], [PowerSourceWidth4], [PowerSourceWidth5], [PowerSourceWidth6], [PowerSupplyKey], [ImageName], [TopRowUnitCount], [CleanlessPipingKit], [T1MaxRatioSystem1], [T1MaxRatioSystem2], [T1MaxRatioSystem3], [T1MaxRatioSystem6], [T1MaxRatioSystem7]) VALUES (21, 3, 1, 2, 1, 'GH-P450T1', 450, 0, 24, 16, 45.0, 45.0, 50.0, 50.0, 0, 28.58, 0, 12.7, 1, 15.0, 0, 1, 165, 0, 40, 500, 190, 0, 0, -40, 50, 0, 15, 50, 130, 1, 1, 1, 1, 1, '', 130, 130, 0, 10.0, 8.0, '20A', '20A 30mA', '2.0', '2.6', '3.5', '3.5', '8', '14', 2, 'outdoorunit_ghp', 0, '', 130, 130, 130, 130, 130);
INSERT INTO [OutdoorUnit] ([Key], [DivisionKey], [GroupKey], [Type], [Order], [ModelName], [UnitSize], [TubingSizeTableKey], [MaxIndoorUnits], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [FrequencyKey], [GasPipeSize], [DischargePipeSize], [LiquidPipeSize], [UnitCoef], [InitialCharge], [AddChargeEveryOutdoorUnit], [MaxOutdoorUnits], [MaxTubeLength], [MaxTubeLength2], [MaxBranchToIndoor], [MaxTotalTubeLength], [MaxEquivLength], [MinEquivLength], [Upper2ndBranchToIndoorUnit], [MinElevation], [MaxElevation], [MaxElevationMode], [MaxIndoorUnitsElevation], [MinCapacityRatio], [MaxCapacityRatio], [GHPTempCalcPatternKey], [GHPLCCalcPatternKey1], [GHPLCCalcPatternKey2], [GHPLHCalcPatternKey1], [GHPLHCalcPatternKey2], [Comment], [PiRatio], [PiRatioH], [Unselect], [MaxElectricCurrent], [MaxCompressorCapa], [PowerSwitchSizeText], [ELBSizeText], [PowerSourceWidth1], [PowerSourceWidth2], [PowerSourceWidth3], [PowerSourceWidth4], [PowerSourceWidth5], [PowerSourceWidth6], [PowerSupplyKey], [ImageName], [TopRowUnitCount], [CleanlessPipingKit], [T1MaxRatioSystem1], [T1MaxRatioSystem2], [T1MaxRatioSystem3], [T1MaxRatioSystem6], [T1MaxRatioSystem7]) VALUES (22, 3, 1, 2, 2, 'GH-P560T1', 560, 0, 30, 20, 56.0, 56.0, 63.0, 63.0, 0, 28.58, 0, 15.88, 1, 18.7, 0, 1, 165, 0, 40, 500, 190, 0, 0, -40, 50, 0, 15, 50, 130, 1, 1, 1, 1, 1, '', 130, 130, 0, 12.0, 9.6, '20A', '20A 30mA', '2.0', '3.5', '3.5', '5.5', '8', '14', 2, 'outdoorunit_ghp', 0, '', 130, 130, 130, 130, 130);
INSERT INTO [OutdoorUnit] ([Key], [DivisionKey], [GroupKey], [Type], [Order], [ModelName], [UnitSize], [TubingSizeTableKey], [MaxIndoorUnits], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [FrequencyKey], [GasPipeSize], [DischargePipeSize], [LiquidPipeSize], [UnitCoef], [InitialCharge], [AddChargeEveryOutdoorUnit], [MaxOutdoorUnits], [MaxTubeLength], [MaxTubeLength2], [MaxBranchToIndoor], [MaxTotalTubeLength], [MaxEquivLength], [MinEquivLength], [Upper2ndBranchToIndoorUnit], [MinElevation], [MaxElevation], [MaxElevationMode], [MaxIndoorUnitsElevation], [MinCapacityRatio], [MaxCapacityRatio], [Comment], [PiRatio], [PiRatioH], [Unselect], [MaxElectricCurrent], [MaxCompressorCapa], [PowerSwitchSizeText], [ELBSizeText], [PowerSourceMinWidth], [PowerSourceWidth1], [PowerSourceWidth2], [PowerSourceWidth3], [PowerSourceWidth4], [PowerSourceWidth5], [PowerSourceWidth6], [PowerSupplyKey], [ImageName], [TopRowUnitCount], [CleanlessPipingKit], [CoolHighPressure], [CoolLowPressure], [HeatHighPressure], [HeatLowPressure], [CoolFanCount], [HeatFanCount], [CoolFanRPM], [HeatFanRPM], [ToRatedCapacitySurplusEnergy50Hz], [ToRatedCapacitySurplusEnergy60Hz], [RatedCirculation50Hz], [RatedCirculation60Hz], [MaxCirculation50Hz], [MaxCirculation60Hz], [MaxPressure]) VALUES (31, 4, 101, 1, 1, 'PA-P80E', 80, 0, 1, 3, 8.0, 8.0, 9.0, 9.0, 0, 15.88, 0, 9.52, 1, 2.7, 0, 1, 50, 0, 15, 0, 70, 0, 0, -40, 50, 0, 0.5, 50, 130, '', 130, 130, 0, 16.0, 12.8, '20A', '20A 30mA', '2.0', '2.6', '5.5', '5.5', '8', '14', '22', 1, 'outdoorunit_pac', 0, '', 2.9, 0.85, 2.6, 0.65, 1, 1, 800, 800, 1.2, 1.2, 300, 300, 400, 400, 4.15);
INSERT INTO [OutdoorUnit] ([Key], [DivisionKey], [GroupKey], [Type], [Order], [ModelName], [UnitSize], [TubingSizeTableKey], [MaxIndoorUnits], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [FrequencyKey], [GasPipeSize], [DischargePipeSize], [LiquidPipeSize], [UnitCoef], [InitialCharge], [AddChargeEveryOutdoorUnit], [MaxOutdoorUnits], [MaxTubeLength], [MaxTubeLength2], [MaxBranchToIndoor], [MaxTotalTubeLength], [MaxEquivLength], [MinEquivLength], [Upper2ndBranchToIndoorUnit], [MinElevation], [MaxElevation], [MaxElevationMode], [MaxIndoorUnitsElevation], [MinCapacityRatio], [MaxCapacityRatio], [Comment], [PiRatio], [PiRatioH], [Unselect], [MaxElectricCurrent], [MaxCompressorCapa], [PowerSwitchSizeText], [ELBSizeText], [PowerSourceMinWidth], [PowerSourceWidth1], [PowerSourceWidth2], [PowerSourceWidth3], [PowerSourceWidth4], [PowerSourceWidth5], [PowerSourceWidth6], [PowerSupplyKey], [ImageName], [TopRowUnitCount], [CleanlessPipingKit], [CoolHighPressure], [CoolLowPressure], [HeatHighPressure], [HeatLowPressure], [CoolFanCount], [HeatFanCount], [CoolFanRPM], [HeatFanRPM], [ToRatedCapacitySurplusEnergy50Hz], [ToRatedCapacitySurplusEnergy60Hz], [RatedCirculation50Hz], [RatedCirculation60Hz], [MaxCirculation50Hz], [MaxCirculation60Hz], [MaxPressure]) VALUES (32, 4, 101, 1, 2, 'PA-P140E', 140, 0, 4, 5, 14.0, 14.0, 16.0, 16.0, 0, 15.88, 0, 9.52, 1, 4.7, 0, 1, 70, 0, 15, 0, 90, 0, 0, -40, 50, 0, 0.5, 50, 130, '', 130, 130, 0, 20.0, 16.0, '30A', '30A 30mA', '3.5', '3.5', '5.5', '8', '8', '14', '22', 2, 'outdoorunit_pac', 0, '', 2.9, 0.85, 2.6, 0.65, 1, 1, 800, 800, 1.2, 1.2, 300, 300, 400, 400, 4.15);

CREATE TABLE [IndoorUnitDivision] (
  [Key] LONG NOT NULL DEFAULT 0,
  [DivisionName] TEXT NOT NULL DEFAULT '',
  [Type] LONG NOT NULL DEFAULT 0,
  [Order] LONG NOT NULL DEFAULT 0,
  [ShortDivisionName] TEXT NOT NULL DEFAULT '',
  [CategoryKey] LONG,
  [DefaultRemoconKey] LONG,
  [AllowWirelessRemocon] BIT NOT NULL DEFAULT 0,
  [TwinOutdoorUnit] BIT NOT NULL DEFAULT 0,
  [SemisenFlg] BIT NOT NULL DEFAULT 0,
  [HighFreshFlg] BIT NOT NULL DEFAULT 0,
  [ActualCapacityCancelFlg] BIT NOT NULL DEFAULT 0,
  [PowerSupplyWiringTypeID] LONG,
  [IsOldGHP] BIT NOT NULL DEFAULT 0,
  [ImageName] TEXT,
  [OutdoorUnitDivisionKeys] TEXT,
  [HideOutdoorUnitKeys] TEXT
);
INSERT INTO [IndoorUnitDivision] ([Key], [DivisionName], [Type], [Order], [ShortDivisionName], [CategoryKey], [DefaultRemoconKey], [AllowWirelessRemocon], [PowerSupplyWiringTypeID], [ImageName], [OutdoorUnitDivisionKeys], [HideOutdoorUnitKeys]) VALUES (1, '天井カセット形４方向', 1, 1, '４方向', 1, 1, 1, 2, 'indoorunit_cassette', '1,2,4', '');
INSERT INTO [IndoorUnitDivision] ([Key], [DivisionName], [Type], [Order], [ShortDivisionName], [CategoryKey], [DefaultRemoconKey], [AllowWirelessRemocon], [PowerSupplyWiringTypeID], [ImageName], [OutdoorUnitDivisionKeys], [HideOutdoorUnitKeys]) VALUES (2, '壁掛形', 2, 2, '壁掛', 11, 1, 1, 2, 'indoorunit_wall', '3', '');

CREATE TABLE [IndoorUnit] (
  [Key] LONG NOT NULL DEFAULT 0,
  [DivisionKey] LONG NOT NULL DEFAULT 0,
  [Order] LONG NOT NULL DEFAULT 0,
  [ModelName] TEXT NOT NULL DEFAULT '',
  [UnitSize] LONG NOT NULL DEFAULT 0,
  [ImageName] TEXT,
  [HorsePower] CURRENCY,
  [Cool50Hz] CURRENCY,
  [Cool60Hz] CURRENCY,
  [Hot50Hz] CURRENCY,
  [Hot60Hz] CURRENCY,
  [UseHotCapa] BIT NOT NULL DEFAULT 0,
  [CoolMax1] CURRENCY,
  [CoolMax2] CURRENCY,
  [HotMax1] CURRENCY,
  [HotMax2] CURRENCY,
  [AddBranchKey11] LONG,
  [AddBranchKey12] LONG,
  [AddBranchKey21] LONG,
  [AddBranchKey22] LONG,
  [AddNewBranchKey11] LONG,
  [AddNewBranchKey12] LONG,
  [AddNewBranchKey21] LONG,
  [AddNewBranchKey22] LONG,
  [RAPValveKey1] LONG,
  [RAPValveKey2] LONG,
  [GasPipeSize] CURRENCY,
  [LiquidPipeSize] CURRENCY,
  [HeaterCapa] CURRENCY,
  [TwinOnly] BIT NOT NULL DEFAULT 0,
  [PowerSupplyKey] LONG,
  [PowerSwitchSizeText] TEXT NOT NULL DEFAULT '',
  [ELBSizeText] TEXT NOT NULL DEFAULT '',
  [PowerSupplyWiringTypeID] LONG,
  [In1MinWidth] TEXT,
  [In2MinWidth] TEXT,
  [In3MinWidth] TEXT,
  [In4MinWidth] TEXT,
  [In1Length1] TEXT,
  [In1Length2] TEXT,
  [In1Length3] TEXT,
  [In1Length4] TEXT,
  [In1Length5] TEXT,
  [In1Length6] TEXT,
  [In2Length1] TEXT,
  [In2Length2] TEXT,
  [In2Length3] TEXT,
  [In2Length4] TEXT,
  [In2Length5] TEXT,
  [In2Length6] TEXT,
  [In3Length1] TEXT,
  [In3Length2] TEXT,
  [In3Length3] TEXT,
  [In3Length4] TEXT,
  [In3Length5] TEXT,
  [In3Length6] TEXT,
  [In4Length1] TEXT,
  [In4Length2] TEXT,
  [In4Length3] TEXT,
  [In4Length4] TEXT,
  [In4Length5] TEXT,
  [In4Length6] TEXT,
  [MaxElectricCurrent50Hz] DOUBLE,
  [MaxElectricCurrent60Hz] DOUBLE,
  [HideFlg] BIT NOT NULL DEFAULT 0,
  [EcoNaviKey] LONG,
  [FrequencyKey] LONG
);
INSERT INTO [IndoorUnit] ([Key], [DivisionKey], [Order], [ModelName], [UnitSize], [ImageName], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [GasPipeSize], [LiquidPipeSize], [PowerSupplyKey], [PowerSwitchSizeText], [ELBSizeText], [PowerSupplyWiringTypeID], [In1MinWidth], [In2MinWidth], [In3MinWidth], [In4MinWidth], [In1Length1], [In1Length2], [In1Length3], [In1Length4], [In1Length5], [In1Length6], [In2Length1], [In2Length2], [In2Length3], [In2Length4], [In2Length5], [In2Length6], [In3Length1], [In3Length2], [In3Length3], [In3Length4], [In3Length5], [In3Length6], [In4Length1], [In4Length2], [In4Length3], [In4Length4], [In4Length5], [In4Length6], [MaxElectricCurrent50Hz], [MaxElectricCurrent60Hz], [EcoNaviKey], [FrequencyKey]) VALUES (1, 1, 1, 'PL-P22K', 22, 'indoorunit_cassette', 0.8, 2.2, 2.2, 2.5, 2.5, 12.7, 6.35, 1, '', '', 0, '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '2.0', '1.6', '1.6', '1.6', '1.6', '1.6', '2.6', 0.5, 0.5, 0, 0);
INSERT INTO [IndoorUnit] ([Key], [DivisionKey], [Order], [ModelName], [UnitSize], [ImageName], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [GasPipeSize], [LiquidPipeSize], [PowerSupplyKey], [PowerSwitchSizeText], [ELBSizeText], [PowerSupplyWiringTypeID], [In1MinWidth], [In2MinWidth], [In3MinWidth], [In4MinWidth], [In1Length1], [In1Length2], [In1Length3], [In1Length4], [In1Length5], [In1Length6], [In2Length1], [In2Length2], [In2Length3], [In2Length4], [In2Length5], [In2Length6], [In3Length1], [In3Length2], [In3Length3], [In3Length4], [In3Length5], [In3Length6], [In4Length1], [In4Length2], [In4Length3], [In4Length4], [In4Length5], [In4Length6], [MaxElectricCurrent50Hz], [MaxElectricCurrent60Hz], [EcoNaviKey], [FrequencyKey]) VALUES (2, 1, 2, 'PL-P28K', 28, 'indoorunit_cassette', 1.0, 2.8, 2.8, 3.1, 3.1, 12.7, 6.35, 1, '', '', 0, '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '2.0', '1.6', '1.6', '1.6', '1.6', '1.6', '2.6', 0.5, 0.5, 0, 0);
INSERT INTO [IndoorUnit] ([Key], [DivisionKey], [Order], [ModelName], [UnitSize], [ImageName], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [GasPipeSize], [LiquidPipeSize], [PowerSupplyKey], [PowerSwitchSizeText], [ELBSizeText], [PowerSupplyWiringTypeID], [In1MinWidth], [In2MinWidth], [In3MinWidth], [In4MinWidth], [In1Length1], [In1Length2], [In1Length3], [In1Length4], [In1Length5], [In1Length6], [In2Length1], [In2Length2], [In2Length3], [In2Length4], [In2Length5], [In2Length6], [In3Length1], [In3Length2], [In3Length3], [In3Length4], [In3Length5], [In3Length6], [In4Length1], [In4Length2], [In4Length3], [In4Length4], [In4Length5], [In4Length6], [MaxElectricCurrent50Hz], [MaxElectricCurrent60Hz], [EcoNaviKey], [FrequencyKey]) VALUES (3, 1, 3, 'PL-P36K', 36, 'indoorunit_cassette', 1.3, 3.6, 3.6, 4.0, 4.0, 12.7, 6.35, 1, '', '', 0, '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '2.0', '1.6', '1.6', '1.6', '1.6', '1.6', '2.6', 0.5, 0.5, 0, 0);
INSERT INTO [IndoorUnit] ([Key], [DivisionKey], [Order], [ModelName], [UnitSize], [ImageName], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [GasPipeSize], [LiquidPipeSize], [PowerSupplyKey], [PowerSwitchSizeText], [ELBSizeText], [PowerSupplyWiringTypeID], [In1MinWidth], [In2MinWidth], [In3MinWidth], [In4MinWidth], [In1Length1], [In1Length2], [In1Length3], [In1Length4], [In1Length5], [In1Length6], [In2Length1], [In2Length2], [In2Length3], [In2Length4], [In2Length5], [In2Length6], [In3Length1], [In3Length2], [In3Length3], [In3Length4], [In3Length5], [In3Length6], [In4Length1], [In4Length2], [In4Length3], [In4Length4], [In4Length5], [In4Length6], [MaxElectricCurrent50Hz], [MaxElectricCurrent60Hz], [EcoNaviKey], [FrequencyKey]) VALUES (4, 1, 4, 'PL-P45K', 45, 'indoorunit_cassette', 1.6, 4.5, 4.5, 5.0, 5.0, 12.7, 6.35, 1, '', '', 0, '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '2.0', '1.6', '1.6', '1.6', '1.6', '1.6', '2.6', 0.5, 0.5, 0, 0);
INSERT INTO [IndoorUnit] ([Key], [DivisionKey], [Order], [ModelName], [UnitSize], [ImageName], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [GasPipeSize], [LiquidPipeSize], [PowerSupplyKey], [PowerSwitchSizeText], [ELBSizeText], [PowerSupplyWiringTypeID], [In1MinWidth], [In2MinWidth], [In3MinWidth], [In4MinWidth], [In1Length1], [In1Length2], [In1Length3], [In1Length4], [In1Length5], [In1Length6], [In2Length1], [In2Length2], [In2Length3], [In2Length4], [In2Length5], [In2Length6], [In3Length1], [In3Length2], [In3Length3], [In3Length4], [In3Length5], [In3Length6], [In4Length1], [In4Length2], [In4Length3], [In4Length4], [In4Length5], [In4Length6], [MaxElectricCurrent50Hz], [MaxElectricCurrent60Hz], [EcoNaviKey], [FrequencyKey]) VALUES (5, 1, 5, 'PL-P56K', 56, 'indoorunit_cassette', 2.0, 5.6, 5.6, 6.3, 6.3, 15.88, 9.52, 1, '', '', 0, '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '2.0', '1.6', '1.6', '1.6', '1.6', '1.6', '2.6', 0.5, 0.5, 0, 0);
INSERT INTO [IndoorUnit] ([Key], [DivisionKey], [Order], [ModelName], [UnitSize], [ImageName], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [GasPipeSize], [LiquidPipeSize], [PowerSupplyKey], [PowerSwitchSizeText], [ELBSizeText], [PowerSupplyWiringTypeID], [In1MinWidth], [In2MinWidth], [In3MinWidth], [In4MinWidth], [In1Length1], [In1Length2], [In1Length3], [In1Length4], [In1Length5], [In1Length6], [In2Length1], [In2Length2], [In2Length3], [In2Length4], [In2Length5], [In2Length6], [In3Length1], [In3Length2], [In3Length3], [In3Length4], [In3Length5], [In3Length6], [In4Length1], [In4Length2], [In4Length3], [In4Length4], [In4Length5], [In4Length6], [MaxElectricCurrent50Hz], [MaxElectricCurrent60Hz], [EcoNaviKey], [FrequencyKey]) VALUES (6, 1, 6, 'PL-P71K', 71, 'indoorunit_cassette', 2.5, 7.1, 7.1, 8.0, 8.0, 15.88, 9.52, 1, '', '', 0, '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '2.0', '1.6', '1.6', '1.6', '1.6', '1.6', '2.6', 0.5, 0.5, 0, 0);
INSERT INTO [IndoorUnit] ([Key], [DivisionKey], [Order], [ModelName], [UnitSize], [ImageName], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [GasPipeSize], [LiquidPipeSize], [PowerSupplyKey], [PowerSwitchSizeText], [ELBSizeText], [PowerSupplyWiringTypeID], [In1MinWidth], [In2MinWidth], [In3MinWidth], [In4MinWidth], [In1Length1], [In1Length2], [In1Length3], [In1Length4], [In1Length5], [In1Length6], [In2Length1], [In2Length2], [In2Length3], [In2Length4], [In2Length5], [In2Length6], [In3Length1], [In3Length2], [In3Length3], [In3Length4], [In3Length5], [In3Length6], [In4Length1], [In4Length2], [In4Length3], [In4Length4], [In4Length5], [In4Length6], [MaxElectricCurrent50Hz], [MaxElectricCurrent60Hz], [EcoNaviKey], [FrequencyKey]) VALUES (7, 1, 7, 'PL-P80K', 80, 'indoorunit_cassette', 2.9, 8.0, 8.0, 9.0, 9.0, 15.88, 9.52, 1, '', '', 0, '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '2.0', '1.6', '1.6', '1.6', '1.6', '1.6', '2.6', 0.5, 0.5, 0, 0);
INSERT INTO [IndoorUnit] ([Key], [DivisionKey], [Order], [ModelName], [UnitSize], [ImageName], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [GasPipeSize], [LiquidPipeSize], [PowerSupplyKey], [PowerSwitchSizeText], [ELBSizeText], [PowerSupplyWiringTypeID], [In1MinWidth], [In2MinWidth], [In3MinWidth], [In4MinWidth], [In1Length1], [In1Length2], [In1Length3], [In1Length4], [In1Length5], [In1Length6], [In2Length1], [In2Length2], [In2Length3], [In2Length4], [In2Length5], [In2Length6], [In3Length1], [In3Length2], [In3Length3], [In3Length4], [In3Length5], [In3Length6], [In4Length1], [In4Length2], [In4Length3], [In4Length4], [In4Length5], [In4Length6], [MaxElectricCurrent50Hz], [MaxElectricCurrent60Hz], [EcoNaviKey], [FrequencyKey]) VALUES (8, 1, 8, 'PL-P112K', 112, 'indoorunit_cassette', 4.0, 11.2, 11.2, 12.5, 12.5, 15.88, 9.52, 1, '', '', 0, '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '2.0', '1.6', '1.6', '1.6', '1.6', '1.6', '2.6', 0.5, 0.5, 0, 0);
INSERT INTO [IndoorUnit] ([Key], [DivisionKey], [Order], [ModelName], [UnitSize], [ImageName], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [GasPipeSize], [LiquidPipeSize], [PowerSupplyKey], [PowerSwitchSizeText], [ELBSizeText], [PowerSupplyWiringTypeID], [In1MinWidth], [In2MinWidth], [In3MinWidth], [In4MinWidth], [In1Length1], [In1Length2], [In1Length3], [In1Length4], [In1Length5], [In1Length6], [In2Length1], [In2Length2], [In2Length3], [In2Length4], [In2Length5], [In2Length6], [In3Length1], [In3Length2], [In3Length3], [In3Length4], [In3Length5], [In3Length6], [In4Length1], [In4Length2], [In4Length3], [In4Length4], [In4Length5], [In4Length6], [MaxElectricCurrent50Hz], [MaxElectricCurrent60Hz], [EcoNaviKey], [FrequencyKey]) VALUES (9, 1, 9, 'PL-P140K', 140, 'indoorunit_cassette', 5.0, 14.0, 14.0, 15.7, 15.7, 15.88, 9.52, 1, '', '', 0, '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '2.0', '1.6', '1.6', '1.6', '1.6', '1.6', '2.6', 0.5, 0.5, 0, 0);
INSERT INTO [IndoorUnit] ([Key], [DivisionKey], [Order], [ModelName], [UnitSize], [ImageName], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [GasPipeSize], [LiquidPipeSize], [PowerSupplyKey], [PowerSwitchSizeText], [ELBSizeText], [PowerSupplyWiringTypeID], [In1MinWidth], [MaxElectricCurrent50Hz], [MaxElectricCurrent60Hz], [EcoNaviKey], [FrequencyKey]) VALUES (10, 2, 1, 'PK-P22K', 22, 'indoorunit_wall', 0.8, 2.2, 2.2, 2.5, 2.5, 12.7, 6.35, 1, '', '', 0, '1.6', 0.5, 0.5, 0, 0);
INSERT INTO [IndoorUnit] ([Key], [DivisionKey], [Order], [ModelName], [UnitSize], [ImageName], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [GasPipeSize], [LiquidPipeSize], [PowerSupplyKey], [PowerSwitchSizeText], [ELBSizeText], [PowerSupplyWiringTypeID], [In1MinWidth], [MaxElectricCurrent50Hz], [MaxElectricCurrent60Hz], [EcoNaviKey], [FrequencyKey]) VALUES (11, 2, 2, 'PK-P28K', 28, 'indoorunit_wall', 1.0, 2.8, 2.8, 3.1, 3.1, 12.7, 6.35, 1, '', '', 0, '1.6', 0.5, 0.5, 0, 0);
INSERT INTO [IndoorUnit] ([Key], [DivisionKey], [Order], [ModelName], [UnitSize], [ImageName], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [GasPipeSize], [LiquidPipeSize], [PowerSupplyKey], [PowerSwitchSizeText], [ELBSizeText], [PowerSupplyWiringTypeID], [In1MinWidth], [MaxElectricCurrent50Hz], [MaxElectricCurrent60Hz], [EcoNaviKey], [FrequencyKey]) VALUES (12, 2, 3, 'PK-P36K', 36, 'indoorunit_wall', 1.3, 3.6, 3.6, 4.0, 4.0, 12.7, 6.35, 1, '', '', 0, '1.6', 0.5, 0.5, 0, 0);
INSERT INTO [IndoorUnit] ([Key], [DivisionKey], [Order], [ModelName], [UnitSize], [ImageName], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [GasPipeSize], [LiquidPipeSize], [PowerSupplyKey], [PowerSwitchSizeText], [ELBSizeText], [PowerSupplyWiringTypeID], [In1MinWidth], [MaxElectricCurrent50Hz], [MaxElectricCurrent60Hz], [EcoNaviKey], [FrequencyKey]) VALUES (13, 2, 4, 'PK-P45K', 45, 'indoorunit_wall', 1.6, 4.5, 4.5, 5.0, 5.0, 12.7, 6.35, 1, '', '', 0, '1.6', 0.5, 0.5, 0, 0);
INSERT INTO [IndoorUnit] ([Key], [DivisionKey], [Order], [ModelName], [UnitSize], [ImageName], [HorsePower], [Cool50Hz], [Cool60Hz], [Hot50Hz], [Hot60Hz], [GasPipeSize], [LiquidPipeSize], [PowerSupplyKey], [PowerSwitchSizeText], [ELBSizeText], [PowerSupplyWiringTypeID], [In1MinWidth], [MaxElectricCurrent50Hz], [MaxElectricCurrent60Hz], [EcoNaviKey], [FrequencyKey]) VALUES (14, 2, 5, 'PK-P56K', 56, 'indoorunit_wall', 2.0, 5.6, 5.6, 6.3, 6.3, 15.88, 9.52, 1, '', '', 0, '1.6', 0.5, 0.5, 0, 0);

CREATE TABLE [Tubing Size] (
  [Key] LONG NOT NULL DEFAULT 0,
  [Order] LONG NOT NULL DEFAULT 0,
  [Mark] TEXT NOT NULL DEFAULT '',
  [TubeType] LONG NOT NULL DEFAULT 0,
  [GasPipeSize] CURRENCY,
  [LiquidPipeSize] CURRENCY,
  [DischargePipeSize] CURRENCY,
  [SizeUpCoef] CURRENCY,
  [AddCharge1] DOUBLE,
  [AddCharge2] DOUBLE,
  [AddCharge3] DOUBLE,
  [AddCharge4] DOUBLE,
  [AddCharge5] DOUBLE,
  [SizeUpID1] LONG,
  [SizeUpID2] LONG,
  [SizeUpID3] LONG,
  [SizeUpID4] LONG,
  [SizeUpID5] LONG,
  [SizeUpID6] LONG
);
INSERT INTO [Tubing Size] ([Key], [Order], [Mark], [TubeType], [GasPipeSize], [LiquidPipeSize], [DischargePipeSize], [SizeUpCoef], [AddCharge1], [AddCharge2], [AddCharge3], [AddCharge4], [AddCharge5], [SizeUpID1], [SizeUpID2], [SizeUpID3], [SizeUpID4], [SizeUpID5], [SizeUpID6]) VALUES (1, 1, 'A', 1, 6.35, 3.18, 0, 1, 0.01, 0.01, 0.01, 0.01, 0.01, 2, 2, 2, 2, 2, 2);
INSERT INTO [Tubing Size] ([Key], [Order], [Mark], [TubeType], [GasPipeSize], [LiquidPipeSize], [DischargePipeSize], [SizeUpCoef], [AddCharge1], [AddCharge2], [AddCharge3], [AddCharge4], [AddCharge5], [SizeUpID1], [SizeUpID2], [SizeUpID3], [SizeUpID4], [SizeUpID5], [SizeUpID6]) VALUES (2, 2, 'B', 1, 9.52, 6.35, 0, 1, 0.02, 0.02, 0.02, 0.02, 0.02, 3, 3, 3, 3, 3, 3);
INSERT INTO [Tubing Size] ([Key], [Order], [Mark], [TubeType], [GasPipeSize], [LiquidPipeSize], [DischargePipeSize], [SizeUpCoef], [AddCharge1], [AddCharge2], [AddCharge3], [AddCharge4], [AddCharge5], [SizeUpID1], [SizeUpID2], [SizeUpID3], [SizeUpID4], [SizeUpID5], [SizeUpID6]) VALUES (3, 3, 'C', 1, 12.7, 6.35, 0, 1, 0.02, 0.02, 0.02, 0.02, 0.02, 4, 4, 4, 4, 4, 4);
INSERT INTO [Tubing Size] ([Key], [Order], [Mark], [TubeType], [GasPipeSize], [LiquidPipeSize], [DischargePipeSize], [SizeUpCoef], [AddCharge1], [AddCharge2], [AddCharge3], [AddCharge4], [AddCharge5], [SizeUpID1], [SizeUpID2], [SizeUpID3], [SizeUpID4], [SizeUpID5], [SizeUpID6]) VALUES (4, 4, 'D', 1, 15.88, 9.52, 0, 1, 0.06, 0.06, 0.06, 0.06, 0.06, 5, 5, 5, 5, 5, 5);
INSERT INTO [Tubing Size] ([Key], [Order], [Mark], [TubeType], [GasPipeSize], [LiquidPipeSize], [DischargePipeSize], [SizeUpCoef], [AddCharge1], [AddCharge2], [AddCharge3], [AddCharge4], [AddCharge5], [SizeUpID1], [SizeUpID2], [SizeUpID3], [SizeUpID4], [SizeUpID5], [SizeUpID6]) VALUES (5, 5, 'E', 1, 19.05, 9.52, 0, 1, 0.06, 0.06, 0.06, 0.06, 0.06, 6, 6, 6, 6, 6, 6);
INSERT INTO [Tubing Size] ([Key], [Order], [Mark], [TubeType], [GasPipeSize], [LiquidPipeSize], [DischargePipeSize], [SizeUpCoef], [AddCharge1], [AddCharge2], [AddCharge3], [AddCharge4], [AddCharge5], [SizeUpID1], [SizeUpID2], [SizeUpID3], [SizeUpID4], [SizeUpID5], [SizeUpID6]) VALUES (6, 6, 'F', 1, 22.22, 9.52, 0, 1, 0.06, 0.06, 0.06, 0.06, 0.06, 7, 7, 7, 7, 7, 7);
INSERT INTO [Tubing Size] ([Key], [Order], [Mark], [TubeType], [GasPipeSize], [LiquidPipeSize], [DischargePipeSize], [SizeUpCoef], [AddCharge1], [AddCharge2], [AddCharge3], [AddCharge4], [AddCharge5], [SizeUpID1], [SizeUpID2], [SizeUpID3], [SizeUpID4], [SizeUpID5], [SizeUpID6]) VALUES (7, 7, 'G', 1, 25.4, 12.7, 0, 1, 0.12, 0.12, 0.12, 0.12, 0.12, 8, 8, 8, 8, 8, 8);
INSERT INTO [Tubing Size] ([Key], [Order], [Mark], [TubeType], [GasPipeSize], [LiquidPipeSize], [DischargePipeSize], [SizeUpCoef], [AddCharge1], [AddCharge2], [AddCharge3], [AddCharge4], [AddCharge5], [SizeUpID1], [SizeUpID2], [SizeUpID3], [SizeUpID4], [SizeUpID5], [SizeUpID6]) VALUES (8, 8, 'H', 1, 28.58, 12.7, 0, 1, 0.12, 0.12, 0.12, 0.12, 0.12, 9, 9, 9, 9, 9, 9);
INSERT INTO [Tubing Size] ([Key], [Order], [Mark], [TubeType], [GasPipeSize], [LiquidPipeSize], [DischargePipeSize], [SizeUpCoef], [AddCharge1], [AddCharge2], [AddCharge3], [AddCharge4], [AddCharge5], [SizeUpID1], [SizeUpID2], [SizeUpID3], [SizeUpID4], [SizeUpID5], [SizeUpID6]) VALUES (9, 9, 'I', 1, 31.75, 15.88, 0, 1, 0.18, 0.18, 0.18, 0.18, 0.18, 10, 10, 10, 10, 10, 10);
INSERT INTO [Tubing Size] ([Key], [Order], [Mark], [TubeType], [GasPipeSize], [LiquidPipeSize], [DischargePipeSize], [SizeUpCoef], [AddCharge1], [AddCharge2], [AddCharge3], [AddCharge4], [AddCharge5], [SizeUpID1], [SizeUpID2], [SizeUpID3], [SizeUpID4], [SizeUpID5], [SizeUpID6]) VALUES (10, 10, 'J', 1, 38.1, 19.05, 0, 1, 0.27, 0.27, 0.27, 0.27, 0.27, 11, 11, 11, 11, 11, 11);
INSERT INTO [Tubing Size] ([Key], [Order], [Mark], [TubeType], [GasPipeSize], [LiquidPipeSize], [DischargePipeSize], [SizeUpCoef], [AddCharge1], [AddCharge2], [AddCharge3], [AddCharge4], [AddCharge5], [SizeUpID1], [SizeUpID2], [SizeUpID3], [SizeUpID4], [SizeUpID5], [SizeUpID6]) VALUES (11, 11, 'K', 1, 41.28, 19.05, 0, 1, 0.27, 0.27, 0.27, 0.27, 0.27, 0, 0, 0, 0, 0, 0);

-- SetBranchSize (TubingSystem.ChargeAndBranchSize) takes the first row of the division's group whose Capacity and
-- MaxGasPipeSize hold the branch; InOut 0 fits branches on either side.
-- ReferKey1 and ReferKey2 are the Keys of the two parts of a set (FixedBranch.SetBranches); no row here is a set.
CREATE TABLE [Branch] (
  [Key] LONG NOT NULL DEFAULT 0,
  [ModelName] TEXT NOT NULL DEFAULT '',
  [GroupKey] LONG NOT NULL DEFAULT 0,
  [Order] LONG NOT NULL DEFAULT 0,
  [DivisionName] TEXT,
  [EnergyTypeBitFlg] LONG NOT NULL DEFAULT 0,
  [3WayFlg] BIT NOT NULL DEFAULT 0,
  [InOut] LONG NOT NULL DEFAULT 0,
  [TripleFlg] BIT NOT NULL DEFAULT 0,
  [TeesFlg] BIT NOT NULL DEFAULT 0,
  [MaxCapacity] DOUBLE,
  [Capacity] DOUBLE,
  [Capacity2] DOUBLE,
  [MaxGasPipeSize] DOUBLE,
  [GenerationNumber] LONG NOT NULL DEFAULT 0,
  [ReferKey1] LONG,
  [ReferKey2] LONG
);
INSERT INTO [Branch] ([Key], [ModelName], [GroupKey], [Order], [DivisionName], [EnergyTypeBitFlg], [InOut], [MaxCapacity], [Capacity], [Capacity2], [MaxGasPipeSize], [GenerationNumber]) VALUES (1, 'CMY-Y102S-G2', 1, 1, '分岐管', 1, 0, 20.0, 20.0, 0, 19.05, 1);
INSERT INTO [Branch] ([Key], [ModelName], [GroupKey], [Order], [DivisionName], [EnergyTypeBitFlg], [InOut], [MaxCapacity], [Capacity], [Capacity2], [MaxGasPipeSize], [GenerationNumber]) VALUES (2, 'CMY-Y102L-G2', 1, 2, '分岐管', 1, 0, 35.0, 35.0, 0, 28.58, 1);
INSERT INTO [Branch] ([Key], [ModelName], [GroupKey], [Order], [DivisionName], [EnergyTypeBitFlg], [InOut], [MaxCapacity], [Capacity], [Capacity2], [MaxGasPipeSize], [GenerationNumber]) VALUES (3, 'CMY-Y202-G2', 1, 3, '分岐管', 1, 0, 75.0, 75.0, 0, 41.28, 1);
INSERT INTO [Branch] ([Key], [ModelName], [GroupKey], [Order], [DivisionName], [EnergyTypeBitFlg], [InOut], [MaxCapacity], [Capacity], [Capacity2], [MaxGasPipeSize], [GenerationNumber]) VALUES (11, 'GBK-20', 2, 1, '分岐管', 2, 0, 28.0, 28.0, 0, 22.22, 1);
INSERT INTO [Branch] ([Key], [ModelName], [GroupKey], [Order], [DivisionName], [EnergyTypeBitFlg], [InOut], [MaxCapacity], [Capacity], [Capacity2], [MaxGasPipeSize], [GenerationNumber]) VALUES (12, 'GBK-60', 2, 2, '分岐管', 2, 0, 75.0, 75.0, 0, 41.28, 1);
INSERT INTO [Branch] ([Key], [ModelName], [GroupKey], [Order], [DivisionName], [EnergyTypeBitFlg], [InOut], [MaxCapacity], [Capacity], [Capacity2], [MaxGasPipeSize], [GenerationNumber]) VALUES (21, 'MSDD-50TR-E', 3, 1, 'ツイン分岐管', 1, 0, 16.0, 16.0, 0, 15.88, 1);
INSERT INTO [Branch] ([Key], [ModelName], [GroupKey], [Order], [DivisionName], [EnergyTypeBitFlg], [InOut], [TripleFlg], [MaxCapacity], [Capacity], [Capacity2], [MaxGasPipeSize], [GenerationNumber]) VALUES (22, 'MSDT-111R-E', 3, 2, 'トリプル分岐管', 1, 1, 1, 16.0, 0, 0, 15.88, 1);

CREATE TABLE [Header Joint] (
  [Key] LONG NOT NULL DEFAULT 0,
  [ModelName] TEXT NOT NULL DEFAULT '',
  [Order] LONG NOT NULL DEFAULT 0,
  [GroupKey] LONG NOT NULL DEFAULT 0,
  [DivisionName] TEXT,
  [ErergyTypeBitFlg] LONG NOT NULL DEFAULT 0,
  [TubeTypeBitFlg] LONG NOT NULL DEFAULT 0,
  [Capacity] DOUBLE,
  [OutdoorUnitCapacity] DOUBLE,
  [MaxGas] DOUBLE,
  [MinGas] DOUBLE,
  [MaxLiquid] DOUBLE,
  [MinLiquid] DOUBLE
);
INSERT INTO [Header Joint] ([Key], [ModelName], [Order], [GroupKey], [DivisionName], [ErergyTypeBitFlg], [TubeTypeBitFlg], [Capacity], [OutdoorUnitCapacity], [MaxGas], [MinGas], [MaxLiquid], [MinLiquid]) VALUES (1, 'CMY-Y104-G', 1, 1, 'ヘッダー', 1, 1, 35.0, 56.0, 28.58, 12.7, 12.7, 6.35);
INSERT INTO [Header Joint] ([Key], [ModelName], [Order], [GroupKey], [DivisionName], [ErergyTypeBitFlg], [TubeTypeBitFlg], [Capacity], [OutdoorUnitCapacity], [MaxGas], [MinGas], [MaxLiquid], [MinLiquid]) VALUES (2, 'GHJ-4', 1, 2, 'ヘッダー', 2, 1, 45.0, 56.0, 28.58, 12.7, 15.88, 6.35);

CREATE TABLE [SV Kit] (
  [Key] LONG NOT NULL DEFAULT 0,
  [ModelName] TEXT,
  [Order] LONG,
  [GroupKey] LONG,
  [ReferKey1] LONG,
  [ReferKey2] LONG,
  [DivisionName] TEXT,
  [Capacity] DOUBLE,
  [Count] LONG
);
INSERT INTO [SV Kit] ([Key], [ModelName], [Order], [GroupKey], [ReferKey1], [ReferKey2], [DivisionName], [Capacity], [Count]) VALUES (1, 'SVK-1', 1, 1, 0, 0, '電磁弁キット', 16.0, 1);

CREATE TABLE [Ball Valve] (
  [Key] LONG NOT NULL DEFAULT 0,
  [ModelName] TEXT NOT NULL DEFAULT '',
  [Order] LONG NOT NULL DEFAULT 0,
  [GroupKey] LONG NOT NULL DEFAULT 0,
  [DivisionName] TEXT,
  [TypeBitFlg] LONG NOT NULL DEFAULT 0,
  [TubeTypeBitFlg] LONG NOT NULL DEFAULT 0,
  [Capacity] DOUBLE,
  [ForDischargePipe] BIT NOT NULL DEFAULT 0,
  [GasPipeSize] DOUBLE,
  [LiquidPipeSize] DOUBLE
);
INSERT INTO [Ball Valve] ([Key], [ModelName], [Order], [GroupKey], [DivisionName], [TypeBitFlg], [TubeTypeBitFlg], [Capacity], [GasPipeSize], [LiquidPipeSize]) VALUES (1, 'BV-28', 1, 1, 'ボールバルブ', 3, 1, 28.0, 22.22, 9.52);
INSERT INTO [Ball Valve] ([Key], [ModelName], [Order], [GroupKey], [DivisionName], [TypeBitFlg], [TubeTypeBitFlg], [Capacity], [GasPipeSize], [LiquidPipeSize]) VALUES (2, 'BV-56', 2, 1, 'ボールバルブ', 3, 1, 56.0, 28.58, 15.88);
INSERT INTO [Ball Valve] ([Key], [ModelName], [Order], [GroupKey], [DivisionName], [TypeBitFlg], [TubeTypeBitFlg], [Capacity], [GasPipeSize], [LiquidPipeSize]) VALUES (99, '現地手配', 99, 0, 'ボールバルブ', 3, 3, 0, 0, 0);

CREATE TABLE [RAP Valve Kit] (
  [Key] LONG NOT NULL DEFAULT 0,
  [ModelName] TEXT NOT NULL DEFAULT '',
  [Order] LONG NOT NULL DEFAULT 0,
  [GroupKey] LONG,
  [DivisionName] TEXT,
  [Capacity] DOUBLE,
  [ReferKey1] LONG,
  [ReferKey2] LONG,
  [BranchKey] LONG NOT NULL DEFAULT 0,
  [Count] LONG
);
INSERT INTO [RAP Valve Kit] ([Key], [ModelName], [Order], [GroupKey], [DivisionName], [Capacity], [ReferKey1], [ReferKey2], [BranchKey], [Count]) VALUES (1, 'RAPV-1', 1, 1, 'ガス管弁キット', 28.0, 0, 0, 1, 1);

CREATE TABLE [E_E_E Valve] (
  [Key] LONG NOT NULL DEFAULT 0,
  [ModelName] TEXT NOT NULL DEFAULT '',
  [Order] LONG NOT NULL DEFAULT 0,
  [GroupKey] LONG,
  [DivisionName] TEXT,
  [Capacity] DOUBLE
);
INSERT INTO [E_E_E Valve] ([Key], [ModelName], [Order], [GroupKey], [DivisionName], [Capacity]) VALUES (1, 'EEV-1', 1, 1, '電動弁', 16.0);

CREATE TABLE [Compound Solenoid Valve] (
  [Key] LONG NOT NULL DEFAULT 0,
  [ModelName] TEXT,
  [Order] LONG NOT NULL DEFAULT 0,
  [GroupKey] LONG NOT NULL DEFAULT 0,
  [DivisionName] TEXT,
  [Capacity] DOUBLE,
  [MaxCapacity] DOUBLE,
  [PortMaxCapacity] DOUBLE
);
INSERT INTO [Compound Solenoid Valve] ([Key], [ModelName], [Order], [GroupKey], [DivisionName], [Capacity], [MaxCapacity], [PortMaxCapacity]) VALUES (1, 'CSV-4', 1, 1, '集合電磁弁', 28.0, 28.0, 16.0);

CREATE TABLE [Cleanless Piping Kit] (
  [Key] LONG NOT NULL DEFAULT 0,
  [ModelName] TEXT NOT NULL DEFAULT '',
  [DivisionName] TEXT,
  [GroupKey] LONG
);
INSERT INTO [Cleanless Piping Kit] ([Key], [ModelName], [DivisionName], [GroupKey]) VALUES (1, 'CPK-1', '洗浄レス配管キット', 1);

CREATE TABLE [IceThermalStorageUnit] (
  [Key] LONG NOT NULL DEFAULT 0,
  [Order] LONG NOT NULL DEFAULT 0,
  [ModelName] TEXT NOT NULL DEFAULT '',
  [ImageName] TEXT,
  [UnitSize] LONG NOT NULL DEFAULT 0,
  [InitialRefrigerant] DOUBLE NOT NULL DEFAULT 0,
  [MaxElectricCurrent] DOUBLE NOT NULL DEFAULT 0,
  [HPBorder] LONG NOT NULL DEFAULT 0,
  [BranchKey1] LONG NOT NULL DEFAULT 0,
  [BranchKey2] LONG NOT NULL DEFAULT 0,
  [GasPipeSizeMin] CURRENCY,
  [LiquidPipeSizeMin] CURRENCY,
  [GasPipeSizeMax] CURRENCY,
  [LiquidPipeSizeMax] CURRENCY,
  [PowerSupplyKey] LONG
);
INSERT INTO [IceThermalStorageUnit] ([Key], [Order], [ModelName], [ImageName], [UnitSize], [InitialRefrigerant], [MaxElectricCurrent], [HPBorder], [BranchKey1], [BranchKey2], [GasPipeSizeMin], [LiquidPipeSizeMin], [GasPipeSizeMax], [LiquidPipeSizeMax], [PowerSupplyKey]) VALUES (1, 1, 'IS-280', 'iceunit', 280, 5.0, 10.0, 10, 1, 2, 22.22, 9.52, 28.58, 12.7, 2);

CREATE TABLE [TubeUsableRange] (
  [Division] LONG,
  [Position] LONG,
  [Capacity] DOUBLE,
  [GasMin] DOUBLE,
  [GasMax] DOUBLE,
  [LiquidMin] DOUBLE,
  [LiquidMax] DOUBLE,
  [GasOver90m] DOUBLE,
  [LiquidOver90m] DOUBLE,
  [AddOilMinSize] DOUBLE,
  [DischargeMin] DOUBLE,
  [DischargeMax] DOUBLE
);
INSERT INTO [TubeUsableRange] ([Division], [Position], [Capacity], [GasMin], [GasMax], [LiquidMin], [LiquidMax], [GasOver90m], [LiquidOver90m], [AddOilMinSize], [DischargeMin], [DischargeMax]) VALUES (4, 1, 0, 15.88, 22.22, 9.52, 9.52, 22.22, 9.52, 19.05, 0, 0);
INSERT INTO [TubeUsableRange] ([Division], [Position], [Capacity], [GasMin], [GasMax], [LiquidMin], [LiquidMax], [GasOver90m], [LiquidOver90m], [AddOilMinSize], [DischargeMin], [DischargeMax]) VALUES (4, 1, 28.0, 19.05, 28.58, 9.52, 12.7, 28.58, 12.7, 19.05, 0, 0);
INSERT INTO [TubeUsableRange] ([Division], [Position], [Capacity], [GasMin], [GasMax], [LiquidMin], [LiquidMax], [GasOver90m], [LiquidOver90m], [AddOilMinSize], [DischargeMin], [DischargeMax]) VALUES (4, 1, 45.0, 22.22, 34.92, 12.7, 15.88, 34.92, 15.88, 19.05, 0, 0);
INSERT INTO [TubeUsableRange] ([Division], [Position], [Capacity], [GasMin], [GasMax], [LiquidMin], [LiquidMax], [GasOver90m], [LiquidOver90m], [AddOilMinSize], [DischargeMin], [DischargeMax]) VALUES (4, 2, 0, 12.7, 22.22, 6.35, 9.52, 22.22, 9.52, 19.05, 0, 0);
INSERT INTO [TubeUsableRange] ([Division], [Position], [Capacity], [GasMin], [GasMax], [LiquidMin], [LiquidMax], [GasOver90m], [LiquidOver90m], [AddOilMinSize], [DischargeMin], [DischargeMax]) VALUES (4, 2, 20.0, 15.88, 28.58, 9.52, 12.7, 28.58, 12.7, 19.05, 0, 0);
INSERT INTO [TubeUsableRange] ([Division], [Position], [Capacity], [GasMin], [GasMax], [LiquidMin], [LiquidMax], [GasOver90m], [LiquidOver90m], [AddOilMinSize], [DischargeMin], [DischargeMax]) VALUES (4, 3, 0, 9.52, 15.88, 6.35, 9.52, 15.88, 9.52, 19.05, 0, 0);
INSERT INTO [TubeUsableRange] ([Division], [Position], [Capacity], [GasMin], [GasMax], [LiquidMin], [LiquidMax], [GasOver90m], [LiquidOver90m], [AddOilMinSize], [DischargeMin], [DischargeMax]) VALUES (4, 3, 7.1, 12.7, 19.05, 6.35, 9.52, 19.05, 9.52, 19.05, 0, 0);

CREATE TABLE [Gas Type] (
  [Key] TEXT,
  [Value] TEXT,
  [Order] LONG
);
INSERT INTO [Gas Type] ([Key], [Value], [Order]) VALUES ('1', '13A', 1);
INSERT INTO [Gas Type] ([Key], [Value], [Order]) VALUES ('2', 'LPG', 2);

CREATE TABLE [Remote Controller] (
  [Key] TEXT,
  [Name] TEXT,
  [Order] LONG
);
INSERT INTO [Remote Controller] ([Key], [Name], [Order]) VALUES ('1', '標準リモコン', 1);
INSERT INTO [Remote Controller] ([Key], [Name], [Order]) VALUES ('2', '標準リモコン(子機)', 2);
INSERT INTO [Remote Controller] ([Key], [Name], [Order]) VALUES ('3', '専用リモコン', 3);
INSERT INTO [Remote Controller] ([Key], [Name], [Order]) VALUES ('4', 'ワイヤレスリモコン', 4);

CREATE TABLE [Size Branch to Branch] (
  [TableKey] LONG NOT NULL DEFAULT 0,
  [Order] LONG NOT NULL DEFAULT 0,
  [Capacity] DOUBLE NOT NULL DEFAULT 0,
  [GasPipeSize] DOUBLE,
  [LiquidPipeSize] DOUBLE,
  [GasPipeSize3Way] DOUBLE,
  [LiquidPipeSize3Way] DOUBLE,
  [DischargePipeSize3Way] DOUBLE
);
INSERT INTO [Size Branch to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Branch to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 2, 5.6, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 3, 16.0, 19.05, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 4, 22.4, 22.22, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 5, 28.0, 25.4, 12.7, 0, 0, 0);
INSERT INTO [Size Branch to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 6, 40.0, 28.58, 12.7, 0, 0, 0);
INSERT INTO [Size Branch to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 7, 56.0, 31.75, 15.88, 0, 0, 0);
INSERT INTO [Size Branch to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Branch to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 2, 5.6, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 3, 16.0, 19.05, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 4, 22.4, 22.22, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 5, 28.0, 25.4, 12.7, 0, 0, 0);
INSERT INTO [Size Branch to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 6, 40.0, 28.58, 12.7, 0, 0, 0);
INSERT INTO [Size Branch to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 7, 56.0, 31.75, 15.88, 0, 0, 0);
INSERT INTO [Size Branch to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Branch to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 2, 5.6, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 3, 16.0, 19.05, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 4, 22.4, 22.22, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 5, 28.0, 25.4, 12.7, 0, 0, 0);
INSERT INTO [Size Branch to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 6, 40.0, 28.58, 12.7, 0, 0, 0);
INSERT INTO [Size Branch to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 7, 56.0, 31.75, 15.88, 0, 0, 0);

CREATE TABLE [Size Outdoor to Branch] (
  [TableKey] LONG NOT NULL DEFAULT 0,
  [Order] LONG NOT NULL DEFAULT 0,
  [Capacity] DOUBLE NOT NULL DEFAULT 0,
  [GasPipeSize] DOUBLE,
  [LiquidPipeSize] DOUBLE,
  [GasPipeSize3Way] DOUBLE,
  [LiquidPipeSize3Way] DOUBLE,
  [DischargePipeSize3Way] DOUBLE
);
INSERT INTO [Size Outdoor to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Outdoor to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 2, 5.6, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Outdoor to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 3, 16.0, 19.05, 9.52, 0, 0, 0);
INSERT INTO [Size Outdoor to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 4, 22.4, 22.22, 9.52, 0, 0, 0);
INSERT INTO [Size Outdoor to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 5, 28.0, 25.4, 12.7, 0, 0, 0);
INSERT INTO [Size Outdoor to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 6, 40.0, 28.58, 12.7, 0, 0, 0);
INSERT INTO [Size Outdoor to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 7, 56.0, 31.75, 15.88, 0, 0, 0);
INSERT INTO [Size Outdoor to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Outdoor to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 2, 5.6, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Outdoor to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 3, 16.0, 19.05, 9.52, 0, 0, 0);
INSERT INTO [Size Outdoor to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 4, 22.4, 22.22, 9.52, 0, 0, 0);
INSERT INTO [Size Outdoor to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 5, 28.0, 25.4, 12.7, 0, 0, 0);
INSERT INTO [Size Outdoor to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 6, 40.0, 28.58, 12.7, 0, 0, 0);
INSERT INTO [Size Outdoor to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 7, 56.0, 31.75, 15.88, 0, 0, 0);
INSERT INTO [Size Outdoor to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Outdoor to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 2, 5.6, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Outdoor to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 3, 16.0, 19.05, 9.52, 0, 0, 0);
INSERT INTO [Size Outdoor to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 4, 22.4, 22.22, 9.52, 0, 0, 0);
INSERT INTO [Size Outdoor to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 5, 28.0, 25.4, 12.7, 0, 0, 0);
INSERT INTO [Size Outdoor to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 6, 40.0, 28.58, 12.7, 0, 0, 0);
INSERT INTO [Size Outdoor to Branch] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 7, 56.0, 31.75, 15.88, 0, 0, 0);

CREATE TABLE [Size Outdoor to Header] (
  [TableKey] LONG NOT NULL DEFAULT 0,
  [Order] LONG NOT NULL DEFAULT 0,
  [Capacity] DOUBLE NOT NULL DEFAULT 0,
  [GasPipeSize] DOUBLE,
  [LiquidPipeSize] DOUBLE,
  [GasPipeSize3Way] DOUBLE,
  [LiquidPipeSize3Way] DOUBLE,
  [DischargePipeSize3Way] DOUBLE
);
INSERT INTO [Size Outdoor to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Outdoor to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 2, 5.6, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Outdoor to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 3, 16.0, 19.05, 9.52, 0, 0, 0);
INSERT INTO [Size Outdoor to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 4, 22.4, 22.22, 9.52, 0, 0, 0);
INSERT INTO [Size Outdoor to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 5, 28.0, 25.4, 12.7, 0, 0, 0);
INSERT INTO [Size Outdoor to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 6, 40.0, 28.58, 12.7, 0, 0, 0);
INSERT INTO [Size Outdoor to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 7, 56.0, 31.75, 15.88, 0, 0, 0);
INSERT INTO [Size Outdoor to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Outdoor to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 2, 5.6, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Outdoor to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 3, 16.0, 19.05, 9.52, 0, 0, 0);
INSERT INTO [Size Outdoor to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 4, 22.4, 22.22, 9.52, 0, 0, 0);
INSERT INTO [Size Outdoor to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 5, 28.0, 25.4, 12.7, 0, 0, 0);
INSERT INTO [Size Outdoor to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 6, 40.0, 28.58, 12.7, 0, 0, 0);
INSERT INTO [Size Outdoor to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 7, 56.0, 31.75, 15.88, 0, 0, 0);
INSERT INTO [Size Outdoor to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Outdoor to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 2, 5.6, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Outdoor to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 3, 16.0, 19.05, 9.52, 0, 0, 0);
INSERT INTO [Size Outdoor to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 4, 22.4, 22.22, 9.52, 0, 0, 0);
INSERT INTO [Size Outdoor to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 5, 28.0, 25.4, 12.7, 0, 0, 0);
INSERT INTO [Size Outdoor to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 6, 40.0, 28.58, 12.7, 0, 0, 0);
INSERT INTO [Size Outdoor to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 7, 56.0, 31.75, 15.88, 0, 0, 0);

CREATE TABLE [Size Branch to Header] (
  [TableKey] LONG NOT NULL DEFAULT 0,
  [Order] LONG NOT NULL DEFAULT 0,
  [Capacity] DOUBLE NOT NULL DEFAULT 0,
  [GasPipeSize] DOUBLE,
  [LiquidPipeSize] DOUBLE,
  [GasPipeSize3Way] DOUBLE,
  [LiquidPipeSize3Way] DOUBLE,
  [DischargePipeSize3Way] DOUBLE
);
INSERT INTO [Size Branch to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Branch to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 2, 5.6, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 3, 16.0, 19.05, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 4, 22.4, 22.22, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 5, 28.0, 25.4, 12.7, 0, 0, 0);
INSERT INTO [Size Branch to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 6, 40.0, 28.58, 12.7, 0, 0, 0);
INSERT INTO [Size Branch to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 7, 56.0, 31.75, 15.88, 0, 0, 0);
INSERT INTO [Size Branch to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Branch to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 2, 5.6, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 3, 16.0, 19.05, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 4, 22.4, 22.22, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 5, 28.0, 25.4, 12.7, 0, 0, 0);
INSERT INTO [Size Branch to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 6, 40.0, 28.58, 12.7, 0, 0, 0);
INSERT INTO [Size Branch to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 7, 56.0, 31.75, 15.88, 0, 0, 0);
INSERT INTO [Size Branch to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Branch to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 2, 5.6, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 3, 16.0, 19.05, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 4, 22.4, 22.22, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 5, 28.0, 25.4, 12.7, 0, 0, 0);
INSERT INTO [Size Branch to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 6, 40.0, 28.58, 12.7, 0, 0, 0);
INSERT INTO [Size Branch to Header] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 7, 56.0, 31.75, 15.88, 0, 0, 0);

CREATE TABLE [Size Branch to Indoor] (
  [TableKey] LONG NOT NULL DEFAULT 0,
  [Order] LONG NOT NULL DEFAULT 0,
  [Capacity] DOUBLE NOT NULL DEFAULT 0,
  [GasPipeSize] DOUBLE,
  [LiquidPipeSize] DOUBLE,
  [GasPipeSize3Way] DOUBLE,
  [LiquidPipeSize3Way] DOUBLE,
  [DischargePipeSize3Way] DOUBLE
);
INSERT INTO [Size Branch to Indoor] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Branch to Indoor] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 2, 5.0, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Indoor] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 3, 16.0, 19.05, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Indoor] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Branch to Indoor] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 2, 5.0, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Indoor] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 3, 16.0, 19.05, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Indoor] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Branch to Indoor] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 2, 5.0, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Indoor] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 3, 16.0, 19.05, 9.52, 0, 0, 0);

CREATE TABLE [Size Branch to Solenoid] (
  [TableKey] LONG NOT NULL DEFAULT 0,
  [Order] LONG NOT NULL DEFAULT 0,
  [Capacity] DOUBLE NOT NULL DEFAULT 0,
  [GasPipeSize] DOUBLE,
  [LiquidPipeSize] DOUBLE,
  [GasPipeSize3Way] DOUBLE,
  [LiquidPipeSize3Way] DOUBLE,
  [DischargePipeSize3Way] DOUBLE
);
INSERT INTO [Size Branch to Solenoid] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Branch to Solenoid] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 2, 5.0, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Solenoid] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 3, 16.0, 19.05, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Solenoid] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Branch to Solenoid] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 2, 5.0, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Solenoid] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 3, 16.0, 19.05, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Solenoid] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Branch to Solenoid] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 2, 5.0, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Solenoid] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 3, 16.0, 19.05, 9.52, 0, 0, 0);

CREATE TABLE [Size Solenoid to Indoor] (
  [TableKey] LONG NOT NULL DEFAULT 0,
  [Order] LONG NOT NULL DEFAULT 0,
  [Capacity] DOUBLE NOT NULL DEFAULT 0,
  [GasPipeSize] DOUBLE,
  [LiquidPipeSize] DOUBLE,
  [GasPipeSize3Way] DOUBLE,
  [LiquidPipeSize3Way] DOUBLE,
  [DischargePipeSize3Way] DOUBLE
);
INSERT INTO [Size Solenoid to Indoor] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Solenoid to Indoor] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 2, 5.0, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Solenoid to Indoor] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 3, 16.0, 19.05, 9.52, 0, 0, 0);
INSERT INTO [Size Solenoid to Indoor] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Solenoid to Indoor] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 2, 5.0, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Solenoid to Indoor] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 3, 16.0, 19.05, 9.52, 0, 0, 0);
INSERT INTO [Size Solenoid to Indoor] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Solenoid to Indoor] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 2, 5.0, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Solenoid to Indoor] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 3, 16.0, 19.05, 9.52, 0, 0, 0);

CREATE TABLE [Size Main Tube] (
  [TableKey] LONG NOT NULL DEFAULT 0,
  [Order] LONG NOT NULL DEFAULT 0,
  [Capacity] DOUBLE NOT NULL DEFAULT 0,
  [GasPipeSize] DOUBLE,
  [LiquidPipeSize] DOUBLE,
  [GasPipeSize3Way] DOUBLE,
  [LiquidPipeSize3Way] DOUBLE,
  [DischargePipeSize3Way] DOUBLE
);
INSERT INTO [Size Main Tube] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 1, 0, 22.22, 9.52, 0, 0, 0);
INSERT INTO [Size Main Tube] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 2, 28.0, 28.58, 12.7, 0, 0, 0);
INSERT INTO [Size Main Tube] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 3, 56.0, 31.75, 15.88, 0, 0, 0);
INSERT INTO [Size Main Tube] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 1, 0, 22.22, 9.52, 0, 0, 0);
INSERT INTO [Size Main Tube] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 2, 28.0, 28.58, 12.7, 0, 0, 0);
INSERT INTO [Size Main Tube] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 3, 56.0, 31.75, 15.88, 0, 0, 0);
INSERT INTO [Size Main Tube] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 1, 0, 22.22, 9.52, 0, 0, 0);
INSERT INTO [Size Main Tube] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 2, 28.0, 28.58, 12.7, 0, 0, 0);
INSERT INTO [Size Main Tube] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 3, 56.0, 31.75, 15.88, 0, 0, 0);

CREATE TABLE [Size Branch to Compound] (
  [TableKey] LONG NOT NULL DEFAULT 0,
  [Order] LONG NOT NULL DEFAULT 0,
  [Capacity] DOUBLE NOT NULL DEFAULT 0,
  [GasPipeSize] DOUBLE,
  [LiquidPipeSize] DOUBLE,
  [GasPipeSize3Way] DOUBLE,
  [LiquidPipeSize3Way] DOUBLE,
  [DischargePipeSize3Way] DOUBLE
);
INSERT INTO [Size Branch to Compound] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Branch to Compound] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 2, 5.6, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Compound] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 3, 16.0, 19.05, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Compound] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 4, 22.4, 22.22, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Compound] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 5, 28.0, 25.4, 12.7, 0, 0, 0);
INSERT INTO [Size Branch to Compound] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 6, 40.0, 28.58, 12.7, 0, 0, 0);
INSERT INTO [Size Branch to Compound] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (1, 7, 56.0, 31.75, 15.88, 0, 0, 0);
INSERT INTO [Size Branch to Compound] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Branch to Compound] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 2, 5.6, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Compound] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 3, 16.0, 19.05, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Compound] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 4, 22.4, 22.22, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Compound] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 5, 28.0, 25.4, 12.7, 0, 0, 0);
INSERT INTO [Size Branch to Compound] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 6, 40.0, 28.58, 12.7, 0, 0, 0);
INSERT INTO [Size Branch to Compound] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (2, 7, 56.0, 31.75, 15.88, 0, 0, 0);
INSERT INTO [Size Branch to Compound] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 1, 0, 12.7, 6.35, 0, 0, 0);
INSERT INTO [Size Branch to Compound] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 2, 5.6, 15.88, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Compound] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 3, 16.0, 19.05, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Compound] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 4, 22.4, 22.22, 9.52, 0, 0, 0);
INSERT INTO [Size Branch to Compound] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 5, 28.0, 25.4, 12.7, 0, 0, 0);
INSERT INTO [Size Branch to Compound] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 6, 40.0, 28.58, 12.7, 0, 0, 0);
INSERT INTO [Size Branch to Compound] ([TableKey], [Order], [Capacity], [GasPipeSize], [LiquidPipeSize], [GasPipeSize3Way], [LiquidPipeSize3Way], [DischargePipeSize3Way]) VALUES (3, 7, 56.0, 31.75, 15.88, 0, 0, 0);

-- Power wire widths for 10, 20, 25, 30, 50 and 80 m (PrintSystemDiagram.PowerWireWidthEnums, 電源配線こう長による太さ):
-- OutdoorUnit PowerSourceWidth1..6, IndoorUnit In1..4Length1..6 and, in the E形 rows below (the only rows
-- the print reads), OutLength1..6 and InLength1..6; each by the print code's own voltage-drop rule for the
-- current fed, never under the row's minimum width.
CREATE TABLE [Wire Capacity] (
  [IndoorUnitTypeKey] LONG NOT NULL DEFAULT 0,
  [IndoorUnitCount] LONG NOT NULL DEFAULT 0,
  [StockNumber] TEXT,
  [PowerSwitchSizeText] TEXT,
  [ELBSizeText] TEXT,
  [OutMinWidth] TEXT,
  [OutLength1] TEXT,
  [OutLength2] TEXT,
  [OutLength3] TEXT,
  [OutLength4] TEXT,
  [OutLength5] TEXT,
  [OutLength6] TEXT,
  [InMinWidth] TEXT,
  [InLength1] TEXT,
  [InLength2] TEXT,
  [InLength3] TEXT,
  [InLength4] TEXT,
  [InLength5] TEXT,
  [InLength6] TEXT
);
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 1, 'PA-P280UX', '30A', '30A 100mA', '5.5', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 2, 'PA-P280UX', '30A', '30A 100mA', '5.5', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 3, 'PA-P280UX', '30A', '30A 100mA', '5.5', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 4, 'PA-P280UX', '30A', '30A 100mA', '5.5', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 5, 'PA-P280UX', '30A', '30A 100mA', '5.5', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 6, 'PA-P280UX', '30A', '30A 100mA', '5.5', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 7, 'PA-P280UX', '30A', '30A 100mA', '5.5', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 8, 'PA-P280UX', '30A', '30A 100mA', '5.5', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 1, 'PA-P335UX', '40A', '40A 100mA', '8', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 2, 'PA-P335UX', '40A', '40A 100mA', '8', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 3, 'PA-P335UX', '40A', '40A 100mA', '8', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 4, 'PA-P335UX', '40A', '40A 100mA', '8', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 5, 'PA-P335UX', '40A', '40A 100mA', '8', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 6, 'PA-P335UX', '40A', '40A 100mA', '8', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 7, 'PA-P335UX', '40A', '40A 100mA', '8', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 8, 'PA-P335UX', '40A', '40A 100mA', '8', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 1, 'PA-P450UX', '50A', '50A 100mA', '14', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 2, 'PA-P450UX', '50A', '50A 100mA', '14', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 3, 'PA-P450UX', '50A', '50A 100mA', '14', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 4, 'PA-P450UX', '50A', '50A 100mA', '14', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 5, 'PA-P450UX', '50A', '50A 100mA', '14', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 6, 'PA-P450UX', '50A', '50A 100mA', '14', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 7, 'PA-P450UX', '50A', '50A 100mA', '14', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 8, 'PA-P450UX', '50A', '50A 100mA', '14', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 1, 'PA-P280UXR', '30A', '30A 100mA', '5.5', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 2, 'PA-P280UXR', '30A', '30A 100mA', '5.5', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 3, 'PA-P280UXR', '30A', '30A 100mA', '5.5', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 4, 'PA-P280UXR', '30A', '30A 100mA', '5.5', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 5, 'PA-P280UXR', '30A', '30A 100mA', '5.5', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 6, 'PA-P280UXR', '30A', '30A 100mA', '5.5', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 7, 'PA-P280UXR', '30A', '30A 100mA', '5.5', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 8, 'PA-P280UXR', '30A', '30A 100mA', '5.5', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 1, 'PA-P335UXR', '40A', '40A 100mA', '8', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 2, 'PA-P335UXR', '40A', '40A 100mA', '8', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 3, 'PA-P335UXR', '40A', '40A 100mA', '8', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 4, 'PA-P335UXR', '40A', '40A 100mA', '8', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 5, 'PA-P335UXR', '40A', '40A 100mA', '8', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 6, 'PA-P335UXR', '40A', '40A 100mA', '8', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 7, 'PA-P335UXR', '40A', '40A 100mA', '8', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 8, 'PA-P335UXR', '40A', '40A 100mA', '8', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 1, 'GH-P450T1', '20A', '20A 30mA', '2.0', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 2, 'GH-P450T1', '20A', '20A 30mA', '2.0', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 3, 'GH-P450T1', '20A', '20A 30mA', '2.0', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 4, 'GH-P450T1', '20A', '20A 30mA', '2.0', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 5, 'GH-P450T1', '20A', '20A 30mA', '2.0', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 6, 'GH-P450T1', '20A', '20A 30mA', '2.0', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 7, 'GH-P450T1', '20A', '20A 30mA', '2.0', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 8, 'GH-P450T1', '20A', '20A 30mA', '2.0', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 1, 'GH-P560T1', '20A', '20A 30mA', '2.0', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 2, 'GH-P560T1', '20A', '20A 30mA', '2.0', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 3, 'GH-P560T1', '20A', '20A 30mA', '2.0', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 4, 'GH-P560T1', '20A', '20A 30mA', '2.0', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 5, 'GH-P560T1', '20A', '20A 30mA', '2.0', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 6, 'GH-P560T1', '20A', '20A 30mA', '2.0', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 7, 'GH-P560T1', '20A', '20A 30mA', '2.0', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [InMinWidth], [InLength1], [InLength2]) VALUES (2, 8, 'GH-P560T1', '20A', '20A 30mA', '2.0', '50', '80', '120', '1.6', '20', '40');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [OutLength4], [OutLength5], [OutLength6], [InMinWidth], [InLength1], [InLength2], [InLength3], [InLength4], [InLength5], [InLength6]) VALUES (2, 1, 'PA-P80E', '20A', '20A 30mA', '2.0', '2.6', '5.5', '8', '8', '14', '22', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [OutLength4], [OutLength5], [OutLength6], [InMinWidth], [InLength1], [InLength2], [InLength3], [InLength4], [InLength5], [InLength6]) VALUES (2, 1, 'PA-P140E', '30A', '30A 30mA', '3.5', '3.5', '5.5', '8', '8', '14', '22', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [OutLength4], [OutLength5], [OutLength6], [InMinWidth], [InLength1], [InLength2], [InLength3], [InLength4], [InLength5], [InLength6]) VALUES (2, 2, 'PA-P140E', '30A', '30A 30mA', '3.5', '3.5', '5.5', '8', '8', '14', '22', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [OutLength4], [OutLength5], [OutLength6], [InMinWidth], [InLength1], [InLength2], [InLength3], [InLength4], [InLength5], [InLength6]) VALUES (2, 3, 'PA-P140E', '30A', '30A 30mA', '3.5', '3.5', '5.5', '8', '8', '14', '22', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '2.0');
INSERT INTO [Wire Capacity] ([IndoorUnitTypeKey], [IndoorUnitCount], [StockNumber], [PowerSwitchSizeText], [ELBSizeText], [OutMinWidth], [OutLength1], [OutLength2], [OutLength3], [OutLength4], [OutLength5], [OutLength6], [InMinWidth], [InLength1], [InLength2], [InLength3], [InLength4], [InLength5], [InLength6]) VALUES (2, 4, 'PA-P140E', '30A', '30A 30mA', '3.5', '3.5', '5.5', '8', '8', '14', '22', '1.6', '1.6', '1.6', '1.6', '1.6', '1.6', '2.6');

CREATE TABLE [Wire Size] (
  [Key] LONG NOT NULL DEFAULT 0,
  [CrossSection] DOUBLE NOT NULL DEFAULT 0
);
INSERT INTO [Wire Size] ([Key], [CrossSection]) VALUES (1, 1.6);
INSERT INTO [Wire Size] ([Key], [CrossSection]) VALUES (2, 2.0);
INSERT INTO [Wire Size] ([Key], [CrossSection]) VALUES (3, 2.6);
INSERT INTO [Wire Size] ([Key], [CrossSection]) VALUES (4, 3.5);
INSERT INTO [Wire Size] ([Key], [CrossSection]) VALUES (5, 5.5);
INSERT INTO [Wire Size] ([Key], [CrossSection]) VALUES (6, 8.0);
INSERT INTO [Wire Size] ([Key], [CrossSection]) VALUES (7, 14.0);
INSERT INTO [Wire Size] ([Key], [CrossSection]) VALUES (8, 22.0);
INSERT INTO [Wire Size] ([Key], [CrossSection]) VALUES (9, 38.0);

CREATE TABLE [ELB Compressor Capacity] (
  [Key] LONG NOT NULL DEFAULT 0,
  [Value] DOUBLE NOT NULL DEFAULT 0
);
INSERT INTO [ELB Compressor Capacity] ([Key], [Value]) VALUES (1, 15.0);
INSERT INTO [ELB Compressor Capacity] ([Key], [Value]) VALUES (2, 20.0);
INSERT INTO [ELB Compressor Capacity] ([Key], [Value]) VALUES (3, 30.0);
INSERT INTO [ELB Compressor Capacity] ([Key], [Value]) VALUES (4, 40.0);
INSERT INTO [ELB Compressor Capacity] ([Key], [Value]) VALUES (5, 50.0);
INSERT INTO [ELB Compressor Capacity] ([Key], [Value]) VALUES (6, 60.0);
INSERT INTO [ELB Compressor Capacity] ([Key], [Value]) VALUES (7, 75.0);
INSERT INTO [ELB Compressor Capacity] ([Key], [Value]) VALUES (8, 100.0);

CREATE TABLE [Breaker Compressor Capacity] (
  [Key] LONG NOT NULL DEFAULT 0,
  [Value] DOUBLE NOT NULL DEFAULT 0
);
INSERT INTO [Breaker Compressor Capacity] ([Key], [Value]) VALUES (1, 15.0);
INSERT INTO [Breaker Compressor Capacity] ([Key], [Value]) VALUES (2, 20.0);
INSERT INTO [Breaker Compressor Capacity] ([Key], [Value]) VALUES (3, 30.0);
INSERT INTO [Breaker Compressor Capacity] ([Key], [Value]) VALUES (4, 40.0);
INSERT INTO [Breaker Compressor Capacity] ([Key], [Value]) VALUES (5, 50.0);
INSERT INTO [Breaker Compressor Capacity] ([Key], [Value]) VALUES (6, 60.0);
INSERT INTO [Breaker Compressor Capacity] ([Key], [Value]) VALUES (7, 75.0);
INSERT INTO [Breaker Compressor Capacity] ([Key], [Value]) VALUES (8, 100.0);

CREATE TABLE [ELB Capacity] (
  [Key] LONG NOT NULL DEFAULT 0,
  [ELBCapa1] LONG NOT NULL DEFAULT 0,
  [ELBCapa2] LONG NOT NULL DEFAULT 0,
  [ELBCapa3] LONG NOT NULL DEFAULT 0,
  [ELBCapa4] LONG NOT NULL DEFAULT 0,
  [ELBCapa5] LONG NOT NULL DEFAULT 0,
  [ELBCapa6] LONG NOT NULL DEFAULT 0,
  [ELBCapa7] LONG NOT NULL DEFAULT 0,
  [ELBCapa8] LONG NOT NULL DEFAULT 0,
  [ELBCapa9] LONG NOT NULL DEFAULT 0,
  [ELBCapa10] LONG NOT NULL DEFAULT 0,
  [ELBCapa11] LONG NOT NULL DEFAULT 0,
  [ELBCapa12] LONG NOT NULL DEFAULT 0,
  [ELBCapa13] LONG NOT NULL DEFAULT 0,
  [ELBCapa14] LONG NOT NULL DEFAULT 0
);
INSERT INTO [ELB Capacity] ([Key], [ELBCapa1], [ELBCapa2], [ELBCapa3], [ELBCapa4], [ELBCapa5], [ELBCapa6], [ELBCapa7], [ELBCapa8], [ELBCapa9], [ELBCapa10], [ELBCapa11], [ELBCapa12], [ELBCapa13], [ELBCapa14]) VALUES (1, 15, 20, 30, 40, 50, 60, 75, 100, 125, 150, 175, 200, 225, 250);
INSERT INTO [ELB Capacity] ([Key], [ELBCapa1], [ELBCapa2], [ELBCapa3], [ELBCapa4], [ELBCapa5], [ELBCapa6], [ELBCapa7], [ELBCapa8], [ELBCapa9], [ELBCapa10], [ELBCapa11], [ELBCapa12], [ELBCapa13], [ELBCapa14]) VALUES (2, 20, 30, 40, 50, 60, 75, 100, 125, 150, 175, 200, 225, 250, 250);
INSERT INTO [ELB Capacity] ([Key], [ELBCapa1], [ELBCapa2], [ELBCapa3], [ELBCapa4], [ELBCapa5], [ELBCapa6], [ELBCapa7], [ELBCapa8], [ELBCapa9], [ELBCapa10], [ELBCapa11], [ELBCapa12], [ELBCapa13], [ELBCapa14]) VALUES (3, 30, 40, 50, 60, 75, 100, 125, 150, 175, 200, 225, 250, 250, 250);
INSERT INTO [ELB Capacity] ([Key], [ELBCapa1], [ELBCapa2], [ELBCapa3], [ELBCapa4], [ELBCapa5], [ELBCapa6], [ELBCapa7], [ELBCapa8], [ELBCapa9], [ELBCapa10], [ELBCapa11], [ELBCapa12], [ELBCapa13], [ELBCapa14]) VALUES (4, 40, 50, 60, 75, 100, 125, 150, 175, 200, 225, 250, 250, 250, 250);
INSERT INTO [ELB Capacity] ([Key], [ELBCapa1], [ELBCapa2], [ELBCapa3], [ELBCapa4], [ELBCapa5], [ELBCapa6], [ELBCapa7], [ELBCapa8], [ELBCapa9], [ELBCapa10], [ELBCapa11], [ELBCapa12], [ELBCapa13], [ELBCapa14]) VALUES (5, 50, 60, 75, 100, 125, 150, 175, 200, 225, 250, 250, 250, 250, 250);
INSERT INTO [ELB Capacity] ([Key], [ELBCapa1], [ELBCapa2], [ELBCapa3], [ELBCapa4], [ELBCapa5], [ELBCapa6], [ELBCapa7], [ELBCapa8], [ELBCapa9], [ELBCapa10], [ELBCapa11], [ELBCapa12], [ELBCapa13], [ELBCapa14]) VALUES (6, 60, 75, 100, 125, 150, 175, 200, 225, 250, 250, 250, 250, 250, 250);
INSERT INTO [ELB Capacity] ([Key], [ELBCapa1], [ELBCapa2], [ELBCapa3], [ELBCapa4], [ELBCapa5], [ELBCapa6], [ELBCapa7], [ELBCapa8], [ELBCapa9], [ELBCapa10], [ELBCapa11], [ELBCapa12], [ELBCapa13], [ELBCapa14]) VALUES (7, 75, 100, 125, 150, 175, 200, 225, 250, 250, 250, 250, 250, 250, 250);
INSERT INTO [ELB Capacity] ([Key], [ELBCapa1], [ELBCapa2], [ELBCapa3], [ELBCapa4], [ELBCapa5], [ELBCapa6], [ELBCapa7], [ELBCapa8], [ELBCapa9], [ELBCapa10], [ELBCapa11], [ELBCapa12], [ELBCapa13], [ELBCapa14]) VALUES (8, 100, 125, 150, 175, 200, 225, 250, 250, 250, 250, 250, 250, 250, 250);

CREATE TABLE [ELB Leak Current] (
  [Key] LONG NOT NULL DEFAULT 0,
  [Capacity] LONG NOT NULL DEFAULT 0,
  [LeakElectricCurrent] LONG NOT NULL DEFAULT 0
);
INSERT INTO [ELB Leak Current] ([Key], [Capacity], [LeakElectricCurrent]) VALUES (1, 15, 30);
INSERT INTO [ELB Leak Current] ([Key], [Capacity], [LeakElectricCurrent]) VALUES (2, 20, 30);
INSERT INTO [ELB Leak Current] ([Key], [Capacity], [LeakElectricCurrent]) VALUES (3, 30, 30);
INSERT INTO [ELB Leak Current] ([Key], [Capacity], [LeakElectricCurrent]) VALUES (4, 40, 100);
INSERT INTO [ELB Leak Current] ([Key], [Capacity], [LeakElectricCurrent]) VALUES (5, 50, 100);
INSERT INTO [ELB Leak Current] ([Key], [Capacity], [LeakElectricCurrent]) VALUES (6, 60, 100);
INSERT INTO [ELB Leak Current] ([Key], [Capacity], [LeakElectricCurrent]) VALUES (7, 75, 100);
INSERT INTO [ELB Leak Current] ([Key], [Capacity], [LeakElectricCurrent]) VALUES (8, 100, 100);

CREATE TABLE [Breaker Capacity] (
  [Key] LONG NOT NULL DEFAULT 0,
  [MaxElectricCurrent] LONG NOT NULL DEFAULT 0,
  [ELBCapa1] LONG NOT NULL DEFAULT 0,
  [ELBCapa2] LONG NOT NULL DEFAULT 0,
  [ELBCapa3] LONG NOT NULL DEFAULT 0,
  [ELBCapa4] LONG NOT NULL DEFAULT 0,
  [ELBCapa5] LONG NOT NULL DEFAULT 0,
  [ELBCapa6] LONG NOT NULL DEFAULT 0,
  [ELBCapa7] LONG NOT NULL DEFAULT 0,
  [ELBCapa8] LONG NOT NULL DEFAULT 0,
  [ELBCapa9] LONG NOT NULL DEFAULT 0,
  [ELBCapa10] LONG NOT NULL DEFAULT 0,
  [ELBCapa11] LONG NOT NULL DEFAULT 0,
  [ELBCapa12] LONG NOT NULL DEFAULT 0,
  [SwitchCapa1] LONG NOT NULL DEFAULT 0,
  [SwitchCapa2] LONG NOT NULL DEFAULT 0,
  [SwitchCapa3] LONG NOT NULL DEFAULT 0,
  [SwitchCapa4] LONG NOT NULL DEFAULT 0,
  [SwitchCapa5] LONG NOT NULL DEFAULT 0,
  [SwitchCapa6] LONG NOT NULL DEFAULT 0,
  [SwitchCapa7] LONG NOT NULL DEFAULT 0,
  [SwitchCapa8] LONG NOT NULL DEFAULT 0,
  [SwitchCapa9] LONG NOT NULL DEFAULT 0,
  [SwitchCapa10] LONG NOT NULL DEFAULT 0,
  [SwitchCapa11] LONG NOT NULL DEFAULT 0,
  [SwitchCapa12] LONG NOT NULL DEFAULT 0
);
INSERT INTO [Breaker Capacity] ([Key], [MaxElectricCurrent], [ELBCapa1], [ELBCapa2], [ELBCapa3], [ELBCapa4], [ELBCapa5], [ELBCapa6], [ELBCapa7], [ELBCapa8], [ELBCapa9], [ELBCapa10], [ELBCapa11], [ELBCapa12], [SwitchCapa1], [SwitchCapa2], [SwitchCapa3], [SwitchCapa4], [SwitchCapa5], [SwitchCapa6], [SwitchCapa7], [SwitchCapa8], [SwitchCapa9], [SwitchCapa10], [SwitchCapa11], [SwitchCapa12]) VALUES (1, 15, 15, 20, 30, 40, 50, 60, 75, 100, 125, 150, 175, 200, 15, 20, 30, 40, 50, 60, 75, 100, 125, 150, 175, 200);
INSERT INTO [Breaker Capacity] ([Key], [MaxElectricCurrent], [ELBCapa1], [ELBCapa2], [ELBCapa3], [ELBCapa4], [ELBCapa5], [ELBCapa6], [ELBCapa7], [ELBCapa8], [ELBCapa9], [ELBCapa10], [ELBCapa11], [ELBCapa12], [SwitchCapa1], [SwitchCapa2], [SwitchCapa3], [SwitchCapa4], [SwitchCapa5], [SwitchCapa6], [SwitchCapa7], [SwitchCapa8], [SwitchCapa9], [SwitchCapa10], [SwitchCapa11], [SwitchCapa12]) VALUES (2, 20, 20, 30, 40, 50, 60, 75, 100, 125, 150, 175, 200, 225, 20, 30, 40, 50, 60, 75, 100, 125, 150, 175, 200, 225);
INSERT INTO [Breaker Capacity] ([Key], [MaxElectricCurrent], [ELBCapa1], [ELBCapa2], [ELBCapa3], [ELBCapa4], [ELBCapa5], [ELBCapa6], [ELBCapa7], [ELBCapa8], [ELBCapa9], [ELBCapa10], [ELBCapa11], [ELBCapa12], [SwitchCapa1], [SwitchCapa2], [SwitchCapa3], [SwitchCapa4], [SwitchCapa5], [SwitchCapa6], [SwitchCapa7], [SwitchCapa8], [SwitchCapa9], [SwitchCapa10], [SwitchCapa11], [SwitchCapa12]) VALUES (3, 30, 30, 40, 50, 60, 75, 100, 125, 150, 175, 200, 225, 250, 30, 40, 50, 60, 75, 100, 125, 150, 175, 200, 225, 250);
INSERT INTO [Breaker Capacity] ([Key], [MaxElectricCurrent], [ELBCapa1], [ELBCapa2], [ELBCapa3], [ELBCapa4], [ELBCapa5], [ELBCapa6], [ELBCapa7], [ELBCapa8], [ELBCapa9], [ELBCapa10], [ELBCapa11], [ELBCapa12], [SwitchCapa1], [SwitchCapa2], [SwitchCapa3], [SwitchCapa4], [SwitchCapa5], [SwitchCapa6], [SwitchCapa7], [SwitchCapa8], [SwitchCapa9], [SwitchCapa10], [SwitchCapa11], [SwitchCapa12]) VALUES (4, 40, 40, 50, 60, 75, 100, 125, 150, 175, 200, 225, 250, 250, 40, 50, 60, 75, 100, 125, 150, 175, 200, 225, 250, 250);
INSERT INTO [Breaker Capacity] ([Key], [MaxElectricCurrent], [ELBCapa1], [ELBCapa2], [ELBCapa3], [ELBCapa4], [ELBCapa5], [ELBCapa6], [ELBCapa7], [ELBCapa8], [ELBCapa9], [ELBCapa10], [ELBCapa11], [ELBCapa12], [SwitchCapa1], [SwitchCapa2], [SwitchCapa3], [SwitchCapa4], [SwitchCapa5], [SwitchCapa6], [SwitchCapa7], [SwitchCapa8], [SwitchCapa9], [SwitchCapa10], [SwitchCapa11], [SwitchCapa12]) VALUES (5, 50, 50, 60, 75, 100, 125, 150, 175, 200, 225, 250, 250, 250, 50, 60, 75, 100, 125, 150, 175, 200, 225, 250, 250, 250);
INSERT INTO [Breaker Capacity] ([Key], [MaxElectricCurrent], [ELBCapa1], [ELBCapa2], [ELBCapa3], [ELBCapa4], [ELBCapa5], [ELBCapa6], [ELBCapa7], [ELBCapa8], [ELBCapa9], [ELBCapa10], [ELBCapa11], [ELBCapa12], [SwitchCapa1], [SwitchCapa2], [SwitchCapa3], [SwitchCapa4], [SwitchCapa5], [SwitchCapa6], [SwitchCapa7], [SwitchCapa8], [SwitchCapa9], [SwitchCapa10], [SwitchCapa11], [SwitchCapa12]) VALUES (6, 60, 60, 75, 100, 125, 150, 175, 200, 225, 250, 250, 250, 250, 60, 75, 100, 125, 150, 175, 200, 225, 250, 250, 250, 250);
INSERT INTO [Breaker Capacity] ([Key], [MaxElectricCurrent], [ELBCapa1], [ELBCapa2], [ELBCapa3], [ELBCapa4], [ELBCapa5], [ELBCapa6], [ELBCapa7], [ELBCapa8], [ELBCapa9], [ELBCapa10], [ELBCapa11], [ELBCapa12], [SwitchCapa1], [SwitchCapa2], [SwitchCapa3], [SwitchCapa4], [SwitchCapa5], [SwitchCapa6], [SwitchCapa7], [SwitchCapa8], [SwitchCapa9], [SwitchCapa10], [SwitchCapa11], [SwitchCapa12]) VALUES (7, 75, 75, 100, 125, 150, 175, 200, 225, 250, 250, 250, 250, 250, 75, 100, 125, 150, 175, 200, 225, 250, 250, 250, 250, 250);
INSERT INTO [Breaker Capacity] ([Key], [MaxElectricCurrent], [ELBCapa1], [ELBCapa2], [ELBCapa3], [ELBCapa4], [ELBCapa5], [ELBCapa6], [ELBCapa7], [ELBCapa8], [ELBCapa9], [ELBCapa10], [ELBCapa11], [ELBCapa12], [SwitchCapa1], [SwitchCapa2], [SwitchCapa3], [SwitchCapa4], [SwitchCapa5], [SwitchCapa6], [SwitchCapa7], [SwitchCapa8], [SwitchCapa9], [SwitchCapa10], [SwitchCapa11], [SwitchCapa12]) VALUES (8, 100, 100, 125, 150, 175, 200, 225, 250, 250, 250, 250, 250, 250, 100, 125, 150, 175, 200, 225, 250, 250, 250, 250, 250, 250);

CREATE TABLE [Default Value] (
  [Key] LONG NOT NULL DEFAULT 0,
  [Value] TEXT
);
INSERT INTO [Default Value] ([Key], [Value]) VALUES (1, '27.0');
INSERT INTO [Default Value] ([Key], [Value]) VALUES (2, '19.0');
INSERT INTO [Default Value] ([Key], [Value]) VALUES (3, '47');
INSERT INTO [Default Value] ([Key], [Value]) VALUES (4, '20.0');
INSERT INTO [Default Value] ([Key], [Value]) VALUES (5, '14.5');
INSERT INTO [Default Value] ([Key], [Value]) VALUES (6, '48');
INSERT INTO [Default Value] ([Key], [Value]) VALUES (7, '35.0');
INSERT INTO [Default Value] ([Key], [Value]) VALUES (8, '24.0');
INSERT INTO [Default Value] ([Key], [Value]) VALUES (9, '40');
INSERT INTO [Default Value] ([Key], [Value]) VALUES (10, '0.0');
INSERT INTO [Default Value] ([Key], [Value]) VALUES (11, '-2.9');
INSERT INTO [Default Value] ([Key], [Value]) VALUES (12, '71');
INSERT INTO [Default Value] ([Key], [Value]) VALUES (13, '30.0');
INSERT INTO [Default Value] ([Key], [Value]) VALUES (14, '20.0');
INSERT INTO [Default Value] ([Key], [Value]) VALUES (15, '0');
INSERT INTO [Default Value] ([Key], [Value]) VALUES (16, '0.0');
INSERT INTO [Default Value] ([Key], [Value]) VALUES (17, '1.0');

CREATE TABLE [Limit Value] (
  [Key] LONG NOT NULL DEFAULT 0,
  [Value] TEXT
);
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (1, '24.0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (2, '15.0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (3, '28.0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (4, '15.0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (5, '46.0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (6, '-5.0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (7, '15.5');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (8, '-20.0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (9, '45.0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (10, '10.0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (11, '45.0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (12, '10.0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (13, '2.0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (14, '1.0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (15, '50.0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (16, '-40.0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (17, '50');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (18, '0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (19, '999.9');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (20, '0.0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (21, '999.9');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (22, '0.0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (23, '999.9');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (24, '0.0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (25, '99.9');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (26, '0.0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (27, '999.9');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (28, '0.0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (29, '999.9');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (30, '0.0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (31, '99.9');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (32, '0.0');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (33, '24');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (34, '26');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (35, '30');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (36, '90');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (37, '0.42');
INSERT INTO [Limit Value] ([Key], [Value]) VALUES (38, '0.39');

CREATE TABLE [Notes] (
  [Key] LONG NOT NULL DEFAULT 0,
  [Note] TEXT
);
INSERT INTO [Notes] ([Key], [Note]) VALUES (1, '注記|1. 冷媒配管の管径は系統図の表示に従ってください。|2. 配管長は実長で記入しています。');
INSERT INTO [Notes] ([Key], [Note]) VALUES (2, '注記|1. 操作配線は無極性２芯線を使用してください。');
INSERT INTO [Notes] ([Key], [Note]) VALUES (3, '注記|1. 電源配線の太さは電気設備技術基準および内線規程に従ってください。');

-- The controller tooltip (SPGDSSdoWrapper.ToolTipAndTypes) reads column 3 counted from 0, so DivisionName stands there.
CREATE TABLE [For Printing Diagram] (
  [Key] LONG NOT NULL DEFAULT 0,
  [Order] LONG NOT NULL DEFAULT 0,
  [ImageName1] TEXT,
  [DivisionName] TEXT,
  [ImageName2] TEXT,
  [ModelName] TEXT
);
INSERT INTO [For Printing Diagram] ([Key], [Order], [ImageName1], [DivisionName], [ImageName2], [ModelName]) VALUES (1, 1, 'intelligent_controller', 'インテリジェントコントローラ', 'intelligent_controller', 'IC-1');
INSERT INTO [For Printing Diagram] ([Key], [Order], [ImageName1], [DivisionName], [ImageName2], [ModelName]) VALUES (2, 2, 'multi_controller', 'マルチコントローラ', 'multi_controller', 'MC-1');
INSERT INTO [For Printing Diagram] ([Key], [Order], [ImageName1], [DivisionName], [ImageName2], [ModelName]) VALUES (3, 3, 'onoff_controller', 'ON/OFF集中コントローラ', 'onoff_controller', 'OC-1');
INSERT INTO [For Printing Diagram] ([Key], [Order], [ImageName1], [DivisionName], [ImageName2], [ModelName]) VALUES (4, 4, 'system_controller', 'システムコントローラ', 'system_controller', 'SC-1');
INSERT INTO [For Printing Diagram] ([Key], [Order], [ImageName1], [DivisionName], [ImageName2], [ModelName]) VALUES (5, 5, 'ammy_adapter', 'AMYアダプター/ゲートウェイ', 'amy_terminal', 'GW-1');
INSERT INTO [For Printing Diagram] ([Key], [Order], [ImageName1], [DivisionName], [ImageName2], [ModelName]) VALUES (6, 6, 'schedule_timer', 'スケジュールタイマー', 'schedule_timer', 'ST-1');
INSERT INTO [For Printing Diagram] ([Key], [Order], [ImageName1], [DivisionName], [ImageName2], [ModelName]) VALUES (7, 7, 'communication_adapter', '通信アダプタ', 'communication_adapter', 'CA-1');

CREATE TABLE [Message] (
  [Key] LONG NOT NULL DEFAULT 0,
  [Title] TEXT,
  [Comment] TEXT
);
INSERT INTO [Message] ([Key], [Title], [Comment]) VALUES (1, '印刷の確認', '配管長が入力されていない配管があります。|このまま印刷しますか？');

CREATE TABLE [GHP_Hot_Capa_Table] (
  [Cool] DOUBLE NOT NULL DEFAULT 0,
  [HotBasic] DOUBLE NOT NULL DEFAULT 0,
  [HotCalc] DOUBLE NOT NULL DEFAULT 0,
  [HotCatalog] DOUBLE NOT NULL DEFAULT 0
);
INSERT INTO [GHP_Hot_Capa_Table] ([Cool], [HotBasic], [HotCalc], [HotCatalog]) VALUES (2.2, 2.46, 2.46, 2.46);
INSERT INTO [GHP_Hot_Capa_Table] ([Cool], [HotBasic], [HotCalc], [HotCatalog]) VALUES (2.8, 3.14, 3.14, 3.14);
INSERT INTO [GHP_Hot_Capa_Table] ([Cool], [HotBasic], [HotCalc], [HotCatalog]) VALUES (3.6, 4.03, 4.03, 4.03);
INSERT INTO [GHP_Hot_Capa_Table] ([Cool], [HotBasic], [HotCalc], [HotCatalog]) VALUES (4.5, 5.04, 5.04, 5.04);
INSERT INTO [GHP_Hot_Capa_Table] ([Cool], [HotBasic], [HotCalc], [HotCatalog]) VALUES (5.6, 6.27, 6.27, 6.27);
INSERT INTO [GHP_Hot_Capa_Table] ([Cool], [HotBasic], [HotCalc], [HotCatalog]) VALUES (7.1, 7.95, 7.95, 7.95);
INSERT INTO [GHP_Hot_Capa_Table] ([Cool], [HotBasic], [HotCalc], [HotCatalog]) VALUES (8.0, 8.96, 8.96, 8.96);
INSERT INTO [GHP_Hot_Capa_Table] ([Cool], [HotBasic], [HotCalc], [HotCatalog]) VALUES (11.2, 12.54, 12.54, 12.54);
INSERT INTO [GHP_Hot_Capa_Table] ([Cool], [HotBasic], [HotCalc], [HotCatalog]) VALUES (14.0, 15.68, 15.68, 15.68);

CREATE TABLE [GHP_Capa_Ratio] (
  [Order] LONG NOT NULL DEFAULT 0,
  [Value] DOUBLE NOT NULL DEFAULT 0
);
INSERT INTO [GHP_Capa_Ratio] ([Order], [Value]) VALUES (1, 50.0);
INSERT INTO [GHP_Capa_Ratio] ([Order], [Value]) VALUES (2, 130.0);

CREATE TABLE [GHP_Indoor_Coef] (
  [PatternKey] LONG NOT NULL DEFAULT 0,
  [OperateMode] LONG NOT NULL DEFAULT 0,
  [Order] LONG NOT NULL DEFAULT 0,
  [Value] DOUBLE NOT NULL DEFAULT 0
);
INSERT INTO [GHP_Indoor_Coef] ([PatternKey], [OperateMode], [Order], [Value]) VALUES (1, 1, 1, 15.0);
INSERT INTO [GHP_Indoor_Coef] ([PatternKey], [OperateMode], [Order], [Value]) VALUES (1, 1, 2, 27.0);
INSERT INTO [GHP_Indoor_Coef] ([PatternKey], [OperateMode], [Order], [Value]) VALUES (1, 2, 1, 15.0);
INSERT INTO [GHP_Indoor_Coef] ([PatternKey], [OperateMode], [Order], [Value]) VALUES (1, 2, 2, 27.0);
INSERT INTO [GHP_Indoor_Coef] ([PatternKey], [OperateMode], [Order], [Value]) VALUES (2, 1, 1, 15.0);
INSERT INTO [GHP_Indoor_Coef] ([PatternKey], [OperateMode], [Order], [Value]) VALUES (2, 1, 2, 27.0);
INSERT INTO [GHP_Indoor_Coef] ([PatternKey], [OperateMode], [Order], [Value]) VALUES (2, 2, 1, 15.0);
INSERT INTO [GHP_Indoor_Coef] ([PatternKey], [OperateMode], [Order], [Value]) VALUES (2, 2, 2, 27.0);

CREATE TABLE [GHP_Outside_Temp] (
  [PatternKey] LONG NOT NULL DEFAULT 0,
  [OperateMode] LONG NOT NULL DEFAULT 0,
  [Order] LONG NOT NULL DEFAULT 0,
  [Value] DOUBLE NOT NULL DEFAULT 0
);
INSERT INTO [GHP_Outside_Temp] ([PatternKey], [OperateMode], [Order], [Value]) VALUES (1, 1, 1, 20.0);
INSERT INTO [GHP_Outside_Temp] ([PatternKey], [OperateMode], [Order], [Value]) VALUES (1, 1, 2, 43.0);
INSERT INTO [GHP_Outside_Temp] ([PatternKey], [OperateMode], [Order], [Value]) VALUES (1, 2, 1, -20.0);
INSERT INTO [GHP_Outside_Temp] ([PatternKey], [OperateMode], [Order], [Value]) VALUES (1, 2, 2, 15.0);
INSERT INTO [GHP_Outside_Temp] ([PatternKey], [OperateMode], [Order], [Value]) VALUES (2, 1, 1, 20.0);
INSERT INTO [GHP_Outside_Temp] ([PatternKey], [OperateMode], [Order], [Value]) VALUES (2, 1, 2, 43.0);
INSERT INTO [GHP_Outside_Temp] ([PatternKey], [OperateMode], [Order], [Value]) VALUES (2, 2, 1, -20.0);
INSERT INTO [GHP_Outside_Temp] ([PatternKey], [OperateMode], [Order], [Value]) VALUES (2, 2, 2, 15.0);

CREATE TABLE [GHP_Length] (
  [PatternKey] LONG NOT NULL DEFAULT 0,
  [Order] LONG NOT NULL DEFAULT 0,
  [Value] DOUBLE NOT NULL DEFAULT 0
);
INSERT INTO [GHP_Length] ([PatternKey], [Order], [Value]) VALUES (1, 1, 0.0);
INSERT INTO [GHP_Length] ([PatternKey], [Order], [Value]) VALUES (1, 2, 200.0);

CREATE TABLE [GHP_Up_Down] (
  [PatternKey] LONG NOT NULL DEFAULT 0,
  [Order] LONG NOT NULL DEFAULT 0,
  [Value] DOUBLE NOT NULL DEFAULT 0
);
INSERT INTO [GHP_Up_Down] ([PatternKey], [Order], [Value]) VALUES (1, 1, -50.0);
INSERT INTO [GHP_Up_Down] ([PatternKey], [Order], [Value]) VALUES (1, 2, 50.0);

-- CalculationGHP.GetTable reads UnitSize as the rated capacity in W (OUT_CAP_TRUE) times ten, cooling
-- or heating by OperateMode; axis positions from 1; Value1..2 (MediumValue1..2 for cooling with the
-- indoor coefficient pattern) along the indoor temperature axis.
CREATE TABLE [GHP_Temp_Coef] (
  [PatternKey] LONG NOT NULL DEFAULT 0,
  [UnitSize] LONG NOT NULL DEFAULT 0,
  [OperateMode] LONG NOT NULL DEFAULT 0,
  [CapacityRatio] LONG NOT NULL DEFAULT 0,
  [OutdoorTemp] LONG NOT NULL DEFAULT 0,
  [Value1] DOUBLE NOT NULL DEFAULT 0,
  [Value2] DOUBLE NOT NULL DEFAULT 0,
  [Value3] DOUBLE NOT NULL DEFAULT 0,
  [MediumValue1] DOUBLE NOT NULL DEFAULT 0,
  [MediumValue2] DOUBLE NOT NULL DEFAULT 0,
  [MediumValue3] DOUBLE NOT NULL DEFAULT 0
);
INSERT INTO [GHP_Temp_Coef] ([PatternKey], [UnitSize], [OperateMode], [CapacityRatio], [OutdoorTemp], [Value1], [Value2], [Value3], [MediumValue1], [MediumValue2], [MediumValue3]) VALUES (1, 450000, 1, 1, 1, 0.95, 1.10, 1.10, 0.95, 1.10, 1.10);
INSERT INTO [GHP_Temp_Coef] ([PatternKey], [UnitSize], [OperateMode], [CapacityRatio], [OutdoorTemp], [Value1], [Value2], [Value3], [MediumValue1], [MediumValue2], [MediumValue3]) VALUES (1, 450000, 1, 1, 2, 0.80, 0.95, 0.95, 0.80, 0.95, 0.95);
INSERT INTO [GHP_Temp_Coef] ([PatternKey], [UnitSize], [OperateMode], [CapacityRatio], [OutdoorTemp], [Value1], [Value2], [Value3], [MediumValue1], [MediumValue2], [MediumValue3]) VALUES (1, 450000, 1, 2, 1, 1.05, 1.20, 1.20, 1.05, 1.20, 1.20);
INSERT INTO [GHP_Temp_Coef] ([PatternKey], [UnitSize], [OperateMode], [CapacityRatio], [OutdoorTemp], [Value1], [Value2], [Value3], [MediumValue1], [MediumValue2], [MediumValue3]) VALUES (1, 450000, 1, 2, 2, 0.90, 1.05, 1.05, 0.90, 1.05, 1.05);
INSERT INTO [GHP_Temp_Coef] ([PatternKey], [UnitSize], [OperateMode], [CapacityRatio], [OutdoorTemp], [Value1], [Value2], [Value3], [MediumValue1], [MediumValue2], [MediumValue3]) VALUES (1, 500000, 2, 1, 1, 0.65, 0.60, 0.60, 0.65, 0.60, 0.60);
INSERT INTO [GHP_Temp_Coef] ([PatternKey], [UnitSize], [OperateMode], [CapacityRatio], [OutdoorTemp], [Value1], [Value2], [Value3], [MediumValue1], [MediumValue2], [MediumValue3]) VALUES (1, 500000, 2, 1, 2, 1.05, 1.00, 1.00, 1.05, 1.00, 1.00);
INSERT INTO [GHP_Temp_Coef] ([PatternKey], [UnitSize], [OperateMode], [CapacityRatio], [OutdoorTemp], [Value1], [Value2], [Value3], [MediumValue1], [MediumValue2], [MediumValue3]) VALUES (1, 500000, 2, 2, 1, 0.75, 0.70, 0.70, 0.75, 0.70, 0.70);
INSERT INTO [GHP_Temp_Coef] ([PatternKey], [UnitSize], [OperateMode], [CapacityRatio], [OutdoorTemp], [Value1], [Value2], [Value3], [MediumValue1], [MediumValue2], [MediumValue3]) VALUES (1, 500000, 2, 2, 2, 1.15, 1.10, 1.10, 1.15, 1.10, 1.10);
INSERT INTO [GHP_Temp_Coef] ([PatternKey], [UnitSize], [OperateMode], [CapacityRatio], [OutdoorTemp], [Value1], [Value2], [Value3], [MediumValue1], [MediumValue2], [MediumValue3]) VALUES (1, 560000, 1, 1, 1, 0.95, 1.10, 1.10, 0.95, 1.10, 1.10);
INSERT INTO [GHP_Temp_Coef] ([PatternKey], [UnitSize], [OperateMode], [CapacityRatio], [OutdoorTemp], [Value1], [Value2], [Value3], [MediumValue1], [MediumValue2], [MediumValue3]) VALUES (1, 560000, 1, 1, 2, 0.80, 0.95, 0.95, 0.80, 0.95, 0.95);
INSERT INTO [GHP_Temp_Coef] ([PatternKey], [UnitSize], [OperateMode], [CapacityRatio], [OutdoorTemp], [Value1], [Value2], [Value3], [MediumValue1], [MediumValue2], [MediumValue3]) VALUES (1, 560000, 1, 2, 1, 1.05, 1.20, 1.20, 1.05, 1.20, 1.20);
INSERT INTO [GHP_Temp_Coef] ([PatternKey], [UnitSize], [OperateMode], [CapacityRatio], [OutdoorTemp], [Value1], [Value2], [Value3], [MediumValue1], [MediumValue2], [MediumValue3]) VALUES (1, 560000, 1, 2, 2, 0.90, 1.05, 1.05, 0.90, 1.05, 1.05);
INSERT INTO [GHP_Temp_Coef] ([PatternKey], [UnitSize], [OperateMode], [CapacityRatio], [OutdoorTemp], [Value1], [Value2], [Value3], [MediumValue1], [MediumValue2], [MediumValue3]) VALUES (1, 630000, 2, 1, 1, 0.65, 0.60, 0.60, 0.65, 0.60, 0.60);
INSERT INTO [GHP_Temp_Coef] ([PatternKey], [UnitSize], [OperateMode], [CapacityRatio], [OutdoorTemp], [Value1], [Value2], [Value3], [MediumValue1], [MediumValue2], [MediumValue3]) VALUES (1, 630000, 2, 1, 2, 1.05, 1.00, 1.00, 1.05, 1.00, 1.00);
INSERT INTO [GHP_Temp_Coef] ([PatternKey], [UnitSize], [OperateMode], [CapacityRatio], [OutdoorTemp], [Value1], [Value2], [Value3], [MediumValue1], [MediumValue2], [MediumValue3]) VALUES (1, 630000, 2, 2, 1, 0.75, 0.70, 0.70, 0.75, 0.70, 0.70);
INSERT INTO [GHP_Temp_Coef] ([PatternKey], [UnitSize], [OperateMode], [CapacityRatio], [OutdoorTemp], [Value1], [Value2], [Value3], [MediumValue1], [MediumValue2], [MediumValue3]) VALUES (1, 630000, 2, 2, 2, 1.15, 1.10, 1.10, 1.15, 1.10, 1.10);

CREATE TABLE [GHP_Length_Coef] (
  [PatternKey] LONG NOT NULL DEFAULT 0,
  [OperateMode] LONG NOT NULL DEFAULT 0,
  [Dummy] LONG NOT NULL DEFAULT 0,
  [ElevDifference] LONG NOT NULL DEFAULT 0,
  [Value1] DOUBLE NOT NULL DEFAULT 0,
  [Value2] DOUBLE NOT NULL DEFAULT 0,
  [Value3] DOUBLE NOT NULL DEFAULT 0
);
INSERT INTO [GHP_Length_Coef] ([PatternKey], [OperateMode], [Dummy], [ElevDifference], [Value1], [Value2], [Value3]) VALUES (1, 1, 1, 1, 1.0, 0.9, 0.8);
INSERT INTO [GHP_Length_Coef] ([PatternKey], [OperateMode], [Dummy], [ElevDifference], [Value1], [Value2], [Value3]) VALUES (1, 1, 1, 2, 1.0, 0.9, 0.8);
INSERT INTO [GHP_Length_Coef] ([PatternKey], [OperateMode], [Dummy], [ElevDifference], [Value1], [Value2], [Value3]) VALUES (1, 1, 2, 1, 1.0, 0.9, 0.8);
INSERT INTO [GHP_Length_Coef] ([PatternKey], [OperateMode], [Dummy], [ElevDifference], [Value1], [Value2], [Value3]) VALUES (1, 1, 2, 2, 1.0, 0.9, 0.8);
INSERT INTO [GHP_Length_Coef] ([PatternKey], [OperateMode], [Dummy], [ElevDifference], [Value1], [Value2], [Value3]) VALUES (1, 2, 1, 1, 1.0, 0.9, 0.8);
INSERT INTO [GHP_Length_Coef] ([PatternKey], [OperateMode], [Dummy], [ElevDifference], [Value1], [Value2], [Value3]) VALUES (1, 2, 1, 2, 1.0, 0.9, 0.8);
INSERT INTO [GHP_Length_Coef] ([PatternKey], [OperateMode], [Dummy], [ElevDifference], [Value1], [Value2], [Value3]) VALUES (1, 2, 2, 1, 1.0, 0.9, 0.8);
INSERT INTO [GHP_Length_Coef] ([PatternKey], [OperateMode], [Dummy], [ElevDifference], [Value1], [Value2], [Value3]) VALUES (1, 2, 2, 2, 1.0, 0.9, 0.8);
