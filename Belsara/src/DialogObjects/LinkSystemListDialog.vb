' Shows the document's tubing systems in two read-only grids: one row per system, and one row per
' link system number with its device counts summed over every system sharing that number. The
' constructor fills both header rows from text resources, then fills both grids once from the
' document, so later changes to the document are not reflected until the dialog is reopened. Load
' restores the saved size and position, and FormClosed stores the bounds again. The outdoor-unit
' address button reads the link number from the selected link-grid row and passes it to a modal
' settings dialog.
Imports C1.Win.C1FlexGrid

Namespace DialogObjects
Friend Class LinkSystemListDialog
    Inherits DialogBase

#Region "定数宣言"


#End Region

#Region "列挙体宣言"
    ''' <summary>
    ''' Each value is used directly as a grid column index and as a text-resource offset, so the
    ''' grid's column order must match this enum order.
    ''' </summary>
    Private Enum systemColumnKeys
        ''' <summary>系統番号</summary>
        系統番号
        ''' <summary>系統名</summary>
        系統名
        ''' <summary>室外機台数</summary>
        室外機台数
        ''' <summary>室内機台数</summary>
        室内機台数
        ''' <summary>制御機器台数</summary>
        制御機器台数
        ''' <summary>リンク系統番号</summary>
        リンク系統番号
    End Enum
    ''' <summary>
    ''' Values double as link-grid column indices 0 to 4; ReadLinkSystemList writes those columns by
    ''' literal index in the same order.
    ''' </summary>
    Private Enum linkColumnKeys
        ''' <summary>リンク番号</summary>
        リンク番号
        ''' <summary>室外機台数</summary>
        室外機台数
        ''' <summary>室内機台数</summary>
        室内機台数
        ''' <summary>制御機器台数</summary>
        制御機器台数
        ''' <summary>合計台数</summary>
        合計台数
    End Enum

#End Region


#Region "イベントハンドラ"
    Public Sub New(ByVal root As Root)
        MyBase.New(root)
        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'フォームの初期設定を行う
        InitializeForm()

        ' LinkSystemListダイアログクラスのインスタンス生成時の処理
        ' この [Me] は表示する Form オブジェクト
        _root.TextManager.InitializeWindow(Me)

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '　系統一覧のタイトル行を作成する
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' 系統一覧タイトル行の次元と初期設定
        With systemFlexGrid
            .Rows(0).HeightDisplay *= 3
            ' Resource text uses "|" as a line-break marker, which is why the header row height
            ' was tripled above.
            .Item(0, systemColumnKeys.系統番号) = _root.TextManager.GetText(TextResourceKeys.画面_リンク系統一覧, TestResourceOffsetKeys.Spread, systemColumnKeys.系統番号).Replace("|", vbCr & vbLf)
            .Item(0, systemColumnKeys.系統名) = _root.TextManager.GetText(TextResourceKeys.画面_リンク系統一覧, TestResourceOffsetKeys.Spread, systemColumnKeys.系統名).Replace("|", vbCr & vbLf)
            .Item(0, systemColumnKeys.室外機台数) = _root.TextManager.GetText(TextResourceKeys.画面_リンク系統一覧, TestResourceOffsetKeys.Spread, systemColumnKeys.室外機台数).Replace("|", vbCr & vbLf)
            .Item(0, systemColumnKeys.室内機台数) = _root.TextManager.GetText(TextResourceKeys.画面_リンク系統一覧, TestResourceOffsetKeys.Spread, systemColumnKeys.室内機台数).Replace("|", vbCr & vbLf)
            .Item(0, systemColumnKeys.制御機器台数) = _root.TextManager.GetText(TextResourceKeys.画面_リンク系統一覧, TestResourceOffsetKeys.Spread, systemColumnKeys.制御機器台数).Replace("|", vbCr & vbLf)
            .Item(0, systemColumnKeys.リンク系統番号) = _root.TextManager.GetText(TextResourceKeys.画面_リンク系統一覧, TestResourceOffsetKeys.Spread, systemColumnKeys.リンク系統番号).Replace("|", vbCr & vbLf)
        End With
        ' リンク一覧部のタイトル行を作成する
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' リンク一覧のタイトル行の次元と初期設定
        With linkFlexGrid
            .Rows(0).HeightDisplay *= 3
            ' Link headers sit in the resource block right after the six system headers: リンク番号 (0)
            ' + リンク系統番号 (5) + 1 gives offset 6, and 合計台数 (4) gives offset 10.
            .Item(0, linkColumnKeys.リンク番号) = _root.TextManager.GetText(TextResourceKeys.画面_リンク系統一覧, TestResourceOffsetKeys.Spread, linkColumnKeys.リンク番号 + systemColumnKeys.リンク系統番号 + 1).Replace("|", vbCr & vbLf)
            .Item(0, linkColumnKeys.室外機台数) = _root.TextManager.GetText(TextResourceKeys.画面_リンク系統一覧, TestResourceOffsetKeys.Spread, linkColumnKeys.室外機台数 + systemColumnKeys.リンク系統番号 + 1).Replace("|", vbCr & vbLf)
            .Item(0, linkColumnKeys.室内機台数) = _root.TextManager.GetText(TextResourceKeys.画面_リンク系統一覧, TestResourceOffsetKeys.Spread, linkColumnKeys.室内機台数 + systemColumnKeys.リンク系統番号 + 1).Replace("|", vbCr & vbLf)
            .Item(0, linkColumnKeys.制御機器台数) = _root.TextManager.GetText(TextResourceKeys.画面_リンク系統一覧, TestResourceOffsetKeys.Spread, linkColumnKeys.制御機器台数 + systemColumnKeys.リンク系統番号 + 1).Replace("|", vbCr & vbLf)
            .Item(0, linkColumnKeys.合計台数) = _root.TextManager.GetText(TextResourceKeys.画面_リンク系統一覧, TestResourceOffsetKeys.Spread, linkColumnKeys.合計台数 + systemColumnKeys.リンク系統番号 + 1).Replace("|", vbCr & vbLf)
        End With
        ' 系統一覧部の内容を設定する
        ReadTubingSystemList()
        ' リンク一覧部の内容を設定する
        ReadLinkSystemList()
        root.SetHelpTopic(Me, HelpTopicIDs.リンク_リンク系統一覧)
    End Sub

    Private Sub LinkSystemListDialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Saves the bounds that LinkSystemListDialog_Load reads back on the next opening.
        _root.AppConfig.SetFormBounds(Me)
    End Sub

#End Region

    Private Sub ReadTubingSystemList()
        Dim i As Integer
        Dim j As Integer
        Dim targetTubingSystem As Belsara.DocumentObjects.TubingSystem
        With Me.systemFlexGrid
            ' 行始点/行番号
            j = .Rows.Fixed
            ' i is the 1-based position in the TubingSystems enumeration shown as the system
            ' number, not a number stored on the system.
            i = 0
            ' Painting is suspended while cells are written and resumed at the end of the loop.
            .Redraw = False
            For Each targetTubingSystem In Me._document.TubingSystems
                i = i + 1
                ' データの設定を行うための行を必要に応じて追加
                If j + 1 > .Rows.Count Then .Rows.Count = j + 1
                ' 系統情報の設定
                .Item(j, systemColumnKeys.系統番号) = i.ToString
                .Item(j, systemColumnKeys.系統名) = targetTubingSystem.Text
                .Item(j, systemColumnKeys.室外機台数) = targetTubingSystem.OutdoorUnits.Count.ToString
                .Item(j, systemColumnKeys.室内機台数) = targetTubingSystem.IndoorUnits.Count.ToString
                .Item(j, systemColumnKeys.制御機器台数) = targetTubingSystem.ControlDeviceCount.ToString
                ' A link number of 0 is shown as a blank cell; ReadLinkSystemList also leaves such
                ' systems out of the link grid.
                If targetTubingSystem.LinkSystemNumber = 0 Then
                    .Item(j, systemColumnKeys.リンク系統番号) = ""
                Else
                    .Item(j, systemColumnKeys.リンク系統番号) = targetTubingSystem.LinkSystemNumber.ToString
                End If
                '' 次のデータ用の行始点の計算
                j = j + 1
            Next
            .Redraw = True
        End With
    End Sub
    Private Sub ReadLinkSystemList()
        ' Keys are link numbers, so the SortedList yields link rows in ascending order; only
        ' numbers above 0 are added.
        Dim linkList As New SortedList(Of Integer, Integer)
        Dim index As Integer
        Dim targetTubingSystem As Belsara.DocumentObjects.TubingSystem
        Dim target As C1FlexGrid
        target = linkFlexGrid
        target.Redraw = False
        For Each targetTubingSystem In Me._document.TubingSystems
            If targetTubingSystem.LinkSystemNumber > 0 Then
                If linkList.ContainsKey(targetTubingSystem.LinkSystemNumber) Then
                    linkList(targetTubingSystem.LinkSystemNumber) += 1
                Else
                    linkList.Add(targetTubingSystem.LinkSystemNumber, 1)
                End If
            End If
        Next
        Dim rowStartIndex As Integer = target.Rows.Fixed
        Dim linkSystemNumber As Integer
        ' For each link number, every system is scanned again to sum its devices. Example: two
        ' systems on link 2, with 1/3/0 and 1/2/1 outdoor/indoor/control units, give the row 2, 2,
        ' 5, 1, 8.
        For index = 0 To linkList.Count - 1
            ' データの設定を行うための行を必要に応じて追加
            If rowStartIndex + 1 > target.Rows.Count Then target.Rows.Count = rowStartIndex + 1
            linkSystemNumber = linkList.Keys(index)
            ' Column 0 holds the Integer link number itself, which the address button later reads
            ' back with CInt.
            target.Item(rowStartIndex, 0) = linkSystemNumber
            Dim outdoorUnitNum As Integer = 0       '室外機台数
            Dim indoorUnitNum As Integer = 0        '室内機台数
            Dim controlDeviceNum As Integer = 0     '制御機器台数
            Dim totalNum As Integer = 0             '合計台数
            For Each targetTubingSystem In Me._document.TubingSystems()
                If targetTubingSystem.LinkSystemNumber = linkSystemNumber Then
                    outdoorUnitNum = outdoorUnitNum + targetTubingSystem.OutdoorUnits.Count
                    indoorUnitNum = indoorUnitNum + targetTubingSystem.IndoorUnits.Count
                    controlDeviceNum = controlDeviceNum + targetTubingSystem.ControlDeviceCount
                End If
            Next
            totalNum = outdoorUnitNum + indoorUnitNum + controlDeviceNum
            target.Item(rowStartIndex, 1) = outdoorUnitNum.ToString
            target.Item(rowStartIndex, 2) = indoorUnitNum.ToString
            target.Item(rowStartIndex, 3) = controlDeviceNum.ToString
            target.Item(rowStartIndex, 4) = totalNum.ToString
            rowStartIndex = rowStartIndex + 1
        Next
        target.Redraw = True
    End Sub


#Region "イベントハンドラ"
    ''' <summary>
    ''' 画面を閉じます
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub close_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles close_Button.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' 室外機アドレス設定を行うダイアログを開き、設定を行います
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub outdoorUnitAddressSettingsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles outdoorUnitAddressSettingsButton.Click
        Dim selectedRow As Integer = Me.linkFlexGrid.Row
        ' Row is below Rows.Fixed when no data row is selected, for example -1 or a header row, so
        ' the button does nothing then.
        If selectedRow < Me.linkFlexGrid.Rows.Fixed OrElse selectedRow >= Me.linkFlexGrid.Rows.Count Then Exit Sub
        Dim cellValue As Object = Me.linkFlexGrid.Item(selectedRow, 0)
        ' An empty first cell means the row has no link number to pass on.
        If cellValue Is Nothing OrElse cellValue.ToString() = "" Then Exit Sub
        Dim linkSystemNumber As Integer = CInt(cellValue)
        ' The dialog is modal and owned by this form, and Using disposes it after it closes.
        Using dialog As New OutdoorUnitAddressSettings(_root, linkSystemNumber)
        Dim rslt As DialogResult = dialog.ShowDialog(Me)
        If rslt = Windows.Forms.DialogResult.OK Then
            'チェックが有効だったため処理を行う
        Else
            '処理を行わない
        End If
        End Using
    End Sub
#End Region

    Private Sub LinkSystemListDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Size = _root.AppConfig.GetFormSize(Me)
        Me.Location = _root.AppConfig.GetFormLocation(Me)
        ' Called after the saved size and location are applied, so it works on the restored
        ' bounds.
        _root.AppConfig.SetFormPosInScreen(Me)
    End Sub

End Class
End Namespace
