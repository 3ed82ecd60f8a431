' Builds the bill-of-materials and refrigerant-charge summary for the drawing, one per-system
' column at a time. UpdateUnitList walks every tubing system placed in TubingSystems and adds rows
' to sorted lists: tubes, renewal tubes, units, joints and controllers. Each row is keyed by a
' merged integer from GetKey or GetTubeKey, so the same catalogue item found again only bumps its
' count or length under that system's key. UpdateUnitList also adds up running charge totals. For
' a system flagged IsUXEquipment1600 it fills a second set of lists and totals split into two
' halves. Callers should call Clear before updating, because the lists are never emptied by
' UpdateUnitList itself.
Imports Talvato
Imports Belsara.FixedDataObjects

Namespace DocumentObjects
''' <summary>
''' Holds the aggregated lists and totals for one Root. The state lives until Clear or the next
''' UpdateUnitList, and callers read it through the read-only properties.
''' </summary>
Friend Class UnitListManager

#Region "Fields"

  ''' <summary>
  ''' Supplies the text manager for row labels and the active document whose controllers are counted
  ''' per system.
  ''' </summary>
  Private _root As Root = Nothing

  ''' <summary>
  ''' The systems to summarise. Nothing in this class adds to it; callers fill it through the
  ''' TubingSystems property before calling UpdateUnitList.
  ''' </summary>
  Private _tubingSystems As SortedList(Of Integer, TubingSystem) = Nothing
  ''' <summary>
  ''' Tube rows keyed by GetTubeKey, so one tube master with two different per-length charges
  ''' produces two rows.
  ''' </summary>
  Private _tubeList As SortedList(Of Integer, UnitListItem) = Nothing
  ''' <summary>
  ''' Renewal tube rows keyed by GetTubeKeyRenewal, which is the digits of the renewal liquid pipe
  ''' text with the dot removed.
  ''' </summary>
  Private _tubeListR As SortedList(Of Integer, UnitListItem) = Nothing
  ''' <summary>
  ''' Outdoor, indoor and ice storage unit rows keyed by GetKey, counted per system through
  ''' Increment.
  ''' </summary>
  Private _unitList As SortedList(Of Integer, UnitListItem) = Nothing
  ''' <summary>
  ''' Joint rows share one list across many part kinds: cleanless kits, branches, reducers, valves,
  ''' headers and compound valves. The object type in GetKey keeps equal master keys of different
  ''' kinds apart.
  ''' </summary>
  Private _jointList As SortedList(Of Integer, UnitListItem) = Nothing
  ''' <summary>
  ''' Controller rows. Each controller kind uses one fixed key, so it collapses into a single row
  ''' counted per system.
  ''' </summary>
  Private _controllerList As SortedList(Of Integer, UnitListItem) = Nothing

  ''' <summary>
  ''' Sum of AdditionalChargeAmount over the non-renewal systems that have a division.
  ''' </summary>
  Private _totalAddCharge As Double = 0
  ''' <summary>
  ''' After each system, UpdateUnitList sets this to the running difference between the total charge
  ''' and the total add charge.
  ''' </summary>
  Private _totalOtherCharge As Double = 0
  ''' <summary>
  ''' Sum over renewal systems of length times per-length charge from the renewal tube rows.
  ''' </summary>
  Private _totalAddChargeRenewal As Double = 0
  Private _totalOtherChargeRenewal As Double = 0
  ''' <summary>
  ''' Sum of TotalAddCharge from CalcAddChargeResults(0) over all systems.
  ''' </summary>
  Private _totalCharge As Double = 0

  ''' <summary>
  ''' Per-length renewal charge, looked up by the liquid pipe text. It is filled once in the
  ''' constructor and never changed.
  ''' </summary>
  Private _liquidGazArray As Dictionary(Of String, Decimal)

#End Region

#Region "Fields - EQ1600専用"

  ''' <summary>
  ''' Half 1 and half 2 counterparts of the tube, renewal tube, unit and joint lists. They are only
  ''' written for systems with IsUXEquipment1600 set.
  ''' </summary>
  Private _eq1600tubeList1 As SortedList(Of Integer, UnitListItem) = Nothing
  Private _eq1600tubeList2 As SortedList(Of Integer, UnitListItem) = Nothing
  Private _eq1600tubeListR1 As SortedList(Of Integer, UnitListItem) = Nothing
  Private _eq1600tubeListR2 As SortedList(Of Integer, UnitListItem) = Nothing
  Private _eq1600unitList1 As SortedList(Of Integer, UnitListItem) = Nothing
  Private _eq1600unitList2 As SortedList(Of Integer, UnitListItem) = Nothing
  Private _eq1600jointList1 As SortedList(Of Integer, UnitListItem) = Nothing
  Private _eq1600jointList2 As SortedList(Of Integer, UnitListItem) = Nothing

  ''' <summary>
  ''' Charge totals for half 1. The add and total values are reset for each such system, so after a
  ''' call they hold the last such system's figures.
  ''' </summary>
  Private _eq1600totalAddCharge1 As Double = 0
  Private _eq1600totalOtherCharge1 As Double = 0
  Private _eq1600totalAddChargeRenewal1 As Double = 0
  Private _eq1600totalOtherChargeRenewal1 As Double = 0
  Private _eq1600totalCharge1 As Double = 0

  Private _eq1600totalAddCharge2 As Double = 0
  Private _eq1600totalOtherCharge2 As Double = 0
  Private _eq1600totalAddChargeRenewal2 As Double = 0
  Private _eq1600totalOtherChargeRenewal2 As Double = 0
  Private _eq1600totalCharge2 As Double = 0

#End Region

#Region "Constructors"

  ''' <summary>
  ''' Creates every list empty so the properties never return Nothing, and fills the renewal charge
  ''' table.
  ''' </summary>
  Public Sub New(ByVal root As Root)

    Me._root = root

    Me._tubingSystems = New SortedList(Of Integer, TubingSystem)
    Me._tubeList = New SortedList(Of Integer, UnitListItem)
    Me._tubeListR = New SortedList(Of Integer, UnitListItem)
    Me._unitList = New SortedList(Of Integer, UnitListItem)
    Me._jointList = New SortedList(Of Integer, UnitListItem)
    Me._controllerList = New SortedList(Of Integer, UnitListItem)

    Me._eq1600tubeList1 = New SortedList(Of Integer, UnitListItem)
    Me._eq1600tubeList2 = New SortedList(Of Integer, UnitListItem)
    Me._eq1600tubeListR1 = New SortedList(Of Integer, UnitListItem)
    Me._eq1600tubeListR2 = New SortedList(Of Integer, UnitListItem)
    Me._eq1600unitList1 = New SortedList(Of Integer, UnitListItem)
    Me._eq1600unitList2 = New SortedList(Of Integer, UnitListItem)
    Me._eq1600jointList1 = New SortedList(Of Integer, UnitListItem)
    Me._eq1600jointList2 = New SortedList(Of Integer, UnitListItem)

    Me._liquidGazArray = New Dictionary(Of String, Decimal)
    ' Keys are formatted with two decimals, so 12.7D becomes "12.70". A pipe text only matches if
    ' it has exactly that form, for example "12.70" rather than "12.7".
    Me._liquidGazArray.Add(6.35D.ToString("0.00"), 0.026D)
    Me._liquidGazArray.Add(9.52D.ToString("0.00"), 0.056D)
    Me._liquidGazArray.Add(12.7D.ToString("0.00"), 0.128D)
    Me._liquidGazArray.Add(15.88D.ToString("0.00"), 0.185D)
    Me._liquidGazArray.Add(19.05D.ToString("0.00"), 0.259D)
    Me._liquidGazArray.Add(22.22D.ToString("0.00"), 0.366D)
    Me._liquidGazArray.Add(25.4D.ToString("0.00"), 0.456D)

  End Sub

  ''' <summary>
  ''' Empties the systems and every item list but leaves the charge totals. UpdateUnitList resets
  ''' most totals itself, and the fixed renewal charge table stays filled.
  ''' </summary>
  Public Sub Clear()
    Me._tubingSystems.Clear()
    Me._tubeList.Clear()
    Me._tubeListR.Clear()
    Me._jointList.Clear()
    Me._unitList.Clear()
    Me._controllerList.Clear()
    Me._eq1600tubeList1.Clear()
    Me._eq1600tubeList2.Clear()
    Me._eq1600tubeListR1.Clear()
    Me._eq1600tubeListR2.Clear()
    Me._eq1600unitList1.Clear()
    Me._eq1600unitList2.Clear()
    Me._eq1600jointList1.Clear()
    Me._eq1600jointList2.Clear()
  End Sub

