' Stand-in for the ComponentOne FlexGrid control (C1.Win.C1FlexGrid), which no registry serves.
' Written from the program's own calls: a Windows Forms control that draws, edits and holds cell
' data with fixed rows and columns, cell styles, merged ranges and the events the dialogs handle.
' Only the members the program calls are here.
'
' Layout strings (the grid's ColumnInfo and StyleInfo properties, read by the forms from their
' .resx) use this plain format of the stand-in's own. Lines are separated by line breaks; blank
' lines and lines starting with "'" are skipped. Names and values are case-insensitive.
'
' ColumnInfo
'   first line:  Count=<columns>;Fixed=<fixed columns> (fixed rows: 1 unless the code sets Rows.Fixed)
'   other lines: <column index>:<key>=<value>;<key>=<value>...
'     keys: Width (pixels), Caption (text of row 0), TextAlign (a TextAlignEnum name such
'     as CenterCenter), DataType (a type name such as System.Int32 or System.String), EditMask
'     (one "&" per allowed character), Visible, AllowEditing, AllowMerging (True/False)
'   example:
'     Count=3;Fixed=1
'     0:Width=20
'     1:Width=80;Caption=Name;TextAlign=LeftCenter
'     2:Width=60;TextAlign=RightCenter;DataType=System.Int32;EditMask=&&&
'
' StyleInfo
'   one line a style: <style name>:<key>=<value>;<key>=<value>...
'     "Normal" (data cells) and "Fixed" (fixed cells) change the grid's two base styles; any
'     other name adds a named style that code takes with Styles("name").
'     keys: BackColor, ForeColor (a color name, #RRGGBB or R,G,B), TextAlign, WordWrap
'     (True/False), DataType, BorderColor, BorderDirection (a BorderDirEnum name)
'   example:
'     Normal:WordWrap=True
'     Fixed:BackColor=Control;TextAlign=CenterCenter
'     InformationCellStyle:BackColor=Info;ForeColor=GrayText

