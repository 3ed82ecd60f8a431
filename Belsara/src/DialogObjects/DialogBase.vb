Imports System.Windows.Forms
Imports System.Drawing
Namespace DialogObjects
Class DialogBase
    Inherits System.Windows.Forms.Form

#Region "protected変数の宣言"
    '   メインルートオブジェクト
    Protected _root As Root = Nothing
    '	ドキュメントのオブジェクト
    Protected _document As DocumentObjects.Document = Nothing
    '   画面サイズをセーブしておく
    Dim _saveSize As Drawing.Size = Nothing
#End Region

#Region "Overridableの定義"
    ''' <summary>
    ''' Wires no handlers and leaves _root as Nothing.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' ダイアログを表示するコントロール
    ''' </summary>
	Public Sub New(ByVal _root As Root)
		Me._root = _root
		Me._document = _root.ActiveDocument
		' The cursor is set back to default only in this_Load, so the wait cursor stays until the
		' dialog is loaded.
		_root.MainWindow.Cursor = Cursors.WaitCursor
		AddHandler Me.Load, AddressOf this_Load
		AddHandler Me.FormClosed, AddressOf this_FormClosed
	End Sub

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Me._root = Nothing
		Me._document = Nothing
		MyBase.Dispose(disposing)
	End Sub
#End Region

    ''' <summary>
    ''' Called by each dialog after InitializeComponent: the designed size becomes the size the
    ''' dialog cannot be shrunk below (MinimumSize, set on Load).
    ''' </summary>
    Protected Sub InitializeForm()
        Me._saveSize = Me.Size
    End Sub

#Region "イベントハンドラー"

	Private Sub this_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Me.MinimumSize = Me._saveSize
        'カーソルをデフォルト
        _root.MainWindow.Cursor = Cursors.Default
    End Sub

    Private Sub this_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        ' Bounds are kept only for resizable dialogs.
        If Me.FormBorderStyle = FormBorderStyle.Sizable Or Me.FormBorderStyle = FormBorderStyle.SizableToolWindow Then
            '設定を保存しておく
            _root.AppConfig.SetFormBounds(Me)
        End If
    End Sub

#End Region

End Class
End Namespace
