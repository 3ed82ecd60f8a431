' Runs design-rule checks on one tubing system's indoor units and exposes the collections and
' derived settings the rest of the document reads. Each check returns True when no problem is
' found. It adds an entry to _errorLists only when addErrorList is True, and Check_HighFresh may
' instead ask the user through a dialog. The checks and several properties identify the system by
' its first outdoor unit's master division, through OutdoorUnitDivision and OutdoorUnitDivisionID,
' so with no outdoor units most checks return True early. MaxOutdoorUnits, MaxIndoorUnits and
' GroupKey search the placed outdoor units first and then fall back to SetOutdoorUnit or the first
' unit's division.
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects
Imports Talvato.SpgGlobalModule

Namespace DocumentObjects
    Partial Friend Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region " Member Variables "

#End Region

        ''' <summary>
        ''' Flags a missing RAP valve kit: it returns False when an in-scope indoor unit's single
        ''' feeding Tube has RAPValveConnected False. Scope is set twice. The outdoor division key
        ''' must be one of the four listed or the T-series type must be System2 or System3, and the
        ''' indoor unit must be in one of the categories matched below.
        ''' </summary>
        Public Function Check_GHP_SYSTEM2_SYSTEM3_RAPValveKit(Optional ByVal addErrorList As Boolean = False, Optional ByVal e As SdoShapeCollection = Nothing) As Boolean
            Dim result As Boolean = True
            ' flg stays True unless an in-scope indoor unit is not fed by exactly one Tube, and a
            ' False value suppresses the warning altogether.
            Dim flg As Boolean = True
            Dim flg3 As Boolean = False

            ' flg2 becomes False on the first in-scope unit whose feeding tube has no RAP valve
            ' connected.
            Dim flg2 As Boolean = True

            ' With no outdoor units there is no division, so there is nothing to check and the
            ' system passes.
            If Me.OutdoorUnitDivision Is Nothing Then Return True

            '対象室外機の機種か？（System1選択時は不要）
            Select Case Me.OutdoorUnitDivisionID
                    'Global Type Of Gas Pipe Kits1A ..."
                Case 10002, 10003, 10011, 10012
                ' Any other division key is in scope only through the T-series type; System1 and
                ' the rest return True.
                Case Else
                    Select Case Me.GetTseriesMultitType
                        Case TseriesGHPType.System2, TseriesGHPType.System3
                        Case Else
                            Return True
                    End Select
            End Select

            For Each i As IndoorUnit In Me._indoorUnits
                ' Reset for each unit, so one in-scope unit does not make the next one in scope.
                flg3 = False
                Select Case i.MasterDivision.CategoryKey
                    'Global Type Of Gas Pipe Kits1B ..."
                    Case Talvato.SpgGlobalModule.IndoorUnitCategoryKeys.天井埋込形, _
                        Talvato.SpgGlobalModule.IndoorUnitCategoryKeys.床置形ダクト形_マルチ
                        ' For these two categories only unit sizes 224 and 280 are in scope; the
                        ' three categories in the next case are in scope at any size.
                        If i.Master.UnitSize = 224 Or i.Master.UnitSize = 280 Then flg3 = True
                    Case Talvato.SpgGlobalModule.IndoorUnitCategoryKeys.壁ビルトイン形, _
                        Talvato.SpgGlobalModule.IndoorUnitCategoryKeys.換気moぐっぴー, _
                        Talvato.SpgGlobalModule.IndoorUnitCategoryKeys.壁掛形_エスパシオ
                        flg3 = True
                End Select

                If flg3 Then   '対象室内機種の場合のみ
                    ' Only the tube feeding the indoor unit directly is examined; the rest of the
                    ' network upstream is not.
                    If i.InItems.Count = 1 AndAlso TypeOf i.InItems(0) Is Tube Then
                        Dim t As Tube = CType(i.InItems(0), Tube)
                        ' A tube with more than one input, or one fed directly by an outdoor unit,
                        ' needs no kit and leaves flg2 unchanged.
                        If t.InItems.Count = 1 AndAlso TypeOf t.InItems(0) IsNot OutdoorUnit Then
                            If t.RAPValveConnected = False Then flg2 = False
                        End If
                    Else
                        ' The first in-scope unit found without a single Tube input cancels the
                        ' whole check, because the loop exits and flg is then False.
                        flg = False
                    End If

                    ' The first in-scope unit that settles the outcome stops the scan. For
                    ' example, if the first in-scope unit lacks a valve, the result is a warning
                    ' even if a later unit has two inputs.
                    If flg = False Or flg2 = False Then Exit For
                End If
            Next

            '防露フラグ有り、ガス管弁キットが無いの場合警告を表示
            If flg AndAlso Not flg2 Then
                ' Message text 54 comes from the TextManager resource group; the entry is added
                ' only when the caller asks for the error list.
                If addErrorList Then Me._errorLists.Add(ErrorListTypeKeys.GHP_SYSTEM2_SYSTEM3_要ガス管弁キット, _
                                                        Me._root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 54), ErrorLevelKeys.Exclamation)
                result = False
            End If

            Return result
        End Function

        ''' <summary>
        ''' Warns when the indoor units without a RAP valve add up to too little capacity for the
        ''' outdoor side. The indoor sum uses GetCapacity(CoolHeatKeys.冷房) and covers only units
        ''' whose single feeding Tube has RAPValveConnected False.
        ''' </summary>
        Public Function Check_GHP_SYSTEM3_IndoorUnitCapacityTotal(Optional ByVal addErrorList As Boolean = False, Optional ByVal e As SdoShapeCollection = Nothing) As Boolean

            Dim result As Boolean = True

            ' Sum of the capacities of indoor units fed by a tube without a RAP valve; units with
            ' a valve contribute nothing.
            Dim SumIndoorCap As Double = 0
            ' flg marks whether this system is in scope, and the tube scan below can still clear
            ' it.
            Dim flg As Boolean = False

            If Me.OutdoorUnitDivision Is Nothing Then Return True
            ' Three-way divisions are never checked.
            If Me.OutdoorUnitDivision.Is3way Then Return True

            '対象室外機の機種か？（System3選択時は不要）
            Select Case Me.OutdoorUnitDivisionID
                'PAC-N30UX
                Case 10001, 10010
                    ' For division keys 10001 and 10010 the check applies only when at least one
                    ' indoor unit is in one of the two listed categories.
                    For Each i As IndoorUnit In Me._indoorUnits
                        If i.MasterDivision.CategoryKey = Talvato.SpgGlobalModule.IndoorUnitCategoryKeys.クリーンＰＡＣ_吸込一体形 OrElse _
                            i.MasterDivision.CategoryKey = Talvato.SpgGlobalModule.IndoorUnitCategoryKeys.クリーンＰＡＣ_壁下吸込形 Then
                            flg = True
                            Exit For
                        End If
                    Next
                    'PAC-N101U_S, PAC-N201U_S
                Case 10003, 10012
                    ' Division keys 10003 and 10012 are always in scope.
                    flg = True
                Case Else
                    Select Case Me.GetTseriesMultitType
                        ' Among other divisions, System1 types follow the same category rule as
                        ' keys 10001 and 10010.
                        Case TseriesGHPType.System1
                            For Each i As IndoorUnit In Me._indoorUnits
                                If i.MasterDivision.CategoryKey = Talvato.SpgGlobalModule.IndoorUnitCategoryKeys.クリーンＰＡＣ_吸込一体形 OrElse _
                                    i.MasterDivision.CategoryKey = Talvato.SpgGlobalModule.IndoorUnitCategoryKeys.クリーンＰＡＣ_壁下吸込形 Then
                                    flg = True
                                    Exit For
                                End If
                            Next
                        ' System3 types are always in scope; any other T-series type leaves flg
                        ' False and skips the check.
                        Case TseriesGHPType.System3
                            flg = True
                    End Select
            End Select

            '室内機能力が最小ユニットで全てRAP接続無の場合、室外機各最大台数小能力*50%に満たない場合警告を表示
            For Each i As IndoorUnit In Me._indoorUnits
                ' Any indoor unit that is not fed by exactly one Tube cancels the check, even when
                ' that unit is not a RAP-valve case.
                If i.InItems.Count = 1 AndAlso TypeOf i.InItems(0) Is Tube Then
                    Dim t As Tube = CType(i.InItems(0), Tube)
                    If t.RAPValveConnected = False Then
                        ' If every unit has a RAP valve, the sum stays 0 and the check below is
                        ' skipped.
                        SumIndoorCap += i.GetCapacity(CoolHeatKeys.冷房)
                    End If
                Else
                    flg = False
                    Exit For
                End If
            Next

            ' A zero sum means there is nothing to compare, so it is never reported as too small.
            If flg AndAlso SumIndoorCap > 0 Then
                Dim ou_count As Integer = Me._outdoorUnits.Count
                Dim OCap As Double = 0
                ' The count of placed outdoor units must be between 1 and MaxOutdoorUnits.
                ' MaxOutdoorUnits values other than 1 or 2 fall through the Select without any
                ' check.
                If ou_count > 0 AndAlso ou_count <= MaxOutdoorUnits Then
                    Select Case MaxOutdoorUnits
                        Case 1
                            ' In the single-unit case only the first outdoor unit's capacity is
                            ' used.
                            OCap = Me._outdoorUnits.ItemAt(0).GetCapacity(CoolHeatKeys.冷房)
                            ' A unit between 22.4 and 35.5 inclusive must carry at least half its
                            ' capacity. For example, OCap 28 gives a threshold of 14, so an indoor
                            ' sum of 12 raises message 55.
                            If OCap >= 22.4 AndAlso OCap <= 35.5 Then
                                If SumIndoorCap < OCap * 0.5 Then
                                    If addErrorList Then Me._errorLists.Add(ErrorListTypeKeys.GHP_SYSTEM3_接続制限, _
                                                                            Me._root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 55), ErrorLevelKeys.Exclamation)
                                    result = False
                                End If
                            ElseIf OCap >= 45 AndAlso OCap <= 85 Then
                                ' Units between 45 and 85 use a fixed floor of 16 instead of a
                                ' ratio. Capacities between these two bands, or outside them, are
                                ' not checked.
                                If SumIndoorCap < 16 Then
                                    If addErrorList Then Me._errorLists.Add(ErrorListTypeKeys.GHP_SYSTEM3_接続制限, _
                                                                            Me._root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 56), ErrorLevelKeys.Exclamation)
                                    ' result goes False even when the list entry is not added, so
                                    ' callers can test the return value alone.
                                    result = False
                                End If
                            End If
                        Case 2
                            ' Finds the largest single outdoor capacity, not the total. For
                            ' example, units of 45 and 56 give OCap 56 and a threshold of 28.
                            For Each i As OutdoorUnit In Me._outdoorUnits
                                If i.GetCapacity(CoolHeatKeys.冷房) > OCap Then OCap = i.GetCapacity(CoolHeatKeys.冷房)
                            Next

                            ' Message 57 is specific to the two-unit case, so the text differs
                            ' from the single-unit warnings.
                            If SumIndoorCap < OCap * 0.5 Then
                                If addErrorList Then Me._errorLists.Add(ErrorListTypeKeys.GHP_SYSTEM3_接続制限, _
                                                                        Me._root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 57), ErrorLevelKeys.Exclamation)
                                result = False
                            End If
                    End Select
                End If
            End If

            Return result
        End Function

        ''' <summary>
        ''' ハイフレッシュのチェック
        ''' </summary>
        ''' <returns>True:エラーなし,False:エラーあり</returns>
        ''' <remarks></remarks>
        Public Function Check_HighFresh(Optional ByVal addErrorList As Boolean = False, Optional ByVal e As Belsara.DrawingObjects.SdoShapeCollection = Nothing) As Boolean

            ' Classifies capacity into high-fresh and standard totals, taking the placed indoor
            ' units plus the shapes in e that are about to be added. It then applies the ratio
            ' rules that belong to the system's GroupKey.
            Dim isHighFresh As Boolean = False    'ハイフレッシュ室内機があるフラグ
            Dim isNoHighFresh As Boolean = False  'ハイフレッシュ室内機がないフラグ
            Dim ouTotalPower As Double = 0        '選択中の室外機の合計能力
            Dim inTotalPower As Double = 0        '選択中の室内機の合計能力

            ' hiFreshPower and noHiFreshPower always add up to the part of inTotalPower that comes
            ' from units with a master, so the 40% share below uses the same capacities.
            Dim hiFreshPower As Double = 0
            Dim noHiFreshPower As Double = 0

            Dim underPower As Double = 0          '追加台数が出すことの出来る最小室内機台数

            Dim ret As Boolean = True
            ' isAdd is True only when a high-fresh unit comes from e, and it decides whether the
            ' 40% branch asks the user for confirmation.
            Dim isAdd As Boolean = False

            '現在設置されているエリアの合計能力を求める
            For Each i As IndoorUnit In _indoorUnits
                ' Units whose shape is already in e are skipped here, because e is counted
                ' separately below from fixed master data and would otherwise be counted twice.
                If e Is Nothing OrElse Not e.Contains(i.Shape) Then
                    ' An indoor unit without a Master adds nothing to any total, not even to
                    ' inTotalPower.
                    If Not i.Master Is Nothing Then
                        ' A unit counts as high-fresh when either its own master or its division
                        ' carries HighFreshFlg.
                        If i.Master.HighFreshFlg OrElse i.MasterDivision.HighFreshFlg Then
                            isHighFresh = True
                            hiFreshPower += i.GetCapacity(CoolHeatKeys.冷房)
                        Else
                            isNoHighFresh = True
                            noHiFreshPower += i.GetCapacity(CoolHeatKeys.冷房)
                        End If
                        inTotalPower += i.GetCapacity(CoolHeatKeys.冷房)
                    End If
                End If

            Next

            '追加室内機合計能力
            If Not e Is Nothing Then
                Dim tag As Object = Nothing
                ' e holds the candidate shapes. Only image shapes are read, and their Tag decides
                ' which fixed master record supplies the capacity.
                For Each sh In e
                    tag = Nothing
                    If sh.ShapeType = SdoShapeTypes.イメージ Then
                        ' A ShapeTagItem gives its Item, and a placed IndoorUnit or OutdoorUnit
                        ' gives its Master. Any other tag leaves tag Nothing, and the shape is
                        ' ignored.
                        If TypeOf sh.Tag Is ShapeTagItem Then
                            Dim t As ShapeTagItem = CType(sh.Tag, ShapeTagItem)
                            tag = t.Item
                        ElseIf TypeOf sh.Tag Is IndoorUnit Then
                            tag = CType(sh.Tag, IndoorUnit).Master
                        ElseIf TypeOf sh.Tag Is OutdoorUnit Then
                            tag = CType(sh.Tag, OutdoorUnit).Master
                        End If

                        If TypeOf tag Is FixedOutdoorUnit Then
                            Dim fou As FixedOutdoorUnit = CType(tag, FixedOutdoorUnit)
                            ' The document's Cycle picks Cool50Hz for Hz50 and Cool60Hz for any
                            ' other cycle.
                            Dim power As Double = If(Me._ownerCollection.Document.Properties.Cycle = CycleKeys.Hz50, fou.Cool50Hz, fou.Cool60Hz)
                            ouTotalPower += power
                            ' Zero means not yet set, so the first outdoor shape always sets
                            ' underPower and later shapes only lower it.
                            If underPower = 0 Or power < underPower Then
                                underPower = power
                            End If

                        ElseIf TypeOf tag Is FixedIndoorUnit Then
                            Dim IFIU As FixedIndoorUnit = CType(tag, FixedIndoorUnit)
                            Dim power As Double = If(Me._ownerCollection.Document.Properties.Cycle = CycleKeys.Hz50, IFIU.Cool50Hz, IFIU.Cool60Hz)
                            inTotalPower += power

                            ' For candidate indoor units the division flag is read through
                            ' IFIU.Division instead of MasterDivision, because these are fixed
                            ' records and not placed units.
                            If IFIU.HighFreshFlg OrElse IFIU.Division.HighFreshFlg Then
                                isHighFresh = True
                                isAdd = True
                                hiFreshPower += power
                            Else
                                isNoHighFresh = True
                                noHiFreshPower += power
                            End If

                        End If
                    End If
                Next
            End If

            'ハイフレッシュ室内機を追加しようとしている
            If isHighFresh Then
                ' A chosen SetOutdoorUnit replaces whatever outdoor capacity was summed from e.
                If Not Me.SetOutdoorUnit Is Nothing Then
                    ouTotalPower = If(Me._ownerCollection.Document.Properties.Cycle = CycleKeys.Hz50, Me.SetOutdoorUnit.Cool50Hz, Me.SetOutdoorUnit.Cool60Hz)
                End If

                ' Placed outdoor units are summed only when neither e nor SetOutdoorUnit supplied
                ' a capacity.
                If ouTotalPower = 0 Then
                    For Each ou As OutdoorUnit In Me._outdoorUnits
                        ouTotalPower += ou.GetCapacity(CoolHeatKeys.冷房)
                    Next
                End If

                '現場の合計能力が０以上の場合
                If ouTotalPower > 0 Then
                    ' Percentage of indoor over outdoor capacity. For example, an indoor total of
                    ' 60 against an outdoor total of 50 gives 120, which is reported only when a
                    ' standard unit is also present.
                    Dim power As Double = inTotalPower / ouTotalPower * 100
                    '普通室内機がある場合
                    If (isNoHighFresh) AndAlso power > 100 Then
                        If addErrorList Then
                            Me._errorLists.Add(ErrorListTypeKeys.GHP_ハイフレッシュ_容量比100超, _
                                               Me._root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 65), ErrorLevelKeys.Exclamation)
                            ret = False
                        End If
                    End If
                End If

                'グループキー取得
                Select Case Me.GroupKey
                    ' For these GHP groups the limit is the high-fresh share of all indoor
                    ' capacity. For example, 30 high-fresh and 40 standard gives 30/70*100 = 42.9,
                    ' which is above 40.
                    Case _
                    OutdoorUnitGroupKeys.GHP_M1_Wマルチ, _
                    OutdoorUnitGroupKeys.GHP_M1, _
                    OutdoorUnitGroupKeys.GHP_S1_エクセルプラス, _
                    OutdoorUnitGroupKeys.GHP_T1マルチ, _
                    OutdoorUnitGroupKeys.GHP_T2マルチ, _
                    OutdoorUnitGroupKeys.GHP_S3_エクセルプラス, _
                    OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル, _
                    OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ, _
                    OutdoorUnitGroupKeys.GHP_U1マルチ, _
                    OutdoorUnitGroupKeys.GHP_T1マルチ_リニューアル, _
                    OutdoorUnitGroupKeys.GHP_T2マルチ_リニューアル, _
                    OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_リニューアル, _
                    OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ_リニューアル, _
                    OutdoorUnitGroupKeys.GHP_U1マルチ_リニューアル, _
                    OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ, _
                    OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ_リニューアル, _
                    OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム, _
                    OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル
                        '普通室内機がある場合
                        If (isNoHighFresh) AndAlso noHiFreshPower > 0 AndAlso _
                        (hiFreshPower / (hiFreshPower + noHiFreshPower) * 100) > 40 Then
                            ' When addErrorList is False this branch returns at once and skips the
                            ' outdoor-total check below. The dialog appears only when the
                            ' high-fresh unit comes from e; otherwise the method returns True.
                            If addErrorList Then
                                Me._errorLists.Add(ErrorListTypeKeys.GHP_ハイフレッシュ_容量比全室内機40超, _
                                                   "ハイフレッシュ室内機の能力が全室内機の能力の40%を超えています。", ErrorLevelKeys.Exclamation)
                                ret = False
                            Else
                                If isAdd Then
                                    ' Yes accepts the placement and returns True; No returns False
                                    ' so the caller can refuse the addition.
                                    If MessageBox.Show("系統内のハイフレッシュ室内機の能力が全室内機の能力の40%を超えています。" + vbCrLf + "設置しますか?", Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
                                        Return True
                                    Else
                                        Return False
                                    End If
                                End If
                                Return True
                            End If
                        End If

                        '出せない能力かのチェック。
                        If ouTotalPower > 0 Then
                            ' High-fresh capacity above the whole outdoor capacity cannot be met.
                            ' This check runs only while the error list is being built or when the
                            ' 40% rule above did not trigger.
                            If hiFreshPower > ouTotalPower Then
                                If addErrorList Then
                                    Me._errorLists.Add(ErrorListTypeKeys.GHP_ハイフレッシュ_容量比室外機合計超, _
                                                       Me._root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 46), ErrorLevelKeys.Exclamation)

                                    ret = False
                                End If
                            End If
                        End If

                    ' All other groups compare high-fresh capacity with the outdoor total instead
                    ' of the indoor total. For example, 20 against 56 gives 35.7, which is above
                    ' the limit of 30.
                    Case Else
                        '普通室内機がある場合
                        If (isNoHighFresh) AndAlso noHiFreshPower > 0 Then
                            ' This limit value is also passed into formatted text 7244, so the
                            ' message shows the same percentage that is tested.
                            Dim GHP_PAC_40 As Decimal = 30
                            ' ouTotalPower is not tested here. In Double arithmetic a positive
                            ' hiFreshPower over zero gives infinity, which exceeds the limit.
                            If hiFreshPower / ouTotalPower * 100 > GHP_PAC_40 Then
                                Dim msg As String = Me._root.TextManager.GetFormattedText(7244, GHP_PAC_40.ToString())
                                If addErrorList Then
                                    Me._errorLists.Add(ErrorListTypeKeys.GHP_ハイフレッシュ_容量比全室内機40超, _
                                                       msg, ErrorLevelKeys.Exclamation)

                                    ret = False
                                Else
                                    ' Unlike the 40% branch, the answer only sets ret and the
                                    ' method continues to the end, and the dialog appears whether
                                    ' or not the unit is new.
                                    If MessageBox.Show(msg + vbCrLf + Me._root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 66), _
                                                       Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
                                        ret = True
                                    Else
                                        ret = False
                                    End If
                                End If
                            End If
                        End If

                End Select

            End If

            Return ret
        End Function

