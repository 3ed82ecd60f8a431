' Edits the properties of one tubing system. The constructor copies the system's name, canvas
' block count, seasonal temperatures, water temperatures, coefficient, elevation, antifreeze
' value, water flow and minimum room dimensions into the dialog's controls, and
' ReflectionInputData later writes the box texts back onto a system object. Key filters limit what
' can be typed. The Validating handler for the six DB, WB and RH boxes range-checks the edited box
' and recomputes the dependent value for that season. Pressing OK runs ErrorCheck, which stops at
' the first bad field, and only then sets DialogResult to OK. Window placement is restored on Load
' and saved on FormClosed through the application configuration.
Imports Belsara.Utilitys
Imports Talvato

Namespace DialogObjects
Friend Class systemPropertyDialog
    Inherits DialogBase

    ''' <summary>
    ''' Holds the system passed to the constructor; it is assigned only after every control has been
    ''' filled and the read-only switch has run.
    ''' </summary>
    Private _system As Belsara.DocumentObjects.TubingSystem

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="root">アプリケーションオブジェクト</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal root As Root, ByVal system As Belsara.DocumentObjects.TubingSystem)
        MyBase.New(root)

        InitializeComponent()
        InitializeForm()

        ' Every numeric box shares textBox_KeyPress, which allows only digits in the RH boxes and
        ' adds '.', '-' and ',' for the rest; the system name box is filtered separately by
        ' systemNameTect_KeyPress through its Handles clause.
        AddHandler Me.dbSummerTextBox.KeyPress, AddressOf textBox_KeyPress
        AddHandler Me.wbSummerTextBox.KeyPress, AddressOf textBox_KeyPress
        AddHandler Me.rhSummerTextBox.KeyPress, AddressOf textBox_KeyPress

        AddHandler Me.dbWinterTextBox.KeyPress, AddressOf textBox_KeyPress
        AddHandler Me.wbWinterTextBox.KeyPress, AddressOf textBox_KeyPress
        AddHandler Me.rhWinterTextBox.KeyPress, AddressOf textBox_KeyPress

        AddHandler Me.waterTempSummerTextBox.KeyPress, AddressOf textBox_KeyPress
        AddHandler Me.waterTempWinterTextBox.KeyPress, AddressOf textBox_KeyPress

        AddHandler Me.coefForEquivLengthTextBox.KeyPress, AddressOf textBox_KeyPress
        AddHandler Me.elevationTextBox.KeyPress, AddressOf textBox_KeyPress
        AddHandler Me.antiFreezeSolutionTextBox.KeyPress, AddressOf textBox_KeyPress
        AddHandler Me.waterAndFlowTextBox.KeyPress, AddressOf textBox_KeyPress

        AddHandler Me.roomDimensionLengthTextBox.KeyPress, AddressOf textBox_KeyPress
        AddHandler Me.roomDimensionWidthTextBox.KeyPress, AddressOf textBox_KeyPress
        AddHandler Me.roomDimensionHeightTextBox.KeyPress, AddressOf textBox_KeyPress

        AddHandler Me.bottomRoomDimensionLengthTextBox.KeyPress, AddressOf textBox_KeyPress
        AddHandler Me.bottomRoomDimensionWidthTextBox.KeyPress, AddressOf textBox_KeyPress
        AddHandler Me.bottomRoomDimensionHeightTextBox.KeyPress, AddressOf textBox_KeyPress

        ' Runs once all controls exist and before any of them is filled with system values.
        root.TextManager.InitializeWindow(Me)

        Me.systemNameTextBox.Text = system.Text

        ' NumericUpDown.Value throws if CanvasBlockCount lies outside the control's Minimum and
        ' Maximum, so the designer range must cover every stored count.
        Me.blockSizeNumericUpDown.Value = system.CanvasBlockCount

        ' Temperatures, the coefficient, elevation, antifreeze and room sizes show one decimal,
        ' while RH, water temperatures and water flow use the whole-number format "0", so a stored
        ' RH of 45.6 appears as 46.
        Me.dbSummerTextBox.Text = system.Temperature.DB.Summer.ToString("0.0")
        Me.dbWinterTextBox.Text = system.Temperature.DB.Winter.ToString("0.0")

        Me.wbSummerTextBox.Text = system.Temperature.WB.Summer.ToString("0.0")
        Me.wbWinterTextBox.Text = system.Temperature.WB.Winter.ToString("0.0")

        Me.rhSummerTextBox.Text = system.Temperature.RH.Summer.ToString("0")
        Me.rhWinterTextBox.Text = system.Temperature.RH.Winter.ToString("0")

        Me.waterTempSummerTextBox.Text = system.WaterTemp.Summer.ToString("0")
        Me.waterTempWinterTextBox.Text = system.WaterTemp.Winter.ToString("0")

        Me.coefForEquivLengthTextBox.Text = system.MeasureCoefficient.ToString("0.0")
        Me.elevationTextBox.Text = system.Elevation.ToString("0.0")

        Me.antiFreezeSolutionTextBox.Text = system.AntiFreezeSolution.ToString("0.0")

        Me.roomDimensionLengthTextBox.Text = system.MinRoomDimensionLength.ToString("0.0")
        Me.roomDimensionWidthTextBox.Text = system.MinRoomDimensionWidth.ToString("0.0")
        Me.roomDimensionHeightTextBox.Text = system.MinRoomDimensionHeight.ToString("0.0")

        Me.waterAndFlowTextBox.Text = system.WaterFlow.ToString("0")

        root.SetHelpTopic(Me, HelpTopicIDs.系統図の設定_系統のプロパティ)

        ' Starting from Cancel means that closing through the Cancel button, the title bar or any
        ' other path reports Cancel; only okButton_Click switches it to OK.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel


        ' The lowest-basement room sizes are filled here, before the read-only switch below, so
        ' they are disabled together with every other box when the system is read-only.
        bottomRoomDimensionWidthTextBox.Text = system.MinBottomFloorRoomDimensionWidth.ToString("0.0")
        bottomRoomDimensionLengthTextBox.Text = system.MinBottomFloorRoomDimensionLength.ToString("0.0")
        bottomRoomDimensionHeightTextBox.Text = system.MinBottomFloorRoomDimensionHeight.ToString("0.0")

        '生成の場合システムの状態によってダイアログの入力項目を切り替える
        refrectionTubingSystemProtect(system.IsReadOnly, Me.Controls)

        _system = system

    End Sub

    ''' <summary>
    ''' 入力されたデータを反映する
    ''' </summary>
    ''' <param name="system">TubingSystemオブジェクト</param>
    ''' <remarks></remarks>
    Public Sub ReflectionInputData(ByVal system As Belsara.DocumentObjects.TubingSystem)
        ' Copies each box's text straight onto the given system with no checks of its own; the
        ' range and decimal rules exist only in ErrorCheck, which runs when OK is pressed.
        system.Text = Me.systemNameTextBox.Text

        ' NumericUpDown.Value is a Decimal and is converted to CanvasBlockCount's type on
        ' assignment.
        system.CanvasBlockCount = Me.blockSizeNumericUpDown.Value

        ' Box texts are assigned directly, so Visual Basic's implicit conversion applies; what
        ' gets stored is the text as NumberCheck normalized it or as the Validating handler
        ' reformatted it.
        system.Temperature.DB.Summer = Me.dbSummerTextBox.Text
        system.Temperature.DB.Winter = Me.dbWinterTextBox.Text
        system.Temperature.WB.Summer = Me.wbSummerTextBox.Text
        system.Temperature.WB.Winter = Me.wbWinterTextBox.Text
        system.Temperature.RH.Summer = Me.rhSummerTextBox.Text
        system.Temperature.RH.Winter = Me.rhWinterTextBox.Text
        system.WaterTemp.Summer = Me.waterTempSummerTextBox.Text
        system.WaterTemp.Winter = Me.waterTempWinterTextBox.Text
        system.MeasureCoefficient = Me.coefForEquivLengthTextBox.Text
        system.Elevation = Me.elevationTextBox.Text
        system.AntiFreezeSolution = Me.antiFreezeSolutionTextBox.Text
        system.MinRoomDimensionLength = Me.roomDimensionLengthTextBox.Text
        system.MinRoomDimensionWidth = Me.roomDimensionWidthTextBox.Text
        system.MinRoomDimensionHeight = Me.roomDimensionHeightTextBox.Text

        '地下の最下層階用
        system.MinBottomFloorRoomDimensionLength = Me.bottomRoomDimensionLengthTextBox.Text
        system.MinBottomFloorRoomDimensionWidth = Me.bottomRoomDimensionWidthTextBox.Text
        system.MinBottomFloorRoomDimensionHeight = Me.bottomRoomDimensionHeightTextBox.Text

        system.WaterFlow = Me.waterAndFlowTextBox.Text
    End Sub

    ''' <summary>
    ''' キャンセルボタンがクリックされた時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancel_Button.Click
        ' Closes without touching DialogResult, so the Cancel value set in the constructor stands.
        Me.Close()
    End Sub

    ''' <summary>
    ''' OKボタンがクリックされた時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okButton.Click
        'エラーチェック
        If ErrorCheck() = False Then Return
        ' Reached only when ErrorCheck returns True; on failure the dialog stays open with focus
        ' on the offending box and DialogResult still Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' ダイアログが閉じられた直後の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub systemPropertyDialog_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Saves the window bounds on every close, whether it was confirmed or cancelled.
        _root.AppConfig.SetFormBounds(Me)
    End Sub

    ''' <summary>
    ''' 各テキストボックスに入力された値をチェックする
    ''' </summary>
    ''' <returns>入力値が正しい場合はTrue、それ以外の場合にはFalseを返して
    ''' 呼び出し元に値をチェックする機能を提供する</returns>
    ''' <remarks></remarks>
    Private Function ErrorCheck() As Boolean
        ' Checks run in a fixed order and stop at the first failure, which focuses that box and
        ' shows a message, so the user fixes one field per OK press. The water temperatures and
        ' the coefficient are only range-checked here, using texts from the text manager; the
        ' remaining fields go through NumberCheck, which also limits decimals and rewrites the
        ' box.
        Dim msg As String
        Dim number As Double

        ' Each limit is looked up in FixedDatas.LimitValues by key and converted to Double; a
        ' value equal to either limit passes, because only strictly lower or strictly higher
        ' values fail.
        number = ConvertValue.ToDouble(Me.waterTempSummerTextBox.Text)
        If number < ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.入口水温_夏季の下限)) _
        Or number > ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.入口水温_夏季の上限)) Then
            Me.waterTempSummerTextBox.Focus()
            msg = _root.TextManager.GetText(11903)
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        number = ConvertValue.ToDouble(Me.waterTempWinterTextBox.Text)
        If number < ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.入口水温_冬季の下限)) _
        Or number > ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.入口水温_冬季の上限)) Then
            Me.waterTempWinterTextBox.Focus()
            msg = _root.TextManager.GetText(11904)
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        Dim checkValue As Double
        checkValue = ConvertValue.ToDouble(Me.coefForEquivLengthTextBox.Text)
        If checkValue < ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.相当長計算のための係数の下限)) _
        Or checkValue > ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.相当長計算のための係数の上限)) Then
            Me.coefForEquivLengthTextBox.Focus()
            msg = _root.TextManager.GetText(11907)
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' The digits argument is the number of decimals allowed: one for elevation, antifreeze and
        ' every room dimension, zero for water flow, so a flow of 12.5 is rejected even when it
        ' lies within range.
        If NumberCheck(Me.elevationTextBox, 1, ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.室内外機高低差の下限値)), ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.室内外機高低差の上限値)), "室内外機高低差") = False Then Return False
        If NumberCheck(Me.antiFreezeSolutionTextBox, 1, ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.不凍液濃度の下限値)), ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.不凍液濃度の上限値)), "不凍液濃度") = False Then Return False
        If NumberCheck(Me.waterAndFlowTextBox, 0, ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.水量の下限値)), ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.水量の上限値)), "水量") = False Then Return False

        ' Length, width and height are checked first for ordinary rooms and then again for the
        ' lowest basement floor, and each check has its own pair of limit keys.
        If NumberCheck(Me.roomDimensionLengthTextBox, 1, ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.最小室寸法_地下の最下層階以外の居室_縦の下限値)), ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.最小室寸法_地下の最下層階以外の居室_縦の上限値)), "最小室寸法 - 地下の最下層階以外の居室の縦") = False Then Return False
        If NumberCheck(Me.roomDimensionWidthTextBox, 1, ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.最小室寸法_地下の最下層階以外の居室_横の下限値)), ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.最小室寸法_地下の最下層階以外の居室_横の上限値)), "最小室寸法 - 地下の最下層階以外の居室の横") = False Then Return False
        If NumberCheck(Me.roomDimensionHeightTextBox, 1, ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.最小室寸法_地下の最下層階以外の居室_高さの下限値)), ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.最小室寸法_地下の最下層階以外の居室_高さの上限値)), "最小室寸法 - 地下の最下層階以外の居室の高さ") = False Then Return False

        If NumberCheck(Me.bottomRoomDimensionLengthTextBox, 1, ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.最小室寸法_地下の最下層階の居室_縦の下限値)), ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.最小室寸法_地下の最下層階の居室_縦の上限値)), "最小室寸法 - 地下の最下層階の居室の縦") = False Then Return False
        If NumberCheck(Me.bottomRoomDimensionWidthTextBox, 1, ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.最小室寸法_地下の最下層階の居室_横の下限値)), ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.最小室寸法_地下の最下層階の居室_横の上限値)), "最小室寸法 - 地下の最下層階の居室の横") = False Then Return False
        If NumberCheck(Me.bottomRoomDimensionHeightTextBox, 1, ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.最小室寸法_地下の最下層階の居室_高さの下限値)), ConvertValue.ToDouble(FixedDataObjects.FixedDatas.LimitValues(SpgGlobalModule.LimitValueKeys.最小室寸法_地下の最下層階の居室_高さの上限値)), "最小室寸法 - 地下の最下層階の居室の高さ") = False Then Return False

        ' Every field passed; the boxes checked by NumberCheck now hold their normalized text.
        Return True
    End Function

    ''' <summary>
    ''' 各テキストボックスの入力値が指定された範囲内かどうかをチェックし、テキストボックスの値を「正規化」する
    ''' </summary>
    ''' <param name="text">チェックする値を持つテキストボックスオブジェクト</param>
    ''' <param name="digits">小数点以下の許容桁数</param>
    ''' <param name="lowerLimit">許容値の下限値</param>
    ''' <param name="upperLimit">許容値の上限値</param>
    ''' <param name="objName">メッセージボックスに表示する名称</param>
    ''' <returns>入力値が正しい場合はTrue、それ以外の場合にはFalseを返す</returns>
    ''' <remarks></remarks>
    Private Function NumberCheck(ByVal text As System.Windows.Forms.TextBox, ByVal digits As Integer, ByVal lowerLimit As Double, ByVal upperLimit As Double, ByVal objName As String) As Boolean
        ' Order matters here: empty text is accepted first, then non-numeric text, out-of-range
        ' values and excess decimals are rejected in turn, and only a fully valid value is written
        ' back.
        Dim msg As String
        Dim number As Double
        Dim digitNumber As Integer

        msg = ""
        number = ConvertValue.ToDouble(text.Text)

        If text.Text.Length = 0 Then
            text.Text = number.ToString
            Return True
        End If

        If IsNumeric(text.Text) = False Then
            text.Focus()
            msg = String.Format("{0}の入力値が正しくありません。", objName)
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' Both limits are inclusive.
        If number < lowerLimit Or number > upperLimit Then
            text.Focus()
            msg = String.Format("{0}が範囲外です。", objName)
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' Example with digits 1: an in-range "2.35" gives 2 from SmallNumberDigits, and 2 > 1
        ' rejects it; "2.3" gives 1 and passes, and then Double.ToString rewrites input such as
        ' "02.50" as "2.5".
        digitNumber = SmallNumberDigits(number)
        If digitNumber > digits Then
            text.Focus()
            msg = String.Format("{0}の小数点以下の桁数が正しくありません。", objName)
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        '入力された数値を設定
        text.Text = number.ToString
        Return True
    End Function

    ''' <summary>
    ''' 小数点以下の桁数を求める
    ''' </summary>
    ''' <param name="val"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SmallNumberDigits(ByVal val As Double) As Integer
        ' Counts the characters after the "." in the value's default ToString text: 2.35 gives
        ' "2.35", length 4, dot at 1, so the substring from 2 has length 2. When the text has no
        ' ".", for instance a whole number such as 3, it returns 0.
        Dim len As Integer
        Dim index As Integer

        len = val.ToString.Length
        index = val.ToString.IndexOf(".")

        If index = -1 Then
            Return 0
        End If

        ' Moves past the dot; if nothing follows it, the count is 0.
        index = index + 1
        If len = index Then
            Return 0
        Else
            Return val.ToString.Substring(index, len - index).Length
        End If
    End Function

    ''' <summary>
    ''' 各テキストボックスに入力された値をチェックする
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OnTemperatureValidating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dbSummerTextBox.Validating, dbWinterTextBox.Validating, wbWinterTextBox.Validating, wbSummerTextBox.Validating, rhSummerTextBox.Validating, rhWinterTextBox.Validating
        ' Runs when one of the six DB, WB or RH boxes loses focus. It range-checks that box, then
        ' recomputes the dependent value of the same season and rewrites all three boxes of that
        ' season.
        Dim max As Double
        Dim min As Double
        Dim msg As String
        Dim number As Double

        number = ConvertValue.ToDouble(CType(sender, System.Windows.Forms.TextBox).Text)

        Dim txt As System.Windows.Forms.TextBox
        txt = CType(sender, System.Windows.Forms.TextBox)

        '搭載している部品の最大値・最小値を確認する
        Dim maxTemperature As Temperature
        ' The limits come from the document's active system, not from the system passed to the
        ' constructor.
        maxTemperature = _document.ActiveSystem.GetMaxTemperature

        Dim minTemperature As Temperature
        minTemperature = _document.ActiveSystem.GetMinTemperature

        '最高温度の取得（単位はシステム）
        If sender Is Me.dbSummerTextBox Then
            ' Only these six boxes are wired by the Handles clause, so one branch always matches;
            ' otherwise min and max would stay 0.
            min = minTemperature.DB.Summer
            max = maxTemperature.DB.Summer
        ElseIf sender Is Me.dbWinterTextBox Then
            min = minTemperature.DB.Winter
            max = maxTemperature.DB.Winter
        ElseIf sender Is Me.wbSummerTextBox Then
            min = minTemperature.WB.Summer
            max = maxTemperature.WB.Summer
        ElseIf sender Is Me.wbWinterTextBox Then
            min = minTemperature.WB.Winter
            max = maxTemperature.WB.Winter
        ElseIf sender Is Me.rhSummerTextBox Then
            min = minTemperature.RH.Summer
            max = maxTemperature.RH.Summer
        ElseIf sender Is Me.rhWinterTextBox Then
            min = minTemperature.RH.Winter
            max = maxTemperature.RH.Winter
        End If

        '範囲チェック
        If number < min Or number > max Then
            msg = _root.TextManager.GetText(11905)
            Dim errMsg As String
            errMsg = _root.TextManager.GetFormattedText(11906, min.ToString, max.ToString)
            ' The whole text is selected and e.Cancel keeps focus in the box, so the user can
            ' retype at once after the message.
            txt.SelectionStart = 0
            txt.SelectionLength = txt.TextLength
            MessageBox.Show(msg & vbCrLf & errMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            e.Cancel = True
            Return
        End If

        ' Supplies the GetWB and GetRH calculations used below.
        Dim tmp As New Belsara.DocumentObjects.CalcTemperature

        Dim setDb As Double
        Dim setWb As Double
        Dim setRh As Double

        setDb = 0.0
        setWb = 0.0
        setRh = 0.0

        Dim isValue As Boolean

        '単位変換する必要がある
        '単位はシステムに
        isValue = False
        ' Editing any summer box reads all three summer boxes, and editing a winter box reads the
        ' three winter ones, so recalculation always uses the current texts of one season. DB and
        ' WB pass through Localize.GetTemperature, but RH does not.
        If sender Is Me.dbSummerTextBox Or sender Is Me.wbSummerTextBox Or sender Is Me.rhSummerTextBox Then
            setDb = Localize.GetTemperature(ConvertValue.ToDouble(Me.dbSummerTextBox.Text))
            setWb = Localize.GetTemperature(ConvertValue.ToDouble(Me.wbSummerTextBox.Text))
            setRh = ConvertValue.ToDouble(Me.rhSummerTextBox.Text)
            isValue = True
        Else
            setDb = Localize.GetTemperature(ConvertValue.ToDouble(Me.dbWinterTextBox.Text))
            setWb = Localize.GetTemperature(ConvertValue.ToDouble(Me.wbWinterTextBox.Text))
            setRh = ConvertValue.ToDouble(Me.rhWinterTextBox.Text)
        End If

        ' Editing an RH box recomputes WB from DB, WB and RH, but only when the RH text is a
        ' positive integer; an RH of 0 or an empty box leaves WB as read. Editing a DB or WB box
        ' recomputes RH from DB and WB instead.
        If sender Is Me.rhSummerTextBox Or sender Is Me.rhWinterTextBox Then
            With CType(sender, System.Windows.Forms.TextBox)
                If .Text.Length > 0 Then
                    If IsNumeric(.Text) Then
                        If CInt(.Text) > 0 Then
                            setWb = tmp.GetWB(setDb, setWb, setRh)
                        End If
                    End If
                End If
            End With
        Else
            setRh = tmp.GetRH(setDb, setWb)
        End If

        ' The three boxes of the season are rewritten together: temperatures use the format
        ' returned by ConvertFormat("0.0"), and RH is rounded to a whole number, so 54.6 becomes
        ' "55".
        If isValue = True Then
            Me.dbSummerTextBox.Text = setDb.ToString(SpgGlobalModule.ConvertFormat("0.0"))
            Me.wbSummerTextBox.Text = setWb.ToString(SpgGlobalModule.ConvertFormat("0.0"))
            Me.rhSummerTextBox.Text = setRh.ToString("0")
        Else
            Me.dbWinterTextBox.Text = setDb.ToString(SpgGlobalModule.ConvertFormat("0.0"))
            Me.wbWinterTextBox.Text = setWb.ToString(SpgGlobalModule.ConvertFormat("0.0"))
            Me.rhWinterTextBox.Text = setRh.ToString("0")
        End If
    End Sub

    ''' <summary>
    ''' 文字列の長さを2バイト文字を2文字とみなして
    ''' 長さが指定以上の場合、それ以上の文字入力を受け付けない
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub systemNameTect_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles systemNameTextBox.KeyPress
        ' Backspace is let through. Any other key is tested by appending it to the end of the
        ' current text and counting Shift_JIS bytes, in which full-width characters take two bytes
        ' and ASCII characters take one.
        Dim byteCnt As Integer
        Dim addVal As String
        Dim appVal As String

        If e.KeyChar = ChrW(Keys.Back) Then Return

        addVal = Me.systemNameTextBox.Text & e.KeyChar
        byteCnt = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(addVal)
        ' Above 32 bytes the key is suppressed and the text is cut from the end until it fits.
        ' Example: 31 bytes of text plus a two-byte character gives 33, so the loop drops that
        ' last character and writes back the 31-byte text.
        If 32 < byteCnt Then
            e.Handled = True

            appVal = ""
            For i As Integer = addVal.Length To 1 Step -1
                appVal = addVal.Substring(0, i)

                If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(appVal) <= 32 Then
                    Me.systemNameTextBox.Text = appVal
                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' テキストボックス入力制限を行います。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub textBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' The RH boxes accept only digits and Backspace, matching their whole-number display and
        ' the CInt call in the Validating handler; every other box also allows '.', '-' and ','.
        ' The codes of Keys.D0 to Keys.D9 equal those of the characters '0' to '9'.
        If sender Is Me.rhSummerTextBox Or sender Is Me.rhWinterTextBox Then
            If (e.KeyChar < ChrW(Keys.D0) Or e.KeyChar > ChrW(Keys.D9)) And e.KeyChar <> ChrW(Keys.Back) Then
                e.Handled = True
                Exit Sub
            End If
        Else
            If (e.KeyChar < ChrW(Keys.D0) Or e.KeyChar > ChrW(Keys.D9)) And _
            e.KeyChar <> ChrW(Keys.Back) And _
            e.KeyChar <> CChar(".") And _
            e.KeyChar <> CChar("-") And _
            e.KeyChar <> CChar(",") Then
                e.Handled = True
                Exit Sub
            End If
        End If
    End Sub

    Private Sub systemPropertyDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Restores the saved location first, then lets SetFormPosInScreen adjust the form's
        ' position on the screen.
        Me.Location = _root.AppConfig.GetFormLocation(Me)
        _root.AppConfig.SetFormPosInScreen(Me)
    End Sub

    ''' <summary>
    ''' ダイアログのテキストボックスを変更不可にします。
    ''' </summary>
    ''' <param name="targets"></param>
    ''' <remarks></remarks>
    Private Sub refrectionTubingSystemProtect(ByVal isProtect As Boolean, ByVal targets As System.Windows.Forms.Control.ControlCollection)
        ' Walks the control tree recursively, so boxes inside panels or group boxes are reached
        ' too. Only TextBox and NumericUpDown controls change, so the buttons stay usable and a
        ' read-only system can still be viewed and closed; passing False enables them again.
        For Each c As System.Windows.Forms.Control In targets
            If ((TypeOf c Is System.Windows.Forms.TextBox) OrElse TypeOf c Is System.Windows.Forms.NumericUpDown) Then
                c.Enabled = (Not isProtect)
            End If
            If c.HasChildren Then
                refrectionTubingSystemProtect(isProtect, c.Controls)
            End If
        Next
    End Sub

End Class
End Namespace
