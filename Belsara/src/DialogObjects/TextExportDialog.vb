' Collects settings for writing the active document's data to CSV files, then runs the export. On
' construction the dialog loads the saved output folder and builds one file name per export kind
' from the document's subject name and a localized label. Each name label is shown only while its
' checkbox is checked. Every checkbox change and the select-all button end in SetEnableState,
' which enables the export button only when some checkbox in the group is checked. On export, each
' checked box picks an exporter object and passes it the folder path joined with that box's label
' text; the loop stops at the first failed export, and one success or failure message follows.
Imports Belsara.DrawingObjects
Imports Belsara.TextExportObjects
Imports System.ComponentModel

Namespace DialogObjects
''' <summary>
''' テキスト出力時の設定を決定するダイアログ
''' </summary>
''' <remarks></remarks>
Friend Class TextExportDialog
    Inherits DialogBase

    Protected Const _extName As String = "csv"

    ''' <summary>
    ''' One tooltip object serves all six file-name labels, so a long name can be read in full on
    ''' hover; SetDatas registers each label's current text with it.
    ''' </summary>
    Protected _fileNameToolTip As New ToolTip

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="root"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal root As Root)
        MyBase.New(root)

        '初期化
        Me.InitializeComponent()
        Me.InitializeForm()
        ' Called after InitializeComponent, which creates the controls of the form.
        _root.TextManager.InitializeWindow(Me)

        'データの反映
        SetDatas()

        'ヘルプトピックID
        root.SetHelpTopic(Me, HelpTopicIDs.エクスポート_テキスト)
    End Sub

    ''' <summary>
    ''' 設定データの反映
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub SetDatas()
        ' The OK handler reads this box again at click time, so a path typed in or picked with the
        ' browse button replaces this saved value for the export.
        Me.exportLocationTextBox.Text = _root.AppConfig.TextExportFolderPath

        ' Each label's Text is the actual file name written later. For example, subject "Bldg" and
        ' label text "System" give "Bldg_System.csv", and an empty subject gives "_System.csv".
        Dim subjectName As String = _root.ActiveDocument.Properties.SubjectName
        '各出力ファイル名の設定
        Me.systemFileNameLabel.Text = subjectName & "_" & _root.TextManager.GetText(TextResourceKeys.エクスポート, TestResourceOffsetKeys.Label, 1) & ".csv" '"System.csv"
        Me.outdoorUnitFileNameLabel.Text = subjectName & "_" & _root.TextManager.GetText(TextResourceKeys.エクスポート, TestResourceOffsetKeys.Label, 2) & ".csv" '"OutdoorUnit.csv"
        Me.indoorUnitFileNameLabel.Text = subjectName & "_" & _root.TextManager.GetText(TextResourceKeys.エクスポート, TestResourceOffsetKeys.Label, 3) & ".csv" '"IndoorUnit.csv"
        Me.totalTableFileNameLabel.Text = subjectName & "_" & _root.TextManager.GetText(TextResourceKeys.エクスポート, TestResourceOffsetKeys.Label, 4) & ".csv" '"TotalTable.csv"
        Me.totalTableDetailsFileNameLabel.Text = subjectName & "_" & _root.TextManager.GetText(TextResourceKeys.エクスポート, TestResourceOffsetKeys.Label, 5) & ".csv" '"TotalTableDetails.csv"
        Me.actualCapacityFileNameLabel.Text = subjectName & "_" & _root.TextManager.GetText(TextResourceKeys.エクスポート, TestResourceOffsetKeys.Label, 6) & ".csv" '"ActualCapacity.csv"

        ' Visibility mirrors each checkbox's state at opening; the CheckedChanged handlers keep it
        ' in step afterwards.
        Me.systemFileNameLabel.Visible = Me.systemCheckBox.Checked
        Me.outdoorUnitFileNameLabel.Visible = Me.outdoorUnitCheckBox.Checked
        Me.indoorUnitFileNameLabel.Visible = Me.indoorUnitCheckBox.Checked
        Me.totalTableFileNameLabel.Visible = Me.totalTableCheckBox.Checked
        Me.totalTableDetailsFileNameLabel.Visible = Me.totalTableDetailsCheckBox.Checked
        Me.actualCapacityFileNameLabel.Visible = Me.actualCapacityCheckBox.Checked

        'ファイル名部分にツールチップで全文を出す設定
        _fileNameToolTip.SetToolTip(Me.systemFileNameLabel, Me.systemFileNameLabel.Text)
        _fileNameToolTip.SetToolTip(Me.outdoorUnitFileNameLabel, Me.outdoorUnitFileNameLabel.Text)
        _fileNameToolTip.SetToolTip(Me.indoorUnitFileNameLabel, Me.indoorUnitFileNameLabel.Text)
        _fileNameToolTip.SetToolTip(Me.totalTableFileNameLabel, Me.totalTableFileNameLabel.Text)
        _fileNameToolTip.SetToolTip(Me.totalTableDetailsFileNameLabel, Me.totalTableDetailsFileNameLabel.Text)
        _fileNameToolTip.SetToolTip(Me.actualCapacityFileNameLabel, Me.actualCapacityFileNameLabel.Text)

        ' Runs last, so the export button and heading match the initial checks.
        SetEnableState()
    End Sub

    ''' <summary>
    ''' テキスト出力項目が追加になるまでの暫定的な措置として総括表出力項目を非表示にする
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub SetControlProperties()
        ' SetControlProperties hides the two total-table options; select-all then skips them
        ' because it only checks visible boxes.
        totalTableCheckBox.Visible = False
        totalTableDetailsCheckBox.Visible = False
        totalTableFileNameLabel.Visible = False
        totalTableDetailsFileNameLabel.Visible = False

        ' Moves the actual-capacity row up to the total-table row's Y position, so no empty row is
        ' left where the hidden options were.
        actualCapacityCheckBox.Location = New Point(actualCapacityCheckBox.Location.X, totalTableCheckBox.Location.Y)
        actualCapacityFileNameLabel.Location = New Point(actualCapacityFileNameLabel.Location.X, totalTableFileNameLabel.Location.Y)
    End Sub

    ''' <summary>
    ''' コントロールのEnable状態を設定する
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub SetEnableState()

        'ひとつでも項目がデータを持っているかチェックする
        Dim isEnable As Boolean = False
        ' Looks only at checkboxes placed directly in exportObjectsGroupBox, hidden ones included,
        ' and stops at the first checked one.
        For Each control As Control In exportObjectsGroupBox.Controls
            If TypeOf control Is CheckBox Then
                If DirectCast(control, CheckBox).Checked = True Then
                    isEnable = True
                    Exit For
                End If
            End If
        Next

        ' With nothing checked the button is disabled, so an empty selection cannot start an
        ' export from it.
        Me.OK_Button.Enabled = isEnable


        '出力対象のファイル名表示エリアを制御
        fileNameLabel.Visible = isEnable
    End Sub

