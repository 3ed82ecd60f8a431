' Lets the user choose one of the active document's tubing systems other than its active one. The
' constructor records the active system before filling the combo box, which skips it; OK closes
' only once an item is selected.
Imports Belsara.DocumentObjects
Imports Talvato.CalculationObjects

Namespace DialogObjects
Partial Friend Class LinkSettingDialog
    Inherits DialogBase

    Private _ts As TubingSystem = Nothing

    Public Sub New(ByVal root As Root)
        MyBase.New(root)

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '初期化をここで追加します。
        InitializeForm()

        _root.TextManager.InitializeWindow(Me)

        ' Set before the combo box is filled, because the fill compares each system against it.
        _ts = _root.ActiveDocument.ActiveSystem

        LoadTubinsSystemComboBox()

        root.SetHelpTopic(Me, HelpTopicIDs.リンク_リンクの設定)
    End Sub

    Private Sub LoadTubinsSystemComboBox()

        With systemComboBox
            .BeginUpdate()
            .Items.Clear()
            Dim ts As TubingSystem
            For Each ts In _root.ActiveDocument.TubingSystems
                ' Compared by reference with Is, so only that very object is skipped.
                If ts Is _ts Then
                    Continue For
                End If
                .Items.Add(ts)
            Next
            .EndUpdate()
        End With

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' With no selection the dialog stays open, warns, and returns focus to the list.
        If Me.systemComboBox.SelectedItem Is Nothing Then
            MessageBox.Show(_root.TextManager.GetText(TextResourceKeys.画面_接続先設定, TestResourceOffsetKeys.Message, 1), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.systemComboBox.Focus()
            Return
        End If

        Dim ts As Object = Me.systemComboBox.SelectedItem

        Me.DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Close()
    End Sub

End Class
End Namespace