#Region " Tab Page "

#End Region


#Region " Error Lists "

#End Region


        ''' <summary>
        ''' Key of the first outdoor unit's master division, or 0 when no outdoor unit is placed;
        ''' the checks compare it with fixed division keys.
        ''' </summary>
        Public ReadOnly Property OutdoorUnitDivisionID() As Integer
            Get
                Dim result As Integer = 0 '暗黙的呼び出し防止

                If Me._outdoorUnits.Count > 0 Then
                    result = Me._outdoorUnits.ItemAt(0).MasterDivision.Key
                End If

                Return result
            End Get
        End Property

        ''' <summary>
        ''' Nothing when no outdoor unit is placed; the checks use this as their early-exit guard.
        ''' </summary>
        Public ReadOnly Property OutdoorUnitDivision() As FixedOutdoorUnitDivision
            Get
                Dim result As FixedOutdoorUnitDivision = Nothing

                If Me._outdoorUnits.Count > 0 Then
                    result = Me._outdoorUnits.ItemAt(0).MasterDivision
                End If

                Return result
            End Get
        End Property

#Region "その他"
        Public Property NameComment() As Comment
            Get
                Return Me._nameComment
            End Get
            Set(ByVal value As Comment)
                Me._nameComment = value
            End Set
        End Property

#End Region


        Public ReadOnly Property SystemLinks() As List(Of SystemLink)
            Get
                Return Me._systemLinks
            End Get
        End Property

        Public ReadOnly Property ErrorLists() As ErrorListItems
            Get
                Return Me._errorLists
            End Get
        End Property
#Region "Belsara.DrawingObjectsを使う"
        Public Property SdoPage() As Belsara.DrawingObjects.SdoPage
            Get
                Return Me._sdoPage
            End Get
            Set(ByVal value As Belsara.DrawingObjects.SdoPage)
                Me._sdoPage = value
            End Set
        End Property

        Public ReadOnly Property BorderRect() As SdoRectRegion
            Get
                Return Me._borderRect
            End Get
        End Property

        Public ReadOnly Property TabPage() As C1.Win.C1Command.C1DockingTabPage
            Get
                Return Me._tabPage
            End Get
        End Property
#End Region

#Region " Document Item Base Member "

        '系統名変更用
        Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                ' The base setter stores the value, which is then copied from _text to the tab
                ' caption before the page title is refreshed. TabPage must already exist when the
                ' name is changed.
                MyBase.Text = value
                Me.TabPage.Text = Me._text
                Me.RefreshPageTitle()
            End Set
        End Property
#End Region

#Region " Name "

        ''' <summary>
        ''' The setter goes through Text so the tab caption and page title stay in step, while the
        ''' getter reads _text directly.
        ''' </summary>
        Public Property SystemName() As String
            Get
                Return Me._text
            End Get
            Set(ByVal value As String)
                Me.Text = value
            End Set
        End Property
#End Region

#Region "並び順（多分使ってない）"
        Public Property Order() As Integer
            Get
                Return Me._order
            End Get
            Set(ByVal value As Integer)
                Me._order = value
            End Set
        End Property
#End Region

#Region "計測位置の上端部からテーブルまでの相対高さ"
        Public Property Elevation() As Double
            Get
                Return Me._elevation
            End Get
            Set(ByVal value As Double)
                ' Only a real change clears _saved, so setting the same value does not mark the
                ' document as modified.
                If Me._elevation <> value Then
                    Me._elevation = value
                    Me._saved = False
                End If
            End Set
        End Property
#End Region

#Region "計測値補正kW"
        Public Property MeasureCoefficient() As Double
            Get
                Return Me._measureCoefficient
            End Get
            Set(ByVal value As Double)
                ' Same rule as Elevation: only a changed value marks the document unsaved.
                If Me._measureCoefficient <> value Then
                    Me._measureCoefficient = value
                    Me._saved = False
                End If
            End Set
        End Property
#End Region

        '使ってない
        Public Property Temperature() As Temperature
            Get
                Return Me._temperature
            End Get
            Set(ByVal value As Temperature)
                Me._temperature = value
            End Set
        End Property
#Region "水冷ヒートポンプ用"
        '出口温度・入口温度
        Public Property WaterTemp() As TemperaturePair
            Get
                Return Me._waterTemp
            End Get
            Set(ByVal value As TemperaturePair)
                Me._waterTemp = value
            End Set
        End Property
#End Region

#Region "流量"
        '流量(使ってない)
        Public Property WaterFlow() As Double
            Get
                Return Me._waterFlow
            End Get
            Set(ByVal value As Double)
                Me._waterFlow = value
            End Set
        End Property
#End Region

#Region "凍結防止液量"
        '凍結防止液量
        Public Property AntiFreezeSolution() As Double
            Get
                Return Me._antiFreezeSolution
            End Get
            Set(ByVal value As Double)
                Me._antiFreezeSolution = value
            End Set
        End Property
#End Region

#Region "最低室内機設置可能室内幅空間巾ｍ"
        '最低室内機設置可能室内幅空間巾
        Public Property MinRoomDimensionWidth() As Double
            Get
                Return Me._minRoomDimensionWidth
            End Get
            Set(ByVal value As Double)
                Me._minRoomDimensionWidth = value
            End Set
        End Property
#End Region

#Region "最低室内機設置可能室内奥行空間巾ｍ"
        '最低室内機設置可能室内奥行空間巾
        Public Property MinRoomDimensionLength() As Double
            Get
                Return Me._minRoomDimensionLength
            End Get
            Set(ByVal value As Double)
                Me._minRoomDimensionLength = value
            End Set
        End Property
#End Region

#Region "最低室内機設置可能室内高さ空間幅ｍ"
        '最低室内機設置可能室内高さ空間幅
        Public Property MinRoomDimensionHeight() As Double
            Get
                Return Me._minRoomDimensionHeight
            End Get
            Set(ByVal value As Double)
                Me._minRoomDimensionHeight = value
            End Set
        End Property
#End Region

#Region "一番低い階の天井高さ"
        Public Property MinBottomFloorRoomDimensionWidth() As Double
            Get
                Return Me._minBottomFloorRoomDimensionWidth
            End Get
            Set(ByVal value As Double)
                Me._minBottomFloorRoomDimensionWidth = value
            End Set
        End Property

#End Region

#Region "一番低い階の室内奥行空間幅"
        Public Property MinBottomFloorRoomDimensionLength() As Double
            Get
                Return Me._minBottomFloorRoomDimensionLength
            End Get
            Set(ByVal value As Double)
                Me._minBottomFloorRoomDimensionLength = value
            End Set
        End Property
#End Region

#Region "一番低い階の室内高さ空間幅"
        Public Property MinBottomFloorRoomDimensionHeight() As Double
            Get
                Return Me._minBottomFloorRoomDimensionHeight
            End Get
            Set(ByVal value As Double)
                Me._minBottomFloorRoomDimensionHeight = value
            End Set
        End Property
#End Region


        ''' <summary>
        ''' Each assignment refreshes the page title, even when the value has not changed.
        ''' </summary>
        Public Property CanvasBlockCount() As Integer
            Get
                Return Me._canvasBlockCount
            End Get
            Set(ByVal value As Integer)
                Me._canvasBlockCount = value
                Me.RefreshPageTitle()
            End Set
        End Property

        Public Sub Activate()
            ' Makes this system the owner collection's active system; any other system loses that
            ' role.
            Me._ownerCollection.ActiveSystem = Me
        End Sub

        Public ReadOnly Property OutdoorUnits() As OutdoorUnits
            Get
                Return Me._outdoorUnits
            End Get
        End Property

        Public ReadOnly Property IndoorUnits() As IndoorUnits
            Get
                Return Me._indoorUnits
            End Get
        End Property

