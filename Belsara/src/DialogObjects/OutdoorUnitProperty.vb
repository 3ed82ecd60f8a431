' Shows and edits the properties of outdoor units, either one unit or every outdoor unit in a
' shape selection at once. In selection mode, the constructor copies the first outdoor unit into a
' temporary unit. It raises a "various" flag for each field where a later unit differs, so that
' control starts blank or indeterminate. The selection overload of ReflectionInputData then writes
' a field only if it was not mixed or the user gave it a value. The division list is filled first,
' and selecting a division refills the model list. Selecting a model updates the capacity labels
' and repaints the picture.
Imports Belsara.DrawingObjects
Imports Belsara.DocumentObjects
Imports Belsara.FixedDataObjects

Namespace DialogObjects
Friend Class OutdoorUnitProperty
    Inherits DialogBase

    ''' <summary>
    ''' System taken from the active document when the dialog is built; it must be set before
    ''' InitializeDivisionCombobox runs, because that method filters divisions by it.
    ''' </summary>
    Private _activeSystem As TubingSystem = Nothing
    ''' <summary>
    ''' In single-unit mode this is the unit passed in; in selection mode it is the temporary copy
    ''' of the first unit. InitializeoutdoorUnitComboBox preselects and always lists its Master.
    ''' </summary>
    Private _outdoorUnit As OutdoorUnit = Nothing
    ''' <summary>
    ''' Each flag is raised by the selection constructor when some selected unit differs from the
    ''' first one in that field; the single-unit constructor leaves them False.
    ''' </summary>
    Private _divisionVarious As Boolean = False
    Private _modelNameVarious As Boolean = False
    Private _drawingVarious As Boolean = False
    Private _unitNumberVarious As Boolean = False
    Private _waterFlowVarious As Boolean = False
    Private _ballValveVarious As Boolean = False
    Private _relayBoardVarious As Boolean = False

    Public Sub New(ByVal root As Root, ByVal sdoShapeSelection As SdoShapeSelection)
        MyBase.New(root)

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' The form loses 26 pixels of height, matching the 26-pixel upward shifts of the controls
        ' further down.
        Me.Height -= 26

        'オーナーフォームの InitializeForm を呼び出す
        Me.InitializeForm()

        'テキストマネージャの設定
        root.TextManager.InitializeWindow(Me)

        _activeSystem = _root.ActiveDocument.ActiveSystem

        Me.InitializeDivisionCombobox()

        ' The first OutdoorUnit found becomes the baseline, and shapes whose Tag is not an
        ' OutdoorUnit are skipped. If none match, temp stays a newly constructed unit.
        Dim temp As New OutdoorUnit
        Dim baselineSet As Boolean = False
        For i As Integer = 0 To sdoShapeSelection.Count - 1
            Dim sdoShape As SdoShape = sdoShapeSelection.Item(i)
            If TypeOf sdoShape.Tag Is OutdoorUnit Then
                Dim ou As OutdoorUnit = DirectCast(sdoShape.Tag, OutdoorUnit)
                If Not baselineSet Then
                    temp.Import(ou, False)
                    baselineSet = True
                Else
                    ' Every later unit is compared with the first, not with the previous one, so
                    ' drawing numbers A, A, B flag the drawing field. Master and division are
                    ' compared by reference, the other fields by value.
                    If ou.Master IsNot temp.Master Then _modelNameVarious = True
                    If ou.MasterDivision IsNot temp.MasterDivision Then _divisionVarious = True
                    If ou.DrawingNumber <> temp.DrawingNumber Then _drawingVarious = True
                    If ou.WaterFlow <> temp.WaterFlow Then _waterFlowVarious = True
                    If ou.Ballvalve <> temp.Ballvalve Then _ballValveVarious = True
                    If ou.RelayBoard <> temp.RelayBoard Then _relayBoardVarious = True
                End If
            End If
        Next i
        ' Must be assigned before the division is selected below, because that selection fires the
        ' model-list refill, which preselects _outdoorUnit.Master.
        _outdoorUnit = temp

        '機種区分
        'コンボボックスの初期選択項目の設定
        If _divisionVarious Then
            divisionComboBox.SelectedItem = Nothing
        Else
            ' Divisions are matched by Key rather than by reference. If the baseline division was
            ' filtered out of the list, nothing gets selected and the model list stays empty.
            For Each tmp In divisionComboBox.Items
                If TypeOf tmp Is FixedOutdoorUnitDivision Then
                    Dim fixedDivision As FixedOutdoorUnitDivision = DirectCast(tmp, FixedOutdoorUnitDivision)
                    If temp.MasterDivision IsNot Nothing AndAlso fixedDivision.Key = temp.MasterDivision.Key Then
                        divisionComboBox.SelectedItem = tmp
                        Exit For
                    End If
                End If
            Next tmp
        End If

        '機種
        If _modelNameVarious Then
            ' The division change above may already have selected the first unit's model, so this
            ' explicitly clears it when the models differ.
            outdoorUnitComboBox.SelectedItem = Nothing
        Else
            'コンボボックスの初期選択を設定
            For Each tmp In outdoorUnitComboBox.Items
                ' This only finds a match if a division was selected above, because the model list
                ' is filled from that division.
                If TypeOf tmp Is FixedOutdoorUnit Then
                    Dim fix As FixedOutdoorUnit = DirectCast(tmp, FixedOutdoorUnit)
                    If Not temp.Master Is Nothing AndAlso fix.Key = temp.Master.Key Then
                        outdoorUnitComboBox.SelectedItem = tmp
                        Exit For
                    End If
                End If
            Next tmp
        End If

        ' An empty text box stands for "mixed"; when saving the selection, empty text leaves each
        ' unit's own drawing number alone.
        If _drawingVarious = True Then
            drawingNumberTextBox.Text = ""
        Else
            drawingNumberTextBox.Text = _outdoorUnit.DrawingNumber
        End If

        If _waterFlowVarious Then
            waterFlowTextBox.Text = ""
        Else
            ' Shown with one decimal, so 12.34 displays as 12.3, and an unedited save writes back
            ' the value converted from this rounded text.
            Me.waterFlowTextBox.Text = _outdoorUnit.WaterFlow.ToString("0.0")
        End If

        If _ballValveVarious Then
            ' Indeterminate marks a mixed value; the save step skips the field for as long as the
            ' box stays in that state.
            ballvalveCheckBox.CheckState = CheckState.Indeterminate
        Else
            Me.ballvalveCheckBox.Checked = _outdoorUnit.Ballvalve
        End If

        If _relayBoardVarious Then
            relayBoardCheckBox.CheckState = CheckState.Indeterminate
        Else
            Me.relayBoardCheckBox.Checked = _outdoorUnit.RelayBoard
        End If

        'ヘルプトピックIDの設定
        root.SetHelpTopic(Me, HelpTopicIDs.室外機の設定_室外機のプロパティ)

        ' 室内-室外機間の詳細【水式蓄熱 ＆ EPハイブリッド】
        Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox.Location = New System.Drawing.Point(Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox.Location.X, Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox.Location.Y - 26)
        ' The capacity and horsepower labels move up by the same 26 pixels the form lost, and the
        ' unit number controls are hidden.
        Me.outdoorUnitGroupBox.Height -= 26
        Me.capacityLabel.Location = New System.Drawing.Point(Me.capacityLabel.Location.X, Me.capacityLabel.Location.Y - 26)
        Me.capacityValueLabel.Location = New System.Drawing.Point(Me.capacityValueLabel.Location.X, Me.capacityValueLabel.Location.Y - 26)
        Me.capacityUnitLabel.Location = New System.Drawing.Point(Me.capacityUnitLabel.Location.X, Me.capacityUnitLabel.Location.Y - 26)
        Me.horsePowerValueLabel.Location = New System.Drawing.Point(Me.horsePowerValueLabel.Location.X, Me.horsePowerValueLabel.Location.Y - 26)
        Me.horsePowerLabel.Location = New System.Drawing.Point(Me.horsePowerLabel.Location.X, Me.horsePowerLabel.Location.Y - 26)
        Me.unitNumberLabel.Visible = False
        Me.unitNumberComboBox.Visible = False

        Dim outdoorUnitGroupKey As Talvato.SpgGlobalModule.OutdoorUnitGroupKeys
        ' If the system has no division, both combo boxes stay enabled. For the two GHP EP hybrid
        ' groups, division and model are locked to what is shown.
        If _activeSystem.OutdoorUnitDivision IsNot Nothing Then
            outdoorUnitGroupKey = _activeSystem.OutdoorUnitDivision.GroupKey
            If outdoorUnitGroupKey = Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム OrElse _
                outdoorUnitGroupKey = Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル Then
                divisionComboBox.Enabled = False
                outdoorUnitComboBox.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Single-unit constructor: the unit itself is shown, and no various flags are raised.
    ''' </summary>
    Public Sub New(ByVal root As Root, ByVal ou As OutdoorUnit)
        MyBase.New(root)

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'オーナーフォームの InitializeForm を呼び出す
        Me.InitializeForm()

        'フォームの位置設定
        Me.Location = _root.AppConfig.GetFormLocation(Me)
        ' The saved position is applied here and again in the Load handler.
        _root.AppConfig.SetFormPosInScreen(Me)

        'テキストマネージャの設定
        root.TextManager.InitializeWindow(Me)

        _activeSystem = _root.ActiveDocument.ActiveSystem
        _outdoorUnit = ou

        '機種区分
        'コンボボックス項目ロード
        Me.InitializeDivisionCombobox()
        'コンボボックスの初期選択項目の設定
        If _outdoorUnit.MasterDivision IsNot Nothing Then
            ' Selection here is by reference. Because _outdoorUnit is already set, the model list
            ' refilled by this selection preselects the unit's current master.
            Me.divisionComboBox.SelectedItem = _outdoorUnit.MasterDivision
        End If

        '機種名
        'コンボボックスの初期選択項目の設定
        If _outdoorUnit.Master IsNot Nothing Then
            Me.outdoorUnitComboBox.SelectedItem = _outdoorUnit.Master
        End If

        Me.drawingNumberTextBox.Text = _outdoorUnit.DrawingNumber
        Me.waterFlowTextBox.Text = _outdoorUnit.WaterFlow.ToString("0.0")
        Me.ballvalveCheckBox.Checked = _outdoorUnit.Ballvalve
        Me.relayBoardCheckBox.Checked = _outdoorUnit.RelayBoard

        ' The same 26-pixel shrink and control shift as in the selection constructor, done here
        ' after the fields are filled.
        Me.Height -= 26

        ' 室内-室外機間の詳細【水式蓄熱 ＆ EPハイブリッド】
        Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox.Location = New System.Drawing.Point(Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox.Location.X, Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox.Location.Y - 26)
        Me.outdoorUnitGroupBox.Height -= 26
        Me.capacityLabel.Location = New System.Drawing.Point(Me.capacityLabel.Location.X, Me.capacityLabel.Location.Y - 26)
        Me.capacityValueLabel.Location = New System.Drawing.Point(Me.capacityValueLabel.Location.X, Me.capacityValueLabel.Location.Y - 26)
        Me.capacityUnitLabel.Location = New System.Drawing.Point(Me.capacityUnitLabel.Location.X, Me.capacityUnitLabel.Location.Y - 26)
        Me.horsePowerValueLabel.Location = New System.Drawing.Point(Me.horsePowerValueLabel.Location.X, Me.horsePowerValueLabel.Location.Y - 26)
        Me.horsePowerLabel.Location = New System.Drawing.Point(Me.horsePowerLabel.Location.X, Me.horsePowerLabel.Location.Y - 26)
        Me.unitNumberLabel.Visible = False
        Me.unitNumberComboBox.Visible = False

        Dim outdoorUnitGroupKey As Talvato.SpgGlobalModule.OutdoorUnitGroupKeys
        If _activeSystem.OutdoorUnitDivision IsNot Nothing Then
            outdoorUnitGroupKey = _activeSystem.OutdoorUnitDivision.GroupKey
            If outdoorUnitGroupKey = Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム OrElse _
                outdoorUnitGroupKey = Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル Then
                divisionComboBox.Enabled = False
                outdoorUnitComboBox.Enabled = False
            End If
        End If
    End Sub

#Region "入力データの反映"

    ''' <summary>
    ''' A selected model wins: the division is taken from the model's own Division. The division
    ''' combo box is used only when no model is chosen.
    ''' </summary>
    Public Sub ReflectionInputData(ByVal ou As OutdoorUnit)
        ' 室内-室外機間の詳細【水式蓄熱 ＆ EPハイブリッド】
        ou.Master = DirectCast(Me.outdoorUnitComboBox.SelectedItem, FixedOutdoorUnit)
        If ou.Master IsNot Nothing Then
            ou.MasterDivision = ou.Master.Division
        Else
            ou.MasterDivision = DirectCast(Me.divisionComboBox.SelectedItem, FixedOutdoorUnitDivision)
        End If

        ou.DrawingNumber = Me.drawingNumberTextBox.Text
        ' Converted the same way as in the multi-unit form.
        ou.WaterFlow = Utilitys.ConvertValue.ToDouble(Me.waterFlowTextBox.Text)
        ' In single-unit mode the check boxes are never set to Indeterminate, so Checked is the
        ' full state.
        ou.Ballvalve = Me.ballvalveCheckBox.Checked
        ou.RelayBoard = Me.relayBoardCheckBox.Checked
    End Sub

    ''' <summary>
    ''' Applies the dialog to every OutdoorUnit in the selection and skips other shapes.
    ''' </summary>
    Public Sub ReflectionInputData(ByVal selection As SdoShapeSelection)
        For i As Integer = 0 To selection.Count - 1
            Dim sdoShape As SdoShape = selection.Item(i)
            If TypeOf sdoShape.Tag Is OutdoorUnit Then
                Dim ou As OutdoorUnit = DirectCast(sdoShape.Tag, OutdoorUnit)

                ' A field is written when it was not mixed or the user picked a value. If
                ' divisions were mixed and the box is empty, each unit keeps its own division. If
                ' they were not mixed, an empty box writes Nothing.
                If _divisionVarious = False Or divisionComboBox.SelectedItem IsNot Nothing Then
                    ou.MasterDivision = DirectCast(Me.divisionComboBox.SelectedItem, FixedOutdoorUnitDivision)
                End If

                If _modelNameVarious = False Or outdoorUnitComboBox.SelectedItem IsNot Nothing Then
                    ou.Master = DirectCast(Me.outdoorUnitComboBox.SelectedItem, FixedOutdoorUnit)
                End If
                ' Runs whether or not a model was written, so a unit with a master always ends up
                ' with that master's division, overriding the division written above.
                If ou.Master IsNot Nothing Then ou.MasterDivision = ou.Master.Division

                ' When the drawing numbers were mixed, empty text means "keep each unit's value";
                ' any typed text is written to all units.
                If _drawingVarious = False Or drawingNumberTextBox.Text.Length > 0 Then
                    ou.DrawingNumber = Me.drawingNumberTextBox.Text
                End If

                If _waterFlowVarious = False Or waterFlowTextBox.Text.Length > 0 Then
                    ou.WaterFlow = Utilitys.ConvertValue.ToDouble(Me.waterFlowTextBox.Text)
                End If

                ' A mixed check box that the user clicked out of Indeterminate is applied to all
                ' units; left Indeterminate, it changes nothing.
                If _ballValveVarious = False Or ballvalveCheckBox.CheckState <> CheckState.Indeterminate Then
                    ou.Ballvalve = Me.ballvalveCheckBox.Checked
                End If

                If _relayBoardVarious = False Or relayBoardCheckBox.CheckState <> CheckState.Indeterminate Then
                    ou.RelayBoard = Me.relayBoardCheckBox.Checked
                End If
            End If
        Next

    End Sub

