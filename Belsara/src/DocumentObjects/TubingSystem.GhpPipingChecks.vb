' Runs design-rule checks on a GHP refrigerant piping system and walks its piping graph upstream.
' The walks start at a tube, indoor unit, branch or header and follow each object's first inlet
' (InItems(0)) toward the outdoor side, either picking out or totalling tubes whose renewal liquid
' size is the text "6.35". The check methods read the system's indoor units, outdoor units and
' solenoid valves, and can add the unit shapes of a drawing selection. They report problems as
' MessageBox warnings or as entries in the shared _errorLists, depending on addErrorList. The two
' public checks return True when the design passes or the check does not apply, and False when a
' capacity-ratio limit is exceeded.
Option Strict Off
Option Explicit On

Imports Talvato.SpgGlobalModule
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects

Namespace DocumentObjects
    Partial Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "定数・変数定義"

        '電磁弁一覧

#End Region

#Region "チェック系"

        ''' <summary>
        ''' GHP 3way 同一系統の電磁弁キット共有
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub GHP_U13way_BranchedUnderSolenoid()
            ' Only the two outdoor unit division IDs listed here are checked; any other division
            ' leaves _errorLists unchanged.
            Select Case OutdoorUnitDivisionID
                Case 10038, 15027
                    ' flg records whether at least one solenoid valve feeds a header or branch
                    ' pipe, that is, a kit shared by several units; it drives the three summary
                    ' notices after the loop.
                    Dim flg As Boolean = False
                    For Each solenoid As SolenoidValve In _solenoidValves
                        '前分岐に配管がない場合は除外
                        Dim tb As Tube = Nothing
                        ' Only the first outlet of the valve is inspected; a valve with no outlet,
                        ' or whose first outlet is not a Tube, is skipped.
                        If solenoid.OutItems.Count > 0 Then tb = TryCast(solenoid.OutItems(0), Tube)
                        If tb Is Nothing Then Continue For
                        '電磁弁下部で電磁弁が２つ以上存在する、または電磁弁の下部がヘッダか分岐菅で室内機が1台つながれていない場合
                        If tb.OutItems.Count > 0 Then
                            ' The tube below the valve must lead straight into a header or branch
                            ' pipe; any other first outlet means the kit is not shared and the
                            ' valve is skipped. A tube with no outlets is skipped as well, because
                            ' this whole block sits under the Count > 0 test.
                            Select Case GetObjectType(tb.OutItems(0))
                                Case ObjectTypeKeys.ヘッダー, ObjectTypeKeys.分岐菅

                                Case Else
                                    Continue For
                            End Select
                            flg = True
                            '電磁弁下部の容量が16超過でエラー
                            Dim cap As Double = Me.GetBottomConnectedIndoorUnitsCapacity(solenoid, False, Nothing)
                            If cap > 16.0 Then
                                Dim msg As String = "電磁弁キットを共有して接続する室内機のトータル容量が、16.0kWを超えています。"
                                _errorLists.Add(ErrorListTypeKeys.GHP_3way_電磁弁配下の分岐, msg, ErrorLevelKeys.Critical, solenoid)
                            End If
                            '電磁弁キットを　クリーンエアコン や　外気処理ユニット　を含む場合、キット共有は不可能
                            Dim cleanFlg As Boolean = False
                            Dim outsideProsess As Boolean = False
                            For Each unit As Belsara.DocumentObjects.IndoorUnit In Me.GetBottomConnectedIndoorUnits(solenoid)
                                ' Units without a MasterDivision cannot be categorised and add no
                                ' entry.
                                If unit.MasterDivision Is Nothing = False Then
                                    Select Case unit.MasterDivision.CategoryKey
                                        Case IndoorUnitCategoryKeys.クリーンＰＡＣ_吸込一体形, IndoorUnitCategoryKeys.クリーンＰＡＣ_壁下吸込形
                                            cleanFlg = True
                                        Case IndoorUnitCategoryKeys.直膨コイル付外気処理ユニット
                                            outsideProsess = True
                                    End Select
                                End If
                            Next
                            If cleanFlg = True Then
                                Dim msg As String = "クリーンエアコン を含む電磁弁キットの共有はできません。"
                                _errorLists.Add(ErrorListTypeKeys.GHP_3way_電磁弁配下の分岐, msg, ErrorLevelKeys.Critical, solenoid)
                            End If
                            If outsideProsess = True Then
                                Dim msg As String = "直膨コイル付外気処理ユニットを含む電磁弁キットの共有はできません。"
                                _errorLists.Add(ErrorListTypeKeys.GHP_3way_電磁弁配下の分岐, msg, ErrorLevelKeys.Critical, solenoid)
                            End If
                        End If
                    Next
                    ' The three notices have Check level and no target object, and are added once
                    ' per call no matter how many valves share kits.
                    If flg Then
                        Dim msg As String = "個別運転ができませんのでグループ制御にしてください。グループ内は冷房と暖房の混在運転ができません"
                        Dim msg1 As String = "必ず室内ユニットに電磁弁キット共有を行う場合の設定をしてください"
                        Dim msg2 As String = "電磁弁キットの共有により、レデューサー（現地調達）が必要にある場合があります。別途ご確認ください。"
                        _errorLists.Add(ErrorListTypeKeys.GHP_3way_電磁弁配下の分岐, msg, ErrorLevelKeys.Check, Nothing)
                        _errorLists.Add(ErrorListTypeKeys.GHP_3way_電磁弁配下の分岐, msg1, ErrorLevelKeys.Check, Nothing)
                        _errorLists.Add(ErrorListTypeKeys.GHP_3way_電磁弁配下の分岐, msg2, ErrorLevelKeys.Check, Nothing)
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' 選択した配管に接続する内部配管を取得
        ''' </summary>
        ''' <param name="currentTube"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetInsideTube(ByVal currentTube As Tube) As Tube
            ' Returns the tube that feeds the fitting directly upstream of currentTube, stepping
            ' over exactly one fitting. Only the six fitting types below are crossed, and only
            ' when the fitting has a single inlet that is a Tube. Two inlets, a non-tube inlet,
            ' any other upstream type or a tube with no inlet all yield Nothing.
            Dim t As Tube = Nothing
            If currentTube.InItems.Count > 0 Then
                Dim item As Object = currentTube.InItems(0)
                Select Case GetObjectType(item)
                    Case ObjectTypeKeys.分岐菅
                        Dim branchItem As Branch = DirectCast(item, Branch)
                        ' Each case repeats the same single-inlet test against its own fitting
                        ' type, so another fitting type would need its own case here.
                        If branchItem.InItems.Count = 1 AndAlso TypeOf branchItem.InItems(0) Is Tube Then t = DirectCast(branchItem.InItems(0), Tube)
                    Case ObjectTypeKeys.ヘッダー
                        Dim headerItem As HeaderJoint = DirectCast(item, HeaderJoint)
                        If headerItem.InItems.Count = 1 AndAlso TypeOf headerItem.InItems(0) Is Tube Then t = DirectCast(headerItem.InItems(0), Tube)
                    Case ObjectTypeKeys.トリプル
                        Dim branchItem As TripleBranch = DirectCast(item, TripleBranch)
                        If branchItem.InItems.Count = 1 AndAlso TypeOf branchItem.InItems(0) Is Tube Then t = DirectCast(branchItem.InItems(0), Tube)
                    Case ObjectTypeKeys.電磁弁
                        Dim branchItem As SolenoidValve = DirectCast(item, SolenoidValve)
                        If branchItem.InItems.Count = 1 AndAlso TypeOf branchItem.InItems(0) Is Tube Then t = DirectCast(branchItem.InItems(0), Tube)
                    Case ObjectTypeKeys.レデューサー
                        Dim branchItem As Reducer = DirectCast(item, Reducer)
                        If branchItem.InItems.Count = 1 AndAlso TypeOf branchItem.InItems(0) Is Tube Then t = DirectCast(branchItem.InItems(0), Tube)
                    Case ObjectTypeKeys.集合電磁弁
                        Dim branchItem As CompoundSolenoidValve = DirectCast(item, CompoundSolenoidValve)
                        If branchItem.InItems.Count = 1 AndAlso TypeOf branchItem.InItems(0) Is Tube Then t = DirectCast(branchItem.InItems(0), Tube)
                End Select
            End If
            Return t
        End Function

        ''' <summary>
        ''' トップに接続するパイピングを追っていき6.35材を返す.
        ''' </summary>
        ''' <param name="current"></param>
        ''' <returns></returns>
        ''' <remarks>トップに接続するパイピングを追っていき6.35材を返す。</remarks>
        Private Function GetTopConnected6point35LiquidPipeTube(ByVal current As Object) As Tube
            Dim result As Tube = Nothing
            ' Only tubes and headers are followed, each through its first inlet. Indoor units,
            ' branch pipes and any unlisted type end the walk. The topmost tube whose renewal
            ' liquid size is the text "6.35" is returned, or Nothing when there is none.
            Select Case GetObjectType(current)
                Case ObjectTypeKeys.室内機  '室内機の場合
                Case ObjectTypeKeys.配管    '配管の場合
                    Dim currentTube As Tube = DirectCast(current, Tube)
                    Dim inTube As Tube = Nothing
                    ' A match here is provisional: it is replaced when the upstream recursion
                    ' finds a 6.35 tube further up, so the topmost match wins. For tube A (6.35)
                    ' fed through a header by tube B (6.35), the call on A returns B.
                    If currentTube.RenewalLiquidPipe IsNot Nothing AndAlso currentTube.RenewalLiquidPipe = "6.35" Then result = currentTube
                    If currentTube.InItems.Count > 0 Then inTube = Me.GetTopConnected6point35LiquidPipeTube(currentTube.InItems(0))
                    If inTube IsNot Nothing Then result = inTube

                Case ObjectTypeKeys.分岐菅  '分岐菅の場合
                Case ObjectTypeKeys.ヘッダー    'ヘッダーの場合
                    Dim header As HeaderJoint = DirectCast(current, HeaderJoint)
                    ' The header's recursive result is returned directly, because a header itself
                    ' can never be a 6.35 match; a header whose first inlet is not a Tube gives
                    ' Nothing.
                    If header.InItems.Count > 0 AndAlso TypeOf header.InItems(0) Is Tube Then
                        Return Me.GetTopConnected6point35LiquidPipeTube(header.InItems(0))
                    End If
            End Select
            Return result
        End Function

        ''' <summary>
        '''　引数のオブジェクトに接続してある6.35材の長さの合計値を返す
        ''' </summary>
        ''' <param name="obj">起点オブジェクト(室内機 or 配管)</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetConnectedLiquidTube6point35Length(ByVal obj As Object) As Double
            ' Totals the Length of every tube on the upstream path whose renewal liquid size is
            ' "6.35". Any object type not listed below adds 0 and stops the walk.
            Dim result As Double = 0
            Select Case GetObjectType(obj)
                Case ObjectTypeKeys.室内機
                    ' An indoor unit is followed only when its first inlet is a Tube; otherwise
                    ' the total is 0.
                    If DirectCast(obj, IndoorUnit).InItems.Count > 0 Then
                        If TypeOf (DirectCast(obj, IndoorUnit).InItems(0)) Is Tube Then
                            result += Me.GetConnectedLiquidTube6point35Length(DirectCast(obj, IndoorUnit).InItems(0))
                        End If
                    End If
                Case ObjectTypeKeys.配管
                    Dim c_tube As Tube = DirectCast(obj, Tube)
                    ' Tubes of another size add nothing but do not stop the walk, so 6.35 runs
                    ' separated by other pipe are still totalled.
                    If c_tube.RenewalLiquidPipe IsNot Nothing AndAlso c_tube.RenewalLiquidPipe = "6.35" Then result += c_tube.Length
                    If c_tube.InItems.Count > 0 Then
                        result += Me.GetConnectedLiquidTube6point35Length(c_tube.InItems(0))
                    End If
                Case ObjectTypeKeys.分岐菅
                    Dim branchItem As Branch = DirectCast(obj, Branch)
                    If branchItem.InItems.Count > 0 Then
                        result += Me.GetConnectedLiquidTube6point35Length(branchItem.InItems(0))
                    End If
                Case ObjectTypeKeys.ヘッダー
                    Dim head As HeaderJoint = DirectCast(obj, HeaderJoint)
                    If head.InItems.Count > 0 Then
                        result += Me.GetConnectedLiquidTube6point35Length(head.InItems(0))
                    End If
            End Select
            ' Rounding to one decimal happens at every recursion level, not just once. For a tube
            ' of 2.34 fed by a tube of 1.28, both 6.35, the inner call gives 1.3 and the outer
            ' gives Round(2.34 + 1.3) = 3.6.
            Return System.Math.Round(result, 1)
        End Function

        ''' <summary>
        ''' GHP マルチ-フロア混在設置チェック
        ''' </summary>
        ''' <param name="addErrorList">エラーリストに追加する場合、true.</param>
        ''' <returns>True:問題なし/False:問題あり</returns>
        ''' <remarks></remarks>
        Public Function Check_GHP_FloorMultiMix(Optional ByVal addErrorList As Boolean = False, _
                                                Optional ByVal e As SdoShapeCollection = Nothing) As Boolean
            ' result starts as True and is cleared only by a capacity-ratio failure below.
            Dim result As Boolean = True

            Dim rate As Double = 0

            ' With no outdoor division the check does not apply and passes.
            If Me.OutdoorUnitDivision Is Nothing Then Return True

            Dim cnt As Boolean = False
            ' cnt is the applicability flag. It is set only for the thirteen group keys listed,
            ' and it must still be True after the unit screens below for the ratio check to run.
            Select Case Me.OutdoorUnitDivision.GroupKey

                Case OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ, _
                    OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル, _
                    OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ_リニューアル, _
                    OutdoorUnitGroupKeys.GHP_U1マルチ, _
                    OutdoorUnitGroupKeys.GHP_U1マルチ_リニューアル, _
                    OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ, _
                    OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ_リニューアル, _
                    OutdoorUnitGroupKeys.GHP_S3_エクセルプラス, _
                    OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム, _
                    OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル, _
                    OutdoorUnitGroupKeys.GHP_M1マルチフロア混合, _
                    OutdoorUnitGroupKeys.GHP_T1マルチ, _
                    OutdoorUnitGroupKeys.GHP_T2マルチ
                    '該当グループの場合cntはTrue
                    'すべての室内機が高静圧仕様かつダクト形ですか？を確認
                    cnt = True
                Case Else
                    Exit Select
            End Select

            'エラーチェック対象の全室内機を高静圧対象かつ該当機種の場合、チェックする。そのほか、実行しない
            If cnt Then
                ' cnt survives this loop only if every indoor unit has Master.HighFreshFlg False
                ' and either a division with HighFreshFlg True or the outside-air coil category.
                ' The first unit that fails this test, including one whose Master.HighFreshFlg is
                ' True, clears cnt. With no indoor units cnt stays True.
                For Each tmp As IndoorUnit In Me._indoorUnits

                    If tmp.Master.HighFreshFlg = False Then  '対象の室内機が高静圧仕様でない場合
                        If tmp.MasterDivision.HighFreshFlg = True Then Continue For
                        If tmp.MasterDivision.CategoryKey = IndoorUnitCategoryKeys.直膨コイル付外気処理ユニット Then Continue For
                    End If
                    cnt = False
                    Exit For
                Next
            End If

            '図面領域外に配置してある室内ユニットを 対象からはずす
            If Not e Is Nothing Then
                ' This loop runs even when cnt is already False, so its outcome overrides the one
                ' above. The first qualifying outdoor-unit shape sets cnt True and stops, and the
                ' first non-qualifying indoor-unit shape sets it False and stops, so the shape
                ' order in e decides the result.
                Dim idou As Object = Nothing  '室内機
                For Each sha As Belsara.DrawingObjects.SdoShape In e
                    ' Only image shapes count. The tag may be a ShapeTagItem wrapping the item, or
                    ' a placed unit whose Master is used.
                    If sha.ShapeType = SdoShapeTypes.イメージ Then
                        '室内機
                        If TypeOf (sha.Tag) Is Talvato.SpgGlobalModule.ShapeTagItem Then
                            Dim t As Talvato.SpgGlobalModule.ShapeTagItem = DirectCast(sha.Tag, Talvato.SpgGlobalModule.ShapeTagItem)
                            idou = t.Item
                        ElseIf TypeOf (sha.Tag) Is IndoorUnit Then
                            idou = DirectCast(sha.Tag, IndoorUnit).Master
                        ElseIf TypeOf (sha.Tag) Is OutdoorUnit Then
                            idou = DirectCast(sha.Tag, OutdoorUnit).Master
                        End If

                        If TypeOf idou Is FixedOutdoorUnit Then
                            Dim fxou As FixedOutdoorUnit = DirectCast(idou, FixedOutdoorUnit)
                            If Not fxou Is Nothing Then
                                Select Case fxou.Division.GroupKey
                                    ' This list holds nine group keys. The two EP hybrid groups
                                    ' and the T1 and T2 multi groups that enable the check above
                                    ' are absent here, so their outdoor shapes leave cnt as it is.
                                    Case Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ, _
                                        Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル, _
                                        Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ_リニューアル, _
                                        Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.GHP_U1マルチ, _
                                        Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.GHP_U1マルチ_リニューアル, _
                                        Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ, _
                                    Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ_リニューアル, _
                                    Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.GHP_S3_エクセルプラス, _
                                    Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.GHP_M1マルチフロア混合
                                        cnt = True

                                        Exit For
                                End Select
                            End If
                        ElseIf TypeOf idou Is FixedIndoorUnit Then
                            Dim tmp As FixedIndoorUnit = DirectCast(idou, FixedIndoorUnit)

                            If Not tmp Is Nothing Then

                                If tmp.HighFreshFlg = False Then '対象の室内機が高静圧仕様でない場合
                                    If tmp.Division.HighFreshFlg = True Then Continue For
                                    If tmp.Division.CategoryKey = IndoorUnitCategoryKeys.直膨コイル付外気処理ユニット Then Continue For
                                End If

                                cnt = False
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If

            '高静圧仕様品のみの為、チェックはしない
            If cnt = False Then Return True

            Dim GateCount As Integer = 0 'ゲートウェイ数用のカウンタ
            Dim aroundCassetteCount As Integer = 0  '天井カセット数用のカウンタ
            Dim otherCount As Integer = 0  'その他数量

            Dim flag As Boolean = False

            '室内機が何台つながっているか探す　ゲートウェイ数が足りる場合true
            For Each idou1 As IndoorUnit In Me._indoorUnits
                ' flag is reset for each unit, so one unit's classification never carries into the
                ' next. Units in the listed categories at size 224 or 280, and wall built-in units
                ' at size 140, go to GateCount; every other unit goes to otherCount.
                flag = False
                ' Example: a ceiling-embedded 224, a wall built-in 140 and a ceiling-embedded 140
                ' give GateCount 2 and otherCount 1, which is treated as a mixed installation.
                Select Case idou1.MasterDivision.CategoryKey
                    Case Talvato.SpgGlobalModule.IndoorUnitCategoryKeys.床置形プレナム形_マルチ, Talvato.SpgGlobalModule.IndoorUnitCategoryKeys.床置形ダクト形_マルチ
                        If idou1.Master.UnitSize = 224 OrElse _
                            idou1.Master.UnitSize = 280 Then
                            flag = True
                        End If
                    Case Talvato.SpgGlobalModule.IndoorUnitCategoryKeys.天井埋込形
                        If idou1.Master.UnitSize = 224 OrElse _
                            idou1.Master.UnitSize = 280 Then
                            flag = True
                        End If
                    Case Talvato.SpgGlobalModule.IndoorUnitCategoryKeys.壁ビルトイン形
                        If idou1.Master.UnitSize = 224 OrElse _
                            idou1.Master.UnitSize = 280 Then
                            flag = True
                        ElseIf idou1.Master.UnitSize = 140 AndAlso idou1.MasterDivision.CategoryKey = Talvato.SpgGlobalModule.IndoorUnitCategoryKeys.壁ビルトイン形 Then
                            aroundCassetteCount += 1
                            flag = True
                        End If
                End Select

                If flag = True Then
                    GateCount += 1
                Else
                    otherCount += 1
                End If

            Next

            '図面分を追加
            If Not e Is Nothing Then
                ' Shape units are counted into the same two counters and their cooling capacities
                ' are summed. The 50 Hz or 60 Hz rating is chosen by the document's supply cycle.
                Dim kisuidou As Double = 0
                Dim syugaidou As Double = 0
                Dim idou As Object = Nothing  '室内機
                Dim Fidou As FixedIndoorUnit = Nothing
                For Each sha As Belsara.DrawingObjects.SdoShape In e
                    If sha.ShapeType = SdoShapeTypes.イメージ Then
                        '室内機
                        If TypeOf (sha.Tag) Is Talvato.SpgGlobalModule.ShapeTagItem Then
                            Dim t As Talvato.SpgGlobalModule.ShapeTagItem = DirectCast(sha.Tag, Talvato.SpgGlobalModule.ShapeTagItem)
                            idou = t.Item
                        ElseIf TypeOf (sha.Tag) Is IndoorUnit Then
                            idou = DirectCast(sha.Tag, IndoorUnit).Master
                        ElseIf TypeOf (sha.Tag) Is OutdoorUnit Then
                            idou = DirectCast(sha.Tag, OutdoorUnit).Master
                        End If


                        If TypeOf idou Is FixedOutdoorUnit Then
                            Dim fxou As FixedOutdoorUnit = DirectCast(idou, FixedOutdoorUnit)
                            syugaidou += System.Convert.ToDouble(If(Me._ownerCollection.Document.Properties.Cycle = CycleKeys.Hz50, fxou.Cool50Hz, fxou.Cool60Hz))

                        ElseIf TypeOf idou Is FixedIndoorUnit Then
                            Fidou = DirectCast(idou, FixedIndoorUnit)
                            kisuidou += System.Convert.ToDouble(If(Me._ownerCollection.Document.Properties.Cycle = CycleKeys.Hz50, Fidou.Cool50Hz, Fidou.Cool60Hz))
                            flag = False
                            Select Case Fidou.Division.CategoryKey
                                Case Talvato.SpgGlobalModule.IndoorUnitCategoryKeys.床置形プレナム形_マルチ, Talvato.SpgGlobalModule.IndoorUnitCategoryKeys.床置形ダクト形_マルチ
                                    If Fidou.UnitSize = 224 OrElse Fidou.UnitSize = 280 Then
                                        flag = True
                                    End If
                                Case Talvato.SpgGlobalModule.IndoorUnitCategoryKeys.天井埋込形
                                    If Fidou.UnitSize = 224 OrElse Fidou.UnitSize = 280 Then
                                        flag = True
                                    End If
                                Case Talvato.SpgGlobalModule.IndoorUnitCategoryKeys.壁ビルトイン形
                                    If Fidou.UnitSize = 224 OrElse Fidou.UnitSize = 280 Then
                                        flag = True
                                    ElseIf (Fidou.UnitSize = 140 AndAlso Fidou.Division.CategoryKey = Talvato.SpgGlobalModule.IndoorUnitCategoryKeys.壁ビルトイン形) Then
                                        aroundCassetteCount += 1
                                        flag = True
                                    End If
                            End Select
                            If flag = True Then
                                GateCount += 1

                            Else
                                otherCount += 1

                            End If
                        End If

                    End If

                Next


                ' The system's own outdoor and indoor capacities are added to the shape totals, so
                ' the ratio covers both the placed system and the selection.
                For Each tmp As OutdoorUnit In Me._outdoorUnits
                    syugaidou += System.Convert.ToDouble(tmp.GetCapacity(CoolHeatKeys.冷房))
                Next

                For Each tmp As IndoorUnit In Me._indoorUnits
                    kisuidou += System.Convert.ToDouble(tmp.GetCapacity(CoolHeatKeys.冷房))
                Next

                If syugaidou > 0 Then

                    ' The ratio is rounded to four decimals before scaling to percent: 33.5 indoor
                    ' over 28.0 outdoor gives 1.19642857, rounded to 1.1964, so rate is 119.64.
                    ' When outdoor capacity is 0, rate stays 0 and no limit can fail.
                    rate = System.Math.Round(kisuidou / syugaidou, 4) * 100
                End If
            Else
                ' Without a shape collection, the rate is read from this system's Item value for
                ' cooling rather than computed.
                rate = Me.Item(CoolHeatKeys.冷房)
            End If


            '室内数(約1)>0 && その他の室内機数>0　('混在設置の場合
            If GateCount > 0 And otherCount > 0 Then
                ' A mixed installation (both counters non-zero) allows up to 100%, and exactly 100
                ' passes. A rate of 105 fails here but would pass as gateway-only.
                If rate > 100 Then
                    ' addErrorList selects how the failure is reported: a modal warning when
                    ' False, or an Exclamation entry in _errorLists when True. The return value is
                    ' False either way.
                    If Not addErrorList Then
                        MessageBox.Show("マルチ・フロア混在設置で、室内外機容量比が100%を超えるため設置できません。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        _errorLists.Add(ErrorListTypeKeys.GHP_マルチフロア混在設置_容量比100超, "マルチ・フロア混在設置で、室内外機容量比が100%を超えるため設置できません。", ErrorLevelKeys.Exclamation, Nothing)
                    End If
                    result = False
                End If
            ElseIf GateCount > 0 AndAlso rate > 120 Then 'ゲートウェイのみの場合
                If Not addErrorList Then
                    MessageBox.Show("マルチ・フロア混在設置で、室内外機容量比が120%を超えるため設置できません。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    ' The 120% message comes from the text resource table rather than from a
                    ' literal.
                    _errorLists.Add(ErrorListTypeKeys.GHP_マルチフロア混在設置_容量比120超, _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 42), ErrorLevelKeys.Exclamation, Nothing)
                End If

                result = False
            End If
            Return result
        End Function

        '■エラーチェック_直膨コイル接続系［GHP系既存型直膨コイル］（編集etc8.2）
        ''' <summary>
        ''' GHP直膨コイル接続系チェック
        ''' </summary>
        ''' <param name="addErrorList">エラーリストに追加する場合、true.</param>
        ''' <param name="e"></param>
        ''' <returns>True:問題なし/False:問題あり</returns>
        ''' <remarks></remarks>
        Public Function Check_GHP_DirectExpansionCoil(Optional ByVal addErrorList As Boolean = False, _
                                                      Optional ByVal e As SdoShapeCollection = Nothing) As Boolean
            '初期設定
            Dim result As Boolean = False

            Dim syugaidou As Double = 0
            Dim kisuidou As Double = 0
            ' result here means that an outside-air coil unit is in scope. cnt is the value
            ' returned; it starts True and is cleared only when a ratio limit is exceeded.
            Dim cnt As Boolean = True

            For Each tmp As IndoorUnit In Me._indoorUnits
                ' With no shape collection every unit counts; otherwise only units whose shape is
                ' in e count, so both the indoor total and the coil test cover the selection only.
                If e Is Nothing OrElse e.Contains(tmp.Shape) Then    '範囲内に選択されている場合のみ抽出
                    If tmp.MasterDivision.CategoryKey = IndoorUnitCategoryKeys.直膨コイル付外気処理ユニット Then
                        result = True
                    End If
                    kisuidou += System.Convert.ToDouble(tmp.GetCapacity(Talvato.SpgGlobalModule.CoolHeatKeys.冷房))
                End If
            Next

            ' Shape units add capacity only. An outside-air coil unit present only as a shape does
            ' not set result, so it cannot trigger the check by itself.
            If Not e Is Nothing Then
                Dim idou As Object = Nothing  '室内機
                Dim Fidou As FixedIndoorUnit = Nothing
                For Each sha As Belsara.DrawingObjects.SdoShape In e
                    If sha.ShapeType = SdoShapeTypes.イメージ Then
                        '室内機
                        If TypeOf (sha.Tag) Is Talvato.SpgGlobalModule.ShapeTagItem Then
                            Dim t As Talvato.SpgGlobalModule.ShapeTagItem = DirectCast(sha.Tag, Talvato.SpgGlobalModule.ShapeTagItem)
                            idou = t.Item
                        ElseIf TypeOf (sha.Tag) Is IndoorUnit Then
                            idou = DirectCast(sha.Tag, IndoorUnit).Master
                        ElseIf TypeOf (sha.Tag) Is OutdoorUnit Then
                            idou = DirectCast(sha.Tag, OutdoorUnit).Master
                        End If


                        If TypeOf idou Is FixedOutdoorUnit Then
                            Dim fxou As FixedOutdoorUnit = DirectCast(idou, FixedOutdoorUnit)
                            syugaidou += System.Convert.ToDouble(If(Me._ownerCollection.Document.Properties.Cycle = CycleKeys.Hz50, fxou.Cool50Hz, fxou.Cool60Hz))

                        ElseIf TypeOf idou Is FixedIndoorUnit Then
                            Fidou = DirectCast(idou, FixedIndoorUnit)
                            kisuidou += System.Convert.ToDouble(If(Me._ownerCollection.Document.Properties.Cycle = CycleKeys.Hz50, Fidou.Cool50Hz, Fidou.Cool60Hz))

                        End If

                    End If

                Next
            End If

            ' Without an outside-air coil unit in scope, the ratio is not checked and the method
            ' returns True.
            If result Then
                If Not Me.SetOutdoorUnit Is Nothing Then
                    ' A set outdoor unit replaces, rather than adds to, any outdoor capacity
                    ' gathered from shapes. The system's outdoor units are summed only as a
                    ' fallback when the capacity is still 0.
                    syugaidou = System.Convert.ToDouble(If(Me._ownerCollection.Document.Properties.Cycle = CycleKeys.Hz50, Me.SetOutdoorUnit.Cool50Hz, Me.SetOutdoorUnit.Cool60Hz))
                End If

                If syugaidou = 0 Then
                    For Each tmp As OutdoorUnit In Me._outdoorUnits
                        syugaidou += System.Convert.ToDouble(tmp.GetCapacity(CoolHeatKeys.冷房))
                    Next
                End If

                ' Zero outdoor capacity skips the ratio test, so the method returns True.
                If syugaidou > 0 Then
                    '室内外機容量比 = 各室内機容量の合計 / 室外機容量
                    Dim ratio As Double = kisuidou / syugaidou * 100 '容量比の計算
                    Select Case Me.OutdoorUnitDivision.GroupKey
                        Case Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム, Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル
                            '2019.07.16 容量比が100%を超えていた場合はエラー表示（設置NG扱い） start
                            Dim checkCapacity As Integer = 100
                            ' The test is strictly greater than, so exactly 100% passes. Both
                            ' limits report under the same error-list key.
                            If checkCapacity < ratio Then
                                Dim msg As String = "直膨コイル付外気処理ユニットを含んだ室内外機容量比が" & checkCapacity & "%を超えています。"
                                If Not addErrorList Then
                                    MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Else
                                    _errorLists.Add(ErrorListTypeKeys.GHP_直膨コイル_容量比130超, msg, ErrorLevelKeys.Exclamation, Nothing)
                                End If
                                cnt = False
                            End If
                            '2019.07.16 容量比が100%を超えていた場合はエラー表示（設置NG扱い） end
                        Case Else
                            '標準は130以上の場合、エラー扱い
                            If ratio > 130.0 Then
                                If Not addErrorList Then
                                    MessageBox.Show(_root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 47), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Else
                                    _errorLists.Add(ErrorListTypeKeys.GHP_直膨コイル_容量比130超, _root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 47), ErrorLevelKeys.Exclamation, Nothing)
                                End If
                                cnt = False
                            End If
                    End Select

                End If
            End If

            ' True means no limit was exceeded, including the cases where the check did not apply.
            Return cnt

        End Function

#End Region

    End Class
End Namespace