#Region "氷蓄熱ユニット"
        Public ReadOnly Property IceThermalStorageUnits() As IceThermalStorageUnits
            Get
                Return Me._iceThermalStorageUnits
            End Get
        End Property
#End Region


#Region "配管:Tube"
        Public ReadOnly Property Branches() As Branches
            Get
                Return Me._branches
            End Get
        End Property

        Public ReadOnly Property HeaderJoints() As HeaderJoints
            Get
                Return Me._headerJoints
            End Get
        End Property

        Public ReadOnly Property Tubes() As Tubes
            Get
                Return Me._tubes
            End Get
        End Property
#End Region


#Region "ソレノイドバルブ"
        Public ReadOnly Property SolenoidValves() As SolenoidValves
            Get
                Return Me._solenoidValves
            End Get
        End Property

#End Region

#Region "ソレノイドバルブベース"
        Public ReadOnly Property CompoundSolenoidValves() As CompoundSolenoidValves
            Get
                Return Me._compoundSolenoidValves
            End Get
        End Property
#End Region

        'PAC_UXのみのPするため(HHエラーチェック)
        Public ReadOnly Property Eq1600Tubes1() As Tubes
            Get
                Return Me._eq1600Tubes1
            End Get
        End Property

        Public ReadOnly Property Eq1600Tubes2() As Tubes
            Get
                Return Me._eq1600Tubes2
            End Get
        End Property

        Public ReadOnly Property Eq1600Branches1() As Branches
            Get
                Return Me._eq1600branches1
            End Get
        End Property

        Public ReadOnly Property Eq1600Branches2() As Branches
            Get
                Return Me._eq1600branches2
            End Get
        End Property

        Public ReadOnly Property Eq1600Ous1() As List(Of OutdoorUnit)
            Get
                Return Me._eq1600Ous1
            End Get
        End Property

