''' ------------------------------------------------------------
''' <summary>
''' 環境色クラス
''' </summary>
''' ------------------------------------------------------------
Friend Class EnvironmentColors

    ''' <summary>
    ''' The four colors are public and mutable. Saved detects changes by comparing their ARGB values
    ''' against a snapshot.
    ''' </summary>
    Public NonEditCellBack As Color
    Public PointTableChoiceBorder As Color
    Public PointsGoodFore As Color
    Public PointsBadFore As Color

    Public Sub New()
        Reset()
        ' A snapshot is taken right after Reset, so a new instance reports Saved = True until a
        ' color changes.
        saveMemberTexts = GetMemberTexts()
    End Sub

    ''' ------------------------------------------------------------
    ''' <summary>
    ''' デフォルトの色に戻す
    ''' </summary>
    ''' ------------------------------------------------------------
    Public Sub Reset()
        NonEditCellBack = Color.FromArgb(230, 230, 230)
        PointTableChoiceBorder = Color.FromArgb(255, 128, 255)
        PointsGoodFore = Color.Blue
        PointsBadFore = Color.Red
    End Sub

    ''' <summary>
    ''' Holds the text of the last snapshot. Nothing means no snapshot exists, and the Saved getter
    ''' then returns False, because GetMemberTexts always returns a non-empty string.
    ''' </summary>
    Protected saveMemberTexts As String = Nothing

    Protected Function GetMemberTexts() As String
        ' Each color becomes its signed ARGB integer followed by a newline, in a fixed order. For
        ' example, Color.Red gives "-65536". Because only ARGB values are compared, a named color
        ' and an equal FromArgb color count as unchanged.
        Return NonEditCellBack.ToArgb.ToString & Environment.NewLine & _
            PointTableChoiceBorder.ToArgb.ToString & Environment.NewLine & _
            PointsGoodFore.ToArgb.ToString & Environment.NewLine & _
            PointsBadFore.ToArgb.ToString & Environment.NewLine
    End Function

    ''' ------------------------------------------------------------
    ''' <summary>
    ''' テキストの保存・未保存の状態
    ''' </summary>
    ''' ------------------------------------------------------------
    Public Property Saved() As Boolean
        Get
            ' The text is rebuilt on every read, so setting a color back to its snapshot value
            ' makes Saved True again.
            If GetMemberTexts() <> saveMemberTexts Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            ' True takes a new snapshot of the current colors. False clears the snapshot, which
            ' forces an unsaved state.
            If value Then
                saveMemberTexts = GetMemberTexts()
            Else
                saveMemberTexts = Nothing
            End If
        End Set
    End Property

    ''' ------------------------------------------------------------
    ''' <summary>
    ''' このインスタンスの複製を作成します
    ''' </summary>
    ''' <returns>複製オブジェクト</returns>
    ''' ------------------------------------------------------------
    Public Function Clone() As EnvironmentColors
        ' MemberwiseClone copies the four Color values and the snapshot reference, so the clone
        ' starts with the same Saved state as the original.
        Return DirectCast(MemberwiseClone(), EnvironmentColors)
    End Function

    ''' ------------------------------------------------------------
    ''' <summary>
    ''' 指定されたインスタンスの内容にコピーします
    ''' </summary>
    ''' <param name="sourceColors">コピーするインスタンス</param>
    ''' ------------------------------------------------------------
    Public Sub Import(ByVal sourceColors As EnvironmentColors)
        ' Only the colors are copied, not saveMemberTexts. After Import, Saved compares the
        ' imported colors with this instance's own last snapshot.
        NonEditCellBack = sourceColors.NonEditCellBack
        PointTableChoiceBorder = sourceColors.PointTableChoiceBorder
        PointsGoodFore = sourceColors.PointsGoodFore
        PointsBadFore = sourceColors.PointsBadFore
    End Sub
End Class
