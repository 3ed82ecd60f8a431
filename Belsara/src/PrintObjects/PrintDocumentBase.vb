' Shared base for printouts: it wraps a PrintDocument and holds the root, the active document, a
' pen, two fonts, a page counter and the output mode. Every PrintPage event of _pd arrives at
' _pd_PrintPage, which hands it to the subclass's PrintPageEventHandler. In PDF mode the handler's
' drawing is redirected onto a 150 dpi bitmap, and that bitmap is placed as one page in the
' assigned C1PdfDocument. Margin properties convert between millimetres and the hundredths of an
' inch used by PrintDocument. Callers set OutputMode, and PdfDocument for PDF, before printing,
' and reset the page counter between runs because subclasses only increment it.
Option Strict On

Imports C1.C1Pdf
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Namespace PrintObjects

    ''' <summary>
    ''' 印刷基底クラス
    ''' </summary>
    ''' <remarks></remarks>
    Partial Friend MustInherit Class PrintDocumentBase

        ''' <summary>
        ''' WithEvents lets the Handles clause on _pd_PrintPage attach to the PrintDocument assigned
        ''' to this field.
        ''' </summary>
        Protected WithEvents _pd As System.Drawing.Printing.PrintDocument
        Protected _root As Root
        ''' <summary>
        ''' Captured once at construction, so a later change of the root's active document is not
        ''' followed.
        ''' </summary>
        Protected _document As Belsara.DocumentObjects.Document

        ''' <summary>印刷の際に使うペン</summary>
        Protected _linePen As Pen

        ''' <summary>印刷に使うC1PdfDocumentオブジェクト</summary>
        Protected _pdfDocument As C1PdfDocument

        ''' <summary>測定単位</summary>
        Protected _unitSize As Size

        ''' <summary>出力モード</summary>
        Protected _outputMode As OutputModes

        ''' <summary>PDFに描画するページ画像の解像度(dpi)</summary>
        Private Const _pdfResolution As Integer = 150

        ''' <summary>表題等に使うフォント</summary>
        Protected _titleFont As Font

        ''' <summary>印刷に使うフォント</summary>
        Protected _normalFont As Font

        ''' <summary>印刷物の実際のページをカウントする</summary>
        Protected _pageNumber As Integer

        ''' <summary>
        ''' 文字位置
        ''' </summary>
        ''' <remarks></remarks>
        Protected Enum TextAlignKeys As Integer
            Left
            Center
            Right
        End Enum

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="root">ルートオブジェクト</param>
        ''' <param name="documentName">印刷の名前</param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal root As Root, ByVal documentName As String)
            Me._root = root
            Me._document = root.ActiveDocument
            Me._pd = New System.Drawing.Printing.PrintDocument
            Me._pd.DocumentName = documentName
            Me._linePen = New Pen(Color.Black)

            ' フォントサイズは"."区切りで保存されている
            Dim fontName As String = root.TextManager.GetText(TextResourceKeys.DefaultPrintFont)
            ' Parsed with the invariant culture so the stored "." decimal separator works under
            ' any locale; a malformed value makes Single.Parse throw and construction fail.
            Dim titleFontSize As Single = Single.Parse(root.TextManager.GetText(TextResourceKeys.DefaultPrintTitleFontSize), Globalization.CultureInfo.InvariantCulture)
            Dim normalFontSize As Single = Single.Parse(root.TextManager.GetText(TextResourceKeys.DefaultPrintFontSize), Globalization.CultureInfo.InvariantCulture)
            ' GetFontRate reads _document.PrintSetting, so these lines must stay after _document
            ' is assigned.
            Me._titleFont = New Font(fontName, titleFontSize * Me.GetFontRate())
            Me._normalFont = New Font(fontName, normalFontSize * Me.GetFontRate())
        End Sub

        ''' <summary>PrintPage発生</summary>
        ''' <remarks></remarks>
        Protected MustOverride Sub PrintPageEventHandler(ByVal sender As Object, ByVal e As PrintPageEventArgs)

        ''' <summary>印刷物の出力モードを示す</summary>
        Public Enum OutputModes As Integer
            ''' <summary>
            ''' Print and Preview draw straight onto the page's Graphics, while PDF goes through a
            ''' bitmap. Preview also changes the bounds GetDrawArea returns.
            ''' </summary>
            Print
            Preview
            PDF
        End Enum

        ''' <summary>RefreshPageCountイベントのデリゲート</summary>
        Public Delegate Sub RefreshPageCountEventHandler(ByVal pageCount As Integer)

        ''' <summary>印刷するページ数をセットする場合に発生する</summary>
        Public Event RefreshPageCount As RefreshPageCountEventHandler

        ''' <summary>
        ''' 測定単位をミリメータからミリインチに変換する
        ''' </summary>
        ''' <param name="miriMeterValue"></param>
        ''' <remarks></remarks>
        Private Function MMeterToMInch(ByVal miriMeterValue As Integer) As Integer
            ' Converts millimetres to hundredths of an inch, since 1 mm ≈ 3.937 hundredths; for
            ' example, 10 mm → CInt(39.37) = 39.
            Return CInt(miriMeterValue * 3.937)
        End Function

        ''' <summary>
        ''' 測定単位をミリインチからミリメータに変換する
        ''' </summary>
        ''' <param name="miriInchiValue"></param>
        ''' <remarks></remarks>
        Private Function MInchToMMeter(ByVal miriInchiValue As Integer) As Integer
            ' The inverse conversion; for example, 39 × 25.4 / 100 = 9.906 → 10 mm, so a round
            ' trip returns the original millimetre value here.
            Return CInt(miriInchiValue * 25.4 / 100)
        End Function

        ''' <summary>
        ''' 印刷フォントの変換率を設定する関数
        ''' 変換率は各用紙の変換率をフォントを保つように定める(A3を基準とする)
        ''' </summary>
        ''' <returns>変換率</returns>
        ''' <remarks></remarks>
        Protected Function GetFontRate() As Single
            ' A3 is the 1.0 reference and smaller papers scale fonts down; any other PaperKind,
            ' such as Letter, uses the A4 rate of 0.71.
            Select Case _document.PrintSetting.PaperSize
                Case Printing.PaperKind.A3
                    Return 1.0!
                Case Printing.PaperKind.A4
                    Return 0.71!
                Case Printing.PaperKind.B4
                    Return 0.87!
                Case Printing.PaperKind.B5
                    Return 0.61!
                Case Else
                    Return 0.71!
            End Select
        End Function

        ''' <summary>
        ''' ページ番号を初期化する
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Sub Reset()
            ' Same effect as ResetPageCount, but Overridable so subclasses can clear their own
            ' state as well.
            Me._pageNumber = 0
        End Sub

        ''' <summary>
        ''' 印刷を行う
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Print()
            ' Each page raised by _pd goes through _pd_PrintPage, so OutputMode (and PdfDocument
            ' for PDF) must be set before calling this.
            Me._pd.Print()
        End Sub

        ''' <summary>
        ''' 印刷物のページ数を表す(ReadOnly)
        ''' </summary>
        ''' <value></value>
        ''' <returns>印刷物のページ数</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property PageCount() As Integer
            Get
                ' Counts pages drawn so far rather than a precomputed total, so it reads 0 until
                ' the first page event.
                Return Me._pageNumber
            End Get
        End Property

        ''' <summary>
        ''' 文字列(印刷の名前)を返す
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Function ToString() As String
            ' Declared Overloads rather than Overrides, so this version runs only when called
            ' through a reference typed as this class; through an Object reference,
            ' Object.ToString runs.
            Return Me._pd.DocumentName
        End Function

        ''' <summary>
        ''' 印刷の名前を取得、または設定する
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DocumentName() As String
            Get
                Return Me._pd.DocumentName
            End Get
            Set(ByVal value As String)
                Me._pd.DocumentName = value
            End Set
        End Property

        ''' <summary>
        ''' 印刷領域を返す
        ''' </summary>
        ''' <param name="e">PrintPageイベントの引数</param>
        ''' <returns>印刷領域</returns>
        ''' <remarks></remarks>
        Public Function GetDrawArea(ByVal e As PrintPageEventArgs) As RectangleF

            '印刷プレビューならマージン内が描画エリアとなる。Graphicsのオリジンもマージン内に移動
            If Me._outputMode = OutputModes.Preview Then
                ' In preview the Graphics origin is already at the margin, so MarginBounds is used
                ' unchanged.
                Return e.MarginBounds
            End If

            'それ以外（主に印刷）なら用紙の物理的余白内がオリジンとなり、マージン内が描画エリアとなる
            'プレビューと印刷を統一的に扱うため、オリジンを元に戻すことはしない
            '印刷ズレ対応
            Return New RectangleF( _
                    e.MarginBounds.Left - e.PageSettings.HardMarginX, _
                    e.MarginBounds.Top - e.PageSettings.HardMarginY, _
                    e.MarginBounds.Width, _
                    e.MarginBounds.Height)

        End Function

        ''' <summary>
        ''' ページの縁
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Margins() As Margins
            Get
                ' Builds a new Margins in millimetres on each get, so changing the returned object
                ' does not change _pd.
                Return New Printing.Margins( _
                                            MInchToMMeter(_pd.DefaultPageSettings.Margins.Left), _
                                            MInchToMMeter(_pd.DefaultPageSettings.Margins.Right), _
                                            MInchToMMeter(_pd.DefaultPageSettings.Margins.Top), _
                                            MInchToMMeter(_pd.DefaultPageSettings.Margins.Bottom))
            End Get
            Set(ByVal Value As Margins)
                ' Incoming values are millimetres and are stored as hundredths of an inch; for
                ' example, 20 mm becomes 79.
                _pd.DefaultPageSettings.Margins = _
                        New Printing.Margins( _
                                            MMeterToMInch(Value.Left), _
                                            MMeterToMInch(Value.Right), _
                                            MMeterToMInch(Value.Top), _
                                            MMeterToMInch(Value.Bottom))
            End Set
        End Property

        ''' <summary>
        ''' ページの左余白
        ''' </summary>
        ''' <value></value>
        ''' <returns>ページの左余白</returns>
        ''' <remarks></remarks>
        Public Property MarginLeft() As Integer
            Get
                Return Me.MInchToMMeter(Me._pd.DefaultPageSettings.Margins.Left)
            End Get
            Set(ByVal Value As Integer)
                ' Takes millimetres, like the other margin setters.
                Me._pd.DefaultPageSettings.Margins.Left = Me.MMeterToMInch(Value)
            End Set
        End Property

        ''' <summary>
        ''' ページの上余白
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property MarginTop() As Integer
            Get
                Return Me.MInchToMMeter(Me._pd.DefaultPageSettings.Margins.Top)
            End Get
            Set(ByVal Value As Integer)
                Me._pd.DefaultPageSettings.Margins.Top = Me.MMeterToMInch(Value)
            End Set
        End Property

        ''' <summary>
        ''' ページの右余白
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property MarginRight() As Integer
            Get
                Return Me.MInchToMMeter(Me._pd.DefaultPageSettings.Margins.Right)
            End Get
            Set(ByVal Value As Integer)
                Me._pd.DefaultPageSettings.Margins.Right = Me.MMeterToMInch(Value)
            End Set
        End Property

        ''' <summary>
        ''' ページの下余白
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property MarginBottom() As Integer
            Get
                Return Me.MInchToMMeter(Me._pd.DefaultPageSettings.Margins.Bottom)
            End Get
            Set(ByVal Value As Integer)
                Me._pd.DefaultPageSettings.Margins.Bottom = Me.MMeterToMInch(Value)
            End Set
        End Property

        ''' <summary>
        ''' プリントドキュメントオブジェクト
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property PrintDocument() As System.Drawing.Printing.PrintDocument
            Get
                ' Returns the same instance the events come from, so changes made through it
                ' affect this printout.
                Return _pd
            End Get
        End Property

        ''' <summary>
        ''' ページカウントを初期化する
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ResetPageCount()
            Me._pageNumber = 0
        End Sub

        ''' <summary>出力モード</summary>
        Public Property OutputMode() As OutputModes
            Get
                Return Me._outputMode
            End Get
            Set(ByVal Value As OutputModes)
                Me._outputMode = Value
            End Set
        End Property

        ''' <summary>使用するC1PdfDocument</summary>
        Public Property PdfDocument() As C1PdfDocument
            Get
                Return Me._pdfDocument
            End Get
            Set(ByVal Value As C1PdfDocument)
                Me._pdfDocument = Value
            End Set
        End Property

        ''' <summary>
        ''' Pageカウントに関する通知を行う
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub PerformPageCountRefresh()
            ' Passes the current count; subclasses call this after drawing a page.
            RaiseEvent RefreshPageCount(Me._pageNumber)
        End Sub

        ''' <summary>
        ''' 文字列を中央に書く
        ''' </summary>
        ''' <param name="gra"></param>
        ''' <param name="text"></param>
        ''' <param name="useFont"></param>
        ''' <param name="useBrush"></param>
        ''' <param name="pt"></param>
        ''' <remarks></remarks>
        Protected Sub DrawTextCenter(ByVal gra As Graphics, ByVal text As String, ByVal useFont As Font, ByVal useBrush As Brush, ByVal pt As PointF)

            With gra
                ' Centres the text on pt in both directions; for example, text 200×40 at (500,300)
                ' is drawn at (400,280).
                Dim sz As SizeF = gra.MeasureString(text, useFont)

                .DrawString(text, useFont, useBrush, pt.X - sz.Width / 2.0!, pt.Y - sz.Height / 2.0!)

            End With

        End Sub

        ''' <summary>
        ''' ボックス内に文字列を意匠に沿って描画する
        ''' </summary>
        ''' <param name="gra"></param>
        ''' <param name="text"></param>
        ''' <param name="useFont"></param>
        ''' <param name="useBrush"></param>
        ''' <param name="rc"></param>
        ''' <param name="align"></param>
        ''' <remarks></remarks>
        Protected Sub DrawBoxAlignedText(ByVal gra As Graphics, ByVal text As String, ByVal useFont As Font, ByVal useBrush As Brush, ByVal rc As RectangleF, ByVal align As DrawTextBoxAlignIDs)

            With gra
                Dim ptDest As PointF
                Dim sz As SizeF = .MeasureString(text, useFont)

                ' Horizontal and vertical positions are chosen in two independent Select Cases, so
                ' a new enum value must be added to both or that coordinate stays 0. For example,
                ' RightBottom in rc (10,10,100,50) with text 30×12 gives x = 110 − 30 = 80 and y =
                ' 60 − 12 = 48.
                Select Case align
                    Case DrawTextBoxAlignIDs.LeftTop, DrawTextBoxAlignIDs.LeftMiddle, DrawTextBoxAlignIDs.LeftBottom
                        ptDest.X = rc.Left

                    Case DrawTextBoxAlignIDs.CenterTop, DrawTextBoxAlignIDs.CenterMiddle, DrawTextBoxAlignIDs.CenterBottom
                        ptDest.X = rc.Left + rc.Width / 2.0! - sz.Width / 2.0!

                    Case DrawTextBoxAlignIDs.RightTop, DrawTextBoxAlignIDs.RightMiddle, DrawTextBoxAlignIDs.RightBottom
                        ptDest.X = rc.Right - sz.Width

                End Select

                Select Case align
                    Case DrawTextBoxAlignIDs.LeftTop, DrawTextBoxAlignIDs.CenterTop, DrawTextBoxAlignIDs.RightTop
                        ptDest.Y = rc.Top

                    Case DrawTextBoxAlignIDs.LeftMiddle, DrawTextBoxAlignIDs.CenterMiddle, DrawTextBoxAlignIDs.RightMiddle
                        ptDest.Y = rc.Top + rc.Height / 2.0! - sz.Height / 2.0!

                    Case DrawTextBoxAlignIDs.LeftBottom, DrawTextBoxAlignIDs.CenterBottom, DrawTextBoxAlignIDs.RightBottom
                        ptDest.Y = rc.Bottom - sz.Height

                End Select

                .DrawString(text, useFont, useBrush, ptDest.X, ptDest.Y)

            End With

        End Sub

        ''' <summary>
        ''' アセンブリから画像を取得し表示する
        ''' </summary>
        ''' <param name="gra"></param>
        ''' <param name="imageName"></param>
        ''' <param name="x"></param>
        ''' <param name="y"></param>
        ''' <remarks></remarks>
        Protected Sub DrawImageFromRecource(ByVal gra As Graphics, ByVal imageName As String, ByVal x As Integer, ByVal y As Integer)

            With gra
                Dim img As Image = Me._root.ImageManager.GetImage(imageName)
                Dim height, width As Integer

                '描画する画像の縦横が逆の場合が有り
                If img.Width > img.Height Then
                    width = Me._unitSize.Width
                    height = CInt((width * img.Height) / img.Width)
                Else
                    height = Me._unitSize.Height
                    width = CInt((height * img.Width) / img.Height)
                End If

                .DrawImage(img, CInt(x - width * 0.5!), CInt(y - height * 0.5!), width, height)

            End With

        End Sub

        ''' <summary>PrintPageイベント発生時に呼ばれるイベントハンドラ</summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub _pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles _pd.PrintPage

            '印刷か印刷プレビューの場合
            If Me._outputMode <> OutputModes.PDF Then
                ' PrintPageEventHandler is reached in every mode. In PDF mode it draws into a
                ' page image instead of onto the page.
                Me.PrintPageEventHandler(sender, e)

                '出力モードがPDFの場合
            Else

                ' When no PDF document is set, nothing is drawn and HasMorePages keeps its
                ' default, so output ends after this page.
                If Not Me._pdfDocument Is Nothing Then
                    ' Mono leaves PageBounds portrait for a landscape page (MarginBounds is landscape).
                    Dim pageBounds As Rectangle = e.PageBounds
                    If e.PageSettings.Landscape AndAlso pageBounds.Width < pageBounds.Height Then
                        ' Swaps X/Y and width/height so the bitmap and PDF page come out
                        ' landscape.
                        pageBounds = New Rectangle(pageBounds.Y, pageBounds.X, pageBounds.Height, pageBounds.Width)
                    End If
                    '1インチ単位の描画領域矩形を作成する
                    Dim drawRect As New RectangleF( _
                                                                        pageBounds.X / 100.0F, _
                                                                        pageBounds.Y / 100.0F, _
                                                                        pageBounds.Width / 100.0F, _
                                                                        pageBounds.Height / 100.0F)
                    ' The page is drawn onto a bitmap of _pdfResolution dots per inch: a Metafile
                    ' made from the print Graphics' HDC records nothing under Mono's libgdiplus.
                    ' At 100 dots per inch a pixel is the 1/100 inch of the print Graphics, and the
                    ' transform scales it up to the bitmap's dots.
                    Dim mf As New Bitmap(CInt(drawRect.Width * _pdfResolution), CInt(drawRect.Height * _pdfResolution))
                    ' Sizing example: Letter landscape is 1100×850 hundredths, or 11×8.5 inches,
                    ' which gives a 1650×1275 pixel bitmap.
                    mf.SetResolution(100, 100)

                    '描画対象Graphicsオブジェクトを作成する(印刷と同じ1/100インチ単位)
                    Dim g As Graphics = Graphics.FromImage(mf)
                    ' Fills the bitmap white so any area the handler leaves undrawn is not
                    ' transparent in the PDF image.
                    g.Clear(Color.White)
                    g.PageUnit = GraphicsUnit.Pixel
                    ' Scales by 1.5 so the subclass's 1/100-inch coordinates land on bitmap dots;
                    ' for example, (100,100) maps to pixel (150,150).
                    g.ScaleTransform(_pdfResolution / 100.0F, _pdfResolution / 100.0F)

                    '新しい描画対象Graphicsを使用した印刷イベント用引数を作成する
                    'なお、新しいオブジェクトには印刷範囲(PageBounds)印刷可能範囲(MarginBounds)印刷設定(PageSettings)が必要
                    Dim subArgs As New System.Drawing.Printing.PrintPageEventArgs(g, e.MarginBounds, pageBounds, e.PageSettings)

                    'メソッドの再呼び出しを行い、その結果をビットマップ上に直接描画する
                    Me.PrintPageEventHandler(sender, subArgs)

                    ' Copies the handler's decisions back so the real PrintDocument continues or
                    ' stops exactly as the subclass asked.
                    e.HasMorePages = subArgs.HasMorePages
                    e.Cancel = subArgs.Cancel

                    'ビットマップのGraphicsは使用済みなので開放しておく
                    g.Dispose()

                    ' g was disposed above so the drawing is complete before the page image is
                    ' drawn into the PDF. mf is disposed only after DrawImage has used it.
                    With Me._pdfDocument
                        'PDFに対し新ページと、ページサイズ(1インチあたり72ピクセルのため変換)を与える
                        .NewPage()
                        ' Converts inches to PDF points at 72 per inch; for example, 11×8.5 inches
                        ' becomes 792×612.
                        .PageSize = New SizeF(drawRect.Width * 72.0!, drawRect.Height * 72.0!)

                        'PDFにビットマップを描画する
                        Me._pdfDocument.DrawImage(mf, _pdfDocument.PageRectangle)

                        'ビットマップは使用済みなので開放しておく
                        mf.Dispose()

                    End With

                End If

            End If

        End Sub

#Region "Nested types: ColumnInfo, DrawTextBoxAlignIDs"

        ''' <summary>
        ''' 1列の情報を提供する
        ''' </summary>
        ''' <remarks></remarks>
        Protected Structure ColumnInfo
            Public Left As Single
            Public Width As Single
            Public Right As Single
            Public Center As Single
            ''' <summary>
            ''' Right and Center are computed only here, so assigning Left or Width afterwards
            ''' leaves them stale. For example, left 10 and width 30 give right 40 and centre 25.
            ''' </summary>
            Public Sub New(ByVal leftValue As Single, ByVal widthValue As Single)
                Me.Left = leftValue
                Me.Width = widthValue
                Right = leftValue + widthValue
                Center = leftValue + (Me.Width / 2.0!)
            End Sub

        End Structure

        ''' <summary>
        ''' ボックス内の文字描画基準
        ''' </summary>
        ''' <remarks></remarks>
        Protected Enum DrawTextBoxAlignIDs As Integer
            LeftTop
            LeftMiddle
            LeftBottom
            CenterTop
            CenterMiddle
            CenterBottom
            RightTop
            RightMiddle
            RightBottom
        End Enum

#End Region

    End Class

End Namespace
