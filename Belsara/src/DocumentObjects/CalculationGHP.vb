' Computes correction coefficients and multiplies them: a temperature coefficient interpolated
' over capacity ratio, indoor temperature and outdoor temperature; an outdoor-to-indoor capacity
' factor; and a length coefficient interpolated over pipe length and up/down values. SetParameter
' must store the inputs before CalcMain runs, and the results stay in fields read through the
' properties until Reset or the next CalcMain. Each interpolation reloads the axis grids into the
' shared mX array with GetInitialData and brackets each input with Search_Idx. It then fetches
' eight corner values from the database with GetTable and blends them with ComplementY.
' Separately, the constructor caches the hot capacity table that GetHotCapacity reads.
Option Explicit On
Option Strict On

Imports System.Data.OleDb
Imports Talvato.Common
Imports Talvato.SpgGlobalModule
Imports Belsara.DocumentObjects
Namespace DocumentObjects

    Friend Class CalculationGHP

        'テーブル定数
        Private Const mcFormat As String = "0.00"

        Private Structure HotCapaTable
            Public Key As Integer
            Public Cool As Double
            Public HotBasic As Double
            Public HotCalc As Double
            Public HotCatalog As Double
        End Structure

        Private _cn As OleDbConnection = Nothing
        ''' <summary>
        ''' Records that this instance opened the connection itself rather than receiving it. Such
        ''' a connection is closed once the hot capacity table is read; the later queries' adapters
        ''' open it for each fill.
        ''' </summary>
        Private _cn_open_myself As Boolean = False
        ''' <summary>
        ''' Hot capacity rows keyed by Cool. GetHotCapacity needs an exact Double match of the
        ''' indoor unit's cooling capacity, and a repeated Cool value in the table makes Add throw
        ''' while the constructor runs.
        ''' </summary>
        Private _hotCapaTables As SortedDictionary(Of Double, HotCapaTable) = Nothing

        Private mParam As GHP_CalcParameterType

        ''' <summary>
        ''' Three interpolation axes, each with grid values in dval and their count in dnum. Axis 0
        ''' is capacity ratio or the fixed 0/1 length axis, axis 1 is indoor temperature or pipe
        ''' length, and axis 2 is outdoor temperature or the up/down values. GetInitialData
        ''' overwrites them on every interpolation.
        ''' </summary>
        Private mX(2) As Xdatastruct

        Public Sub New(Optional ByVal cn As OleDbConnection = Nothing)
            ' A data reader needs an open connection, so a connection fetched here is opened for
            ' the read in ReadHotCapaTable.
            If cn Is Nothing Then
                _cn = Belsara.FixedDataObjects.FixedDatas.GetMasterDatabaseConnection
                _cn.Open()
                _cn_open_myself = True
            Else
                _cn = cn
            End If
            Dim i As Integer
            ' Each axis gets 22 slots, indices 0 to 21; a grid table with more rows makes
            ' GetInitialData fail with an index error.
            For i = 0 To mX.Length - 1
                ReDim mX(i).dval(21)
            Next i
            ReadHotCapaTable()
            If _cn_open_myself Then _cn.Close()
        End Sub

        Private Sub ReadHotCapaTable()
            _hotCapaTables = New SortedDictionary(Of Double, HotCapaTable)
            Dim cmd As New OleDbCommand("SELECT * FROM [GHP_Hot_Capa_Table]", _cn)
            Dim r As OleDbDataReader = cmd.ExecuteReader
            Do While r.Read
                Dim hct As HotCapaTable
                hct = Nothing
                hct.Cool = CDbl(r("Cool"))
                hct.HotBasic = CDbl(r("HotBasic"))
                hct.HotCalc = CDbl(r("HotCalc"))
                hct.HotCatalog = CDbl(r("HotCatalog"))
                _hotCapaTables.Add(hct.Cool, hct)
            Loop
            r.Close()
        End Sub

        ''' <summary>
        ''' Finds the row whose Cool equals the unit's cooling capacity and returns the heating
        ''' capacity that CapacityType selects. The standard type prefers the unit's own heating
        ''' capacity when its master sets UseHotCapa, but even that branch needs the cooling
        ''' capacity to be in the table. A missing capacity or any other CapacityType gives 0.
        ''' </summary>
        Friend Function GetHotCapacity(ByVal iu As IndoorUnit, ByVal CapacityType As IndoorUnitHotCapacityTypeEnum) As Double
            GetHotCapacity = 0
            Dim cool As Double = CDbl(iu.GetCapacity(CoolHeatKeys.冷房))
            If (_hotCapaTables.ContainsKey(cool)) Then
                Dim hct As HotCapaTable = _hotCapaTables(cool)
                Select Case CapacityType
                    Case IndoorUnitHotCapacityTypeEnum.gciuhct標準
                        If iu.Master.UseHotCapa Then
                            GetHotCapacity = CDbl(iu.GetCapacity(CoolHeatKeys.暖房))
                        Else
                            GetHotCapacity = hct.HotBasic
                        End If
                    Case IndoorUnitHotCapacityTypeEnum.gciuhct計算
                        GetHotCapacity = hct.HotCalc
                    Case IndoorUnitHotCapacityTypeEnum.gciuhctカタログ
                        GetHotCapacity = hct.HotCatalog
                End Select
            End If
        End Function

        'Calc_mainは補正係数を算出するメインルーチン
        Friend Function CalcMain() As Boolean

            'Calc_1()から順に補正係数を算出していく

            'Calc_1()で温湿度条件補正値を計算する
            mOndoHoseiKeisuu = Calc_1()

            '室内外機容量比率を計算する。
            mShitunaigaiHoseiKeisuu = Calc_2()

            '相当長補正係数を計算する
            mSoutoutyouHoseiKeisuu = Calc_3()

            '各補正係数の積を計算する
            mHoseiKeisuu = Math.Round(mOndoHoseiKeisuu * mShitunaigaiHoseiKeisuu _
                                      * mSoutoutyouHoseiKeisuu, 2, MidpointRounding.AwayFromZero)

            ' Always reports success. For example, factors 0.95, 1.12 and 0.97 multiply to
            ' 1.03208, which is stored as 1.03 and read through HoseiKeisuu.
            Return True
        End Function


        'Calc_1関数は、「冷房」「暖房」条件での室内機の能力比率と
        'それに対応する各温度条件における補正値をテーブル（DB)より
        '参照し、実運転での補正値を計算する。
        '関数戻り値は計算された大さんの補正係数
        Public Function Calc_1(Optional ByVal Youryouhi100PercentFlg As Boolean = False) As Double
            ' Inputs in axis order: capacity ratio in percent, indoor temperature, outdoor
            ' temperature.
            Dim xinp(2) As Double

            ' The ratio is indoor over outdoor capacity, e.g. 50 / 40 × 100 = 125. The flag forces
            ' 100, and zero outdoor capacity gives 0, which CalcHokan then clamps up to the lowest
            ' grid value.
            If Youryouhi100PercentFlg Then
                xinp(0) = 100
            Else
                If mParam.OUT_CAP <> 0 Then
                    xinp(0) = mParam.IN_CAP / mParam.OUT_CAP * 100.0#
                Else
                    xinp(0) = 0
                End If
            End If
            ' Only in cooling with GHPIndoorCoefPattern set is the ratio capped, e.g. 140 becomes
            ' 130.
            If mParam.UNTEN_MODE = CalcUntenModeEnum.gcum冷房 And mParam.GHPIndoorCoefPattern Then
                If xinp(0) >= 130 Then
                    xinp(0) = 130
                End If
            End If

            xinp(1) = mParam.IN_TEMP
            xinp(2) = mParam.OUT_TEMP

            Calc_1 = Math.Round(CalcHokan(CalcTargetEnum.gcct温湿度条件補正値, xinp), 2, MidpointRounding.AwayFromZero)

        End Function

        ''' <summary>
        ''' Returns outdoor capacity over indoor capacity as a factor, e.g. 56 / 50 = 1.12. Zero
        ''' indoor capacity gives 0.
        ''' </summary>
        Public Function Calc_2() As Double
            If mParam.IN_CAP <> 0 Then
                Calc_2 = Math.Round(mParam.OUT_CAP / mParam.IN_CAP, 2, MidpointRounding.AwayFromZero)    ''暖房では元々100以上により1.00以上ですが。逆にした方が良いかの仕様待ち
            Else
                Calc_2 = 0
            End If
        End Function


        ''' <summary>
        ''' Axis 0 is fed 0 against the fixed grid 0 and 1 that GetInitialData sets, so the final
        ''' blend in CalcHokan returns exactly s1, the Dummy = 1 result. The Dummy = 2 rows are
        ''' still queried but get zero weight.
        ''' </summary>
        Public Function Calc_3() As Double

            Dim xinp(2) As Double

            xinp(0) = 0

            xinp(1) = mParam.PIPE_LEN_L
            xinp(2) = mParam.PIPE_LEN_H

            Calc_3 = Math.Round(CalcHokan(CalcTargetEnum.gcct相当長補正値, xinp), 2, MidpointRounding.AwayFromZero)
        End Function


        '直線補間計算を行う関数
        '補間する値はSrcXとする
        '補間する値を含む配列の両端は、SrcX0、SrcX1とする
        '補間した時のSrcX0、SrcX1に対応する値をY0, y1とする
        '関数の戻り値は、補間による計算結果

        Private Function ComplementY(ByVal SrcX As Double, ByVal SrcX0 As Double, ByVal SrcX1 As Double, _
                            ByVal Y0 As Double, ByVal y1 As Double) As Double

            ' Straight-line interpolation between (SrcX0, Y0) and (SrcX1, y1). For example, SrcX
            ' 25 between 20 and 30 with values 1.0 and 0.8 gives 0.5 × (−0.2) + 1.0 = 0.9. The two
            ' grid points must differ.
            ComplementY = (SrcX - SrcX0) / (SrcX1 - SrcX0) * (y1 - Y0) + Y0

        End Function

        '
        '  CalculationGHPクラスのなかのサブルーチン
        Private Function CalcHokan(ByVal CalcTarget As CalcTargetEnum, ByVal xinp() As Double) As Double

            '２冊の能力比率テーブルより該当範囲を検索し、
            'xinp()の他の２軸は温度・長さの範囲がなるべく小さくなるように
            '選択する。選択は、温度・長さの中央の値より選択する。
            'Ex. -5 ~ 10   15 ~ 20   や、　100 ~ 120   121 ~ 140 

            GetInitialData(CalcTarget)

            Dim i As Integer

            Dim f_table(4) As Double

            Dim idx(2, 2) As Integer
            'mX(0)は能力比または上下
            'mX(1)は温度、長さ
            'mX(2)は室外温度

            Dim i0idx, i1idx As Integer

            ' Search_Idx takes xinp(i) by reference, so each input is clamped into its axis range
            ' here and no blend extrapolates. idx(i,0) and idx(i,1) receive the lower and upper
            ' grid indices.
            For i = 0 To 2
                Search_Idx(xinp(i), mX(i).dval, mX(i).dnum - 1, i0idx, i1idx)
                idx(i, 0) = i0idx
                idx(i, 1) = i1idx
            Next i

            'mX(0)は能力比または上下
            'mX(1)は温度、長さ
            'mX(2)は室外温度の条件で、3次元補間を行う
            Dim n As Integer = 0
            Dim r0, r1 As Double

            '補間すべきテーブルの値４つの値をDB(f_table())に読込む作業

            For x0num As Integer = 0 To 1
                ' The outer loop walks axis 2 and the inner loop axis 1, so f_table 0 to 3 hold
                ' (low1, low2), (high1, low2), (low1, high2) and (high1, high2) at the lower axis
                ' 0 index. Each call is a separate query.
                For x1num As Integer = 0 To 1
                    f_table(n) = GetTable(CalcTarget, idx(0, 0), idx(1, x1num), idx(2, x0num))
                    n = n + 1
                Next

            Next

            ' r0 and r1 blend along axis 1 at the lower and upper axis 2 points; s1 then blends
            ' them along axis 2.
            r0 = ComplementY(xinp(1), mX(1).dval(idx(1, 0)), mX(1).dval(idx(1, 1)), f_table(0), f_table(1))
            r1 = ComplementY(xinp(1), mX(1).dval(idx(1, 0)), mX(1).dval(idx(1, 1)), f_table(2), f_table(3))

            Dim s1 As Double = ComplementY(xinp(2), mX(2).dval(idx(2, 0)), mX(2).dval(idx(2, 1)), r0, r1)

            n = 0

            '補間すべきテーブルの値４つの値をDB(f_table())に読込む作業
            For x0num As Integer = 0 To 1
                For x1num As Integer = 0 To 1
                    f_table(n) = GetTable(CalcTarget, idx(0, 1), idx(1, x1num), idx(2, x0num))
                    n = n + 1
                Next

            Next
            r0 = ComplementY(xinp(1), mX(1).dval(idx(1, 0)), mX(1).dval(idx(1, 1)), f_table(0), f_table(1))
            r1 = ComplementY(xinp(1), mX(1).dval(idx(1, 0)), mX(1).dval(idx(1, 1)), f_table(2), f_table(3))

            Dim s2 As Double = ComplementY(xinp(2), mX(2).dval(idx(2, 0)), mX(2).dval(idx(2, 1)), r0, r1)

            ' Final blend along axis 0 between the lower and upper capacity-ratio results, after
            ' eight GetTable queries in all.
            CalcHokan = ComplementY(xinp(0), mX(0).dval(idx(0, 0)), mX(0).dval(idx(0, 1)), s1, s2)

        End Function


        ''' <summary>
        ''' Reloads the grids for the target on every call, each read in [Order] sequence, which
        ''' Search_Idx expects to be ascending. The 室内外能力比補正値 target loads nothing and leaves mX as
        ''' it was.
        ''' </summary>
        Private Sub GetInitialData(ByVal CalcTarget As CalcTargetEnum)

            'DB　GHP_Capa_Ratio より、能力比のテーブル値を読む
            ' The Order フィールド順に読み込む

            Select Case CalcTarget
                Case CalcTargetEnum.gcct温湿度条件補正値

                    Dim oleAdp As New OleDbDataAdapter("SELECT * FROM [GHP_Capa_Ratio] ORDER BY [Order]", _cn)
                    Dim DS As New DataSet()
                    oleAdp.Fill(DS)
                    Dim dt As DataTable = DS.Tables(0)

                    Dim idx As Integer = 0
                    Dim dr1 As DataRow

                    mX(0).dnum = 0

                    For Each dr1 In dt.Rows
                        mX(0).dnum += 1
                        mX(0).dval(idx) = CDbl(dr1("Value"))
                        idx += 1
                    Next

                    'DB GHP_Indoor_Coef より、温度 DBの温度条件値補正値のテーブルの値を読み取る
                    'The orderフィールド順に読み込む
                    ' 当初は、Night, Normal, Day の３パターン値であったが、Dayのパターン値は
                    '仕様より削除されたので、無くなっている。 1999.3.30
                    If mParam.GHPIndoorCoefPattern Then
                        ' Both temperature axes use PatternKey 2 when GHPIndoorCoefPattern is set
                        ' and 1 otherwise. They use OperateMode 1 for cooling and 2 for any other
                        ' mode, the same mapping GetTable uses.
                        oleAdp = New OleDbDataAdapter("SELECT * FROM [GHP_Indoor_Coef] WHERE [PatternKey] = 2 AND [OperateMode] = " & ((If(mParam.UNTEN_MODE = CalcUntenModeEnum.gcum冷房, 1, 2))).ToString & " ORDER BY [Order]", _cn)
                    Else
                        oleAdp = New OleDbDataAdapter("SELECT * FROM [GHP_Indoor_Coef] WHERE [PatternKey] = 1 AND [OperateMode] = " & ((If(mParam.UNTEN_MODE = CalcUntenModeEnum.gcum冷房, 1, 2))).ToString & " ORDER BY [Order]", _cn)
                    End If
                    DS = New DataSet()
                    oleAdp.Fill(DS)
                    dt = DS.Tables(0)

                    idx = 0

                    mX(1).dnum = 0

                    For Each dr1 In dt.Rows
                        mX(1).dnum += 1
                        mX(1).dval(idx) = CDbl(dr1("Value"))
                        idx += 1
                    Next

                    '室外温度
                    If mParam.GHPIndoorCoefPattern Then
                        oleAdp = New OleDbDataAdapter("SELECT * FROM [GHP_Outside_Temp] WHERE [PatternKey] = 2 AND [OperateMode] = " & ((If(mParam.UNTEN_MODE = CalcUntenModeEnum.gcum冷房, 1, 2))).ToString & " ORDER BY [Order]", _cn)
                    Else
                        oleAdp = New OleDbDataAdapter("SELECT * FROM [GHP_Outside_Temp] WHERE [PatternKey] = 1 AND [OperateMode] = " & ((If(mParam.UNTEN_MODE = CalcUntenModeEnum.gcum冷房, 1, 2))).ToString & " ORDER BY [Order]", _cn)
                    End If
                    DS = New DataSet()
                    oleAdp.Fill(DS)
                    dt = DS.Tables(0)

                    idx = 0
                    mX(2).dnum = 0

                    For Each dr1 In dt.Rows
                        mX(2).dnum += 1
                        mX(2).dval(idx) = CDbl(dr1("Value"))
                        idx += 1
                    Next

                Case CalcTargetEnum.gcct室内外能力比補正値


                Case CalcTargetEnum.gcct相当長補正値
                    Dim oleAdp As OleDbDataAdapter
                    Dim DS As DataSet
                    Dim dt As DataTable

                    ' This axis has no table; the fixed grid 0 and 1 pairs with Calc_3's input of
                    ' 0 and with the Dummy key in GetTable.
                    mX(0).dnum = 2
                    mX(0).dval(0) = 0.0#
                    mX(0).dval(1) = 1.0#

                    oleAdp = New OleDbDataAdapter("SELECT * FROM [GHP_Length] WHERE [PatternKey] = " & mParam.PipeCalcPatternID.ToString & " ORDER BY [Order]", _cn)
                    DS = New DataSet()
                    oleAdp.Fill(DS)
                    dt = DS.Tables(0)

                    Dim dr1 As DataRow
                    Dim idx As Integer = 0

                    mX(1).dnum = 0

                    For Each dr1 In dt.Rows
                        mX(1).dnum += 1
                        mX(1).dval(idx) = CDbl(dr1("Value"))
                        idx += 1
                    Next

                    ' Up_DownパターンKEYは長さパターンに一致する

                    oleAdp = New OleDbDataAdapter("SELECT * FROM [GHP_Up_Down] WHERE [PatternKey] = " & mParam.PipeCalcPatternID.ToString & " ORDER BY [Order]", _cn)
                    DS = New DataSet()
                    oleAdp.Fill(DS)
                    dt = DS.Tables(0)

                    idx = 0

                    mX(2).dnum = 0
                    Dim dr2 As DataRow
                    For Each dr2 In dt.Rows
                        mX(2).dnum += 1
                        mX(2).dval(idx) = CDbl(dr2("Value"))
                        idx += 1
                    Next

            End Select

        End Sub

        '
        Private Function GetTable(ByVal CalcTarget As CalcTargetEnum, ByVal x0num As Integer, _
                                  ByVal x1num As Integer, ByVal x2num As Integer) As Double

            ' Stays 0 when no row matches or the target has no case; when several rows match, the
            ' last one read wins.
            GetTable = 0

            Select Case CalcTarget
                '      x0     x1     x2 
                ' 能力比   温度   室外温度 : X軸オーナーの指定、0~
                Case CalcTargetEnum.gcct温湿度条件補正値

                    'テーブル設定値
                    Dim TsQuery As String = "SELECT * FROM [GHP_Temp_Coef] WHERE"
                    ' Kye : 1
                    TsQuery &= " [PatternKey] = " & CInt(mParam.CalcPatternKey).ToString
                    ' Kye : 運転モ−ド
                    TsQuery &= " AND [UnitSize] = " & (mParam.OUT_CAP_TRUE * 10.0#).ToString("0")
                    ' Kye : 運転モ−ド
                    TsQuery &= " AND [OperateMode] = " & ((If(mParam.UNTEN_MODE = CalcUntenModeEnum.gcum冷房, 1, 2))).ToString
                    ' Kye : 能力比
                    TsQuery &= " AND [CapacityRatio] = " & (x0num + 1).ToString
                    ' Kye : 室外温度
                    TsQuery &= " AND [OutdoorTemp] = " & (x2num + 1).ToString

                    ' Grid indices become the 1-based CapacityRatio and OutdoorTemp keys. UnitSize
                    ' is OUT_CAP_TRUE × 10 without decimals, e.g. 5.6 gives 56.
                    Dim oleAdp As New OleDbDataAdapter(TsQuery, _cn)
                    Dim DS As New DataSet()
                    oleAdp.Fill(DS)
                    Dim dt As DataTable = DS.Tables(0)

                    Dim idx As Integer = 0
                    Dim dr As DataRow
                    For Each dr In dt.Rows
                        '' 2009/10/09 内外温度条件、Mediumパターン対応 
                        If mParam.UNTEN_MODE = CalcUntenModeEnum.gcum冷房 And _
                           mParam.GHPIndoorCoefPattern Then
                            ' In this case the first three indoor columns are MediumValue1 to 3,
                            ' and later indices shift onto Value columns: x1num 3 reads Value1 and
                            ' x1num 4 reads Value2. Otherwise x1num 0 reads Value1, and so on.
                            If x1num < 3 Then
                                GetTable = CDbl(dr("MediumValue" & (x1num + 1).ToString))
                            Else
                                GetTable = CDbl(dr("Value" & (x1num + 1 - 3).ToString))
                            End If
                        Else
                            GetTable = CDbl(dr("Value" & (x1num + 1).ToString))
                        End If
                    Next

                   ''''2009/03/20 Coolフィールドから、「冷Pレート＊1000」フィールド追加のため
                Case CalcTargetEnum.gcct室内外能力比補正値
                'これは真では無い。室内機補正係数のテーブルである

                Case CalcTargetEnum.gcct相当長補正値

                    'テーブル設定値
                    Dim TsQuery As String = "SELECT * FROM [GHP_Length_Coef] WHERE"
                    ' Kye : 1
                    TsQuery &= " [PatternKey] = " & mParam.PipeCalcPatternID.ToString
                    ' Kye : 運転モ−ド
                    TsQuery &= " AND [OperateMode] = " & ((If(mParam.UNTEN_MODE = CalcUntenModeEnum.gcum冷房, 1, 2))).ToString
                    ' Dummy
                    TsQuery &= " AND [Dummy] = " & (x0num + 1).ToString
                    ' Kye : 室外温度
                    TsQuery &= " AND [ElevDifference] = " & (x2num + 1).ToString

                    ' Dummy and ElevDifference take the 1-based axis 0 and axis 2 indices; the
                    ' pattern key and mode mapping match GetInitialData.
                    Dim oleAdp As New OleDbDataAdapter(TsQuery, _cn)
                    Dim DS As New DataSet()
                    oleAdp.Fill(DS)
                    Dim dt As DataTable = DS.Tables(0)

                    Dim idx As Integer = 0
                    Dim dr As DataRow
                    For Each dr In dt.Rows
                        ' Only three length columns are read, so an axis 1 index above 2 leaves
                        ' the result at 0.
                        Select Case x1num
                            Case 0
                                GetTable = CDbl(dr("Value1"))
                            Case 1
                                GetTable = CDbl(dr("Value2"))
                            Case 2
                                GetTable = CDbl(dr("Value3"))
                        End Select
                    Next

            End Select

        End Function


        ''' <summary>
        ''' Results stored by CalcMain and zeroed by Reset; calling Calc_1 to Calc_3 alone does not
        ''' store them.
        ''' </summary>
        Private mOndoHoseiKeisuu As Double
        Private mShitunaigaiHoseiKeisuu As Double
        Private mSoutoutyouHoseiKeisuu As Double
        Private mHoseiKeisuu As Double

        Public ReadOnly Property HoseiKeisuu() As Double
            Get
                Return mHoseiKeisuu
            End Get
        End Property

        Public ReadOnly Property OndoHoseiKeisuu() As Double
            Get
                Return mOndoHoseiKeisuu
            End Get
        End Property

        Public Function GetParam() As GHP_CalcParameterType

            Return mParam

        End Function

        Public Sub Reset()

            mOndoHoseiKeisuu = 0.0#
            mShitunaigaiHoseiKeisuu = 0.0#
            mSoutoutyouHoseiKeisuu = 0.0#
            mHoseiKeisuu = 0.0#
        End Sub

        ''' <summary>
        ''' Clamps SrcData into Xarg(0) to Xarg(Xargnum), which also changes the caller's value,
        ''' then finds the interval holding it; this needs at least two ascending points. With grid
        ''' 90, 100, 110, 130, an input of 105 gives indices 1 and 2. An input of 140 is clamped to
        ''' 130, and since no point exceeds 130 it gives 2 and 3, as an exact 130 does.
        ''' </summary>
        Private Sub Search_Idx(ByRef SrcData As Double, ByRef Xarg() As Double, ByVal Xargnum As Integer, _
                                ByRef idx0 As Integer, ByRef idx1 As Integer)

            If SrcData < Xarg(0) Then
                SrcData = Xarg(0)
            ElseIf SrcData > Xarg(Xargnum) Then
                SrcData = Xarg(Xargnum)
            End If

            Dim i As Integer
            For i = 1 To Xargnum
                If SrcData < Xarg(i) Then
                    idx0 = i - 1
                    idx1 = i
                    Exit Sub
                End If
            Next
            idx0 = Xargnum - 1
            idx1 = Xargnum
        End Sub

        ''' <summary>
        ''' Must run before CalcMain; these parameters drive every axis input and every table query.
        ''' </summary>
        Public Sub SetParameter(ByVal param As GHP_CalcParameterType)

            mParam = param

        End Sub

        Public ReadOnly Property ShitunaigaiHoseiKeisuu() As Double
            Get
                Return mShitunaigaiHoseiKeisuu
            End Get
        End Property

        Public ReadOnly Property SoutoutyouHoseiKeisuu() As Double
            Get
                Return mSoutoutyouHoseiKeisuu
            End Get
        End Property
    End Class
End Namespace
