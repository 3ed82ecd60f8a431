' Prints a single landscape cover page for the active document. The page has an optional
' underlined recipient line at the top left, a boxed subject centred across the page, and a
' centred catalogue heading. Below the heading comes one centred line per entry in DocumentNames,
' in ascending key order. An optional date line sits at three quarters of the area height, and the
' company name sits near the bottom. The base class routes every PrintPage event here.
' PrintPageEventHandler rebuilds the fonts for the paper size, counts the page, takes the draw
' area and calls Show. Callers fill DocumentNames before printing starts.
Option Strict On

Imports System.Collections.Generic
Imports System.Drawing.Printing
Imports System.Drawing
Imports Belsara.DocumentObjects
Imports C1.Win.C1FlexGrid
Imports C1.C1Pdf
Imports System.Drawing.Imaging

Namespace PrintObjects

    ''' <summary>
    ''' 表紙印刷クラス
    ''' </summary>
    Friend Class PrintCoverSheet
        Inherits PrintDocumentBase

        ' 描画領域
        Private _drawArea As RectangleF
        ''' <summary>
        ''' Holds the most recent MeasureString result and is reused for line metrics and for every
        ''' string's width, so read it only right after the measure that set it.
        ''' </summary>
        Private _textSize As SizeF
        Private _currentY As Single
        Private _currentX As Single
        ''' <summary>
        ''' Integer keys set the print order, because SortedList keeps entries sorted by key; a
        ''' duplicate key is rejected by SortedList.Add. If the list is empty, only the catalogue
        ''' heading is printed.
        ''' </summary>
        Private _documentNames As SortedList(Of Integer, String) = Nothing

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="rootObject"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal rootObject As Root)
            ' The cover-sheet title text becomes the PrintDocument's DocumentName through the base
            ' constructor.
            MyBase.New(rootObject, rootObject.TextManager.GetText(TextResourceKeys.印刷_表紙))

            _documentNames = New SortedList(Of Integer, String)()

            ' Set on the default page settings, so every page event for this document gets
            ' landscape bounds, which GetDrawArea then uses.
            Me._pd.DefaultPageSettings.Landscape = True
        End Sub

        ''' <summary>
        ''' 表紙印刷
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub PrintPageEventHandler(ByVal sender As Object, ByVal e As PrintPageEventArgs)

            ' フォントの倍率をセットする処理
            _titleFont.Dispose()
            ' The base constructor sized these fonts from resources; here they are replaced with
            ' fixed 20 and 14 point sizes scaled for the current paper. For example, A4 gives a
            ' title of 20 × 0.71 = 14.2 pt. The old fonts are disposed first, and the rebuild
            ' happens on every page so a paper change since construction takes effect.
            _titleFont = New Font(Me._root.TextManager.GetText(TextResourceKeys.DefaultPrintFont), 20 * Me.GetFontRate())
            _normalFont.Dispose()
            _normalFont = New Font(Me._root.TextManager.GetText(TextResourceKeys.DefaultPrintFont), 14 * Me.GetFontRate())

            ' The counter accumulates across print runs until Reset or ResetPageCount sets it back
            ' to zero.
            Me._pageNumber += 1
            ' 印刷領域を取得
            Me._drawArea = Me.GetDrawArea(e)

            ' 印刷を実行
            Me.Show(e)

            ' The cover sheet is always exactly one page.
            e.HasMorePages = False

            ' Only preview mode reports the count, which is passed as the current _pageNumber
            ' through RefreshPageCount.
            If Me._outputMode = OutputModes.Preview Then
                ' 印刷するページ数をセットするためのイベントを発生させる
                Me.PerformPageCountRefresh()
            End If
        End Sub

        ''' <summary>
        ''' 図面名一覧
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DocumentNames() As SortedList(Of Integer, String)
            Get
                Return Me._documentNames
            End Get
        End Property

        ''' <summary>
        ''' 印刷を行う実処理
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub Show(ByVal e As PrintPageEventArgs)

            Dim targetText As String = ""

            With e.Graphics

                ' "M" serves as a sample character: its height gives the line height and its width
                ' gives the padding used around the subject box.
                _textSize = .MeasureString("M", _normalFont)
                Dim lineHeight As Single = _textSize.Height
                Dim charWidth As Single = _textSize.Width

                _textSize = .MeasureString("M", _titleFont)

                Dim titleLineHeight As Single = _textSize.Height
                Dim titleCharWidth As Single = _textSize.Width

                ' Drawing starts one title line below the top of the draw area.
                _currentY = _drawArea.Top + titleLineHeight


                '送り先
                If Me._document.PrintSetting.SendTo.Length > 0 Then

                    ' Drawn only when SendTo is non-empty. The underline runs as wide as the
                    ' measured text, a tenth of a normal line below the bottom of the title line.
                    targetText = _root.TextManager.GetFormattedText(50101, _
                                                                {Me._document.PrintSetting.SendTo})

                    _textSize = .MeasureString(targetText, _titleFont)

                    e.Graphics.DrawString(targetText, _titleFont, Brushes.Black, _drawArea.Left, _currentY)

                    e.Graphics.DrawLine(_linePen, _drawArea.Left, _currentY + titleLineHeight + lineHeight * 0.1!, _drawArea.Left + _textSize.Width, _currentY + titleLineHeight + lineHeight * 0.1!)

                End If

                ' Advances five title lines whether or not a recipient was printed, so the subject
                ' always lands at the same height.
                _currentY += titleLineHeight * 5

                '件名
                targetText = _root.TextManager.GetFormattedText(50103, _
                                                            {Me._document.Properties.SubjectName})

                _textSize = .MeasureString(targetText, _titleFont)

                ' Centring uses left + width/2 − textWidth/2; for example, left 50, width 1000 and
                ' text width 300 give x = 50 + 500 − 150 = 400.
                e.Graphics.DrawString(targetText, _titleFont, Brushes.Black, _drawArea.Left + (_drawArea.Width * 0.5!) - (_textSize.Width * 0.5!), _currentY)

                ' The box adds one character width of padding on each side, starts half a normal
                ' line above the text and is 1.5 times the text height tall.
                e.Graphics.DrawRectangle(_linePen, _drawArea.Left + (_drawArea.Width * 0.5!) - (_textSize.Width * 0.5!) - charWidth, _currentY - lineHeight * 0.5!, _textSize.Width + charWidth * 2, _textSize.Height * 1.5!)
                _currentY += titleLineHeight * 2

                '図面の目録
                targetText = _root.TextManager.GetText(TextResourceKeys.印刷_表紙, TestResourceOffsetKeys.Base, 2)

                _textSize = .MeasureString(targetText, _titleFont)

                e.Graphics.DrawString(targetText, _titleFont, Brushes.Black, _drawArea.Left + (_drawArea.Width * 0.5!) - (_textSize.Width * 0.5!), _currentY)

                _currentY += titleLineHeight * 3

                ' Each name is wrapped between cover-sheet text entries 4 and 5. No page break is
                ' made, and the date and company lines below are positioned from the area's edges,
                ' not from where this list ends.
                For Each docName As String In Me._documentNames.Values

                    targetText = _root.TextManager.GetText(TextResourceKeys.印刷_表紙, TestResourceOffsetKeys.Base, 4) & _
                                 docName & _
                                 _root.TextManager.GetText(TextResourceKeys.印刷_表紙, TestResourceOffsetKeys.Base, 5)

                    _textSize = .MeasureString(targetText, _titleFont)

                    e.Graphics.DrawString(targetText, _titleFont, Brushes.Black, _drawArea.Left + (_drawArea.Width * 0.5!) - (_textSize.Width * 0.5!), _currentY)

                    _currentY += titleLineHeight

                Next docName


                '作成日 -------------------------------------------------------------------------
                If _document.PrintSetting.DateClassKey <> DateClassKeys.None Then

                    _currentY = _drawArea.Bottom - (titleLineHeight * 10)

                    ' Drawn only when DateClassKey is not None; year, month and day are passed as
                    ' separate strings to text resource 50106.
                    targetText = _root.TextManager.GetFormattedText(50106, _
                                                                {Me._document.PrintSetting.DateValue.Year.ToString(), _
                                                                    Me._document.PrintSetting.DateValue.Month.ToString(), _
                                                                    Me._document.PrintSetting.DateValue.Day.ToString()})

                    _textSize = .MeasureString(targetText, _normalFont)

                    ' The date is placed at three quarters of the area's height from its top; for
                    ' example, top 50 and height 700 give y = 575.
                    _currentY = _drawArea.Top + (_drawArea.Height * 3 / 4)

                    e.Graphics.DrawString(targetText, _normalFont, Brushes.Black, _drawArea.Left + _drawArea.Width * 0.5! - _textSize.Width * 0.5!, _currentY)

                End If

                '社名等
                _currentY = _drawArea.Bottom - (titleLineHeight * 6)

                ' The company name is centred six title lines above the bottom of the area,
                ' regardless of how much was drawn above it.
                targetText = Me._document.PrintSetting.CompanyName

                _textSize = .MeasureString(targetText, _titleFont)

                e.Graphics.DrawString(targetText, _titleFont, Brushes.Black, _drawArea.Left + (_drawArea.Width * 0.5!) - (_textSize.Width * 0.5!), _currentY)

            End With

        End Sub

    End Class

End Namespace
