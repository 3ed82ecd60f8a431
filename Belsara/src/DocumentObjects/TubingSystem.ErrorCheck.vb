' Runs the design-rule check for one tubing system and rebuilds its error list from scratch. The
' checks, in order, cover outdoor units, indoor units and their combinations, capacity ratios,
' refrigerant concentration, tube connections and lengths, control wiring and power wiring. Each
' check appends to the shared `_errorLists`. Later steps depend on earlier ones: the GHP routing
' checks read connection errors already in the list. The combination step can also replace
' `SetOutdoorUnit`, show a dialog and redraw the information layer, so running a check can change
' document state. Checks from the `CommonCheck` label to the end run on every path, and
' `ErrorListChanged` is raised once when all of them are done.
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects
Imports Talvato.SpgGlobalModule

Namespace DocumentObjects

Partial Friend Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "IErrorChk の処理"
    ''' <summary>
    ''' Rebuilds the error list for this system. `range` only gates the refrigerant tubing, control
    ''' wiring and power wiring sections; all other checks run whatever value is passed. Those three
    ''' ranged sections sit inside the block that needs at least one outdoor and one indoor unit, so
    ''' a system with no indoor units never gets tubing or wiring errors.
    ''' </summary>
    Public Sub ErrorCheck(Optional ByVal range As ErrorCheckRangeKeys = ErrorCheckRangeKeys.All)
        'エラーリストのクリア
        Dim outdoorUnitPins As New List(Of SdoPoint)
        ' Holds the special action key of the first outdoor unit whose model has one. The GHP
        ' high-power combination rules further down branch on this single value, so systems that
        ' mix keys are judged by whichever unit comes first in `_outdoorUnits`.
        Dim specialActionKey As OutdoorUnitSpecialActionKeys = OutdoorUnitSpecialActionKeys.None
        ' The list is cleared before any check so every call reports only what the current state
        ' produces; nothing from an earlier run survives, including entries added by the
        ' `CommonCheck` part.
        _errorLists.Clear()
        ' A division ID of zero or less means no outdoor unit category is chosen; almost every
        ' check is skipped and only an information entry is added in the `Else` branch, followed
        ' by the common checks.
        If Me.OutdoorUnitDivisionID > 0 Then
            ' Stops at the first unit whose master carries a non-`None` key; units whose master is
            ' still `Nothing` are skipped here and handled by the next loop.
            For Each outdoorUnit As OutdoorUnit In _outdoorUnits
                If outdoorUnit.Master IsNot Nothing Then
                    If outdoorUnit.Master.SpecialActionKey <> OutdoorUnitSpecialActionKeys.None Then
                        specialActionKey = outdoorUnit.Master.SpecialActionKey
                        Exit For
                    End If
                End If
            Next
            ' Starts as `True` and is cleared as soon as one outdoor unit model allows stand-alone
            ' installation. The error is therefore raised only when every checked unit forbids it,
            ' for example a single unit whose model has `ForbidStandAlone` set.
            Dim isSingle As Boolean = True
            '室外機のエラーチェック
            '単独設置不可機種
            For Each outdoorUnit As OutdoorUnit In _outdoorUnits
                If outdoorUnit.Shape IsNot Nothing Then
                    ' Collects the connection pins of the outdoor unit shapes. The control-wiring
                    ' section uses these points to drop wires that run only between outdoor units.
                    ' Pins are collected only for units reached before a unit with no model stops
                    ' this loop.
                    outdoorUnitPins.Add(DirectCast(outdoorUnit.Shape, SdoShape).Pin)
                End If
                ' An outdoor unit with no model picked makes the remaining division checks
                ' meaningless because nearly all of them read `Master`. The `GoTo` leaves both the
                ' loop and the whole division block and jumps straight to the common checks, so
                ' this entry is the only division error reported.
                If outdoorUnit.Master Is Nothing Then
                    _errorLists.Add(ErrorListTypeKeys.室外機品番未確定, _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連), ErrorLevelKeys.Exclamation, outdoorUnit)
                    GoTo CommonCheck
                End If
                ' Once `isSingle` has turned `False` the flag is not re-read, so the model test is
                ' skipped for the remaining units.
                If isSingle Then
                    If Not outdoorUnit.Master.ForbidStandAlone Then
                        isSingle = False
                    End If
                End If
            Next
            If isSingle Then
                ' Message 7235 is filled with the outdoor unit label followed by the typical
                ' unit's model name in parentheses. The entry is not tied to a unit object because
                ' the rule applies to the whole set.
                Dim msg As String = _root.TextManager.GetFormattedText(7235, String.Concat(_root.TextManager.GetText(TextResourceKeys.オブジェクト_室外機), "(", _outdoorUnits.Typical.Master.ModelName, ")"))
                _errorLists.Add(ErrorListTypeKeys.室外機単独設置不可, msg, ErrorLevelKeys.Exclamation, Nothing)
            End If
            '台数・容量チェック
            If _outdoorUnits.Count > Me.MaxOutdoorUnits Then
                ' Too many outdoor units is reported unless the system is `IsUXEquipment1600` and
                ' its limit is below 4; in that one case an excess count is not reported here.
                If IsUXEquipment1600 = False OrElse Me.MaxOutdoorUnits >= 4 Then
                    Dim m As String = _root.TextManager.GetFormattedText(7201, Me.MaxOutdoorUnits.ToString())
                    _errorLists.Add(ErrorListTypeKeys.室外機接続台数, m, ErrorLevelKeys.Exclamation, Nothing)
                End If
            End If
            ' The indoor unit limit normally comes from the system, but when a fixed outdoor unit
            ' set is assigned, that set's own limit takes over.
            Dim maxIndoorCount As Integer = Me.MaxIndoorUnits
            If Me.SetOutdoorUnit IsNot Nothing Then
                maxIndoorCount = Me.SetOutdoorUnit.MaxIndoorUnits
            End If
            ' `over70` marks division categories where an outdoor-to-indoor height error changes
            ' the unit-count and capacity-ratio limits. It is read again in the capacity ratio
            ' block and in the tube length messages.
            Dim over70 As Boolean = Me.IsOver70mTarget(CType(Me.OutdoorUnitDivisionID, OutdoorUnitDivisionKeys))
            '70mオーバー区分の場合、室外-室内高低差エラーがあるとき台数縛りが変わる
            If over70 Then
                ' The limit is only lowered, never raised. For example, with two outdoor units and
                ' a limit of 64 the cap becomes 48; with one outdoor unit and a limit of 20 it
                ' stays 20 because 20 is already below 24. Nothing changes unless the height item
                ' exists and reports `IsError2`.
                If _lengthCheckItems.ContainsKey(TubingLengthCheckItemKeys.室外室内高低差) Then
                    If _lengthCheckItems(TubingLengthCheckItemKeys.室外室内高低差).IsError2 Then
                        If _outdoorUnits.Count > 1 Then
                            If maxIndoorCount > 48 Then
                                maxIndoorCount = 48
                            End If
                        Else
                            If maxIndoorCount > 24 Then
                                maxIndoorCount = 24
                            End If
                        End If
                    End If
                End If
            End If
            ' Message 7202 receives the effective limit, so the user sees the capped value, for
            ' example 48 rather than 64.
            If _indoorUnits.Count > maxIndoorCount Then
                Dim n As String = _root.TextManager.GetFormattedText(7202, maxIndoorCount.ToString())
                _errorLists.Add(ErrorListTypeKeys.室内機接続台数, n, ErrorLevelKeys.Exclamation, Nothing)
            End If
            ' The assigned set takes priority when reading the ice thermal storage requirement;
            ' without one, the typical outdoor unit's model is used. That model is assumed to be
            ' set, since `fod` is read on the next line without a check.
            Dim fod As FixedOutdoorUnit = _setOutdoorUnit
            If fod Is Nothing Then
                fod = _outdoorUnits.Typical.Master
            End If
            ' Too many ice thermal units is filed under the same error type as the indoor count.
            ' With a requirement of 0, any single ice thermal unit triggers this entry.
            If _iceThermalStorageUnits.Count > fod.NeedIceThermalUnits Then
                Dim o As String =
                    _root.TextManager.GetFormattedText(7203, fod.NeedIceThermalUnits.ToString())
                _errorLists.Add(ErrorListTypeKeys.室内機接続台数, o, ErrorLevelKeys.Exclamation, Nothing)
            End If
            ' The shortage check only applies when the model needs ice thermal units. For example,
            ' a need of 2 with 1 installed gives the missing-unit entry, while 3 installed gives
            ' the excess entry above.
            If fod.NeedIceThermalUnits > 0 Then
                If _iceThermalStorageUnits.Count < fod.NeedIceThermalUnits Then
                    Dim p As String =
                        _root.TextManager.GetFormattedText(7205, fod.NeedIceThermalUnits.ToString())
                    _errorLists.Add(ErrorListTypeKeys.氷蓄熱ユニット未設置, p, ErrorLevelKeys.Exclamation, Nothing)
                End If
            End If
            ' An empty indoor list is only an `Information` entry. It also means the whole
            ' capacity, tubing and wiring block further down is skipped.
            If _indoorUnits.Count = 0 Then
                _errorLists.Add(ErrorListTypeKeys.室内機接続台数,
                                _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 4), _
                                ErrorLevelKeys.Information, Nothing)
            End If

            '室内機単独設置チェック
            If Me.OutdoorUnitDivision IsNot Nothing Then
                ' Divisions flagged `ForbidAloneIndoorUnit` reject a system with exactly one
                ' indoor unit. The entry is attached to the typical outdoor unit so the user is
                ' taken to the system rather than the single indoor unit.
                If Me.OutdoorUnitDivision.ForbidAloneIndoorUnit Then
                    If Me.IndoorUnits.Count = 1 Then
                        _errorLists.Add(ErrorListTypeKeys.室内機単独設置エラー, _
                                        _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 68), ErrorLevelKeys.Exclamation, _
                                        Me.OutdoorUnits.Typical)
                    End If
                End If
            End If
            '組合せチェック
            If _outdoorUnits.Count >= 2 Then
                '他区画配管があるかチェック
                Dim divisions As New List(Of FixedOutdoorUnitDivision)
                ' Builds the list of candidate set divisions. A division qualifies when it is in
                ' the same group as this system, is flagged `SetFlg`, and at least one of its set
                ' models matches one of the placed outdoor units. Each division is added at most
                ' once thanks to the `Contains` check. This scan reads `outdoorUnit.Master.Key`
                ' for every placed unit, so all outdoor units must have a model here.
                For Each fod2 As FixedOutdoorUnit In FixedDatas.OutdoorUnits
                    If fod2.Division IsNot Nothing Then
                        If Not divisions.Contains(fod2.Division) AndAlso fod2.Division.GroupKey = Me.OutdoorUnitDivision.GroupKey _
                            AndAlso fod2.Division.SetFlg Then
                            Dim division As FixedOutdoorUnitDivision = Nothing
                            '組み合わせ可能な室外機区画のみ対象
                            For Each outdoorUnit As OutdoorUnit In _outdoorUnits
                                ' Any single matching model is enough to keep the division as a
                                ' candidate; the exact composition is tested in the next step.
                                For Each deObj As DictionaryEntry In fod2.SetOutdoorUnits
                                    If DirectCast(deObj.Value, FixedOutdoorUnit).Key = outdoorUnit.Master.Key Then
                                        division = fod2.Division
                                        Exit For
                                    End If
                                Next
                                If division IsNot Nothing Then
                                    Exit For
                                End If
                            Next
                            If division IsNot Nothing Then
                                divisions.Add(division)
                            End If
                        End If
                    End If
                Next
                If divisions.Count > 0 Then
                    Dim found As Boolean = False
                    ' Looks through every fixed set in each candidate division for one whose
                    ' member list matches the placed outdoor units exactly. The first division
                    ' that yields a match ends the search.
                    For Each division As FixedOutdoorUnitDivision In divisions
                        For Each candidate As FixedOutdoorUnit In FixedDatas.OutdoorUnits
                            If candidate.Division Is division Then
                                ' Sets of a different size cannot match, so they are skipped
                                ' before the slot matching.
                                If candidate.SetOutdoorUnits.Count = _outdoorUnits.Count Then
                                    Dim index As New List(Of Integer)
                                    For Each outdoorUnit As OutdoorUnit In _outdoorUnits
                                        ' Each placed unit claims the first unused slot of the set
                                        ' (counted from 1) that has the same model key; the
                                        ' `index` list stops two units from claiming the same
                                        ' slot. Example: set slots A, A, B with placed units A, B,
                                        ' A gives slots 1, 3, 2, which is a match. Placed units A,
                                        ' A, A claim slots 1 and 2, then find no free A, so only
                                        ' two slots are used and the set is rejected.
                                        For i As Integer = 1 To candidate.SetOutdoorUnits.Count
                                            If DirectCast(candidate.SetOutdoorUnits.Item(i), FixedOutdoorUnit).Key = _
                                            outdoorUnit.Master.Key Then
                                                If index.Contains(i) = False Then
                                                    index.Add(i)
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    Next
                                    ' All units took distinct slots, so the placed units form this
                                    ' set.
                                    If index.Count = _outdoorUnits.Count Then
                                        found = True
                                        ' The system already uses this exact set object; nothing
                                        ' needs to change.
                                        If Me.SetOutdoorUnit Is candidate Then
                                            Exit For
                                        End If
                                        ' Decides whether switching to the candidate is needed.
                                        ' When the current set has the same size, each candidate
                                        ' member is removed once from a copy of the current
                                        ' members. If the copy ends up empty, the two sets hold
                                        ' the same models and the current assignment is kept
                                        ' without prompting.
                                        Dim setDivision As Boolean = True
                                        If Me.SetOutdoorUnit IsNot Nothing Then
                                            If Me.SetOutdoorUnit.SetOutdoorUnits.Count = candidate.SetOutdoorUnits.Count Then
                                                Dim sou As New List(Of FixedOutdoorUnit)
                                                For Each o As FixedOutdoorUnit In Me.SetOutdoorUnit.SetOutdoorUnits.Values
                                                    sou.Add(o)
                                                Next
                                                For Each o As FixedOutdoorUnit In candidate.SetOutdoorUnits.Values
                                                    If sou.Contains(o) Then
                                                        sou.Remove(o)
                                                    End If
                                                Next
                                                If sou.Count = 0 Then
                                                    setDivision = False
                                                End If
                                            End If
                                        End If
                                        ' Assigning a different set is announced with a modal
                                        ' message box before the change, so a call to this method
                                        ' can block on user input. The information layer is
                                        ' redrawn right away so the new set is shown.
                                        If setDivision Then
                                            MessageBox.Show(_root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 60) & ControlChars.NewLine & _
                                                            _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 61), _
                                                            Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            Me.SetOutdoorUnit = candidate
                                            RefreshInformationLayer(SPGDSSdoWrapper.SdoWrapperActionModeKeys.Normal)
                                        End If
                                        ' Stops at the first matching candidate in this division;
                                        ' `found` then makes the outer loop stop as well.
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                        If found Then
                            Exit For
                        End If
                    Next
                    ' When no set fits, the combination is reported as invalid and any previously
                    ' assigned set is removed, so later checks fall back to the typical outdoor
                    ' unit's model. The layer refresh keeps the drawing in step with this reset.
                    If found = False Then
                        _errorLists.Add(ErrorListTypeKeys.室外機組コンビネーション, _
                        _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 58) & " " & _
                        _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 59), _
                        ErrorLevelKeys.Exclamation, _
                        Nothing)
                        Me.SetOutdoorUnit = Nothing
                        RefreshInformationLayer(SPGDSSdoWrapper.SdoWrapperActionModeKeys.Normal)
                    End If
                End If
            End If

            ' In the GHP large-space groups each outdoor unit must have exactly six indoor units.
            ' This reads `OutdoorUnitDivision` without a null check, so a division object is
            ' assumed to exist when the ID is positive.
            If OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_S1_大空間 OrElse
                OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_T1大空間 OrElse
                OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_T2大空間 OrElse
                OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_T2大空間_リニューアル Then
                Dim needNumber As Integer = _outdoorUnits.Count * 6
                ' Example: 2 outdoor units need 12 indoor units, so 11 or 13 gives the error. An
                ' empty indoor list is left to the earlier information entry.
                If Me.IndoorUnits.Count > 0 AndAlso Me.IndoorUnits.Count <> needNumber Then
                    _errorLists.Add(ErrorListTypeKeys.GHP大空間室内機台数,
                                    _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 64),
                                    ErrorLevelKeys.Exclamation, Nothing)
                End If
            End If
            Dim msgError As String
            ' For this key, every outdoor unit whose size is neither 850 nor 710 adds its own
            ' entry, so several offending units produce several identical messages.
            If specialActionKey = OutdoorUnitSpecialActionKeys.GHP_SGWH850orSGWZ850 Then
                For Each outdoorUnit As OutdoorUnit In _outdoorUnits
                    If outdoorUnit.Master IsNot Nothing Then
                        If outdoorUnit.Master.UnitSize <> 850 AndAlso outdoorUnit.Master.UnitSize <> 710 Then
                            msgError = "室外機のS-GWH850およびS-GWZ850は、850形同士または850形と710形のみ組合せ可能です。"
                            _errorLists.Add(ErrorListTypeKeys.GHPハイパワー室外組合せ,
                                msgError, ErrorLevelKeys.Exclamation, Nothing)
                        End If
                    End If
                Next
            End If
            Dim errorExist As Boolean = False
            ' The T-series rule collects a single flag instead, so at most one entry is added,
            ' whatever the number of offending units.
            If specialActionKey = OutdoorUnitSpecialActionKeys.GHP_TGWH850orTGWZ850 Then
                For Each outdoorUnit As OutdoorUnit In _outdoorUnits
                    If outdoorUnit.Master IsNot Nothing Then
                        If outdoorUnit.Master.UnitSize <> 850 AndAlso outdoorUnit.Master.UnitSize <> 710 Then
                            errorExist = True
                        End If
                    End If
                Next
            ElseIf specialActionKey = OutdoorUnitSpecialActionKeys.GHP_T1_WMulti Then
                Dim found710 As Boolean = False
                Dim foundT850 As Boolean = False
                For Each outdoorUnit As OutdoorUnit In _outdoorUnits
                    If outdoorUnit.Master IsNot Nothing Then
                        If outdoorUnit.Master.UnitSize = 710 Then
                            found710 = True
                        End If
                        If outdoorUnit.Master.SpecialActionKey = OutdoorUnitSpecialActionKeys.GHP_TGWH850orTGWZ850 Then
                            foundT850 = True
                        End If
                    End If
                Next
                If foundT850 AndAlso found710 = False Then
                    errorExist = True
                End If
            End If
            If errorExist Then
                msgError = "室外機のT-GWH850およびT-GWZ850は、850形同士または850形と710形のみ組合せ可能です。"
                _errorLists.Add(ErrorListTypeKeys.GHPハイパワー室外組合せ,
                    msgError, ErrorLevelKeys.Exclamation, Nothing)
            End If

            'GHP　大容量ダクト、大容量で1120形は禁止
            If Me.OutdoorUnitDivision IsNot Nothing Then
                ' In the two high-power large-capacity groups only the first indoor unit's size is
                ' tested; a 1120 unit there is flagged and the entry points at the first outdoor
                ' unit.
                If OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_大容量 OrElse
                    OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_大容量ダクト_リニューアル Then
                    If _indoorUnits.Count > 0 Then
                        If _indoorUnits.ItemAt(0).Master.UnitSize = 1120 Then
                            Dim msgText As String = "室内機1120形には、ハイパワーエクセル室外機は接続できません。"
                            _errorLists.Add(ErrorListTypeKeys.GHPハイパワー室外組合せ, msgText, ErrorLevelKeys.Exclamation, _outdoorUnits.ItemAt(0))
                        End If
                    End If
                End If
            End If

            If OutdoorUnitDivision IsNot Nothing Then
                If OutdoorUnitDivision.Type = EnergyTypes.GHP Then
                    ' Counts normal and W-multi outdoor units so that mixing the two kinds can be
                    ' rejected. For GHP groups not listed in the `Select`, both counts stay at 0
                    ' and no mixing error is possible.
                    Dim normalCount As Integer = 0
                    Dim wMultiCount As Integer = 0
                    Select Case OutdoorUnitDivision.GroupKey
                        Case OutdoorUnitGroupKeys.GHP_M1
                            '室外機配管は混在可なのて、数だけ判断
                            For Each outdoorUnit As OutdoorUnit In _outdoorUnits
                                ' In `GHP_M1`, the tubing table key picks the W-multi units,
                                ' because tubing may be mixed across units. Every unit must have a
                                ' model here since `Master` is read without a check.
                                If outdoorUnit.Master.TubingTableKey = 29 Then
                                    wMultiCount += 1
                                Else
                                    normalCount += 1
                                End If
                            Next
                        Case OutdoorUnitGroupKeys.GHP_T1マルチ, OutdoorUnitGroupKeys.GHP_T2マルチ,
                            OutdoorUnitGroupKeys.GHP_T1マルチ_リニューアル, OutdoorUnitGroupKeys.GHP_T2マルチ_リニューアル,
                            OutdoorUnitGroupKeys.GHP_U1マルチ, OutdoorUnitGroupKeys.GHP_U1マルチ_リニューアル,
                            OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ, OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ_リニューアル
                            ' In the T and U multi groups, any unit whose model has a special
                            ' action key counts as W-multi.
                            For Each outdoorUnit As OutdoorUnit In _outdoorUnits
                                If outdoorUnit.Master.SpecialActionKey = OutdoorUnitSpecialActionKeys.None Then
                                    normalCount += 1
                                Else
                                    If outdoorUnit.Master.SpecialActionKey <> OutdoorUnitSpecialActionKeys.None Then
                                        wMultiCount += 1
                                    End If
                                End If
                            Next
                    End Select
                    ' One normal plus one W-multi unit is already enough for the error, for
                    ' example two units where only one has a special action key.
                    If normalCount > 0 AndAlso wMultiCount > 0 Then
                        Dim msgText As String = "GHPマルチ室外機とWマルチ室外機は組合せできません。"
                        _errorLists.Add(ErrorListTypeKeys.室外機組コンビネーション, msgText, ErrorLevelKeys.Exclamation, _outdoorUnits.ItemAt(0))
                    End If
                End If
            End If

            'ツインしか接続できない室内機が設置されていないかのチェック
            Dim twinCode As Integer = 0
            ' Only the first twin-only model found is used. A second, different twin-only model
            ' among the indoor units is not counted, and because it is not `twinCode` it makes the
            ' count check below fail.
            For Each indoorUnit As IndoorUnit In _indoorUnits
                If indoorUnit.Master IsNot Nothing Then
                    If indoorUnit.Master.TwinOnly Then
                        twinCode = indoorUnit.Master.Key
                        Exit For
                    End If
                End If
            Next
            If twinCode <> 0 Then
                Dim twincount As Integer = 0
                Dim error1 As Boolean = False
                ' Counts indoor units of the twin-only model to check the required pair.
                For Each indoorUnit As IndoorUnit In _indoorUnits
                    If indoorUnit.Master IsNot Nothing Then
                        If indoorUnit.Master.Key = twinCode Then
                            twincount += 1
                        End If
                    End If
                Next
                ' The setup is valid only when exactly two indoor units exist and both are the
                ' twin-only model. Example: two twin units plus one other unit gives a count of 2
                ' but a total of 3, so it is an error.
                If (twincount = 2) = False Or _indoorUnits.Count <> twincount Then
                    error1 = True
                Else
                    'この段階で1台だけ選択されているときは室内機１台に室外機が2倍あればエラーでは無い
                    If _outdoorUnits.Typical.Master.UnitSize <> _indoorUnits.ItemAt(0).Master.UnitSize * 2 Then
                        error1 = True
                    End If
                End If
                ' The message gives the model name and the required outdoor size, which is twice
                ' the twin model's size read from the fixed data table.
                If error1 Then
                    Dim errMsg As String = "室内機 " & FixedDatas.IndoorUnits.Item(twinCode).ModelName & _
                    "はツイン接続専用です。" : errMsg &= ControlChars.NewLine & "必ず" & (FixedDatas.IndoorUnits.Item(twinCode).UnitSize * 2).ToString() & _
                    "形の室外機と、" & FixedDatas.IndoorUnits.Item(twinCode).ModelName & "を2台組み合わせてください。"
                    _errorLists.Add(ErrorListTypeKeys.ツイン接続専用室内機, _
                    errMsg, ErrorLevelKeys.Exclamation, _
                    _indoorUnits.ItemAt(0))
                End If
            End If

            ' Divisions flagged `LimitDensityDisableFlag` skip both refrigerant concentration
            ' checks; with no division object at all the checks still run.
            If OutdoorUnitDivision IsNot Nothing AndAlso OutdoorUnitDivision.LimitDensityDisableFlag Then
                'チェックしない
            Else
                '限界濃度チェック
                Dim refrigerantAmount As Double = Me.GetRefrigerantAmount(False, 0)
                ' The ratio is rounded to three decimals before the compare, so 0.4204 rounds to
                ' 0.420 and passes, while 0.4205 rounds to 0.421 and fails. A zero room capacity
                ' leaves the ratio at 0 and no error is raised.
                Dim capacity As Double = Me.RoomCapacity
                Dim ratio As Double = 0.0
                If capacity <> 0 Then
                    ratio = Math.Round(refrigerantAmount / capacity, 3)
                End If
                ' Example: 12 kg of refrigerant in a 25 m3 smallest room gives 0.48, which is
                ' above 0.42. The entry's `SubMessage` repeats the amounts and the follow-up text
                ' for the detail view.
                If ratio > 0.42 Then
                    Dim errMsg As String = _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 49)
                    Dim smsgTemp As String = "冷媒量(" & refrigerantAmount.ToString("0.000") & "kg) 最小居室容量(" & capacity.ToString("0.0") & "m3)"
                    errMsg &= "で基準値を超えています。 " & smsgTemp & "　"
                    errMsg &= _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 51)
                    Dim el As ErrorListItem = _errorLists.Add(ErrorListTypeKeys.限界濃度, _
                                                              errMsg, _
                                                              ErrorLevelKeys.Exclamation, _
                                                              Nothing)
                    el.SubMessage = smsgTemp & ControlChars.NewLine & _
                        _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 51)
                End If
                '最下層　限界濃度チェック
                Dim bottomCapacity As Double = Me.BottomRoomCapacity
                Dim bottomRatio As Double = 0.0
                ' The bottom floor has two levels. Above 0.42 it gets message 53, and above 0.39
                ' up to 0.42 it gets message 52. Example: 10 kg over 25 m3 gives 0.400, so message
                ' 52 is used.
                If bottomCapacity <> 0 Then
                    bottomRatio = Math.Round(refrigerantAmount / Me.BottomRoomCapacity, 3)
                End If
                If bottomRatio > 0.42 Then
                    Dim errMsg As String = _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 50)
                    Dim smsgTemp As String = "冷媒量(" & refrigerantAmount.ToString("0.000") & "kg) 最小居室容量(" & bottomCapacity.ToString("0.0") & "m3)"
                    errMsg &= "で基準値を超えています。 " & smsgTemp & "　"
                    errMsg &= _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 53)
                    Dim el As ErrorListItem = _errorLists.Add(ErrorListTypeKeys.限界濃度_最下層階, _
                                                              errMsg, _
                                                              ErrorLevelKeys.Exclamation, _
                                                              Nothing)
                    el.SubMessage = smsgTemp & ControlChars.NewLine & _
                        _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 53)
                ElseIf bottomRatio > 0.39 Then
                    ' This uses the same layout as the branch above; only the trailing resource
                    ' text 52 differs, for the lower band.
                    Dim errMsg As String = _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 50)
                    Dim smsgTemp As String = "冷媒量(" & refrigerantAmount.ToString("0.000") & "kg) 最小居室容量(" & bottomCapacity.ToString("0.0") & "m3)"
                    errMsg &= "で基準値を超えています。 " & smsgTemp & "　"
                    errMsg &= _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 52)
                    Dim el As ErrorListItem = _errorLists.Add(ErrorListTypeKeys.限界濃度_最下層階, _
                                                              errMsg, _
                                                              ErrorLevelKeys.Exclamation, _
                                                              Nothing)
                    el.SubMessage = smsgTemp & ControlChars.NewLine & _
                        _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 52)
                End If
            End If
            ' All tubes are scanned, with no early exit, to see whether any has `SizeUpped` set.
            Dim sizeUpped As Boolean = False
            For Each tube As Tube In Me.Tubes
                If tube.SizeUpped = True Then
                    sizeUpped = True
                End If
            Next
            ' A sized-up tube needs a reducer supplied on site. This is a `Check`-level notice,
            ' not an error.
            If sizeUpped Then
                Dim errMsg As String = _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 70).Replace("|", " ")
                errMsg &= " " & _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 71)
                _errorLists.Add(ErrorListTypeKeys.現地手配レデューサ必要警告,
                                errMsg, ErrorLevelKeys.Check, Nothing)
            End If
            ' The main tube's own size-up index is only looked at when no tube flag was found, so
            ' the two sources together give at most one reducer notice.
            If sizeUpped = False Then
                If Me.MainTube IsNot Nothing Then
                    If Me.MainTube.SizeUpIndex > 0 AndAlso Me.MainTube.Master IsNot Nothing Then
                        Dim errMsg As String = _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 70).Replace("|", " ")
                        errMsg &= " " & _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 71)
                        _errorLists.Add(ErrorListTypeKeys.現地手配レデューサ必要警告, _
                        errMsg, ErrorLevelKeys.Check, Nothing)
                    End If
                End If
            End If

            ' Everything from here to the power wiring needs at least one outdoor and one indoor
            ' unit. `Typical.Master` is read without a check, so the typical outdoor unit must
            ' have a model.
            If (_outdoorUnits.Count > 0 And _indoorUnits.Count > 0) Then
                Dim maxRatio As Double = Me.OutdoorUnits.Typical.Master.MaxCapacityRatio
                Dim minRatio As Double = Me.OutdoorUnits.Typical.Master.MinCapacityRatio
                ' In the listed multi and hybrid groups, the upper capacity ratio comes from
                ' `GetT1MultiMaxCapacityRatio` instead of the model's own value.
                Select Case Me.OutdoorUnitDivision.GroupKey
                    Case OutdoorUnitGroupKeys.GHP_T1マルチ, OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ,
                        OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル, OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ_リニューアル,
                         OutdoorUnitGroupKeys.GHP_T2マルチ, OutdoorUnitGroupKeys.GHP_U1マルチ, OutdoorUnitGroupKeys.GHP_U1マルチ_リニューアル,
                         OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ, OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ_リニューアル
                        '室外機Ｗマルチ(50%)の時、最大容量比 70%
                        maxRatio = GetT1MultiMaxCapacityRatio()
                    Case OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム, OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル
                        '室外機６芯マルチの時、最大容量比 70%
                        maxRatio = GetT1MultiMaxCapacityRatio()
                End Select
                ' A GHP division that allows two outdoor units, with both placed and at least one
                ' having a special action key, is treated as a W-multi pair. Only then is the
                ' lower ratio passed through `GetGHP_WmultiMinimunCapacityRate`.
                Dim ghpWmulti As Boolean = False
                If Me.OutdoorUnitDivision IsNot Nothing Then
                    If Me.OutdoorUnitDivision.Type = EnergyTypes.GHP Then
                        If Me.OutdoorUnitDivision.MaxOutdoorUnits = 2 Then
                            If _outdoorUnits.Count = 2 Then
                                For Each outdoorUnit As OutdoorUnit In _outdoorUnits
                                    If outdoorUnit.Master.SpecialActionKey <> OutdoorUnitSpecialActionKeys.None Then
                                        ghpWmulti = True
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
                If ghpWmulti Then
                    minRatio = GetGHP_WmultiMinimunCapacityRate(minRatio)
                End If
                ' In over-70 divisions an outdoor-to-indoor height error raises the upper ratio to
                ' 100, which overrides any value set above.
                If over70 Then
                    '70mオーバー区分の場合、室外-室内高低差エラーがあるとき容量比が変わる
                    If _lengthCheckItems.ContainsKey(TubingLengthCheckItemKeys.室外室内高低差) Then
                        If _lengthCheckItems(TubingLengthCheckItemKeys.室外室内高低差).IsError2 Then
                            maxRatio = 100
                            For Each outdoorUnit As OutdoorUnit In _outdoorUnits
                                If outdoorUnit.Master IsNot Nothing Then
                                    ' A model with no unit limit of its own falls back to its
                                    ' division's limit. A limit below 2 means a single-unit model,
                                    ' and one `Check` entry is added for the first such unit.
                                    Dim max As Integer = outdoorUnit.Master.MaxOutdoorUnits
                                    If max = 0 Then
                                        max = outdoorUnit.Master.Division.MaxOutdoorUnits
                                    End If
                                    If max < 2 Then
                                        Dim errMsg As String = _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 73).Replace("|", " ")
                                        errMsg &= " " & _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 71)
                                        _errorLists.Add(ErrorListTypeKeys.GHP_高低差70m_マルチ_室外機容量, _
                                        errMsg, ErrorLevelKeys.Check, Nothing)
                                        Exit For
                                    End If
                                End If
                            Next
                            'ハイフレッシュの容量制限(マルチ・効率・大空間)
                            Dim hasHighFresh As Boolean = False
                            ' The first indoor unit that has the high-fresh flag on its model or
                            ' its model division, or is rated at 8 horsepower or more, adds one
                            ' entry and stops the loop. The flag is not reset between units.
                            For Each room As IndoorUnit In _indoorUnits
                                If room.Master IsNot Nothing Then
                                    If room.Master.HighFreshFlg OrElse room.MasterDivision.HighFreshFlg Then
                                        hasHighFresh = True
                                    End If
                                    If room.Master.HorsePower >= 8 Then
                                        hasHighFresh = True
                                    End If
                                    If hasHighFresh Then
                                        Dim errMsg As String = _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 74).Replace("|", " ")
                                        errMsg &= " " & _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 71)
                                        _errorLists.Add(ErrorListTypeKeys.GHP_高低差70m_ハイフレッシュ_容量制限, _
                                        errMsg, ErrorLevelKeys.Exclamation, Nothing)
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If

                'パスワード管理は最大高低差が15m超えていたら70m区分と同じ容量比となる
                Dim ErrMsgAddition As String = ""
                ' For password-managed divisions, either height item reporting `IsError2` sets the
                ' upper ratio to 100. Only the indoor-to-indoor case adds the explanatory suffix
                ' to the ratio message.
                If Me.OutdoorUnitDivision IsNot Nothing Then
                    If Me.OutdoorUnitDivision.PasswordManegement Then
                        If _lengthCheckItems.ContainsKey(TubingLengthCheckItemKeys.室外室内高低差) Then
                            If _lengthCheckItems(TubingLengthCheckItemKeys.室外室内高低差).IsError2 Then
                                maxRatio = 100
                            End If
                        End If
                        If _lengthCheckItems.ContainsKey(TubingLengthCheckItemKeys.室内間高低差) Then
                            If _lengthCheckItems(TubingLengthCheckItemKeys.室内間高低差).IsError2 Then
                                maxRatio = 100
                                ErrMsgAddition = " (室内間最大高低差が15mを超えているため)"
                            End If
                        End If
                    End If
                End If
                '【冷媒配管】【操作配線】エベント時と同等の処理を実施
                If IsIndoorUnitVerticalInterval30m(Me.OutdoorUnitDivision) Then
                    ' Divisions that pass `IsIndoorUnitVerticalInterval30m` use the same
                    ' indoor-to-indoor rule, so the suffix can also be set here.
                    If _lengthCheckItems.ContainsKey(TubingLengthCheckItemKeys.室内間高低差) _
                        AndAlso _lengthCheckItems(TubingLengthCheckItemKeys.室内間高低差).IsError2 Then
                        maxRatio = 100
                        ErrMsgAddition = " (室内間最大高低差が15mを超えているため)"
                    End If
                End If
                ' The system's cooling capacity ratio, read through the default indexer, is
                ' compared with the limits. Example: 135 against a limit of 130 gives message 7236
                ' with both numbers and any height suffix. Because of `ElseIf`, only one ratio
                ' entry can be added.
                If Me(CoolHeatKeys.冷房) > maxRatio Then
                    Dim errMsg As String = _root.TextManager.GetFormattedText(7236, Me(CoolHeatKeys.冷房).ToString(), maxRatio.ToString())
                    _errorLists.Add(ErrorListTypeKeys.室内外容量比, _
                             errMsg & ErrMsgAddition, ErrorLevelKeys.Exclamation, Nothing)
                    ErrMsgAddition = ""
                ElseIf Me(CoolHeatKeys.冷房) < minRatio Then
                    ' The lower limit is printed with the format `#.##`, while the upper limit
                    ' uses plain `ToString`.
                    Dim errMsg As String = _root.TextManager.GetFormattedText(7237, Me(CoolHeatKeys.冷房).ToString(), minRatio.ToString("#.##"))
                    _errorLists.Add(ErrorListTypeKeys.室内外容量比, _
                             errMsg, ErrorLevelKeys.Exclamation, Nothing)
                End If
                'ハイフレッシュの設定で容量比の縛りが0.8～1.2
                Check_HighFresh(True, Nothing)
                '大空間の縛り
                If Me.OutdoorUnitDivision.Type = EnergyTypes.GHP Then
                    ' This selects by `Me.GroupKey`, not the division's group key. Floor-mix
                    ' checking runs for the mixed-floor group and the listed multi groups, and is
                    ' skipped on purpose for M1, M1 W-multi and S1 Excel Plus.
                    Select Case Me.GroupKey
                        Case OutdoorUnitGroupKeys.GHP_M1マルチフロア混合
                            Check_GHP_FloorMultiMix(True, Nothing)
                        Case OutdoorUnitGroupKeys.GHP_M1, OutdoorUnitGroupKeys.GHP_M1_Wマルチ, OutdoorUnitGroupKeys.GHP_S1_エクセルプラス
                            '何もしない
                        Case OutdoorUnitGroupKeys.GHP_T1マルチ, OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ,
                            OutdoorUnitGroupKeys.GHP_S3_エクセルプラス, OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル,
                            OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ_リニューアル, OutdoorUnitGroupKeys.GHP_T2マルチ,
                            OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム, OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル,
                            OutdoorUnitGroupKeys.GHP_U1マルチ, OutdoorUnitGroupKeys.GHP_U1マルチ_リニューアル,
                            OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ, OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ_リニューアル
                            Check_GHP_FloorMultiMix(True, Nothing)
                    End Select

                    'GHPの直膨コイル(35型及び55型のダンパー付きユニット)
                    Check_GHP_DirectExpansionCoil(True, Nothing)
                End If

                ' Refrigerant tubing checks run only for the full range or the tubing range, and
                ' only when tubes exist. The GHP routing checks further down need the connection
                ' errors written in this block first.
                If range = ErrorCheckRangeKeys.All Or range = ErrorCheckRangeKeys.冷媒配管 Then
                    If _tubes.Count > 0 Then
                        '配管接続チェック
                        If (_tubingError = True) Then
                            ' `_tubingError` is set elsewhere; this only turns it into a list
                            ' entry.
                            _errorLists.Add(ErrorListTypeKeys.冷媒配管接続, _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 6), _
                                             ErrorLevelKeys.Exclamation, Nothing)
                        End If
                        ' Only the first outdoor unit with no outgoing connection is reported, and
                        ' the entry points at that unit.
                        For Each outdoorUnit As OutdoorUnit In _outdoorUnits
                            If outdoorUnit.OutItems.Count = 0 Then
                                _errorLists.Add(ErrorListTypeKeys.冷媒配管接続, _
                                _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 7), _
                                ErrorLevelKeys.Exclamation, outdoorUnit)
                                Exit For
                            End If
                        Next
                        ' The same applies to indoor units with no incoming connection: one entry,
                        ' for the first such unit.
                        For Each indoorUnit As IndoorUnit In _indoorUnits
                            If indoorUnit.InItems.Count = 0 Then
                                _errorLists.Add(ErrorListTypeKeys.冷媒配管接続, _
                                _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 8), _
                                ErrorLevelKeys.Exclamation, indoorUnit)
                                Exit For
                            End If
                        Next
                        ' An indoor unit fed directly by a single 3-way tube is reported once, for
                        ' the first such unit.
                        For Each indoorUnit As IndoorUnit In _indoorUnits
                            If indoorUnit.InItems.Count = 1 AndAlso TypeOf indoorUnit.InItems.Item(0) Is Tube AndAlso _
                                DirectCast(indoorUnit.InItems.Item(0), Tube).Type = TubeTypes._3Way Then
                                _errorLists.Add(ErrorListTypeKeys.冷媒配管接続, _
                                _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 9), _
                                ErrorLevelKeys.Exclamation, indoorUnit)
                                Exit For
                            End If
                        Next
                        ' A header joint with two or more inputs stops the whole header scan after
                        ' one entry. Headers with a single input instead have each outgoing tube
                        ' checked, and every tube that leads straight into a `Branch` gets its own
                        ' entry.
                        For Each headerJoint As HeaderJoint In _headerJoints
                            If headerJoint.InItems.Count >= 2 Then
                                _errorLists.Add(ErrorListTypeKeys.冷媒配管接続, _
                                _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 10), _
                                ErrorLevelKeys.Exclamation, headerJoint)
                                Exit For
                            Else
                                If headerJoint.OutItems.Count > 0 Then
                                    For Each item As Object In headerJoint.OutItems
                                        If TypeOf item Is Tube Then
                                            Dim ct As Tube = DirectCast(item, Tube)
                                            If ct.OutItems.Count = 1 AndAlso TypeOf ct.OutItems(0) Is Branch Then
                                                Dim headerErrMsg As String = "ヘッダー分岐後に再分岐されています。"
                                                _errorLists.Add(ErrorListTypeKeys.冷媒配管接続, _
                                                headerErrMsg, _
                                                ErrorLevelKeys.Exclamation, ct)
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next
                        ' Any tube missing either end gives one entry with no target object, and
                        ' the scan stops there.
                        For Each tube As Tube In _tubes
                            If tube.InItems.Count = 0 Or tube.OutItems.Count = 0 Then
                                _errorLists.Add(ErrorListTypeKeys.冷媒配管接続, _
                                _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 11), _
                                ErrorLevelKeys.Exclamation, Nothing)
                                Exit For
                            End If
                        Next

                        ' Compares every straight segment of every tube with every segment of
                        ' every other tube. The first overlap found ends all four loops through
                        ' the `overLapTube` checks, so only one overlap is reported.
                        Dim overLapTube As Tube = Nothing
                        For Each tube As Tube In _tubes
                            If tube.Shape IsNot Nothing Then
                                Dim shape1 As SdoRightAnglePolylineShape = tube.Shape
                                For i As Integer = 0 To shape1.Vertexes.Count - 2

                                    Dim p1 As SdoPoint = shape1.Vertexes.Item(i)
                                    Dim p2 As SdoPoint = shape1.Vertexes.Item(i + 1)
                                    For Each tube2 As Tube In _tubes
                                        If tube2 IsNot tube AndAlso tube2.Shape IsNot Nothing Then
                                            Dim shape2 As SdoRightAnglePolylineShape = tube2.Shape
                                            For j As Integer = 0 To shape2.Vertexes.Count - 2
                                                Dim p3 As SdoPoint = shape2.Vertexes.Item(j)
                                                Dim p4 As SdoPoint = shape2.Vertexes.Item(j + 1)
                                                ' Two segments overlap when both lie on the same
                                                ' vertical or the same horizontal line and the
                                                ' midpoint of the other segment falls strictly
                                                ' between this segment's ends. Example: segment
                                                ' (10,0)-(10,100) against (10,40)-(10,60) has
                                                ' midpoint Y 50, which is inside 0 to 100, so the
                                                ' tube is flagged. A midpoint that sits exactly on
                                                ' an end point does not count.
                                                If p1.X = p2.X And p3.X = p4.X And p1.X = p3.X Then
                                                    Dim py As Double = (p3.Y + p4.Y) / 2
                                                    If (py > p1.Y And py < p2.Y) Or (py > p2.Y And py < p1.Y) Then
                                                        '2個以上の時いずれかであればエラーになるはずである
                                                        'minとmaxがどうでるかは不明なので
                                                        overLapTube = tube
                                                        Exit For
                                                    End If
                                                ElseIf p1.Y = p2.Y And p3.Y = p4.Y And p1.Y = p3.Y Then
                                                    Dim px As Double = (p3.X + p4.X) / 2
                                                    If (px > p1.X And px < p2.X) Or (px > p2.X And px < p1.X) Then
                                                        overLapTube = tube
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                        End If
                                        ' Stops checking further tubes for this segment once an
                                        ' overlap is found.
                                        If overLapTube IsNot Nothing Then
                                            Exit For
                                        End If
                                    Next
                                    If overLapTube IsNot Nothing Then
                                        Exit For
                                    End If
                                Next
                            End If
                            If overLapTube IsNot Nothing Then
                                Exit For
                            End If
                        Next
                        If overLapTube IsNot Nothing Then
                            _errorLists.Add(ErrorListTypeKeys.冷媒配管重複, _
                            "冷媒配管が重なっています。", _
                            ErrorLevelKeys.Exclamation, overLapTube)
                        End If

                        Dim tlcm As Talvato.SpgGlobalModule.TubingLengthCheckItem = Nothing
                        Dim maxTubeLength As Integer = 0

                        ' The main tube length limit is handled here, apart from the general
                        ' length loop, which skips this item.
                        If _lengthCheckItems.ContainsKey(TubingLengthCheckItemKeys.メイン配管長) Then
                            tlcm = _lengthCheckItems(TubingLengthCheckItemKeys.メイン配管長)
                            If tlcm.Value > tlcm.MaxValue Then
                                Dim IsMainTubeSize As Boolean = False
                                ' Outside the `PAC_BN1形W3WAY` group, a main tube that was sized up
                                ' above its base size excuses the length excess. A 2-way tube only
                                ' needs a larger gas pipe; other types need both gas and discharge
                                ' pipes larger. In the `PAC_BN1形W3WAY` group the excess is always
                                ' reported.
                                If Me.OutdoorUnitDivision.GroupKey <> OutdoorUnitGroupKeys.PAC_BN1形W3WAY Then
                                    If _mainTube IsNot Nothing AndAlso _mainTube.BaseMaster IsNot Nothing Then
                                        If _mainTube.SizeUpIndex > 0 Then
                                            If _mainTube.Type = TubeTypes._2Way Then
                                                If _mainTube.Master.GasPipeSize > _mainTube.BaseMaster.GasPipeSize Then
                                                    IsMainTubeSize = True
                                                End If
                                            Else
                                                If _mainTube.Master.GasPipeSize > _mainTube.BaseMaster.GasPipeSize And _
                                                    _mainTube.Master.DischargePipeSize > _mainTube.BaseMaster.DischargePipeSize Then
                                                    IsMainTubeSize = True
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                ' Message 7225 states the limit, not the measured length.
                                If IsMainTubeSize = False Then
                                    '室外機3口分岐の時　主配管長は出さない、リモコン中継の時もない
                                    Dim item As ErrorListItem
                                    item = _errorLists.Add(ErrorListTypeKeys.接続配管長,
                                            _root.TextManager.GetFormattedText(7225, tlcm.MaxValue.ToString()), _
                                            ErrorLevelKeys.Exclamation, Nothing)
                                End If
                            End If
                        End If
                        Dim errMsg As String
                        ' Turns each length check item into entries. The main tube, equivalent
                        ' length and both concentration items are skipped because they are
                        ' reported elsewhere in this method.
                        For Each tlm As Talvato.SpgGlobalModule.TubingLengthCheckItem In _lengthCheckItems.Values
                            Select Case tlm.ItemType
                                Case TubingLengthCheckItemKeys.メイン配管長,
                                     TubingLengthCheckItemKeys.最大配管相当長,
                                     TubingLengthCheckItemKeys.限界濃度, _
                                     TubingLengthCheckItemKeys.限界濃度_最下階
                                    'チェックしない
                                Case TubingLengthCheckItemKeys.第一分岐から最長最短
                                    ' The generic message 7213 is built from the item's label
                                    ' text, the value and the limit, each followed by a suffix
                                    ' read from the resource two keys after `TextKey`. Values are
                                    ' formatted with `#.#`.
                                    If tlm.IsError Then
                                        errMsg = ""
                                        Dim u As String = _root.TextManager.GetText(CType(tlm.TextKey + 2, TextResourceKeys))
                                        errMsg = _root.TextManager.GetFormattedText(7213, _
                                                    _root.TextManager.GetText(tlm.TextKey), _
                                                    tlm.Value.ToString("#.#") & u, _
                                                    tlm.MaxValue.ToString("#.#") & u)
                                        'パスワード関連の容量比%縛り変更の時は 室内間最大高低差が15m以上は70mオーバー区分と同じとなり
                                        '第一分岐から最長-最短が50mを超えている場合は対応不可となる。
                                        '但し注釈が入る、40m->50m以下しか無いので問題無し注釈のみ表示
                                        If (Me.OutdoorUnitDivision IsNot Nothing AndAlso Me.OutdoorUnitDivision.PasswordManegement) OrElse _
                                            IsIndoorUnitVerticalInterval30m(Me.OutdoorUnitDivision) Then
                                            ' The height note is only added when the limit is
                                            ' below 50.
                                            If tlm.MaxValue < 50 Then
                                                errMsg &= " (室内間最大高低差が15mを超えているため)"
                                            End If
                                        End If
                                        _errorLists.Add(ErrorListTypeKeys.第一分岐から最長最短, _
                                                        errMsg, _
                                                        ErrorLevelKeys.Exclamation, Nothing)
                                    Else
                                        ' When the first-branch item is within its limit, most
                                        ' groups get a stricter advisory. The listed PAC groups
                                        ' are left out.
                                        If Me.OutdoorUnitDivision IsNot Nothing Then
                                            Select Case Me.OutdoorUnitDivision.GroupKey
                                                Case OutdoorUnitGroupKeys.PAC_UX4_2WAY, OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル, _
                                                    OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用, OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ, _
                                                    OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル, OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル, _
                                                    OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル, OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル, _
                                                    OutdoorUnitGroupKeys.PAC_UX5_2WAY, OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル, OutdoorUnitGroupKeys.PAC_UXPR5_2WAY, _
                                                    OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル, _
                                                    OutdoorUnitGroupKeys.PAC_ULR5_2WAY, OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル
                                                    'PAでもここのところは相違する、GHPは分岐室内間指定ならPA4と同じだと思う
                                                Case Else
                                                    Dim tv50 As New Decimal(50)
                                                    Dim tv40 As New Decimal(40)
                                                    ' Only divisions whose limit is exactly 50 get this
                                                    ' advisory. `MaxValue2` is written back onto the
                                                    ' shared item as 40, and a value above it gives a
                                                    ' `Check` entry. Example: 45 m passes the 50 m limit
                                                    ' but is over 40 m, so the size-up notice appears.
                                                    If Me.OutdoorUnitDivision.MaxFirstBranchLongestShortest = CDbl(tv50) Then
                                                        tlm.MaxValue2 = CDbl(tv40)
                                                        If tlm.Value > tlm.MaxValue2 Then
                                                            errMsg = ""
                                                            errMsg = "第一分岐から最長-最短が 40mを超えています。"
                                                            errMsg &= "液管、ガス管を１ランクサイズアップする箇所があります。（詳細は空調設備設計資料を参照してください。）"
                                                            _errorLists.Add(ErrorListTypeKeys.第一分岐から最長最短, _
                                                                            errMsg, _
                                                                            ErrorLevelKeys.Check, Nothing)
                                                        End If
                                                    End If
                                            End Select
                                        End If
                                    End If

                                ' A hard height error uses the generic message. Otherwise the
                                ' password-managed and over-70 notes below may be added.
                                Case TubingLengthCheckItemKeys.室外室内高低差
                                    If tlm.IsError Then
                                        errMsg = ""
                                        Dim u As String = _root.TextManager.GetText(CType(tlm.TextKey + 2, TextResourceKeys))
                                        errMsg = _root.TextManager.GetFormattedText(7213, _
                                                    _root.TextManager.GetText(tlm.TextKey), _
                                                    tlm.Value.ToString("#.#") & u, _
                                                    tlm.MaxValue.ToString("#.#") & u)
                                        _errorLists.Add(ErrorListTypeKeys.冷媒配管長_据付高低差, _
                                                        errMsg, _
                                                        ErrorLevelKeys.Exclamation, Nothing)
                                    Else
                                        If Me.OutdoorUnitDivision IsNot Nothing Then
                                            If Me.OutdoorUnitDivision.PasswordManegement Then
                                                ' Password-managed divisions with a 90 limit add an
                                                ' `Information` note when `IsError2` is set. A limit
                                                ' of -60 adds a note when the value goes below -40.
                                                If tlm.MaxValue = 90 AndAlso tlm.IsError2 Then
                                                    Dim errMsg2 As String = "室外-室内 最大高低差が50mを超えています。"
                                                    errMsg2 &= "特注対応となりますので、別途お問い合わせください。"
                                                    _errorLists.Add(ErrorListTypeKeys.冷媒配管長_据付高低差, _
                                                                    errMsg2, _
                                                                    ErrorLevelKeys.Information, Nothing)
                                                ElseIf tlm.MaxValue = -60 AndAlso tlm.Value < -40 Then
                                                    Dim errMsg2 As String = "室外-室内 最大高低差が-40mを超えています。"
                                                    errMsg2 &= "特注対応となりますので、別途お問い合わせください。"
                                                    _errorLists.Add(ErrorListTypeKeys.冷媒配管長_据付高低差, _
                                                                    errMsg2, _
                                                                    ErrorLevelKeys.Information, Nothing)
                                                End If
                                            End If
                                        End If
                                        ' The over-70 note can be added in addition to the
                                        ' password-managed note above, so the same text may appear
                                        ' twice.
                                        If over70 = True AndAlso tlm.IsError2 Then
                                            Dim errMsg2 As String = "室外-室内 最大高低差が50mを超えています。"
                                            errMsg2 &= "特注対応となりますので、別途お問い合わせください。"
                                            _errorLists.Add(ErrorListTypeKeys.冷媒配管長_据付高低差, _
                                                            errMsg2, _
                                                            ErrorLevelKeys.Information, Nothing)
                                        End If

                                    End If
                                ' The indoor-to-indoor height item follows the same pattern as the
                                ' outdoor-to-indoor one.
                                Case TubingLengthCheckItemKeys.室内間高低差
                                    If tlm.IsError Then
                                        errMsg = ""
                                        Dim u As String = _root.TextManager.GetText(CType(tlm.TextKey + 2, TextResourceKeys))
                                        errMsg = _root.TextManager.GetFormattedText(7213, _
                                                    _root.TextManager.GetText(tlm.TextKey), _
                                                    tlm.Value.ToString("#.#") & u, _
                                                    tlm.MaxValue.ToString("#.#") & u)
                                        _errorLists.Add(ErrorListTypeKeys.冷媒配管長_据付高低差, _
                                                        errMsg, _
                                                        ErrorLevelKeys.Exclamation, Nothing)
                                    Else
                                        If Me.OutdoorUnitDivision IsNot Nothing Then
                                            If Me.OutdoorUnitDivision.PasswordManegement Then
                                                ' Password-managed divisions get two entries for an
                                                ' `IsError2` height: a `Check` notice to size the
                                                ' pipe up by hand and an `Information` note about
                                                ' special handling.
                                                If tlm.IsError2 Then
                                                    Dim errMsg2 As String = "室内間最大高低差が15mを超える部分は手動で配管を１ランクアップしてください。"
                                                    _errorLists.Add(ErrorListTypeKeys.冷媒配管長_据付高低差, _
                                                                    errMsg2, _
                                                                    ErrorLevelKeys.Check, Nothing)
                                                    errMsg2 = "室内間最大高低差が15mを超えています。"
                                                    errMsg2 &= "特注対応となりますので、別途お問い合せください。"
                                                    _errorLists.Add(ErrorListTypeKeys.冷媒配管長_据付高低差, _
                                                                    errMsg2, _
                                                                    ErrorLevelKeys.Information, Nothing)
                                                End If
                                            End If
                                        End If
                                        '【冷媒配管】【操作配線】エベント時と同等の処理を実施
                                        If IsIndoorUnitVerticalInterval30m(Me.OutdoorUnitDivision) AndAlso _
                                        tlm.IsError2 Then
                                            ' The vertical-interval-30m divisions add the same
                                            ' manual size-up `Check` notice. When a division also
                                            ' counts as password-managed, this text is added
                                            ' twice.
                                            Dim errMsg2 As String = "室内間最大高低差が15mを超える部分は手動で配管を１ランクアップしてください。"
                                            _errorLists.Add(ErrorListTypeKeys.冷媒配管長_据付高低差, _
                                                            errMsg2, _
                                                            ErrorLevelKeys.Check, Nothing)
                                        End If
                                    End If
                                ' Every remaining item is reported only on a hard error, using the
                                ' generic message 7213.
                                Case Else
                                    If tlm.IsError Then
                                        errMsg = ""
                                        Dim u As String = _root.TextManager.GetText(CType(tlm.TextKey + 2, TextResourceKeys))
                                        errMsg = _root.TextManager.GetFormattedText(7213, _
                                                    _root.TextManager.GetText(tlm.TextKey), _
                                                    tlm.Value.ToString("#.#") & u, _
                                                    tlm.MaxValue.ToString("#.#") & u)
                                        _errorLists.Add(ErrorListTypeKeys.冷媒配管長_据付高低差, _
                                                        errMsg, _
                                                        ErrorLevelKeys.Exclamation, Nothing)
                                    End If
                            End Select
                        Next
                        ' `IsUXEquipment1600` systems also check a second item collection. The
                        ' outdoor-to-indoor height item is handled as above, and every other item
                        ' falls into the generic branch.
                        If IsUXEquipment1600 Then
                            For Each tlm As Talvato.SpgGlobalModule.TubingLengthCheckItem In _eqLengthCheckItems2.Values
                                Select Case tlm.ItemType
                                    Case TubingLengthCheckItemKeys.メイン配管長,
                                         TubingLengthCheckItemKeys.最大配管相当長,
                                         TubingLengthCheckItemKeys.限界濃度,
                                         TubingLengthCheckItemKeys.限界濃度_最下階
                                        'チェックしない
                                    Case TubingLengthCheckItemKeys.室外室内高低差
                                        If tlm.IsError Then
                                            errMsg = ""
                                            Dim u As String = _root.TextManager.GetText(CType(tlm.TextKey + 2, TextResourceKeys))
                                            errMsg = _root.TextManager.GetFormattedText(7213, _
                                                        _root.TextManager.GetText(tlm.TextKey), _
                                                        tlm.Value.ToString("#.#") & u, _
                                                        tlm.MaxValue.ToString("#.#") & u)
                                            _errorLists.Add(ErrorListTypeKeys.冷媒配管長_据付高低差, _
                                                            errMsg, _
                                                            ErrorLevelKeys.Exclamation, Nothing)
                                        Else
                                            If Me.OutdoorUnitDivision IsNot Nothing Then
                                                If Me.OutdoorUnitDivision.PasswordManegement Then
                                                    If tlm.MaxValue = 90 AndAlso tlm.IsError2 Then
                                                        Dim errMsg2 As String = "室外-室内 最大高低差が50mを超えています。"
                                                        errMsg2 &= "特注対応となりますので、別途お問い合わせください。"
                                                        _errorLists.Add(ErrorListTypeKeys.冷媒配管長_据付高低差, _
                                                                        errMsg2, _
                                                                        ErrorLevelKeys.Information, Nothing)
                                                    ElseIf tlm.MaxValue = -60 AndAlso tlm.Value < -40 Then
                                                        Dim errMsg2 As String = "室外-室内 最大高低差が-40mを超えています。"
                                                        errMsg2 &= "特注対応となりますので、別途お問い合わせください。"
                                                        _errorLists.Add(ErrorListTypeKeys.冷媒配管長_据付高低差, _
                                                                        errMsg2, _
                                                                        ErrorLevelKeys.Information, Nothing)
                                                    End If
                                                End If
                                            End If
                                            If over70 = True AndAlso tlm.IsError2 Then
                                                Dim errMsg2 As String = "室外-室内 最大高低差が50mを超えています。"
                                                errMsg2 &= "特注対応となりますので、別途お問い合わせください。"
                                                _errorLists.Add(ErrorListTypeKeys.冷媒配管長_据付高低差, _
                                                                errMsg2, _
                                                                ErrorLevelKeys.Information, Nothing)
                                            End If

                                        End If
                                    Case Else
                                        If tlm.IsError Then
                                            errMsg = ""
                                            Dim u As String = _root.TextManager.GetText(CType(tlm.TextKey + 2, TextResourceKeys))
                                            errMsg = _root.TextManager.GetFormattedText(7213, _
                                                        _root.TextManager.GetText(tlm.TextKey), _
                                                        tlm.Value.ToString("#.#") & u, _
                                                        tlm.MaxValue.ToString("#.#") & u)
                                            _errorLists.Add(ErrorListTypeKeys.冷媒配管長_据付高低差, _
                                                            errMsg, _
                                                            ErrorLevelKeys.Exclamation, Nothing)
                                        End If
                                End Select
                            Next
                        End If
                    End If

                    'GHP 配管、配線取り回し限界 第５章
                    If Me.OutdoorUnitDivision.Type = EnergyTypes.GHP Then
                        'ここから直接配管⇒操作配線の切り替え対象です
                        '冷媒配管接続でエラーがあれば出さない
                        Dim doIt As Boolean = True
                        ' The GHP routing checks are skipped when the list already holds a
                        ' connection error, because the routing is not reliable then. This depends
                        ' on the connection checks above having already run.
                        For Each el As ErrorListItem In _errorLists
                            If el.ErrorTypeKey = ErrorListTypeKeys.冷媒配管接続 Then
                                doIt = False
                                Exit For
                            End If
                        Next
                        If doIt Then
                            'GHPのT1Single　T2SingleのリニューアルRAP/通信ユニットの表示　2014/01/28
                            Select Case OutDoorUnitDivisionID
                                ' For these specific division IDs, the RAP valve kit check is run.
                                Case 10002, 10011
                                    Check_GHP_SYSTEM2_SYSTEM3_RAPValveKit(True, Nothing)
                                Case 10003, 10012
                                    Check_GHP_SYSTEM2_SYSTEM3_RAPValveKit(True, Nothing)
                            End Select
                            'GHPT1マルチ　SYSTEM2/SYSTEM3のリニューアルRAP/通信ユニットの表示
                            Select Case GetTseriesMultitType()
                                ' T-series multi systems of type System2 or System3 get the same
                                ' RAP valve kit check. A system matching both selects runs it
                                ' twice.
                                Case TseriesGHPType.System2
                                    Check_GHP_SYSTEM2_SYSTEM3_RAPValveKit(True, Nothing)
                                Case TseriesGHPType.System3
                                    Check_GHP_SYSTEM2_SYSTEM3_RAPValveKit(True, Nothing)
                            End Select
                            'GHPのリニューアル SYSTEM3の室内機合計
                            Check_GHP_SYSTEM3_IndoorUnitCapacityTotal(True, Nothing)
                        End If

                        ' Each compound solenoid valve's downstream indoor capacity is compared
                        ' with the valve's total limit. Only the first valve over its limit is
                        ' reported.
                        For Each cs As CompoundSolenoidValve In Me.CompoundSolenoidValves
                            Dim cap As Double = GetBottomConnectedIndoorUnitsCapacity(cs, False, Nothing)
                            If cap > cs.Master.MaxCapacity Then
                                Dim s As String = "集合電磁弁に接続されている室内機の合計容量が制限値(" & cs.Master.MaxCapacity.ToString("0") & "kW)を超過しています。"
                                _errorLists.Add(ErrorListTypeKeys.GHP_集合電磁弁接続室内機容量超過, s, ErrorLevelKeys.Exclamation, cs)
                                Exit For
                            End If
                        Next
                        ' Each indoor unit below a valve is checked against the valve's per-port
                        ' limit. The inner `Exit For` stops after one unit per valve, so each
                        ' valve can add one entry.
                        For Each cs As CompoundSolenoidValve In Me.CompoundSolenoidValves
                            For Each ic As IndoorUnit In GetBottomConnectedIndoorUnits(cs)
                                If Convert.ToDouble(ic.GetCapacity(CoolHeatKeys.冷房)) > cs.Master.PortMaxCapacity Then
                                    Dim s As String = "集合電磁弁に接続されている室内機の容量が制限値(" & cs.Master.PortMaxCapacity.ToString() & "kW)を超過しています。"
                                    _errorLists.Add(ErrorListTypeKeys.GHP_集合電磁弁接続室内機容量超過, s, ErrorLevelKeys.Exclamation, ic)
                                    Exit For
                                End If
                            Next
                        Next


                        '直接配管⇒操作配線の切り替え　ここまで、終わり

                        If Me.OperationMode = Talvato.SpgGlobalModule.OperationModeKeys.リニューアル Then
                            ' In renewal mode, the first indoor unit whose continuous φ6.35 liquid
                            ' run is longer than 15 m adds one entry.
                            For Each indoor As IndoorUnit In Me.IndoorUnits
                                Dim cap As Double = GetConnectedLiquidTube6point35Length(indoor)
                                If cap > 15 Then
                                    Dim s As String = "連続したφ6.35の合計配管長が15ｍを超えています。"
                                    _errorLists.Add(ErrorListTypeKeys.GHP_リニューアル_室内配管_6_35_15超, s, ErrorLevelKeys.Exclamation, Nothing)
                                    Exit For
                                End If
                            Next
                            ' Pairs indoor units that hang off the same two-outlet final branch.
                            ' The sibling unit is added to this list so the pair is not checked a
                            ' second time from the other side.
                            Dim allreadyControlled As New List(Of IndoorUnit)
                            For Each indoor As IndoorUnit In Me.IndoorUnits
                                If allreadyControlled.Contains(indoor) = False Then
                                    allreadyControlled.Add(indoor)
                                    '最終分岐チェック
                                    If indoor.InItems.Count > 0 AndAlso TypeOf indoor.InItems.Item(0) Is Tube Then
                                        ' This only handles an indoor unit whose first input is a
                                        ' tube coming from a branch; other layouts are not paired.
                                        Dim subTube As Tube = DirectCast(indoor.InItems.Item(0), Tube)
                                        Dim branch As Branch = Nothing
                                        If subTube.InItems.Count > 0 AndAlso TypeOf subTube.InItems.Item(0) Is Branch Then
                                            branch = DirectCast(subTube.InItems.Item(0), Branch)
                                        End If
                                        If subTube IsNot Nothing AndAlso branch IsNot Nothing Then
                                            If branch.OutItems.Count = 2 Then
                                                Dim semiTube As Tube = Nothing
                                                ' Takes the branch's other outlet as the sibling
                                                ' tube. When the first outlet is not this unit's
                                                ' tube, the first outlet itself is taken.
                                                If branch.OutItems.Item(0) Is subTube AndAlso TypeOf branch.OutItems.Item(1) Is Tube Then
                                                    semiTube = DirectCast(branch.OutItems.Item(1), Tube)
                                                ElseIf TypeOf branch.OutItems.Item(0) Is Tube Then
                                                    semiTube = DirectCast(branch.OutItems.Item(0), Tube)
                                                End If
                                                If semiTube IsNot Nothing Then
                                                    Dim indoor2 As IndoorUnit = Nothing
                                                    If semiTube.OutItems.Count > 0 AndAlso TypeOf semiTube.OutItems.Item(0) Is IndoorUnit Then
                                                        indoor2 = DirectCast(semiTube.OutItems.Item(0), IndoorUnit)
                                                        allreadyControlled.Add(indoor2)
                                                        ' An elevation of 0 or less is replaced by the
                                                        ' system's elevation before the compare.
                                                        Dim el1 As Double = CDbl(IIf(indoor.Elevation > 0, indoor.Elevation, Me.Elevation))
                                                        Dim el2 As Double = CDbl(IIf(indoor2.Elevation > 0, indoor2.Elevation, Me.Elevation))
                                                        Dim dif As Double = 0
                                                        ' When the signs differ, the absolute values are
                                                        ' added; otherwise the plain difference is used.
                                                        ' Example: +3 and -2 give 5, and +3 and +1 give 2.
                                                        ' `Math.Sign` of 0 is 0, so 0 against +3 uses the
                                                        ' sum path, which gives the same 3.
                                                        If Math.Sign(el1) <> Math.Sign(el2) Then
                                                            '一方が-一方が+の場合は土台が0である
                                                            dif = Math.Abs(el1) + Math.Abs(el2)
                                                        Else
                                                            '両方+ 又は両方-
                                                            dif = Math.Abs(el1 - el2)
                                                        End If
                                                        ' Only the first pair more than 4 m apart is
                                                        ' reported, and the scan then stops.
                                                        If dif > 4 Then
                                                            Dim s As String = "最終分岐後の室内機間高低差が4mを超えています。"
                                                            _errorLists.Add(ErrorListTypeKeys.GHP_リニューアル_最終分岐_室内間高低差_4m超, s, ErrorLevelKeys.Exclamation, Nothing)
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                            'パイプの下流に接続される室内機容量合計は8.0kW以下かどうか
                            For Each tube As Tube In Me.Tubes
                                Dim lg As Decimal = 0
                                ' Only tubes whose renewal liquid pipe text parses to exactly 6.35
                                ' are checked. Text that does not parse is skipped.
                                If Decimal.TryParse(tube.RenewalLiquidPipe, lg) AndAlso lg = CType(6.35, Decimal) Then
                                    Dim indoorList As List(Of IndoorUnit) = Me.GetBottomConnectedIndoorUnits(tube)
                                    Dim c As Decimal = 0
                                    For Each indoor As IndoorUnit In indoorList
                                        c += indoor.GetCapacity(CoolHeatKeys.冷房)
                                    Next
                                    ' The cooling capacities of all indoor units below the tube
                                    ' are added up. Example: 3.6 kW plus 5.0 kW gives 8.6 kW,
                                    ' which is over 8 and adds the one entry this loop allows.
                                    If c > 8 Then
                                        Dim s As String = "φ6.35配管に接続される室内機合計容量が8.0kWを超えています。"
                                        _errorLists.Add(ErrorListTypeKeys.GHP_リニューアル_6_35配管接続室内機合計容量_8kw超, s, ErrorLevelKeys.Exclamation, Nothing)
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If

                '--------------------------------------------------------
                'エラーチェック（操作配線）
                If range = ErrorCheckRangeKeys.All Or range = ErrorCheckRangeKeys.操作配線 Then
                    ' For non-multi divisions this set holds both outdoor and indoor pins. Wires
                    ' that go straight between units are then left out of the terminal count.
                    Dim outdoorUnitPin As New List(Of SdoPoint)    '<---【5.6】 複数行指定する
                    If _outdoorUnits.Typical.MasterDivision.IsMulti = False Then
                        For Each outdoorUnit As OutdoorUnit In _outdoorUnits
                            If outdoorUnit.Shape IsNot Nothing Then
                                outdoorUnitPin.Add(DirectCast(outdoorUnit.Shape, SdoShape).Pin)
                            End If
                        Next
                        For Each indoorUnit As IndoorUnit In _indoorUnits
                            If indoorUnit.Shape IsNot Nothing Then
                                outdoorUnitPin.Add(DirectCast(indoorUnit.Shape, SdoShape).Pin)
                            End If
                        Next
                    End If
                    Dim pointCount As New SdoPointAndCountArray
                    ' Counts how many wire ends, relay boards and link systems meet at each point.
                    ' Wires with both ends on outdoor unit pins are not counted. In non-multi
                    ' divisions, wires with both ends on any unit pin are not counted either.
                    For Each conwire As ControlWire In _controlWires
                        '分岐端子台で終わる配線は対象外とする
                        If outdoorUnitPins.Contains(DirectCast(conwire.Shape, SdoShape).Vertexes.Item(0)) And _
                            outdoorUnitPins.Contains(DirectCast(conwire.Shape, SdoShape).Vertexes.Item(DirectCast(conwire.Shape, SdoShape).Vertexes.Count - 1)) Then

                        ElseIf _outdoorUnits.Typical.MasterDivision.IsMulti = False Then
                            If outdoorUnitPin.Contains(DirectCast(conwire.Shape, SdoShape).Vertexes.Item(0)) And _
                                outdoorUnitPin.Contains(DirectCast(conwire.Shape, SdoShape).Vertexes.Item(DirectCast(conwire.Shape, SdoShape).Vertexes.Count - 1)) Then
                            Else

                                pointCount.Add(DirectCast(conwire.Shape, SdoShape).Vertexes.Item(0), conwire)
                                pointCount.Add(DirectCast(conwire.Shape, SdoShape).Vertexes.Item(DirectCast(conwire.Shape, SdoShape).Vertexes.Count - 1), conwire)
                            End If
                        ElseIf _outdoorUnits.Typical.MasterDivision.IsMulti = True Then

                            ' Multi divisions count every remaining wire at both of its end
                            ' points.
                            pointCount.Add(DirectCast(conwire.Shape, SdoShape).Vertexes.Item(0), conwire)
                            pointCount.Add(DirectCast(conwire.Shape, SdoShape).Vertexes.Item(DirectCast(conwire.Shape, SdoShape).Vertexes.Count - 1), conwire)
                        End If
                    Next
                    ' Indoor and outdoor units with a relay board add their own pin as one more
                    ' connection at that point.
                    For Each indoorUnit As IndoorUnit In _indoorUnits
                        If indoorUnit.RelayBoard Then
                            pointCount.Add(DirectCast(indoorUnit.Shape, SdoShape).Pin, indoorUnit)
                        End If
                    Next
                    For Each outdoorUnit As OutdoorUnit In _outdoorUnits
                        If outdoorUnit.RelayBoard Then
                            pointCount.Add(DirectCast(outdoorUnit.Shape, SdoShape).Pin, outdoorUnit)
                        End If
                    Next
                    ' A link system adds one connection at its first vertex.
                    For Each linkSystem As LinkSystem In _linkSystems
                        pointCount.Add(DirectCast(linkSystem.Shape, SdoShape).Vertexes.Item(0), linkSystem)
                    Next
                    ' Every point with more than three connections gets its own entry, which
                    ' points at the object with index 1 in that point's tag list. Example: four
                    ' wires ending at one terminal gives a count of 4, which is over the limit.
                    For i As Integer = 0 To pointCount.Count - 1
                        If pointCount.Item(i).Count > 3 Then
                            _errorLists.Add(ErrorListTypeKeys.分岐端子台接続数, _
                            _root.TextManager.GetFormattedText(7248, (4).ToString()), _
                            ErrorLevelKeys.Exclamation, pointCount.Item(i).Tags.Item(1))
                        End If
                    Next

                    'グループ操作配線

                    If Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_BN1形W3WAY Then

                        ' Group control wiring runs first; the indoor unit error states read below
                        ' are expected to be up to date after it.
                        Check_GroupControlWire()

                        ' At most one remote controller entry comes from this loop, because every
                        ' `Exit For`, including those inside the `Select`, leaves the whole loop.
                        For Each indoorUnit As IndoorUnit In Me.IndoorUnits
                            Select Case indoorUnit.RemoteControllerError
                                Case IndoorUnit.RemoteControllerErrorState.グループ配線エラー
                                    _errorLists.Add(ErrorListTypeKeys.BN1_3WAY_リモコンエラー, _
                                                    _root.TextManager.GetText(7240), _
                                                    ErrorLevelKeys.Exclamation, indoorUnit)
                                    Exit For
                                Case IndoorUnit.RemoteControllerErrorState.リモコン台数エラー
                                    _errorLists.Add(ErrorListTypeKeys.BN1_3WAY_リモコンエラー, _
                                                    _root.TextManager.GetText(7238), _
                                                    ErrorLevelKeys.Exclamation, indoorUnit)
                                    Exit For
                            End Select
                            If indoorUnit.GroupControlWiringError Then
                                _errorLists.Add(ErrorListTypeKeys.BN1_3WAY_リモコンエラー, _
                                _root.TextManager.GetText(7239), _
                                ErrorLevelKeys.Exclamation, _
                                indoorUnit)
                                Exit For
                            End If
                        Next
                    End If
                End If
                '--------------------------------------------------------
                'エラーチェック（電源配線）
                If range = ErrorCheckRangeKeys.All Or range = ErrorCheckRangeKeys.電源配線 Then
                    ' Power wiring is checked only for GHP divisions and PAC multi divisions.
                    If Me.OutdoorUnitDivision.Type = EnergyTypes.GHP OrElse _
                        (Me.OutdoorUnitDivision.Type = EnergyTypes.PAC AndAlso Me.OutdoorUnitDivision.IsMulti) Then
                        ' Each power switch whose downstream objects are indoor units is checked.
                        ' The first switch over the current limit adds one entry.
                        For Each powerSwitch As PowerSwitch In Me.PowerSwitches
                            '事象：電力供給配線の案件
                            If GetPowerSupplyWiringBottomConnectedObjectType(powerSwitch) = ObjectTypeKeys.室内機 Then
                                '事象：室内合計電流が15Aを越える
                                Select Case Me.OutdoorUnitDivision.GroupKey
                                    ' The listed groups are exempt from the 15 A indoor current
                                    ' limit.
                                    Case OutdoorUnitGroupKeys.PAC_UX4_設備用, OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル
                                    Case OutdoorUnitGroupKeys.GHP_T1シングル, OutdoorUnitGroupKeys.GHP_T1シングル_リニューアル,
                                     OutdoorUnitGroupKeys.GHP_T1大容量, OutdoorUnitGroupKeys.GHP_T1大容量_リニューアル,
                                     OutdoorUnitGroupKeys.GHP_T2大容量, OutdoorUnitGroupKeys.GHP_T2大容量_リニューアル,
                                     OutdoorUnitGroupKeys.GHP_U1シングル, OutdoorUnitGroupKeys.GHP_U1シングル_リニューアル,
                                     OutdoorUnitGroupKeys.GHP_U1大容量, OutdoorUnitGroupKeys.GHP_U1大容量_リニューアル,
                                     OutdoorUnitGroupKeys.GHP_マルチ_リニューアル32HP,
                                     OutdoorUnitGroupKeys.GHP_Wマルチ_リニューアル60HP,
                                     OutdoorUnitGroupKeys.GHP_U1ハイパワープラスシングル, OutdoorUnitGroupKeys.GHP_U1ハイパワープラスシングル_リニューアル,
                                     OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量, OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量_リニューアル
                                    Case Else
                                        ' Example: 9.5 A plus 6.0 A downstream gives 15.5 A, which
                                        ' is above 15 and adds the entry.
                                        Dim totalCurrent As Double = GetBottomConnectedTotalElectricCurrent(powerSwitch)
                                        If totalCurrent > 15 Then
                                            Dim errMsg As String = "室内の合計電流が15Aを超えています。" & ControlChars.NewLine & _
                                                "合計電流が15A以下になるように別電源を設けてください。"

                                            _errorLists.Add(ErrorListTypeKeys.室内合計電流オーバー, _
                                                            errMsg, _
                                                            ErrorLevelKeys.Exclamation, Nothing)
                                            Exit For
                                        End If
                                End Select
                            End If
                        Next
                    End If
                End If
            End If
        Else
            ' With no outdoor unit division chosen, only this `Information` entry is added before
            ' the common checks.
            _errorLists.Add(ErrorListTypeKeys.室外機接続台数, _
            _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 12), _
            ErrorLevelKeys.Information, Nothing)
        End If
