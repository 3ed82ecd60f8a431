' Stand-in for the ComponentOne FlexGrid control: the control itself (drawing, selection,
' editing, scrolling, layout strings). The layout string format is described in C1FlexGrid.vb.

Namespace C1.Win.C1FlexGrid

    Public Class C1FlexGrid
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _rows As RowCollection
        Private ReadOnly _cols As ColumnCollection
        Private ReadOnly _styles As CellStyleCollection
        Private ReadOnly _mergedRanges As CellRangeCollection
        Private ReadOnly _vScroll As New VScrollBar
        Private ReadOnly _hScroll As New HScrollBar
        Private _redraw As Boolean = True
        Private _row As Integer = -1
        Private _col As Integer = -1
        Private _rowSel As Integer = -1
        Private _colSel As Integer = -1
        Private _editor As Control
        Private _editRow As Integer
        Private _editCol As Integer
        Private _columnInfo As String = ""
        Private _styleInfo As String = ""
        Private _borderStyle As Util.BaseControls.BorderStyleEnum = Util.BaseControls.BorderStyleEnum.FixedSingle
        Private _scrollBars As ScrollBars = ScrollBars.Both

        Public Event BeforeEdit As RowColEventHandler
        Public Event AfterEdit As RowColEventHandler
        Public Event CellChanged As RowColEventHandler
        Public Event AfterRowColChange As RangeEventHandler
        Public Event SelChange As EventHandler

        Public Sub New()
            _styles = New CellStyleCollection(Me)
            _rows = New RowCollection(Me)
            _cols = New ColumnCollection(Me)
            _mergedRanges = New CellRangeCollection(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            BackColor = SystemColors.Window
            ' The real grid starts with 50 rows and 10 columns, one fixed of each. This stub
            ' starts with 2 of each.
            _rows.Count = 2
            _cols.Count = 2
            _vScroll.Dock = DockStyle.Right
            _hScroll.Dock = DockStyle.Bottom
            AddHandler _vScroll.ValueChanged, Sub() Invalidate()
            AddHandler _hScroll.ValueChanged, Sub() Invalidate()
            Controls.Add(_vScroll)
            Controls.Add(_hScroll)
        End Sub

#Region "Properties"

        Public ReadOnly Property Rows As RowCollection
            Get
                Return _rows
            End Get
        End Property

        Public ReadOnly Property Cols As ColumnCollection
            Get
                Return _cols
            End Get
        End Property

        Public ReadOnly Property Styles As CellStyleCollection
            Get
                Return _styles
            End Get
        End Property

        Public ReadOnly Property MergedRanges As CellRangeCollection
            Get
                Return _mergedRanges
            End Get
        End Property

        ''' <summary>
        ''' AllowDragging, AllowSorting, AutoGenerateColumns, AutoResize and ShowSortPosition are
        ''' only stored and never read in this stub, and ScrollOptions is read only for
        ''' AlwaysVisible. The real grid acts on them, for example sorting a column when its heading
        ''' is clicked and moving columns the user drags. Here a click in a fixed cell does nothing.
        ''' </summary>
        Public Property AllowDragging As AllowDraggingEnum
        Public Property AllowEditing As Boolean = True
        Public Property AllowMerging As AllowMergingEnum = AllowMergingEnum.None
        Public Property AllowResizing As AllowResizingEnum = AllowResizingEnum.Columns
        Public Property AllowSorting As AllowSortingEnum
        Public Property AutoClipboard As Boolean
        Public Property AutoGenerateColumns As Boolean = True
        Public Property AutoResize As Boolean = True
        Public Property ComboList As String = ""
        Public Property HighLight As HighLightEnum = HighLightEnum.Always
        Public Property KeyActionEnter As KeyActionEnum = KeyActionEnum.MoveDown
        Public Property ScrollOptions As ScrollFlags
        Public Property SelectionMode As SelectionModeEnum
        Public Property ShowSortPosition As ShowSortPositionEnum

        Public Property BorderStyle As Util.BaseControls.BorderStyleEnum
            Get
                Return _borderStyle
            End Get
            Set(value As Util.BaseControls.BorderStyleEnum)
                _borderStyle = value
                Invalidate()
            End Set
        End Property

        Public Property ScrollBars As ScrollBars
            Get
                Return _scrollBars
            End Get
            Set(value As ScrollBars)
                _scrollBars = value
                LayoutChanged()
            End Set
        End Property

        ''' <summary>False stops drawing while many cells change; True draws again.</summary>
        Public Property Redraw As Boolean
            Get
                Return _redraw
            End Get
            Set(value As Boolean)
                _redraw = value
                If value Then LayoutChanged()
            End Set
        End Property

        ''' <summary>The cursor row (-1 for none).</summary>
        Public Property Row As Integer
            Get
                Return _row
            End Get
            Set(value As Integer)
                [Select](value, _col)
            End Set
        End Property

        ''' <summary>The cursor column (-1 for none).</summary>
        Public Property Col As Integer
            Get
                Return _col
            End Get
            Set(value As Integer)
                [Select](_row, value)
            End Set
        End Property

        Public ReadOnly Property RowSel As Integer
            Get
                Return _rowSel
            End Get
        End Property

        Public ReadOnly Property ColSel As Integer
            Get
                Return _colSel
            End Get
        End Property

        Public ReadOnly Property Selection As CellRange
            Get
                Return New CellRange(Me, _row, _col, _rowSel, _colSel)
            End Get
        End Property

        ''' <summary>Column layout in the plain format described in C1FlexGrid.vb.</summary>
        Public Property ColumnInfo As String
            Get
                Return _columnInfo
            End Get
            Set(value As String)
                _columnInfo = If(value, "")
                ApplyColumnInfo(_columnInfo)
            End Set
        End Property

        ''' <summary>Styles in the plain format described in C1FlexGrid.vb.</summary>
        Public Property StyleInfo As String
            Get
                Return _styleInfo
            End Get
            Set(value As String)
                _styleInfo = If(value, "")
                ApplyStyleInfo(_styleInfo)
            End Set
        End Property

        Default Public Property Item(row As Integer, col As Integer) As Object
            Get
                Return GetData(row, col)
            End Get
            Set(value As Object)
                SetData(row, col, value)
            End Set
        End Property

#End Region

#Region "Data"

        Public Function GetData(row As Integer, col As Integer) As Object
            Return _rows(row).GetCell(col)
        End Function

        Public Function GetDataDisplay(row As Integer, col As Integer) As String
            Dim v As Object = GetData(row, col)
            If v Is Nothing OrElse TypeOf v Is DBNull Then
                If row = 0 AndAlso col < _cols.Count AndAlso _cols(col).Caption IsNot Nothing Then Return _cols(col).Caption
                Return ""
            End If
            If TypeOf v Is Boolean Then Return If(CBool(v), "True", "False")
            Return Convert.ToString(v, CultureInfo.CurrentCulture)
        End Function

        Public Function SetData(row As Integer, col As Integer, value As Object) As Boolean
            Return SetData(row, col, value, True)
        End Function

        ''' <summary>
        ''' Stores a value in a cell. With coerce, a value is converted to the column's (or the
        ''' cell style's) data type; a value that does not convert is refused (False).
        ''' </summary>
        Public Function SetData(row As Integer, col As Integer, value As Object, coerce As Boolean) As Boolean
            If col >= _cols.Count Then Throw New ArgumentOutOfRangeException(NameOf(col))
            If coerce AndAlso value IsNot Nothing AndAlso Not TypeOf value Is DBNull Then
                Dim t As Type = GetDataType(row, col)
                If t IsNot Nothing AndAlso Not t.IsInstanceOfType(value) Then
                    If TypeOf value Is String AndAlso CStr(value) = "" AndAlso t IsNot GetType(String) Then
                        value = Nothing
                    Else
                        Try
                            value = Convert.ChangeType(value, t, CultureInfo.CurrentCulture)
                        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                            Return False
                        End Try
                    End If
                End If
            End If
            Dim r As Row = _rows(row)
            Dim old As Object = r.GetCell(col)
            r.SetCell(col, value)
            If _redraw Then Invalidate()
            If Not Object.Equals(old, value) Then RaiseEvent CellChanged(Me, New RowColEventArgs(row, col))
            Return True
        End Function

        Private Function GetDataType(row As Integer, col As Integer) As Type
            Dim cs As CellStyle = _rows(row).GetCellStyle(col)
            If cs IsNot Nothing AndAlso cs.DataType IsNot Nothing Then Return cs.DataType
            If row < _rows.Fixed Then Return Nothing
            Return _cols(col).DataType
        End Function

        Public Function GetCellRange(row As Integer, col As Integer) As CellRange
            Return New CellRange(Me, row, col, row, col)
        End Function

        Public Function GetCellRange(row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer) As CellRange
            Return New CellRange(Me, row1, col1, row2, col2)
        End Function

        Public Sub Clear()
            Clear(ClearFlags.All)
        End Sub

        ''' <summary>
        ''' Clears the data, styles or row data of every cell; ClearFlags.All drops the merged
        ''' ranges too. The column and row layout stays.
        ''' </summary>
        Public Sub Clear(flags As ClearFlags)
            If flags = ClearFlags.All Then _mergedRanges.Clear()
            If _rows.Count = 0 OrElse _cols.Count = 0 Then Return
            GetCellRange(0, 0, _rows.Count - 1, _cols.Count - 1).Clear(flags)
        End Sub

        ''' <summary>Widens each column to its widest text.</summary>
        Public Sub AutoSizeCols()
            Using g As Graphics = CreateGraphics()
                For c As Integer = 0 To _cols.Count - 1
                    Dim w As Integer = 0
                    For r As Integer = 0 To _rows.Count - 1
                        Dim m As CellRange = GetMergedRange(r, c)
                        If m.c1 <> m.c2 Then Continue For
                        Dim text As String = GetDataDisplay(r, c)
                        If text = "" Then Continue For
                        Dim sz As SizeF = g.MeasureString(text, Font)
                        w = Math.Max(w, CInt(Math.Ceiling(sz.Width)) + 6)
                    Next
                    If w > 0 Then _cols(c).Width = w
                Next
            End Using
        End Sub

#End Region

#Region "Layout strings"

        Friend Shared Function ParseColor(text As String) As Color
            Dim parts() As String = text.Split(","c)
            If parts.Length >= 3 Then
                Return Color.FromArgb(CInt(parts(0).Trim()), CInt(parts(1).Trim()), CInt(parts(2).Trim()))
            End If
            Return ColorTranslator.FromHtml(text.Trim())
        End Function

        Private Shared Iterator Function LayoutLines(text As String) As IEnumerable(Of String)
            For Each line As String In text.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                line = line.Trim()
                If line = "" OrElse line.StartsWith("'") Then Continue For
                Yield line
            Next
        End Function

        Private Shared Function ParsePairs(text As String) As Dictionary(Of String, String)
            Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each part As String In text.Split(";"c)
                Dim eq As Integer = part.IndexOf("="c)
                If eq > 0 Then d(part.Substring(0, eq).Trim()) = part.Substring(eq + 1).Trim()
            Next
            Return d
        End Function

        Private Sub ApplyColumnInfo(text As String)
            Dim first As Boolean = True
            For Each line As String In LayoutLines(text)
                If first Then
                    first = False
                    Dim head As Dictionary(Of String, String) = ParsePairs(line)
                    If head.ContainsKey("Count") Then _cols.Count = Integer.Parse(head("Count"), CultureInfo.InvariantCulture)
                    If head.ContainsKey("Fixed") Then _cols.Fixed = Integer.Parse(head("Fixed"), CultureInfo.InvariantCulture)
                    Continue For
                End If
                Dim colon As Integer = line.IndexOf(":"c)
                If colon <= 0 Then Throw New FormatException("ColumnInfo line without a column index: " & line)
                Dim index As Integer = Integer.Parse(line.Substring(0, colon).Trim(), CultureInfo.InvariantCulture)
                If index >= _cols.Count Then _cols.Count = index + 1
                Dim c As Column = _cols(index)
                For Each kv As KeyValuePair(Of String, String) In ParsePairs(line.Substring(colon + 1))
                    Select Case kv.Key.ToLowerInvariant()
                        Case "width" : c.Width = Integer.Parse(kv.Value, CultureInfo.InvariantCulture)
                        Case "caption" : c.Caption = kv.Value
                        Case "textalign" : c.TextAlign = CType([Enum].Parse(GetType(TextAlignEnum), kv.Value, True), TextAlignEnum)
                        Case "datatype" : c.DataType = Type.GetType(kv.Value, True, True)
                        Case "editmask" : c.EditMask = kv.Value
                        Case "visible" : c.Visible = Boolean.Parse(kv.Value)
                        Case "allowediting" : c.AllowEditing = Boolean.Parse(kv.Value)
                        Case "allowmerging" : c.AllowMerging = Boolean.Parse(kv.Value)
                    End Select
                Next
            Next
            LayoutChanged()
        End Sub

        Private Sub ApplyStyleInfo(text As String)
            For Each line As String In LayoutLines(text)
                Dim colon As Integer = line.IndexOf(":"c)
                If colon <= 0 Then Throw New FormatException("StyleInfo line without a style name: " & line)
                _styles.Add(line.Substring(0, colon).Trim()).Parse(ParsePairs(line.Substring(colon + 1)))
            Next
            Invalidate()
        End Sub

#End Region

#Region "Merging"

        ''' <summary>The merged block holding a cell, or the cell alone.</summary>
        Public Function GetMergedRange(row As Integer, col As Integer) As CellRange
            Dim found As CellRange
            If AllowMerging <> AllowMergingEnum.None AndAlso _mergedRanges.Find(row, col, found) Then
                Return New CellRange(Me, Math.Max(found.r1, 0), Math.Max(found.c1, 0), Math.Min(found.r2, _rows.Count - 1), Math.Min(found.c2, _cols.Count - 1))
            End If
            If AllowMerging = AllowMergingEnum.None OrElse AllowMerging = AllowMergingEnum.Custom Then Return GetCellRange(row, col)
            If AllowMerging = AllowMergingEnum.FixedOnly AndAlso row >= _rows.Fixed AndAlso col >= _cols.Fixed Then Return GetCellRange(row, col)
            Dim text As String = GetDataDisplay(row, col)
            If text = "" Then Return GetCellRange(row, col)
            Dim r1 As Integer = row, r2 As Integer = row, c1 As Integer = col, c2 As Integer = col
            ' Cells merge down a column whose AllowMerging is set; header (fixed row) cells
            ' merge with equal neighbours both ways.
            Dim headerRow As Boolean = row < _rows.Fixed
            If _cols(col).AllowMerging OrElse headerRow Then
                While r1 > 0 AndAlso SameCellsAbove(r1, col, text)
                    r1 -= 1
                End While
                While r2 < _rows.Count - 1 AndAlso SameCellsAbove(r2 + 1, col, text)
                    r2 += 1
                End While
            End If
            If r1 = r2 AndAlso headerRow Then
                While c1 > 0 AndAlso _cols(c1 - 1).Visible AndAlso GetDataDisplay(row, c1 - 1) = text
                    c1 -= 1
                End While
                While c2 < _cols.Count - 1 AndAlso GetDataDisplay(row, c2 + 1) = text
                    c2 += 1
                End While
            End If
            Return New CellRange(Me, r1, c1, r2, c2)
        End Function

        ''' <summary>True when cell (row, col) merges with the one above it.</summary>
        Private Function SameCellsAbove(row As Integer, col As Integer, text As String) As Boolean
            If GetDataDisplay(row - 1, col) <> text OrElse GetDataDisplay(row, col) <> text Then Return False
            If (row < _rows.Fixed) <> (row - 1 < _rows.Fixed) Then Return False
            If AllowMerging = AllowMergingEnum.RestrictCols OrElse AllowMerging = AllowMergingEnum.RestrictBoth Then
                ' A cell merges down only where the merging columns to its left merge too.
                For c As Integer = 0 To col - 1
                    If _cols(c).AllowMerging AndAlso GetDataDisplay(row - 1, c) <> GetDataDisplay(row, c) Then Return False
                Next
            End If
            Return True
        End Function

#End Region

#Region "Geometry"

        Friend Sub LayoutChanged()
            If _rows Is Nothing OrElse _cols Is Nothing Then Return
            KeepCursorInside()
            If Not _redraw Then Return
            UpdateScrollBars()
            Invalidate()
        End Sub

        ''' <summary>
        ''' Keeps the cursor on a scrollable cell: the first one while it has none, the nearest
        ''' one after rows or columns go; -1 while the grid has no scrollable cell.
        ''' </summary>
        Private Sub KeepCursorInside()
            If _rows.Count <= _rows.Fixed OrElse _cols.Count <= _cols.Fixed Then
                _row = -1
                _col = -1
            Else
                _row = If(_row < _rows.Fixed, _rows.Fixed, Math.Min(_row, _rows.Count - 1))
                _col = If(_col < _cols.Fixed, _cols.Fixed, Math.Min(_col, _cols.Count - 1))
            End If
            _rowSel = _row
            _colSel = If(SelectionMode = SelectionModeEnum.Row AndAlso _row >= 0, _cols.Count - 1, _col)
        End Sub

        Private ReadOnly Property BorderWidth As Integer
            Get
                Select Case _borderStyle
                    Case Util.BaseControls.BorderStyleEnum.None : Return 0
                    Case Util.BaseControls.BorderStyleEnum.Light3D : Return 2
                    Case Else : Return 1
                End Select
            End Get
        End Property

        Private Function RowTop(row As Integer) As Integer
            Dim y As Integer = BorderWidth
            For r As Integer = 0 To row - 1
                y += _rows(r).HeightDisplay
                If r = _rows.Fixed - 1 Then y -= _vScroll.Value
            Next
            If row < _rows.Fixed Then Return y
            If _rows.Fixed = 0 Then y -= _vScroll.Value
            Return y
        End Function

        Private Function ColLeft(col As Integer) As Integer
            Dim x As Integer = BorderWidth
            For c As Integer = 0 To col - 1
                x += _cols(c).WidthDisplay
                If c = _cols.Fixed - 1 Then x -= _hScroll.Value
            Next
            If col < _cols.Fixed Then Return x
            If _cols.Fixed = 0 Then x -= _hScroll.Value
            Return x
        End Function

        Private Function FixedHeight() As Integer
            Dim h As Integer = 0
            For r As Integer = 0 To Math.Min(_rows.Fixed, _rows.Count) - 1
                h += _rows(r).HeightDisplay
            Next
            Return h
        End Function

        Private Function FixedWidth() As Integer
            Dim w As Integer = 0
            For c As Integer = 0 To Math.Min(_cols.Fixed, _cols.Count) - 1
                w += _cols(c).WidthDisplay
            Next
            Return w
        End Function

        ''' <summary>The client rectangle of a cell, merged block included.</summary>
        Public Function GetCellRect(row As Integer, col As Integer) As Rectangle
            Dim m As CellRange = GetMergedRange(row, col)
            Dim x As Integer = ColLeft(m.c1)
            Dim y As Integer = RowTop(m.r1)
            Dim w As Integer = 0, h As Integer = 0
            For c As Integer = m.c1 To m.c2
                w += _cols(c).WidthDisplay
            Next
            For r As Integer = m.r1 To m.r2
                h += _rows(r).HeightDisplay
            Next
            Return New Rectangle(x, y, w, h)
        End Function

        Private Function DataArea() As Rectangle
            Dim b As Integer = BorderWidth
            Dim w As Integer = ClientSize.Width - 2 * b - If(_vScroll.Visible, _vScroll.Width, 0)
            Dim h As Integer = ClientSize.Height - 2 * b - If(_hScroll.Visible, _hScroll.Height, 0)
            Return New Rectangle(b, b, Math.Max(w, 0), Math.Max(h, 0))
        End Function

        Private Sub UpdateScrollBars()
            Dim totalH As Integer = 0
            For r As Integer = _rows.Fixed To _rows.Count - 1
                totalH += _rows(r).HeightDisplay
            Next
            Dim totalW As Integer = 0
            For c As Integer = _cols.Fixed To _cols.Count - 1
                totalW += _cols(c).WidthDisplay
            Next
            Dim always As Boolean = (ScrollOptions And ScrollFlags.AlwaysVisible) <> 0
            Dim b As Integer = BorderWidth
            Dim availH As Integer = ClientSize.Height - 2 * b - FixedHeight()
            Dim availW As Integer = ClientSize.Width - 2 * b - FixedWidth()
            Dim wantV As Boolean = (_scrollBars And ScrollBars.Vertical) <> 0 AndAlso (always OrElse totalH > availH)
            If wantV Then availW -= _vScroll.Width
            Dim wantH As Boolean = (_scrollBars And ScrollBars.Horizontal) <> 0 AndAlso (always OrElse totalW > availW)
            If wantH Then availH -= _hScroll.Height
            If Not wantV AndAlso (_scrollBars And ScrollBars.Vertical) <> 0 AndAlso totalH > availH Then
                wantV = True
                availW -= _vScroll.Width
            End If
            SetScroll(_vScroll, wantV, totalH, availH, _rows.DefaultSize)
            SetScroll(_hScroll, wantH, totalW, availW, _cols.DefaultSize)
        End Sub

        Private Shared Sub SetScroll(bar As ScrollBar, show As Boolean, total As Integer, avail As Integer, small As Integer)
            Dim range As Integer = Math.Max(total - Math.Max(avail, 0), 0)
            bar.Visible = show
            bar.Minimum = 0
            bar.SmallChange = Math.Max(small, 1)
            bar.LargeChange = Math.Max(avail, 1)
            bar.Maximum = range + bar.LargeChange - 1
            If bar.Value > range Then bar.Value = range
            If Not show Then bar.Value = 0
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            LayoutChanged()
        End Sub

        ''' <summary>The cell under a client point, or False outside the cells.</summary>
        Public Function HitTest(pt As Point, ByRef row As Integer, ByRef col As Integer) As Boolean
            ' The real grid's HitTest takes a point and returns a HitTestInfo object. This form,
            ' with ByRef row and column, belongs to the stub alone.
            Dim area As Rectangle = DataArea()
            If Not area.Contains(pt) Then Return False
            row = -1
            col = -1
            Dim fh As Integer = FixedHeight(), fw As Integer = FixedWidth()
            For r As Integer = 0 To _rows.Count - 1
                Dim top As Integer = RowTop(r)
                If r >= _rows.Fixed AndAlso top + _rows(r).HeightDisplay <= area.Top + fh Then Continue For
                If pt.Y >= top AndAlso pt.Y < top + _rows(r).HeightDisplay Then
                    row = r
                    Exit For
                End If
            Next
            For c As Integer = 0 To _cols.Count - 1
                Dim left As Integer = ColLeft(c)
                If c >= _cols.Fixed AndAlso left + _cols(c).WidthDisplay <= area.Left + fw Then Continue For
                If _cols(c).WidthDisplay > 0 AndAlso pt.X >= left AndAlso pt.X < left + _cols(c).WidthDisplay Then
                    col = c
                    Exit For
                End If
            Next
            Return row >= 0 AndAlso col >= 0
        End Function

        Private Sub ShowCell(row As Integer, col As Integer)
            Dim area As Rectangle = DataArea()
            If row >= _rows.Fixed AndAlso _vScroll.Visible Then
                Dim top As Integer = RowTop(row), bottom As Integer = top + _rows(row).HeightDisplay
                If top < area.Top + FixedHeight() Then
                    _vScroll.Value = Math.Max(0, _vScroll.Value - (area.Top + FixedHeight() - top))
                ElseIf bottom > area.Bottom Then
                    _vScroll.Value = Math.Min(_vScroll.Maximum - _vScroll.LargeChange + 1, _vScroll.Value + bottom - area.Bottom)
                End If
            End If
            If col >= _cols.Fixed AndAlso _hScroll.Visible Then
                Dim left As Integer = ColLeft(col), right As Integer = left + _cols(col).WidthDisplay
                If left < area.Left + FixedWidth() Then
                    _hScroll.Value = Math.Max(0, _hScroll.Value - (area.Left + FixedWidth() - left))
                ElseIf right > area.Right Then
                    _hScroll.Value = Math.Min(_hScroll.Maximum - _hScroll.LargeChange + 1, _hScroll.Value + right - area.Right)
                End If
            End If
        End Sub

#End Region

#Region "Drawing"

        Private Function StyleChain(row As Integer, col As Integer) As CellStyle()
            Dim isFixed As Boolean = row < _rows.Fixed OrElse col < _cols.Fixed
            Dim baseStyle As CellStyle = If(isFixed, _styles.Fixed, _styles.Normal)
            Dim colStyle As CellStyle = If(isFixed, Nothing, _cols(col).StyleOrNothing)
            Return {_rows(row).GetCellStyle(col), colStyle, baseStyle}
        End Function

        ''' <summary>The first value set along the chain of styles (each with its parents).</summary>
        Private Shared Function Pick(Of T As Structure)(chain As CellStyle(), getter As Func(Of CellStyle, T?), fallback As T) As T
            For Each s As CellStyle In chain
                While s IsNot Nothing
                    Dim v As T? = getter(s)
                    If v.HasValue Then Return v.Value
                    s = s.Parent
                End While
            Next
            Return fallback
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If Not _redraw Then Return
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            Dim area As Rectangle = DataArea()
            Dim fh As Integer = FixedHeight(), fw As Integer = FixedWidth()
            Dim done As New HashSet(Of Long)
            ' Scrolling cells first, then fixed columns, fixed rows and the corner over them.
            For pass As Integer = 0 To 3
                Dim fixedRows As Boolean = (pass And 2) <> 0
                Dim fixedCols As Boolean = (pass And 1) <> 0
                Dim clip As Rectangle = Rectangle.FromLTRB(If(fixedCols, area.Left, area.Left + fw), If(fixedRows, area.Top, area.Top + fh),
                                                           If(fixedCols, area.Left + fw, area.Right), If(fixedRows, area.Top + fh, area.Bottom))
                clip.Intersect(area)
                If clip.Width <= 0 OrElse clip.Height <= 0 Then Continue For
                g.SetClip(clip)
                For r As Integer = If(fixedRows, 0, _rows.Fixed) To If(fixedRows, Math.Min(_rows.Fixed, _rows.Count), _rows.Count) - 1
                    Dim top As Integer = RowTop(r)
                    If top > clip.Bottom Then Exit For
                    If top + _rows(r).HeightDisplay < clip.Top Then Continue For
                    For c As Integer = If(fixedCols, 0, _cols.Fixed) To If(fixedCols, Math.Min(_cols.Fixed, _cols.Count), _cols.Count) - 1
                        If _cols(c).WidthDisplay = 0 Then Continue For
                        Dim m As CellRange = GetMergedRange(r, c)
                        If Not done.Add((CLng(pass) << 40) Or (CLng(m.r1) << 20) Or m.c1) Then Continue For
                        PaintCell(g, m)
                    Next
                Next
            Next
            g.ResetClip()
            Select Case _borderStyle
                Case Util.BaseControls.BorderStyleEnum.FixedSingle
                    ControlPaint.DrawBorder(g, ClientRectangle, SystemColors.WindowFrame, ButtonBorderStyle.Solid)
                Case Util.BaseControls.BorderStyleEnum.Light3D
                    ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.SunkenOuter)
            End Select
        End Sub

        Private Sub PaintCell(g As Graphics, m As CellRange)
            Dim rect As Rectangle = GetCellRect(m.r1, m.c1)
            Dim chain As CellStyle() = StyleChain(m.r1, m.c1)
            Dim isFixed As Boolean = m.r1 < _rows.Fixed OrElse m.c1 < _cols.Fixed
            Dim back As Color = Pick(chain, Function(s) s._backColor, BackColor)
            Dim fore As Color = Pick(chain, Function(s) s._foreColor, ForeColor)
            Dim colAlign As TextAlignEnum? = If(Not isFixed AndAlso _cols(m.c1).HasTextAlign, _cols(m.c1).TextAlign, CType(Nothing, TextAlignEnum?))
            Dim align As TextAlignEnum = Pick({chain(0), chain(1)}, Function(s) s._textAlign, If(colAlign, Pick({chain(2)}, Function(s) s._textAlign, TextAlignEnum.LeftCenter)))
            Dim wrap As Boolean = Pick(chain, Function(s) s._wordWrap, False)
            Dim borderColor As Color = Pick(chain, Function(s) s.Border._color, If(isFixed, SystemColors.ControlDark, SystemColors.ControlLight))
            Dim borderDir As BorderDirEnum = Pick(chain, Function(s) s.Border._direction, BorderDirEnum.Both)
            If Not isFixed AndAlso IsSelected(m) Then
                ' Selected cells always take the system highlight colours here. The real grid
                ' takes them from its Highlight style, which this stub lacks.
                back = SystemColors.Highlight
                fore = SystemColors.HighlightText
            End If
            Using b As New SolidBrush(back)
                g.FillRectangle(b, rect)
            End Using
            Using p As New Pen(borderColor)
                If borderDir = BorderDirEnum.Both OrElse borderDir = BorderDirEnum.Horizontal OrElse borderDir = BorderDirEnum.All Then
                    g.DrawLine(p, rect.Left, rect.Bottom - 1, rect.Right - 1, rect.Bottom - 1)
                End If
                If borderDir = BorderDirEnum.Both OrElse borderDir = BorderDirEnum.Vertical OrElse borderDir = BorderDirEnum.All Then
                    g.DrawLine(p, rect.Right - 1, rect.Top, rect.Right - 1, rect.Bottom - 1)
                End If
                If borderDir = BorderDirEnum.All Then
                    g.DrawLine(p, rect.Left, rect.Top, rect.Right - 1, rect.Top)
                    g.DrawLine(p, rect.Left, rect.Top, rect.Left, rect.Bottom - 1)
                End If
            End Using
            If m.r1 = _row AndAlso m.c1 = _col AndAlso Focused AndAlso Not isFixed Then
                ControlPaint.DrawFocusRectangle(g, Rectangle.Inflate(rect, -1, -1))
            End If
            Dim text As String = GetDataDisplay(m.r1, m.c1)
            If text = "" Then Return
            Using sf As New StringFormat(StringFormatFlags.LineLimit)
                Select Case align
                    Case TextAlignEnum.LeftTop, TextAlignEnum.CenterTop, TextAlignEnum.RightTop : sf.LineAlignment = StringAlignment.Near
                    Case TextAlignEnum.LeftBottom, TextAlignEnum.CenterBottom, TextAlignEnum.RightBottom : sf.LineAlignment = StringAlignment.Far
                    Case Else : sf.LineAlignment = StringAlignment.Center
                End Select
                Select Case align
                    Case TextAlignEnum.CenterTop, TextAlignEnum.CenterCenter, TextAlignEnum.CenterBottom : sf.Alignment = StringAlignment.Center
                    Case TextAlignEnum.RightTop, TextAlignEnum.RightCenter, TextAlignEnum.RightBottom : sf.Alignment = StringAlignment.Far
                    Case Else : sf.Alignment = StringAlignment.Near
                End Select
                If Not wrap AndAlso Not text.Contains(vbLf) Then
                    sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.NoWrap
                    sf.Trimming = StringTrimming.EllipsisCharacter
                End If
                Using b As New SolidBrush(fore)
                    g.DrawString(text, Font, b, RectangleF.Inflate(rect, -2, -1), sf)
                End Using
            End Using
        End Sub

        Private Function IsSelected(m As CellRange) As Boolean
            If HighLight = HighLightEnum.Never OrElse _row < 0 Then Return False
            If HighLight = HighLightEnum.WithFocus AndAlso Not ContainsFocus Then Return False
            Dim sel As CellRange = Selection
            If SelectionMode = SelectionModeEnum.Row Then
                Return m.r1 <= sel.r2 AndAlso m.r2 >= sel.r1
            End If
            ' The cursor cell itself keeps the normal colours unless more cells are selected.
            If sel.r1 = sel.r2 AndAlso sel.c1 = sel.c2 Then Return False
            Return m.r1 <= sel.r2 AndAlso m.r2 >= sel.r1 AndAlso m.c1 <= sel.c2 AndAlso m.c2 >= sel.c1
        End Function

#End Region

#Region "Selection and keys"

        ''' <summary>Moves the cursor to a cell, raising AfterRowColChange and SelChange.</summary>
        Public Overloads Sub [Select](row As Integer, col As Integer)
            [Select](row, col, row, col)
        End Sub

        Public Overloads Sub [Select](row As Integer, col As Integer, rowSel As Integer, colSel As Integer)
            FinishEditing(True)
            Dim oldRange As CellRange = GetCellRange(_row, _col)
            Dim oldSel As CellRange = Selection
            _row = Math.Min(row, _rows.Count - 1)
            _col = Math.Min(col, _cols.Count - 1)
            _rowSel = Math.Min(rowSel, _rows.Count - 1)
            _colSel = Math.Min(colSel, _cols.Count - 1)
            If SelectionMode = SelectionModeEnum.Row AndAlso _cols.Count > 0 Then
                _colSel = _cols.Count - 1
            End If
            If _row >= 0 AndAlso _col >= 0 Then ShowCell(_row, _col)
            Invalidate()
            Dim newRange As CellRange = GetCellRange(_row, _col)
            If oldRange.r1 <> newRange.r1 OrElse oldRange.c1 <> newRange.c1 Then
                RaiseEvent AfterRowColChange(Me, New RangeEventArgs(oldRange, newRange))
            End If
            Dim newSel As CellRange = Selection
            If oldSel.r1 <> newSel.r1 OrElse oldSel.r2 <> newSel.r2 OrElse oldSel.c1 <> newSel.c1 OrElse oldSel.c2 <> newSel.c2 Then
                RaiseEvent SelChange(Me, EventArgs.Empty)
            End If
        End Sub

        Private _resizeCol As Integer = -1
        Private _resizeStartX As Integer

        ''' <summary>The column whose right edge, in a fixed row, is under the point (-1 for none).</summary>
        Private Function ColumnEdgeAt(pt As Point) As Integer
            ' Only column edges in the fixed rows can be dragged. Unlike the real grid, this stub
            ' never resizes rows, even when AllowResizing is Rows or Both.
            If AllowResizing = AllowResizingEnum.None OrElse AllowResizing = AllowResizingEnum.Rows Then Return -1
            If pt.Y < BorderWidth OrElse pt.Y >= BorderWidth + FixedHeight() Then Return -1
            For c As Integer = 0 To _cols.Count - 1
                If _cols(c).WidthDisplay > 0 AndAlso Math.Abs(pt.X - (ColLeft(c) + _cols(c).WidthDisplay)) <= 2 Then Return c
            Next
            Return -1
        End Function

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If _resizeCol >= 0 Then
                _cols(_resizeCol).Width = Math.Max(4, e.X - _resizeStartX)
            Else
                Cursor = If(ColumnEdgeAt(e.Location) >= 0, Cursors.VSplit, Cursors.Default)
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            _resizeCol = -1
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            If e.Button = MouseButtons.Left Then
                _resizeCol = ColumnEdgeAt(e.Location)
                If _resizeCol >= 0 Then
                    _resizeStartX = ColLeft(_resizeCol)
                    Return
                End If
            End If
            Dim r, c As Integer
            If e.Button <> MouseButtons.Left OrElse Not HitTest(e.Location, r, c) Then Return
            If r < _rows.Fixed OrElse c < _cols.Fixed Then Return
            If (ModifierKeys And Keys.Shift) <> 0 AndAlso _row >= _rows.Fixed Then
                [Select](_row, _col, r, c)
            Else
                [Select](r, c)
            End If
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim r, c As Integer
            If e.Button = MouseButtons.Left AndAlso HitTest(e.Location, r, c) AndAlso r = _row AndAlso c = _col Then StartEditing(r, c, Nothing)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If Not _vScroll.Visible Then Return
            Dim v As Integer = _vScroll.Value - Math.Sign(e.Delta) * 3 * _rows.DefaultSize
            _vScroll.Value = Math.Max(0, Math.Min(v, _vScroll.Maximum - _vScroll.LargeChange + 1))
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Enter, Keys.Tab, Keys.Home, Keys.End, Keys.PageUp, Keys.PageDown
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled OrElse _row < 0 OrElse _col < 0 Then Return
            Dim r As Integer = _row, c As Integer = _col
            Select Case e.KeyCode
                Case Keys.Up : r -= 1
                Case Keys.Down : r += 1
                Case Keys.Left : c -= 1
                Case Keys.Right : c += 1
                Case Keys.Home : c = _cols.Fixed
                Case Keys.End : c = _cols.Count - 1
                Case Keys.PageUp : r -= Math.Max(1, DataArea().Height \ Math.Max(_rows.DefaultSize, 1))
                Case Keys.PageDown : r += Math.Max(1, DataArea().Height \ Math.Max(_rows.DefaultSize, 1))
                Case Keys.Tab
                    If e.Shift Then c -= 1 Else c += 1
                Case Keys.Enter
                    MoveAfterEnter()
                    e.Handled = True
                    Return
                Case Keys.F2
                    StartEditing(_row, _col, Nothing)
                    e.Handled = True
                    Return
                Case Keys.Delete
                    If CanEdit(_row, _col) AndAlso RaiseBeforeEdit(_row, _col) Then
                        SetData(_row, _col, Nothing)
                        RaiseEvent AfterEdit(Me, New RowColEventArgs(_row, _col))
                    End If
                    e.Handled = True
                    Return
                ' Ctrl+C and Ctrl+V are the only clipboard keys here. With AutoClipboard, the real
                ' grid also cuts with Ctrl+X, which this stub ignores.
                Case Keys.C
                    If e.Control AndAlso AutoClipboard Then
                        CopySelection()
                        e.Handled = True
                    End If
                    Return
                Case Keys.V
                    If e.Control AndAlso AutoClipboard AndAlso Clipboard.ContainsText() Then
                        Paste(Clipboard.GetText())
                        e.Handled = True
                    End If
                    Return
                Case Else
                    Return
            End Select
            r = Math.Max(_rows.Fixed, Math.Min(r, _rows.Count - 1))
            c = Math.Max(_cols.Fixed, Math.Min(c, _cols.Count - 1))
            If e.Shift AndAlso e.KeyCode <> Keys.Tab Then
                [Select](_row, _col, r, c)
            Else
                [Select](r, c)
            End If
            e.Handled = True
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse Char.IsControl(e.KeyChar) OrElse _row < 0 OrElse _col < 0 Then Return
            StartEditing(_row, _col, e.KeyChar.ToString())
            e.Handled = True
        End Sub

        Private Sub MoveAfterEnter()
            Select Case KeyActionEnter
                Case KeyActionEnum.MoveDown
                    If _row < _rows.Count - 1 Then [Select](_row + 1, _col)
                Case KeyActionEnum.MoveAcross
                    If _col < _cols.Count - 1 Then
                        [Select](_row, _col + 1)
                    ElseIf _row < _rows.Count - 1 Then
                        [Select](_row + 1, _cols.Fixed)
                    End If
            End Select
        End Sub

        ''' <summary>Puts the selected cells on the clipboard as tab-separated text.</summary>
        Private Sub CopySelection()
            Dim sel As CellRange = Selection
            Dim sb As New Text.StringBuilder
            For r As Integer = sel.r1 To sel.r2
                For c As Integer = sel.c1 To sel.c2
                    If c > sel.c1 Then sb.Append(vbTab)
                    sb.Append(GetDataDisplay(r, c))
                Next
                sb.Append(vbCrLf)
            Next
            Clipboard.SetText(sb.ToString())
        End Sub

        ''' <summary>
        ''' Puts tab-separated text into the cells from the cursor on, as if each were edited:
        ''' only editable cells whose BeforeEdit does not cancel take a value.
        ''' </summary>
        Private Sub Paste(text As String)
            Dim lines() As String = text.TrimEnd(ControlChars.Cr, ControlChars.Lf).Split({vbCrLf, vbLf}, StringSplitOptions.None)
            For i As Integer = 0 To lines.Length - 1
                Dim values() As String = lines(i).Split(ControlChars.Tab)
                For j As Integer = 0 To values.Length - 1
                    Dim r As Integer = _row + i, c As Integer = _col + j
                    If r >= _rows.Count OrElse c >= _cols.Count Then Continue For
                    If CanEdit(r, c) AndAlso RaiseBeforeEdit(r, c) AndAlso SetData(r, c, values(j), True) Then
                        RaiseEvent AfterEdit(Me, New RowColEventArgs(r, c))
                    End If
                Next
            Next
        End Sub

#End Region

#Region "Editing"

        Private Function CanEdit(row As Integer, col As Integer) As Boolean
            Return AllowEditing AndAlso row >= _rows.Fixed AndAlso col >= _cols.Fixed AndAlso
                _rows(row).AllowEditing AndAlso _cols(col).AllowEditing
        End Function

        Private Function RaiseBeforeEdit(row As Integer, col As Integer) As Boolean
            Dim e As New RowColEventArgs(row, col)
            RaiseEvent BeforeEdit(Me, e)
            Return Not e.Cancel
        End Function

        ''' <summary>
        ''' Opens the cell editor: a drop-down list when ComboList is set (items separated by
        ''' "|"), else a text box limited to the column's EditMask length. BeforeEdit may cancel.
        ''' </summary>
        Public Sub StartEditing(row As Integer, col As Integer, firstText As String)
            FinishEditing(True)
            If Not CanEdit(row, col) OrElse Not RaiseBeforeEdit(row, col) Then Return
            Dim rect As Rectangle = GetCellRect(row, col)
            Dim current As String = GetDataDisplay(row, col)
            If Not String.IsNullOrEmpty(ComboList) Then
                Dim cb As New EditorComboBox
                cb.DropDownStyle = If(ComboList.StartsWith("|"), ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)
                cb.Items.AddRange(ComboList.TrimStart("|"c).Split("|"c))
                cb.SelectedIndex = cb.Items.IndexOf(current)
                If cb.DropDownStyle = ComboBoxStyle.DropDown Then cb.Text = If(firstText, current)
                _editor = cb
            Else
                Dim tb As New EditorTextBox
                tb.BorderStyle = Windows.Forms.BorderStyle.None
                Dim mask As String = _cols(col).EditMask
                If Not String.IsNullOrEmpty(mask) Then tb.MaxLength = mask.Length
                tb.Text = If(firstText, current)
                tb.SelectionStart = tb.Text.Length
                If firstText Is Nothing Then tb.SelectAll()
                _editor = tb
            End If
            _editRow = row
            _editCol = col
            _editor.Font = Font
            _editor.Bounds = New Rectangle(rect.X + 1, rect.Y + 1, Math.Max(rect.Width - 2, 10), Math.Max(rect.Height - 2, 10))
            AddHandler _editor.KeyDown, AddressOf Editor_KeyDown
            AddHandler _editor.Leave, AddressOf Editor_Leave
            Controls.Add(_editor)
            _editor.BringToFront()
            _editor.Focus()
        End Sub

        Public ReadOnly Property Editor As Control
            Get
                Return _editor
            End Get
        End Property

        ''' <summary>Closes the editor; with save, its text goes into the cell and AfterEdit follows.</summary>
        Public Function FinishEditing(save As Boolean) As Boolean
            If _editor Is Nothing Then Return True
            Dim ed As Control = _editor
            _editor = Nothing
            RemoveHandler ed.KeyDown, AddressOf Editor_KeyDown
            RemoveHandler ed.Leave, AddressOf Editor_Leave
            Dim text As String = ed.Text
            Controls.Remove(ed)
            ed.Dispose()
            If save AndAlso text <> GetDataDisplay(_editRow, _editCol) Then
                If SetData(_editRow, _editCol, text, True) Then
                    RaiseEvent AfterEdit(Me, New RowColEventArgs(_editRow, _editCol))
                End If
            End If
            Invalidate()
            Return True
        End Function

        Private Sub Editor_KeyDown(sender As Object, e As KeyEventArgs)
            Select Case e.KeyCode
                Case Keys.Enter
                    e.Handled = True
                    e.SuppressKeyPress = True
                    FinishEditing(True)
                    Focus()
                    MoveAfterEnter()
                Case Keys.Escape
                    e.Handled = True
                    e.SuppressKeyPress = True
                    FinishEditing(False)
                    Focus()
                Case Keys.Tab
                    e.Handled = True
                    e.SuppressKeyPress = True
                    FinishEditing(True)
                    Focus()
                    If _col < _cols.Count - 1 Then [Select](_row, _col + 1)
            End Select
        End Sub

        Private Sub Editor_Leave(sender As Object, e As EventArgs)
            FinishEditing(True)
        End Sub

        ''' <summary>Editors that keep Enter, Escape and Tab from the form (its Accept/Cancel buttons).</summary>
        Private Class EditorTextBox
            Inherits TextBox

            Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
                Select Case keyData And Keys.KeyCode
                    Case Keys.Enter, Keys.Escape, Keys.Tab : Return True
                End Select
                Return MyBase.IsInputKey(keyData)
            End Function
        End Class

        Private Class EditorComboBox
            Inherits ComboBox

            Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
                Select Case keyData And Keys.KeyCode
                    Case Keys.Enter, Keys.Escape, Keys.Tab : Return True
                End Select
                Return MyBase.IsInputKey(keyData)
            End Function
        End Class

#End Region

#Region "ISupportInitialize"

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _redraw = False
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Redraw = True
        End Sub

#End Region

    End Class

End Namespace