#Region "3分岐"
        Public ReadOnly Property TripleBranches() As TripleBranches
            Get
                Return Me._tripleBranches
            End Get
        End Property
#End Region

#Region "レジューサ"
        Public ReadOnly Property Reducers() As Reducers
            Get
                Return Me._reducers
            End Get
        End Property
#End Region

#Region "豊富"
        Public ReadOnly Property ControlWires() As ControlWires
            Get
                Return Me._controlWires
            End Get
        End Property

#End Region

#Region "その他(リンク)"
        Public ReadOnly Property LinkSystems() As LinkSystems
            Get
                Return Me._linkSystems
            End Get
        End Property
#End Region

#Region "その他(クリーンルーム用配管キット)"
        Public ReadOnly Property CleanlessPipingKits() As CleanlessPipingKits
            Get
                Return Me._cleanlessPipingKits
            End Get
        End Property
#End Region

#Region "番号指定なし"
        ''' <summary>
        ''' Takes the GroupKey of the first outdoor unit whose master has a non-default key, then
        ''' falls back to the first unit's division. With no outdoor units it stays at the enum
        ''' default.
        ''' </summary>
        Public ReadOnly Property GroupKey() As OutdoorUnitGroupKeys
            Get
                Dim result As OutdoorUnitGroupKeys = Nothing

                For Each fou As OutdoorUnit In Me._outdoorUnits
                    If Not fou.Master Is Nothing Then
                        If fou.Master.GroupKey <> Nothing Then
                            result = fou.Master.GroupKey
                            Exit For
                        End If
                    End If
                Next

                If result = Nothing AndAlso Not Me.OutdoorUnitDivision Is Nothing Then
                    result = Me.OutdoorUnitDivision.GroupKey
                End If

                Return result
            End Get
        End Property


        ''' <summary>
        ''' 最大接続可能台数
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MaxOutdoorUnits() As Integer
            Get
                ' Three-step fallback: the first placed master with a non-zero MaxOutdoorUnits,
                ' then SetOutdoorUnit's division, then the first placed unit's division; the
                ' result is 0 when none supplies a value.
                Dim result As Integer = 0

                For Each fou As OutdoorUnit In Me._outdoorUnits
                    If Not fou.Master Is Nothing AndAlso fou.Master.MaxOutdoorUnits <> Nothing Then
                        result = fou.Master.MaxOutdoorUnits
                        Exit For
                    End If
                Next

                If result = Nothing AndAlso Not Me.SetOutdoorUnit Is Nothing AndAlso Not Me.SetOutdoorUnit.Division Is Nothing Then
                    result = Me.SetOutdoorUnit.Division.MaxOutdoorUnits
                End If

                If result = Nothing AndAlso Not Me.OutdoorUnitDivision Is Nothing Then
                    result = Me.OutdoorUnitDivision.MaxOutdoorUnits
                End If

                Return result
            End Get
        End Property

        ''' <summary>
        ''' GHP systems add up the MaxIndoorUnits of every outdoor unit, while other energy types
        ''' take the first non-zero value and stop. For example, two GHP units allowing 24 each give
        ''' 48.
        ''' </summary>
        Public ReadOnly Property MaxIndoorUnits() As Integer
            Get
                Dim result As Integer = 0                       '最大室内機接続台数
                Dim flg1 As Boolean = False                     'SGH850orSGH850Z＋GHP_POWERはｔ1付加価値
                Dim flg2 As Boolean = False                     'T1エクセルマルチはサイズ制限
                Dim totalOuCap As Integer = 0                   'T1エクセルマルチのみの合計能力

                For Each o As OutdoorUnit In Me._outdoorUnits
                    If Not o.Master Is Nothing Then
                        If o.Master.SpecialActionKey = OutdoorUnitSpecialActionKeys.GHP_SGWH850orSGWZ850 Then flg1 = True

                        If o.Master.SpecialActionKey = OutdoorUnitSpecialActionKeys.GHP_T1_WMulti OrElse _
                           o.Master.SpecialActionKey = OutdoorUnitSpecialActionKeys.GHP_TGWH850orTGWZ850 Then
                            flg2 = True

                            '合計能力を計算
                            totalOuCap += o.Master.UnitSize
                        End If

                        If o.Master.MaxIndoorUnits <> 0 Then
                            If Me.OutdoorUnitDivision.Type = Talvato.SpgGlobalModule.EnergyTypes.GHP Then
                                result += o.Master.MaxIndoorUnits
                            Else
                                result = o.Master.MaxIndoorUnits
                                Exit For
                            End If
                        End If
                    End If
                Next

                'SGH850orSGH850Z＋GHP_POWERはｔ1付加価値
                If flg1 AndAlso Me._outdoorUnits.Count >= 2 Then
                    ' With a flagged unit and at least two outdoor units, a fixed 48 replaces the
                    ' computed sum.
                    result = 48
                End If

                'T1エクセルマルチはサイズ制限
                If flg2 AndAlso Me._outdoorUnits.Count = 2 Then
                    ' totalOuCap adds UnitSize only for the two flagged keys, and only exact
                    ' listed totals map to a limit value. For example, 450 plus 560 gives 1010;
                    ' any other total keeps the earlier result. Because this step runs after the
                    ' 48 rule, it wins when both apply.
                    Select Case totalOuCap
                        '室内機合計能力900の時
                        Case 900
                            result = CInt(FixedDatas.LimitValues(LimitValueKeys.最大室内機数_GHP_T1Wマルチ900形))
                        Case 1010
                            result = CInt(FixedDatas.LimitValues(LimitValueKeys.最大室内機数_GHP_T1Wマルチ1010形))
                        Case 1120, 1160, 1270, 1420, 1560, 1700
                            result = CInt(FixedDatas.LimitValues(LimitValueKeys.最大室内機数_GHP_T1Wマルチ1120形以上))
                    End Select
                End If

                Return result
            End Get
        End Property

