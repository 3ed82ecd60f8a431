' Dialog that asks for the manager password and, when the entry matches, switches the active
' document into manager mode and makes the sheets of every tubing system editable. Pressing Enter
' in the password box runs the same check as the OK button. The check runs only while the document
' is not yet in manager mode; otherwise OK does nothing and the dialog stays open. Every result is
' reported in a message box with text from the root's text manager.
Namespace DialogObjects
Friend Class PasswordInputDialog

    Const passChr As String = "VH90"

    Public Sub New(ByVal root As Root)
        MyBase.New(root)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.Text = root.TextManager.GetText(TextResourceKeys.管理者パス入力_タイトル)
        Me._infoLabel.Text = root.TextManager.GetText(TextResourceKeys.管理者パス入力_ラベル)
    End Sub

    ''' <summary>
    ''' テキストボックスイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub textBox_KeyEnter(ByVal sender As System.Object, _
                            ByVal e As System.Windows.Forms.KeyEventArgs) Handles _passTextBox.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' The OK handler never reads its event arguments, so Nothing is passed for them.
            Me._okButton_Click(Me._okButton, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' OKボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        If Not _root.ActiveDocument.Properties.ManagerMode Then
            Dim rtnMsg As String = ""
            Dim isOK As Boolean = False

            ' An empty entry gets its own message rather than being treated as a mismatch.
            If Me._passTextBox.Text.Length > 0 Then
                If Me._passTextBox.Text = passChr Then
                    ' The flag is set before the sheets are released, so it is already on while
                    ' each tubing system lifts its read-only state.
                    _root.ActiveDocument.Properties.ManagerMode = True

                    ' 管理者モードになったので系統全てのシートを編集可能にします。
                    For Each tubingSystem As Belsara.DocumentObjects.TubingSystem In _root.ActiveDocument.TubingSystems
                        tubingSystem.ReleaseSdoPageReadOnly()
                    Next

                    rtnMsg = _root.TextManager.GetText(TextResourceKeys.管理者パス入力_パス合致)
                    isOK = True

                    '成功した場合閉じる
                    Me.Close()
                Else
                    rtnMsg = _root.TextManager.GetText(TextResourceKeys.管理者パス入力_パス相違)
                End If
            Else
                rtnMsg = _root.TextManager.GetText(TextResourceKeys.管理者パス入力_未入力)
            End If

            ' On success the dialog has already been closed, so this message appears after it
            ' disappears; IIf returns Object, hence the CType back to MessageBoxIcon.
            MessageBox.Show(rtnMsg, Application.ProductName, MessageBoxButtons.OK, _
                     CType(IIf(isOK = True, MessageBoxIcon.Information, MessageBoxIcon.Exclamation), MessageBoxIcon))
        End If
    End Sub

    ''' <summary>
    ''' キャンセルボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Me.Close()
    End Sub
End Class
End Namespace