#End Region

#Region "Properties"

  ''' <summary>
  ''' Exposes the live list, so adding systems here is how callers feed UpdateUnitList.
  ''' </summary>
  Public ReadOnly Property TubingSystems As SortedList(Of Integer, TubingSystem)
    Get
      Return Me._tubingSystems
    End Get
  End Property
  ''' <summary>
  ''' The list properties return the live collections; a caller that edits them changes what later
  ''' updates add to.
  ''' </summary>
  Public ReadOnly Property TubeList As SortedList(Of Integer, UnitListItem)
    Get
      Return Me._tubeList
    End Get
  End Property
  Public ReadOnly Property TubeListRenewal As SortedList(Of Integer, UnitListItem)
    Get
      Return Me._tubeListR
    End Get
  End Property
  Public ReadOnly Property UnitList As SortedList(Of Integer, UnitListItem)
    Get
      Return Me._unitList
    End Get
  End Property
  Public ReadOnly Property JointList As SortedList(Of Integer, UnitListItem)
    Get
      Return Me._jointList
    End Get
  End Property
  Public ReadOnly Property ControllerList As SortedList(Of Integer, UnitListItem)
    Get
      Return Me._controllerList
    End Get
  End Property

  ''' <summary>
  ''' Half 1 and half 2 lists. They stay empty unless some system is flagged IsUXEquipment1600.
  ''' </summary>
  Public ReadOnly Property Eq1600TubeList1 As SortedList(Of Integer, UnitListItem)
    Get
      Return Me._eq1600tubeList1
    End Get
  End Property
  Public ReadOnly Property Eq1600TubeList2 As SortedList(Of Integer, UnitListItem)
    Get
      Return Me._eq1600tubeList2
    End Get
  End Property
  Public ReadOnly Property Eq1600TubeListR1 As SortedList(Of Integer, UnitListItem)
    Get
      Return Me._eq1600tubeListR1
    End Get
  End Property
  Public ReadOnly Property Eq1600TubeListR2 As SortedList(Of Integer, UnitListItem)
    Get
      Return Me._eq1600tubeListR2
    End Get
  End Property
  Public ReadOnly Property Eq1600UnitList1 As SortedList(Of Integer, UnitListItem)
    Get
      Return Me._eq1600unitList1
    End Get
  End Property
  Public ReadOnly Property Eq1600UnitList2 As SortedList(Of Integer, UnitListItem)
    Get
      Return Me._eq1600unitList2
    End Get
  End Property
  Public ReadOnly Property Eq1600JointList1 As SortedList(Of Integer, UnitListItem)
    Get
      Return Me._eq1600jointList1
    End Get
  End Property
  Public ReadOnly Property Eq1600JointList2 As SortedList(Of Integer, UnitListItem)
    Get
      Return Me._eq1600jointList2
    End Get
  End Property

#End Region

