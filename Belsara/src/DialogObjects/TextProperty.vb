' Property dialog that edits the text, font, height, color and layer of either one text shape or a
' whole selection of shapes. Each constructor fills the controls from its source. The
' multi-selection constructor also sets a "Various" flag for each property on which the selected
' shapes disagree. The button, value-changed and selection-changed handlers clear those flags once
' the user picks a value. The matching RefrectionData overload then writes back only the
' properties whose flag is False. A sorted list of four reserved layer keys backs the layer combo
' box, so a combo index converts straight back to a layer key. A key-press handler caps
' drawing-number and room-name text at a Shift_JIS byte count.
Imports Talvato
Imports Belsara.DocumentObjects

Namespace DialogObjects

''' <summary>
''' Nothing is written to any shape until a RefrectionData overload is called; until then the dialog
''' only reads shapes and fills controls.
''' </summary>
Friend Class TextProperty

    Inherits DialogBase

    Private _comment As Belsara.DocumentObjects.Comment = Nothing

    ''' <summary>
    ''' Each Various flag means "leave this property untouched on write-back". It is True when the
    ''' selected shapes differ, or when no usable value was collected.
    ''' </summary>
    Private _heightVarious As Boolean = False
    Private _textVarious As Boolean = False
    Private _colorVarious As Boolean = False
    Private _fontVarious As Boolean = False
    Private _schematicDiagramTypeVarious As Boolean = False

    ''' <summary>
    ''' Being a SortedList, its index i matches Keys(i) and combo item i, which is how SelectedIndex
    ''' is turned back into a LayerKey.
    ''' </summary>
    Private _schematicDiagramTypeList As SortedList(Of Integer, String) = Nothing
    '--------------------------------------------------------------------------------
    '　機能：コンストラクタ
    '　引数：root 呼び出し元、shape 対象のテキストシェイプ
    '　戻値：なし
    '--------------------------------------------------------------------------------
    Public Sub New(ByVal root As Root, Optional ByVal shape As Belsara.DrawingObjects.SdoTextShape = Nothing)
        MyBase.New(root) '//呼び出し元の設定

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '初期処理
        InitializeForm()

        root.TextManager.InitializeWindow(Me)

        InitializeSchematicDiagramTypeComboBox()

        If Not shape Is Nothing Then
            commentTextBox.Text = shape.Text
            ' Only the shape's font name and style are shown on the label; the size comes from the
            ' form, and the height is shown separately in the numeric control.
            fontNameLabel.Font = New Font(shape.TextFontName, Me.Font.Size, shape.TextFontStyle)
            fontNameLabel.Text = fontNameLabel.Font.Name
            textHeightNumericUpDown.Value = CType(shape.TextFontHeight, Decimal)
            colorSamplePictureBox.BackColor = shape.TextColor
            ' IndexOfKey returns -1 when the shape's layer is not one of the four reserved keys,
            ' which leaves the combo with no selection.
            schematicDiagramTypeComboBox.SelectedIndex = _schematicDiagramTypeList.IndexOfKey(shape.LayerKey)
            ' Only the four reserved layers keep the combo usable; any other layer disables it, so
            ' such a shape cannot be moved into one of them here.
            Select Case shape.LayerKey
                Case ReservedLayerKeys.OU_称
                Case ReservedLayerKeys.OU_電気定格
                Case ReservedLayerKeys.OU_サブタイトル
                Case ReservedLayerKeys.OU_注記
                Case Else
                    schematicDiagramTypeComboBox.Enabled = False
            End Select
        Else
            commentTextBox.Text = ""
            fontNameLabel.Font = New Font(Me.Font.Name, Me.Font.Size)
            fontNameLabel.Text = fontNameLabel.Font.Name
            textHeightNumericUpDown.Value = CType(18, Decimal)
            colorSamplePictureBox.BackColor = Color.Black
            ' With no selection, the single-shape RefrectionData leaves LayerKey unchanged.
            schematicDiagramTypeComboBox.SelectedIndex = -1
        End If

        root.SetHelpTopic(Me, HelpTopicIDs.コメント)
    End Sub

    Public Sub New(ByVal root As Root, ByVal sdoShapeSelection As Belsara.DrawingObjects.SdoShapeSelection)
        MyBase.New(root) '//呼び出し元の設定

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '初期処理
        InitializeForm()

        root.TextManager.InitializeWindow(Me)

        InitializeSchematicDiagramTypeComboBox()

        ' "", Color.Empty, 0.0 and Nothing act as "no value taken yet" markers for the comparisons
        ' in the loop.
        Dim text As String = ""
        Dim colorWk As Color = Color.Empty
        Dim fontWk As Font = Nothing
        Dim heightWk As Double = 0.0
        Dim fontStyleWk As FontStyle = FontStyle.Regular '//初期はRegular
        Dim layerKeyWk As Integer = -1 '//初期は「未選択」
        Dim layerKeyTaken As Boolean = False
        Dim reservedLayerKey As ReservedLayerKeys = ReservedLayerKeys.None
        Dim isEnabledText As Boolean = True
        Dim statusWk As Belsara.DocumentObjects.CommentStatusKeys = CommentStatusKeys.Normal
        Dim isReNewal As Boolean = False

        For Each shape As Belsara.DrawingObjects.SdoShape In sdoShapeSelection

            Dim comment As Belsara.DocumentObjects.Comment
            Dim txtShape As Belsara.DrawingObjects.SdoTextShape

            ' Shapes whose Tag is not a Comment are skipped entirely. A tagged shape must be an
            ' SdoTextShape, or the DirectCast on the next line throws InvalidCastException.
            If TypeOf shape.Tag Is Belsara.DocumentObjects.Comment Then

                comment = DirectCast(shape.Tag, Belsara.DocumentObjects.Comment)
                txtShape = DirectCast(shape, Belsara.DrawingObjects.SdoTextShape)

                ' The four reserved layers skip the edit-eligibility checks. Every other layer is
                ' checked and recorded in reservedLayerKey, which later disables the combo.
                Select Case txtShape.LayerKey
                    Case ReservedLayerKeys.OU_称
                    Case ReservedLayerKeys.OU_電気定格
                    Case ReservedLayerKeys.OU_サブタイトル
                    Case ReservedLayerKeys.OU_注記
                    Case Else
                        ' A Tube-owned comment in renewal mode sets isReNewal, which hides the
                        ' color group at the end of the constructor.
                        If (_document.ActiveSystem.OperationMode = OperationModeKeys.リニューアル) AndAlso
                         (Not comment.OwnerObject Is Nothing) Then
                            If (TypeOf comment.OwnerObject Is Tube) Then
                                isReNewal = True
                            End If
                        End If
                        '----------------------------------------------------------------
                        '//コメントテキストの編集可否の判断
                        If (txtShape.LayerKey = ReservedLayerKeys.TS_注記) Then
                            isEnabledText = False
                        Else
                            ' Model-number and name statuses lock the text box. Drawing-number and
                            ' room-name statuses are remembered so that the byte limit can apply;
                            ' only the last one met is kept.
                            Select Case comment.Status
                                '----------------------------------------------------------------

                                ' 2011-11-21 データ定義変更に伴う対応(START)
                                Case CommentStatusKeys.OU_ModelNumber, CommentStatusKeys.IU_ModelNumber,
                                 CommentStatusKeys.SU_ModelNumber, CommentStatusKeys.TS_Name

                                    '形名コメントのとき
                                    isEnabledText = False
                                Case CommentStatusKeys.OU_DrawingNo, CommentStatusKeys.IU_DrawingNo, CommentStatusKeys.IU_RoomName
                                    ' 2011-11-21 データ定義変更に伴う対応(END)

                                    statusWk = comment.Status
                            End Select
                        End If

                        reservedLayerKey = txtShape.LayerKey
                End Select

                ' The first text taken becomes the reference, and any later difference marks the
                ' text as mixed. For example, "A", "A", "B" ends with _textVarious True and an
                ' empty box.
                If _textVarious = False Then
                    If text = "" Then
                        text = comment.Shape.Text
                    Else
                        If comment.Shape.Text <> text Then
                            _textVarious = True
                            text = ""
                        End If
                    End If
                End If

                '色の比較
                If _colorVarious = False Then
                    ' Same scheme as the text: for red, red, blue the second comparison fails,
                    ' colorWk is reset to Empty and the color counts as mixed.
                    If colorWk = Color.Empty Then
                        colorWk = txtShape.TextColor
                    Else
                        If txtShape.TextColor <> colorWk Then
                            colorWk = Color.Empty
                            _colorVarious = True
                        End If
                    End If
                End If
                'フォントの高さの比較
                If _heightVarious = False Then
                    ' For heights 12, 12, 14 the third shape sets _heightVarious, and the control
                    ' keeps its designer value.
                    If heightWk = 0.0 Then
                        heightWk = txtShape.TextFontHeight
                    Else
                        If txtShape.TextFontHeight <> heightWk Then
                            _heightVarious = True
                        End If
                    End If
                End If
                'フォントの比較
                If _fontVarious = False Then
                    ' Only the name and style are compared; the size given to fontWk plays no part
                    ' in the comparison.
                    If fontWk Is Nothing Then
                        fontStyleWk = txtShape.TextFontStyle
                        fontWk = New Font(txtShape.TextFontName, 9, fontStyleWk)
                    Else
                        If txtShape.TextFontName <> fontWk.Name Or _
                         txtShape.TextFontStyle <> fontStyleWk Then
                            _fontVarious = True
                        End If
                    End If
                End If
                'レイヤーの比較
                If _schematicDiagramTypeVarious = False Then
                    ' -1 is IndexOfKey's "not found"; layerKeyTaken records whether a layer was taken yet.
                    Dim index As Integer = _schematicDiagramTypeList.IndexOfKey(txtShape.LayerKey)
                    ' layerKeyTaken is needed because -1 is a legitimate stored index. A
                    ' non-reserved layer (-1) followed by a reserved one (index 2) still counts as
                    ' mixed.
                    If Not layerKeyTaken Then
                        layerKeyWk = index
                        layerKeyTaken = True
                    Else
                        If index <> layerKeyWk Then
                            _schematicDiagramTypeVarious = True
                        End If
                    End If
                End If

            End If
        Next

        ' Forcing _textVarious True together with the disabled box means RefrectionData never
        ' overwrites any text in this selection.
        If isEnabledText = False Then
            _textVarious = True
            commentTextBox.Text = ""
            commentTextBox.Enabled = False
        ElseIf _textVarious = False Then
            commentTextBox.Text = text
            ' Storing the status in Tag turns on the byte limit in commentText_input; this happens
            ' only when the text is not mixed.
            Select Case statusWk
                '「内部ユニット室名」「外部ユニット図番」「内部ユニット図番」コメントのとき
                Case CommentStatusKeys.OU_DrawingNo, CommentStatusKeys.IU_DrawingNo,
                 CommentStatusKeys.IU_RoomName
                    commentTextBox.Tag = statusWk
            End Select
        End If

        ' If no tagged shape supplied a color, colorWk stays Empty and the color is treated as
        ' mixed.
        If _colorVarious = False AndAlso colorWk <> Color.Empty Then
            colorSamplePictureBox.BackColor = colorWk
            fontNameLabel.ForeColor = colorWk
        Else
            _colorVarious = True
        End If

        If _heightVarious = False AndAlso heightWk <> 0.0 Then
            ' Setting Value raises ValueChanged, whose handler clears _heightVarious. That is
            ' harmless here, because this branch only runs when the flag is already False.
            textHeightNumericUpDown.Value = New Decimal(heightWk)
        Else
            _heightVarious = True
        End If

        If _fontVarious = False AndAlso Not fontWk Is Nothing Then
            fontNameLabel.Font = fontWk
            fontNameLabel.Text = fontWk.Name
        Else
            _fontVarious = True
            fontNameLabel.Text = ""
        End If

        If _schematicDiagramTypeVarious = False Then
            ' Raises SelectedIndexChanged, which clears the flag; that flag is already False in
            ' this branch.
            schematicDiagramTypeComboBox.SelectedIndex = layerKeyWk
        Else
            schematicDiagramTypeComboBox.SelectedIndex = -1
        End If

        ' One shape on a non-reserved layer is enough to lock the layer choice for the whole
        ' selection.
        If (reservedLayerKey <> ReservedLayerKeys.None) Then
            schematicDiagramTypeComboBox.Enabled = False
        End If

        '色の設定PICTUREBOX非表示
        '色はシステム定義関連に固定する
        _cololrGroupBox.Visible = Not isReNewal

        root.SetHelpTopic(Me, HelpTopicIDs.コメント)
    End Sub

    ''' <summary>
    ''' The chosen size stays on the label, but both RefrectionData overloads write only Name and
    ''' Style; the height always comes from textHeightNumericUpDown.
    ''' </summary>
    Private Sub chooseFontButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chooseFontButton.Click
        Dim fontDialog As New FontDialog()

        fontDialog.AllowVerticalFonts = True
        fontDialog.FontMustExist = True
        '基準フォントの設定
        If fontDialog.ShowDialog() = DialogResult.OK Then
            fontNameLabel.Font = fontDialog.Font
            fontNameLabel.Text = fontDialog.Font.Name
            ' Picking a font makes it apply to every selected shape, even if their fonts differed.
            _fontVarious = False
        End If
    End Sub

    Private Sub chooseColorButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chooseColorButton.Click
        Dim colorDialog As New ColorDialog()

        ' Opens on the current sample color so that cancelling changes nothing.
        colorDialog.Color = colorSamplePictureBox.BackColor
        If colorDialog.ShowDialog() = DialogResult.OK Then
            colorSamplePictureBox.BackColor = colorDialog.Color
            fontNameLabel.ForeColor = colorDialog.Color
            _colorVarious = False '//混合解消
        End If
    End Sub

    Private Sub textHeightNumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles textHeightNumericUpDown.ValueChanged
        ' Any change, from the arrows or by typing, makes the height apply to every selected
        ' shape.
        _heightVarious = False
    End Sub

    '--------------------------------------------------------------------------------
    '　機能：単一データを更新する
    '　引数：txtShape 対象のテキストシェイプ
    '　戻値：なし
    '--------------------------------------------------------------------------------
    Public Sub RefrectionData(ByVal txtShape As Belsara.DrawingObjects.SdoTextShape)

        ' The single-shape overload ignores every Various flag and writes all properties. Only the
        ' layer is conditional, kept unchanged when the combo has no selection.
        txtShape.Text = commentTextBox.Text
        ' The control holds a Decimal; the shape stores a Single.
        txtShape.TextFontHeight = Convert.ToSingle(textHeightNumericUpDown.Value)
        txtShape.TextFontName = fontNameLabel.Font.Name
        txtShape.TextFontStyle = fontNameLabel.Font.Style
        txtShape.TextColor = colorSamplePictureBox.BackColor
        If schematicDiagramTypeComboBox.SelectedIndex >= 0 Then
            txtShape.LayerKey = _schematicDiagramTypeList.Keys(schematicDiagramTypeComboBox.SelectedIndex)
        End If
        txtShape.Refresh()
    End Sub

    '--------------------------------------------------------------------------------
    ' 機能：複数データを一括更新する
    ' 引数：selection データリスト
    ' 戻値：なし
    '--------------------------------------------------------------------------------
    Public Sub RefrectionData(ByVal selection As Belsara.DrawingObjects.SdoShapeSelection)

        ' A mixed-text dialog opens with an empty box. If the user typed something (for example
        ' "X"), that text is treated as decided and written to every shape.
        If _textVarious AndAlso commentTextBox.Text.Length > 0 Then
            _textVarious = False
        End If

        Dim dataUpdateFlag As Boolean = False '//データを変更したかどうかのフラグ

        ' Nothing entries and non-text shapes are skipped without error.
        For i As Integer = 0 To selection.Count - 1
            '//シェイプを取得出来ていれば
            If (selection(i) Is Nothing) = False Then
                If TypeOf selection(i) Is Belsara.DrawingObjects.SdoTextShape Then
                    With CType(selection(i), Belsara.DrawingObjects.SdoTextShape)

                        '文字列が変更されたときのみ
                        If _textVarious = False Then
                            ' Whitespace-only text is never written, so clearing the box cannot
                            ' blank out the shapes.
                            If Trim(commentTextBox.Text).Length > 0 Then

                                '// 機器類図形対応
                                .Text = commentTextBox.Text

                                ' Drawing-number and room-name comments mirror their text into the
                                ' owning unit. The owner must be of the cast type, or DirectCast
                                ' throws.
                                If TypeOf .Tag Is Belsara.DocumentObjects.Comment Then
                                    Dim comment As Belsara.DocumentObjects.Comment = _
                                     DirectCast(.Tag, Belsara.DocumentObjects.Comment)
                                    Select Case comment.Status
                                        Case Belsara.DocumentObjects.CommentStatusKeys.OU_DrawingNo
                                            DirectCast(comment.OwnerObject, Belsara.DocumentObjects.OutdoorUnit).DrawingNumber = .Text
                                        Case Belsara.DocumentObjects.CommentStatusKeys.IU_RoomName
                                            DirectCast(comment.OwnerObject, Belsara.DocumentObjects.IndoorUnit).RoomName = .Text
                                        Case Belsara.DocumentObjects.CommentStatusKeys.IU_DrawingNo
                                            DirectCast(comment.OwnerObject, Belsara.DocumentObjects.IndoorUnit).DrawingNumber = .Text
                                    End Select
                                End If
                            End If
                        End If

                        If _heightVarious = False Then
                            .TextFontHeight = Convert.ToSingle(textHeightNumericUpDown.Value)
                        End If

                        If _fontVarious = False Then
                            .TextFontName = fontNameLabel.Font.Name
                            .TextFontStyle = fontNameLabel.Font.Style
                        End If

                        If _colorVarious = False Then
                            .TextColor = colorSamplePictureBox.BackColor
                        End If

                        If _schematicDiagramTypeVarious = False AndAlso _
                         schematicDiagramTypeComboBox.SelectedIndex >= 0 Then
                            .LayerKey = _schematicDiagramTypeList.Keys(schematicDiagramTypeComboBox.SelectedIndex)
                        End If

                        ' Refresh runs once per shape, after all of its properties are set.
                        .Refresh()

                        If TypeOf .Tag Is Belsara.DocumentObjects.Comment Then
                            Dim comment As Belsara.DocumentObjects.Comment = _
                             DirectCast(.Tag, Belsara.DocumentObjects.Comment)
                            '//得られたテキストのレイヤーが「全体図」（「全体図から変更されたものも含む」）かどうか
                            If .LayerKey = ReservedLayerKeys.TS_注記 Then
                                dataUpdateFlag = True
                            End If
                        End If

                    End With
                End If
            End If
        Next

        '//１つでも全体図上のテキストを変更している場合、全体図上でのテキスト更新を行う
        If dataUpdateFlag Then
            For Each shp As Belsara.DrawingObjects.SdoShape In _
             _root.ActiveDocument.ActiveSystem.SdoPage.Shapes
                If shp.ShapeType = Belsara.DrawingObjects.SdoShapeTypes.テキスト Then
                    If (shp.LayerKey = ReservedLayerKeys.TS_注記) Then
                        With CType(shp, Belsara.DrawingObjects.SdoTextShape)

                            If _heightVarious = False Then
                                .TextFontHeight = Convert.ToSingle(textHeightNumericUpDown.Value)
                            End If

                            If _fontVarious = False Then
                                .TextFontName = fontNameLabel.Font.Name
                                .TextFontStyle = fontNameLabel.Font.Style
                            End If

                            If _colorVarious = False Then
                                .TextColor = colorSamplePictureBox.BackColor
                            End If

                            If _schematicDiagramTypeVarious = False AndAlso _
                             schematicDiagramTypeComboBox.SelectedIndex >= 0 Then
                                .LayerKey = _schematicDiagramTypeList.Keys(schematicDiagramTypeComboBox.SelectedIndex)
                            End If

                            .Refresh()
                        End With
                    End If
                End If
            Next
            _root.ActiveDocument.ActiveSystem.RefreshInformationLayer(SPGDSSdoWrapper.SdoWrapperActionModeKeys.Normal)
        End If
    End Sub

    Private Sub TextProperty_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        _root.AppConfig.SetFormBounds(Me)
    End Sub

    Private Sub TextProperty_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        _root.AppConfig.SetFormPosInScreen(Me)
    End Sub

    Private Sub schematicDiagramTypeComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles schematicDiagramTypeComboBox.SelectedIndexChanged
        ' Also fires when a constructor sets SelectedIndex, and in both cases the layer choice is
        ' then applied on write-back.
        _schematicDiagramTypeVarious = False
    End Sub

    ''' <summary>
    ''' The combo shows the entries in ascending key order, not in the order they are added. Add
    ''' throws ArgumentException if two reserved keys share a value.
    ''' </summary>
    Private Sub InitializeSchematicDiagramTypeComboBox()
        _schematicDiagramTypeList = New SortedList(Of Integer, String)()

        _schematicDiagramTypeList.Add(ReservedLayerKeys.OU_称, _
         _root.TextManager.GetText(TextResourceKeys.画面_テキストプロパティ, _
         TestResourceOffsetKeys.ComboBox, 0))
        _schematicDiagramTypeList.Add(ReservedLayerKeys.OU_電気定格, _
         _root.TextManager.GetText(TextResourceKeys.画面_テキストプロパティ, _
         TestResourceOffsetKeys.ComboBox, 1))
        _schematicDiagramTypeList.Add(ReservedLayerKeys.OU_サブタイトル, _
         _root.TextManager.GetText(TextResourceKeys.画面_テキストプロパティ, _
         TestResourceOffsetKeys.ComboBox, 2))
        _schematicDiagramTypeList.Add(ReservedLayerKeys.OU_注記, _
         _root.TextManager.GetText(TextResourceKeys.画面_テキストプロパティ, _
         TestResourceOffsetKeys.ComboBox, 3))

        Dim text As String

        For Each text In _schematicDiagramTypeList.Values
            schematicDiagramTypeComboBox.Items.Add(text)
        Next
    End Sub


    Private Sub colorSamplePictureBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles colorSamplePictureBox.DoubleClick
        ' Reuses the color button's logic, including clearing _colorVarious.
        chooseColorButton.PerformClick()
    End Sub

    Private Sub commentText_input(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles commentTextBox.KeyPress


        ' Backspace (8) always passes, so the user can shorten text that is over the limit.
        If Asc(e.KeyChar) = 8 Then Exit Sub

        ' Tag is set only by the multi-selection constructor, and only for the three statuses
        ' below; otherwise no limit applies.
        If Not commentTextBox.Tag Is Nothing Then

            Dim type As Belsara.DocumentObjects.CommentStatusKeys = CommentStatusKeys.Normal
            type = DirectCast(commentTextBox.Tag, Belsara.DocumentObjects.CommentStatusKeys)

            Dim maxLength As Integer = 0
            Select Case type
                Case CommentStatusKeys.IU_DrawingNo, CommentStatusKeys.OU_DrawingNo
                    '外部ユニット図番、内部ユニット図番の場合、バイト数は１６バイトまでとする
                    maxLength = 16
                Case CommentStatusKeys.IU_RoomName
                    '内部ユニット室名の場合、バイト数は32バイトまでとする
                    maxLength = 32
            End Select

            '現在のテキスに入力中の文字を追加して、バイト数を数える
            Dim stringAddChar As String = commentTextBox.Text & e.KeyChar
            ' In Shift_JIS, ASCII characters take 1 byte and full-width Japanese characters take
            ' 2. With the 16-byte limit, eight kanji fill the box and a ninth is rejected.
            Dim byteCount As Integer = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stringAddChar)

            If byteCount > maxLength Then
                ' The count treats the typed character as appended at the end of the text,
                ' whatever the caret position.
                e.Handled = True '//入力をキャンセル

                '//これまで入力したもの＋追加の文字のバイト数がmaxLengthを超えている場合、
                '//超えていない長さ（maxLengthを超えなくなる長さ）まで、文字を切り落とし、
                'そのバイト数が指定バイトを越えないものが見つかるまで,ループする。
                Dim backString As String = ""
                ' Drops characters from the end until the text fits. For example, 15 bytes plus a
                ' 2-byte kanji gives 17, so the kanji is dropped and the 15-byte text is written
                ' back.
                For i As Integer = stringAddChar.Length To 1 Step -1
                    backString = stringAddChar.Substring(0, i)
                    If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(backString) <= maxLength Then
                        commentTextBox.Text = backString
                        Exit For
                    End If
                Next
            End If

        End If

    End Sub
End Class
End Namespace
