' Computes per-system figures for a tubing system from its units, tubes and the active document's
' settings: the indoor-to-outdoor capacity ratio in percent, initial and additional refrigerant
' charge, refrigerant added by outdoor and ice thermal storage units, total horsepower, and indoor
' and outdoor temperature limits. Most values are read-only properties recomputed on every read
' from the private collections _outdoorUnits, _indoorUnits, _tubes and _iceThermalStorageUnits,
' together with OutdoorUnitDivision and the master data of each unit, so nothing is cached between
' reads. CapacityRatio is the single calculation behind the default Item property and the
' ContainingCapacityRatio, Hp and USRCP aliases, so all of them always agree. Charge amounts group
' tube lengths by their FixedTube master and multiply each group by a per-master rate. The
' temperature functions start from fixed limit values and replace a field only where the division
' supplies a value other than its sentinel.
Imports C1.Win.C1FlexGrid
Imports Belsara.FixedDataObjects
Imports Talvato.SpgGlobalModule.SpgGlobalModule
Imports Talvato.SpgGlobalModule
Imports Belsara.DrawingObjects
Imports Belsara.Utilitys
Imports Talvato

Namespace DocumentObjects
    Partial Friend Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)




        ''' <summary>
        ''' Sums cooling or heating capacity at the document cycle for the outdoor side and the
        ''' indoor side, then returns indoor over outdoor rounded to four decimals and scaled to
        ''' percent. The outdoor side comes from the set outdoor unit when one is chosen and the
        ''' group is neither GHP_EP hybrid key. Otherwise it comes from the set unit again for
        ''' PAC_B形スーパーWマルチ氷蓄熱, or from the sum over every outdoor unit with a master. Example:
        ''' indoor 28.0 over outdoor 25.0 gives Round(1.12, 4) * 100 = 112.
        ''' </summary>
        Public ReadOnly Property CapacityRatio(Optional ByVal reiDan As CoolHeatKeys = CoolHeatKeys.冷房) As Double
            Get

                ' Both sums stay 0 when there is no active document, which makes the final branch
                ' return 0 unless the large-space rule below applies first.
                Dim SystemOutdoorCapacity As Double = 0F
                Dim SystemIndoorCapacity As Double = 0F

                ' Without an active document the cycle cannot be read, so no capacity is summed at
                ' all.
                If _root.ActiveDocument Is Nothing Then

                Else

                    '単独機での計算
                    If Me.OutdoorUnitDivision IsNot Nothing AndAlso _setOutdoorUnit IsNot Nothing AndAlso OutdoorUnitDivision.GroupKey <> OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム AndAlso OutdoorUnitDivision.GroupKey <> OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル Then
                        ' Any reiDan other than CoolHeatKeys.冷房 takes the heating ratings; the
                        ' document cycle then picks the 50 Hz or 60 Hz column, and the same two
                        ' choices repeat for every unit below.
                        If reiDan = CoolHeatKeys.冷房 Then
                            SystemOutdoorCapacity += Convert.ToDouble(If(_root.ActiveDocument.Properties.Cycle = CycleKeys.Hz50, _setOutdoorUnit.Cool50Hz, _setOutdoorUnit.Cool60Hz))
                        Else
                            SystemOutdoorCapacity += Convert.ToDouble(If(_root.ActiveDocument.Properties.Cycle = CycleKeys.Hz50, _setOutdoorUnit.Hot50Hz, _setOutdoorUnit.Hot60Hz))
                        End If
                    End If

                    ' The fallback runs only when the first branch added nothing: for the two
                    ' hybrid group keys, when no outdoor unit is set, or when the set unit's
                    ' chosen rating is itself 0.
                    If SystemOutdoorCapacity = 0F AndAlso OutdoorUnitDivision IsNot Nothing Then
                        ' For this group a set unit supplies the capacity on its own; without one,
                        ' control drops to the loop that sums every outdoor unit.
                        If Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_B形スーパーWマルチ氷蓄熱 And _setOutdoorUnit Is Nothing = False Then
                            If reiDan = CoolHeatKeys.冷房 Then
                                SystemOutdoorCapacity += Convert.ToDouble(If(_root.ActiveDocument.Properties.Cycle = CycleKeys.Hz50, _setOutdoorUnit.Cool50Hz, _setOutdoorUnit.Cool60Hz))
                            Else
                                SystemOutdoorCapacity += Convert.ToDouble(If(_root.ActiveDocument.Properties.Cycle = CycleKeys.Hz50, _setOutdoorUnit.Hot50Hz, _setOutdoorUnit.Hot60Hz))
                            End If
                        Else

                            ' Outdoor units without a master contribute nothing to the sum rather
                            ' than stopping the calculation.
                            For Each ou As OutdoorUnit In _outdoorUnits
                                If ou.Master IsNot Nothing Then

                                    If reiDan = CoolHeatKeys.冷房 Then
                                        SystemOutdoorCapacity += Convert.ToDouble(If(_root.ActiveDocument.Properties.Cycle = CycleKeys.Hz50, ou.Master.Cool50Hz, ou.Master.Cool60Hz))
                                    Else
                                        SystemOutdoorCapacity += Convert.ToDouble(If(_root.ActiveDocument.Properties.Cycle = CycleKeys.Hz50, ou.Master.Hot50Hz, ou.Master.Hot60Hz))
                                    End If
                                End If
                            Next
                        End If
                    End If

                    SystemIndoorCapacity = 0F
                    ' Indoor capacity is the sum over all indoor units that have a master, with
                    ' the same cooling or heating and cycle choice as the outdoor side.
                    For Each iu As IndoorUnit In _indoorUnits
                        If iu.Master IsNot Nothing Then
                            If reiDan = CoolHeatKeys.冷房 Then
                                SystemIndoorCapacity += Convert.ToDouble(If(_root.ActiveDocument.Properties.Cycle = CycleKeys.Hz50, iu.Master.Cool50Hz, iu.Master.Cool60Hz))
                            Else
                                SystemIndoorCapacity += Convert.ToDouble(If(_root.ActiveDocument.Properties.Cycle = CycleKeys.Hz50, iu.Master.Hot50Hz, iu.Master.Hot60Hz))
                            End If
                        End If
                    Next
                End If

                ' This rule is checked even when there is no active document, so it can return 100
                ' while both sums are still 0.
                If OutdoorUnitDivision IsNot Nothing Then
                    If OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_S1_大空間 OrElse OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_T1大空間 OrElse OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_T2大空間 OrElse OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_T2大空間_リニューアル Then
                        ' For the four large-space GHP groups, exactly six indoor units per
                        ' outdoor unit counts as a full match. For example, 2 outdoor units with
                        ' 12 indoor units returns 100 whatever the capacity sums are, while 11
                        ' indoor units falls through to the ratio.
                        Dim ouCount As Integer = _outdoorUnits.Count * 6
                        If Me.IndoorUnits.Count = ouCount Then
                            Return 100
                        End If
                    End If
                End If
                ' The check keeps the division from running on a zero outdoor sum; a system with
                ' no rated outdoor capacity reports 0 rather than a ratio.
                If SystemOutdoorCapacity > 0F Then
                    Return Math.Round(SystemIndoorCapacity / SystemOutdoorCapacity, 4) * 100
                Else
                    Return 0F
                End If
            End Get
        End Property

        ''' <summary>
        ''' The capacity ratio in percent, read as ts(ch) by the checks, dialogs and prints.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal reiDan As CoolHeatKeys) As Double
            Get
                ' Delegates to CapacityRatio, so the indexer and each named alias below return
                ' identical values for the same reiDan.
                Return CapacityRatio(reiDan)
            End Get
        End Property

        ''' <summary>室内外能力比 (the capacity ratio under the name the text export uses)</summary>
        Public ReadOnly Property ContainingCapacityRatio(ByVal reiDan As CoolHeatKeys) As Double
            Get
                Return CapacityRatio(reiDan)
            End Get
        End Property

        ''' <summary>The capacity ratio printed on the system diagram.</summary>
        Public ReadOnly Property Hp(ByVal reiDan As CoolHeatKeys) As Double
            Get
                Return CapacityRatio(reiDan)
            End Get
        End Property

        ''' <summary>The capacity ratio shown in the actual-capacity dialog.</summary>
        Public ReadOnly Property USRCP(ByVal reiDan As CoolHeatKeys) As Double
            Get
                Return CapacityRatio(reiDan)
            End Get
        End Property

        Public ReadOnly Property MainTube As Tube
            Get
                Return _mainTube
            End Get
        End Property

        Public ReadOnly Property IsHighFreshSelected As Boolean
            Get
                Dim result As Boolean = False

                Return result
            End Get
        End Property

        Public ReadOnly Property IsVAHSelected As Boolean
            Get
                Dim result As Boolean = False

                Return result
            End Get
        End Property

        ''' <summary>
        ''' False when there is no division; otherwise true only when the division's layout key
        ''' equals ActualCapacityLayoutKeys.新レイアウト.
        ''' </summary>
        Public ReadOnly Property IsActualCapacityNewLayout As Boolean
            Get
                Dim result As Boolean
                If _
                    OutdoorUnitDivision Is Nothing Then
                    Return False
                End If
                result = OutdoorUnitDivision.ActualCapacityLayoutKey = ActualCapacityLayoutKeys.新レイアウト
                Return result
            End Get
        End Property

        ''' <summary>
        ''' Returns the layout key as its integer value, with 0 when there is no division, so a
        ''' caller cannot tell a missing division from a key whose value is 0.
        ''' </summary>
        Public ReadOnly Property GetActualCapacityLayoutKey As Integer
            Get
                Dim result As Integer = 0
                If OutdoorUnitDivision IsNot Nothing Then
                    result = CInt(OutdoorUnitDivision.ActualCapacityLayoutKey)
                End If
                Return result
            End Get
        End Property

        ''' <summary>
        ''' The division's ActualCapacityCancel flag decides first. If it is not set, the first
        ''' indoor unit whose master division has ActualCapacityCancelFlg returns True at once, and
        ''' units without a master division are passed over. With no division at all, indoor flags
        ''' are never consulted and the result is False.
        ''' </summary>
        Public ReadOnly Property IsCancelActualCapacity As Boolean
            Get
                Dim result As Boolean = False
                If Me.OutdoorUnitDivision IsNot Nothing Then
                    If Me.OutdoorUnitDivision.ActualCapacityCancel Then
                        result = True
                    Else
                        For Each iu As IndoorUnit In Me.IndoorUnits
                            If iu.MasterDivision IsNot Nothing AndAlso iu.MasterDivision.ActualCapacityCancelFlg Then
                                Return True
                            End If
                        Next
                    End If
                End If
                Return result
            End Get
        End Property
        Public ReadOnly Property LimitDensity() As Double
            Get

                Return CalcLimitDensity()
            End Get
        End Property


        Public ReadOnly Property RoomCapacity As Double
            Get
                ' Volume of the smallest room from the three stored dimensions, rounded to one
                ' decimal; for example 2.5 × 3.0 × 4.25 = 31.875 gives 31.9.
                Return Math.Round(_minRoomDimensionWidth * _minRoomDimensionHeight * _minRoomDimensionLength, 1)
            End Get
        End Property

        Public ReadOnly Property BottomRoomCapacity As Double
            Get
                ' Same product and rounding as RoomCapacity, using the bottom-floor room
                ' dimensions.
                Return Math.Round(_minBottomFloorRoomDimensionWidth * _minBottomFloorRoomDimensionHeight * _minBottomFloorRoomDimensionLength, 1)
            End Get
        End Property

        ''' <summary>
        ''' Sum of AddChargePerUnit over outdoor units that have a master, so a system with no
        ''' outdoor units or no assigned models yields 0.
        ''' </summary>
        Public ReadOnly Property InitialChargeAmount As Double
            Get
                Dim amount As Double = 0.0R

                For Each ou As OutdoorUnit In _outdoorUnits
                    If ou.Master IsNot Nothing Then
                        amount += ou.Master.AddChargePerUnit
                    End If
                Next
                Return amount
            End Get
        End Property


        ''' <summary>
        ''' Three mutually exclusive paths: a flat per-length rate applied only beyond the
        ''' non-fill-up length, per-tube-kind rates for chargeless-refrigerant units, or
        ''' per-tube-kind or renewal-pipe rates otherwise. The result is 0 when there is no typical
        ''' outdoor unit or it has no model.
        ''' </summary>
        Public ReadOnly Property AdditionalChargeAmount As Double
            Get
                ' Which path runs depends only on the typical outdoor unit's master and the
                ' operation mode; _tubes supplies the lengths on every path.
                Dim amount As Double = 0.0R

                If Me.OutdoorUnits.Typical IsNot Nothing AndAlso Me.OutdoorUnits.Typical.Master IsNot Nothing Then
                    ' The flat-rate path needs a positive AdditionalCharge and a positive
                    ' NonFillupLength on a model that is not chargeless. A chargeless model goes
                    ' to the per-tube-kind path even when both values are set.
                    If Me.OutdoorUnits.Typical.Master.AdditionalCharge > 0.0R AndAlso Me.OutdoorUnits.Typical.Master.NonFillupLength > 0.0R _
                        AndAlso Not Me.OutdoorUnits.Typical.Master.IsValidChargelessRerigerant Then

                        ' Lengths of all tubes are summed and rounded to one decimal, so the
                        ' comparison with NonFillupLength uses the rounded total.
                        Dim totalLength As Double = 0.0R
                        For Each tb As Tube In _tubes
                            totalLength += tb.Length
                        Next

                        totalLength = Math.Round(totalLength, 1)

                        'nf超は冷媒追加量で計算を行う
                        If totalLength > Me.OutdoorUnits.Typical.Master.NonFillupLength Then
                            ' Only the length beyond NonFillupLength is charged, divided by 1000.
                            ' For example, AdditionalCharge 20, total 45.0 and NonFillupLength
                            ' 30.0 give 20 × 15.0 / 1000 = 0.3; a total at or below the threshold
                            ' leaves the amount at 0.
                            amount = Me.OutdoorUnits.Typical.Master.AdditionalCharge * (totalLength - Me.OutdoorUnits.Typical.Master.NonFillupLength) / 1000.0R
                        End If

                    Else
                        If Me.OutdoorUnits.Typical.Master.IsValidChargelessRerigerant Then
                            ' MasterLength accumulates the summed length for each tube master, and
                            ' TubeNo records the distinct masters, so its count shows whether more
                            ' than one tube kind is present. Tubes without a master are left out
                            ' of both.
                            Dim MasterLength As New Dictionary(Of FixedTube, Double)
                            Dim TubeNo As New List(Of FixedTube)

                            For Each tb As Tube In _tubes
                                If tb.Master IsNot Nothing Then
                                    If TubeNo.Contains(tb.Master) = False Then
                                        TubeNo.Add(tb.Master)
                                    End If
                                    If MasterLength.ContainsKey(tb.Master) = False Then
                                        MasterLength.Add(tb.Master, tb.Length)
                                    Else
                                        MasterLength(tb.Master) += tb.Length
                                    End If
                                End If
                            Next
                            '添加冷媒量の取り出し
                            Dim AddCharge As Decimal = CDec(Me.OutdoorUnits.Typical.Master.AdditionalCharge) / CDec(1000)

                            ' Each tube kind is priced on its own. The flat AddCharge rate
                            ' (AdditionalCharge / 1000) applies unless the kind is marked ismulti
                            ' or isDT1st below, or the rate is not positive.
                            For Each keyValue As KeyValuePair(Of FixedTube, Double) In MasterLength
                                Dim ismulti = False
                                Dim isDT1st As Boolean = False

                                '管種が複数存在する場合、追加冷媒量を適用する
                                If TubeNo.Count <> 1 Then
                                    ' With a single tube kind this scan is skipped, so ismulti and
                                    ' isDT1st stay False. Otherwise the first tube of this kind
                                    ' that leads straight to an indoor unit marks it ismulti.
                                    ' Failing that, a tube of this kind running from a Branch to a
                                    ' Branch marks it isDT1st, but only in a non-multi division
                                    ' with exactly four indoor units.
                                    For Each TubeChack As Tube In Me.Tubes
                                        If TubeChack.Master Is keyValue.Key Then
                                            If TubeChack.OutItems.Count > 0 AndAlso TypeOf TubeChack.OutItems(0) Is IndoorUnit Then
                                                ismulti = True
                                                Exit For
                                            ElseIf Not Me.OutdoorUnitDivision.IsMulti AndAlso Me.IndoorUnits.Count = 4 AndAlso TubeChack.OutItems.Count > 0 AndAlso TypeOf TubeChack.OutItems(0) Is Branch AndAlso TubeChack.InItems.Count > 0 AndAlso TypeOf TubeChack.InItems(0) Is Branch Then
                                                isDT1st = True
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If

                                If AddCharge > 0 AndAlso Not ismulti AndAlso Not isDT1st Then
                                    '追加冷媒量の設定がある場合
                                    amount += CDbl(AddCharge) * keyValue.Value
                                Else
                                    ' Per-count rates from the typical outdoor master apply only
                                    ' to non-multi divisions with more than one indoor unit: 2
                                    ' units use AddChargeTwin, 3 use AddChargeTriple, and 4 use
                                    ' AddChargeDT1st or AddChargeDT2nd according to isDT1st. Any
                                    ' other count leaves 0.
                                    Dim AddChargeValue As Integer = 0
                                    If Not Me.OutdoorUnitDivision.IsMulti AndAlso Me.IndoorUnits.Count > 1 Then
                                        'EPマルチの場合
                                        Select Case Me.IndoorUnits.Count
                                            Case 2
                                                AddChargeValue = Me.OutdoorUnits.Typical.Master.AddChargeTwin
                                            Case 3
                                                AddChargeValue = Me.OutdoorUnits.Typical.Master.AddChargeTriple
                                            Case 4
                                                If isDT1st Then
                                                    AddChargeValue = Me.OutdoorUnits.Typical.Master.AddChargeDT1st
                                                Else
                                                    AddChargeValue = Me.OutdoorUnits.Typical.Master.AddChargeDT2nd

                                                End If
                                        End Select
                                    End If

                                    If AddChargeValue > 0 Then
                                        ' The / operator gives a floating result here, so a rate
                                        ' of 250 with 12.0 of this tube kind adds 0.25 × 12.0 =
                                        ' 3.0.
                                        amount += CDbl(AddChargeValue / 1000) * keyValue.Value
                                    Else
                                        ' With no positive per-count rate, the tube master's own
                                        ' AddCharge at the division's AddChargeIndex is used,
                                        ' which reads OutdoorUnitDivision on this path.
                                        amount += CDbl(keyValue.Key.AddCharge(Me.OutdoorUnitDivision.AddChargeIndex)) * keyValue.Value
                                    End If

                                End If
                            Next
                        Else
                            'リニューアル系のシステム(リニューアル対応冷媒量)
                            If _operationMode = OperationModeKeys.リニューアル Then
                                ' In renewal mode each tube is priced by GetAddChargeValue of its
                                ' RenewalLiquidPipe, tube by tube rather than grouped by master; a
                                ' tube whose RenewalLiquidPipe is not numeric adds nothing.
                                For Each tb As Tube In _tubes
                                    If IsNumeric(tb.RenewalLiquidPipe) Then
                                        amount += CDbl(GetAddChargeValue(CDec(tb.RenewalLiquidPipe))) * tb.Length
                                    End If
                                Next
                            Else
                                ' Otherwise lengths are grouped by tube master and each group is
                                ' priced with the master's AddCharge at the division's
                                ' AddChargeIndex. For example, master A at 0.06 with 10.0 + 5.0
                                ' and master B at 0.03 with 20.0 give 0.9 + 0.6 = 1.5.
                                Dim MasterLength As New Dictionary(Of FixedTube, Double)

                                For Each tb As Tube In _tubes
                                    If tb.Master IsNot Nothing Then
                                        If MasterLength.ContainsKey(tb.Master) = False Then
                                            MasterLength.Add(tb.Master, tb.Length)
                                        Else
                                            MasterLength(tb.Master) += tb.Length
                                        End If
                                    End If
                                Next

                                For Each keyValue As KeyValuePair(Of FixedTube, Double) In MasterLength
                                    amount += CDbl(keyValue.Key.AddCharge(Me.OutdoorUnitDivision.AddChargeIndex)) * keyValue.Value

                                Next
                            End If
                        End If
                    End If
                End If
                Return amount
            End Get
        End Property


        ''' <summary>
        ''' Applies the same renewal and per-master pricing as the last path of
        ''' AdditionalChargeAmount, but to a chosen tube set: systemNumber 1 or 2 selects
        ''' _eq1600Tubes1 or _eq1600Tubes2, and any other number falls back to all of _tubes. The
        ''' typical outdoor unit is never consulted here, and the non-renewal path reads
        ''' OutdoorUnitDivision.AddChargeIndex for each master present.
        ''' </summary>
        Public Function Eq1600AdditionalChargeAmount(ByVal systemNumber As Integer) As Double
            Dim amount As Double = 0.0R

            Dim targetTubes As Tubes = Me._tubes
            If systemNumber = 1 Then
                targetTubes = Me._eq1600Tubes1
            ElseIf systemNumber = 2 Then
                targetTubes = Me._eq1600Tubes2
            End If


            If Me._operationMode = OperationModeKeys.リニューアル Then
                For Each tb As Tube In targetTubes
                    If IsNumeric(tb.RenewalLiquidPipe) Then
                        amount += CDbl(GetAddChargeValue(CDec(tb.RenewalLiquidPipe))) * tb.Length
                    End If
                Next
            Else
                Dim MasterLength As New Dictionary(Of FixedTube, Double)

                For Each tb As Tube In targetTubes
                    If tb.Master IsNot Nothing Then
                        If MasterLength.ContainsKey(tb.Master) = False Then
                            MasterLength.Add(tb.Master, tb.Length)
                        Else
                            MasterLength(tb.Master) += tb.Length
                        End If
                    End If
                Next

                For Each keyValue As KeyValuePair(Of FixedTube, Double) In MasterLength
                    amount += CDbl(keyValue.Key.AddCharge(Me.OutdoorUnitDivision.AddChargeIndex)) * keyValue.Value
                Next
            End If

            Return amount
        End Function

        Public ReadOnly Property AdditionalRefrigerantAmount As Double
            Get
                Dim amount As Double = 0.0R

                ' Sum of the outdoor-unit and ice-thermal-storage-unit figures below, both
                ' recomputed on this read.
                amount = Me.AdditionalRefrigerantAmountOfOutdoorUnit + Me.AdditionalRefrigerantAmountOfIceThermalStorageUnit

                Return amount
            End Get
        End Property

        Public ReadOnly Property AdditionalRefrigerantAmountOfOutdoorUnit As Double
            Get
                Dim amount As Double = 0.0R

                ' Units without a master are skipped here and in the storage-unit and horsepower
                ' sums, so an empty or unassigned system yields 0.
                For Each ou As OutdoorUnit In _outdoorUnits
                    If ou.Master IsNot Nothing Then
                        amount += ou.Master.AddRefrigerant
                    End If
                Next

                Return amount
            End Get
        End Property

        Public ReadOnly Property AdditionalRefrigerantAmountOfIceThermalStorageUnit As Double
            Get
                Dim amount As Double = 0.0R

                For Each itsu As IceThermalStorageUnit In _iceThermalStorageUnits
                    If itsu.Master IsNot Nothing Then amount += itsu.Master.InitialRefrigerant
                Next

                Return amount
            End Get
        End Property

        ''' <summary>
        ''' Sum of HorsePower over outdoor units that have a master.
        ''' </summary>
        Public ReadOnly Property TotalHorsePower As Double
            Get
                Dim totalHP As Double = 0.0R

                For Each ou As OutdoorUnit In _outdoorUnits
                    If ou.Master IsNot Nothing Then
                        totalHP += ou.Master.HorsePower
                    End If
                Next

                Return totalHP
            End Get
        End Property

        Public Property LinkSystemNumber As Integer
            Get
                Return _linkSystemNumber
            End Get
            Set(value As Integer)
                _linkSystemNumber = value
            End Set
        End Property

        ''' <summary>
        ''' True if any intelligent controller, multi controller, system controller, schedule timer,
        ''' ComunicationAdapter or gateway of the owning document refers to this system. The lists
        ''' are searched in that order, and the remaining lists are skipped once a match is found.
        ''' </summary>
        Public ReadOnly Property ControllerConnected As Boolean
            Get
                Dim result As Boolean = False
                ' Reads the document through the owner collection rather than
                ' _root.ActiveDocument, so the check runs against the document this system belongs
                ' to.
                Dim doc As Document = _ownerCollection.Document

                'コントローラーに接続しているシステムかチェック
                For Each ic As IntelligentController In doc.IntelligentControllers
                    ' Is compares references, so only this exact instance counts as connected, not
                    ' an equal-looking copy.
                    If ic.TubingSystem Is Me Then
                        result = True
                        Exit For
                    End If
                Next

                If Not result Then
                    For Each mc As MultiController In doc.MultiControllers
                        If mc.TubingSystem Is Me Then
                            result = True
                            Exit For
                        End If
                    Next
                End If

                If Not result Then
                    For Each sc As SystemController In doc.SystemControllers
                        If sc.TubingSystem Is Me Then
                            result = True
                            Exit For
                        End If
                    Next
                End If

                If Not result Then
                    For Each st As ScheduleTimer In doc.ScheduleTimers
                        If st.TubingSystem Is Me Then
                            result = True
                            Exit For
                        End If
                    Next
                End If

                If Not result Then
                    For Each ca As ComunicationAdapter In doc.ComunicationAdapters
                        If ca.TubingSystem Is Me Then
                            result = True
                            Exit For
                        End If
                    Next
                End If

                If Not result Then
                    For Each gw As GateWay In doc.GateWays
                        If gw.TubingSystem Is Me Then
                            result = True
                            Exit For
                        End If
                    Next
                End If

                Return result
            End Get
        End Property


        ''' <summary>
        ''' 動力ビップ追加冷媒量の合計
        ''' </summary>
        Public ReadOnly Property TotalValueMainTubeSizeUp As Double
            Get
                ''管内径変更の集計
                Dim BottomConnectedIndoorUnits As List(Of IndoorUnit) = New List(Of IndoorUnit)
                'リデューサーを持っているか
                If Me.MainTube.OutItems.Count > 0 AndAlso TypeOf (Me.MainTube.OutItems(0)) Is Reducer Then
                    ' When the main tube's first out item is a Reducer, collection of indoor units
                    ' starts at the tube after the reducer, with the last argument False.
                    ' Otherwise it starts at the main tube with True. If the reducer is not
                    ' followed by a Tube, the list stays empty and the total is 0.
                    Dim Redu As Reducer = CType(Me.MainTube.OutItems(0), Reducer)
                    'リデューサーの管を調べる
                    If Redu.OutItems.Count > 0 AndAlso TypeOf (Redu.OutItems(0)) Is Tube Then
                        Dim NextTUbe As Tube = CType(Redu.OutItems(0), Tube)
                        Me.EnumBottomConnectedIndoorUnits(NextTUbe, BottomConnectedIndoorUnits, False)
                    End If
                Else
                    Me.EnumBottomConnectedIndoorUnits(MainTube, BottomConnectedIndoorUnits, True)
                End If
                ' Sums MainTubeSizeUp over the collected indoor units that have a master.
                Dim Changesize As Double = 0
                For Each iu In BottomConnectedIndoorUnits
                    If iu.Master IsNot Nothing Then
                        Changesize += CDbl(iu.Master.MainTubeSizeUp)
                    End If
                Next

                Return Changesize
            End Get
        End Property

        Public Property AfterEditEventCancel As Boolean
            Get
                Return _afterEditEventCancel
            End Get
            Set(value As Boolean)

                _afterEditEventCancel = value

            End Set
        End Property

        Public Property UseNewBranchFlag As Boolean
            Get
                Return _useNewBranchFlag
            End Get
            Set(value As Boolean)
                _useNewBranchFlag = value
            End Set
        End Property

        Public Property LoadSystemFlag As Boolean
            Get
                Return _loadSystemFlag
            End Get
            Set(value As Boolean)
                _loadSystemFlag = value
            End Set
        End Property


        Public Sub RefreshPageTitle()

            Dim page As SdoPage = _sdoPage

        End Sub

        ''' <summary>
        ''' Returns the value of the first entry in the division's SystemAddChargeList whose key is
        ''' at least the total tubing length from LengthCheckItems(総和長), so the result depends on
        ''' the list's enumeration order. For example, entries 30→1.5 and 50→2.0 with a total of 42
        ''' give 2.0. The result is 0 when there is no division, no list, or the length exceeds
        ''' every key.
        ''' </summary>
        Public Function GetSystemRefrigerantAddCharge() As System.Decimal
            Dim AddCharge As Decimal = 0

            If Me.OutdoorUnitDivision IsNot Nothing Then
                If Me.OutdoorUnitDivision.SystemAddChargeList IsNot Nothing Then
                    Dim totalLength As Decimal = CDec(Me.LengthCheckItems(TubingLengthCheckItemKeys.総和長).Value)
                    For Each Item As KeyValuePair(Of Integer, Decimal) In Me.OutdoorUnitDivision.SystemAddChargeList
                        ' The comparison is inclusive, so a total equal to a key takes that key's
                        ' value.
                        If totalLength <= CDec(Item.Key) Then
                            AddCharge = Item.Value
                            Exit For
                        End If
                    Next

                End If
            End If
            Return AddCharge
        End Function

        ''' <summary>
        ''' Builds the lower indoor bound from the fixed winter DB and summer WB lower limits, with
        ''' the constants -999.9 and 0 for the remaining arguments.
        ''' </summary>
        Public Function GetMinInsideTemperature() As Temperature
            Return New Temperature(-999.9, ConvertValue.ToDouble(FixedDatas.LimitValues(LimitValueKeys.室内条件_冬季_DBの下限)), ConvertValue.ToDouble(FixedDatas.LimitValues(LimitValueKeys.室内条件_夏季_WBの下限)), -999.9, 0, 0)
        End Function
        ''' <summary>
        ''' Builds the upper indoor bound from the fixed winter DB and summer WB upper limits, with
        ''' the constants 999.9 and 99 for the remaining arguments.
        ''' </summary>
        Public Function GetMaxInsideTemperature() As Temperature
            Return New Temperature(999.9, ConvertValue.ToDouble(FixedDatas.LimitValues(LimitValueKeys.室内条件_冬季_DBの上限)), ConvertValue.ToDouble(FixedDatas.LimitValues(LimitValueKeys.室内条件_夏季_WBの上限)), 999.9, 99, 99)
        End Function


        ''' <summary>
        ''' Starts from the fixed outdoor lower limits for summer DB and winter WB, with constants
        ''' elsewhere. Each DB, WB and RH field is then replaced by the division's MinTemperature
        ''' value unless that value is Double.MinValue, which is treated as unset.
        ''' </summary>
        Public Function GetMinTemperature() As Temperature
            Dim Result As New Temperature(Belsara.Utilitys.ConvertValue.ToDouble(FixedDatas.LimitValues(LimitValueKeys.室外条件_夏季_DBの下限)), -999.9, -999.9, Belsara.Utilitys.ConvertValue.ToDouble(FixedDatas.LimitValues(LimitValueKeys.室外条件_冬季_WBの下限)), 0.0, 0.0)
            If Me.OutdoorUnitDivision Is Nothing = False Then
                With Me.OutdoorUnitDivision
                    If .MinTemperature.DB.Summer <> Double.MinValue Then
                        Result.DB.Summer = .MinTemperature.DB.Summer
                    End If
                    If .MinTemperature.DB.Winter <> Double.MinValue Then
                        Result.DB.Winter = .MinTemperature.DB.Winter
                    End If
                    If .MinTemperature.WB.Summer <> Double.MinValue Then
                        Result.WB.Summer = .MinTemperature.WB.Summer
                    End If
                    If .MinTemperature.WB.Winter <> Double.MinValue Then
                        Result.WB.Winter = .MinTemperature.WB.Winter
                    End If
                    If .MinTemperature.RH.Summer <> Double.MinValue Then
                        Result.RH.Summer = .MinTemperature.RH.Summer
                    End If
                    If .MinTemperature.RH.Winter <> Double.MinValue Then
                        Result.RH.Winter = .MinTemperature.RH.Winter
                    End If
                End With
            End If

            Return Result

        End Function



        ''' <summary>
        ''' Works like GetMinTemperature, with Double.MaxValue as the unset marker, except for
        ''' summer DB. There the model's MaxSummerDB is used first, and the division's value applies
        ''' only when the model has none or no model is found.
        ''' </summary>
        Public Function GetMaxTemperature() As Temperature
            Dim Result As New Temperature(Belsara.Utilitys.ConvertValue.ToDouble(FixedDatas.LimitValues(LimitValueKeys.室外条件_夏季_DBの上限)), 999.9, 999.9, Belsara.Utilitys.ConvertValue.ToDouble(FixedDatas.LimitValues(LimitValueKeys.室外条件_冬季_WBの上限)), 99.0, 99.0)

            If Me.OutdoorUnitDivision Is Nothing = False Then
                With Me.OutdoorUnitDivision


                    Dim m As FixedOutdoorUnit = Nothing
                    If Me.SetOutdoorUnit IsNot Nothing Then
                        m = Me.SetOutdoorUnit
                    ElseIf Me.OutdoorUnits.Count = 1 Then
                        ' The model is the set outdoor unit, or the typical unit's master when the
                        ' system has exactly one outdoor unit. With several outdoor units and no
                        ' set unit, m stays Nothing and only the division's limits apply.
                        m = Me.OutdoorUnits.Typical.Master
                    End If
                    If m IsNot Nothing AndAlso m.MaxSummerDB <> Double.MaxValue Then
                        Result.DB.Summer = m.MaxSummerDB
                    ElseIf .MaxTemperature.DB.Summer <> Double.MaxValue Then
                        Result.DB.Summer = .MaxTemperature.DB.Summer
                    End If

                    If .MaxTemperature.DB.Winter <> Double.MaxValue Then
                        Result.DB.Winter = .MaxTemperature.DB.Winter
                    End If
                    If .MaxTemperature.WB.Summer <> Double.MaxValue Then
                        Result.WB.Summer = .MaxTemperature.WB.Summer
                    End If
                    If .MaxTemperature.WB.Winter <> Double.MaxValue Then
                        Result.WB.Winter = .MaxTemperature.WB.Winter
                    End If
                    If .MaxTemperature.RH.Summer <> Double.MaxValue Then
                        Result.RH.Summer = .MaxTemperature.RH.Summer
                    End If
                    If .MaxTemperature.RH.Winter <> Double.MaxValue Then
                        Result.RH.Winter = .MaxTemperature.RH.Winter
                    End If
                End With
            End If

            Return Result

        End Function
    End Class
End Namespace