' Reached after the division block or directly from the missing-model `GoTo`. Every check from
' here on runs on every path.
CommonCheck:
        '再設定しないエラー
        If _outdoorUnits.Count > 0 Then
            ' The large-capacity rule is skipped when a mixed multi-floor error is already in the
            ' list.
            Dim maultiFloor As Boolean = False
            For Each error1 As ErrorListItem In _errorLists
                If error1.ErrorTypeKey = ErrorListTypeKeys.GHP_マルチフロア混在設置_224_280複数 Then
                    maultiFloor = True
                    Exit For
                End If
            Next
            If maultiFloor = False Then
                ' Models flagged `SingleInstallationLargeIndoorUnit` allow at most one indoor unit
                ' of 22.4 kW or more in cooling. Example: two 28 kW units give a count of 2, which
                ' is an error, while one 28 kW unit with several 5.6 kW units is fine.
                If Me.OutdoorUnits.Typical.Master IsNot Nothing AndAlso Me.OutdoorUnits.Typical.Master.SingleInstallationLargeIndoorUnit Then
                    Dim totalAirConditionerCount As Integer = 0
                    For Each indoorUnit As IndoorUnit In _indoorUnits
                        If indoorUnit.GetCapacity(CoolHeatKeys.冷房) >= 22.4 Then
                            totalAirConditionerCount += 1
                        End If
                    Next
                    If totalAirConditionerCount > 1 Then
                        _errorLists.Add(ErrorListTypeKeys.大容量室内機単独設置, _
                        OutdoorUnitDivision.Text & "には22.4kW以上の室内機を複数台設置することはできません。", _
                        ErrorLevelKeys.Exclamation, Nothing)
                    End If
                End If
            End If
        End If

        ' Renewal mode reports out-of-range tubing sizes with a single entry, whatever
        ' `TubingSizeErrorCount` is.
        If OperationMode = OperationModeKeys.リニューアル AndAlso TubingSizeErrorCount > 0 Then
            Dim s1 As String = "許容範囲外の配管サイズがあります。"
            _errorLists.Add(ErrorListTypeKeys.リニューアル判定_配管サイズエラー, s1, ErrorLevelKeys.Exclamation, Nothing)
        End If

        If OperationMode = OperationModeKeys.リニューアル Then
            For Each tb As Tube In _tubes
                ' The main tube is not compared with itself. With more than one outdoor unit,
                ' tubes leaving an outdoor unit are skipped as well.
                If tb IsNot _mainTube Then
                    If _outdoorUnits.Count > 1 And tb.InItems.Count > 0 AndAlso TypeOf tb.InItems.Item(0) Is OutdoorUnit Then
                        Continue For
                    End If
                    '室外機下流の場合と同じ配管の対象から除く
                    If tb.OutItems.Count > 0 Then
                        ' Tubes that feed an indoor unit are skipped. Every other tube is compared
                        ' with the tube found by `GetInsideTube`.
                        If TypeOf tb.OutItems.Item(0) Is IndoorUnit = False Then
                            Dim tb2 As Tube = Me.GetInsideTube(tb)
                            If tb2 IsNot Nothing Then
                                Dim dt1 As Decimal = 0
                                Dim dt2 As Decimal = 0
                                Dim dt3 As Decimal = 0
                                Dim dt4 As Decimal = 0
                                Dim dt5 As Decimal = 0
                                Dim dt6 As Decimal = 0
                                ' All gas and liquid sizes must parse, or the tube is skipped.
                                ' Discharge sizes are added to the compare only when both parse.
                                ' Example: 15.88 gas against 12.7 gas means this tube is larger,
                                ' so the entry is added and the loop stops.
                                If Decimal.TryParse(tb.RenewalGazPipe, dt1) AndAlso Decimal.TryParse(tb.RenewalLiquidPipe, dt4) AndAlso _
                                    Decimal.TryParse(tb2.RenewalGazPipe, dt2) AndAlso Decimal.TryParse(tb2.RenewalLiquidPipe, dt5) Then
                                    Dim result As Boolean = False
                                    If Decimal.TryParse(tb.RenewalDischargePipe, dt3) AndAlso Decimal.TryParse(tb2.RenewalDischargePipe, dt6) Then
                                        If dt1 > dt2 OrElse dt4 > dt5 OrElse _
                                            dt3 > dt6 Then
                                            result = True
                                        End If
                                    Else
                                        '配管が２つで計算は不能なようだ
                                        If dt1 > dt2 OrElse _
                                            dt4 > dt5 Then
                                            result = True
                                        End If
                                    End If
                                    If result Then
                                        Dim s As String = "分岐後の主配管サイズが主配管サイズを超えています。"
                                        _errorLists.Add(ErrorListTypeKeys.リニューアル判定_分岐後の主配管径エラー, s, ErrorLevelKeys.Exclamation, Nothing)
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        'GHP　U1Single 3WayB(Ai) の下段接続による　電磁弁無し接続は1.5m以下　1.5mを越えたらエラーを表示する
        GHP_U13way_BranchedUnderSolenoid()

        ' The longest tube run from any indoor unit up to a solenoid valve is found. Only that
        ' maximum is reported, and only when it is over 30 m; `$1` in the message is replaced with
        ' that length.
        If Me._solenoidValves.Count > 0 Then
            Dim dlen As Double = 0.0
            Dim calMsg As Boolean = False
            For Each ic As Object In Me.IndoorUnits
                Dim len As Double = Me.GetTopConnectedTubeLength(ic, ObjectTypeKeys.電磁弁, False)
                If len > dlen Then
                    dlen = len
                End If
            Next
            If dlen > 30 Then
                Dim msg As String = "電磁弁-室内機が $1mです(電磁弁-室内機上限値 30m)"
                msg = Replace(msg, "$1", dlen.ToString())
                _errorLists.Add(ErrorListTypeKeys.電磁弁_室内機_30m超, msg, ErrorLevelKeys.Exclamation, Nothing)
            End If
        End If
        '外気条件
        Dim minSetting As Temperature = Me.GetMaxTemperature()
        ' Despite the names, `maxSetting` holds the lower bounds from `GetMinTemperature` and
        ' `minSetting` holds the upper bounds from `GetMaxTemperature`. Each test below flags a
        ' value below the first or above the second.
        Dim maxSetting As Temperature = Me.GetMinTemperature()
        ' Summer dry bulb, winter dry bulb, summer wet bulb and winter wet bulb are each checked
        ' on their own, so up to four range entries can be added.
        If Me.Temperature.DB.Summer < maxSetting.DB.Summer OrElse Me.Temperature.DB.Summer > minSetting.DB.Summer Then
            Dim msg As String = "系統プロパティの外気条件(夏季DB)が範囲外です。 " & maxSetting.DB.Summer & " ～ " &
                minSetting.DB.Summer & " の範囲で入力してください。"
            _errorLists.Add(ErrorListTypeKeys.外気条件_夏季DBエラー, msg, ErrorLevelKeys.Exclamation, Nothing)
        End If
        If Me.Temperature.DB.Winter < maxSetting.DB.Winter OrElse Me.Temperature.DB.Winter > minSetting.DB.Winter Then
            Dim msg As String = "系統プロパティの外気条件(冬季DB)が範囲外です。 " & maxSetting.DB.Winter & " ～ " &
                minSetting.DB.Winter & " の範囲で入力してください。"
            _errorLists.Add(ErrorListTypeKeys.外気条件_冬季DBエラー, msg, ErrorLevelKeys.Exclamation, Nothing)
        End If
        If Me.Temperature.WB.Summer < maxSetting.WB.Summer OrElse Me.Temperature.WB.Summer > minSetting.WB.Summer Then
            Dim msg As String = "系統プロパティの外気条件(夏季WB)が範囲外です。 " & maxSetting.WB.Summer & " ～ " &
                minSetting.WB.Summer & " の範囲で入力してください。"
            _errorLists.Add(ErrorListTypeKeys.外気条件_夏季WBエラー, msg, ErrorLevelKeys.Exclamation, Nothing)
        End If
        If Me.Temperature.WB.Winter < maxSetting.WB.Winter OrElse Me.Temperature.WB.Winter > minSetting.WB.Winter Then
            Dim msg As String = "系統プロパティの外気条件(冬季WB)が範囲外です。 " & maxSetting.WB.Winter & " ～ " &
                minSetting.WB.Winter & " の範囲で入力してください。"
            _errorLists.Add(ErrorListTypeKeys.外気条件_冬季WBエラー, msg, ErrorLevelKeys.Exclamation, Nothing)
        End If

        ' Listeners are notified once, after the whole list has been rebuilt, on both the normal
        ' path and the `GoTo` path.
        RaiseEvent ErrorListChanged()

    End Sub

#End Region


End Class

End Namespace
