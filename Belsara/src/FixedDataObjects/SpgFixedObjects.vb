' Loads fixed catalogue data for ice thermal storage units, indoor units and indoor unit divisions
' from OLE DB tables into keyed collections. Each collection constructor runs a SELECT on its
' table and, for every row, calls Me.Add with the row's Key column to get an item, then has that
' item copy its own columns in ReadField; the reader is closed once the loop ends. Division rows
' look keys up in FixedDatas.OutdoorUnitDivisions and FixedDatas.OutdoorUnits while parsing, so
' those must already be loaded. FixedIndoorUnit.GetCapacity picks a cooling or heating rating from
' the outdoor unit and the document's cycle, and FixedIndoorUnitDivision.Usable decides whether a
' division fits a tubing system.
Imports System.Data.OleDb
Imports Talvato
Imports Belsara.BaseCollections
Imports Belsara.DrawingObjects
Imports Belsara.DocumentObjects

Namespace FixedDataObjects
#Region "FixedObjects 機器:Ice thermal storage unit"
    ''' <summary>
    ''' One row of the IceThermalStorageUnit table; fields keep their declared defaults until
    ''' ReadField fills them.
    ''' </summary>
    <Serializable()> _
    Friend Class FixedIceThermalStorageUnit
        Inherits DataFixedKeyObjectItemBase(Of FixedIceThermalStorageUnits, Integer, FixedIceThermalStorageUnit)

        Public Order As Integer
        'Text : 機種名
        Public UnitSize As Integer
        Public MaxElectricCurrent As Double
        Public InitialRefrigerant As Double
        Public HPBorder As Decimal = 0

        Public BranchKey1 As Integer = 0
        Public BranchKey2 As Integer = 0

        Public GasPipeSizeMin As Decimal = 0
        Public LiquidPipeSizeMin As Decimal = 0

        Public GasPipeSizeMax As Decimal = 0
        Public LiquidPipeSizeMax As Decimal = 0

        ''' <summary>
        ''' Single-phase until ReadField replaces it with the row's PowerSupplyKey value.
        ''' </summary>
        Public PowerSupplyKey As PowerWireTypeKeys = PowerWireTypeKeys.単相

        ''' <summary>
        ''' 機種名
        ''' </summary>
        Public ReadOnly Property ModelName() As String
            Get
                ' _text is filled from the ModelName column in ReadField.
                Return _text
            End Get
        End Property

        Public ImageKey As String

        Public SetIceThermalStorageUnits As Hashtable = Nothing

        Private _setNumbers As String = ""

        Public Sub New(ByVal ownerCollection As FixedIceThermalStorageUnits, ByVal key As Integer)
            MyBase.New(ownerCollection, key)
        End Sub
        ''' <summary>
        ''' Columns read with dr(...) directly must be non-null, because assigning DBNull to a
        ''' numeric field raises InvalidCastException. ImageName goes through ToString, so a null
        ''' image becomes an empty key, and it is lower-cased so image keys compare in one case.
        ''' </summary>
        Public Sub ReadField(ByVal dr As OleDbDataReader)
            Me.Order = dr("Order")
            Me._text = dr("ModelName")
            Me.ImageKey = dr("ImageName").ToString.ToLower
            Me.UnitSize = dr("UnitSize")
            Me.InitialRefrigerant = dr("InitialRefrigerant")
            Me.MaxElectricCurrent = dr("MaxElectricCurrent")
            ' CInt rounds to the nearest whole number, using banker's rounding at .5, so HPBorder
            ' never holds a fraction despite its Decimal type: for example, 2.5 becomes 2 and 3.5
            ' becomes 4.
            Me.HPBorder = CInt(dr("HPBorder"))
            Me.BranchKey1 = dr("BranchKey1")
            Me.BranchKey2 = dr("BranchKey2")

            Me.GasPipeSizeMin = ReadDBDecimal(dr, "GasPipeSizeMin")
            Me.LiquidPipeSizeMin = ReadDBDecimal(dr, "LiquidPipeSizeMin")

            Me.GasPipeSizeMax = ReadDBDecimal(dr, "GasPipeSizeMax")
            Me.LiquidPipeSizeMax = ReadDBDecimal(dr, "LiquidPipeSizeMax")

            ' The integer is cast straight to the enum with no range check. Unlike
            ' FixedIndoorUnit, the stored number is taken as the enum value itself.
            Me.PowerSupplyKey = CType(ReadDBInteger(dr, "PowerSupplyKey"), PowerWireTypeKeys)
        End Sub
    End Class

    Friend Class FixedIceThermalStorageUnits
        Inherits DataFixedKeyCollectionBase(Of FixedIceThermalStorageUnits, Integer, FixedIceThermalStorageUnit)
        Private Const _tableName As String = "IceThermalStorageUnit"

        ''' <summary>
        ''' Expects an open connection. The query has no ORDER BY, so items are added in whatever
        ''' order the database returns the rows.
        ''' </summary>
        Public Sub New(ByVal cn As OleDbConnection)
            Dim cmd As OleDbCommand
            cmd = New OleDbCommand("SELECT * FROM [IceThermalStorageUnit]", cn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            While dr.Read()
                Dim item As FixedIceThermalStorageUnit = Me.Add(CInt(dr("Key")))
                item.ReadField(dr)
            End While
            dr.Close()
        End Sub
        ''' <summary>
        ''' Builds an empty collection without touching any database.
        ''' </summary>
        Public Sub New()

        End Sub

        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            Return (New FixedIceThermalStorageUnit(Me, key))
        End Function

    End Class

