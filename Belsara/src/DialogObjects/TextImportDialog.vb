' Imports system, outdoor-unit and indoor-unit settings from up to three comma-separated files in
' a chosen folder into the active document's tubing systems. File names are built from the
' document's subject name plus a text resource. SetEnableState enables only the check boxes whose
' file exists, and enables OK only when at least one checked box has a file. On OK, each checked
' box runs its import function: it copies the document's tubing systems into a working
' TubingSystems collection, writes row values onto the copies by system number and unit position,
' then imports the copies back into the document by key. DB/WB/RH triples pass through
' CompCalcDBWBRH so that the dependent humidity value is recomputed, and a failed import shows its
' own message and stops the remaining ones.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports System.Text
Imports Belsara.DocumentObjects
Imports Belsara.FixedDataObjects
Imports Belsara.Utilitys
Imports Talvato.CalculationObjects
Imports System.Collections.Generic
Imports Talvato.SpgGlobalModule

Namespace DialogObjects
''' <summary>
''' Keeps no import data between calls. Each import function builds its working collection from the
''' active document at the moment it runs, so a later import sees the results of an earlier one.
''' </summary>
Friend Class TextImportDialog
    Inherits Belsara.DialogObjects.DialogBase


#Region " フィールド、定数 "

    Protected Const _extName As String = "csv"

    ''' <summary>
    ''' Shows each file name label's full text as a tooltip. The texts are assigned once in
    ''' SetDatas, because the labels do not change afterwards.
    ''' </summary>
    Protected _fileNameToolTip As New ToolTip()

#End Region

#Region " 列挙体 "

    ''' <summary>
    ''' Zero-based column positions in an indoor-unit CSV row. A row must have at least 16 fields,
    ''' up to the last column, to be applied.
    ''' </summary>
    Public Enum IndoorUnitIndexes As Integer
        系統番号 = 0
        室内機番号 = 1
        室名称 = 2
        図番 = 3
        品番 = 4
        リモコン種類 = 5
        リモコン台数 = 6
        ウィークリータイマー = 7
        リレー中継基板 = 8
        夏季DB = 9
        夏季WB = 10
        夏季RH = 11
        冬季DB = 12
        冬季WB = 13
        冬季RH = 14
        高低差 = 15
    End Enum

    ''' <summary>
    ''' Zero-based column positions in an outdoor-unit CSV row. A row needs at least 6 fields to be
    ''' applied.
    ''' </summary>
    Public Enum OutdoorUnitIndexes As Integer
        系統番号 = 0
        図番 = 1
        品番 = 2
        馬力 = 3
        ボールバルブ = 4
        水量 = 5
    End Enum

    ''' <summary>
    ''' Zero-based column positions in a system CSV row. A row needs at least 18 fields to be
    ''' applied.
    ''' </summary>
    Public Enum SystemIndexes As Integer
        系統番号 = 0
        系統名称 = 1
        容量比 = 2
        夏季DB = 3
        夏季WB = 4
        夏季RH = 5
        冬季DB = 6
        冬季WB = 7
        冬季RH = 8
        夏季水温 = 9
        冬期水温 = 10
        高低差 = 11
        相当長係数 = 12
        不凍液濃度 = 13
        室寸法縦 = 14
        室寸法横 = 15
        室寸法高さ = 16
        水量 = 17
    End Enum

#End Region

#Region " プロパティ "

#End Region

#Region " コンストラクタ "
    Public Sub New(ByVal root As Root)
        ' The controls must exist before SetDatas fills them, so InitializeComponent and the form
        ' and text initialisation run first.
        MyBase.New(root)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化処理を追加します。
        Me.InitializeForm()
        _root.TextManager.InitializeWindow(Me)
        ' Fills the folder and file names, then evaluates which check boxes and the OK button may
        ' be enabled.
        Me.SetDatas()

        root.SetHelpTopic(Me, HelpTopicIDs.インポート)

    End Sub
#End Region


