' Holds the fixed catalogue specification of one outdoor unit model, kept in a FixedOutdoorUnits
' collection under an integer key. ReadField fills the public fields from the current row of an
' OleDbDataReader. It also records the model's linked set keys as text, because the units they
' refer to may not be loaded yet. RelationSetStockNumber must run afterwards, once the owner
' collection holds every referenced unit, to turn that text into the SetOutdoorUnits table.
' Division is not assigned here and must be set by the caller before Is3Way is read.
Imports System.Data.OleDb
Imports Talvato.SpgGlobalModule


Namespace FixedDataObjects


	''' <summary>
	''' Marked Serializable, so every field type reachable from here, including Division and the
	''' units held in SetOutdoorUnits, must also be serializable for binary serialization to
	''' succeed.
	''' </summary>
	<Serializable()> _
	Friend Class FixedOutdoorUnit
		Inherits Belsara.BaseCollections.DataFixedKeyObjectItemBase(Of FixedOutdoorUnits, Integer, FixedOutdoorUnit)

		''' <summary>
		''' Stays Nothing after ReadField, since only DivisionKey is read from the row; Is3Way
		''' dereferences it and raises NullReferenceException until it is assigned.
		''' </summary>
		Public Division As FixedOutdoorUnitDivision = Nothing
		Public DivisionKey As Integer
		''' <summary>
		''' ReadField leaves this at 0 whenever the GroupKey column reads as zero or negative, so 0
		''' means no group.
		''' </summary>
		Public GroupKey As OutdoorUnitGroupKeys = 0
		Public Type As Integer
		Public Order As Integer
		Public TubingTableKey As Integer
		Public MaxOutdoorUnits As Integer = 0
		Public MaxIndoorUnits As Integer
		Public NeedIceThermalUnits As Integer = 0
		Public SetFlg As Boolean
		Public FrequencyKey As Integer = 0
		Public UnitSize As Integer
		Public HorsePower As Double
		Public Cool50Hz As Decimal
		Public Cool60Hz As Decimal
		Public Hot50Hz As Decimal
		Public Hot60Hz As Decimal
		Public UnitCoef As Decimal
		Public GasPipeSize As Decimal = 0
		Public DischargePipeSize As Decimal = 0
		Public LiquidPipeSize As Decimal = 0
		Public ReducerGasPipeSize As Decimal = 0
		Public ReducerDischargePipeSize As Decimal = 0
		Public ReducerLiquidPipeSize As Decimal = 0
		Public LimitedCapacity As Integer = 0
		Public MaxIndoorUnitCapacity As Integer = 0
		Public InitialCharge As Double = 0.0R
		Public AdditionalChargeEveryOutdoorUnit As Double = 0.0R
		Public AdditionalCharge As Double = 0.0R
		Public NonFillupLength As Double = 0.0R
		Public BasicRefrigerant As Double = 0.0R
		Public AddRefrigerant As Double = 0.0R
		Public ChargelessRefrigerantSingle As Integer = 0
		Public ChargelessRefrigerantTwin As Integer = 0
		Public ChargelessRefrigerantOverTriple As Integer = 0
		Public AddChargePerUnit As Double = 0.0R
		Public MaxTubeLength As Double = 0.0R
		Public MaxTubeLength2 As Double = 0.0R
		Public MaxBranchToIndoor As Double = 0.0R
		Public MaxTotalTubeLength As Double = 0.0R
		Public MinEquivLength As Double = 0.0R
		Public MaxEquivLength As Double = 0.0R
		Public MaxUpper2ndBranchToIndoorUnit As Double = 0.0R
		Public MinElevation As Double = 0.0R
		Public MaxElevation As Double = 0.0R
		Public MaxElevationMode As MaxElevationModeKeys = MaxElevationModeKeys.直接
		Public MaxIndoorUnitsElevation As Double = 0.0R
		Public MinCapacityRatio As Integer = 0
		Public MaxCapacityRatio As Integer = 0
		Public GHPTempCalcPatternID As CalcPatternKeys
		''' <summary>
		''' Two-element array: index 0 is filled from GHPLCCalcPatternKey1 and index 1 from
		''' GHPLHCalcPatternKey1; the Under90 array below takes the matching Key2 columns.
		''' </summary>
		Public GHP_PipeCalcPatternID_Over90() As Integer = {0, 0}
		Public GHP_PipeCalcPatternID_Under90() As Integer = {0, 0}
		Public ForbidStandAlone As Boolean = False
		Public InitialWaterFlow As Double = 0.0R
		Public Comment As String = ""
		''' <summary>
		''' Declared with upper bound 3, giving four elements (indexes 0 to 3); ReadField does not
		''' fill it.
		''' </summary>
		Public MaxRefrigerantAmount(3) As Double
		Public Unselect As Boolean = False
		Public CalcLayoutMode As CalcLayoutModeKeys = CalcLayoutModeKeys.Normal
		Public SpecialActionKey As OutdoorUnitSpecialActionKeys = OutdoorUnitSpecialActionKeys.None
		Public CoolInput As Decimal = 0
		Public CoolHighPressure As Decimal = 0
		Public CoolLowPressure As Decimal = 0
		Public CoolFanCount As Integer = 0
		Public CoolFanRPM As Decimal = 0
		Public MaxPressure As Decimal = 0
		Public HeatInput As Decimal = 0
		Public HeatHighPressure As Decimal = 0
		Public HeatLowPressure As Decimal = 0
		Public HeatFanCount As Integer
		Public HeatFanRPM As Decimal = 0
		Public HeatInvCompRatedCycle As Decimal = 0
		Public HeatInvCompMaxCycle As Decimal = 0
		Public HeatInvExclusionCapacity As Decimal = 0
		Public HeatFixedVelocityExclusionCapacity1 As Decimal = 0
		Public HeatFixedVelocityExclusionCapacity2 As Decimal = 0
		Public ToRatedCapacitySurplusEnergy50Hz As Decimal = 0
		Public ToRatedCapacitySurplusEnergy60Hz As Decimal = 0
		Public RatedCirculation50Hz As Decimal = 0
		Public MaxCirculation50Hz As Decimal = 0
		Public RatedCirculation60Hz As Decimal = 0
		Public MaxCirculation60Hz As Decimal = 0
		''' <summary>
		''' 130 is both the default and the value ReadField restores when the PiRatio column reads
		''' as 0.
		''' </summary>
		Public PiRatio As Decimal = 130
		Public PiRatioH As Decimal = 0
		Public MaxElectricCurrent As Double = 0.0R
		Public MaxCompressorCapa As Double = 0.0R
		Public PowerSwitchSizeText As String = ""
		Public ELBSizeText As String = ""
		Public PowerSourceMinWidth As String = ""
		''' <summary>
		''' Upper bound 5 gives six slots, filled from columns PowerSourceWidth1 to
		''' PowerSourceWidth6 into indexes 0 to 5; a slot whose column is DBNull stays Nothing.
		''' </summary>
		Public PowerSourceWidth(5) As String
		Public PowerSupplyKey As PowerWireTypeKeys = PowerWireTypeKeys.単相
		''' <summary>
		''' Nothing until ReadField replaces it with a new empty list.
		''' </summary>
		Public NoMatchGenerationKeys As System.Collections.Generic.List(Of IndoorUnitGenerationKeys) = Nothing
		''' <summary>
		''' Set by ReadField from the three ChargelessRefrigerant columns and exposed through
		''' IsValidChargelessRerigerant.
		''' </summary>
		Private _isValidChargelessRerigerant As Boolean = False
		Public ImageKey As String
		Public TopRowUnitCount As Integer
		''' <summary>
		''' Nothing until RelationSetStockNumber creates it, then keyed by 1-based position in the
		''' set list, with FixedOutdoorUnit values.
		''' </summary>
		Public SetOutdoorUnits As Hashtable = Nothing
		''' <summary>
		''' Comma-separated positive SetKey values gathered by ReadField, for example "12,15";
		''' emptied once RelationSetStockNumber resolves them.
		''' </summary>
		Private _setNumbers As String = ""
		Public SingleInstallationLargeIndoorUnit As Boolean = False
		Public CleanlessPipingKit As String = ""

        Public T1MaxRatioSystem1 As Integer = 0
        Public T1MaxRatioSystem2 As Integer = 0
        Public T1MaxRatioSystem3 As Integer = 0
        Public T1MaxRatioSystem6 As Integer = 0
        Public T1MaxRatioSystem7 As Integer = 0

		Public PAC_SPAC_TableKey As Integer = 0
		Public PAC_FHR_TypeKey As Integer = 0
		Public PAC_Tube_CalcPatternKey1 As Integer = 0
		Public PAC_Tube_CalcPatternKey2 As Integer = 0

		Public AddChargeTwin As Integer = 0
		Public AddChargeTriple As Integer = 0
		Public AddChargeDT1st As Integer = 0
		Public AddChargeDT2nd As Integer = 0


		Public GHPIndoorCoefPattern As Boolean = False

		''' <summary>
		''' Remains Double.MaxValue unless the Max_sDB column gives a non-zero value.
		''' </summary>
		Public MaxSummerDB As Double = Double.MaxValue

		''' <summary>
		''' The owner collection passed here is the one RelationSetStockNumber later searches for
		''' linked units.
		''' </summary>
		Public Sub New(ByVal ownerCollection As FixedOutdoorUnits, ByVal key As Integer)
			MyBase.New(ownerCollection, key)
		End Sub

		''' <summary>
		''' Reads the row the reader is currently positioned on, so the caller must have called Read
		''' first; every named column must exist in the query, because the reader's name indexer
		''' throws when a column is absent.
		''' </summary>
		Public Sub ReadField(ByVal dr As OleDbDataReader)

			DivisionKey = ReadDBInteger(dr, "DivisionKey")
			' Any value of zero or less is stored as group 0 rather than cast to the enum.
			Dim n As Integer = ReadDBInteger(dr, "GroupKey")
			If n > 0 Then
				GroupKey = CType(n, OutdoorUnitGroupKeys)
			Else
				GroupKey = 0
			End If
			Type = ReadDBInteger(dr, "Type")
			Order = ReadDBInteger(dr, "Order")
			' CStr on a DBNull value raises InvalidCastException, so ModelName, Comment,
			' PowerSwitchSizeText, ELBSizeText and CleanlessPipingKit must be non-null in every
			' row; only the columns tested for DBNull below may be empty.
			_text = CStr(dr("ModelName"))
			UnitSize = ReadDBInteger(dr, "UnitSize")
			TubingTableKey = ReadDBInteger(dr, "TubingSizeTableKey")
			MaxIndoorUnits = ReadDBInteger(dr, "MaxIndoorUnits")
			HorsePower = ReadDBDecimal(dr, "HorsePower")
			NeedIceThermalUnits = ReadDBInteger(dr, "NeedIceThermalUnits")
			Cool50Hz = ReadDBDecimal(dr, "Cool50Hz")
			Cool60Hz = ReadDBDecimal(dr, "Cool60Hz")
			Hot50Hz = ReadDBDecimal(dr, "Hot50Hz")
			Hot60Hz = ReadDBDecimal(dr, "Hot60Hz")
			FrequencyKey = ReadDBInteger(dr, "FrequencyKey")
			GasPipeSize = ReadDBDecimal(dr, "GasPipeSize")
			DischargePipeSize = ReadDBDecimal(dr, "DischargePipeSize")
			LiquidPipeSize = ReadDBDecimal(dr, "LiquidPipeSize")
			UnitCoef = ReadDBDecimal(dr, "UnitCoef")
			LimitedCapacity = ReadDBInteger(dr, "LimitedCapacity")
			MaxIndoorUnitCapacity = ReadDBInteger(dr, "MaxIndoorUnitCapacity")
			InitialCharge = ReadDBDouble(dr, "InitialCharge")
			AdditionalChargeEveryOutdoorUnit = ReadDBDouble(dr, "AddChargeEveryOutdoorUnit")
			ChargelessRefrigerantSingle = ReadDBInteger(dr, "ChargelessRefrigerantSingle")
			ChargelessRefrigerantTwin = ReadDBInteger(dr, "ChargelessRefrigerantTwin")
			ChargelessRefrigerantOverTriple = ReadDBInteger(dr, "ChargelessRefrigerantOverTriple")
			' When any of the three counts is non-zero the data counts as valid. When all three
			' are zero, validity also requires that none of the raw columns is DBNull. For
			' example, 0, 0, 0 stored gives True; 0, 0, DBNull gives False; 3, DBNull, DBNull
			' gives True.
			If ChargelessRefrigerantSingle = 0 AndAlso ChargelessRefrigerantTwin = 0 AndAlso _
				ChargelessRefrigerantOverTriple = 0 Then
				If Not TypeOf dr("ChargelessRefrigerantSingle") Is DBNull AndAlso _
					Not TypeOf dr("ChargelessRefrigerantTwin") Is DBNull AndAlso _
					Not TypeOf dr("ChargelessRefrigerantOverTriple") Is DBNull Then
					_isValidChargelessRerigerant = True
				End If
			Else
				_isValidChargelessRerigerant = True
			End If
			SpecialActionKey = CType(ReadDBInteger(dr, "SpecialActionKey"), OutdoorUnitSpecialActionKeys)
			AdditionalCharge = ReadDBDouble(dr, "AddCharge")
			NonFillupLength = ReadDBDouble(dr, "NonFillupLength")
			BasicRefrigerant = ReadDBDouble(dr, "BasicRefrigerant")
			AddRefrigerant = ReadDBDouble(dr, "AddRefrigerant")
			MaxOutdoorUnits = ReadDBInteger(dr, "MaxOutdoorUnits")
			MaxTubeLength = ReadDBDouble(dr, "MaxTubeLength")
			MaxTubeLength2 = ReadDBDouble(dr, "MaxTubeLength2")
			MaxBranchToIndoor = ReadDBDouble(dr, "MaxBranchToIndoor")
			MaxTotalTubeLength = ReadDBDouble(dr, "MaxTotalTubeLength")
			MaxEquivLength = ReadDBDouble(dr, "MaxEquivLength")
			MinEquivLength = ReadDBDouble(dr, "MinEquivLength")
			MaxUpper2ndBranchToIndoorUnit = ReadDBDouble(dr, "Upper2ndBranchToIndoorUnit")
			MinElevation = ReadDBDouble(dr, "MinElevation")
			MaxElevation = ReadDBDouble(dr, "MaxElevation")
			MaxElevationMode = CType(ReadDBInteger(dr, "MaxElevationMode"), MaxElevationModeKeys)
			MaxIndoorUnitsElevation = ReadDBDouble(dr, "MaxIndoorUnitsElevation")
			MinCapacityRatio = ReadDBInteger(dr, "MinCapacityRatio")
			MaxCapacityRatio = ReadDBInteger(dr, "MaxCapacityRatio")
			GHPTempCalcPatternID = CType(ReadDBInteger(dr, "GHPTempCalcPatternKey"), CalcPatternKeys)
            ' The LC columns go to index 0 and the LH columns to index 1; the Key1 columns fill
            ' the Over90 array and the Key2 columns fill Under90.
            GHP_PipeCalcPatternID_Over90(0) = ReadDBInteger(dr, "GHPLCCalcPatternKey1")
            GHP_PipeCalcPatternID_Under90(0) = ReadDBInteger(dr, "GHPLCCalcPatternKey2")
            GHP_PipeCalcPatternID_Over90(1) = ReadDBInteger(dr, "GHPLHCalcPatternKey1")
            GHP_PipeCalcPatternID_Under90(1) = ReadDBInteger(dr, "GHPLHCalcPatternKey2")
			InitialWaterFlow = ReadDBDouble(dr, "InitialWaterFlow")
			Comment = CStr(dr("Comment"))

			CoolInput = ReadDBDecimal(dr, "CoolInput")
            CoolHighPressure = ReadDBDecimal(dr, "CoolHighPressure")
            CoolLowPressure = ReadDBDecimal(dr, "CoolLowPressure")
            CoolFanCount = ReadDBInteger(dr, "CoolFanCount")
            CoolFanRPM = ReadDBDecimal(dr, "CoolFanRPM")
            HeatInput = ReadDBDecimal(dr, "HeatInput")
            HeatHighPressure = ReadDBDecimal(dr, "HeatHighPressure")
            HeatLowPressure = ReadDBDecimal(dr, "HeatLowPressure")
            HeatFanCount = ReadDBInteger(dr, "HeatFanCount")
            HeatFanRPM = ReadDBDecimal(dr, "HeatFanRPM")
            HeatInvCompRatedCycle = ReadDBDecimal(dr, "HeatInvCompRatedCycle")
            HeatInvCompMaxCycle = ReadDBDecimal(dr, "HeatInvCompMaxCycle")
            HeatInvExclusionCapacity = ReadDBDecimal(dr, "HeatInvExclusionCapacity")
            HeatFixedVelocityExclusionCapacity1 = ReadDBDecimal(dr, "HeatFixedVelocityExclusionCapacity1")
            HeatFixedVelocityExclusionCapacity2 = ReadDBDecimal(dr, "HeatFixedVelocityExclusionCapacity2")
            ToRatedCapacitySurplusEnergy50Hz = ReadDBDecimal(dr, "ToRatedCapacitySurplusEnergy50Hz")
            ToRatedCapacitySurplusEnergy60Hz = ReadDBDecimal(dr, "ToRatedCapacitySurplusEnergy60Hz")

            RatedCirculation50Hz = ReadDBDecimal(dr, "RatedCirculation50Hz")
            MaxCirculation50Hz = ReadDBDecimal(dr, "MaxCirculation50Hz")
            RatedCirculation60Hz = ReadDBDecimal(dr, "RatedCirculation60Hz")
            MaxCirculation60Hz = ReadDBDecimal(dr, "MaxCirculation60Hz")
            MaxPressure = ReadDBDecimal(dr, "MaxPressure")
            PiRatio = ReadDBDecimal(dr, "PiRatio")
            PiRatioH = ReadDBDecimal(dr, "PiRatioh")
            ' A stored 0 falls back to 130, matching the field's initial value, so the field holds
            ' 130 rather than 0 after loading.
            If PiRatio = 0 Then

                PiRatio = 130
            End If
            ' CBool accepts Boolean or numeric column values; a DBNull here raises
            ' InvalidCastException.
            Unselect = CBool(dr("Unselect"))
            MaxElectricCurrent = ReadDBDouble(dr, "MaxElectricCurrent")
            MaxCompressorCapa = ReadDBDouble(dr, "MaxCompressorCapa")
            PowerSwitchSizeText = CStr(dr("PowerSwitchSizeText"))
            ELBSizeText = CStr(dr("ELBSizeText"))
            If Not TypeOf dr("PowerSourceMinWidth") Is DBNull Then
                PowerSourceMinWidth = CStr(dr("PowerSourceMinWidth"))
            End If
            ' index runs 1 to 6 to match the column suffixes, while index - 1 addresses the
            ' zero-based array.
            For index As Integer = 1 To 6
                If Not TypeOf dr("PowerSourceWidth" & index.ToString) Is DBNull Then
                    PowerSourceWidth(index - 1) = CStr(dr("PowerSourceWidth" & index.ToString))
                End If
            Next
            PowerSupplyKey = CType(ReadDBInteger(dr, "PowerSupplyKey"), PowerWireTypeKeys)
            ' A new list is created on every call, discarding any generation keys added after an
            ' earlier load.
            NoMatchGenerationKeys = New System.Collections.Generic.List(Of IndoorUnitGenerationKeys)

            ' ToString, unlike CStr, does not throw on DBNull; the name is stored lower-cased.
            ImageKey = (dr("ImageName").ToString).ToLower
            TopRowUnitCount = ReadDBInteger(dr, "TopRowUnitCount")

            '連結ユニットの設定
            _setNumbers = ""
            ' Skips DBNull and non-positive keys and adds a comma only between entries. For
            ' example, SetKey1=12, SetKey2=DBNull, SetKey3=0, SetKey4=15 produce "12,15".
            For index As Integer = 1 To 6
                If Not TypeOf dr("SetKey" & index.ToString) Is DBNull Then
                    Dim setkey As Integer = CInt(dr("SetKey" & index.ToString))
                    If setkey > 0 Then
                        If _setNumbers.Length > 0 Then _setNumbers &= ","
                        _setNumbers &= setkey
                    End If
                End If
            Next

            ' Converted through its text form, so the column's string value must parse as a
            ' Boolean or a number for CBool to succeed.
            SingleInstallationLargeIndoorUnit = CBool(dr("SingleInstallationLargeIndoorUnit").ToString)
            CleanlessPipingKit = CStr(dr("CleanlessPipingKit"))

            T1MaxRatioSystem1 = ReadDBInteger(dr, "T1MaxRatioSystem1")
            T1MaxRatioSystem2 = ReadDBInteger(dr, "T1MaxRatioSystem2")
            T1MaxRatioSystem3 = ReadDBInteger(dr, "T1MaxRatioSystem3")
            T1MaxRatioSystem6 = ReadDBInteger(dr, "T1MaxRatioSystem6")
            T1MaxRatioSystem7 = ReadDBInteger(dr, "T1MaxRatioSystem7")

            PAC_SPAC_TableKey = ReadDBInteger(dr, "PAC_SPAC_TableKey")
            PAC_FHR_TypeKey = ReadDBInteger(dr, "PAC_FHR_TypeKey")
            PAC_Tube_CalcPatternKey1 = ReadDBInteger(dr, "PAC_Tube_CalcPatternKey1")
            PAC_Tube_CalcPatternKey2 = ReadDBInteger(dr, "PAC_Tube_CalcPatternKey2")

            AddChargeTwin = ReadDBInteger(dr, "AddChargeTwin")
            AddChargeTriple = ReadDBInteger(dr, "AddChargeTriple")
            AddChargeDT1st = ReadDBInteger(dr, "AddChargeDT1st")
            AddChargeDT2nd = ReadDBInteger(dr, "AddChargeDT2nd")

			' A 0 here leaves MaxSummerDB at its Double.MaxValue default rather than overwriting
			' it.
			Dim n1 As Double = ReadDBDouble(dr, "Max_sDB")
			If n1 <> 0 Then
				MaxSummerDB = n1
			End If

			' Guarded against DBNull, so the field keeps False when the column is empty.
			If Not TypeOf dr("GHPIndoorCoefPattern") Is DBNull Then
				GHPIndoorCoefPattern = CBool(dr("GHPIndoorCoefPattern"))
			End If

		End Sub

		''' <summary>
		''' Returns the inherited _text value, which ReadField sets from the ModelName column.
		''' </summary>
		Public ReadOnly Property ModelName() As String
			Get
				Return _text
			End Get
		End Property

		''' <summary>
		''' Delegates to Division, so it depends on Division having been assigned after loading.
		''' </summary>
		Public ReadOnly Property Is3Way() As Boolean
			Get
				Return Division.Is3way
			End Get
		End Property

		''' <summary>
		''' Always replaces SetOutdoorUnits with a new Hashtable, then resolves each stored key
		''' through the owner collection's indexer. For example, "12,15" gives entry 1 holding unit
		''' 12 and entry 2 holding unit 15. It must run after every referenced unit is in the owner
		''' collection. Because _setNumbers is cleared at the end, a second call leaves
		''' SetOutdoorUnits as an empty table.
		''' </summary>
		Public Sub RelationSetStockNumber()
			SetOutdoorUnits = New Hashtable
			If _setNumbers.Length = 0 Then Exit Sub
			Dim items As String() = Split(_setNumbers, ",")
			For index As Integer = 1 To items.Length
				' The key text is converted back to Integer to index the owner collection;
				' positions run from 1, matching the Hashtable keys.
				Dim unit As FixedOutdoorUnit = _ownerCollection(CInt(items(index - 1)))
				SetOutdoorUnits.Add(index, unit)
			Next
			_setNumbers = ""

		End Sub

		''' <summary>
		''' False by default and reflects only what the last ReadField call determined.
		''' </summary>
		Public ReadOnly Property IsValidChargelessRerigerant() As Boolean
			Get
				Return _isValidChargelessRerigerant
			End Get
		End Property

	End Class

End Namespace