#Region " Event Hanlder "

    ''' <summary>
    ''' エクスポートボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        '出力場所の指定に使用
        Dim baseFolderPath As String = Me.exportLocationTextBox.Text
        ' Starts False and ends True only when the last attempted export succeeded and none failed
        ' before it.
        Dim isResult As Boolean = False
        ' Ensures a separator so a label's file name can be appended directly. For example, "X"
        ' becomes "X\" and then "X\Bldg_System.csv"; an empty box gives "\Bldg_System.csv".
        If Not baseFolderPath.EndsWith("\") Then
            baseFolderPath &= "\"
        End If


        'チェックが入っているオブジェクトをすべて書き出す
        For Each control As Control In exportObjectsGroupBox.Controls
            If TypeOf control Is CheckBox Then
                Dim checkbox As CheckBox = DirectCast(control, CheckBox)
                If checkbox.Checked = True Then
                    Dim exportFolderPath As String = baseFolderPath
                    Dim exportObject As TextExportObjectBase = Nothing
                    ' Each case compares object references, and the first matching case wins; the
                    ' file name always comes from the label paired with the box.
                    Select Case True
                        Case checkbox Is Me.systemCheckBox
                            exportFolderPath &= systemFileNameLabel.Text
                            exportObject = New TextExportTubingSystems(_root, exportFolderPath)
                        Case checkbox Is Me.outdoorUnitCheckBox
                            exportFolderPath &= outdoorUnitFileNameLabel.Text
                            exportObject = New TextExportOutdoorUnits(_root, exportFolderPath)
                        Case checkbox Is Me.indoorUnitCheckBox
                            exportFolderPath &= indoorUnitFileNameLabel.Text
                            exportObject = New TextExportIndoorUnits(_root, exportFolderPath)
                        Case checkbox Is Me.totalTableCheckBox
                            exportFolderPath &= totalTableFileNameLabel.Text
                            exportObject = New TextExportTotalTable(_root, exportFolderPath)
                        Case checkbox Is Me.totalTableDetailsCheckBox
                            exportFolderPath &= totalTableDetailsFileNameLabel.Text
                            exportObject = New TextExportTotalTableDetails(_root, exportFolderPath)
                        Case checkbox Is Me.actualCapacityCheckBox
                            exportFolderPath &= actualCapacityFileNameLabel.Text
                            exportObject = New TextExportActualCapacity(_root, exportFolderPath)
                    End Select
                    ' A failed export stops the remaining ones. Files written by earlier exports
                    ' in this loop are not removed here.
                    If exportObject.Export = True Then
                        isResult = True
                    Else
                        isResult = False
                        Exit For
                    End If
                End If
            End If
        Next

        ' Message offset 4 is used on success and offset 5 on failure, both taken from the export
        ' text resources.
        Dim message As String = ""
        If isResult = True Then
            message = _root.TextManager.GetText(TextResourceKeys.エクスポート, TestResourceOffsetKeys.Message, 4)
            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            message = _root.TextManager.GetText(TextResourceKeys.エクスポート, TestResourceOffsetKeys.Message, 5)
            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        '閉じる
        MyBase.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' 閉じるボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' No files are written on this path; the folder text typed here is not saved anywhere by
        ' this dialog.
        MyBase.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' すべて選択ボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub selectAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles selectAllButton.Click
        ' Only visible boxes are checked, so options hidden by SetControlProperties keep their
        ' current state.
        For Each control As Control In exportObjectsGroupBox.Controls
            If TypeOf control Is CheckBox Then
                Dim checkbox As CheckBox = DirectCast(control, CheckBox)
                If checkbox.Visible Then
                    checkbox.Checked = True
                End If
            End If
        Next
        ' Each box that changes already runs its CheckedChanged handler; this final call also
        ' covers the case where every visible box was already checked and no event fired.
        SetEnableState()
    End Sub

    ''' <summary>
    ''' 保存場所選択ボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub exportLocationRefButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles exportLocationRefButton.Click
        Dim fbdg As FolderBrowserDialog = New FolderBrowserDialog()
        fbdg.Description = _root.TextManager.GetText(TextResourceKeys.エクスポート, TestResourceOffsetKeys.Message, 8) '出力場所のフォルダ選択
        ' The browser starts at the path currently in the text box.
        fbdg.SelectedPath = Me.exportLocationTextBox.Text

        ' Cancelling the folder browser leaves the text box unchanged.
        If (fbdg.ShowDialog() = DialogResult.OK) Then
            Me.exportLocationTextBox.Text = fbdg.SelectedPath
        End If
        fbdg.Dispose()
    End Sub

    ''' <summary>
    ''' Each checkbox handler pairs its label's visibility with its check state and then recomputes
    ''' the button state from all checkboxes in the group.
    ''' </summary>
    Private Sub systemCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles systemCheckBox.CheckedChanged
        systemFileNameLabel.Visible = systemCheckBox.Checked
        SetEnableState()
    End Sub

    Private Sub outdoorUnitCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles outdoorUnitCheckBox.CheckedChanged
        outdoorUnitFileNameLabel.Visible = outdoorUnitCheckBox.Checked
        SetEnableState()
    End Sub

    Private Sub indoorUnitCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles indoorUnitCheckBox.CheckedChanged
        indoorUnitFileNameLabel.Visible = indoorUnitCheckBox.Checked
        SetEnableState()
    End Sub

    Private Sub totalTableCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles totalTableCheckBox.CheckedChanged
        totalTableFileNameLabel.Visible = totalTableCheckBox.Checked
        SetEnableState()
    End Sub

    Private Sub totalTableDetailsCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles totalTableDetailsCheckBox.CheckedChanged
        totalTableDetailsFileNameLabel.Visible = totalTableDetailsCheckBox.Checked
        SetEnableState()
    End Sub

    Private Sub actualCapacityCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles actualCapacityCheckBox.CheckedChanged
        actualCapacityFileNameLabel.Visible = actualCapacityCheckBox.Checked
        SetEnableState()
    End Sub
#End Region

End Class
End Namespace
