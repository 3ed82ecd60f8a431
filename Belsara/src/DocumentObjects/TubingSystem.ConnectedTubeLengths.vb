' Measures tubing lengths in the piping graph by walking each object's connection lists: InItems
' lead upstream toward the outdoor unit and OutItems lead downstream. Each method dispatches on
' GetObjectType, adds a tube's Length (scaled by its master's SizeUpCoef when size-up is requested
' and the tube is size-upped) and recurses into the connected neighbour, so the total builds up as
' the recursion unwinds. The two upstream walks differ in how they stop: at a given object, or at
' the first object of a given type. The endObj upstream walk and GetOutdoorUnitFromFirstBranchMax
' pass one per-type visited dictionary through every recursive call, while the other walks keep no
' such record. GetTubeInsideConnectedObjectType is a separate helper that finds what feeds a tube,
' looking through valves and reducers.
Imports Talvato
Imports Belsara.DrawingObjects

Namespace DocumentObjects
    Partial Friend Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

        ''' <summary>
        ''' 指定オブジェクトから上向きの最長の長さを返します
        ''' </summary>
        ''' <param name="startObj">開始オブジェクト</param>
        ''' <param name="endObj">終了オブジェクト</param>
        ''' <param name="validSizeUp">表示サイズアップ有効フラグ</param>
        ''' <param name="checkedList">処理済みリスト</param>
        ''' <returns>-</returns>
        Public Function GetTopConnectedTubeLength(ByVal startObj As Object, Optional ByVal endObj As Object = Nothing,
                                                  Optional ByVal validSizeUp As Boolean = False,
                                                  Optional ByVal checkedList As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = Nothing) As Double

            'パラメータチェック
            If endObj Is startObj Then Return 0

            Dim length As Double = 0
            ' Only the outermost call creates the dictionary; every recursive call receives the
            ' same instance, so a node marked on one path is skipped on all later paths, including
            ' the later inputs of a branch.
            If checkedList Is Nothing Then checkedList = New Dictionary(Of ObjectTypeKeys, List(Of Integer))
            ' A type with no matching Case adds 0 and ends the walk. An outdoor unit is the
            ' upstream end, so reaching it also adds nothing.
            Select Case GetObjectType(startObj)
                Case ObjectTypeKeys.室外機 '終端/室外機
                    '処理なし
                Case ObjectTypeKeys.配管
                    Dim tb As Tube = startObj
                    Dim tubeLength As Double  '一時保存用
                    tubeLength = tb.Length
                    ' For example, a size-upped tube of Length 10 with a SizeUpCoef of 1.2 counts
                    ' as 12. Without validSizeUp the plain Length is used.
                    If (validSizeUp And tb.SizeUpped) Then tubeLength *= CType(tb.Master.SizeUpCoef, Double)
                    ' The tube's own length is added before the visited check, so a tube already
                    ' in the list still counts itself but is not walked past.
                    length += tubeLength
                    If tb.InItems.Count > 0 Then
                        If Not checkedList.ContainsKey(ObjectTypeKeys.配管) Then
                            checkedList.Add(ObjectTypeKeys.配管, New List(Of Integer))
                        End If
                        ' Keys are compared only within one type's list, so a tube and a fitting
                        ' that share the same Key number do not block each other.
                        If Not checkedList(ObjectTypeKeys.配管).Contains(tb.Key) Then
                            checkedList(ObjectTypeKeys.配管).Add(tb.Key)
                            ' A tube has only one upstream side, so only its first input is
                            ' followed.
                            length += GetTopConnectedTubeLength(tb.InItems(0), endObj, validSizeUp, checkedList)
                        End If
                    End If
                Case ObjectTypeKeys.分岐菅 '分岐管
                    Dim branchObj As Branch = startObj
                    ' A branch with two or more inputs is a merge point, and only its longest
                    ' upstream path is added, not the sum of its paths.
                    If branchObj.InItems.Count > 1 Then
                        If Not checkedList.ContainsKey(ObjectTypeKeys.分岐菅) Then
                            checkedList.Add(ObjectTypeKeys.分岐菅, New List(Of Integer))
                        End If
                        If Not checkedList(ObjectTypeKeys.分岐菅).Contains(branchObj.Key) Then
                            checkedList(ObjectTypeKeys.分岐菅).Add(branchObj.Key)

                            Dim tmpLength As Double = 0
                            For i As Integer = 0 To branchObj.InItems.Count - 1
                                ' Inputs are walked in order with the shared dictionary, so
                                ' anything already reached through an earlier input adds nothing
                                ' when a later input reaches it again. This can lower the later
                                ' input's result.
                                Dim l As Double = GetTopConnectedTubeLength(branchObj.InItems.Item(i), endObj, validSizeUp, checkedList)
                                ' With inputs returning 4.2 and 7.5, the branch adds 7.5. Because
                                ' tmpLength starts at 0, a branch whose inputs all return 0 adds
                                ' nothing.
                                If l > tmpLength Then
                                    tmpLength = l
                                End If
                            Next
                            length += tmpLength
                        End If
                    ElseIf branchObj.InItems.Count > 0 Then
                        If Not checkedList.ContainsKey(ObjectTypeKeys.分岐菅) Then
                            checkedList.Add(ObjectTypeKeys.分岐菅, New List(Of Integer))
                        End If
                        If Not checkedList(ObjectTypeKeys.分岐菅).Contains(branchObj.Key) Then
                            checkedList(ObjectTypeKeys.分岐菅).Add(branchObj.Key)
                            length += GetTopConnectedTubeLength(branchObj.InItems(0), endObj, validSizeUp, checkedList)
                        End If
                    End If
                ' The header, solenoid valve, reducer, compound valve, ice storage unit, indoor
                ' unit and triple branch cases all follow the same pattern. Each adds no length of
                ' its own, is marked visited, and then follows only InItems(0).
                Case ObjectTypeKeys.ヘッダー 'ヘッダー
                    Dim header As HeaderJoint = startObj
                    If header.InItems.Count > 0 Then
                        If Not checkedList.ContainsKey(ObjectTypeKeys.ヘッダー) Then
                            checkedList.Add(ObjectTypeKeys.ヘッダー, New List(Of Integer))
                        End If
                        If Not checkedList(ObjectTypeKeys.ヘッダー).Contains(header.Key) Then
                            checkedList(ObjectTypeKeys.ヘッダー).Add(header.Key)
                            length += GetTopConnectedTubeLength(header.InItems(0), endObj, validSizeUp, checkedList)
                        End If
                    End If
                Case ObjectTypeKeys.電磁弁 '電磁弁
                    Dim sv As SolenoidValve = startObj
                    If sv.InItems.Count > 0 Then
                        If Not checkedList.ContainsKey(ObjectTypeKeys.電磁弁) Then
                            checkedList.Add(ObjectTypeKeys.電磁弁, New List(Of Integer))
                        End If
                        If Not checkedList(ObjectTypeKeys.電磁弁).Contains(sv.Key) Then
                            checkedList(ObjectTypeKeys.電磁弁).Add(sv.Key)
                            length += GetTopConnectedTubeLength(sv.InItems(0), endObj, validSizeUp, checkedList)
                        End If
                    End If
                Case ObjectTypeKeys.レデューサー 'レデューサー
                    Dim rdc As Reducer = startObj
                    If rdc.InItems.Count > 0 Then
                        If Not checkedList.ContainsKey(ObjectTypeKeys.レデューサー) Then
                            checkedList.Add(ObjectTypeKeys.レデューサー, New List(Of Integer))
                        End If
                        If Not checkedList(ObjectTypeKeys.レデューサー).Contains(rdc.Key) Then
                            checkedList(ObjectTypeKeys.レデューサー).Add(rdc.Key)
                            length += GetTopConnectedTubeLength(rdc.InItems(0), endObj, validSizeUp, checkedList)
                        End If
                    End If
                ' A compound valve may have several inputs, but only the first is followed
                ' upstream.
                Case ObjectTypeKeys.集合電磁弁 '集合電磁弁
                    Dim comSv As CompoundSolenoidValve = startObj
                    If comSv.InItems.Count > 0 Then
                        If Not checkedList.ContainsKey(ObjectTypeKeys.集合電磁弁) Then
                            checkedList.Add(ObjectTypeKeys.集合電磁弁, New List(Of Integer))
                        End If
                        If Not checkedList(ObjectTypeKeys.集合電磁弁).Contains(comSv.Key) Then
                            checkedList(ObjectTypeKeys.集合電磁弁).Add(comSv.Key)
                            length += GetTopConnectedTubeLength(comSv.InItems(0), endObj, validSizeUp, checkedList)
                        End If
                    End If
                Case ObjectTypeKeys.氷蓄熱ユニット
                    Dim itsx As IceThermalStorageUnit = startObj
                    If itsx.InItems.Count > 0 Then
                        If Not checkedList.ContainsKey(ObjectTypeKeys.氷蓄熱ユニット) Then
                            checkedList.Add(ObjectTypeKeys.氷蓄熱ユニット, New List(Of Integer))
                        End If
                        If Not checkedList(ObjectTypeKeys.氷蓄熱ユニット).Contains(itsx.Key) Then
                            checkedList(ObjectTypeKeys.氷蓄熱ユニット).Add(itsx.Key)
                            length += GetTopConnectedTubeLength(itsx.InItems(0), endObj, validSizeUp, checkedList)
                        End If
                    End If
                Case ObjectTypeKeys.室内機
                    Dim iu As IndoorUnit = startObj
                    If iu.InItems.Count > 0 Then
                        If Not checkedList.ContainsKey(ObjectTypeKeys.室内機) Then
                            checkedList.Add(ObjectTypeKeys.室内機, New List(Of Integer))
                        End If
                        If Not checkedList(ObjectTypeKeys.室内機).Contains(iu.Key) Then
                            checkedList(ObjectTypeKeys.室内機).Add(iu.Key)
                            length += GetTopConnectedTubeLength(iu.InItems(0), endObj, validSizeUp, checkedList)
                        End If
                    End If
                ' Upstream, a triple branch is treated as a single-input fitting. Unlike the
                ' max-over-inputs handling of a multi-input Branch, only its first input is
                ' followed.
                Case ObjectTypeKeys.トリプル
                    Dim trb As TripleBranch = startObj
                    If trb.InItems.Count > 0 Then
                        If Not checkedList.ContainsKey(ObjectTypeKeys.トリプル) Then
                            checkedList.Add(ObjectTypeKeys.トリプル, New List(Of Integer))
                        End If
                        If Not checkedList(ObjectTypeKeys.トリプル).Contains(trb.Key) Then
                            checkedList(ObjectTypeKeys.トリプル).Add(trb.Key)
                            length += GetTopConnectedTubeLength(trb.InItems(0), endObj, validSizeUp, checkedList)
                        End If
                    End If
            End Select
            ' Rounding happens at every recursion level, so child results are already rounded when
            ' they are summed. For example, a 2.34 tube fed by a 1.26 tube gives 2.34 + 1.3 =
            ' 3.64, which is returned as 3.6. Math.Round rounds halves to even by default, so 2.25
            ' becomes 2.2.
            Return Math.Round(length, 1)
        End Function

        ''' <summary>
        ''' Returns the type of whatever feeds this tube, looking through solenoid valves and
        ''' reducers. When the first input is one of these and that fitting's first input is a tube,
        ''' the same question is asked of that tube. For example, tube A ← reducer ← tube B ← branch
        ''' yields the branch type.
        ''' </summary>
        Public Function GetTubeInsideConnectedObjectType(ByVal tb As Tube) As ObjectTypeKeys
            If tb.InItems.Count > 0 Then
                If TypeOf tb.InItems(0) Is SolenoidValve Then
                    '前面が電磁弁の場合。
                    Dim sv As SolenoidValve = tb.InItems(0)
                    If sv.InItems.Count > 0 Then
                        If TypeOf sv.InItems(0) Is Tube Then
                            Dim iTb As Tube = sv.InItems(0)
                            Return GetTubeInsideConnectedObjectType(iTb)
                        End If
                    End If
                ElseIf TypeOf tb.InItems(0) Is Reducer Then
                    '前面がレデューサーの場合。
                    Dim rdc As Reducer = tb.InItems(0)
                    If rdc.InItems.Count > 0 Then
                        If TypeOf rdc.InItems(0) Is Tube Then
                            Dim iTb As Tube = rdc.InItems(0)
                            Return GetTubeInsideConnectedObjectType(iTb)
                        End If
                    End If
                End If
                ' This is also reached when a valve or reducer has no input or a non-tube input;
                ' that fitting's own type is then returned.
                Return GetObjectType(tb.InItems(0))
            End If
            ' A tube with no inputs yields None.
            Return ObjectTypeKeys.None
        End Function

        ''' <summary>
        ''' 指定オブジェクトから上向きの最長の長さを返します
        ''' </summary>
        ''' <param name="startObj">開始オブジェクト</param>
        ''' <param name="endObjType">終了オブジェクト</param>
        ''' <param name="validSizeUp">表示サイズアップ有効フラグ</param>
        ''' <returns>-</returns>
        Public Function GetTopConnectedTubeLength(ByVal startObj As Object,
                                                  ByVal endObjType As ObjectTypeKeys,
                                                  Optional ByVal validSizeUp As Boolean = False) As Double

            'パラメータチェック
            If GetObjectType(startObj) = endObjType Then Return Nothing

            Dim length As Double = 0
            ' The stop check above returns Nothing, which is 0 for a Double, so an object of
            ' endObjType adds no length, even when it is a tube. No visited list is kept, so the
            ' walk ends only at that type, an outdoor unit, an object with no inputs, or a type
            ' with no Case.
            Select Case GetObjectType(startObj)
                Case ObjectTypeKeys.室外機 '終端/室外機
                    ' An outdoor unit always contributes 0 here. When endObjType is the outdoor
                    ' unit type, the stop check above has already returned before this point.
                    If endObjType <> ObjectTypeKeys.室外機 Then
                        Return Nothing
                    Else
                        '処理なし
                    End If
                Case ObjectTypeKeys.配管
                    Dim tb As Tube = startObj
                    Dim tubeLength As Double  '一時保存用
                    tubeLength = tb.Length
                    ' Size-up scaling works the same as in the endObj overload.
                    If (validSizeUp And tb.SizeUpped) Then tubeLength *= CType(tb.Master.SizeUpCoef, Double)
                    length += tubeLength
                    If tb.InItems.Count > 0 Then
                        length += GetTopConnectedTubeLength(tb.InItems(0), endObjType, validSizeUp)
                    End If
                Case ObjectTypeKeys.分岐菅 '分岐管
                    Dim branchObj As Branch = startObj
                    ' Each input of a merge branch is measured in full, with nothing marked
                    ' visited, and the largest result is added.
                    If branchObj.InItems.Count > 1 Then
                        Dim tmpLength As Double = 0
                        For i As Integer = 0 To branchObj.InItems.Count - 1
                            Dim l As Double = GetTopConnectedTubeLength(branchObj.InItems.Item(i), endObjType, validSizeUp)
                            If l > tmpLength Then
                                tmpLength = l
                            End If
                        Next
                        length += tmpLength
                    ElseIf branchObj.InItems.Count > 0 Then
                        length += GetTopConnectedTubeLength(branchObj.InItems(0), endObjType, validSizeUp)
                    End If
                Case ObjectTypeKeys.ヘッダー 'ヘッダー
                    Dim header As HeaderJoint = startObj
                    If header.InItems.Count > 0 Then
                        ' Single-input fittings add no length and follow only InItems(0), as in
                        ' the endObj overload.
                        length += GetTopConnectedTubeLength(header.InItems(0), endObjType, validSizeUp)
                    End If
                Case ObjectTypeKeys.電磁弁 '電磁弁
                    Dim sv As SolenoidValve = startObj
                    If sv.InItems.Count > 0 Then
                        length += GetTopConnectedTubeLength(sv.InItems(0), endObjType, validSizeUp)
                    End If
                Case ObjectTypeKeys.レデューサー 'レデューサー
                    Dim rdc As Reducer = startObj
                    If rdc.InItems.Count > 0 Then
                        length += GetTopConnectedTubeLength(rdc.InItems(0), endObjType, validSizeUp)
                    End If
                Case ObjectTypeKeys.集合電磁弁 '集合電磁弁
                    Dim comSv As CompoundSolenoidValve = startObj
                    If comSv.InItems.Count > 0 Then
                        length += GetTopConnectedTubeLength(comSv.InItems(0), endObjType, validSizeUp)
                    End If
                Case ObjectTypeKeys.氷蓄熱ユニット
                    Dim itsx As IceThermalStorageUnit = startObj
                    If itsx.InItems.Count > 0 Then
                        length += GetTopConnectedTubeLength(itsx.InItems(0), endObjType, validSizeUp)
                    End If
                Case ObjectTypeKeys.室内機
                    Dim iu As IndoorUnit = startObj
                    If iu.InItems.Count > 0 Then
                        length += GetTopConnectedTubeLength(iu.InItems(0), endObjType, validSizeUp)
                    End If
                ' Only the triple branch's first input is followed.
                Case ObjectTypeKeys.トリプル
                    Dim trb As TripleBranch = startObj
                    If trb.InItems.Count > 0 Then
                        length += GetTopConnectedTubeLength(trb.InItems(0), endObjType, validSizeUp)
                    End If
            End Select
            ' Each level rounds to one decimal before its caller adds it.
            Return Math.Round(length, 1)
        End Function

        ''' <summary>
        ''' 指定オブジェクトから下向きの最長の長さを返します
        ''' </summary>
        ''' <param name="startObj">開始オブジェクト</param>
        ''' <param name="validSizeUp">表示サイズアップ有効フラグ</param>
        ''' <param name="endObj">終了オブジェクト</param>
        ''' <returns>-</returns>
        Public Function GetBottomConnectedTubeLength(ByVal startObj As Object,
                                                     Optional ByVal validSizeUp As Boolean = False,
                                                     Optional ByVal endObj As Object = Nothing) As Double
            'パラメータチェック
            If endObj Is startObj Then Return Nothing
            Dim length As Double = 0
            ' Walks downstream through OutItems. The endObj check above returns Nothing, which is
            ' 0, so the target object and everything below it are excluded. No visited list is
            ' kept here.
            Select Case GetObjectType(startObj)
                ' The outdoor unit follows only its first output.
                Case ObjectTypeKeys.室外機
                    Dim ou As OutdoorUnit = startObj
                    If ou.OutItems.Count > 0 Then
                        length += GetBottomConnectedTubeLength(ou.OutItems(0), validSizeUp, endObj)
                    End If
                Case ObjectTypeKeys.配管
                    Dim tb As Tube = startObj
                    Dim tubeLength As Double
                    tubeLength = tb.Length
                    If (validSizeUp And tb.SizeUpped) Then tubeLength *= CType(tb.Master.SizeUpCoef, Double)
                    ' The tube's length is counted before its first output is followed.
                    length += tubeLength
                    If tb.OutItems.Count > 0 Then
                        length += GetBottomConnectedTubeLength(tb.OutItems(0), validSizeUp, endObj)
                    End If
                Case ObjectTypeKeys.分岐菅
                    Dim branchObj As Branch = startObj

                    ' Every output is added rather than the largest, so below a branch the result
                    ' is the total tubing in all legs: legs of 3.0 and 4.5 give 7.5.
                    For Each outObj In branchObj.OutItems
                        length += GetBottomConnectedTubeLength(outObj, validSizeUp, endObj)
                    Next
                Case ObjectTypeKeys.ヘッダー
                    Dim header As HeaderJoint = startObj

                    ' A header likewise sums the lengths below all of its outputs.
                    For Each outObj In header.OutItems
                        length += GetBottomConnectedTubeLength(outObj, validSizeUp, endObj)
                    Next
                Case ObjectTypeKeys.レデューサー
                    Dim rdc As Reducer = startObj
                    If rdc.OutItems.Count > 0 Then
                        ' The reducer and solenoid valve cases follow only their first output.
                        length += GetBottomConnectedTubeLength(rdc.OutItems(0), validSizeUp, endObj)
                    End If
                Case ObjectTypeKeys.電磁弁
                    Dim sv As SolenoidValve = startObj
                    If sv.OutItems.Count > 0 Then
                        length += GetBottomConnectedTubeLength(sv.OutItems(0), validSizeUp, endObj)
                    End If
                Case ObjectTypeKeys.集合電磁弁
                    Dim comSv As CompoundSolenoidValve = startObj
                    For Each outObj In comSv.OutItems
                        length += GetBottomConnectedTubeLength(outObj, validSizeUp, endObj)
                    Next
                    ' The compound valve's Out3WayTube is measured in addition to its OutItems and
                    ' added to the same total.
                    If comSv.Out3WayTube IsNot Nothing Then
                        length += GetBottomConnectedTubeLength(comSv.Out3WayTube, validSizeUp, endObj)
                    End If
                Case ObjectTypeKeys.氷蓄熱ユニット
                    Dim itsx As IceThermalStorageUnit = startObj
                    If itsx.OutItems.Count > 0 Then
                        ' The ice storage unit follows only its first output.
                        length += GetBottomConnectedTubeLength(itsx.OutItems(0), validSizeUp, endObj)
                    End If
                ' The indoor unit Case is empty, and Visual Basic does not fall through to the
                ' next Case, so an indoor unit ends the walk with 0.
                Case ObjectTypeKeys.室内機
                ' A triple branch sums all of its outputs, like a Branch.
                Case ObjectTypeKeys.トリプル
                    Dim trp As TripleBranch = startObj
                    For Each outObj In trp.OutItems
                        length += GetBottomConnectedTubeLength(outObj, validSizeUp, endObj)
                    Next
            End Select
            ' Rounded per level, as in the upstream walks.
            Return Math.Round(length, 1)
        End Function

        ''' <summary>
        ''' 指定オブジェクトまでの室外機から最初の分岐管の間の最長の配管の長さを返します
        ''' </summary>
        ''' <param name="startObj">開始オブジェクト</param>
        ''' <param name="validSizeUp">表示サイズアップ有効フラグ</param>
        ''' <param name="endObj">終了オブジェクト</param>
        ''' <param name="checkedList">処理済みリスト</param>
        ''' <returns>-</returns>
        Public Function GetOutdoorUnitFromFirstBranchMax(ByVal startObj As Object,
                                                         Optional ByVal validSizeUp As Boolean = False,
                                                         Optional ByVal endObj As Object = Nothing,
                                                         Optional ByVal checkedList As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = Nothing) As Double
            'パラメータチェック
            If endObj Is startObj Then Return Nothing
            ' The endObj check above returns Nothing, which is 0, so the walk adds nothing from
            ' endObj onward.
            Dim objType As ObjectTypeKeys = GetObjectType(startObj)
            Dim length As Double = 0
            ' One dictionary is shared across the whole walk, as in the endObj upstream overload.
            If checkedList Is Nothing Then checkedList = New Dictionary(Of ObjectTypeKeys, List(Of Integer))
            ' Only outdoor units, tubes and qualifying branches are walked. Valves, headers,
            ' indoor units and other fittings add 0 and end the walk.
            Select Case objType
                Case ObjectTypeKeys.室外機 '終端/室外機
                    ' The outdoor unit is marked visited and follows only its first output.
                    Dim ou As OutdoorUnit = startObj
                    If ou.OutItems.Count > 0 Then
                        If Not checkedList.ContainsKey(ObjectTypeKeys.室外機) Then
                            checkedList.Add(ObjectTypeKeys.室外機, New List(Of Integer))
                        End If
                        If Not checkedList(ObjectTypeKeys.室外機).Contains(ou.Key) Then
                            checkedList(ObjectTypeKeys.室外機).Add(ou.Key)
                            length += GetOutdoorUnitFromFirstBranchMax(ou.OutItems(0), validSizeUp, endObj, checkedList)
                        End If
                    End If
                Case ObjectTypeKeys.配管
                    Dim tb As Tube = startObj
                    Dim tubeLength As Double
                    tubeLength = tb.Length
                    If (validSizeUp And tb.SizeUpped) Then tubeLength *= CType(tb.Master.SizeUpCoef, Double)
                    ' The tube's length is added before its visited check, so a revisited tube
                    ' still counts itself.
                    length += tubeLength
                    If tb.OutItems.Count > 0 Then
                        If Not checkedList.ContainsKey(ObjectTypeKeys.配管) Then
                            checkedList.Add(ObjectTypeKeys.配管, New List(Of Integer))
                        End If
                        If Not checkedList(ObjectTypeKeys.配管).Contains(tb.Key) Then
                            checkedList(ObjectTypeKeys.配管).Add(tb.Key)
                            length += GetOutdoorUnitFromFirstBranchMax(tb.OutItems(0), validSizeUp, endObj, checkedList)
                        End If
                    End If
                Case ObjectTypeKeys.分岐菅 '分岐管
                    '条件として室外機につながっているかを判断する
                    Dim branchObj As Branch = startObj
                    Dim isExistConnectedOU As Boolean = False '対象の機器の後段OUチェックフラグ
                    ' A branch qualifies only if one of its output tubes leads straight into a
                    ' second branch, and some input tube of that second branch is fed directly by
                    ' an OutdoorUnit. For example, OU → tube 3.0 → B1 → tube 2.0 → B2, where B2
                    ' also has a tube from another OU, walks past B1. If B2 does not qualify, the
                    ' total is 3.0 + 2.0 = 5.0.
                    For Each outObj In branchObj.OutItems
                        If TypeOf outObj Is Tube Then
                            '接続が配管の場合
                            Dim tb As Tube = outObj
                            ' AndAlso short-circuits, so OutItems(0) is read only when the list is
                            ' not empty.
                            If tb.OutItems.Count > 0 AndAlso GetObjectType(tb.OutItems(0)) = ObjectTypeKeys.分岐菅 Then
                                '子の場合 OU に配管先が設定されていない場合、処理を行わない
                                Dim secondBranch As Branch = tb.OutItems(0)
                                For Each objInBranch In secondBranch.InItems
                                    If TypeOf objInBranch Is Tube Then
                                        '分岐管に接続されている配管であれば
                                        Dim subTb As Tube = objInBranch
                                        ' Only a tube whose first input is the outdoor unit itself
                                        ' sets the flag; an outdoor unit farther upstream does
                                        ' not.
                                        If subTb.InItems.Count > 0 AndAlso TypeOf subTb.InItems(0) Is OutdoorUnit Then
                                            isExistConnectedOU = True
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                    ' Without the flag the walk stops at this branch and the branch adds 0, which
                    ' is what limits the result to the stretch up to the first branch.
                    If isExistConnectedOU AndAlso branchObj.OutItems.Count > 0 Then
                        If Not checkedList.ContainsKey(ObjectTypeKeys.分岐菅) Then
                            checkedList.Add(ObjectTypeKeys.分岐菅, New List(Of Integer))
                        End If
                        If Not checkedList(ObjectTypeKeys.分岐菅).Contains(branchObj.Key) Then
                            checkedList(ObjectTypeKeys.分岐菅).Add(branchObj.Key)
                            For Each outObj In branchObj.OutItems
                                ' Every output is summed, not maximized, and each is walked with
                                ' the shared dictionary.
                                length += GetOutdoorUnitFromFirstBranchMax(outObj, validSizeUp, endObj, checkedList)
                            Next
                        End If
                    End If
            End Select
            ' Rounded to one decimal at each level before being returned to the caller.
            Return Math.Round(length, 1)
        End Function
    End Class
End Namespace