#Region "Methods"

  ''' <summary>
  ''' Removes the dot and converts the rest to an integer: "9.52" gives 952 and "12.70" gives 1270.
  ''' "12.7" gives 127, so the two spellings land in different rows. The caller checks IsNumeric
  ''' first.
  ''' </summary>
  Private Function GetTubeKeyRenewal(ByVal tb As Tube) As Integer
    Return CInt(tb.RenewalLiquidPipe.Replace(".", ""))
  End Function

  ''' <summary>
  ''' An exact string lookup in the fixed table. Any text not present, such as "12.7" or an unlisted
  ''' size, gives a charge of 0 rather than an error.
  ''' </summary>
  Private Function GetRenewalTubeAddCharge(ByVal liquidPipeSize As String) As Double
    If Me._liquidGazArray.ContainsKey(liquidPipeSize) Then
      Return Me._liquidGazArray(liquidPipeSize)
    End If
    Return 0
  End Function

  ''' <summary>
  ''' Walks each system once, appending rows and adding charges under ts.Key. Because rows are only
  ''' added or incremented, a second call without Clear doubles every count and length. Within each
  ''' system the order matters: tubes, then the other charge, then the total charge, then parts,
  ''' then controllers. The difference of totals at the end must be taken before the EQ1600 block
  ''' reads it.
  ''' </summary>
  Public Sub UpdateUnitList()

    Dim key As Integer = 0
    Dim capacityFlags As New Dictionary(Of Integer, Boolean)

    ' These totals start from zero on each call.
    Me._totalAddCharge = 0
    Me._totalCharge = 0
    Me._totalAddChargeRenewal = 0
    Me._totalOtherChargeRenewal = 0
    ' The renewal add charges for both halves accumulate across every EQ1600 system in the call.
    ' The other half totals are reset per system inside the EQ1600 block.
    Me._eq1600totalAddChargeRenewal1 = 0
    Me._eq1600totalAddChargeRenewal2 = 0

    'Loop System

    For Each ts As TubingSystem In Me._tubingSystems.Values

      ' Snapshot of total charge minus total add charge before this system. The EQ1600 block later
      ' subtracts it to get this system's own share.
      Dim otherChargeStart As Double = Me._totalCharge - Me._totalAddCharge
      ' Snapshot of the renewal other charge before this system, used the same way for EQ1600
      ' renewal systems.
      Dim otherChargeRenewalStart As Double = Me._totalOtherChargeRenewal

      capacityFlags.Add(ts.Key, False)

      'Separate System

      If ts.OutdoorUnitDivision IsNot Nothing Then

        ' Renewal systems take tube rows from the renewal liquid pipe text, not from the tube
        ' master. Non-renewal systems use the tube master's per-length charge.
        If ts.OperationMode = SpgGlobalModule.OperationModeKeys.リニューアル Then

          Dim tbNo As Integer = 1

          For Each tb As Tube In ts.Tubes
            ' Tubes with empty or non-numeric renewal pipe text are skipped, so they add neither
            ' length nor charge.
            If tb.RenewalLiquidPipe.Length > 0 AndAlso IsNumeric(tb.RenewalLiquidPipe) Then

              key = Me.GetTubeKeyRenewal(tb)

              Dim liquidPipeSize As String = tb.RenewalLiquidPipe

              'Tube

              If Not Me._tubeListR.ContainsKey(key) Then
                ' The row label is the numeric key itself, and the second column is the original
                ' pipe text from the first tube that created the row.
                Me._tubeListR.Add(key, New UnitListItem(key.ToString, liquidPipeSize))
              End If
              ' Lengths are added per system column, so two 5.0 tubes with "9.52" in system 3 give
              ' that row 10.0 under key 3.
              Me._tubeListR(key).Length(ts.Key) += tb.Length
              ' Overwritten on every matching tube, but always with the same table value for that
              ' pipe text.
              Me._tubeListR(key).AddCharge(ts.Key) = Me.GetRenewalTubeAddCharge(tb.RenewalLiquidPipe)
            End If
          Next

          '追加冷媒分のリニューアル時の単価算出
          For Each item As UnitListItem In Me._tubeListR.Values
            ' Example: row "9.52" with length 12.5 for this system and charge 0.056 adds 0.7. Rows
            ' created by earlier systems are also visited; they count only through their values
            ' for this system's key.
            Me._totalAddChargeRenewal += item.Length(ts.Key) * item.AddCharge(ts.Key)
          Next

        Else

          ' Non-renewal path. Tubes without a master add nothing to the list or to capacity.
          For Each tb As Tube In ts.Tubes
            If tb.Master IsNot Nothing Then

              Dim is3Way As Boolean = False
              Dim dtFlag As Boolean = False
              ' The chargeless flag on the typical outdoor master decides whether tubes take the
              ' outdoor master's AdditionalCharge. With one tube they always do. Otherwise a tube
              ' feeding an indoor unit directly drops back to the per-tube rules.
              If ts.OutdoorUnits.Typical.Master IsNot Nothing AndAlso ts.OutdoorUnits.Typical.Master.IsValidChargelessRerigerant Then
                is3Way = True
                If ts.Tubes.Count = 1 Then
                  is3Way = True
                Else
                  If tb.OutItems.Count > 0 AndAlso TypeOf (tb.OutItems(0)) Is IndoorUnit Then
                    is3Way = False
                  End If
                  ' The exception for a single (non-multi) system with exactly four indoor units:
                  ' a tube between two branches is excluded from the outdoor charge and marked
                  ' dtFlag, which later selects AddChargeDT1st.
                  If ts.OutdoorUnitDivision.IsMulti = False AndAlso ts.IndoorUnits.Count = 4 AndAlso tb.OutItems.Count > 0 AndAlso TypeOf (tb.OutItems(0)) Is Branch AndAlso tb.InItems.Count > 0 AndAlso TypeOf (tb.InItems(0)) Is Branch Then
                    is3Way = False
                    dtFlag = True
                  End If
                End If
              End If
              If tb.SizeUpped Then capacityFlags(ts.Key) = True

              Dim addCharge As Integer = 0
              If is3Way Then
                ' The outdoor master value is used as is, so it is already in the same scale as
                ' the ×1000 tube charge below.
                addCharge = ts.OutdoorUnits.Typical.Master.AdditionalCharge
              Else
                Dim acFree As Integer = 0
                ' Single (non-multi) systems with two, three or four indoor units use a fixed
                ' charge from the outdoor master (Twin, Triple, DT1st or DT2nd). A value of 0
                ' falls through to the tube's own charge.
                If ts.OutdoorUnitDivision.IsMulti = False AndAlso ts.IndoorUnits.Count > 1 AndAlso ts.OutdoorUnits.Typical.Master IsNot Nothing Then
                  Select Case ts.IndoorUnits.Count
                    Case 2
                      acFree = ts.OutdoorUnits.Typical.Master.AddChargeTwin
                    Case 3
                      acFree = ts.OutdoorUnits.Typical.Master.AddChargeTriple
                    Case 4
                      If dtFlag Then
                        acFree = ts.OutdoorUnits.Typical.Master.AddChargeDT1st
                      Else
                        acFree = ts.OutdoorUnits.Typical.Master.AddChargeDT2nd
                      End If
                    Case Else
                  End Select
                End If
                If acFree > 0 Then
                  addCharge = acFree
                Else
                  ' Scales the tube master's per-length charge for the division's index by 1000,
                  ' so 0.056 becomes 56. That whole number becomes the last three digits of the
                  ' tube key.
                  addCharge = tb.Master.AddCharge(ts.OutdoorUnitDivision.AddChargeIndex) * 1000
                End If
              End If
              ' Example: tube type 2, master key 15 and add charge 56 give 200000 + 15000 + 56 =
              ' 215056.
              key = Me.GetTubeKey(CInt(tb.Master.TubeType), tb.Master.Key, addCharge)
              If Me._tubeList.ContainsKey(key) = False Then
                Me._tubeList.Add(key, New UnitListItem(tb.Master.Text, tb.Master.GetTubingSizeMergedText("x", False, False)))
                Me._tubeList(key).LinkObject = tb.Master
              End If
              Me._tubeList(key).Length(ts.Key) += tb.Length
              ' Stores the charge back at its original scale, so 56 gives 0.056 for this system's
              ' column.
              Me._tubeList(key).AddCharge(ts.Key) = addCharge / 1000
            End If
          Next
          ' Added once per system after all its tubes, taken from the system's own amount rather
          ' than from the rows just built.
          Me._totalAddCharge += ts.AdditionalChargeAmount

        End If
      End If

      'Other Charge

      Dim total1 As Double = 0
      ' total1 collects this system's indoor-side other charge. The renewal outdoor step reads it
      ' to avoid counting it twice.
      Dim total2 As Double = 0
      If ts.OperationMode = SpgGlobalModule.OperationModeKeys.リニューアル Then

        If ts.OutdoorUnitDivision IsNot Nothing Then

          Select Case ts.OutdoorUnitDivision.GroupKey
            ' For these groups the other charge comes from indoor unit sizes: 0.1 times the sum of
            ' UnitSize/10, plus 0.3. Indoor units without a master are left out of the sum.
            Case OutdoorUnitGroupKeys.PAC_E形グリーンマルチ, _
             OutdoorUnitGroupKeys.PAC_E形グリーンマルチ_リニューアル, _
             OutdoorUnitGroupKeys.PAC_UX4_2WAY, _
             OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル, _
             OutdoorUnitGroupKeys.PAC_UX4_設備用, _
             OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル, _
             OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル, _
             OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル, _
             OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル, _
             OutdoorUnitGroupKeys.PAC_UX5_2WAY, _
             OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル, _
             OutdoorUnitGroupKeys.PAC_UXPR5_2WAY, _
             OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル

              Dim value1_4 As Decimal = 0
              For Each iu As IndoorUnit In ts.IndoorUnits
                If iu.Master IsNot Nothing Then value1_4 += New Decimal(iu.Master.UnitSize / 10)
              Next
              ' Example: sizes 40 and 56 give 4 + 5.6 = 9.6, so 0.96 + 0.3 = 1.26 is added to both
              ' the renewal total and total1.
              Me._totalOtherChargeRenewal += (0.1 * value1_4) + 0.3
              total1 += (0.1 * value1_4) + 0.3

            Case Else

              'リニューアルの場合は追加調整冷媒チャージがあればそれを利用する
              Dim amountA As Double = ts.AdditionalRefrigerantAmount
              ' An adjusted refrigerant amount above zero replaces the system's initial charge
              ' amount.
              If amountA > 0 Then
                Me._totalOtherChargeRenewal += amountA
                total1 += amountA
              Else
                Me._totalOtherChargeRenewal += ts.InitialChargeAmount
                total1 += ts.InitialChargeAmount
              End If

          End Select

          '室外機チャージ分計算

          Select Case ts.OutdoorUnitDivision.GroupKey
            ' This group adds no outdoor-side amount at all.
            Case OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル

            Case Else
              Dim total2A As Double = 0
              ' Chargeless systems with more than one indoor unit take a credit from the outdoor
              ' master: the Twin value for two units and the OverTriple value for three or more.
              If ts.OutdoorUnits.Typical.Master IsNot Nothing AndAlso ts.OutdoorUnits.Typical.Master.IsValidChargelessRerigerant AndAlso ts.IndoorUnits.Count > 1 Then

                total2A = 0
                Select Case ts.IndoorUnits.Count
                  Case 1
                    total2A = ts.OutdoorUnits.Typical.Master.ChargelessRefrigerantSingle
                  Case 2
                    total2A = ts.OutdoorUnits.Typical.Master.ChargelessRefrigerantTwin
                  Case Else
                    total2A = ts.OutdoorUnits.Typical.Master.ChargelessRefrigerantOverTriple
                End Select
                ' Divided by 1000 and negated, so a master value of 500 lowers the renewal total
                ' by 0.5.
                total2A = total2A / 1000 * -1

              Else

                'リニューアルの場合は追加調整冷媒チャージがあればそれを利用する
                Dim amountA As Double = ts.AdditionalRefrigerantAmountOfOutdoorUnit
                If amountA > 0 Then
                  total2A = amountA
                Else
                  total2A = ts.InitialChargeAmount
                End If

              End If
              If ts.OutdoorUnits.Typical.Master IsNot Nothing AndAlso ts.OutdoorUnits.Typical.Master.IsValidChargelessRerigerant And ts.IndoorUnits.Count > 1 Then

              Else
                ' Outside the chargeless case, the outdoor part ends up as the system's
                ' refrigerant amount minus this system's indoor other charge and its additional
                ' charge amount. Example: 12.0 − 1.26 − 2.5 = 8.24.
                total2A = ts.GetRefrigerantAmount(True, 0) - total1 - ts.AdditionalChargeAmount
              End If
              ' The negative credit or the computed remainder joins the renewal other charge.
              ' total2 is not written here.
              Me._totalOtherChargeRenewal += total2A

          End Select
        End If

      Else

        'リニューアル以外の場合はリニューアル計算分のチャージリセット

        If ts.OutdoorUnitDivision IsNot Nothing Then

          ' Non-renewal other charge. These groups use the same size formula as the renewal path,
          ' while every other group uses the adjusted or initial amount.
          Dim flag1_4 As Boolean = False

          Select Case ts.OutdoorUnitDivision.GroupKey
            Case OutdoorUnitGroupKeys.PAC_E形グリーンマルチ, _
             OutdoorUnitGroupKeys.PAC_UX4_2WAY, _
             OutdoorUnitGroupKeys.PAC_UX4_設備用, _
             OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル, _
             OutdoorUnitGroupKeys.PAC_UX5_2WAY, _
             OutdoorUnitGroupKeys.PAC_UXPR5_2WAY

              flag1_4 = True

          End Select

          ' Example as above: indoor units of size 40 and 56 add 1.26.
          If flag1_4 Then

            Dim value1_4 As Decimal = 0
            For Each iu As IndoorUnit In ts.IndoorUnits
              If iu.Master IsNot Nothing Then value1_4 += New Decimal(iu.Master.UnitSize / 10)
            Next
            Me._totalOtherCharge += (0.1 * value1_4) + 0.3
            total1 += (0.1 * value1_4) + 0.3

          Else

            'リニューアル以外の場合は追加調整冷媒チャージがあればそれを利用する
            Dim amountA As Double = ts.AdditionalRefrigerantAmount
            ' A positive adjusted amount wins; zero or less falls back to InitialChargeAmount.
            If amountA > 0 Then
              Me._totalOtherCharge += amountA
              total1 += amountA
            Else
              Me._totalOtherCharge += ts.InitialChargeAmount
              total1 += ts.InitialChargeAmount
            End If

          End If

          '室外機チャージ追加
          Select Case ts.OutdoorUnitDivision.GroupKey
            ' This group adds no outdoor-side amount here either.
            Case OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル

            Case Else
              Dim total2A As Double = 0
              If ts.OutdoorUnits.Typical.Master IsNot Nothing AndAlso ts.OutdoorUnits.Typical.Master.IsValidChargelessRerigerant AndAlso ts.IndoorUnits.Count > 1 Then
                total2A = 0
                Select Case ts.IndoorUnits.Count
                  Case 1
                    total2A = ts.OutdoorUnits.Typical.Master.ChargelessRefrigerantSingle
                  Case 2
                    total2A = ts.OutdoorUnits.Typical.Master.ChargelessRefrigerantTwin
                  Case Else
                    total2A = ts.OutdoorUnits.Typical.Master.ChargelessRefrigerantOverTriple
                End Select
                ' Same credit as the renewal path: 500 gives −0.5.
                total2A = total2A / 1000 * -1
              Else
                'リニューアル以外の場合は追加調整室外機冷媒チャージがあればそれを利用する
                Dim amount As Double = ts.AdditionalRefrigerantAmountOfOutdoorUnit
                If amount > 0 Then
                  total2A = amount
                Else
                  total2A = ts.InitialChargeAmount
                End If
              End If
              ' Unlike the renewal path, a non-chargeless outdoor amount is not replaced by a
              ' refrigerant-amount remainder. The adjusted outdoor amount is used if positive, and
              ' the initial charge otherwise.
              Me._totalOtherCharge += total2A
          End Select
        End If
      End If

      '追加チャージ計算
      Dim result As TubingSystem.AddChargeResult = ts.CalcAddChargeResults(0)
      ' The system's add-charge result is the only input to TotalCharge. The TotalOtherCharge seen
      ' by callers is then this running total minus the total add charge.
      Me._totalCharge += CDbl(result.TotalAddCharge)

      'Outdoor Unit

      For Each ou As OutdoorUnit In ts.OutdoorUnits
        If ou.Master IsNot Nothing Then
          ' Outdoor units share _unitList with indoor and ice storage units. The object type in
          ' GetKey keeps their rows apart.
          key = GetKey(ObjectTypeKeys.室外機, ou.Master.Key)
          If Me._unitList.ContainsKey(key) = False Then
            Me._unitList.Add(key, New UnitListItem(Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_室外機), ou.Master.ModelName))
            Me._unitList(key).LinkObject = ou.Master
          End If
          Me._unitList(key).Increment(ts.Key)
        End If
      Next

      'Cleanless Piping Kit

      For Each cpk As CleanlessPipingKit In ts.CleanlessPipingKits
        If cpk.Master IsNot Nothing Then
          ' Whether the model is of the built-in kind picks the object type, so built-in and
          ' separate kits with the same master key stay in different rows.
          If FixedDatas.CleanlessPipingKits.IsNaizo(cpk.Master.ModelName) Then
            key = GetKey(ObjectTypeKeys.内蔵式洗浄レス配管キット, cpk.Master.Key)
          Else
            key = GetKey(ObjectTypeKeys.洗浄レス配管キット, cpk.Master.Key)
          End If
          If Me._jointList.ContainsKey(key) = False Then
            Me._jointList.Add(key, New UnitListItem(cpk.Master.DivisionName, cpk.Master.ModelName))
            Me._jointList(key).LinkObject = cpk.Master
          End If
          Me._jointList(key).Increment(ts.Key)
        End If
      Next

      'Indoor Unit

      For Each iu As IndoorUnit In ts.IndoorUnits
        If iu.Master IsNot Nothing Then
          key = GetKey(ObjectTypeKeys.室内機, iu.Master.Key)
          If Me._unitList.ContainsKey(key) = False Then
            ' Indoor rows are labelled with the master's division text. Outdoor and ice storage
            ' rows use a fixed text resource.
            Me._unitList.Add(key, New UnitListItem(iu.Master.Division.Text, iu.Master.ModelName))
            Me._unitList(key).LinkObject = iu.Master
          End If
          Me._unitList(key).Increment(ts.Key)
        End If
      Next

      'Ice Thermal Storage Unit

      For Each iu As IceThermalStorageUnit In ts.IceThermalStorageUnits
        If iu.Master IsNot Nothing Then
          ' Ice storage units are counted like indoor units, keyed by their own object type.
          key = GetKey(ObjectTypeKeys.氷蓄熱ユニット, iu.Master.Key)
          If Me._unitList.ContainsKey(key) = False Then
            Me._unitList.Add(key, New UnitListItem(Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_蓄熱槽), iu.Master.ModelName))
            Me._unitList(key).LinkObject = iu.Master
          End If
          Me._unitList(key).Increment(ts.Key)
        End If
      Next

      'Branch  

      For Each br As Branch In ts.Branches
        If br.Master IsNot Nothing Then

          ' Branches and triple branches share this object type, so equal master keys from both
          ' merge into one row.
          key = GetKey(ObjectTypeKeys.分岐菅, br.Master.Key)
          If Me._jointList.ContainsKey(key) = False Then
            Me._jointList.Add(key, New UnitListItem(br.Master.DivisionName, br.Master.ModelName))
            Me._jointList(key).LinkObject = br.Master
          End If
          Me._jointList(key).Increment(ts.Key)
        End If
      Next

      'TripleBranch

      For Each tr As TripleBranch In ts.TripleBranches
        If tr.Master IsNot Nothing Then
          ' Merges with plain branch rows when the master keys are equal.
          key = GetKey(ObjectTypeKeys.分岐菅, tr.Master.Key)
          If Me._jointList.ContainsKey(key) = False Then
            Me._jointList.Add(key, New UnitListItem(tr.Master.DivisionName, tr.Master.ModelName))
            Me._jointList(key).LinkObject = tr.Master
          End If
          Me._jointList(key).Increment(ts.Key)
        End If
      Next

      'Reducer

      Dim reducerAssigned As Boolean = False
      For Each rd As Reducer In ts.Reducers

        ' All reducers share key 1 under their object type. They become one ordered-on-site row
        ' with no link object, counted once per reducer.
        key = GetKey(ObjectTypeKeys.レデューサー, 1)
        If Me._jointList.ContainsKey(key) = False Then
          Me._jointList.Add(key, New UnitListItem(ts.Root.TextManager.GetText(TextResourceKeys.オブジェクト_レデューサー), ts.Root.TextManager.GetText(TextResourceKeys.現地手配)))
          Me._jointList(key).LinkObject = Nothing
          reducerAssigned = True
        End If
        Me._jointList(key).Increment(ts.Key)
      Next

      'Solenoid Valve 

      For Each sv As SolenoidValve In ts.SolenoidValves
        If sv.Master IsNot Nothing Then
          ' A master with a count above one stands for two valves. Each valve from ReferKey1 and
          ' ReferKey2 found in the fixed data gets its own row, and the extra branches come from
          ' the indoor unit below.
          If sv.Master.Count > 1 Then
            Dim fsv As Belsara.FixedDataObjects.FixedSolenoidValve = Nothing

            ' A referenced key missing from the fixed data is silently skipped.
            If FixedDatas.SolenoidValves.Contains(sv.Master.ReferKey1) Then
              fsv = FixedDatas.SolenoidValves(sv.Master.ReferKey1)
              key = GetKey(ObjectTypeKeys.電磁弁, fsv.Key)
              If Me._jointList.ContainsKey(key) = False Then
                Me._jointList.Add(key, New UnitListItem(fsv.DivisionName, fsv.ModelName))
                Me._jointList(key).LinkObject = fsv
              End If
              Me._jointList(key).Increment(ts.Key)
            End If

            If FixedDatas.SolenoidValves.Contains(sv.Master.ReferKey2) Then
              fsv = FixedDatas.SolenoidValves(sv.Master.ReferKey2)
              key = GetKey(ObjectTypeKeys.電磁弁, fsv.Key)
              If Me._jointList.ContainsKey(key) = False Then
                Me._jointList.Add(key, New UnitListItem(fsv.DivisionName, fsv.ModelName))
                Me._jointList(key).LinkObject = fsv
              End If
              Me._jointList(key).Increment(ts.Key)
            End If

            ' Extra branches only apply when the valve feeds a tube. Their sizes come first from
            ' the indoor unit at the tube's far end.
            If sv.OutItems.Count > 0 AndAlso TypeOf (sv.OutItems(0)) Is Tube Then

              Dim f1Branch As FixedDataObjects.FixedBranch = Nothing
              Dim f2Branch As FixedDataObjects.FixedBranch = Nothing

              Dim tb As Tube = CType(sv.OutItems(0), Tube)
              If tb.OutItems.Count > 0 AndAlso TypeOf (tb.OutItems(0)) Is IndoorUnit Then
                Dim iu As IndoorUnit = CType(tb.OutItems(0), IndoorUnit)
                If iu.Master IsNot Nothing Then
                  Dim keyB1 As Integer = 0
                  Dim keyB2 As Integer = 0
                  ' New-size branch keys are used only when both the system and its division allow
                  ' them. The division's 3-way flag picks between the 2x and 1x key getters.
                  Dim newSizeFlag As Boolean = (ts.UseNewBranchFlag AndAlso ts.OutdoorUnitDivision.NewBranchFlag)
                  If ts.OutdoorUnitDivision.Is3way Then
                    keyB1 = iu.Master.GetAddBranchKey21(newSizeFlag)
                    keyB2 = iu.Master.GetAddBranchKey22(newSizeFlag)
                  Else
                    keyB1 = iu.Master.GetAddBranchKey11(newSizeFlag)
                    keyB2 = iu.Master.GetAddBranchKey12(newSizeFlag)
                  End If
                  If FixedDatas.Branches.Contains(keyB1) Then f1Branch = FixedDatas.Branches(keyB1)
                  If FixedDatas.Branches.Contains(keyB2) Then f2Branch = FixedDatas.Branches(keyB2)
                End If
              End If

              If sv.InItems.Count > 0 AndAlso TypeOf (sv.InItems(0)) Is Tube Then
                Dim tb1 As Tube = CType(sv.InItems(0), Tube)

                ' When the indoor unit gives no fixed branch, a temporary branch is built around
                ' the incoming tube, listed once as input and twice as output. It is sized by
                ' SetBranchSize from the capacity below the valve. The second branch does the same
                ' with the outgoing tube.
                If f1Branch Is Nothing Then
                  Dim br As New Branch
                  Dim bottomLevelIndoorCapacity As Double = ts.GetBottomConnectedIndoorUnitsCapacity(sv, False, Nothing)
                  br.IsConnectOutdoorUnit = False
                  br.InItems.Add(tb1)
                  br.OutItems.Add(tb1)
                  br.OutItems.Add(tb1)
                  f1Branch = ts.SetBranchSize(bottomLevelIndoorCapacity, br)
                End If
                If f2Branch Is Nothing Then
                  Dim br As New Branch
                  Dim bottomLevelIndoorCapacity As Double = ts.GetBottomConnectedIndoorUnitsCapacity(sv, False, Nothing)
                  br.IsConnectOutdoorUnit = False
                  br.InItems.Add(tb)
                  br.OutItems.Add(tb)
                  br.OutItems.Add(tb)
                  f2Branch = ts.SetBranchSize(bottomLevelIndoorCapacity, br)
                End If

              End If

              ' Either branch may still be Nothing, for example when the valve's input is not a
              ' tube. In that case no row is added for it.
              If f1Branch IsNot Nothing Then
                key = GetKey(ObjectTypeKeys.分岐菅, f1Branch.Key)
                If Me._jointList.ContainsKey(key) = False Then
                  Me._jointList.Add(key, New UnitListItem(f1Branch.DivisionName, f1Branch.ModelName))
                  Me._jointList(key).LinkObject = f1Branch
                End If
                Me._jointList(key).Increment(ts.Key)
              End If
              If f2Branch IsNot Nothing Then
                key = GetKey(ObjectTypeKeys.分岐菅, f2Branch.Key)
                If Me._jointList.ContainsKey(key) = False Then
                  Me._jointList.Add(key, New UnitListItem(f2Branch.DivisionName, f2Branch.ModelName))
                  Me._jointList(key).LinkObject = f2Branch
                End If
                Me._jointList(key).Increment(ts.Key)
              End If
            End If
          Else
            key = GetKey(ObjectTypeKeys.電磁弁, sv.Master.Key)
            If Me._jointList.ContainsKey(key) = False Then
              Me._jointList.Add(key, New UnitListItem(sv.Master.DivisionName, sv.Master.ModelName))
              Me._jointList(key).LinkObject = sv.Master
            End If
            Me._jointList(key).Increment(ts.Key)
          End If

        End If
      Next

      'Ball Valve

      For Each tb As Tube In ts.Tubes
        ' Ball, gas valve kit and EEE valves are attached to tubes, so each tube is checked for
        ' all three.
        If tb.BallValveConnected AndAlso tb.BallValveMaster IsNot Nothing Then
          key = GetKey(ObjectTypeKeys.ボールバルブ, tb.BallValveMaster.Key)
          If Me._jointList.ContainsKey(key) = False Then
            Me._jointList.Add(key, New UnitListItem(tb.BallValveMaster.DivisionName, tb.BallValveMaster.ModelName))
            Me._jointList(key).LinkObject = tb.BallValveMaster
          End If
          Me._jointList(key).Increment(ts.Key)
        End If
        If tb.RAPValveConnected AndAlso tb.RAPValveMaster IsNot Nothing Then
          ' A gas valve master with reference keys stands for one or two kits, each listed from
          ' the fixed data. Without reference keys, the master itself is listed.
          If tb.RAPValveMaster.ReferKey1 > 0 Or tb.RAPValveMaster.ReferKey2 > 0 Then
            If tb.RAPValveMaster.ReferKey1 > 0 Then
              key = GetKey(ObjectTypeKeys.ガス管弁キット, tb.RAPValveMaster.ReferKey1)
              If Me._jointList.ContainsKey(key) = False Then
                Dim rvkit As Belsara.FixedDataObjects.FixedRAPValve = FixedDatas.RAPValves(tb.RAPValveMaster.ReferKey1)
                Me._jointList.Add(key, New UnitListItem(rvkit.DivisionName, rvkit.ModelName))
                Me._jointList(key).LinkObject = rvkit
              End If
              Me._jointList(key).Increment(ts.Key)
            End If
            If tb.RAPValveMaster.ReferKey2 > 0 Then
              key = GetKey(ObjectTypeKeys.ガス管弁キット, tb.RAPValveMaster.ReferKey2)
              If Me._jointList.ContainsKey(key) = False Then
                Dim rvkit As Belsara.FixedDataObjects.FixedRAPValve = FixedDatas.RAPValves(tb.RAPValveMaster.ReferKey2)
                Me._jointList.Add(key, New UnitListItem(rvkit.DivisionName, rvkit.ModelName))
                Me._jointList(key).LinkObject = rvkit
              End If
              Me._jointList(key).Increment(ts.Key)
            End If
          Else
            ' Neither reference key is positive, so the valve's own master is the row.
            key = GetKey(ObjectTypeKeys.ガス管弁キット, tb.RAPValveMaster.Key)
            If Me._jointList.ContainsKey(key) = False Then
              Me._jointList.Add(key, New UnitListItem(tb.RAPValveMaster.DivisionName, tb.RAPValveMaster.ModelName))
              Me._jointList(key).LinkObject = tb.RAPValveMaster
            End If
            Me._jointList(key).Increment(ts.Key)
          End If
          ' A multi-count valve feeding an indoor unit also brings the indoor unit's extra
          ' branches. These are chosen by the same new-size and 3-way rules as solenoid valves,
          ' but there is no fallback sizing here.
          If tb.RAPValveMaster.Count > 1 AndAlso tb.OutItems.Count > 0 AndAlso TypeOf (tb.OutItems(0)) Is IndoorUnit Then
            Dim iu As IndoorUnit = DirectCast(tb.OutItems(0), IndoorUnit)
            'Branch  
            If iu.Master IsNot Nothing Then
              Dim f1Branch As FixedDataObjects.FixedBranch = Nothing
              Dim f2Branch As FixedDataObjects.FixedBranch = Nothing
              Dim keyB1 As Integer = 0
              Dim keyB2 As Integer = 0
              Dim newSizeFlag As Boolean = (ts.UseNewBranchFlag AndAlso ts.OutdoorUnitDivision.NewBranchFlag)
              If ts.OutdoorUnitDivision.Is3way Then
                keyB1 = iu.Master.GetAddBranchKey21(newSizeFlag)
                keyB2 = iu.Master.GetAddBranchKey22(newSizeFlag)
              Else
                keyB1 = iu.Master.GetAddBranchKey11(newSizeFlag)
                keyB2 = iu.Master.GetAddBranchKey12(newSizeFlag)
              End If
              If FixedDatas.Branches.Contains(keyB1) Then
                key = GetKey(ObjectTypeKeys.分岐菅, keyB1)
                If Me._jointList.ContainsKey(key) = False Then
                  Me._jointList.Add(key, New UnitListItem(FixedDatas.Branches(keyB1).DivisionName, FixedDatas.Branches(keyB1).ModelName))
                  Me._jointList(key).LinkObject = FixedDatas.Branches(keyB1)
                End If
                Me._jointList(key).Increment(ts.Key)
              End If
              If FixedDatas.Branches.Contains(keyB2) Then
                key = GetKey(ObjectTypeKeys.分岐菅, keyB2)
                If Me._jointList.ContainsKey(key) = False Then
                  Me._jointList.Add(key, New UnitListItem(FixedDatas.Branches(keyB2).DivisionName, FixedDatas.Branches(keyB2).ModelName))
                  Me._jointList(key).LinkObject = FixedDatas.Branches(keyB2)
                End If
                Me._jointList(key).Increment(ts.Key)
              End If
            End If
          End If
        End If
        '20130320 GVA反映
        If tb.EEEValveConnected AndAlso tb.EEEValveMaster IsNot Nothing Then
          ' EEE valves are counted once per tube that has one connected.
          key = GetKey(ObjectTypeKeys.EEEバルブ, tb.EEEValveMaster.Key)
          If Me._jointList.ContainsKey(key) = False Then
            Me._jointList.Add(key, New UnitListItem(tb.EEEValveMaster.DivisionName, tb.EEEValveMaster.ModelName))
            Me._jointList(key).LinkObject = tb.EEEValveMaster
          End If
          Me._jointList(key).Increment(ts.Key)
        End If
      Next

      'Header Joint

      For Each hj As HeaderJoint In ts.HeaderJoints
        If hj.Master IsNot Nothing Then
          key = GetKey(ObjectTypeKeys.ヘッダー, hj.Master.Key)
          If Me._jointList.ContainsKey(key) = False Then
            Me._jointList.Add(key, New UnitListItem(hj.Master.DivisionName, hj.Master.ModelName))
            Me._jointList(key).LinkObject = hj.Master
          End If
          Me._jointList(key).Increment(ts.Key)
          ' A header with five or more outputs is counted twice. With exactly five outputs the
          ' header row gets 2 for this system.
          If hj.OutItems.Count >= 5 Then
            Me._jointList(key).Increment(ts.Key)
          End If
        End If
      Next

      'Compound Solenoid Valve

      For Each vl As CompoundSolenoidValve In ts.CompoundSolenoidValves
        If vl.Master IsNot Nothing Then
          ' Compound valves are counted once each by their master key.
          key = GetKey(ObjectTypeKeys.集合電磁弁, vl.Master.Key)
          If Me._jointList.ContainsKey(key) = False Then
            Me._jointList.Add(key, New UnitListItem(vl.Master.DivisionName, vl.Master.ModelName))
            Me._jointList(key).LinkObject = vl.Master
          End If
          Me._jointList(key).Increment(ts.Key)
        End If
      Next

      'Intelligent Controller

      If Me._root.ActiveDocument IsNot Nothing Then

        ' Controllers are found by a reference check against this system. With no active document,
        ' no controller rows are added.
        For Each ic As IntelligentController In Me._root.ActiveDocument.IntelligentControllers
          If ic.TubingSystem Is ts Then
            ' One fixed key per controller kind, so every intelligent controller tied to this
            ' system raises one shared row.
            key = GetKey(ObjectTypeKeys.インテリジェントコントローラ, 17)
            If Me._controllerList.ContainsKey(key) = False Then
              Me._controllerList.Add(key, New UnitListItem(Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_インテリジェントコントローラ), ""))
            End If
            Me._controllerList(key).Increment(ts.Key)
          End If
        Next

        'Multi Controler

        For Each mc As MultiController In Me._root.ActiveDocument.MultiControllers
          If mc.TubingSystem Is ts Then
            key = GetKey(ObjectTypeKeys.マルチコントローラ, 18)
            If Me._controllerList.ContainsKey(key) = False Then
              Me._controllerList.Add(key, New UnitListItem(Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_マルチコントローラ), ""))
            End If
            Me._controllerList(key).Increment(ts.Key)
          End If
        Next

        'System Controller

        For Each sc As SystemController In Me._root.ActiveDocument.SystemControllers
          If sc.TubingSystem Is ts Then
            key = GetKey(ObjectTypeKeys.システムコントローラ, 19)
            If Me._controllerList.ContainsKey(key) = False Then
              Me._controllerList.Add(key, New UnitListItem(Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_システムコントローラ), ""))
            End If
            Me._controllerList(key).Increment(ts.Key)
          End If
        Next
      End If

      '追加チャージ以外の計算

      Me._totalOtherCharge = Me._totalCharge - Me._totalAddCharge

      '===========================================================
      'EQ1600専用
      If ts.IsUXEquipment1600 = True Then
        ' By this point TotalOtherCharge already equals total charge minus add charge. These
        ' resets make the half totals describe only the current EQ1600 system.
        Me._eq1600totalAddCharge1 = 0
        Me._eq1600totalCharge1 = 0
        Me._eq1600totalAddCharge2 = 0
        Me._eq1600totalCharge2 = 0

        '配管と分岐管の更新
        ts.RefreshEq1600TubesAndBranches()

        'タンクルームでチャージ対象ではない場合の追加チャージ計算
        If ts.OperationMode = SpgGlobalModule.OperationModeKeys.リニューアル Then

          Dim tbNo As Integer = 1

          'リニューアルの場合の外径の算出
          For Each tb As Tube In ts.Eq1600Tubes1

            ' The same validity check and key rule as the main renewal tubes, applied to the half
            ' 1 tube set.
            If tb.RenewalLiquidPipe.Length > 0 AndAlso IsNumeric(tb.RenewalLiquidPipe) Then

              key = Me.GetTubeKeyRenewal(tb)

              Dim liquidPipeSize As String = tb.RenewalLiquidPipe

              'Tube
              If Me._eq1600tubeListR1.ContainsKey(key) = False Then
                ' Rows for half 1 and half 2 are separate lists, so the same pipe size can appear
                ' in both.
                Me._eq1600tubeListR1.Add(key, New UnitListItem(key.ToString, liquidPipeSize))
              End If
              Me._eq1600tubeListR1(key).Length(ts.Key) += tb.Length
              Me._eq1600tubeListR1(key).AddCharge(ts.Key) = Me.GetRenewalTubeAddCharge(tb.RenewalLiquidPipe)

            End If

          Next

          '追加冷媒分のリニューアル時の単価算出
          For Each item As UnitListItem In Me._eq1600tubeListR1.Values
            ' Example: 8.0 of "12.70" at 0.128 adds 1.024 to the half 1 renewal add charge.
            Me._eq1600totalAddChargeRenewal1 += item.Length(ts.Key) * item.AddCharge(ts.Key)
          Next


          For Each tb As Tube In ts.Eq1600Tubes2

            If tb.RenewalLiquidPipe.Length > 0 AndAlso IsNumeric(tb.RenewalLiquidPipe) Then

              key = Me.GetTubeKeyRenewal(tb)

              Dim liquidPipeSize As String = tb.RenewalLiquidPipe

              'Tube
              If Me._eq1600tubeListR2.ContainsKey(key) = False Then
                Me._eq1600tubeListR2.Add(key, New UnitListItem(key.ToString, liquidPipeSize))
              End If
              Me._eq1600tubeListR2(key).Length(ts.Key) += tb.Length
              Me._eq1600tubeListR2(key).AddCharge(ts.Key) = Me.GetRenewalTubeAddCharge(tb.RenewalLiquidPipe)

            End If
          Next

          '追加冷媒分のリニューアル時の単価算出
          For Each item As UnitListItem In Me._eq1600tubeListR2.Values
            Me._eq1600totalAddChargeRenewal2 += item.Length(ts.Key) * item.AddCharge(ts.Key)
          Next

        Else

          ' Non-renewal halves skip the 3-way and fixed-charge rules. Every tube takes its
          ' master's charge scaled by 1000.
          For Each tb As Tube In ts.Eq1600Tubes1
            If tb.Master IsNot Nothing Then

              If tb.SizeUpped Then capacityFlags(ts.Key) = True
        
              Dim addCharge As Integer = 0
              ' Example: 0.128 gives 128, which becomes the key's last three digits and is stored
              ' back as 0.128.
              addCharge = tb.Master.AddCharge(ts.OutdoorUnitDivision.AddChargeIndex) * 1000

              key = Me.GetTubeKey(CInt(tb.Master.TubeType), tb.Master.Key, addCharge)
              If Me._eq1600tubeList1.ContainsKey(key) = False Then
                Me._eq1600tubeList1.Add(key, New UnitListItem(tb.Master.Text, tb.Master.GetTubingSizeMergedText("x", False, False)))
                Me._eq1600tubeList1(key).LinkObject = tb.Master
              End If
              Me._eq1600tubeList1(key).Length(ts.Key) += tb.Length
              Me._eq1600tubeList1(key).AddCharge(ts.Key) = addCharge / 1000
            End If
          Next

          For Each tb As Tube In ts.Eq1600Tubes2
            If tb.Master IsNot Nothing Then

              If tb.SizeUpped Then capacityFlags(ts.Key) = True

              Dim addCharge As Integer = 0
              addCharge = tb.Master.AddCharge(ts.OutdoorUnitDivision.AddChargeIndex) * 1000

              key = Me.GetTubeKey(CInt(tb.Master.TubeType), tb.Master.Key, addCharge)
              If Me._eq1600tubeList2.ContainsKey(key) = False Then
                Me._eq1600tubeList2.Add(key, New UnitListItem(tb.Master.Text, tb.Master.GetTubingSizeMergedText("x", False, False)))
                Me._eq1600tubeList2(key).LinkObject = tb.Master
              End If
              Me._eq1600tubeList2(key).Length(ts.Key) += tb.Length
              Me._eq1600tubeList2(key).AddCharge(ts.Key) = addCharge / 1000
            End If
          Next


          ' Each half's add charge comes from the system's amount for that half, not from the rows
          ' just built.
          Me._eq1600totalAddCharge1 += ts.Eq1600AdditionalChargeAmount(1)
          Me._eq1600totalAddCharge2 += ts.Eq1600AdditionalChargeAmount(2)

        End If

        Dim eq1600total1 As Double = 0
        Dim eq1600total2 As Double = 0
        If ts.OperationMode = SpgGlobalModule.OperationModeKeys.リニューアル Then

          If ts.OutdoorUnitDivision IsNot Nothing Then
            ' The other charge is split evenly between the halves, e.g. 8.4 gives 4.2 each. It is
            ' this system's share of the running total.
            Me._eq1600totalOtherChargeRenewal1 = (Me._totalOtherChargeRenewal - otherChargeRenewalStart) / 2
            Me._eq1600totalOtherChargeRenewal2 = (Me._totalOtherChargeRenewal - otherChargeRenewalStart) / 2
          End If

        Else

          ' This system's rise in total charge minus add charge, split in two. For example, a rise
          ' from 10 to 16 gives 3 to each half.
          Me._eq1600totalOtherCharge1 = (Me._totalOtherCharge - otherChargeStart) / 2
          Me._eq1600totalOtherCharge2 = (Me._totalOtherCharge - otherChargeStart) / 2

        End If

        ' Each half's total is its add charge plus its share of the other charge.
        Me._eq1600totalCharge1 = Me._eq1600totalAddCharge1 + Me._eq1600totalOtherCharge1
        Me._eq1600totalCharge2 = Me._eq1600totalAddCharge2 + Me._eq1600totalOtherCharge2

        'Outdoor Unit

        Dim n As Integer = 0

        For Each ou As OutdoorUnit In ts.OutdoorUnits
          If ou.Master IsNot Nothing Then
            key = GetKey(ObjectTypeKeys.室外機, ou.Master.Key)

            ' The first half of the positions go to list 1, and the comparison uses real division.
            ' With 3 units, positions 0 and 1 go to list 1 and position 2 to list 2. Units without
            ' a master still take a position.
            If n < ts.OutdoorUnits.Count / 2 Then
              If Me._eq1600unitList1.ContainsKey(key) = False Then
                Me._eq1600unitList1.Add(key, New UnitListItem(Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_室外機), ou.Master.ModelName))
                Me._eq1600unitList1(key).LinkObject = ou.Master
              End If
              Me._eq1600unitList1(key).Increment(ts.Key)
            Else
              If Me._eq1600unitList2.ContainsKey(key) = False Then
                Me._eq1600unitList2.Add(key, New UnitListItem(Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_室外機), ou.Master.ModelName))
                Me._eq1600unitList2(key).LinkObject = ou.Master
              End If
              Me._eq1600unitList2(key).Increment(ts.Key)
            End If
          End If
          n += 1
        Next


        '2014/12/25
        '非リニューアル＆リニューアル共通の処理
        'Branch 1

        For Each br As Branch In ts.Eq1600Branches1
          ' Branch rows for each half come from the sets rebuilt by RefreshEq1600TubesAndBranches
          ' earlier in this block.
          If br.Master IsNot Nothing Then

            key = GetKey(ObjectTypeKeys.分岐菅, br.Master.Key)
            If Me._eq1600jointList1.ContainsKey(key) = False Then
              Me._eq1600jointList1.Add(key, New UnitListItem(br.Master.DivisionName, br.Master.ModelName))
              Me._eq1600jointList1(key).LinkObject = br.Master
            End If
            Me._eq1600jointList1(key).Increment(ts.Key)


          End If
        Next

        'Branch 2

        For Each br As Branch In ts.Eq1600Branches2
          If br.Master IsNot Nothing Then

            key = GetKey(ObjectTypeKeys.分岐菅, br.Master.Key)
            If Me._eq1600jointList2.ContainsKey(key) = False Then
              Me._eq1600jointList2.Add(key, New UnitListItem(br.Master.DivisionName, br.Master.ModelName))
              Me._eq1600jointList2(key).LinkObject = br.Master
            End If
            Me._eq1600jointList2(key).Increment(ts.Key)


          End If
        Next

        'Add 20090325 Ball Valve         

        For Each tb As Tube In ts.Eq1600Tubes1
          ' Only ball valves are listed per half. The gas valve kits and EEE valves appear only in
          ' the main joint list.
          If tb.BallValveConnected AndAlso tb.BallValveMaster IsNot Nothing Then
            key = GetKey(ObjectTypeKeys.ボールバルブ, tb.BallValveMaster.Key)
            If Me._eq1600jointList1.ContainsKey(key) = False Then
              Me._eq1600jointList1.Add(key, New UnitListItem(tb.BallValveMaster.DivisionName, tb.BallValveMaster.ModelName))
              Me._eq1600jointList1(key).LinkObject = tb.BallValveMaster
            End If
            Me._eq1600jointList1(key).Increment(ts.Key)

          End If
        Next

        For Each tb As Tube In ts.Eq1600Tubes2
          If tb.BallValveConnected AndAlso tb.BallValveMaster IsNot Nothing Then
            key = GetKey(ObjectTypeKeys.ボールバルブ, tb.BallValveMaster.Key)
            If Me._eq1600jointList2.ContainsKey(key) = False Then
              Me._eq1600jointList2.Add(key, New UnitListItem(tb.BallValveMaster.DivisionName, tb.BallValveMaster.ModelName))
              Me._eq1600jointList2(key).LinkObject = tb.BallValveMaster
            End If
            Me._eq1600jointList2(key).Increment(ts.Key)

          End If
        Next

      End If

    Next

  End Sub

  ''' <summary>
  ''' Totals hold the values from the last UpdateUnitList. Clear does not reset them.
  ''' </summary>
  Public ReadOnly Property TotalCharge As Double
    Get
      Return Me._totalCharge
    End Get
  End Property
  Public ReadOnly Property TotalAddCharge As Double
    Get
      Return Me._totalAddCharge
    End Get
  End Property
  Public ReadOnly Property TotalOtherCharge As Double
    Get
      Return Me._totalOtherCharge
    End Get
  End Property
  ''' <summary>
  ''' Renewal totals reset at the start of each UpdateUnitList and then accumulate over the renewal
  ''' systems.
  ''' </summary>
  Public ReadOnly Property TotalAddChargeRenewal As Double
    Get
      Return Me._totalAddChargeRenewal
    End Get
  End Property
  Public ReadOnly Property TotalOtherChargeRenewal As Double
    Get
      Return Me._totalOtherChargeRenewal
    End Get
  End Property

  ''' <summary>
  ''' Half totals stay at their previous values when no system in the call is flagged
  ''' IsUXEquipment1600.
  ''' </summary>
  Public ReadOnly Property Eq1600TotalCharge1 As Double
    Get
      Return Me._eq1600totalCharge1
    End Get
  End Property
  Public ReadOnly Property Eq1600TotalAddCharge1 As Double
    Get
      Return Me._eq1600totalAddCharge1
    End Get
  End Property
  Public ReadOnly Property Eq1600TotalOtherCharge1 As Double
    Get
      Return Me._eq1600totalOtherCharge1
    End Get
  End Property
  Public ReadOnly Property Eq1600TotalAddChargeRenewal1 As Double
    Get
      Return Me._eq1600totalAddChargeRenewal1
    End Get
  End Property
  Public ReadOnly Property Eq1600TotalOtherChargeRenewal1 As Double
    Get
      Return Me._eq1600totalOtherChargeRenewal1
    End Get
  End Property
  Public ReadOnly Property Eq1600TotalCharge2 As Double
    Get
      Return Me._eq1600totalCharge2
    End Get
  End Property
  Public ReadOnly Property Eq1600TotalAddCharge2 As Double
    Get
      Return Me._eq1600totalAddCharge2
    End Get
  End Property
  Public ReadOnly Property Eq1600TotalOtherCharge2 As Double
    Get
      Return Me._eq1600totalOtherCharge2
    End Get
  End Property
  Public ReadOnly Property Eq1600TotalAddChargeRenewal2 As Double
    Get
      Return Me._eq1600totalAddChargeRenewal2
    End Get
  End Property
  Public ReadOnly Property Eq1600TotalOtherChargeRenewal2 As Double
    Get
      Return Me._eq1600totalOtherChargeRenewal2
    End Get
  End Property
#End Region

#Region "Key実行"

  ''' <summary>
  ''' Packs the object type into the ten-thousands: type 3 with key 25 gives 30025. The key must
  ''' stay between 0 and 9999 for SeparateKey to recover it.
  ''' </summary>
  Public Function GetKey(ByVal objectType As SpgGlobalModule.ObjectTypeKeys, ByVal key As Integer) As Integer
    Return CInt(objectType * 10000 + key)
  End Function
  ''' <summary>
  ''' Reverses GetKey by integer division and remainder: 30025 gives type 3 and key 25.
  ''' </summary>
  Public Sub SeparateKey(ByVal mergedKey As Integer, ByRef objectType As SpgGlobalModule.ObjectTypeKeys, ByRef key As Integer)
    objectType = CType(CInt(mergedKey \ 10000), SpgGlobalModule.ObjectTypeKeys)
    key = mergedKey Mod 10000
  End Sub

  ''' <summary>
  ''' Packs type, master key and scaled charge into one integer: 2, 15 and 128 give 215128. It
  ''' round-trips only while the charge is 0–999 and the key is 0–99.
  ''' </summary>
  Public Function GetTubeKey(ByVal tubeType As Integer, ByVal key As Integer, ByVal addCharge As Integer) As Integer
    Return CInt(tubeType * 100000 + key * 1000 + addCharge)
  End Function
  ''' <summary>
  ''' Reverses GetTubeKey: 215128\100000 = 2, (15128)\1000 = 15, and 215128 mod 1000 = 128.
  ''' </summary>
  Public Sub SeparateTubeKey(ByVal mergedKey As Integer, ByRef tubeType As Integer, ByRef key As Integer, ByRef addCharge As Integer)
    tubeType = mergedKey \ 100000
    key = (mergedKey Mod 100000) \ 1000
    addCharge = mergedKey Mod 1000
  End Sub

#End Region

End Class
End Namespace