#End Region

#Region "FixedObjects:室内機 FixedIndoorUnit"
    ''' <summary>
    ''' Wiring sizes for one power-supply option. Width(5) declares six slots, 0 to 5. A slot stays
    ''' Nothing, and MinWidth stays "", when its column is null.
    ''' </summary>
    <Serializable()> _
    Friend Class IndoorUnitPowerWiringItem

        Public MinWidth As String = ""
        Public Width(5) As String

    End Class

    ''' <summary>
    ''' One row of the IndoorUnit table, holding its capacities, branch and valve keys, pipe sizes
    ''' and power wiring data.
    ''' </summary>
    <Serializable()> _
    Friend Class FixedIndoorUnit
        Inherits DataFixedKeyObjectItemBase(Of FixedIndoorUnits, Integer, FixedIndoorUnit)

        Public Division As FixedIndoorUnitDivision
        Public DivisionKey As Integer
        Public Order As Integer
        'Text : 機種名
        Public ImageKey As String = ""
        Public GenerationKey As IndoorUnitGenerationKeys = IndoorUnitGenerationKeys.First

        ''' <summary>
        ''' Assigning Nothing to an Integer stores 0.
        ''' </summary>
        Public FrequencyKey As Integer = Nothing

        Public UnitSize As Integer
        Public HorsePower As Decimal

        Public Cool50Hz As Decimal
        Public Cool60Hz As Decimal
        Public CoolMax As Decimal
        Public CoolMax2 As Decimal

        Public Hot50Hz As Decimal
        Public Hot60Hz As Decimal
        Public UseHotCapa As Boolean = False
        Public HotMax As Decimal
        Public HotMax2 As Decimal

        '[OP_TD]追加分岐方向切り分け
        Public AddBranchKey11 As Integer = 0
        Public AddBranchKey12 As Integer = 0

        '[OP_TD]追加分岐方向切り分け(新分岐用) 
        Public AddBranchKey21 As Integer = 0
        Public AddBranchKey22 As Integer = 0

        Public AddNewBranchKey11 As Integer = 0
        Public AddNewBranchKey12 As Integer = 0
        Public AddNewBranchKey21 As Integer = 0
        Public AddNewBranchKey22 As Integer = 0

        Public RAPValveKey1 As Integer = 0
        Public RAPValveKey2 As Integer = 0

        Public HideFlg As Boolean = False

        Public HighFreshFlg As Boolean = False

        Public MainTubeSizeUp As Decimal

        Public GasPipeSize As Decimal
        Public LiquidPipeSize As Decimal

        Public HeaterCapacity As Decimal

        Public TwinOnly As Boolean = False

        Public PowerSupplyKey As PowerWireTypeKeys = PowerWireTypeKeys.単相
        Public PowerSwitchSizeText As String = ""
        Public ELBSizeText As String = ""

        Public PowerSupplyWiringTypeID As Integer = Nothing

        ''' <summary>
        ''' Declares four slots, 0 to 3. ReadField fills them from the column groups prefixed In1 to
        ''' In4.
        ''' </summary>
        Public PowerSupplyWiringItem(3) As IndoorUnitPowerWiringItem

        Public MaxElectricCurrent50Hz As Double = 0.0
        Public MaxElectricCurrent60Hz As Double = 0.0

        ''' <summary>
        ''' 機種名
        ''' </summary>
        Public ReadOnly Property ModelName() As String
            Get
                Return _text
            End Get
        End Property

        ''' <summary>
        ''' Stays Nothing until ReadField runs, which replaces it with a new empty dictionary.
        ''' </summary>
        Private _unSelectableOutdoorUnitDivisions As Dictionary(Of Integer, String) = Nothing
        Public ReadOnly Property UnSelectableOutdoorUnitDivisions() As Dictionary(Of Integer, String)
            Get
                Return _unSelectableOutdoorUnitDivisions
            End Get
        End Property


        ' -----Eco-Navi-----

        Public EcoNaviSendor As EcoNaviSensorKeys = EcoNaviSensorKeys.空白

        Public Sub New(ByVal ownerCollection As FixedIndoorUnits, ByVal key As Integer)
            MyBase.New(ownerCollection, key)
        End Sub
        Public Sub ReadField(ByVal dr As OleDbDataReader)
            Me.DivisionKey = dr("DivisionKey")
            Me.Order = dr("Order")
            Me._text = dr("ModelName")
            Me.UnitSize = dr("UnitSize")
            Me.ImageKey = dr("ImageName").ToString.ToLower
            Me.HorsePower = ReadDBDecimal(dr, "HorsePower")

            Me.Cool50Hz = ReadDBDecimal(dr, "Cool50Hz")
            Me.Cool60Hz = ReadDBDecimal(dr, "Cool60Hz")

            Me.Hot50Hz = ReadDBDecimal(dr, "Hot50Hz")
            Me.Hot60Hz = ReadDBDecimal(dr, "Hot60Hz")
            ' Converted through its text, so the column must read as a Boolean or a number. A null
            ' gives "", which raises InvalidCastException. TwinOnly and HideFlg follow the same
            ' rule.
            Me.UseHotCapa = dr("UseHotCapa").ToString
            Me.CoolMax = ReadDBDecimal(dr, "CoolMax1")
            Me.CoolMax2 = ReadDBDecimal(dr, "CoolMax2")
            Me.HotMax = ReadDBDecimal(dr, "HotMax1")
            Me.HotMax2 = ReadDBDecimal(dr, "HotMax2")

            Me.AddBranchKey11 = ReadDBInteger(dr, "AddBranchKey11")
            Me.AddBranchKey12 = ReadDBInteger(dr, "AddBranchKey12")

            Me.AddBranchKey21 = ReadDBInteger(dr, "AddBranchKey21")
            Me.AddBranchKey22 = ReadDBInteger(dr, "AddBranchKey22")

            Me.AddNewBranchKey11 = ReadDBInteger(dr, "AddNewBranchKey11")
            Me.AddNewBranchKey12 = ReadDBInteger(dr, "AddNewBranchKey12")
            Me.AddNewBranchKey21 = ReadDBInteger(dr, "AddNewBranchKey21")
            Me.AddNewBranchKey22 = ReadDBInteger(dr, "AddNewBranchKey22")

            Me.RAPValveKey1 = ReadDBInteger(dr, "RAPValveKey1")
            Me.RAPValveKey2 = ReadDBInteger(dr, "RAPValveKey2")

            Me.GasPipeSize = ReadDBDecimal(dr, "GasPipeSize")
            Me.LiquidPipeSize = ReadDBDecimal(dr, "LiquidPipeSize")
            Me.HeaterCapacity = ReadDBDecimal(dr, "HeaterCapa")
            Me.TwinOnly = dr("TwinOnly").ToString
            ' A stored 1 means single-phase, and every other value, including 0 from the helper,
            ' means three-phase.
            Me.PowerSupplyKey = If(ReadDBInteger(dr, "PowerSupplyKey") = 1, PowerWireTypeKeys.単相, PowerWireTypeKeys.三相)
            Me.PowerSwitchSizeText = dr("PowerSwitchSizeText")
            Me.ELBSizeText = dr("ELBSizeText")

            Me.PowerSupplyWiringTypeID = ReadDBInteger(dr, "PowerSupplyWiringTypeID")

            ' For example, i = 2 gives prefix "In2", so In2MinWidth and In2Length1 to In2Length6
            ' fill PowerSupplyWiringItem(1).MinWidth and Width(0) to Width(5).
            For i As Integer = 1 To 4
                Me.PowerSupplyWiringItem(i - 1) = New IndoorUnitPowerWiringItem
                Dim prefix As String = "In" & i.ToString

                ' The null checks leave the defaults in place rather than assigning DBNull to a
                ' String.
                If TypeOf (dr(prefix & "MinWidth")) IsNot DBNull Then
                    Me.PowerSupplyWiringItem(i - 1).MinWidth = dr(prefix & "MinWidth")
                End If

                For j As Integer = 1 To 6
                    If TypeOf (dr(prefix & "Length" & j.ToString)) IsNot DBNull Then
                        Me.PowerSupplyWiringItem(i - 1).Width(j - 1) = dr(prefix & "Length" & j.ToString)
                    End If
                Next

            Next

            Me.MaxElectricCurrent50Hz = ReadDBDouble(dr, "MaxElectricCurrent50Hz")
            Me.MaxElectricCurrent60Hz = ReadDBDouble(dr, "MaxElectricCurrent60Hz")

            _unSelectableOutdoorUnitDivisions = New Dictionary(Of Integer, String)

            '非表示設定
            Me.HideFlg = dr("HideFlg").ToString

            '-----Eco-Navi-----
            If TypeOf (dr("EcoNaviKey")) IsNot DBNull Then
                ' The stored number is converted implicitly to the sensor enum. A null column
                ' falls back to the blank sensor value below.
                Me.EcoNaviSendor = dr("EcoNaviKey")
            Else
                Me.EcoNaviSendor = EcoNaviSensorKeys.空白
            End If

            'Frequency
            Me.FrequencyKey = ReadDBInteger(dr, "FrequencyKey")

        End Sub
        ''' <summary>
        ''' With no outdoor unit, returns the 50 Hz rating for cooling or heating. Any reidan other
        ''' than 冷房 is treated as heating.
        ''' </summary>
        Public Function GetCapacity(ByVal reidan As CoolHeatKeys, ByVal ou As OutdoorUnit) As Decimal
            If ou Is Nothing Then
                If reidan = CoolHeatKeys.冷房 Then
                    Return Me.Cool50Hz
                Else
                    Return Me.Hot50Hz
                End If
            End If

            If reidan = CoolHeatKeys.冷房 Then
                ' A positive value in either max column takes precedence over the cycle ratings.
                ' Super Espacio masters then get CoolMax and all others get CoolMax2. So CoolMax =
                ' 0 with CoolMax2 = 14 returns 14 for a non-Super Espacio master and 0 for a Super
                ' Espacio one.
                If Me.CoolMax > 0 Or Me.CoolMax2 > 0 Then
                    If ou.MasterDivision.IsSuperEspacio Then
                        Return Me.CoolMax
                    Else
                        Return Me.CoolMax2
                    End If
                Else
                    ' Needs the outdoor unit to reach a document through OwnerCollection, because
                    ' the project's 50/60 Hz setting chooses the rating.
                    If ou.OwnerCollection.Document.Properties.Cycle = CycleKeys.Hz50 Then
                        Return Me.Cool50Hz
                    Else
                        Return Me.Cool60Hz
                    End If
                End If
            Else
                If Me.HotMax > 0 Or Me.HotMax2 > 0 Then
                    If ou.MasterDivision.IsSuperEspacio Then
                        Return Me.HotMax
                    Else
                        Return Me.HotMax2
                    End If

                Else
                    If ou.OwnerCollection.Document.Properties.Cycle = CycleKeys.Hz50 Then
                        Return Me.Hot50Hz
                    Else
                        Return Me.Hot60Hz
                    End If
                End If
            End If

        End Function


        '[OP_TD]追加分岐方向切り分け　分岐方向を返す 
        Public Function GetAddBranchKey11(ByVal newBranchFlag As Boolean) As Integer
            ' On an Integer, <> Nothing compares with 0. For example, with the flag True,
            ' AddNewBranchKey11 = 0 and AddBranchKey11 = 5, the result is 5; with
            ' AddNewBranchKey11 = 7 it is 7.
            If newBranchFlag Then
                If AddNewBranchKey11 <> Nothing Then Return AddNewBranchKey11
            End If
            Return AddBranchKey11
        End Function
        ''' <summary>
        ''' Same fallback as GetAddBranchKey11, applied to the 12 pair; the 21 and 22 functions
        ''' below do the same for their pairs.
        ''' </summary>
        Public Function GetAddBranchKey12(ByVal newBranchFlag As Boolean) As Integer
            If newBranchFlag Then
                If AddNewBranchKey12 <> Nothing Then Return AddNewBranchKey12
            End If
            Return AddBranchKey12
        End Function
        Public Function GetAddBranchKey21(ByVal newBranchFlag As Boolean) As Integer
            If newBranchFlag Then
                If AddNewBranchKey21 <> Nothing Then Return AddNewBranchKey21
            End If
            Return AddBranchKey21
        End Function
        Public Function GetAddBranchKey22(ByVal newBranchFlag As Boolean) As Integer
            If newBranchFlag Then
                If AddNewBranchKey22 <> Nothing Then Return AddNewBranchKey22
            End If
            Return AddBranchKey22
        End Function

    End Class

    ''' <summary>
    ''' One row of the IndoorUnitDivision table. It records which outdoor unit divisions it may pair
    ''' with and which outdoor units it hides; Usable checks both.
    ''' </summary>
    <Serializable()> _
    Friend Class FixedIndoorUnitDivision
        Inherits DataFixedKeyObjectItemBase(Of FixedIndoorUnitDivisions, Integer, FixedIndoorUnitDivision)

        Public Type As EnergyTypes
        Public Order As Integer
        'Text: 区分名

        Public ShortDivisionName As String = ""

        Public AllowWirelessRemocon As Boolean = False      'True:ワイヤレスリモコン選択可　False:選択不可

        Public DefaultRemoteControllerKey As RemoteControllerKeys = RemoteControllerKeys.標準リモコン

        Public CategoryKey As IndoorUnitCategoryKeys = IndoorUnitCategoryKeys.None

        Public TwinOutdoorUnit As Boolean = False

        Public SemisenFlg As Boolean = False
        Public HighFreshFlg As Boolean = False
        Public ActualCapacityCancelFlg As Boolean = False

        Public PowerSupplyWiringTypeID As Integer = Nothing

        Public IsOldGHP As Boolean = False

        ''' <summary>
        ''' Maps each allowed outdoor unit division key to that division's Text, taken from
        ''' FixedDatas when the row is read.
        ''' </summary>
        Public _outdoorUnitDivisions As Dictionary(Of Integer, String) = Nothing
        ''' <summary>
        ''' Created with the object, so HideOutdoorUnits is never Nothing, even before ReadField.
        ''' ReadField only appends to it.
        ''' </summary>
        Public _hideOutdoorUnitKeys As List(Of Integer) = New List(Of Integer)
        Public ImageKey As String = ""

        Public Sub New(ByVal ownerCollection As FixedIndoorUnitDivisions, ByVal key As Integer)
            MyBase.New(ownerCollection, key)
        End Sub

        Public Sub ReadField(ByVal dr As OleDbDataReader)
            Me._text = dr("DivisionName")
            Me.Type = dr("Type")
            Me.Order = dr("Order")
            Me.ShortDivisionName = dr("ShortDivisionName")
            ' ReadDBInteger results are converted implicitly to the enum types with no range
            ' check.
            Me.CategoryKey = ReadDBInteger(dr, "CategoryKey")
            Me.DefaultRemoteControllerKey = ReadDBInteger(dr, "DefaultRemoconKey")
            Me.AllowWirelessRemocon = dr("AllowWirelessRemocon")
            Me.TwinOutdoorUnit = dr("TwinOutdoorUnit")
            Me.SemisenFlg = dr("SemisenFlg")
            Me.HighFreshFlg = dr("HighFreshFlg")
            Me.ActualCapacityCancelFlg = dr("ActualCapacityCancelFlg")
            Me.PowerSupplyWiringTypeID = ReadDBInteger(dr, "PowerSupplyWiringTypeID")
            Me.IsOldGHP = dr("IsOldGHP")
            Me.ImageKey = dr("ImageName").ToString.ToLower

            Dim i As Integer = 0
            ' The column must hold comma-separated integers, because CInt throws on a non-numeric
            ' piece, including the single "" piece an empty value splits into. For example, "3,5"
            ' yields keys 3 and 5.
            Dim odus() As String = Split(dr("OutdoorUnitDivisionKeys").ToString, ",")
            Me._outdoorUnitDivisions = New Dictionary(Of Integer, String)
            For Each odKeyText As String In odus
                Dim odKey As Integer = CInt(odKeyText)
                ' Keys of 0 or less, or unknown to FixedDatas, are dropped. A key repeated in the
                ' text would make Dictionary.Add raise ArgumentException.
                If odKey > 0 AndAlso FixedDatas.OutdoorUnitDivisions.Contains(odKey) Then
                    Me._outdoorUnitDivisions.Add(odKey, FixedDatas.OutdoorUnitDivisions(odKey).Text)
                End If
            Next

            ' Unlike the division keys, these go through TryParse, so blank or non-numeric pieces
            ' are skipped. For example, "12,,x,15" keeps 12 and 15 if FixedDatas.OutdoorUnits
            ' contains them; repeats are kept.
            Dim hideOUs() As String = Split(dr("HideOutdoorUnitKeys").ToString, ",")
            For Each hideOUKeyText As String In hideOUs
                Dim hideOUKey As Integer = 0
                If Integer.TryParse(hideOUKeyText, hideOUKey) Then
                    If hideOUKey > 0 AndAlso FixedDatas.OutdoorUnits.Contains(hideOUKey) Then _
                        Me._hideOutdoorUnitKeys.Add(hideOUKey)
                End If
            Next

        End Sub

        Public ReadOnly Property OutdoorUnitDivisions() As Dictionary(Of Integer, String)
            Get
                Return Me._outdoorUnitDivisions
            End Get
        End Property

        ''' <summary>
        ''' Returns the field's own list, so a caller's changes to it alter this division.
        ''' </summary>
        ReadOnly Property HideOutdoorUnits() As List(Of Integer)
            Get
                HideOutdoorUnits = _hideOutdoorUnitKeys
            End Get
        End Property

        ''' <summary>
        ''' The division must list the system's outdoor division ID, where 0 or less never matches.
        ''' The outdoor unit to test is the explicitly set one, or else the typical master when the
        ''' system has exactly one outdoor unit. If that unit's key is hidden, the division is not
        ''' usable. When no single unit can be found, the division matches on outdoor division
        ''' alone.
        ''' </summary>
        Public Function Usable(ByVal ts As TubingSystem) As Boolean
            Dim usableFlag As Boolean = False
            If ts.OutdoorUnitDivisionID > 0 AndAlso Me._outdoorUnitDivisions.ContainsKey(ts.OutdoorUnitDivisionID) Then
                Dim ou As FixedOutdoorUnit = Nothing

                If ts.SetOutdoorUnit IsNot Nothing Then
                    ou = ts.SetOutdoorUnit
                ElseIf ts.OutdoorUnits.Count = 1 Then
                    ou = ts.OutdoorUnits.Typical.Master
                End If

                If ou IsNot Nothing Then
                    If Not Me._hideOutdoorUnitKeys.Contains(ou.Key) Then usableFlag = True
                Else
                    usableFlag = True
                End If

            End If

            Return usableFlag
        End Function

    End Class

    Friend Class FixedIndoorUnitDivisions
        Inherits DataFixedKeyCollectionBase(Of FixedIndoorUnitDivisions, Integer, FixedIndoorUnitDivision)
        Private Const _tableName As String = "IndoorUnitDivision"
        Public Sub New(ByVal cn As OleDbConnection)
            Dim cmd As OleDbCommand
            ' Items are added in ascending Order.
            cmd = New OleDbCommand("SELECT * FROM [IndoorUnitDivision] ORDER BY [Order]", cn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            While dr.Read()
                Dim item As FixedIndoorUnitDivision = Me.Add(CInt(dr("Key")))
                item.ReadField(dr)
            End While
            dr.Close()
        End Sub
        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            Return (New FixedIndoorUnitDivision(Me, key))
        End Function
    End Class

    Friend Class FixedIndoorUnits
        Inherits DataFixedKeyCollectionBase(Of FixedIndoorUnits, Integer, FixedIndoorUnit)
        Private Const _tableName As String = "IndoorUnit"
        Public Sub New(ByVal cn As OleDbConnection)
            Dim cmd As OleDbCommand
            ' Rows come grouped by DivisionKey and then sorted by Order, so each division's units
            ' are added together in display order.
            cmd = New OleDbCommand("SELECT * FROM [IndoorUnit] ORDER BY [DivisionKey],[Order]", cn)
            Dim dr As OleDbDataReader = cmd.ExecuteReader()
            While dr.Read()
                Dim item As FixedIndoorUnit = Me.Add(CInt(dr("Key")))
                item.ReadField(dr)
            End While
            dr.Close()
        End Sub
        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            Return (New FixedIndoorUnit(Me, key))
        End Function
    End Class
#End Region

End Namespace