#End Region

#Region " Power Wires "

        Public ReadOnly Property PowerWires() As PowerWires
            Get
                Return Me._powerWires
            End Get
        End Property
#End Region

#Region " Power Switches "

        Public ReadOnly Property PowerSwitches() As PowerSwitches
            Get
                Return Me._powerSwitches
            End Get
        End Property
#End Region

#Region "室内機再接続"
        Public Property PowerSupplyWiringType() As PowerSupplyWiringTypeKeys
            Get
                Return Me._powerSupplyWiringTypeKey
            End Get
            Set(ByVal value As PowerSupplyWiringTypeKeys)
                Me._powerSupplyWiringTypeKey = value
            End Set
        End Property
#End Region

#Region "その他(コメント)"
        Public ReadOnly Property Comments() As Comments
            Get
                Return Me._comments
            End Get
        End Property
#End Region

        Public ReadOnly Property LengthCheckItems() As Dictionary(Of TubingLengthCheckItemKeys, TubingLengthCheckItem)
            Get
                Return Me._lengthCheckItems
            End Get
        End Property

        Public ReadOnly Property EqLengthCheckItems2() As Dictionary(Of TubingLengthCheckItemKeys, TubingLengthCheckItem)
            Get
                Return Me._eqLengthCheckItems2
            End Get
        End Property

        Public Property TubingError() As Boolean
            Get
                Return Me._tubingError
            End Get
            Set(ByVal value As Boolean)
                Me._tubingError = value
            End Set
        End Property

