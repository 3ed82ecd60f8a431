' Keeps the layers of one page plus a separate list of selected layers, and lets a caller read or
' write one layer setting across the whole selection at once. The selection is filled by
' SelectOfGroupName or assigned through SelectedItems, and Clear and Remove also take layers out
' of it. Each aggregate getter takes the first selected layer's value, compares it with the rest
' and records in _propertyAllMatch whether they all agreed. PropertyAllMatch therefore describes
' only the most recent such getter. Each aggregate setter writes its value to every selected layer
' in turn.
Imports System.Drawing

''' <summary>
''' 管理項目の集合クラス
''' </summary>
Public Class SdoLayers
    Inherits BaseCollections.DataCountKeyCollectionBase(Of SdoLayers, SdoLayer)

    Public Const NoneKey As Integer = -1
    ''' <summary>
    ''' The page constructor passes this key to the base constructor.
    ''' </summary>
    Public Const GeneralKey As Integer = 0

    Protected _page As SdoPage = Nothing
    ''' <summary>
    ''' The list the aggregate properties act on. The SelectedItems getter hands out this same list
    ''' rather than a copy, so edits a caller makes to it change the selection directly.
    ''' </summary>
    Protected _selectedItems As List(Of SdoLayer) = Nothing
    ''' <summary>
    ''' Set by the last aggregate getter. It is True only when the selection was not empty and every
    ''' selected layer agreed on that property.
    ''' </summary>
    Protected _propertyAllMatch As Boolean = False

    ''' <summary>
    ''' Builds a collection with no page. Root and Shapes dereference _page, so they throw
    ''' NullReferenceException on an instance built this way.
    ''' </summary>
    Public Sub New()
        MyClass.New(Nothing)
    End Sub
    Public Sub New(ByVal page As SdoPage)
        MyBase.New(GeneralKey)
        _page = page
        _selectedItems = New List(Of SdoLayer)
    End Sub

    ''' <summary>
    ''' The _disposed check makes a repeated call skip everything here. The selection is cleared
    ''' only on an explicit dispose, but the page link is dropped on both paths, after which Root
    ''' and Shapes throw.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If (Not _disposed) Then
            If disposing Then
                '終了 (マネージリソースの解放)
                _selectedItems.Clear()
            End If

            'マネージ/アンマネージリソースの解放
            _page = Nothing
            MyBase.Dispose(disposing)
        End If
    End Sub

    Public ReadOnly Property Root() As SdoRoot
        Get
            Return _page.Root
        End Get
    End Property
    Public ReadOnly Property Page() As SdoPage
        Get
            Return _page
        End Get
    End Property
    Public ReadOnly Property Shapes As SdoShapes
        Get
            Return _page.Shapes
        End Get
    End Property

    ''' <summary>
    ''' Creates a new layer bound to this collection under the given key.
    ''' </summary>
    Protected Overrides Function CreateItem(key As Integer) As Object
        Return New SdoLayer(Me, key)
    End Function

    ''' <summary>
    ''' Empties the selection before the layers, so the aggregate setters stop reaching layers that
    ''' are no longer held here.
    ''' </summary>
    Public Overrides Sub Clear()
        _selectedItems.Clear()
        MyBase.Clear()
    End Sub
    ''' <summary>
    ''' Removing a layer that is not selected leaves the selection unchanged, because List.Remove
    ''' simply returns False.
    ''' </summary>
    Public Overrides Sub Remove(item As SdoLayer)
        _selectedItems.Remove(item)
        MyBase.Remove(item)
    End Sub

    ''' <summary>
    ''' Returns distinct group names in order of first appearance; for example, layers named g1, g2,
    ''' g1 give [g1, g2]. IndexOf makes this quadratic in the layer count. A Nothing name and an
    ''' empty name are kept as separate entries.
    ''' </summary>
    Public Function GetGroupNames() As List(Of String)
        Dim ret As New List(Of String)
        Dim wLayer As SdoLayer

        For Each wLayer In Me
            If ret.IndexOf(wLayer.GroupName) < 0 Then
                ret.Add(wLayer.GroupName)
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Replaces the whole selection with every layer of the given group, in collection order, and
    ''' an unknown name leaves it empty. VB's string = treats Nothing and an empty name as equal
    ''' here.
    ''' </summary>
    Public Sub SelectOfGroupName(ByVal groupName As String)
        Dim wLayer As SdoLayer
        _selectedItems.Clear()
        For Each wLayer In Me
            If wLayer.GroupName = groupName Then
                _selectedItems.Add(wLayer)
            End If
        Next
    End Sub
    Public Property SelectedItems As List(Of SdoLayer)
        Get
            Return _selectedItems
        End Get
        Set(value As List(Of SdoLayer))
            _selectedItems = value
        End Set
    End Property
    Public ReadOnly Property PropertyAllMatch() As Boolean
        Get
            Return _propertyAllMatch
        End Get
    End Property
    ''' <summary>
    ''' When the values are mixed, this getter keeps the first layer's value instead of resetting to
    ''' False. An empty selection gives False.
    ''' </summary>
    Public Property Visible() As Boolean
        Get
            Dim ret As Boolean = False
            Dim wLayer As SdoLayer
            _propertyAllMatch = False
            ' Example: visibilities True, True, False return True, with PropertyAllMatch False
            ' after the third layer differs.
            For Each wLayer In _selectedItems
                If Not (_propertyAllMatch) Then
                    ret = wLayer.Visible
                    _propertyAllMatch = True
                Else
                    If wLayer.Visible <> ret Then
                        _propertyAllMatch = False
                        Exit For
                    End If
                End If
            Next
            Return ret
        End Get
        Set(ByVal Value As Boolean)
            Dim wLayer As SdoLayer
            For Each wLayer In _selectedItems
                wLayer.Visible = Value
            Next
        End Set
    End Property
    ''' <summary>
    ''' A mixed selection and an empty selection both read as an empty string with PropertyAllMatch
    ''' False. A shared empty name also reads as an empty string, but with PropertyAllMatch True.
    ''' </summary>
    Public Property GroupName() As String
        Get
            Dim ret As String = ""
            Dim wLayer As SdoLayer
            _propertyAllMatch = False
            For Each wLayer In _selectedItems
                If Not (_propertyAllMatch) Then
                    ret = wLayer.GroupName
                    _propertyAllMatch = True
                Else
                    If wLayer.GroupName <> ret Then
                        ret = ""
                        _propertyAllMatch = False
                        Exit For
                    End If
                End If
            Next
            Return ret
        End Get
        Set(ByVal Value As String)
            Dim wLayer As SdoLayer
            For Each wLayer In _selectedItems
                wLayer.GroupName = Value
            Next
        End Set
    End Property
    ''' <summary>
    ''' Mixed values read as False with PropertyAllMatch False. Enabled, PointSearch, Printed and
    ''' Background repeat this same pattern.
    ''' </summary>
    Public Property FunctionPointsVisible() As Boolean
        Get
            Dim ret As Boolean = False
            Dim wLayer As SdoLayer
            _propertyAllMatch = False
            For Each wLayer In _selectedItems
                If Not (_propertyAllMatch) Then
                    ret = wLayer.FunctionPointsVisible
                    _propertyAllMatch = True
                Else
                    If wLayer.FunctionPointsVisible <> ret Then
                        ret = False
                        _propertyAllMatch = False
                        Exit For
                    End If
                End If
            Next
            Return ret
        End Get
        Set(ByVal Value As Boolean)
            Dim wLayer As SdoLayer
            For Each wLayer In _selectedItems
                wLayer.FunctionPointsVisible = Value
            Next
        End Set
    End Property
    Public Property Enabled() As Boolean
        Get
            Dim ret As Boolean = False
            Dim wLayer As SdoLayer
            _propertyAllMatch = False
            For Each wLayer In _selectedItems
                If Not (_propertyAllMatch) Then
                    ret = wLayer.Enabled
                    _propertyAllMatch = True
                Else
                    If wLayer.Enabled <> ret Then
                        ret = False
                        _propertyAllMatch = False
                        Exit For
                    End If
                End If
            Next
            Return ret
        End Get
        Set(ByVal Value As Boolean)
            Dim wLayer As SdoLayer
            For Each wLayer In _selectedItems
                wLayer.Enabled = Value
            Next
        End Set
    End Property
    Public Property PointSearch() As Boolean
        Get
            Dim ret As Boolean = False
            Dim wLayer As SdoLayer
            _propertyAllMatch = False
            For Each wLayer In _selectedItems
                If Not (_propertyAllMatch) Then
                    ret = wLayer.PointSearch
                    _propertyAllMatch = True
                Else
                    If wLayer.PointSearch <> ret Then
                        ret = False
                        _propertyAllMatch = False
                        Exit For
                    End If
                End If
            Next
            Return ret
        End Get
        Set(ByVal Value As Boolean)
            Dim wLayer As SdoLayer
            For Each wLayer In _selectedItems
                wLayer.PointSearch = Value
            Next
        End Set
    End Property
    ''' <summary>
    ''' Compares with ToArgb, so a named and an unnamed color with the same ARGB value count as
    ''' equal, which Color's own equality would not do. Mixed colors read as Color.Empty.
    ''' </summary>
    Public Property DrawColor() As System.Drawing.Color
        Get
            Dim ret As System.Drawing.Color = Color.Empty
            Dim wLayer As SdoLayer
            _propertyAllMatch = False
            For Each wLayer In _selectedItems
                If Not (_propertyAllMatch) Then
                    ret = wLayer.DrawColor
                    _propertyAllMatch = True
                Else
                    If wLayer.DrawColor.ToArgb() <> ret.ToArgb() Then
                        ret = Color.Empty
                        _propertyAllMatch = False
                        Exit For
                    End If
                End If
            Next
            Return ret
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Dim wLayer As SdoLayer
            For Each wLayer In _selectedItems
                wLayer.DrawColor = Value
            Next
        End Set
    End Property

    ''' <summary>
    ''' 描画色(Alpha値を除外するプロパティ値)
    ''' </summary>
    Public Property DrawColorBase() As System.Drawing.Color
        Get
            ' Matching ignores alpha but still separates an ARGB-0 color, Color.Empty among them,
            ' from any other color. The result is the first layer's color with alpha forced to
            ' 255, or White on a mismatch. Example: 0x80FF0000 and 0xFFFF0000 match as opaque red,
            ' while 0 and 0xFF000000 do not match, though both turn into opaque black.
            Dim preArgb As Integer = 0									'保存値比較用
            Dim preVal As System.Drawing.Color = Color.Empty
            Dim wLayer As SdoLayer
            _propertyAllMatch = False
            For Each wLayer In _selectedItems
                If Not (_propertyAllMatch) Then
                    preArgb = wLayer.DrawColor.ToArgb()
                    preVal = Color.FromArgb(255, wLayer.DrawColor)
                    _propertyAllMatch = True
                Else
                    '色が空と空でない色を含む場合、または色が異なる場合は不一致
                    If wLayer.DrawColor.ToArgb() = 0 AndAlso preArgb <> 0 OrElse _
                        wLayer.DrawColor.ToArgb() <> 0 AndAlso preArgb = 0 OrElse _
                        Color.FromArgb(255, wLayer.DrawColor).ToArgb() <> preVal.ToArgb() Then
                        preVal = Color.White
                        _propertyAllMatch = False
                        Exit For
                    End If
                End If
            Next
            Return preVal
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Replaces only the RGB part: each layer keeps its own alpha, and a layer whose color
            ' is ARGB 0 becomes fully opaque. Example: a layer at 0x80FF0000 set to Blue becomes
            ' 0x800000FF.
            Dim wLayer As SdoLayer
            For Each wLayer In _selectedItems
                Dim Alf As Integer
                If wLayer.DrawColor.ToArgb() <> 0 Then
                    Alf = wLayer.DrawColor.A
                Else
                    Alf = 255
                End If
                wLayer.DrawColor = Color.FromArgb(Alf, Value)
            Next
        End Set
    End Property

    ''' <summary>
    ''' Counts an ARGB-0 color as alpha 255, the same rule the DrawColorBase setter uses. Mixed
    ''' alphas read as 255 and an empty selection reads as 0. Example: alphas 128 and 128 give 128,
    ''' while 128 and an ARGB-0 layer give 255 with PropertyAllMatch False.
    ''' </summary>
    Public Property DrawColorAlpha() As Integer
        Get
            Dim ret As Integer = 0
            Dim wLayer As SdoLayer
            Dim preVal As Integer
            _propertyAllMatch = False
            For Each wLayer In _selectedItems
                Dim argb As Integer
                If wLayer.DrawColor.ToArgb() <> 0 Then
                    argb = wLayer.DrawColor.A
                Else
                    argb = 255
                End If
                If Not (_propertyAllMatch) Then
                    preVal = argb
                    ret = preVal
                    _propertyAllMatch = True
                Else
                    If argb <> preVal Then
                        ret = 255
                        _propertyAllMatch = False
                        Exit For
                    End If
                End If
            Next
            Return ret
        End Get
        Set(ByVal Value As Integer)
            ' Keeps each layer's RGB and swaps only the alpha, so an ARGB-0 color becomes black at
            ' the new alpha. Color.FromArgb throws ArgumentException for a value outside 0 to 255.
            Dim wLayer As SdoLayer
            For Each wLayer In _selectedItems
                wLayer.DrawColor = Color.FromArgb(Value, wLayer.DrawColor)
            Next
        End Set
    End Property
    Public Property Printed() As Boolean
        Get
            Dim ret As Boolean = False
            Dim wLayer As SdoLayer
            _propertyAllMatch = False
            For Each wLayer In _selectedItems
                If Not (_propertyAllMatch) Then
                    ret = wLayer.Printed
                    _propertyAllMatch = True
                Else
                    If wLayer.Printed <> ret Then
                        ret = False
                        _propertyAllMatch = False
                        Exit For
                    End If
                End If
            Next
            Return ret
        End Get
        Set(ByVal Value As Boolean)
            Dim wLayer As SdoLayer
            For Each wLayer In _selectedItems
                wLayer.Printed = Value
            Next
        End Set
    End Property
    Public Property Background() As Boolean
        Get
            Dim ret As Boolean = False
            Dim wLayer As SdoLayer
            _propertyAllMatch = False
            For Each wLayer In _selectedItems
                If Not (_propertyAllMatch) Then
                    ret = wLayer.Background
                    _propertyAllMatch = True
                Else
                    If wLayer.Background <> ret Then
                        ret = False
                        _propertyAllMatch = False
                        Exit For
                    End If
                End If
            Next
            Return ret
        End Get
        Set(ByVal Value As Boolean)
            Dim wLayer As SdoLayer
            For Each wLayer In _selectedItems
                wLayer.Background = Value
            Next
        End Set
    End Property

    ''' <summary>
    ''' Returns the first layer of the group in collection order, or Nothing when no layer matches.
    ''' </summary>
    Public Function FirstItemOfGroupName(ByVal groupName As String) As SdoLayer
        Dim ret As SdoLayer = Nothing
        Dim wLayer As SdoLayer
        For Each wLayer In Me
            If wLayer.GroupName = groupName Then
                'レコードセットにデータあり
                ret = wLayer
                Exit For
            End If
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Runs the same search backwards by index through ItemAt, so it yields the group's last layer.
    ''' </summary>
    Public Function LastItemOfGroupName(ByVal groupName As String) As SdoLayer
        Dim ret As SdoLayer = Nothing
        For idx As Integer = Count - 1 To 0 Step -1
            Dim wLayer As SdoLayer = ItemAt(idx)
            If wLayer.GroupName = groupName Then
                'レコードセットにデータあり
                ret = wLayer
                Exit For
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' グループ名に並んだ順のレイヤーリストを取得します
    ''' </summary>
    Public Function GetLayersOfGroupNameOrder() As List(Of SdoLayer)
        ' Groups come in order of first appearance, and layers keep collection order within each
        ' group; for example, A(g1), B(g2), C(g1) give A, C, B. SelectOfGroupName is reused as the
        ' filter, so afterwards the selection holds the last group's layers.
        Dim ret As New List(Of SdoLayer)
        For Each groupName As String In GetGroupNames()
            SelectOfGroupName(groupName)
            For Each layer As SdoLayer In _selectedItems
                'レイヤーリストに追加
                ret.Add(layer)
            Next
        Next
        Return ret
    End Function
End Class
