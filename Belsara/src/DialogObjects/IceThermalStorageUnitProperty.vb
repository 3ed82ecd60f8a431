' Property dialog for one ice thermal storage unit. The constructor restores the window position,
' stores the active system, and fills the model list from fixed data filtered by that system's bit
' flags. It then selects the unit's current model and shows its room name and drawing number.
' ReflectionInputData copies the edited values back onto a unit. Changing the model repaints a
' picture box, which draws that model's image scaled and centred. The window bounds are saved when
' the dialog closes.
Option Explicit On
Imports Belsara.DocumentObjects
Imports Belsara.FixedDataObjects

Namespace DialogObjects
Friend Class IceThermalStorageUnitProperty
    Inherits DialogBase

    ''' <summary>選択中のシステム</summary>
    Private _ts As TubingSystem = Nothing

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="root"></param>
    ''' <param name="itsu"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal root As Root, ByVal itsu As IceThermalStorageUnit)
        MyBase.New(root)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        ' フォームの共通の初期化処理
        InitializeForm()

        ' ダイアログの位置をレジストリから読み込む
        StartPosition = FormStartPosition.Manual
        Location = _root.AppConfig.GetFormLocation(Me)

        'フォームの画面内収まり位置を設定する
        _root.AppConfig.SetFormPosInScreen(Me)

        ' 全てのテキストを設定する
        root.TextManager.InitializeWindow(Me)

        ' アクティブなシステムを取得
        _ts = root.ActiveDocument.ActiveSystem

        ' 製品名のコンボボックス内容を設定
        ReadModelNameComboBox()

        ' 製品の選択
        For Each fitsu As FixedIceThermalStorageUnit In Me.modelNameComboBox.Items
            ' The match is by reference, so only the same fixed-data instance is selected. If the
            ' unit's model was filtered out, nothing is selected, and ReflectionInputData would
            ' then store Nothing as Master.
            If fitsu Is itsu.Master Then
                Me.modelNameComboBox.SelectedItem = fitsu
                Exit For
            End If
        Next

        Me.roomNameTextBox.Text = itsu.RoomName
        Me.drawingNumberTextBox.Text = itsu.DrawingNumber

        ' ヘルプトピックの設定
        root.SetHelpTopic(Me, HelpTopicIDs.氷蓄熱ユニットの設定)

    End Sub

    ''' <summary>
    ''' 入力値を反映する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ReflectionInputData(ByVal itsu As IceThermalStorageUnit)
        ' 全てのデータを取得する
        itsu.Master = DirectCast(Me.modelNameComboBox.SelectedItem, FixedIceThermalStorageUnit)
        ' Text is copied exactly as typed, so empty strings are stored as they are.
        itsu.RoomName = Me.roomNameTextBox.Text
        itsu.DrawingNumber = Me.drawingNumberTextBox.Text
    End Sub

#Region " コンボボックス内容を設定 "

    ''' <summary>
    ''' 型式コンボボックスの内容を設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReadModelNameComboBox()

        ' コンボボックスをクリア
        Dim combo As ComboBox.ObjectCollection = Me.modelNameComboBox.Items
        ' Clearing first means the list holds only models allowed by the current system's flags.
        combo.Clear()

        Dim fitsu As FixedIceThermalStorageUnit
        For Each fitsu In FixedDatas.IceThermalStorageUnits
            ' A model is kept when its Key shares at least one set bit with the flag. For example,
            ' flag 5 (binary 101) keeps Key 4, since 5 And 4 = 4, but drops Key 2, since 5 And 2 =
            ' 0.
            If (_ts.OutdoorUnitDivision.IceThermalStorageUnitBitFlg And fitsu.Key) > 0 Then
                combo.Add(fitsu)
            End If
        Next

        combo = Nothing         ' メモリーリーク防止
    End Sub

#End Region

    ''' <summary>
    ''' ダイアログを閉じる際の処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub IceThermalStorageUnitProperty_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' ダイアログの位置をレジストリに書き込む
        _root.AppConfig.SetFormBounds(Me)
    End Sub

#Region " 製品名のコンボボックス処理 "
    ''' <summary>
    ''' 製品名のコンボボックスが選択された時に呼ばれる
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub modelNameComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles modelNameComboBox.SelectedIndexChanged
        ' 再描画を行う
        imagePictureBox.Refresh()
    End Sub
#End Region

    Private Sub IceThermalStorageUnitProperty_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

#Region " 描画関連処理 "
    ''' <summary>
    ''' 製品種類のイメージ描画
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub imagePictureBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles imagePictureBox.Paint

        With Me.imagePictureBox
            '現在描かれているグラフィックス処理イメージをクリア
            e.Graphics.Clear(.BackColor)

            '描画する製品種類が選択されていない場合には以降の処理は行わない
            If Me.modelNameComboBox.SelectedItem Is Nothing Then
                Exit Sub
            End If

            Dim id As FixedIceThermalStorageUnit = DirectCast(Me.modelNameComboBox.SelectedItem, FixedIceThermalStorageUnit)
            Dim img As Image = Me._root.ImageManager.GetImage(id.ImageKey)
            Dim rcControl As New Rectangle
            Dim wn As Double = .Width / .Height

            ' This test keeps the image's aspect ratio. For a 200x100 box and a 400x100 image,
            ' 100*4 = 400 > 200, so the image is drawn 200 wide and 50 high, at X = -1 and Y = 24.
            If .Height * (img.Width / img.Height) > .Width Then
                rcControl.Width = .Width
                rcControl.Height = CInt(.Width * (img.Height / img.Width))
            Else
                ' When height is the limiting side, the image fills the box height minus one
                ' pixel, and the width follows the image's ratio.
                rcControl.Height = .Height - 1
                rcControl.Width = CInt(rcControl.Height * (img.Width / img.Height))
            End If

            rcControl.X = (.Width - rcControl.Width) \ 2 - 1
            rcControl.Y = (.Height - rcControl.Height) \ 2 - 1

            e.Graphics.DrawImage(img, rcControl.X, rcControl.Y, rcControl.Width, rcControl.Height)
        End With

    End Sub
#End Region
End Class
End Namespace
