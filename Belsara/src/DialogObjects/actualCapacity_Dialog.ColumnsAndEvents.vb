' Shows one tubing system at a time in two grids, system information and per-indoor-unit actual
' capacity, choosing the grid layout from the system's outdoor unit division. The enums fix the
' column order for each layout, and the combo box handler picks a header, system and capacity
' builder set from them. Load restores the saved form size and position and keeps the form on
' screen, and FormClosed stores them again, so the two handlers work as a pair.
Imports Talvato
Imports Belsara.DocumentObjects
Imports System.Text.RegularExpressions

Namespace DialogObjects
Partial Friend Class actualCapacity_Dialog
    Inherits DialogBase

    ''' <summary>
    ''' データグリッドの列
    ''' </summary>
    Public Enum DSystemInformationHeaderColumns
        冷暖房 = 0
        室内外能力比
        相当長
        室内機定格能力合計
        室外機補正能力合計
        室内機補正能力合計
        ''' <summary>
        ''' max takes the same value as the last column, so it names the highest column index rather
        ''' than adding a column.
        ''' </summary>
        max = 室内機補正能力合計
    End Enum
    ''' <summary>
    ''' データグリッドの列
    ''' </summary>
    Public Enum CSystemInformationHeaderColumns
        冷暖房 = 0
        室内外能力比
        室外温湿度条件
        相当長
        max = 相当長
    End Enum
    ''' <summary>
    ''' Each layout gets its own column enum because the layouts show different numbers and orders
    ''' of columns; here max is 14 columns minus one, so 13.
    ''' </summary>
    Public Enum CActualCapacityHeaderColumns
        番号_図番 = 0
        室名_品番
        冷暖房
        定格能力
        室内外接続容量比
        空気条件による能力補正_空気条件
        空気条件による能力補正_補正比
        補正能力
        配管相当長による補正_高低差
        配管相当長による補正_相当長
        配管相当長による補正_補正係数
        室内機配分比率
        室内機補正能力
        実能力
        max = 実能力
    End Enum
    ''' <summary>
    ''' データグリッドの列
    ''' </summary>
    Public Enum BSystemInformationHeaderColumns
        冷暖房 = 0
        室外機
        室内外能力比
        室外温湿度条件
        相当長
        max = 相当長
    End Enum
    Public Enum BActualCapacityHeaderColumns
        番号_図番 = 0
        室名_品番
        冷暖房
        定格能力
        室内ユニットの補正能力
        室内温湿度条件
        温度条件による能力補正係数
        配管相当長による能力補正係数_高低差
        配管相当長による能力補正係数_相当長
        配管相当長による能力補正係数_補正係数
        実能力_kW
        実能力_kcal_h
        電気ヒータ
        max = 電気ヒータ
    End Enum
    ''' <summary>
    ''' データグリッドの列
    ''' </summary>
    Public Enum ESystemInformationHeaderColumns
        冷暖房 = 0
        室内外能力比
        室外温湿度条件
        相当長
        max = 相当長
    End Enum
    ''' <summary>
    ''' 仮定冷房能力 shares its value with 着霜除霜による能力補正値, so both names address the same column index (8),
    ''' and max stays at 15 for 16 columns.
    ''' </summary>
    Public Enum EActualCapacityHeaderColumns
        番号_図番 = 0
        室名_品番
        冷暖房
        定格能力
        室内外接続容量比
        空気条件による能力補正_空気条件
        空気条件による能力補正_補正比
        補正能力
        着霜除霜による能力補正値
        ''' <summary>The data rows fill the column the header titles 着霜除霜による能力補正値.</summary>
        仮定冷房能力 = 着霜除霜による能力補正値
        配管相当長による補正_高低差
        配管相当長による補正_相当長
        配管相当長による補正_補正係数
        室内機配分比率
        室内機補正能力
        実能力
        max = 実能力
    End Enum

    ''' <summary>
    ''' セル書式設定
    ''' </summary>
    Private Sub borderColor()
        ' Sets a light gray border on both sides for _item's new style.
        _item.StyleNew.Border.Color = Color.LightGray
        _item.StyleNew.Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.Both
    End Sub

    ''' <summary>
    ''' フォームロード
    ''' </summary>
    Private Sub actualCapacity_Dialog_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        'サイズを取得
        Me.Size = _root.AppConfig.GetFormSize(Me)
        '位置を取得
        Me.Location = _root.AppConfig.GetFormLocation(Me)
        '画面内に収まってるか？
        _root.AppConfig.SetFormPosInScreen(Me)
    End Sub

    ''' <summary>
    ''' 「一覧」のコンボボックスを変更
    ''' </summary>
    Private Sub systemComboBox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles systemComboBox.SelectedIndexChanged
        Me.systemInformationC1FlexGrid.Redraw = False
        Me.actualCapacityOfIndoorUnitC1FlexGrid.Redraw = False

        Dim selectedTubingSystem As TubingSystem
        ' With no selected item, only the B-type capacity builder runs, and it is passed Nothing.
        If Me.systemComboBox.SelectedItem IsNot Nothing Then

            selectedTubingSystem = CType(Me.systemComboBox.SelectedItem, TubingSystem)

            ' When the division is Nothing, neither grid is rebuilt, though both are still
            ' auto-sized and redrawn below.
            If selectedTubingSystem.OutdoorUnitDivision IsNot Nothing Then
                ' The capacity-DLL pattern uses the D layout, and its calculation runs once, with
                ' the result passed to both the system and the capacity builders.
                If selectedTubingSystem.OutdoorUnitDivision.CalcPatternKey = Talvato.SpgGlobalModule.CalcPatternKeys.能力計算DLL Then

                    '能力計算
                    Dim calcActualCapacity As CalculationActualCapacity = selectedTubingSystem.Calculation(CalculatingExceptionMode.None, SpgGlobalModule.EnergyTypes.All, Nothing)

                    '共通ヘッダー
                    SetDtypeHeader()
                    'システム情報を作成
                    SetDtypeTubingSystem(selectedTubingSystem, calcActualCapacity)
                    '実能力一覧を作成
                    SetDtypeActualCapacity(selectedTubingSystem, calcActualCapacity)

                Else

                    ' GHP divisions go to the E or the C layout, and every other type goes to the
                    ' A or the B layout.
                    If selectedTubingSystem.OutdoorUnitDivision.Type = SpgGlobalModule.EnergyTypes.GHP Then
                        Dim isS7 As Boolean = False
                        If selectedTubingSystem.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム OrElse _
                            selectedTubingSystem.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル Then
                            ' One matching outdoor unit is enough to set isS7, and the loop goes
                            ' on through the rest without changing that result.
                            For Each _outdoorUnit As OutdoorUnit In selectedTubingSystem.OutdoorUnits
                                ' The pattern needs any first character followed by "-E"; for
                                ' example "A-E100" matches, while "AB-E100" does not.
                                If _outdoorUnit.Master IsNot Nothing AndAlso Regex.IsMatch(_outdoorUnit.Master.Text, "^.-E") Then
                                    isS7 = True
                                End If
                            Next
                        End If

                        ' isS7 can be True only for the two hybrid group keys, so every other GHP
                        ' group gets the C layout.
                        If isS7 Then
                            'ＧＨＰ（Ｅ）
                            SetEtypeHeader()
                            SetEtypeTubingSystem(selectedTubingSystem)
                            SetEtypeActualCapacity(selectedTubingSystem)
                        Else
                            'ＧＨＰと同じフォーム
                            SetCtypeHeader()
                            SetCtypeTubingSystem(selectedTubingSystem)
                            SetCtypeActualCapacity(selectedTubingSystem)
                        End If
                    Else

                        ' ActualCapacityCancel is checked first, so it forces the B layout even
                        ' when IsActualCapacityNewLayout is also True.
                        If selectedTubingSystem.OutdoorUnitDivision.ActualCapacityCancel Then
                            'Ｂタイプ
                            SetBtypeHeader(selectedTubingSystem)
                            SetBtypeTubingSystem(selectedTubingSystem)
                            SetBtypeActualCapacity(selectedTubingSystem)
                        ElseIf selectedTubingSystem.IsActualCapacityNewLayout Then
                            '能力計算
                            Dim calcActualCapacity As CalculationActualCapacity = selectedTubingSystem.Calculation(CalculatingExceptionMode.None, SpgGlobalModule.EnergyTypes.All, Nothing)

                            'Ａタイプ
                            SetAtypeHeader(selectedTubingSystem)
                            ' The same calculation result feeds both A-type builders, so the two
                            ' grids show figures from a single calculation.
                            SetAtypeTubingSystem(selectedTubingSystem, calcActualCapacity)
                            SetAtypeActualCapacity(selectedTubingSystem, calcActualCapacity)
                        Else
                            'Ｂタイプ
                            SetBtypeHeader(selectedTubingSystem)
                            SetBtypeTubingSystem(selectedTubingSystem)
                            SetBtypeActualCapacity(selectedTubingSystem)
                        End If
                    End If

                End If

            End If
        Else
            '内外バランスが０個。
            SetBtypeActualCapacity(Nothing)
        End If

        ' Auto-sizing runs after the builders have filled the grids, so column widths fit the new
        ' content.
        Me.systemInformationC1FlexGrid.AutoSizeCols()
        Me.actualCapacityOfIndoorUnitC1FlexGrid.AutoSizeCols()

        Me.systemInformationC1FlexGrid.Redraw = True
        Me.actualCapacityOfIndoorUnitC1FlexGrid.Redraw = True
    End Sub

    ''' <summary>
    ''' 閉じるボタン
    ''' </summary>
    Private Sub closeButton_Click(sender As System.Object, e As System.EventArgs) Handles closeButton.Click
        ' Closing raises FormClosed, which saves the form bounds.
        Me.Close()
    End Sub

    ''' <summary>
    ''' The saved bounds are the ones Load reads back through GetFormSize and GetFormLocation the
    ''' next time the dialog opens.
    ''' </summary>
    Private Sub actualCapacity_Dialog_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        '位置とサイズを記憶している
        _root.AppConfig.SetFormBounds(Me)
    End Sub
End Class
End Namespace
