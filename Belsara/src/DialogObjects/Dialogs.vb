' Opens the application's modal dialogs through one object that holds the root. Each Show method
' creates its dialog with the root, shows it modally, disposes it and returns the DialogResult.
' ShowPrintDialog first checks that an active printer name is set. Dispose only clears the stored
' root, so the Show methods need an instance that has not been disposed.
Imports System.Windows.Forms
Namespace DialogObjects
''' <summary>
''' このクラスはダイアログの表示を行うインターフェース
''' とする。
''' </summary>
Class Dialogs
    Implements IDisposable

    ''' <summary>
    ''' メインルートオブジェクト
    ''' </summary>
    Protected _root As Root = Nothing

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New(ByVal root As Root)
        _root = root
    End Sub

    ''' <summary>
    ''' The finalizer calls Dispose, which only drops the root reference.
    ''' </summary>
    Protected Overrides Sub Finalize()
        Dispose()
    End Sub

    ''' <summary>
    ''' デストラクタ
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _root = Nothing
    End Sub

    ''' <summary>
    ''' 情報ダイアログを表示します。
    ''' </summary>
    Public Function ShowAboutDialog() As DialogResult
        ' AboutDialog is the only dialog here that is given the main window as its owner.
        Dim dlg As AboutDialog = New AboutDialog(_root)
        Dim result As DialogResult = dlg.ShowDialog(Me._root.MainWindow)
        ' The result is read before Dispose, so disposing the form does not affect the value
        ' returned.
        dlg.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' コメントダイアログを表示します。
    ''' </summary>
    Public Function ShowComment() As DialogResult
        Dim commentform As CommentSettingsDialog = New CommentSettingsDialog(_root)
        ' No owner is passed, so WinForms uses the currently active window as the owner.
        Dim result As DialogResult = commentform.ShowDialog()
        commentform.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' ファイルプロパティ設定ダイアログを表示します。
    ''' </summary>
    Public Function ShowFilePropertyDialog() As DialogResult
		Dim form As filePropertyDialog = New filePropertyDialog(_root, False)
		Dim result As DialogResult = form.ShowDialog()
		form.Dispose()
		Return result
	End Function

    ''' <summary>
    ''' オプション設定ダイアログを表示します。
    ''' </summary>
    Public Function ShowOptionDialog() As DialogResult
        Dim form As Option_Dialog = New Option_Dialog(_root)
        Dim result As DialogResult = form.ShowDialog()
        form.Dispose()
        Return result
	End Function

    ''' <summary>
    ''' テキスト出力ダイアログを表示します。
    ''' </summary>
    Public Function ShowTextExportDialog() As DialogResult
        Dim form As TextExportDialog = New TextExportDialog(_root)
        Dim result As DialogResult = form.ShowDialog()
        form.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' テキスト取り込みダイアログを表示します。
    ''' </summary>
    Public Function ShowTextImportDialog() As DialogResult
        Dim form As TextImportDialog = New TextImportDialog(_root)
        Dim result As DialogResult = form.ShowDialog()
        form.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' 印刷オプション設定ダイアログを表示します。
    ''' </summary>
    Public Function ShowPrintOption() As DialogResult
		' Opens the same printDialog type as ShowPrintDialog, but without checking for an active
		' printer.
		Dim form As printDialog = New printDialog(_root)
		Dim result As DialogResult = form.ShowDialog()
		form.Dispose()
		Return result
	End Function

	Public Function ShowTableEdit() As DialogResult
        Dim form As tableEditDialog = New tableEditDialog(_root)
        Dim result As DialogResult = form.ShowDialog()
        form.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' 印刷ダイアログを表示します。
    ''' </summary>
    Public Function ShowPrintDialog() As DialogResult
        ' Cancel is returned when no printer name is set and the dialog is not shown.
        Dim result As DialogResult = DialogResult.Cancel
        ' An empty ActivePrinterName leads to a warning message instead of the dialog.
        If _root.ActivePrinterName.Length <> 0 Then
            Dim form As printDialog = New printDialog(_root)
            result = form.ShowDialog()
            form.Dispose()
        Else
            ' The message text comes from the text resources, and the caption is the application's
            ' product name.
            MessageBox.Show(_root.TextManager.GetText(TextResourceKeys.画面_印刷, TestResourceOffsetKeys.Message, 1), _
                            Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
        Return result
    End Function

    ''' <summary>
    ''' 実容量計算ダイアログを表示します。
    ''' </summary>
    Public Function ShowActualCapacityDialog() As DialogResult
        Dim form As actualCapacity_Dialog = New actualCapacity_Dialog(_root)
        Dim result As DialogResult = form.ShowDialog()
        form.Dispose()
        Return result
    End Function

End Class
End Namespace