#Region " プロシージャ "


    ''' <summary>
    ''' データをセットする
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub SetDatas()

        ' The import folder starts from the configured text export folder, so files exported there
        ' are found without browsing.
        Me.importLocationTextBox.Text = _root.AppConfig.TextExportFolderPath

        Dim subjectName As String = _root.ActiveDocument.Properties.SubjectName
        ' Each name is subject name, underscore, resource label text and ".csv". For example,
        ' subject "A" and label text "B" give "A_B.csv". Labels 1, 2 and 3 are used for system,
        ' outdoor unit and indoor unit.
        Me.systemFileNameLabel.Text = subjectName & "_" & _root.TextManager.GetText(TextResourceKeys.インポート, _
            TestResourceOffsetKeys.Label, 1) & ".csv"
        Me.outdoorUnitFileNameLabel.Text = subjectName & "_" & _root.TextManager.GetText(TextResourceKeys.インポート, _
            TestResourceOffsetKeys.Label, 2) & ".csv"
        Me.indoorUnitFileNameLabel.Text = subjectName & "_" & _root.TextManager.GetText(TextResourceKeys.インポート, _
            TestResourceOffsetKeys.Label, 3) & ".csv"

        ' A file name label is shown only while its check box is checked. The CheckedChanged
        ' handlers keep this in step afterwards.
        Me.systemFileNameLabel.Visible = Me.systemCheckBox.Checked
        Me.outdoorUnitFileNameLabel.Visible = Me.outdoorUnitCheckBox.Checked
        Me.indoorUnitFileNameLabel.Visible = Me.indoorUnitCheckBox.Checked

        Me._fileNameToolTip.SetToolTip(Me.systemFileNameLabel, Me.systemFileNameLabel.Text)
        Me._fileNameToolTip.SetToolTip(Me.outdoorUnitFileNameLabel, Me.outdoorUnitFileNameLabel.Text)
        Me._fileNameToolTip.SetToolTip(Me.indoorUnitFileNameLabel, Me.indoorUnitFileNameLabel.Text)

        ' 活性状態の設定
        Me.SetEnableState()

    End Sub

    ''' <summary>
    ''' 活性状態の設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub SetEnableState()

        Dim filePath As String = Me.importLocationTextBox.Text
        Dim fileExists As Boolean = False

        ' Adds a backslash so that the file name label texts can be appended directly to form full
        ' paths.
        If (filePath.Substring(filePath.Length) <> "\"c) Then filePath += "\"

        ' Walks every check box in the group box. A box whose file is missing is disabled and
        ' unchecked, and fileExists becomes True only if some checked box has an existing file.
        For Each ctrl As Control In Me.importObjectsGroupBox.Controls
            If (TypeOf ctrl Is CheckBox) Then
                ' チェックボックスの場合

                Dim targetCheckBox As CheckBox = DirectCast(ctrl, CheckBox)
                Dim fullPath As String = filePath

                If (targetCheckBox Is Me.systemCheckBox) Then
                    fullPath &= Me.systemFileNameLabel.Text
                ElseIf (targetCheckBox Is Me.outdoorUnitCheckBox) Then
                    fullPath &= Me.outdoorUnitFileNameLabel.Text
                ElseIf (targetCheckBox Is Me.indoorUnitCheckBox) Then
                    fullPath &= Me.indoorUnitFileNameLabel.Text
                End If

                ' ファイルの存在有無
                If (Me.ExistsFile(fullPath) = True) Then
                    ' ファイルが存在する場合
                    targetCheckBox.Enabled = True

                    ' フラグがｆでチェックがつく場合
                    If (targetCheckBox.Checked = True AndAlso fileExists = False) Then fileExists = True

                Else
                    ' ファイルが存在しない場合
                    targetCheckBox.Enabled = False
                    ' If this changes the value, CheckedChanged fires. Its handler hides the label
                    ' and calls this method again before the loop continues.
                    targetCheckBox.Checked = False
                End If
            End If
        Next

        ' OK is usable only when at least one checked import has its file present. For example,
        ' with only the system box checked and its file missing, OK stays disabled.
        Me.OK_Button.Enabled = fileExists
        Me.fileNameLabel.Visible = fileExists

    End Sub

    ''' <summary>
    ''' ファイルが存在するかを返す
    ''' </summary>
    ''' <remarks></remarks>
    Protected Function ExistsFile(ByVal filePath As String) As Boolean

        Dim ret As Boolean = False

        ' An empty path returns False without touching the file system.
        If (filePath.Length <> 0) Then
            ret = File.Exists(filePath)
        End If

        Return ret

    End Function

    ''' <summary>
    ''' 温度関連計算
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub CompCalcDBWBRH(ByRef db As Double, ByRef wb As Double, ByRef rh As Double, ByVal newDB As Double, ByVal newWB As Double, ByVal newRH As Double)
        ' db, wb and rh hold the current values and receive the results. Because VB writes ByRef
        ' property arguments back after the call, the caller's temperature properties are updated.
        Dim calcTemp As New CalcTemperature

        Dim existsDB As Boolean = False
        Dim existsWB As Boolean = False
        Dim existsRH As Boolean = False

        existsDB = (db <> newDB)
        existsWB = (wb <> newWB)
        existsRH = (rh <> newRH)

        ' If RH changed, with or without DB, WB is recomputed from the new DB, WB and RH. If only
        ' DB and/or WB changed, RH is recomputed from the new DB and WB. For example, current
        ' 27/19.5/50 and new 28/19.5/50 changes only DB, so RH becomes GetRH(28, 19.5) and WB
        ' stays 19.5. If nothing differs, the values are written back unchanged.
        If (existsDB OrElse existsWB OrElse existsRH) Then
            If (existsDB AndAlso existsRH) Then
                newWB = calcTemp.GetWB(newDB, newWB, newRH)
            ElseIf (existsRH) Then
                newWB = calcTemp.GetWB(newDB, newWB, newRH)
            Else
                newRH = calcTemp.GetRH(newDB, newWB)
            End If
        End If

        ' The new values are assigned even when nothing changed, so the caller always ends with
        ' the file's DB and its possibly recomputed WB and RH.
        db = newDB
        wb = newWB
        rh = newRH

    End Sub

    ''' <summary>
    ''' システムのインポート
    ''' </summary>
    ''' <param name="filePath">
    ''' </param>
    ''' <returns>
    ''' インポートに成功した場合はTrue、失敗した場合はFalse
    ''' </returns>
    ''' <remarks></remarks>
    Protected Function ImportSystem(ByVal filePath As String) As Boolean

        Dim errStr As String = ""
        Dim ret As Boolean = False

        ' A missing file shows message 5 and returns False, which makes OK_Button_Click skip the
        ' remaining imports.
        If (Not Me.ExistsFile(filePath)) Then
            errStr = _root.TextManager.GetText(TextResourceKeys.インポート, TestResourceOffsetKeys.Message, 5)
            MessageBox.Show(errStr, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else

            Try

                ' Encoding.Default reads the file in the system's ANSI code page.
                Dim reader As New StreamReader(filePath, Encoding.Default)
                Dim lineList As New List(Of String)
                Dim lineText As String = reader.ReadLine

                ' In VB string comparison an empty line equals Nothing, so reading stops at the
                ' first blank line as well as at end of file.
                While (lineText <> Nothing)
                    lineList.Add(lineText)
                    lineText = reader.ReadLine
                End While

                reader.Close()

                If (lineList.Count > 1) Then lineText = lineList(1)

                ' The rows are written to this parallel collection, and the document's systems
                ' receive them through Import only after the whole file has been parsed.
                Dim importTubingSystems As New TubingSystems(_root.ActiveDocument)

                For Each sourceTubingSystem As TubingSystem In _root.ActiveDocument.TubingSystems
                    Dim importTubingSystem = importTubingSystems.Add(sourceTubingSystem.Key, sourceTubingSystem.Text)
                    importTubingSystem.SdoPage = sourceTubingSystem.SdoPage
                    importTubingSystem.Import(sourceTubingSystem, False, False)
                Next

                Dim lineIndex As Integer = 1

                While (lineText <> Nothing)
                    Dim valueList As String() = Split(lineText, ",")

                    ' Rows with fewer than 18 fields are skipped.
                    If (valueList.Length > TextImportDialog.SystemIndexes.水量) Then
                        ' The system number is the two characters after the first one, so "S03"
                        ' yields "03". A field shorter than three characters makes Substring
                        ' throw, and the whole import fails through the Catch.
                        Dim tubingSystemIndex As Integer = ConvertValue.ToInt(valueList(TextImportDialog.SystemIndexes.系統番号).Substring(1, 2))

                        ' The number is a 1-based position in the collection, so 3 selects
                        ' ItemAt(2). Numbers outside 1..Count skip the row silently.
                        If (1 <= tubingSystemIndex AndAlso tubingSystemIndex <= importTubingSystems.Count) Then
                            Dim targetTubingSystem = importTubingSystems.ItemAt(tubingSystemIndex - 1)

                            targetTubingSystem.Text = valueList(TextImportDialog.SystemIndexes.系統名称)
                            ' Val returns 0 for text that does not start with a number, so an
                            ' empty or non-numeric cell imports as 0.
                            CompCalcDBWBRH(targetTubingSystem.Temperature.DB.Summer, targetTubingSystem.Temperature.WB.Summer, targetTubingSystem.Temperature.RH.Summer, Val(valueList(TextImportDialog.SystemIndexes.夏季DB)), Val(valueList(TextImportDialog.SystemIndexes.夏季WB)), Val(valueList(TextImportDialog.SystemIndexes.夏季RH)))
                            CompCalcDBWBRH(targetTubingSystem.Temperature.DB.Winter, targetTubingSystem.Temperature.WB.Winter, targetTubingSystem.Temperature.RH.Winter, Val(valueList(TextImportDialog.SystemIndexes.冬季DB)), Val(valueList(TextImportDialog.SystemIndexes.冬季WB)), Val(valueList(TextImportDialog.SystemIndexes.冬季RH)))
                            targetTubingSystem.WaterTemp.Summer = Val(valueList(TextImportDialog.SystemIndexes.夏季水温))
                            targetTubingSystem.WaterTemp.Winter = Val(valueList(TextImportDialog.SystemIndexes.冬期水温))
                            targetTubingSystem.Elevation = Val(valueList(TextImportDialog.SystemIndexes.高低差))
                            targetTubingSystem.MeasureCoefficient = Val(valueList(TextImportDialog.SystemIndexes.相当長係数))
                            targetTubingSystem.AntiFreezeSolution = Val(valueList(TextImportDialog.SystemIndexes.不凍液濃度))
                            targetTubingSystem.MinRoomDimensionLength = Val(valueList(TextImportDialog.SystemIndexes.室寸法縦))
                            targetTubingSystem.MinRoomDimensionWidth = Val(valueList(TextImportDialog.SystemIndexes.室寸法横))
                            targetTubingSystem.MinRoomDimensionHeight = Val(valueList(TextImportDialog.SystemIndexes.室寸法高さ))
                            targetTubingSystem.WaterFlow = Val(valueList(TextImportDialog.SystemIndexes.水量))
                        End If
                    End If

                    lineIndex += 1
                    ' Moves to the next stored line, or to Nothing after the last line, which ends
                    ' the loop.
                    lineText = If(lineIndex < lineList.Count, lineList(lineIndex), Nothing)
                End While

                For Each documentTubingSystem As TubingSystem In _root.ActiveDocument.TubingSystems
                    ' Each document system takes back its matching copy by key. The tab caption is
                    ' refreshed because the system name may have been replaced from the file.
                    documentTubingSystem.Import(importTubingSystems(documentTubingSystem.Key), True, False)
                    documentTubingSystem.TabPage.Text = documentTubingSystem.Text
                Next

                ret = True

            Catch ex As Exception
                ' Any exception during reading or parsing shows message 1 and leaves ret False.
                errStr = _root.TextManager.GetText(TextResourceKeys.インポート, TestResourceOffsetKeys.Message, 1)
                MessageBox.Show(errStr, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If

        Return ret

    End Function

    ''' <summary>
    ''' 室外機のインポート
    ''' </summary>
    ''' <param name="filePath">
    ''' </param>
    ''' <returns>
    ''' インポートに成功した場合はTrue、失敗した場合はFalse
    ''' </returns>
    ''' <remarks></remarks>
    Protected Function ImportOutdoorUnit(ByVal filePath As String) As Boolean

        Dim errStr As String = ""
        Dim ret As Boolean = False

        If (Not Me.ExistsFile(filePath)) Then
            errStr = _root.TextManager.GetText(TextResourceKeys.インポート, TestResourceOffsetKeys.Message, 5)
            MessageBox.Show(errStr, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else

            ' Declared outside the Try so that the Catch can close the stream if an exception
            ' occurs.
            Dim reader As StreamReader = Nothing
            Try

                reader = New StreamReader(filePath, Encoding.Default)

                '次の行を読み込む
                Dim lineText As String
                ' Rows are read straight from the stream here, so the loop starts with the file's
                ' first line.
                lineText = reader.ReadLine
                Dim lineList As New List(Of String)

                If (lineList.Count > 1) Then lineText = lineList.Item(1)

                Dim importTubingSystems As New TubingSystems(_root.ActiveDocument)
                Dim targetTubingSystem As TubingSystem = Nothing
                Dim beforeTubingSystemIndex As Integer = 0
                Dim outdoorUnitIndex As Integer = 0

                For Each sourceTubingSystem As TubingSystem In _root.ActiveDocument.TubingSystems
                    Dim importTubingSystem = importTubingSystems.Add(sourceTubingSystem.Key, sourceTubingSystem.Text)
                    importTubingSystem.SdoPage = sourceTubingSystem.SdoPage
                    importTubingSystem.Import(sourceTubingSystem, False, False)
                Next

                ' Rows for one system are matched to its outdoor units by order. A row with the
                ' same system number as the previous accepted row advances the unit position, and
                ' a different number restarts it at 0. For example, system numbers 1, 1, 2, 1
                ' address units 1:0, 1:1, 2:0 and 1:0.
                While (lineText <> Nothing)
                    Dim valueList As String() = Split(lineText, ",")

                    ' Rows with fewer than 6 fields are skipped.
                    If (valueList.Length > TextImportDialog.OutdoorUnitIndexes.水量) Then
                        Dim tubingSystemIndex As Integer = ConvertValue.ToInt(valueList(TextImportDialog.OutdoorUnitIndexes.系統番号).Substring(1, 2))

                        If (1 <= tubingSystemIndex AndAlso tubingSystemIndex <= importTubingSystems.Count) Then
                            If (tubingSystemIndex <> beforeTubingSystemIndex) Then
                                ' 系統番号が異なる場合

                                ' 対象系統を変更
                                targetTubingSystem = importTubingSystems.ItemAt(tubingSystemIndex - 1)
                                beforeTubingSystemIndex = tubingSystemIndex

                                ' 室外機の番号を初期化
                                outdoorUnitIndex = 0
                            Else
                                ' 系統番号が等しい場合
                                ' 室外機の連番を増やす
                                outdoorUnitIndex += 1
                            End If

                            ' A position past the system's last outdoor unit is ignored. Positions
                            ' are never negative because the counter only starts at 0 and
                            ' increases.
                            If (0 <= outdoorUnitIndex AndAlso outdoorUnitIndex <= targetTubingSystem.OutdoorUnits.Count - 1) Then
                                Dim targetOutdoorUnit As OutdoorUnit = targetTubingSystem.OutdoorUnits.ItemAt(outdoorUnitIndex)

                                ' A row is applied only when its model name equals the unit's
                                ' model name. A mismatched row still uses up a position, so the
                                ' following row moves to the next unit.
                                If (targetOutdoorUnit.Master.ModelName = valueList(OutdoorUnitIndexes.品番)) Then
                                    targetOutdoorUnit.DrawingNumber = valueList(OutdoorUnitIndexes.図番)
                                    ' Case-insensitive: "TRUE" or "True" sets the flag, and any
                                    ' other text clears it.
                                    targetOutdoorUnit.Ballvalve = valueList(OutdoorUnitIndexes.ボールバルブ).ToLower = "true"
                                    targetOutdoorUnit.WaterFlow = Val(valueList(OutdoorUnitIndexes.水量))
                                End If
                            End If
                        End If
                    End If

                    '次の行を読み込む
                    lineText = reader.ReadLine
                End While

                ' The stream is closed before the document is updated, because reading has
                ' finished.
                reader.Close()

                For Each documentTubingSystem As TubingSystem In _root.ActiveDocument.TubingSystems
                    documentTubingSystem.Import(importTubingSystems(documentTubingSystem.Key), True, False)
                    documentTubingSystem.TabPage.Text = documentTubingSystem.Text
                Next

                ret = True

            Catch ex As Exception
                If (reader IsNot Nothing) Then reader.Close()
                ' Message 2 reports an outdoor-unit failure, and ret stays False.
                errStr = _root.TextManager.GetText(TextResourceKeys.インポート, TestResourceOffsetKeys.Message, 2)
                MessageBox.Show(errStr, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If

        Return ret

    End Function

    ''' <summary>
    ''' 室内機のインポート
    ''' </summary>
    ''' <param name="filePath">
    ''' </param>
    ''' <returns>
    ''' インポートに成功した場合はTrue、失敗した場合はFalse
    ''' </returns>
    ''' <remarks></remarks>
    Protected Function ImportIndoorUnit(ByVal filePath As String) As Boolean

        Dim errStr As String = ""
        Dim ret As Boolean = False

        If (Not Me.ExistsFile(filePath)) Then
            errStr = _root.TextManager.GetText(TextResourceKeys.インポート, TestResourceOffsetKeys.Message, 5)
            MessageBox.Show(errStr, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else

            Try

                Dim reader As New StreamReader(filePath, Encoding.Default)

                '次の行を読み込む
                Dim lineText As String
                Dim lineList As New List(Of String)
                lineText = reader.ReadLine

                '読み込んだものが無くなるまで繰り返す
                While (lineText <> Nothing)
                    lineList.Add(lineText)

                    '次の行を読み込む
                    lineText = reader.ReadLine
                End While

                reader.Close()

                If (lineList.Count > 1) Then lineText = lineList(1)

                Dim importTubingSystems As New TubingSystems(_root.ActiveDocument)
                Dim targetTubingSystem As TubingSystem = Nothing
                Dim beforeTubingSystemIndex As Integer = 0
                Dim indoorUnitIndex As Integer = 0

                For Each sourceTubingSystem As TubingSystem In _root.ActiveDocument.TubingSystems
                    Dim importTubingSystem = importTubingSystems.Add(sourceTubingSystem.Key, sourceTubingSystem.Text)
                    importTubingSystem.SdoPage = sourceTubingSystem.SdoPage
                    importTubingSystem.Import(sourceTubingSystem, False, False)
                Next

                Dim lineIndex As Integer = 1

                ' Indoor units are addressed the same way as outdoor units. Consecutive rows with
                ' the same system number step through that system's indoor units, and a change of
                ' system number restarts at position 0.
                While (lineText <> Nothing)
                    Dim valueList As String() = Split(lineText, ",")

                    ' Rows with fewer than 16 fields are skipped.
                    If (valueList.Length > TextImportDialog.IndoorUnitIndexes.高低差) Then
                        Dim tubingSystemIndex As Integer = ConvertValue.ToInt(valueList(TextImportDialog.IndoorUnitIndexes.系統番号).Substring(1, 2))

                        If (1 <= tubingSystemIndex AndAlso tubingSystemIndex <= importTubingSystems.Count) Then
                            If (tubingSystemIndex <> beforeTubingSystemIndex) Then
                                ' 系統番号が異なる場合

                                ' 対象系統を変更
                                targetTubingSystem = importTubingSystems.ItemAt(tubingSystemIndex - 1)
                                beforeTubingSystemIndex = tubingSystemIndex

                                ' 室内機の番号を初期化
                                indoorUnitIndex = 0
                            Else
                                ' 系統番号が等しい場合
                                ' 室内機の連番を増やす
                                indoorUnitIndex += 1
                            End If

                            ' Positions beyond the system's indoor unit count are skipped.
                            If (0 <= indoorUnitIndex AndAlso indoorUnitIndex <= targetTubingSystem.IndoorUnits.Count - 1) Then
                                Dim targetIndoorUnit As IndoorUnit = targetTubingSystem.IndoorUnits.ItemAt(indoorUnitIndex)

                                ' Only a row whose model name matches the unit at that position
                                ' updates it. A mismatched row still advances the position.
                                If (targetIndoorUnit.Master.ModelName = valueList(TextImportDialog.IndoorUnitIndexes.品番)) Then
                                    targetIndoorUnit.Order = ConvertValue.ToInt(valueList(TextImportDialog.IndoorUnitIndexes.室内機番号))
                                    targetIndoorUnit.RoomName = valueList(TextImportDialog.IndoorUnitIndexes.室名称)
                                    targetIndoorUnit.DrawingNumber = valueList(TextImportDialog.IndoorUnitIndexes.図番)

                                    ' The remote controller text is compared with each fixed entry
                                    ' in turn, and the first match sets the key at the same
                                    ' position. If nothing matches, the unit keeps its existing
                                    ' key.
                                    For rcIndex As Integer = 0 To FixedDatas.RemoteControllers.Count - 1
                                        If (valueList(TextImportDialog.IndoorUnitIndexes.リモコン種類) = FixedDatas.RemoteControllers(rcIndex)) Then
                                            targetIndoorUnit.RemoteControllerKey = CType(FixedDatas.RemoteControllers.Keys(rcIndex), RemoteControllerKeys)
                                            Exit For
                                        End If
                                    Next

                                    targetIndoorUnit.RemoteControllerCount = ConvertValue.ToInt(valueList(TextImportDialog.IndoorUnitIndexes.リモコン台数))
                                    ' Both flags are set only by the text "true", in any letter
                                    ' case.
                                    targetIndoorUnit.Timer = valueList(TextImportDialog.IndoorUnitIndexes.ウィークリータイマー).ToLower = "true"
                                    targetIndoorUnit.RelayBoard = valueList(TextImportDialog.IndoorUnitIndexes.リレー中継基板).ToLower = "true"

                                    ' The summer and winter triples each go through
                                    ' CompCalcDBWBRH, so the dependent WB or RH is recomputed from
                                    ' the imported values.
                                    CompCalcDBWBRH(targetIndoorUnit.Temperature.DB.Summer, targetIndoorUnit.Temperature.WB.Summer, targetIndoorUnit.Temperature.RH.Summer, Val(valueList(TextImportDialog.IndoorUnitIndexes.夏季DB)), Val(valueList(TextImportDialog.IndoorUnitIndexes.夏季WB)), Val(valueList(TextImportDialog.IndoorUnitIndexes.夏季RH)))
                                    CompCalcDBWBRH(targetIndoorUnit.Temperature.DB.Winter, targetIndoorUnit.Temperature.WB.Winter, targetIndoorUnit.Temperature.RH.Winter, Val(valueList(TextImportDialog.IndoorUnitIndexes.冬季DB)), Val(valueList(TextImportDialog.IndoorUnitIndexes.冬季WB)), Val(valueList(TextImportDialog.IndoorUnitIndexes.冬季RH)))
                                    targetIndoorUnit.Elevation = Val(valueList(TextImportDialog.IndoorUnitIndexes.高低差))
                                End If
                            End If
                        End If
                    End If

                    '次の行を読み込む
                    lineIndex += 1
                    lineText = If(lineIndex < lineList.Count, lineList(lineIndex), Nothing)
                End While

                For Each documentTubingSystem As TubingSystem In _root.ActiveDocument.TubingSystems
                    documentTubingSystem.Import(importTubingSystems(documentTubingSystem.Key), True, False)
                    documentTubingSystem.TabPage.Text = documentTubingSystem.Text
                Next

                ret = True

            Catch ex As Exception
                ' Message 3 reports an indoor-unit failure.
                errStr = _root.TextManager.GetText(TextResourceKeys.インポート, TestResourceOffsetKeys.Message, 3)
                MessageBox.Show(errStr, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If

        Return ret

    End Function


#End Region

#Region " イベント "

    ''' <summary>
    ''' インポートボタンのクリックイベント処理
    ''' カスタム属性（"Tag"）のリソースキー：29520
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントデータを格納している EventArgs</param>
    ''' <remarks></remarks>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        Dim errStr As String
        Dim filePath As String = Me.importLocationTextBox.Text
        Dim result As Boolean = True

        ' Adds the same separator as SetEnableState, so the full paths match the ones that were
        ' checked for existence.
        If (filePath.Substring(filePath.Length) <> "\"c) Then filePath += "\"


        ' Imports run in the order the check boxes appear in the group box's Controls collection.
        ' Each one starts from the document state the previous import left behind.
        For Each ctrl As Control In Me.importObjectsGroupBox.Controls
            If (TypeOf ctrl Is CheckBox) Then
                ' チェックボックスの場合

                Dim objectCheckBox As CheckBox = DirectCast(ctrl, CheckBox)

                If (objectCheckBox.Checked) Then
                    Dim fullPath As String = filePath

                    If (objectCheckBox Is Me.systemCheckBox) Then
                        ' システムのチェックボックスの場合
                        fullPath &= Me.systemFileNameLabel.Text
                        result = Me.ImportSystem(fullPath)
                    ElseIf (objectCheckBox Is Me.outdoorUnitCheckBox) Then
                        ' 室外機のチェックボックスの場合
                        fullPath &= Me.outdoorUnitFileNameLabel.Text
                        result = Me.ImportOutdoorUnit(fullPath)
                    ElseIf (objectCheckBox Is Me.indoorUnitCheckBox) Then
                        ' 室内機のチェックボックスの場合
                        fullPath &= Me.indoorUnitFileNameLabel.Text
                        result = Me.ImportIndoorUnit(fullPath)
                    End If

                    ' The first failing import stops the rest. That import has already shown its
                    ' own message, so no success message follows.
                    If (result = False) Then Exit For

                End If
            End If
        Next

        ' result stays True only if every checked import succeeded.
        If (result) Then
            ' インポートに成功した場合
            errStr = _root.TextManager.GetText(TextResourceKeys.インポート, TestResourceOffsetKeys.Message, 4)
            MessageBox.Show(errStr, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        ' The dialog closes with OK even after a failed import.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' 閉じるボタンのクリックイベント処理
    ''' カスタム属性（"Tag"）のリソースキー：29522
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントデータを格納している EventArgs</param>
    ''' <remarks></remarks>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Closes without importing. The document is untouched because imports run only from OK.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' 全て選択するボタンのクリックイベント処理
    ''' カスタム属性（"Tag"）のリソースキー：29521
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントデータを格納している EventArgs</param>
    ''' <remarks></remarks>
    Private Sub selectAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles selectAllButton.Click
        ' Only enabled and visible boxes are checked, so boxes whose file is missing stay
        ' unchecked. Each change also raises CheckedChanged, which shows the label and
        ' re-evaluates state.
        For Each ctrl As Control In Me.importObjectsGroupBox.Controls
            If (TypeOf ctrl Is CheckBox AndAlso ctrl.Enabled) Then
                Dim tmpCheckBox As CheckBox = DirectCast(ctrl, CheckBox)
                If (tmpCheckBox.Visible) Then tmpCheckBox.Checked = True
            End If
        Next

        ' Re-evaluates once more after all boxes are set, so the OK button reflects the final
        ' selection.
        Me.SetEnableState()

    End Sub

    ''' <summary>
    ''' インポート位置の参照ボタンのクリックイベント処理
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントデータを格納している EventArgs</param>
    ''' <remarks></remarks>
    Private Sub importLocationRefButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles importLocationRefButton.Click
        Dim browserDialog As FolderBrowserDialog = New FolderBrowserDialog

        '上部に表示する説明テキストを指定する
        browserDialog.Description = _root.TextManager.GetText(TextResourceKeys.インポート, TestResourceOffsetKeys.Message, 6)
        '最初に選択するフォルダを指定する
        browserDialog.SelectedPath = Me.importLocationTextBox.Text

        ' The folder and enable state change only when the user confirms. Cancelling keeps the
        ' previous folder.
        If (browserDialog.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            Me.importLocationTextBox.Text = browserDialog.SelectedPath
            Me.SetEnableState()
        End If

        'リソースを解放する
        browserDialog.Dispose()

    End Sub

    ''' <summary>
    ''' システムのチェック変更イベント
    ''' カスタム属性（"Tag"）のリソースキー
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントデータを格納している EventArgs</param>
    ''' <remarks></remarks>
    Private Sub systemCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles systemCheckBox.CheckedChanged
        ' Showing the label and re-running SetEnableState keeps OK enabled only while a checked
        ' file exists. SetEnableState may uncheck this box again if its file is missing.
        Me.systemFileNameLabel.Visible = Me.systemCheckBox.Checked

        ' 活性状態の設定
        Me.SetEnableState()

    End Sub

    ''' <summary>
    ''' 室外機のチェック変更イベント
    ''' カスタム属性（"Tag"）のリソースキー
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントデータを格納している EventArgs</param>
    ''' <remarks></remarks>
    Private Sub outdoorUnitCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outdoorUnitCheckBox.CheckedChanged
        ' Same as the system box: show or hide the outdoor-unit file name, then re-evaluate which
        ' imports are possible.
        Me.outdoorUnitFileNameLabel.Visible = Me.outdoorUnitCheckBox.Checked

        ' 活性状態の設定
        Me.SetEnableState()
    End Sub

    ''' <summary>
    ''' 室内機のチェック変更イベント
    ''' カスタム属性（"Tag"）のリソースキー
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントデータを格納している EventArgs</param>
    ''' <remarks></remarks>
    Private Sub indoorUnitCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles indoorUnitCheckBox.CheckedChanged
        ' Same as the other boxes: show or hide the indoor-unit file name, then re-evaluate OK and
        ' the check boxes.
        Me.indoorUnitFileNameLabel.Visible = Me.indoorUnitCheckBox.Checked

        ' 活性状態の設定
        Me.SetEnableState()
    End Sub

#End Region

End Class
End Namespace