#Region " 室外機設定 "

        ''' <summary>
        ''' Check_HighFresh, MaxOutdoorUnits and IsUXEquipment1600 read this chosen unit before or
        ''' instead of the placed outdoor units.
        ''' </summary>
        Public Property SetOutdoorUnit() As FixedOutdoorUnit
            Get
                Return Me._setOutdoorUnit
            End Get
            Set(ByVal value As FixedOutdoorUnit)
                Me._setOutdoorUnit = value
            End Set
        End Property

#End Region

#Region "20090304扉沓 UX設備の1600室外機を設置する場合のみTrue/配管図面作成時変更"

        ''' <summary>
        ''' True only when the first unit's division is in one of the two listed UX4 groups and
        ''' SetOutdoorUnit has UnitSize 1600. With no division or no chosen unit it returns the
        ''' Boolean default, False.
        ''' </summary>
        Public ReadOnly Property IsUXEquipment1600() As Boolean
            Get
                Dim result As Boolean

                If Not Me.OutdoorUnitDivision Is Nothing AndAlso Not Me._setOutdoorUnit Is Nothing Then
                    Select Case Me.OutdoorUnitDivision.GroupKey
                        Case OutdoorUnitGroupKeys.PAC_UX4_設備用, OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル
                            If Me._setOutdoorUnit.UnitSize = 1600 Then result = True
                    End Select
                End If

                Return result
            End Get
        End Property

#End Region

    End Class

End Namespace