Namespace C1.Win.C1FlexGrid

    Public Enum AllowDraggingEnum
        None
        Columns
        Rows
        Both
    End Enum

    Public Enum AllowMergingEnum
        None
        Free
        RestrictRows
        RestrictCols
        RestrictBoth
        FixedOnly
        Custom
    End Enum

    Public Enum AllowResizingEnum
        None
        Columns
        Rows
        Both
    End Enum

    Public Enum AllowSortingEnum
        None
        SingleColumn
    End Enum

    ''' <summary>
    ''' Unlike this stub, the real enum also has General alignments (text to the left, numbers to
    ''' the right), and those are the real default. Here an unset alignment resolves to LeftCenter,
    ''' so numbers are drawn left-aligned unless a column or style sets an alignment.
    ''' </summary>
    Public Enum TextAlignEnum
        LeftTop
        LeftCenter
        LeftBottom
        CenterTop
        CenterCenter
        CenterBottom
        RightTop
        RightCenter
        RightBottom
    End Enum

    Public Enum BorderDirEnum
        Both
        Horizontal
        Vertical
        All
        None
    End Enum

    Public Enum HighLightEnum
        Never
        Always
        WithFocus
    End Enum

    Public Enum SelectionModeEnum
        [Default]
        Cell
        Row
    End Enum

    Public Enum ShowSortPositionEnum
        None
        Both
    End Enum

    <Flags>
    Public Enum ClearFlags
        Content = 1
        Style = 2
        UserData = 4
        All = 7
    End Enum

    Public Enum KeyActionEnum
        None
        MoveDown
        MoveAcross
    End Enum

    <Flags>
    Public Enum ScrollFlags
        None = 0
        DelayedScroll = 1
        AlwaysVisible = 2
    End Enum

    Public Class RowColEventArgs
        Inherits EventArgs

        Public ReadOnly Row As Integer
        Public ReadOnly Col As Integer
        Public Cancel As Boolean

        Public Sub New(row As Integer, col As Integer)
            Me.Row = row
            Me.Col = col
        End Sub
    End Class

    Public Class RangeEventArgs
        Inherits EventArgs

        Public ReadOnly OldRange As CellRange
        Public ReadOnly NewRange As CellRange

        Public Sub New(oldRange As CellRange, newRange As CellRange)
            Me.OldRange = oldRange
            Me.NewRange = newRange
        End Sub
    End Class

    Public Delegate Sub RowColEventHandler(sender As Object, e As RowColEventArgs)
    Public Delegate Sub RangeEventHandler(sender As Object, e As RangeEventArgs)

    ''' <summary>A border of a cell style: its color and which lines are drawn.</summary>
    Public Class CellBorder
        Private ReadOnly _owner As CellStyle
        Friend _color As Color?
        Friend _direction As BorderDirEnum?

        Friend Sub New(owner As CellStyle)
            _owner = owner
        End Sub

        Public Property Color As Color
            Get
                Return If(_color, If(_owner.Parent IsNot Nothing, _owner.Parent.Border.Color, SystemColors.ControlDark))
            End Get
            Set(value As Color)
                _color = value
                _owner.Changed()
            End Set
        End Property

        Public Property Direction As BorderDirEnum
            Get
                Return If(_direction, If(_owner.Parent IsNot Nothing, _owner.Parent.Border.Direction, BorderDirEnum.Both))
            End Get
            Set(value As BorderDirEnum)
                _direction = value
                _owner.Changed()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' How cells look. A value not set here is taken, when the cell is drawn, from the column's
    ''' style and then from the Normal or Fixed style (Fixed itself falls back on Normal).
    ''' </summary>
    Public Class CellStyle
        Private _grid As C1FlexGrid
        Private _name As String
        Friend Parent As CellStyle
        Friend _backColor As Color?
        Friend _foreColor As Color?
        Friend _textAlign As TextAlignEnum?
        Friend _wordWrap As Boolean?
        Private _dataType As Type
        Private _border As CellBorder

        Friend Sub New(grid As C1FlexGrid, name As String, parent As CellStyle)
            _grid = grid
            _name = name
            Me.Parent = parent
            _border = New CellBorder(Me)
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public Property BackColor As Color
            Get
                Return If(_backColor, If(Parent IsNot Nothing, Parent.BackColor, SystemColors.Window))
            End Get
            Set(value As Color)
                _backColor = value
                Changed()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return If(_foreColor, If(Parent IsNot Nothing, Parent.ForeColor, SystemColors.WindowText))
            End Get
            Set(value As Color)
                _foreColor = value
                Changed()
            End Set
        End Property

        Public Property TextAlign As TextAlignEnum
            Get
                Return If(_textAlign, If(Parent IsNot Nothing, Parent.TextAlign, TextAlignEnum.LeftCenter))
            End Get
            Set(value As TextAlignEnum)
                _textAlign = value
                Changed()
            End Set
        End Property

        Public Property WordWrap As Boolean
            Get
                Return If(_wordWrap, Parent IsNot Nothing AndAlso Parent.WordWrap)
            End Get
            Set(value As Boolean)
                _wordWrap = value
                Changed()
            End Set
        End Property

        Public Property DataType As Type
            Get
                If _dataType IsNot Nothing OrElse Parent Is Nothing Then Return _dataType
                Return Parent.DataType
            End Get
            Set(value As Type)
                _dataType = value
            End Set
        End Property

        Public ReadOnly Property Border As CellBorder
            Get
                Return _border
            End Get
        End Property

        Friend Sub Changed()
            If _grid IsNot Nothing Then _grid.Invalidate()
        End Sub

        ''' <summary>A new unnamed style holding the values set here, with the same parent.</summary>
        Friend Function CopyUnnamed() As CellStyle
            Dim s As New CellStyle(_grid, Nothing, Parent)
            s._backColor = _backColor
            s._foreColor = _foreColor
            s._textAlign = _textAlign
            s._wordWrap = _wordWrap
            s._dataType = _dataType
            s._border._color = _border._color
            s._border._direction = _border._direction
            Return s
        End Function

        ''' <summary>Sets the values one line of StyleInfo names.</summary>
        Friend Sub Parse(values As Dictionary(Of String, String))
            For Each kv As KeyValuePair(Of String, String) In values
                Select Case kv.Key.ToLowerInvariant()
                    Case "backcolor" : _backColor = C1FlexGrid.ParseColor(kv.Value)
                    Case "forecolor" : _foreColor = C1FlexGrid.ParseColor(kv.Value)
                    Case "textalign" : _textAlign = CType([Enum].Parse(GetType(TextAlignEnum), kv.Value, True), TextAlignEnum)
                    Case "wordwrap" : _wordWrap = Boolean.Parse(kv.Value)
                    Case "datatype" : _dataType = Type.GetType(kv.Value, True, True)
                    Case "bordercolor" : _border._color = C1FlexGrid.ParseColor(kv.Value)
                    Case "borderdirection" : _border._direction = CType([Enum].Parse(GetType(BorderDirEnum), kv.Value, True), BorderDirEnum)
                End Select
            Next
        End Sub
    End Class

    ''' <summary>
    ''' This collection has only two built-in styles, Normal and Fixed. The real collection has
    ''' more, such as Highlight, Focus and Alternate, which code can change there but not here.
    ''' </summary>
    Public Class CellStyleCollection
        Private ReadOnly _grid As C1FlexGrid
        Private ReadOnly _styles As New Dictionary(Of String, CellStyle)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly _normal As CellStyle
        Private ReadOnly _fixed As CellStyle

        Friend Sub New(grid As C1FlexGrid)
            _grid = grid
            _normal = New CellStyle(grid, "Normal", Nothing)
            _fixed = New CellStyle(grid, "Fixed", _normal)
            _fixed.BackColor = SystemColors.Control
            _fixed.ForeColor = SystemColors.ControlText
            _styles.Add(_normal.Name, _normal)
            _styles.Add(_fixed.Name, _fixed)
        End Sub

        Public ReadOnly Property Normal As CellStyle
            Get
                Return _normal
            End Get
        End Property

        Public ReadOnly Property Fixed As CellStyle
            Get
                Return _fixed
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As CellStyle
            Get
                Dim s As CellStyle = Nothing
                _styles.TryGetValue(name, s)
                Return s
            End Get
        End Property

        Public Function Add(name As String) As CellStyle
            Dim s As CellStyle = Item(name)
            If s Is Nothing Then
                s = New CellStyle(_grid, name, Nothing)
                _styles.Add(name, s)
            End If
            Return s
        End Function
    End Class

    Public Class Row
        Friend _grid As C1FlexGrid
        Friend ReadOnly Cells As New List(Of Object)
        Friend ReadOnly CellStyles As New List(Of CellStyle)
        Private _height As Integer = -1

        Friend Sub New(grid As C1FlexGrid)
            _grid = grid
        End Sub

        Public Property UserData As Object
        Public Property AllowEditing As Boolean = True

        Public Property Height As Integer
            Get
                Return _height
            End Get
            Set(value As Integer)
                _height = value
                _grid.LayoutChanged()
            End Set
        End Property

        ''' <summary>The height the row is drawn with, its own or the collection's default.</summary>
        Public Property HeightDisplay As Integer
            Get
                Return If(_height >= 0, _height, _grid.Rows.DefaultSize)
            End Get
            Set(value As Integer)
                Height = value
            End Set
        End Property

        Friend Function GetCell(col As Integer) As Object
            Return If(col < Cells.Count, Cells(col), Nothing)
        End Function

        Friend Sub SetCell(col As Integer, value As Object)
            While Cells.Count <= col
                Cells.Add(Nothing)
            End While
            Cells(col) = value
        End Sub

        Friend Function GetCellStyle(col As Integer) As CellStyle
            Return If(col < CellStyles.Count, CellStyles(col), Nothing)
        End Function

        Friend Sub SetCellStyle(col As Integer, value As CellStyle)
            While CellStyles.Count <= col
                CellStyles.Add(Nothing)
            End While
            CellStyles(col) = value
        End Sub
    End Class

    Public Class Column
        Friend _grid As C1FlexGrid
        Private _width As Integer = -1
        Private _style As CellStyle
        Friend _textAlign As TextAlignEnum?
        Private _visible As Boolean = True

        Friend Sub New(grid As C1FlexGrid)
            _grid = grid
        End Sub

        ''' <summary>
        ''' The caption is kept apart from the cells in this stub. It shows in row 0 only while that
        ''' cell holds no data, and GetData(0, col) does not return it. In the real grid the caption
        ''' is the data of the column's first fixed row.
        ''' </summary>
        Public Property Caption As String
        Public Property DataType As Type
        ''' <summary>
        ''' The stub stores the mask, but its editor uses only the mask's length, as a text box
        ''' MaxLength. The real grid applies the mask's placeholder characters to what the user
        ''' types.
        ''' </summary>
        Public Property EditMask As String
        Public Property AllowEditing As Boolean = True
        Public Property AllowMerging As Boolean

        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = value
                _grid.LayoutChanged()
            End Set
        End Property

        Public ReadOnly Property WidthDisplay As Integer
            Get
                If Not _visible Then Return 0
                Return If(_width >= 0, _width, _grid.Cols.DefaultSize)
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                _grid.LayoutChanged()
            End Set
        End Property

        Public Property TextAlign As TextAlignEnum
            Get
                Return If(_textAlign, TextAlignEnum.LeftCenter)
            End Get
            Set(value As TextAlignEnum)
                _textAlign = value
                _grid.Invalidate()
            End Set
        End Property

        Friend ReadOnly Property HasTextAlign As Boolean
            Get
                Return _textAlign.HasValue
            End Get
        End Property

        ''' <summary>The column's own style for its data cells, made on first use.</summary>
        Public Property Style As CellStyle
            Get
                If _style Is Nothing Then _style = New CellStyle(_grid, Nothing, Nothing)
                Return _style
            End Get
            Set(value As CellStyle)
                _style = value
                _grid.Invalidate()
            End Set
        End Property

        Friend ReadOnly Property StyleOrNothing As CellStyle
            Get
                Return _style
            End Get
        End Property
    End Class

    ''' <summary>What the row and the column collections share: fixed count, default size, items.</summary>
    Public MustInherit Class RowColCollection(Of T)
        Implements IEnumerable

        Protected ReadOnly _grid As C1FlexGrid
        Protected ReadOnly _list As New List(Of T)
        Private _fixed As Integer = 1
        Private _defaultSize As Integer

        Friend Sub New(grid As C1FlexGrid, defaultSize As Integer)
            _grid = grid
            _defaultSize = defaultSize
        End Sub

        Public MustOverride Property Count As Integer

        Public Property Fixed As Integer
            Get
                Return _fixed
            End Get
            Set(value As Integer)
                _fixed = value
                If Count < value Then Count = value
                _grid.LayoutChanged()
            End Set
        End Property

        Public Property DefaultSize As Integer
            Get
                Return _defaultSize
            End Get
            Set(value As Integer)
                _defaultSize = value
                _grid.LayoutChanged()
            End Set
        End Property

        Default Public ReadOnly Property Item(index As Integer) As T
            Get
                Return _list(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    Public Class RowCollection
        Inherits RowColCollection(Of Row)

        Friend Sub New(grid As C1FlexGrid)
            MyBase.New(grid, 18)
        End Sub

        Public Overrides Property Count As Integer
            Get
                Return _list.Count
            End Get
            Set(value As Integer)
                If value < 0 Then value = 0
                While _list.Count < value
                    _list.Add(New Row(_grid))
                End While
                If _list.Count > value Then _list.RemoveRange(value, _list.Count - value)
                _grid.LayoutChanged()
            End Set
        End Property
    End Class

    Public Class ColumnCollection
        Inherits RowColCollection(Of Column)

        Friend Sub New(grid As C1FlexGrid)
            MyBase.New(grid, 64)
        End Sub

        Public Overrides Property Count As Integer
            Get
                Return _list.Count
            End Get
            Set(value As Integer)
                If value < 0 Then value = 0
                While _list.Count < value
                    _list.Add(New Column(_grid))
                End While
                If _list.Count > value Then
                    _list.RemoveRange(value, _list.Count - value)
                    For Each r As Row In _grid.Rows
                        If r.Cells.Count > value Then r.Cells.RemoveRange(value, r.Cells.Count - value)
                        If r.CellStyles.Count > value Then r.CellStyles.RemoveRange(value, r.CellStyles.Count - value)
                    Next
                End If
                _grid.LayoutChanged()
            End Set
        End Property
    End Class

    ''' <summary>A block of cells of a grid, from (r1, c1) to (r2, c2).</summary>
    Public Structure CellRange
        Public r1 As Integer
        Public c1 As Integer
        Public r2 As Integer
        Public c2 As Integer
        Friend _grid As C1FlexGrid

        Friend Sub New(grid As C1FlexGrid, row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer)
            _grid = grid
            r1 = Math.Min(row1, row2)
            r2 = Math.Max(row1, row2)
            c1 = Math.Min(col1, col2)
            c2 = Math.Max(col1, col2)
        End Sub

        Friend Function Contains(row As Integer, col As Integer) As Boolean
            Return row >= r1 AndAlso row <= r2 AndAlso col >= c1 AndAlso col <= c2
        End Function

        ''' <summary>The data of the range's first cell; setting it sets every cell of the range.</summary>
        Public Property Data As Object
            Get
                Return _grid.GetData(r1, c1)
            End Get
            Set(value As Object)
                For r As Integer = r1 To r2
                    For c As Integer = c1 To c2
                        _grid.SetData(r, c, value)
                    Next
                Next
            End Set
        End Property

        ''' <summary>The style given to the range's first cell (Nothing for none); setting it sets every cell.</summary>
        Public Property Style As CellStyle
            Get
                Return _grid.Rows(r1).GetCellStyle(c1)
            End Get
            Set(value As CellStyle)
                SetStyle(value)
            End Set
        End Property

        ''' <summary>
        ''' A style of the range's own: the unnamed style the range already shares, or a new one
        ''' (holding the first cell's values) given to every cell of the range.
        ''' </summary>
        Public ReadOnly Property StyleNew As CellStyle
            Get
                Dim first As CellStyle = Style
                If first IsNot Nothing AndAlso first.Name Is Nothing AndAlso AllCellsHave(first) Then Return first
                Dim s As CellStyle
                If first IsNot Nothing Then
                    s = first.CopyUnnamed()
                Else
                    s = New CellStyle(_grid, Nothing, Nothing)
                End If
                SetStyle(s)
                Return s
            End Get
        End Property

        Private Function AllCellsHave(s As CellStyle) As Boolean
            For r As Integer = r1 To r2
                For c As Integer = c1 To c2
                    If _grid.Rows(r).GetCellStyle(c) IsNot s Then Return False
                Next
            Next
            Return True
        End Function

        Private Sub SetStyle(value As CellStyle)
            For r As Integer = r1 To r2
                For c As Integer = c1 To c2
                    _grid.Rows(r).SetCellStyle(c, value)
                Next
            Next
            _grid.Invalidate()
        End Sub

        Public Sub Clear(flags As ClearFlags)
            For r As Integer = r1 To r2
                For c As Integer = c1 To c2
                    If (flags And ClearFlags.Style) <> 0 Then _grid.Rows(r).SetCellStyle(c, Nothing)
                    If (flags And ClearFlags.Content) <> 0 Then _grid.SetData(r, c, Nothing)
                Next
                If (flags And ClearFlags.UserData) <> 0 AndAlso c1 <= 0 Then _grid.Rows(r).UserData = Nothing
            Next
            _grid.Invalidate()
        End Sub
    End Structure

    ''' <summary>The grid's list of merged ranges (used with AllowMergingEnum.Custom).</summary>
    Public Class CellRangeCollection
        Implements IEnumerable

        Private ReadOnly _grid As C1FlexGrid
        Private ReadOnly _list As New List(Of CellRange)

        Friend Sub New(grid As C1FlexGrid)
            _grid = grid
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As CellRange
            Get
                Return _list(index)
            End Get
        End Property

        Public Function Add(range As CellRange) As Integer
            _list.Add(range)
            _grid.Invalidate()
            Return _list.Count - 1
        End Function

        Public Sub Clear()
            _list.Clear()
            _grid.Invalidate()
        End Sub

        Friend Function Find(row As Integer, col As Integer, ByRef found As CellRange) As Boolean
            For i As Integer = _list.Count - 1 To 0 Step -1
                If _list(i).Contains(row, col) Then
                    found = _list(i)
                    Return True
                End If
            Next
            Return False
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

End Namespace

Namespace C1.Win.C1FlexGrid.Util.BaseControls

    Public Enum BorderStyleEnum
        None
        FixedSingle
        Light3D
    End Enum

End Namespace
