' Handles in-place value entry on the drawing page: choosing pipe diameters in the gas, liquid and
' discharge combo boxes, switching a branch between its two images, typing a tube length or
' indoor-unit elevation into a floating text box, and editing free text in a dialog. Each diameter
' selection is written into the Tube held in _gazCombo.Tag, and a preview bitmap is redrawn with
' ring circles sized from the diameter. The KeyUp handlers move focus between the combos, or leave
' the panel and reopen it on the next shape found from the shape held in _pictBox.Tag. The length
' and elevation editors share one _textBox that is rebuilt on every call and carries the edited
' shape in its Tag. Each editor first switches SdoWrapperActionMode and redraws the page only when
' the mode actually changes.
Option Strict On
Option Explicit On

Imports Talvato.SpgGlobalModule
Imports Talvato.FunctionUtilities
Imports Belsara.DrawingObjects
Imports Belsara.DialogObjects
Imports Belsara.DocumentObjects
Imports Belsara.Functions
Imports TalvatoPartDB
Imports System.Configuration

#Region "【SPGDSSdoWrapper：SDO処理の中でも仕様依存性のある処理を集約】"
Partial Friend Class SPGDSSdoWrapper
    Inherits SdoWrapperBase

#Region "配管径項目系"

#End Region

    '配管長、冷媒量、高低差、ラベルの入力で使用
    '【SDO】

#Region "【SDO】配管径選択用コントロール群初期値設定"
    '左上のX軸を
    '        '2口分岐チーズ 床Gas    175　天吊Gas105.5　空白70
    '　　　　　　　　 Liq     70　    空白70
    '　　　 '3口分岐チーズ 床Gas    175　天吊Gas105.5　空白70
    '　　　　　　　　 Liq     70　    空白70
    '　　　　　　　　 Dis     35　    空白70
    '左上のY軸を
    '2口・3口分岐チーズ 床　      13
    '                  天吊 0

#End Region