#End Region


    '機種内訳コンボボックスのDataSourceを初期化する
    Private Sub InitializeDivisionCombobox()
        'コンボボックスをクリア
        Me.divisionComboBox.Items.Clear()

        ' If the system already has a division ID (non-zero), only that division is listed. If the
        ' ID is 0, password-managed divisions are hidden outside manager mode. fd.Usable applies a
        ' final filter either way.
        For Each fd As FixedOutdoorUnitDivision In FixedDatas.OutdoorUnitDivisions

            If _activeSystem.OutdoorUnitDivisionID <> 0 AndAlso _activeSystem.OutdoorUnitDivisionID <> fd.Key Then Continue For '現在選択されていた機種内訳以外の場合

            Dim usable As Boolean = True

            If _activeSystem.OutdoorUnitDivisionID = 0 Then
                '旧式（廃止される可能性がある）世代には該当のフラグがあり、トレーサビリティにも保持されていると思われるので、確実に見た目での除去処理は入れたい。
                If fd.PasswordManegement AndAlso Not _document.Properties.ManagerMode Then usable = False
            End If

            If usable Then
                If fd.Usable(_activeSystem) Then
                    Me.divisionComboBox.Items.Add(fd)
                End If
            End If
        Next fd
    End Sub

    '機種名コンボボックスのDataSourceを初期化する
    Private Sub InitializeoutdoorUnitComboBox()
        '追加
        Me.outdoorUnitComboBox.Items.Clear()

        'コンボボックス項目の設定
        If Not Me.divisionComboBox.SelectedItem Is Nothing Then
            Dim selectedDivision As FixedOutdoorUnitDivision = DirectCast(Me.divisionComboBox.SelectedItem, FixedOutdoorUnitDivision)
            ' Lists the models whose DivisionKey equals the selected division's Key. For a
            ' password-managed division outside manager mode, only the unit's current master is
            ' listed.
            For Each item As FixedOutdoorUnit In FixedDatas.OutdoorUnits
                If item.DivisionKey = selectedDivision.Key Then

                    Dim usable As Boolean = True

                    'FixedOutdoorUnitDivisionが利用出来ない場合、FixedOutdoorUnitを利用中なのであれば表示してあげる
                    If selectedDivision.PasswordManegement AndAlso Not _document.Properties.ManagerMode AndAlso Not item Is _outdoorUnit.Master Then usable = False

                    If usable Then
                        Me.outdoorUnitComboBox.Items.Add(item)
                    End If

                    '現在登録されているマスタの場合
                    If item Is _outdoorUnit.Master Then
                        ' Reference comparison, so the current master is reselected whenever its
                        ' division is chosen again.
                        Me.outdoorUnitComboBox.SelectedItem = item
                    End If


                End If
            Next item
        End If

    End Sub

    '室外機番号コンボボックスのDataSourceを初期化する
    Private Sub InitializeUnitNumberComboBox()

        '追加
        Me.unitNumberComboBox.Items.Clear()

        '選択可能な室外機台数分のアイテムを生成
        For unitNumber As Integer = 1 To _activeSystem.OutdoorUnits.Count
            Me.unitNumberComboBox.Items.Add(unitNumber)
            ' Caps the list at three entries: 5 units give 1, 2, 3; 2 units give 1, 2; no units
            ' give an empty list.
            If unitNumber >= 3 Then Exit For
        Next

    End Sub

    Private Sub divisionComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles divisionComboBox.SelectedIndexChanged
        ' Each division change rebuilds the model list, discarding the previous model selection
        ' unless it is the current master.
        Me.InitializeoutdoorUnitComboBox()
    End Sub

    Private Sub outdoorUnitComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles outdoorUnitComboBox.SelectedIndexChanged
        ' With no model selected, the value labels are blanked; otherwise they show the model's
        ' horsepower and 50 Hz cooling capacity to one decimal.
        If Me.outdoorUnitComboBox.SelectedItem Is Nothing Then
            Me.horsePowerValueLabel.Text = ""
            Me.capacityValueLabel.Text = ""
        Else
            Dim outdoorUnit As FixedOutdoorUnit = DirectCast(Me.outdoorUnitComboBox.SelectedItem, FixedOutdoorUnit)

            '選択した機種の能力をラベルに表示
            Me.horsePowerValueLabel.Text = outdoorUnit.HorsePower.ToString("0.0")
            Me.capacityValueLabel.Text = outdoorUnit.Cool50Hz.ToString("0.0")
            ' The unit label is moved to the value label's right edge so it sits right after the
            ' number.
            Me.capacityUnitLabel.Location = New Point(Me.capacityValueLabel.Right, Me.capacityValueLabel.Top)
        End If

        ' Forces outdoorUnitPictureBox_Paint to redraw the image for the new model.
        Me.outdoorUnitPictureBox.Refresh()

    End Sub

    ''' <summary>
    ''' Keeps the drawing number within 16 bytes in Shift_JIS. Backspace always passes through.
    ''' </summary>
    Private Sub drawingNoText_input(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles drawingNumberTextBox.KeyPress
        If e.KeyChar = ChrW(Keys.Back) Then Exit Sub

        ' The key is assumed to land at the end of the text. With 15 bytes present, a two-byte
        ' character makes 17 bytes, so the key is suppressed and the text is trimmed back to the
        ' longest prefix of at most 16 bytes.
        Dim source As String = Me.drawingNumberTextBox.Text & e.KeyChar
        Dim byteCount As Integer = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(source)
        If byteCount > 16 Then
            e.Handled = True

            Dim truncate As String = ""
            For i As Integer = source.Length To 1 Step -1
                truncate = source.Substring(0, i)
                If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(truncate) <= 16 Then
                    Me.drawingNumberTextBox.Text = truncate
                    Exit For
                End If
            Next
        End If

    End Sub

    Private Sub outdoorUnitPictureBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles outdoorUnitPictureBox.Paint
        Dim displayRect As Rectangle = Me.outdoorUnitPictureBox.DisplayRectangle
        e.Graphics.Clear(Me.outdoorUnitPictureBox.BackColor)

        If Not Me.outdoorUnitComboBox.SelectedItem Is Nothing Then
            Dim selected As FixedOutdoorUnit = DirectCast(Me.outdoorUnitComboBox.SelectedItem, FixedOutdoorUnit)

            Dim img As Image = Me._root.ImageManager.GetImage(selected.ImageKey)
            Dim displayedRect As New Rectangle
            Dim displayRectAspectRaito As Double = displayRect.Width / displayRect.Height
            ' Fits the image inside the box while keeping its aspect ratio. For a 200x100 box and
            ' a 400x100 image, 100*4 = 400 > 200, so it is drawn 200x50 at (0,25). A 100x200 image
            ' instead is drawn 50x100 at (75,0).
            If displayRect.Height * (img.Width / img.Height) > displayRect.Width Then
                displayedRect.Width = displayRect.Width
                displayedRect.Height = CInt(displayRect.Width * (img.Height / img.Width))
            Else
                displayedRect.Height = displayRect.Height
                displayedRect.Width = CInt(displayedRect.Height * (img.Width / img.Height))
            End If
            displayedRect.X = (displayRect.Width - displayedRect.Width) \ 2
            displayedRect.Y = (displayRect.Height - displayedRect.Height) \ 2
            e.Graphics.DrawImage(img, displayedRect.X, displayedRect.Y, displayedRect.Width, displayedRect.Height)
            Return
        End If
    End Sub

    Private Sub OutdoorUnitProperty_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Saves the form bounds so GetFormLocation can restore the position next time.
        Me._root.AppConfig.SetFormBounds(Me)
    End Sub

    ''' <summary>
    ''' A model is required only when the models were not mixed; with mixed models, an empty box is
    ''' accepted and means "keep each unit's model".
    ''' </summary>
    Private Sub okButton_Click(sender As Object, e As EventArgs) Handles okButton.Click

        '機種未選択チェック
        If _modelNameVarious = False And outdoorUnitComboBox.SelectedItem Is Nothing Then
            MessageBox.Show(_root.TextManager.GetText(TextResourceKeys.画面_室外機設定, TestResourceOffsetKeys.Message, 0), _
                        Application.ProductName, _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Exclamation)
            ' On this path the dialog stays open with no DialogResult set.
            Return
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub OutdoorUnitProperty_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        'フォームの位置設定
        Me.Location = _root.AppConfig.GetFormLocation(Me)
        _root.AppConfig.SetFormPosInScreen(Me)
    End Sub

    ''' <summary>
    ''' Gives the other units numbers 1, 2, 3… in order of their old numbers, skipping the chosen
    ''' number. For example, with others numbered 1, 3, 4 and 1 chosen, they become 2, 3, 4.
    ''' </summary>
    Private Sub RefreshOutdoorUnitNumber()
        Dim selectedNumber As Integer = CInt(Me.unitNumberComboBox.SelectedItem)
        Dim unitNumbers As New SortedList(Of Integer, Integer)

        '自分以外の室外機の番号を収集
        For Each ou As OutdoorUnit In _activeSystem.OutdoorUnits
            If ou.UnitNumber <> _outdoorUnit.UnitNumber Then
                ' SortedList.Add throws if two units share a Key, and units whose number equals
                ' the current unit's number are left out.
                unitNumbers.Add(ou.Key, ou.UnitNumber)
            End If
        Next

        '選択された番号を飛ばして番号を振り直す
        Dim number As Integer = 0
        ' The skip can fire only once, because number only grows past selectedNumber.
        Do While unitNumbers.Count > 0
            number += 1
            If number = selectedNumber Then
                number += 1
            End If

            ' The list is sorted by Key, not by number, so the lowest old number is found by a
            ' linear scan; on a tie, the entry with the smaller Key wins.
            Dim minIndex As Integer = 0
            For i As Integer = 0 To unitNumbers.Count - 1
                Dim value As Integer = unitNumbers.Values(i)
                If value < unitNumbers.Values(minIndex) Then
                    minIndex = i
                End If
            Next

            ' The unit is looked up by its stored Key, and its entry is removed so the loop ends
            ' once every unit has been renumbered.
            _activeSystem.OutdoorUnits(unitNumbers.Keys(minIndex)).UnitNumber = number
            unitNumbers.RemoveAt(minIndex)
        Loop
    End Sub
End Class
End Namespace
