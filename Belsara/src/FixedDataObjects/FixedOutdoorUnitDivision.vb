' Loads each row of the OutdoorUnitDivision master table into a FixedOutdoorUnitDivision keyed by
' its Key column, and decides whether a division can serve a given tubing system. The
' FixedOutdoorUnitDivisions constructor runs the query and adds one item per row. It then has that
' item fill its own fields with ReadField, so ReadField must run while the reader is still on that
' row. Usable later checks the loaded fields against the document's cycle, the tubing system's
' current division and the divisions its indoor units allow. GlobalCategory derives a power-table
' category from Type and IsMulti.
Option Explicit On 

Imports Belsara.BaseCollections
Imports System.Collections.Generic
Imports System.Data.OleDb
Imports Belsara.DocumentObjects
Imports Talvato.SpgGlobalModule

Namespace FixedDataObjects
  ''' <summary>
  ''' Holds one division's master settings; the item key is the division key that Usable compares
  ''' with tubing systems and indoor units.
  ''' </summary>
  <Serializable()> Friend Class FixedOutdoorUnitDivision
    Inherits DataFixedKeyObjectItemBase(Of FixedOutdoorUnitDivisions, Integer, FixedOutdoorUnitDivision)

    ''' <summary>
    ''' Cycle value this division is tied to, compared in Usable with the document's
    ''' Properties.Cycle; 0 or below turns that comparison off.
    ''' </summary>
    Public FrequencyKey As Integer = 0

    Public Type As EnergyTypes

    Public Is3way As Boolean = False
    Public IsMulti As Boolean = False
    Public IsSuperEspacio As Boolean = False
    Public Order As Integer = 0

    Public TubingTableKey As Integer = 0
    Public MaxOutdoorUnits As Integer = 0
    ''' <summary>
    ''' When True, Usable checks indoor units against the division of a set member instead of this
    ''' division's own key.
    ''' </summary>
    Public SetFlg As Boolean = False

    Public ImageKey As String = ""

    Public IceThermalStorageUnitBitFlg As Integer = 0
    Public IceThemalStorageUnitModeKey As Integer = 0
    Public BranchGroupKey As Integer
    Public BranchGroupKey2 As Integer
    Public HeaderBranchGroupKey As Integer = 0
    Public SolenoidValveGroupKey As Integer = 0
    Public CompoundSolenoidValveGroupKey As Integer = 0
    Public BallValveGroupKey As Integer
    Public AllowTriple As Boolean = False
    Public GroupKey As OutdoorUnitGroupKeys = Nothing
    Public ActualCapacityLayoutKey As ActualCapacityLayoutKeys = ActualCapacityLayoutKeys.旧レイアウト
    Public ActualCapacityCancel As Boolean = False
    Public FrostHeatRevisionCategoryKey As Integer = 0
    Public CalcPatternKey As CalcPatternKeys = CalcPatternKeys.一般
    Public CoolOnly As Boolean = False
    ''' <summary>
    ''' Derived in ReadField from Type and IsMulti, not read from a column.
    ''' </summary>
    Public AddChargeIndex As Integer = 0
    Public IsInverter As Boolean = False
    Public HideFlg As Boolean = False
    Public ShowTubingLengthOver90mMessage As Boolean = False '<521>
    Public GHPTempCalcPatternID As CalcPatternKeys
    Public GHP_PipeCalcPatternID_Over90() As Integer = New Integer() {0, 0}
    Public GHP_PipeCalcPatternID_Under90() As Integer = New Integer() {0, 0}
    Public MinTemperature As Temperature = Nothing
    Public MaxTemperature As Temperature = Nothing
    Public MainUnitKey As Integer = 0
    Public BalancePipeSize As String = ""
    Public AttachedBranchIndex As Integer = 0
    Public AttachedRAPValveIndex As Integer = 0 'PICS用
    Public MaxMainTubeLength As Double = 0.0
    Public MaxFirstBranchLongestShortest As Double = 0.0
    Public AlertFirstBranchLongestShortest As Double = 0.0
    Public MaxBranchToIndoor As Double = 0.0
    Public MaxLimitDensity As Double = 0.0
    Public DoubleTwinGasPipeSize As Decimal
    Public DoubleTwinLiquidPipeSize As Decimal
    Public MaxRefrigerantAmount(3) As Double ' 最大Rgキャパシティ<523> 
    Public IsOldProducts As Boolean = False '[331]追加 
    Public AutoCreationReducer As Boolean = False '<538> 自動分岐スリーブ追加
    Public AutoGrouping As Boolean = False '<506>
    Public Renewal As Boolean = False ' 新型<524>
    Public WaterHeatSource As Boolean ' 水熱源<524>
    Public MaxOutdoorPipingLongestShortest As Integer = 0 '[314]
    Public SystemAddChargeList As Dictionary(Of Integer, Decimal)
    Public RefrigerantType As RefrigerantTypeKeys = RefrigerantTypeKeys.None

    Public FolderName As String = "" 'Proposal登録用
    Public ForbidAloneIndoorUnit As Boolean = False '<620> 屋内機単独設置禁止フラグ
    Public MaxSolenoidToIndoorUnit As Double = 0.0 '<620> Solenoid配管で屋内機のキャパを測る時の配管長
    Public PasswordManegement As Boolean = False '<802>
    Public NewBranchFlag As Boolean = False '#4378<線長見直し> 新分岐管（CSFB-3002）の採用
    Public MainTubeLengthCheckCancelFlg As Boolean = False '#5253【室外機選択】主管長を計算対象から外す
    Public LimitDensityDisableFlag As Boolean = False '#6279（FS121）密度制限中止（R32冷媒室外機）

    Public Sub New(ByVal ownerCollection As FixedOutdoorUnitDivisions, ByVal key As Integer)
      MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>
    ''' Copies the current reader row into the fields. Columns converted directly with CType or CInt
    ''' must hold a value, because a DBNull cannot be cast to Boolean or Integer.
    ''' ActualCapacityLayout and ForbidAloneIndoorUnit are the only columns tested for DBNull here;
    ''' the others go through the ReadDB helpers or ConvertValue.ToInt.
    ''' </summary>
    Public Sub ReadField(ByVal dr As OleDbDataReader)

      Me.Type = CType(dr("Type"), EnergyTypes)
      Me.Is3way = CType(dr("Is3Way"), Boolean)
      Me.IsMulti = CType(dr("IsMulti"), Boolean)
      Me.IsSuperEspacio = CType(dr("IsSuperEspacio"), Boolean)
      Me.IsOldProducts = CType(dr("IsOldProducts"), Boolean) '[331]
      Me.Order = CType(dr("Order"), Integer)
      ' The item's display text comes from DivisionName.
      Me._text = CType(dr("DivisionName"), String)
      Me.TubingTableKey = CType(dr("TubingTableKey"), Integer)
      Me.MaxOutdoorUnits = CType(dr("MaxOutdoorUnits"), Integer)
      Me.SetFlg = CType(dr("SetFlg"), Boolean)
      Me.MainUnitKey = Belsara.Utilitys.ConvertValue.ToInt(dr("MainUnitKey").ToString)
      ' Lower-cased on read; a null column gives an empty string, since DBNull.ToString returns
      ' one.
      Me.ImageKey = dr("ImageName").ToString.ToLower
      Me.BranchGroupKey = Belsara.Utilitys.ConvertValue.ToInt(dr("BranchGroupKey").ToString)
      Me.BranchGroupKey2 = Belsara.Utilitys.ConvertValue.ToInt(dr("BranchGroupKey2").ToString)
      Me.HeaderBranchGroupKey = CType(dr("HeaderBranchGroupKey"), Integer)
      Me.SolenoidValveGroupKey = ReadDBInteger(dr, "SVGroupKey")
      Me.CompoundSolenoidValveGroupKey = ReadDBInteger(dr, "CSVGroupKey")
      Me.BallValveGroupKey = ReadDBInteger(dr, "BallvalveGroupKey")
      Me.AllowTriple = CType(dr("AllowTriple"), Boolean)
      Me.GroupKey = CType(dr("GroupKey"), OutdoorUnitGroupKeys)
      ' A null layout column selects 新レイアウト, not the field default 旧レイアウト.
      If TypeOf dr("ActualCapacityLayout") Is DBNull Then
        Me.ActualCapacityLayoutKey = ActualCapacityLayoutKeys.新レイアウト
      Else
        Me.ActualCapacityLayoutKey = CType(dr("ActualCapacityLayout"), ActualCapacityLayoutKeys)
      End If
      Me.ActualCapacityCancel = CType(dr("ActualCapacityCancelFlg"), Boolean)
      Me.FrostHeatRevisionCategoryKey = ReadDBInteger(dr, "FrostHeatRevisionCategoryKey")
      Me.CalcPatternKey = CType(ReadDBInteger(dr, "CalcPatternKey"), CalcPatternKeys)
      Me.CoolOnly = CType(dr("CoolOnly"), Boolean)
      Me.IsInverter = CType(dr("InverterFlg"), Boolean)
      Me.HideFlg = CType(dr("HideFlg"), Boolean)
      Me.MaxMainTubeLength = ReadDBDouble(dr, "MaxMainTubeLength")
      Me.MaxFirstBranchLongestShortest = ReadDBDouble(dr, "MaxFirstBranchLongestShortest")
      Me.MaxBranchToIndoor = ReadDBDouble(dr, "MaxBranchToIndoor")
      Me.ShowTubingLengthOver90mMessage = CType(dr("ShowTubingLengthOver90mMessage"), Boolean)
      Me.AttachedBranchIndex = ReadDBInteger(dr, "AttachedBranchIndex")
      Me.AttachedRAPValveIndex = ReadDBInteger(dr, "AttachedRAPValveIndex")
      Me.BalancePipeSize = dr("BalancePipeSize").ToString()
      '<57>
      Me.MinTemperature = New Temperature(Double.MinValue, Double.MinValue, Double.MinValue, Double.MinValue, Double.MinValue, Double.MinValue)
      ' Each minimum starts fully open at Double.MinValue, and a column overwrites one component
      ' only when it is nonzero, so a stored 0 means no limit. For example, Min_sDB of 0 leaves
      ' DB.Summer at Double.MinValue, while -5 sets it to -5.
      Dim wTemp As Double = ReadDBDouble(dr, "Min_sDB")
      If wTemp <> 0.0 Then Me.MinTemperature.DB.Summer = wTemp
      wTemp = ReadDBDouble(dr, "Min_sWB")
      If wTemp <> 0.0 Then Me.MinTemperature.WB.Summer = wTemp
      wTemp = ReadDBDouble(dr, "Min_sRH")
      If wTemp <> 0.0 Then Me.MinTemperature.RH.Summer = wTemp
      wTemp = ReadDBDouble(dr, "Min_wDB")
      If wTemp <> 0.0 Then Me.MinTemperature.DB.Winter = wTemp
      wTemp = ReadDBDouble(dr, "Min_wWB")
      If wTemp <> 0.0 Then Me.MinTemperature.WB.Winter = wTemp
      wTemp = ReadDBDouble(dr, "Min_wRH")
      If wTemp <> 0.0 Then Me.MinTemperature.RH.Winter = wTemp
      ' The upper bound follows the same pattern from Double.MaxValue; for example, Max_wRH of 0
      ' leaves RH.Winter open.
      Me.MaxTemperature = New Temperature(Double.MaxValue, Double.MaxValue, Double.MaxValue, Double.MaxValue, Double.MaxValue, Double.MaxValue)
      wTemp = ReadDBDouble(dr, "Max_sDB")
      If wTemp <> 0.0 Then Me.MaxTemperature.DB.Summer = wTemp
      wTemp = ReadDBDouble(dr, "Max_sWB")
      If wTemp <> 0.0 Then Me.MaxTemperature.WB.Summer = wTemp
      wTemp = ReadDBDouble(dr, "Max_sRH")
      If wTemp <> 0.0 Then Me.MaxTemperature.RH.Summer = wTemp
      wTemp = ReadDBDouble(dr, "Max_wDB")
      If wTemp <> 0.0 Then Me.MaxTemperature.DB.Winter = wTemp
      wTemp = ReadDBDouble(dr, "Max_wWB")
      If wTemp <> 0.0 Then Me.MaxTemperature.WB.Winter = wTemp
      wTemp = ReadDBDouble(dr, "Max_wRH")
      If wTemp <> 0.0 Then Me.MaxTemperature.RH.Winter = wTemp

      ' Set only while the index is still 0. GHP takes 4 whatever IsMulti is; other types take 4
      ' when multi and 2 when not, so a non-multi PAC division gets 2.
      If Me.AddChargeIndex = 0 Then
        If Me.Type = EnergyTypes.GHP Then
          Me.AddChargeIndex = 4
        Else
          Select Case IsMulti
            Case False
              Me.AddChargeIndex = 2
            Case True
              Me.AddChargeIndex = 4
          End Select
        End If
      End If
      Me.AutoGrouping = CType(dr("AutoGrouping"), Boolean)
      Me.Renewal = CType(dr("Renewal"), Boolean)
      Me.WaterHeatSource = CType(dr("WaterHeatSource"), Boolean)
      ' Column suffixes 1 to 4 fill array indices 0 to 3 of the four-element array.
      For i As Integer = 1 To 4
        Me.MaxRefrigerantAmount(i - 1) = ReadDBDouble(dr, "MaxRefrigerantAmount" & i.ToString)
      Next
      Me.IceThermalStorageUnitBitFlg = CInt(dr("IceThermalStorageUnitBitFlg"))
      Me.IceThemalStorageUnitModeKey = ReadDBInteger(dr, "IceThemalStorageUnitModeKey")
      Me.GHPTempCalcPatternID = CType(ReadDBInteger(dr, "GHPTempCalcPatternKey"), CalcPatternKeys)
      ' Index 0 takes the GHPLC columns and index 1 the GHPLH columns; Key1 columns go to Over90
      ' and Key2 columns to Under90.
      Me.GHP_PipeCalcPatternID_Over90(0) = ReadDBInteger(dr, "GHPLCCalcPatternKey1")
      Me.GHP_PipeCalcPatternID_Under90(0) = ReadDBInteger(dr, "GHPLCCalcPatternKey2")
      Me.GHP_PipeCalcPatternID_Over90(1) = ReadDBInteger(dr, "GHPLHCalcPatternKey1")
      Me.GHP_PipeCalcPatternID_Under90(1) = ReadDBInteger(dr, "GHPLHCalcPatternKey2")
      Me.DoubleTwinGasPipeSize = ReadDBDecimal(dr, "DoubleTwinGasPipeSize")
      Me.DoubleTwinLiquidPipeSize = ReadDBDecimal(dr, "DoubleTwinLiquidPipeSize")
      Me.RefrigerantType = CType(ReadDBInteger(dr, "RefrigerantType"), RefrigerantTypeKeys)
      ' A null column leaves ForbidAloneIndoorUnit at False.
      If Not TypeOf dr("ForbidAloneIndoorUnit") Is System.DBNull Then
        Me.ForbidAloneIndoorUnit = CType(dr("ForbidAloneIndoorUnit"), Boolean) '<620> 
      End If
      Me.PasswordManegement = CType(dr("PasswordManegement"), Boolean) '<802>
      Me.NewBranchFlag = CType(dr("NewBranchFlag"), Boolean) '#4378<線長見直し>
      Me.MainTubeLengthCheckCancelFlg = CType(dr("MainTubeLengthCheckCancelFlg"), Boolean) '#5253【室外機選択】主管長を計算対象から外す
      Me.LimitDensityDisableFlag = CType(dr("LimitDensityDisableFlag"), Boolean) '#6279（FS121）密度制限中止（R32冷媒室外機）
    End Sub

    ''' <summary>
    ''' PAC divisions map to PAC_Multi or PAC_Espacio depending on IsMulti. Every other Type, not
    ''' only GHP, maps to GHP_Multi, so None is never returned.
    ''' </summary>
    Public ReadOnly Property GlobalCategory() As GlobalCategoryKeys
      Get
        Dim Ret As GlobalCategoryKeys = GlobalCategoryKeys.None
        '電源容量表用に追加
        If (Me.Type = EnergyTypes.PAC) Then
          If Me.IsMulti Then
            Ret = GlobalCategoryKeys.PAC_Multi
          Else
            Ret = GlobalCategoryKeys.PAC_Espacio
          End If
        Else
          Ret = GlobalCategoryKeys.GHP_Multi
        End If
        Return Ret
      End Get
    End Property

    ''' <summary>
    ''' Returns False at the first failed check, in this order: document cycle, match with the
    ''' tubing system's current division, then the divisions each indoor unit allows. Passing all
    ''' three returns True.
    ''' </summary>
    Public Function Usable(ByVal ts As TubingSystem) As Boolean
      Dim Ret As Boolean = True

      ' Skipped when FrequencyKey is 0 or below; otherwise it must equal the document's Cycle
      ' converted to Integer.
      If Me.FrequencyKey > 0 AndAlso Me.FrequencyKey <> CInt(ts.OwnerCollection.Document.Properties.Cycle) Then
        Return False
      End If

      '全自動連結
      '現在のシステム To 新しいシステムの変換
      If ts.OutdoorUnitDivision IsNot Nothing Then
        ' Runs only when the system already has a division. The paired IDs are interchangeable: a
        ' system on 10026 accepts division 10018 or 10026, and the same holds within 15008/15015,
        ' 10031/10032 and 15020/15021. Any other ID needs an exact key match.
        Select Case ts.OutdoorUnitDivisionID
          Case 10018, 10026  'MW
            If Not (Me.Key = 10018 OrElse Me.Key = 10026) Then Return False
          Case 15008, 15015  'MVW
            If Not (Me.Key = 15008 OrElse Me.Key = 15015) Then Return False
          Case 10031, 10032  'マルチW
            If Not (Me.Key = 10031 OrElse Me.Key = 10032) Then Return False
          Case 15020, 15021  'FGMVW
            If Not (Me.Key = 15020 OrElse Me.Key = 15021) Then Return False
          Case Else  'PAC、VRF、GHP
            If ts.OutdoorUnitDivisionID <> Me.Key Then Return False
        End Select
      End If

      '<47>{雛形 System に対するIndoorUnitが存在し、かつ存在するIndoorUnitが、他系統に属しているか}
      If ts.IndoorUnits.Count > 0 Then
        '[533]↓
        Dim targetDivisionKey As Integer = _key
        ' For a set division, the key becomes the division of the element at index 1 of
        ' SetOutdoorUnits, taken from the first unit in this division whose list is non-empty. If
        ' no such unit exists, this division's own key stays in use.
        If SetFlg Then
          For Each OU As FixedOutdoorUnit In FixedDatas.OutdoorUnits
            If OU.DivisionKey = Me.Key Then
              If OU.SetOutdoorUnits.Count > 0 Then
                targetDivisionKey = CType(OU.SetOutdoorUnits(1), FixedOutdoorUnit).DivisionKey
                Exit For
              End If
            End If
          Next
        End If
        '[533]↑
        For Each oiu As IndoorUnit In ts.IndoorUnits
          ' Indoor units without a MasterDivision impose no limit; any other must list
          ' targetDivisionKey in its OutdoorUnitDivisions, or the division is rejected.
          If oiu.MasterDivision Is Nothing Then
          Else
            If oiu.MasterDivision.OutdoorUnitDivisions.ContainsKey(targetDivisionKey) = False Then
              Return False
            End If
          End If

        Next
      End If

      Return Ret
    End Function

  End Class

  ''' <summary>
  ''' Keyed collection of all division rows, read in ascending Order.
  ''' </summary>
  Friend Class FixedOutdoorUnitDivisions
    Inherits DataFixedKeyCollectionBase(Of FixedOutdoorUnitDivisions, Integer, FixedOutdoorUnitDivision)

    Private Const _tableName As String = "OutdoorUnitDivision"

    Public Sub New(ByVal cn As OleDbConnection)
      ' The connection must already be open for ExecuteReader. Each row is added under its Key and
      ' filled by ReadField while the reader is still on it; Using closes both the command and the
      ' reader.
      Using cmd As OleDbCommand = New OleDbCommand("SELECT * FROM [" & _tableName & "] ORDER BY [Order]", cn)
        Using dr As OleDbDataReader = cmd.ExecuteReader
          While dr.Read
            Dim ns As FixedOutdoorUnitDivision = Me.Add(CType(dr("Key"), Integer))
            ns.ReadField(dr)
          End While
        End Using
      End Using
    End Sub

    ''' <summary>
    ''' Supplies this collection's item type: a FixedOutdoorUnitDivision owned by it with the given
    ''' key.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
      Return New FixedOutdoorUnitDivision(Me, key)
    End Function

  End Class

End Namespace