#Region "【SDO】配管径選択・設定(イベント処理)"
    ''' <summary>
    ''' 各配管SdoPictureBoxコントロールのEnterイベントで、該当のシェイプのTagプロパティにセットしている配管情報を取得し描画イメージに反映する
    '''　・選択されたコンボボックスに対する新しい選択値のインデックス番号を、選択された配管Tagプロパティにセットする
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PipeDiamSelect(sender As Object, e As EventArgs) Handles _liqCombo.SelectedIndexChanged, _gazCombo.SelectedIndexChanged, _disCombo.SelectedIndexChanged

        '以下の条件の時はコンボボックス選択時の処理をしないで抜ける
        '2015/01/23 本処理が呼ばれるタイミングが不適切な為変更
        '2015/02/20 TubeManualInputSet内での高低差数値変更時にConboChangeを無効にして対応
        If _comboChg = True Then
            ' Returning here leaves both the Tube and the preview image untouched, so combo values
            ' can be set from code without being written back.
            Exit Sub
        End If

        '.Net対応
        Dim orgBackInput As New Bitmap(Properties.Resources.FloatingWindowBackground, If(_3wayInput = True, _pipeEditWidth3Way, _pipeEditWidth2Way), _pipeEditHeight)
        ' The image shown until now is disposed once the new one replaces it.
        Dim oldBackInput As Image = _pictBox.Image
        Dim tubshp As Tube
        Dim gazSiz As Integer, gazX As Integer
        Dim gazY As Integer, gazCy As Double
        Dim disSiz As Integer
        Dim disX As Integer, disY As Integer
        Dim liqSiz As Integer, liqCy As Double
        Dim liqX As Integer, liqY As Integer

        ' Each call draws onto a freshly created background bitmap, so circles from an earlier
        ' selection never carry over. Its width depends on whether the discharge combo is in use.
        Dim newOrgImage As Graphics = Graphics.FromImage(orgBackInput)
        'ガス側
        newOrgImage.DrawRectangle(Pens.DimGray, _gazCombo.Location.X - 1, _gazCombo.Location.Y - 1, _gazCombo.Width + 1, _gazCombo.Height + 1)
        '液側
        newOrgImage.DrawRectangle(Pens.DimGray, _liqCombo.Location.X - 1, _liqCombo.Location.Y - 1, _liqCombo.Width + 1, _liqCombo.Height + 1)
        'ドレイン側
        If _3wayInput = True Then newOrgImage.DrawRectangle(Pens.DimGray, _disCombo.Location.X - 1, _disCombo.Location.Y - 1, _disCombo.Width + 1, _disCombo.Height + 1)

        If _3wayInput = True Then
            ' With no combo selected (every SelectedIndex is -1), only the combo frames are shown.
            ' No Tube value is written and none of the system or window refreshes at the end run.
            If _gazCombo.SelectedIndex < 0 AndAlso _liqCombo.SelectedIndex < 0 AndAlso _disCombo.SelectedIndex < 0 Then
                newOrgImage.Dispose()
                _pictBox.Image = orgBackInput
                If oldBackInput IsNot Nothing Then oldBackInput.Dispose()
                Exit Sub
            End If
        Else
            ' In two-way mode the discharge combo is ignored, so only gas and liquid decide
            ' whether the image stays empty.
            If _gazCombo.SelectedIndex < 0 AndAlso _liqCombo.SelectedIndex < 0 Then
                newOrgImage.Dispose()
                _pictBox.Image = orgBackInput
                If oldBackInput IsNot Nothing Then oldBackInput.Dispose()
                Exit Sub
            End If
        End If


        ' The same Tube, taken from the gas combo's Tag, receives the values of all three combos.
        ' That Tag must hold a Tube before any combo index becomes non-negative.
        tubshp = CType(_gazCombo.Tag, Tube)


        gazX = 0 : gazSiz = 0 : liqSiz = 0
        ' Every circle's top is later set to this baseline minus half its size, so all circles
        ' share one horizontal centre line. For example, height 60 gives a baseline of 35, and a
        ' circle of size 29 gets its top at 21.
        gazY = _pictBox.Height \ 2 + 5
        liqX = 0 : liqY = _pictBox.Height \ 2 + 5

        'setting branch-pipe image's
        If _3wayInput = True Then
            disX = 0 : disSiz = 0 : disY = _pictBox.Height \ 2 + 5

            If _gazCombo.SelectedIndex >= 0 Then
                ' The selected item is stored as its text and is also converted to Double, so
                ' every combo item must be convertible to a number.
                tubshp.RenewalGazPipe = _gazCombo.SelectedItem.ToString
                gazCy = CType(_gazCombo.SelectedItem, Double)
                ' The circle size is the diameter rounded half away from zero plus 16 pixels, so
                ' 12.7 gives 29 and 15.5 gives 32. The four ellipses are insets of that size by 0,
                ' 1, 5 and 6 pixels. A size of 29 therefore draws an outer ring of 29, a light
                ' fill of 27, an inner ring of 19 and a dark fill of 17.
                gazSiz = CInt(Math.Round(gazCy, 0, MidpointRounding.AwayFromZero)) + 16
                ' In three-way mode each circle is centred under its own combo. With Left 40,
                ' Width 60 and size 29, gazX is 40 + 30 - 14 = 56.
                gazX = _gazCombo.Left + _gazCombo.Width \ 2 - gazSiz \ 2
                gazY = gazY - gazSiz \ 2
                '.Net対応
                ' DrawEllipse の描画領域の指定（左上座標）を「X軸“-8-1-1”」「Y軸“-9-1”」から「X軸“-8”」「Y軸“-9”」に変更
                newOrgImage.DrawEllipse(Pens.Black, New Rectangle(gazX, gazY, gazSiz, gazSiz))
                '.Net対応
                ' FillEllipse の描画領域の指定（左上座標）を「X軸“-7-2-1”」「Y軸“-8-2-1”」から「X軸“-7-2”」「Y軸“-8-2”」に変更
                newOrgImage.FillEllipse(Brushes.LightGray, New Rectangle(gazX + 1, gazY + 1, gazSiz - 2, gazSiz - 2))
                '.Net対応
                ' DrawEllipse の描画領域の指定（左上座標）を「X軸“-13”」「Y軸“-14”」から「X軸“-13-4-1”」「Y軸“-14-4-1”」(変更前の半径を継承)に変更
                newOrgImage.DrawEllipse(Pens.Black, New Rectangle(gazX + 5, gazY + 5, gazSiz - 10, gazSiz - 10))
                '.Net対応
                ' FillEllipse の描画領域の指定（左上座標）を「X軸“-14”」「Y軸“-15”」から「X軸“-14-6-1”」「Y軸“-15-6-1”」(変更前の半径を継承)に変更
                newOrgImage.FillEllipse(Brushes.DarkGray, New Rectangle(gazX + 6, gazY + 6, gazSiz - 12, gazSiz - 12))
            End If

            If _disCombo.SelectedIndex >= 0 Then
                ' The discharge diameter is parsed into gazCy, which the gas block above has
                ' already finished using.
                gazCy = CType(_disCombo.SelectedItem, Double)
                tubshp.RenewalDischargePipe = _disCombo.SelectedItem.ToString

                disSiz = CInt(Math.Round(gazCy, 0, MidpointRounding.AwayFromZero)) + 16
                disX = _disCombo.Left + _disCombo.Width \ 2 - disSiz \ 2
                disY = disY - disSiz \ 2
                '.Net対応
                ' DrawEllipse の描画領域の指定（左上座標）を「X軸“-8-1-1”」「Y軸“-9-1”」から「X軸“-8”」「Y軸“-9”」に変更
                newOrgImage.DrawEllipse(Pens.Black, New Rectangle(disX, disY, disSiz, disSiz))
                '.Net対応
                ' FillEllipse の描画領域の指定（左上座標）を「X軸“-7-2-1”」「Y軸“-8-2-1”」から「X軸“-7-2”」「Y軸“-8-2”」に変更
                newOrgImage.FillEllipse(Brushes.LightGray, New Rectangle(disX + 1, disY + 1, disSiz - 2, disSiz - 2))
                '.Net対応
                ' DrawEllipse の描画領域の指定（左上座標）を「X軸“-13”」「Y軸“-14”」から「X軸“-13-4-1”」「Y軸“-14-4-1”」(変更前の半径を継承)に変更
                newOrgImage.DrawEllipse(Pens.Black, New Rectangle(disX + 5, disY + 5, disSiz - 10, disSiz - 10))
                '.Net対応
                ' FillEllipse の描画領域の指定（左上座標）を「X軸“-14”」「Y軸“-15”」から「X軸“-14-6-1”」「Y軸“-15-6-1”」(変更前の半径を継承)に変更
                newOrgImage.FillEllipse(Brushes.DarkGray, New Rectangle(disX + 6, disY + 6, disSiz - 12, disSiz - 12))
            End If

            If _liqCombo.SelectedIndex >= 0 Then
                tubshp.RenewalLiquidPipe = _liqCombo.SelectedItem.ToString
                liqCy = CType(_liqCombo.SelectedItem, Double)

                liqSiz = CInt(Math.Round(liqCy, 0, MidpointRounding.AwayFromZero)) + 16
                liqX = _liqCombo.Left + _liqCombo.Width \ 2 - liqSiz \ 2
                liqY = liqY - liqSiz \ 2
                '.Net対応
                newOrgImage.DrawEllipse(Pens.Black, New Rectangle(liqX, liqY, liqSiz, liqSiz))
                '.Net対応
                newOrgImage.FillEllipse(Brushes.LightGray, New Rectangle(liqX + 1, liqY + 1, liqSiz - 2, liqSiz - 2))
                '.Net対応
                newOrgImage.DrawEllipse(Pens.Black, New Rectangle(liqX + 5, liqY + 5, liqSiz - 10, liqSiz - 10))
                '.Net対応
                newOrgImage.FillEllipse(Brushes.DarkGray, New Rectangle(liqX + 6, liqY + 6, liqSiz - 12, liqSiz - 12))
            End If


        Else
            ' In two-way mode the circles are placed relative to the picture box rather than under
            ' each combo.
            If _gazCombo.SelectedIndex >= 0 Then

                'ガス管径情報をTubeオブジェクトにセットする
                tubshp.RenewalGazPipe = _gazCombo.SelectedItem.ToString
                gazCy = CType(_gazCombo.SelectedItem, Double)

                gazSiz = CInt(Math.Round(gazCy, 0, MidpointRounding.AwayFromZero)) + 16
                ' The gas circle is centred at a quarter of the picture box width. With width 200
                ' and size 29, gazX is 50 - 14 = 36.
                gazX = _pictBox.Width \ 4 - gazSiz \ 2
                gazY = gazY - gazSiz \ 2

                '.Net対応
                ' DrawEllipse の描画領域の指定（左上座標）を「X軸“-8-1-1”」「Y軸“-9-1”」から「X軸“-8”」「Y軸“-9”」に変更
                newOrgImage.DrawEllipse(Pens.Black, New Rectangle(gazX, gazY, gazSiz, gazSiz))
                '.Net対応
                ' FillEllipse の描画領域の指定（左上座標）を「X軸“-7-2-1”」「Y軸“-8-2-1”」から「X軸“-7-2”」「Y軸“-8-2”」に変更
                newOrgImage.FillEllipse(Brushes.LightGray, New Rectangle(gazX + 1, gazY + 1, gazSiz - 2, gazSiz - 2))
                '.Net対応
                ' DrawEllipse の描画領域の指定（左上座標）を「X軸“-13”」「Y軸“-14”」から「X軸“-13-4-1”」「Y軸“-14-4-1”」(変更前の半径を継承)に変更
                newOrgImage.DrawEllipse(Pens.Black, New Rectangle(gazX + 5, gazY + 5, gazSiz - 10, gazSiz - 10))
                '.Net対応
                ' FillEllipse の描画領域の指定（左上座標）を「X軸“-14”」「Y軸“-15”」から「X軸“-14-6-1”」「Y軸“-15-6-1”」(変更前の半径を継承)に変更
                newOrgImage.FillEllipse(Brushes.DarkGray, New Rectangle(gazX + 6, gazY + 6, gazSiz - 12, gazSiz - 12))

            End If

            If _liqCombo.SelectedIndex >= 0 Then

                '液管径情報をTubeオブジェクトにセットする
                tubshp.RenewalLiquidPipe = _liqCombo.SelectedItem.ToString
                liqCy = CType(_liqCombo.SelectedItem, Double)

                liqSiz = CInt(Math.Round(liqCy, 0, MidpointRounding.AwayFromZero)) + 16
                ' The liquid circle's centre is a quarter of the box width plus twice the gas
                ' combo width minus 12. With box width 200, combo width 60 and size 29, liqX is 50
                ' + 108 - 14 = 144.
                liqX = _pictBox.Width \ 4 + (_gazCombo.Width * 2 - 12) - liqSiz \ 2
                liqY = liqY - liqSiz \ 2

                '.Net対応
                newOrgImage.DrawEllipse(Pens.Black, New Rectangle(liqX, liqY, liqSiz, liqSiz))
                '.Net対応
                newOrgImage.FillEllipse(Brushes.LightGray, New Rectangle(liqX + 1, liqY + 1, liqSiz - 2, liqSiz - 2))
                '.Net対応
                newOrgImage.DrawEllipse(Pens.Black, New Rectangle(liqX + 5, liqY + 5, liqSiz - 10, liqSiz - 10))
                '.Net対応
                newOrgImage.FillEllipse(Brushes.DarkGray, New Rectangle(liqX + 6, liqY + 6, liqSiz - 12, liqSiz - 12))

            End If

        End If
        ' The Graphics is released before the bitmap is handed over. The old image is disposed
        ' only after the picture box holds the new one, so the box never shows a disposed image.
        newOrgImage.Dispose()
        _pictBox.Image = orgBackInput
        If oldBackInput IsNot Nothing Then oldBackInput.Dispose()

        ' These refreshes run after the Tube values are written, so the recomputed model numbers
        ' and the main window's tube information reflect the new selection.
        _activeSystem.RefreshModelNumbers()
        _refreshErrorList = True

        AfterEditProcedure(False)

        _root.MainWindow.UpdateTubeInfo()

        _root.MainWindow.RefreshVisibleTubeInfoTabpage2()
        '【SDO】
        '.Net対応
        'RefreshVisibleTubeInfoTabpage2を実行すると意図せずフォーカスが他の画面に移るためdrawをここで行う
        _sdoActivePage.Draw()
    End Sub

#Region "【SDO】配管選択用ボックスのキー"

    ''' <summary>
    ''' Marking Left and Right as handled stops the combo from acting on them itself. KeyUp still
    ''' fires, so the KeyUp handlers below turn these keys into focus moves.
    ''' </summary>
    Private Sub combo_KeyDown(sender As Object, e As KeyEventArgs) Handles _gazCombo.KeyDown _
                                                                    , _liqCombo.KeyDown _
                                                                    , _disCombo.KeyDown

        '.Net対応
        'KeyDown時にe.Handled = Trueで行わないと本イベント後にKeyPress, KeyUp が動き挙動が一定にならない
        'また一度コントロールに入ってしまうので対応する必要がある
        If e.KeyCode = Keys.Left Or e.KeyCode = Keys.Right Then e.Handled = True

    End Sub

    ''' <summary>
    ''' Gas box keys: Right or plain Enter moves to the next combo, which is the discharge combo in
    ''' three-way mode and the liquid combo otherwise. Left or Shift+Enter leaves the panel for the
    ''' next shape, and Escape cancels editing.
    ''' </summary>
    Private Sub _gazCombo_KeyUp(sender As Object, e As KeyEventArgs) Handles _gazCombo.KeyUp
        Dim editedShape As SdoShape
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Right
                If _3wayInput = True Then
                    _disCombo.Focus()
                Else
                    _liqCombo.Focus()
                End If

            Case System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.Enter

                'Shift+Enter の場合には左に移動
                If e.Shift = False And e.KeyCode = System.Windows.Forms.Keys.Enter Then
                    If _3wayInput = True Then
                        _disCombo.Focus()
                    Else
                        _liqCombo.Focus()
                    End If

                Else

                    'コンボボックスに面する選択中形状をクリアする(最後に追加した選択新規形状をクリアする)
                    Call RemoveShapesByLayerKey(_sdoActivePage, ReservedLayerKeys.UserInterface)

                    _pictBox.Hide()

                    ' With no edited shape in the Tag, there is nothing to move on to. The page
                    ' takes back focus handling, auto-scroll is turned off and the handler ends.
                    If _pictBox.Tag Is Nothing Then
                        _sdoActivePage.WindowEnterFocus = True
                        _sdoActivePage.AutoScroll = False
                        _sdoActivePage.Draw()
                        Exit Sub
                    Else
                        editedShape = CType(_pictBox.Tag, SdoShape)
                        ' The edited shape's highlight colour is restored before the search, so
                        ' only the newly chosen shape can stay highlighted.
                        editedShape.LineColor = _normalLineColor
                        ' The gas box searches with True and the liquid box with False, so leaving
                        ' past the left edge and past the right edge use different search flags.
                        Dim selShape As SdoShape = Me.SearchNextPositionShape(editedShape, True)
                        If selShape Is Nothing = False Then

                            '新しい配管長入力テキストボックスを作成しフォーカスを与える
                            '選択された配管の配管長入力用テキストボックスを作成する
                            _sdoActivePage.Selection.Clear()
                            ' The found shape becomes the only selection and is drawn. The
                            ' diameter editor is reopened only when that shape carries a Tube;
                            ' otherwise only the selection moves.
                            _sdoActivePage.Selection.Add(selShape)
                            Call _sdoActivePage.Draw()
                            If TypeOf selShape.Tag Is Tube Then
                                Call EditTubingDiameter(selShape)
                            End If
                        End If

                    End If

                End If

            Case Keys.Escape
                ' Escape returns to Normal mode and clears the Tag. Later leave keys then take the
                ' no-shape path until a shape is stored there again.
                Me.SdoWrapperActionMode = SdoWrapperActionModeKeys.Normal

                If _pictBox.Tag Is Nothing = False Then
                    editedShape = CType(_pictBox.Tag, SdoShape)
                    editedShape.LineColor = _normalLineColor
                    _pictBox.Tag = Nothing
                End If

                'コンボボックスに面する選択中形状をクリアする(最後に追加した選択新規形状をクリアする)
                Call RemoveShapesByLayerKey(_sdoActivePage, ReservedLayerKeys.UserInterface)


                _pictBox.Hide()
                Call _sdoActivePage.Draw()

        End Select

    End Sub

    ''' <summary>
    ''' Liquid box keys mirror the gas box: Left or Shift+Enter goes back (to the discharge combo in
    ''' three-way mode, the gas combo otherwise). Right or plain Enter leaves the panel.
    ''' </summary>
    Private Sub _liqCombo_KeyUp(sender As Object, e As KeyEventArgs) Handles _liqCombo.KeyUp
        Dim editedShape As SdoShape

        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Left
                If _3wayInput = True Then
                    _disCombo.Focus()
                Else
                    '.Net対応
                    ' SendKeys.Send によるコードビハインドからの強制Shift+Tabを行うのでは .Netの思想とは異なってしまう
                    '             →フォーカス制御は右クリックイベント時のフォーカス戻しを行わないで、EnterFocusイベントで完結
                    '             →コントロールに左右キーで遷移の場合、枠線のみ描画をすべての遷移に対応
                    _gazCombo.Focus()
                End If

            Case System.Windows.Forms.Keys.Right, System.Windows.Forms.Keys.Enter
                'Shift+Enter の場合には左に移動
                If e.Shift = True And e.KeyCode = System.Windows.Forms.Keys.Enter Then
                    If _3wayInput = True Then
                        _disCombo.Focus()
                    Else
                        _gazCombo.Focus()
                    End If

                Else

                    'コンボボックスに面する選択中形状をクリアする(最後に追加した選択新規形状をクリアする)
                    Call RemoveShapesByLayerKey(_sdoActivePage, ReservedLayerKeys.UserInterface)

                    _pictBox.Hide()

                    If _pictBox.Tag Is Nothing Then
                        _sdoActivePage.WindowEnterFocus = True
                        _sdoActivePage.AutoScroll = False
                        _sdoActivePage.Draw()
                        Exit Sub
                    Else
                        editedShape = CType(_pictBox.Tag, SdoShape)
                        editedShape.LineColor = _normalLineColor
                        Dim selShape As SdoShape = Me.SearchNextPositionShape(editedShape, False)
                        If selShape Is Nothing = False Then

                            '新しい配管長入力テキストボックスを作成しフォーカスを与える
                            '選択された配管の配管長入力用テキストボックスを作成する
                            _sdoActivePage.Selection.Clear()
                            _sdoActivePage.Selection.Add(selShape)
                            Call _sdoActivePage.Draw()
                            If TypeOf selShape.Tag Is Tube Then
                                Call EditTubingDiameter(selShape)
                            End If

                        End If

                    End If

                End If

            Case Keys.Escape
                Me.SdoWrapperActionMode = SdoWrapperActionModeKeys.Normal

                If _pictBox.Tag Is Nothing = False Then
                    editedShape = CType(_pictBox.Tag, SdoShape)
                    editedShape.LineColor = _normalLineColor
                    _pictBox.Tag = Nothing
                End If

                'コンボボックスに面する選択中形状をクリアする(最後に追加した選択新規形状をクリアする)
                Call RemoveShapesByLayerKey(_sdoActivePage, ReservedLayerKeys.UserInterface)


                _pictBox.Hide()
                Call _sdoActivePage.Draw()

        End Select

    End Sub

    ''' <summary>
    ''' The discharge combo sits between gas and liquid, so Left or Shift+Enter goes to gas and
    ''' Right or plain Enter goes to liquid. Only Escape leaves the panel from here.
    ''' </summary>
    Private Sub _disCombo_KeyUp(sender As Object, e As KeyEventArgs) Handles _disCombo.KeyUp
        Dim editedShape As SdoShape
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Left
                '.Net対応
                ' SendKeys.Send によるコードビハインドからの強制Shift+Tabを行うのでは .Netの思想とは異なってしまう
                '             →フォーカス制御は右クリックイベント時のフォーカス戻しを行わないで、EnterFocusイベントで完結
                '             →コントロールに左右キーで遷移の場合、枠線のみ描画をすべての遷移に対応
                _gazCombo.Focus()

            Case System.Windows.Forms.Keys.Right, System.Windows.Forms.Keys.Enter
                'Shift+Enter の場合には左に移動
                If e.Shift = True And e.KeyCode = System.Windows.Forms.Keys.Enter Then
                    _gazCombo.Focus()
                Else
                    _liqCombo.Focus()
                End If

            Case Keys.Escape

                Me.SdoWrapperActionMode = SdoWrapperActionModeKeys.Normal

                If _pictBox.Tag Is Nothing = False Then
                    editedShape = CType(_pictBox.Tag, SdoShape)
                    editedShape.LineColor = _normalLineColor
                    _pictBox.Tag = Nothing
                End If

                'コンボボックスに面する選択中形状をクリアする(最後に追加した選択新規形状をクリアする)
                Call RemoveShapesByLayerKey(_sdoActivePage, ReservedLayerKeys.UserInterface)


                _pictBox.Hide()
                Call _sdoActivePage.Draw()

        End Select

    End Sub
#End Region

#End Region

#Region "【SDO】分岐チーズマークのイベント処理"
    ''' <summary>
    ''' Both buttons share this handler, and the clicked button decides the choice: UseTeesImage is
    ''' True only when the sender is _selectTees. The Branch comes from the chooser box's Tag, and
    ''' model numbers are recomputed before the chooser is hidden and the page redrawn.
    ''' </summary>
    Private Sub BranchImageSet(sender As Object, e As EventArgs) Handles _selectTees.Click _
                                                               , _selectBranch.Click
        Dim brc As Branch = CType(_selectBranchBox.Tag, Branch)

        brc.UseTeesImage = (sender Is _selectTees)

        _activeSystem.RefreshModelNumbers()

        _selectBranchBox.Hide()
        Call _sdoActivePage.Draw()
    End Sub
#End Region

#Region "【SDO】配管TextShape値入力処理"

    '【SDO】
    ''' <summary>
    ''' マウスクリック位置に、配管の長さを設定するためのテキストボックスを表示する
    ''' </summary>
    ''' <param name="shape"></param>
    ''' <remarks></remarks>
    Public Sub EditTubingLength(shape As SdoShape)

        ' lkey is passed to GetSdoPolylineHalfPoint and is read afterwards to tell horizontal
        ' tubes from the others when no size text exists.
        Dim lkey As LineDirectionKeys
        '【SDO】pt：配管長入力用テキストボックスコントロール表示位置
        Dim pt As SdoPoint
        '【SDO】vpRect：すぐ下で設定されるPts上座標と下座標を持つSdoRectRegion
        Dim vpRect As SdoRectRegion

        ' Shapes that do not carry a Tube are ignored, and nothing changes on the page.
        If TypeOf shape.Tag Is Tube Then
            Dim tube As Tube = CType(shape.Tag, Tube)

            '【SDO】配管長入力用テキストボックスコントロール表示位置ptを、shapeの中央位置座標で設定する
            pt = GetSdoPolylineHalfPoint(shape, lkey)

            ' The mode switch and extra redraw happen only on entering length input. Moving from
            ' tube to tube while already in this mode skips them.
            If SdoWrapperActionMode <> SdoWrapperActionModeKeys.配管長入力 Then
                SdoWrapperActionMode = SdoWrapperActionModeKeys.配管長入力
                Call _sdoActivePage.Draw()
            End If

            '【SDO】テキストボックスコントロールがすでにある場合
            If _textBox Is Nothing Then
                '_textBoxを初期化
                _textBox = New TextBox
            Else
                ' The previous box is detached from the page client and disposed before a new one
                ' is made, so only one input box exists at a time.
                If _sdoActivePage.WindowClient.Controls.Contains(_textBox) Then

                    _sdoActivePage.WindowClient.Controls.Remove(_textBox)
                End If
                _textBox.Dispose()
                _textBox = New TextBox
            End If

            ' The box is parented to the page client, so the device point set as its Location
            ' later is in that client's coordinates.
            _textBox.Parent = CType(_sdo.ActivePage.WindowClient, Control)

            '【SDO】入力する単位あたりの数値を全角で入力するモードを無効に設定（次行）
            _textBox.ImeMode = Windows.Forms.ImeMode.Off

            '【SDO】_textBoxのTagにshapeをセット
            _textBox.Tag = shape

            '【SDO】_textBoxのFontをテキストボックス用にセット
            _textBox.Font = New Font(_textBox.Font.Name, SdoTextShape.GetTextFontSize(CType(_sdoActivePage.ScreenGraphics.GetDeviceHeight(2.5 * 7.2), Single), _sdoActivePage.ScreenGraphics.Device.DpiY))
            '【SDO】_textBox.Widthの設定（ScreenGraphicsプロパティに導入）
            _textBox.Width = _sdoActivePage.ScreenGraphics.GetDeviceWidth(60)

            '【SDO】Tubeプロパティ値の設定（次行）
            _textBox.Text = tube.Length.ToString("0.0")

            '2015/02/03 追加　既に配管テキストがあった場合そこに合わせて入力ボックスを設定
            Dim sTextShape As SdoShape
            ' When the tube already has size text, the box is anchored at that text's pin. Centre
            ' pins move it left by half the box width and right pins by the full width, so the box
            ' covers the text's span. Middle pins add 9 to Y, top pins add 18, and bottom pins
            ' leave Y as is.
            If tube.SizeText Is Nothing = False Then
                sTextShape = tube.SizeText.Shape
                Dim pp As SdoPoint = sTextShape.Pin
                pt = New SdoPoint(pp.X, sTextShape.Pin.Y)
                '2015/03/17 入力ボックスの幅を考慮して表示位置を再設定
                Select Case sTextShape.PinType
                    Case SdoShapePinTypes.CenterBottom, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.CenterTop
                        pt.X -= _sdoActivePage.ScreenGraphics.GetWorldWidth(_textBox.Width \ 2)
                    Case SdoShapePinTypes.RightBottom, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightTop
                        pt.X -= _sdoActivePage.ScreenGraphics.GetWorldWidth(_textBox.Width)
                End Select
                Select Case sTextShape.PinType
                    Case SdoShapePinTypes.LeftBottom, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightBottom
                    Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.RightMiddle
                        pt.Y += 9
                    Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
                        pt.Y += 18
                End Select
                '既存の配管長情報テキストが無い場合の調整処理
            Else
                ' Without size text, a horizontal tube gets the box centred on its midpoint and
                ' shifted 3 in Y. Other tubes get it 5 to the right of the midpoint.
                If lkey = LineDirectionKeys.Horizontal Then
                    '【SDO】ptのX軸を上記範囲内の_textBox.Width\2分だけ左へ移動
                    pt.X -= _sdoActivePage.ScreenGraphics.GetWorldWidth(_textBox.Width \ 2)

                    pt.Y -= 3
                Else

                    '2015/01/09 入力ボックスが右に表示されるよう修正
                    pt.X += 5

                    '図面右端に達している場合、表示位置の修正(2015/02/02 追加)
                    If pt.X > _sdoActivePage.PaperSize.Width Then
                        ' Past the paper's right edge, the box flips to the left side. With a
                        ' midpoint X of 400, paper width 402 and a box 60 wide, X first becomes
                        ' 405, then 405 - 70 = 335. The box then spans 335 to 395, ending 5 short
                        ' of the tube.
                        pt.X -= 5 + _sdoActivePage.ScreenGraphics.GetWorldWidth(_textBox.Width) + 5
                    End If

                    pt.Y += 9
                End If
            End If


            '【SDO】Rectangleの設定（次行）→vpRect
            vpRect = New SdoRectRegion(pt.X, _
                                       pt.Y - _sdoActivePage.ScreenGraphics.GetWorldWidth(_textBox.Height), _
                                       pt.X + _sdoActivePage.ScreenGraphics.GetWorldWidth(_textBox.Width), _
                                       pt.Y)

            ' When _afterScroll is set, this call consumes the flag and skips EnsureVisible, and
            ' the next call scrolls normally again.
            If _afterScroll = True Then
                _afterScroll = False
            Else

                '【SDO】追加
                _sdoActivePage.EnsureVisible(vpRect, 100)
            End If

            '変更後の数値を各情報に反映させる
            _activeSystem.TubeJudgement()
            ' The information layer is refreshed with the Normal key even though the page is now
            ' in length-input mode.
            _activeSystem.RefreshInformationLayer(SdoWrapperActionModeKeys.Normal)
            '変更後の数値を表示させるために描画する
            Call _sdoActivePage.Draw()

            ' The device location is computed after EnsureVisible and Draw, so it matches the view
            ' as it stands after any scrolling.
            _textBox.Location = _sdo.ActivePage.ScreenGraphics.GetDevicePoint(pt)
            ' Page focus handling stays off while the box is shown. The combo KeyUp paths turn it
            ' back on when they leave with no shape.
            _sdoActivePage.WindowEnterFocus = False
            _textBox.Show()
            ' The whole text is selected, so typing replaces the current length, which is shown
            ' with one decimal (a length of 5 appears as 5.0).
            _textBox.SelectionStart = 0
            _textBox.SelectionLength = _textBox.TextLength
            _textBox.Focus()

        End If


    End Sub

    ''' <summary>
    ''' 室内機の高低差数値を入力するためのテキストボックスを表示する
    ''' </summary>
    ''' <param name="shape"></param>
    ''' <remarks></remarks>
    Public Sub EditIndoorUnitElevation(shape As SdoShape)
        Dim iui As IndoorUnit
        Dim comboBoxCreated As Boolean

        ' Follows the same pattern as EditTubingLength, but for an IndoorUnit. The anchor is the
        ' shape's pin, the box is narrower, CenterVisible replaces EnsureVisible without checking
        ' _afterScroll, and no tube judgement or information refresh runs.
        If TypeOf shape.Tag Is IndoorUnit Then
            iui = CType(shape.Tag, IndoorUnit)
            comboBoxCreated = False

            Dim pt As SdoPoint = shape.Pin

            ' As with length input, the mode switch and redraw happen only on entering elevation
            ' input.
            If SdoWrapperActionMode <> SdoWrapperActionModeKeys.高低差入力 Then
                SdoWrapperActionMode = SdoWrapperActionModeKeys.高低差入力
                Call _sdoActivePage.Draw()
            End If

            If _textBox Is Nothing Then
                _textBox = New TextBox
            Else
                ' The old box is removed from the page client and disposed, so the new box is the
                ' only one.
                If _sdo.ActivePage.WindowClient.Controls.Contains(_textBox) Then
                    _sdo.ActivePage.WindowClient.Controls.Remove(_textBox)
                End If
                _textBox.Dispose()
                _textBox = New TextBox
            End If

            '入力文字の全角モード
            _textBox.ImeMode = Windows.Forms.ImeMode.Off

            _textBox.Tag = shape

            _textBox.Font = New Font(_textBox.Font.Name, SdoTextShape.GetTextFontSize(CType(_sdoActivePage.ScreenGraphics.GetDeviceHeight(2.5 * 7.2), Single), _sdoActivePage.ScreenGraphics.Device.DpiY))

            _textBox.Width = _sdoActivePage.ScreenGraphics.GetDeviceWidth(50)


            ' The elevation is shown with one decimal and is not selected explicitly, unlike the
            ' length box.
            _textBox.Text = iui.Elevation.ToString("0.0")
            '.Net対応
            _textBox.Parent = CType(_sdo.ActivePage.WindowClient, Control)

            '2014/12/19 なんかずれてるので調整
            pt.Y -= 30
            ' The visible region is built from the shifted pin and the box size converted to world
            ' units.
            Dim sdoRect As New SdoRectRegion(pt.X, pt.Y - _sdoActivePage.ScreenGraphics.GetWorldWidth(_textBox.Height), pt.X + _sdoActivePage.ScreenGraphics.GetWorldWidth(_textBox.Width), pt.Y)

            ' The region is centred in the view before the location is converted, so the device
            ' point matches the view after centring.
            _sdoActivePage.CenterVisible(sdoRect)

            _textBox.Location = _sdo.ActivePage.ScreenGraphics.GetDevicePoint(pt)

            _sdoActivePage.WindowEnterFocus = False

            _textBox.Show()

            _textBox.Focus()


        End If

    End Sub

#End Region

    ''' <summary>
    ''' テキストプロパティ画面を表示し、フリーテキストを入力する
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <param name="shape"></param>
    ''' <remarks></remarks>
    Public Function EditFreeText(ByVal pt As SdoPoint, Optional shape As SdoTextShape = Nothing) As Boolean
        ' Returns True only when the dialog closes with OK; a cancel leaves the page and the
        ' comments unchanged.
        Dim result As Boolean = False

        ' The mode switch and redraw happen only when text-input mode is not already active.
        If SdoWrapperActionMode <> SdoWrapperActionModeKeys.テキスト入力 Then
            SdoWrapperActionMode = SdoWrapperActionModeKeys.テキスト入力

            Call _sdoActivePage.Draw()
        End If

        Dim frm As New TextProperty(_root, shape)

        Dim location As Point
        ' A new text is placed at the given point, while an existing one opens at its own pin. The
        ' device point is then converted to screen coordinates, because a form's Location is in
        ' screen coordinates.
        If shape Is Nothing Then
            location = _sdo.ActivePage.ScreenGraphics.GetDevicePoint(pt)
        Else
            location = _sdo.ActivePage.ScreenGraphics.GetDevicePoint(shape.Pin)
        End If

        location = _sdoActivePage.WindowClient.PointToScreen(location)

        frm.Location = location

        'textを変更しての戻り値かキャンセルかで処理を分岐
        If frm.ShowDialog(_root.MainWindow) = DialogResult.OK Then
            'テキストシェイプデータを取得してシェイプコレクションに追加
            If shape Is Nothing Then
                ' The text shape is created only after OK, so cancelling never adds an empty
                ' shape. The new shape and its Comment are linked both ways, through the comment's
                ' Shape and the shape's Tag.
                shape = _sdoActivePage.Shapes.AddText(pt.X, pt.Y, "", 106)
                ' Like a text added on the page (ShapeAdding), it becomes a comment of the system.
                Dim freeText As Comment = _activeSystem.Comments.Add
                freeText.Status = CommentStatusKeys.Normal
                freeText.Shape = shape
                shape.Tag = freeText
            End If
            ' The dialog's values are written into the shape for both new and existing texts.
            frm.RefrectionData(shape)
            result = True

        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here on
        ' both the OK path and the cancel path.
        frm.Dispose()
        Return result
    End Function

End Class
#End Region
