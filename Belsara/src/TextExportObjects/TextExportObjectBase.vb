Imports System.IO
Imports System.Text

Namespace TextExportObjects
    ''' <summary>
    ''' Base of the text (CSV) exports. A subclass puts cell texts with SetData and writes the file
    ''' with Save. Cells are 1-based; a row is written up to its last set column, and rows that were
    ''' never set are written empty. Nothing is quoted, the reading side splits on commas.
    ''' </summary>
    Friend MustInherit Class TextExportObjectBase

        'メインルートオブジェクト
        Protected _root As Root = Nothing

        '出力ファイル名
        Protected _fileName As String = ""

        '行番号 → (列番号 → テキスト)
        Private _cells As New SortedDictionary(Of Integer, SortedDictionary(Of Integer, String))

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="root">メインルートオブジェクト</param>
        ''' <param name="fileName">出力ファイルのフルパス</param>
        Public Sub New(ByVal root As Root, ByVal fileName As String)
            _root = root
            _fileName = fileName
        End Sub

        ''' <summary>
        ''' エクスポート
        ''' </summary>
        ''' <returns>出力できた場合はTrue</returns>
        Public MustOverride Function Export() As Boolean

        ''' <summary>
        ''' セルにテキストを設定する（行・列とも1から）
        ''' </summary>
        Protected Sub SetData(ByVal row As Integer, ByVal col As Integer, ByVal text As String)
            If Not _cells.ContainsKey(row) Then
                _cells.Add(row, New SortedDictionary(Of Integer, String))
            End If
            _cells(row)(col) = text
        End Sub

        ''' <summary>
        ''' 設定されたセルをファイルに書き出す
        ''' </summary>
        ''' <returns>書き出せた場合はTrue</returns>
        Protected Function Save() As Boolean
            Dim ret As Boolean = False
            Dim lastRow As Integer = 0
            If _cells.Count > 0 Then lastRow = _cells.Keys.Max

            Try
                ' The import dialog reads the files back with Encoding.Default.
                Using writer As New StreamWriter(_fileName, False, Encoding.Default)
                    For row As Integer = 1 To lastRow
                        Dim line As New StringBuilder
                        If _cells.ContainsKey(row) Then
                            Dim cols As SortedDictionary(Of Integer, String) = _cells(row)
                            For col As Integer = 1 To cols.Keys.Max
                                If col > 1 Then line.Append(",")
                                If cols.ContainsKey(col) Then line.Append(cols(col))
                            Next
                        End If
                        writer.WriteLine(line.ToString)
                    Next
                End Using
                ret = True
            Catch ex As Exception
                MessageBox.Show(ex.Message & ControlChars.CrLf & _fileName, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' 見出し行（1行目）に列挙体の名前を書く。列番号は値 + 1。
        ''' </summary>
        Protected Sub SetHeader(ByVal columns As Type)
            For Each value As Integer In [Enum].GetValues(columns)
                SetData(1, value + 1, [Enum].GetName(columns, value))
            Next
        End Sub

        ''' <summary>
        ''' 系統番号の表記（"[01]"）。取り込み側は2、3文字目を番号として読む。
        ''' </summary>
        Protected Shared Function SystemNumberText(ByVal ts As DocumentObjects.TubingSystem) As String
            Return "[" & (ts.IndexOf + 1).ToString("00") & "]"
        End Function

    End Class
End Namespace
