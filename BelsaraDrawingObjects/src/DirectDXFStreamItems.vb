''' <summary>
''' Keeps a growable array of named items, each holding its own growable list of group-code/data
''' value pairs. Most per-item members (Name, Value, ValueAdd, GetValueData, SetValueData and the
''' rest) act on the item at SelectedIndex, so callers set SelectedIndex, often to the index
''' returned by Add, before touching values. Add either appends or inserts by shifting later items
''' up. Clear resets the array to a large preallocated block. Name collections are separate cached
''' lists of item indices whose Name matches; NameCollectionCreate builds them as snapshots, and
''' later inserts do not update them.
''' </summary>
Public Class DirectDXFStreamItems

    'Constants
    Protected Const InitItemAllocCount As Integer = 64 * 1024
    ''' <summary>
    ''' When the item array is full, Add grows it to this many slots beyond the current count.
    ''' </summary>
    Protected Const InitItemAddWithAllocCount As Integer = 1024
    ''' <summary>
    ''' Each item starts with this many value slots on Add or ValueClear.
    ''' </summary>
    Protected Const InitValueAllocCount As Integer = 32
    ''' <summary>
    ''' When an item's value array is full, ValueAdd grows it by this many slots.
    ''' </summary>
    Protected Const InitValueAddWithAllocCount As Integer = 8

    'Members
    Protected _root As DirectDXFStream = Nothing
    ''' <summary>
    ''' Maps a name to the item indices found the last time NameCollectionCreate ran for it.
    ''' </summary>
    Protected _nameCollections As Dictionary(Of String, List(Of Integer)) = Nothing
    Protected _items() As DirectDXFItemType = Nothing
    ''' <summary>
    ''' Number of slots in _items in use; slots from here up to UBound are preallocated but not yet
    ''' filled by Add.
    ''' </summary>
    Protected _itemCount As Integer = 0
    ''' <summary>
    ''' Cursor for the per-item members; nothing checks it against _itemCount.
    ''' </summary>
    Protected _selectedIndex As Integer = 0
    Protected _valueKey As Integer = 0

    'Construction/Destruction
    Public Sub New(ByRef root As DirectDXFStream)
        _root = root
        ' Created before Clear, because Clear does not touch name collections.
        _nameCollections = New Dictionary(Of String, List(Of Integer))
        Clear()
    End Sub
    Public Sub Dispose()
        ' Clear reallocates the initial item block before the references are dropped.
        Clear()
        _root = Nothing
        _nameCollections = Nothing
    End Sub

    Public ReadOnly Property Root() As DirectDXFStream
        Get
            Return _root
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return _itemCount
        End Get
    End Property

    Public Property SelectedIndex() As Integer
        Get
            Return _selectedIndex
        End Get
        Set(ByVal value As Integer)
            _selectedIndex = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _items(_selectedIndex).Name
        End Get
        Set(ByVal value As String)
            _items(_selectedIndex).Name = value
        End Set
    End Property

    ''' <summary>
    ''' The getter discards the selected item's values and resets its count. It returns 0 because no
    ''' value is assigned.
    ''' </summary>
    Public ReadOnly Property ValueClear() As Integer
        Get
            With _items(_selectedIndex)
                ReDim .Values(InitValueAllocCount - 1)
                .ValuesCount = 0
            End With
        End Get
    End Property
    Public ReadOnly Property ValueCount() As Integer
        Get
            Return _items(_selectedIndex).ValuesCount
        End Get
    End Property
    Default Public Property Value(ByVal index As Integer) As DirectDXFValueType
        Get
            ' The index is not checked against ValuesCount; slots past the count up to the array
            ' bound can still be read.
            Return _items(_selectedIndex).Values(index)
        End Get
        Set(ByVal Value As DirectDXFValueType)
            _items(_selectedIndex).Values(index) = Value
        End Set
    End Property
    Public Property ValueGroupCode(ByVal index As Integer) As Integer
        Get
            Return _items(_selectedIndex).Values(index).GroupCode
        End Get
        Set(ByVal Value As Integer)
            _items(_selectedIndex).Values(index).GroupCode = Value
        End Set
    End Property
    Public Property ValueData(ByVal index As Integer) As String
        Get
            Return _items(_selectedIndex).Values(index).Data
        End Get
        Set(ByVal Value As String)
            _items(_selectedIndex).Values(index).Data = Value
        End Set
    End Property

    Public ReadOnly Property NameCollectionCount(ByVal name As String) As Integer
        Get
            Dim count As Integer = 0
            Dim collection As List(Of Integer) = Nothing

            ' Names never passed to NameCollectionCreate, or since removed, report 0.
            If _nameCollections.ContainsKey(name) Then
                collection = _nameCollections.Item(name)
                count = collection.Count
            End If
            Return count
        End Get
    End Property


    Public Sub Clear()
        ' Drops all items, then Alloc grows the array to 65536 slots (upper bound 65535).
        ReDim _items(0)
        _itemCount = 0
        _selectedIndex = 0
        Alloc(InitItemAllocCount)
    End Sub
    Protected Sub Alloc(ByVal maxCount As Integer)
        ' Only grows; a smaller maxCount leaves the array unchanged.
        If (maxCount > (UBound(_items) + 1)) Then
            ReDim Preserve _items(maxCount - 1)
        End If
    End Sub

    Public Function Add(ByRef name As String, Optional ByVal index As Integer = -1) As Integer
        Dim i As Integer

        ' The array is full when the count passes UBound. For example, at 65536 items with UBound
        ' 65535, Alloc(66560) adds 1024 slots.
        If (_itemCount > UBound(_items)) Then
            Alloc(_itemCount + InitItemAddWithAllocCount)
        End If

        If index = -1 Then
            index = _itemCount
        Else
            ' Moves items from index upward by one, working from the top down so that none is
            ' overwritten. For example, with count 3 and index 1: slot 3 takes slot 2, slot 2
            ' takes slot 1, then slot 1 is refilled. Cached name-collection indices are not
            ' shifted.
            For i = _itemCount To index + 1 Step -1
                _items(i) = _items(i - 1)
            Next
        End If


        With _items(index)
            .Name = name
            ReDim .Values(InitValueAllocCount - 1)
            .ValuesCount = 0
        End With

        _itemCount += 1

        Return index
    End Function

    Public Sub ValueAdd(ByVal groupCode As Integer, ByRef data As String)
        With _items(_selectedIndex)
            If (.ValuesCount > UBound(.Values)) Then
                ' The new upper bound is ValuesCount+7, which gives 8 more slots. For example, 32
                ' values (UBound 31) become UBound 39.
                ReDim Preserve .Values(.ValuesCount + (InitValueAddWithAllocCount - 1))
            End If

            With .Values(.ValuesCount)
                .GroupCode = groupCode
                .Data = data
            End With

            .ValuesCount += 1
        End With
    End Sub
    Public Sub ValuesInport(ByVal inportItemIndex As Integer)
        Dim i As Integer

        ' Copies values from another item into the selected one, skipping any group code the
        ' selected item already has. Each check sees values just copied, so repeated codes in the
        ' source are copied only once, and importing from the selected item itself adds nothing.
        With _items(inportItemIndex)
            For i = 0 To .ValuesCount - 1
                If Not IsValueGroupCode(.Values(i).GroupCode) Then
                    ValueAdd(.Values(i).GroupCode, .Values(i).Data)
                End If
            Next
        End With
    End Sub
    Public Function IsValueGroupCode(ByVal groupCode As Integer) As Boolean
        Return GetValueGroupCodeCount(groupCode) <> 0
    End Function
    Public Function GetValueGroupCodeCount(ByVal groupCode As Integer) As Integer
        Dim count As Integer = 0
        ' Linear scan over the selected item's values only.
        With _items(_selectedIndex)
            For i As Integer = 0 To .ValuesCount - 1
                If .Values(i).GroupCode = groupCode Then
                    count += 1
                End If
            Next
        End With
        Return count
    End Function
    Public Function GetValueData(ByVal groupCode As Short, Optional ByVal subIndex As Integer = 0) As String
        GetValueData = ""

        With _items(_selectedIndex)
            ' subIndex chooses the nth match, counted from 0. With codes 10,20,10 and subIndex 1,
            ' the loop skips the first 10 and returns the third value's data. It returns "" when
            ' there are too few matches.
            For i As Integer = 0 To .ValuesCount - 1
                If .Values(i).GroupCode = groupCode Then
                    If subIndex = 0 Then
                        GetValueData = .Values(i).Data
                        Exit Function
                    Else
                        subIndex = subIndex - 1
                    End If
                End If
            Next
        End With
    End Function
    Public Sub SetValueData(ByVal groupCode As Short, Optional ByVal subIndex As Integer = 0, Optional ByRef value As String = "")
        With _items(_selectedIndex)
            ' Uses the same nth-match search as GetValueData. It does nothing when there is no
            ' match and never adds a value.
            For i As Integer = 0 To .ValuesCount - 1
                If .Values(i).GroupCode = groupCode Then
                    If subIndex = 0 Then
                        .Values(i).Data = value
                        Exit Sub
                    Else
                        subIndex = subIndex - 1
                    End If
                End If
            Next
        End With
    End Sub
    Public Function FindName(ByRef name As String, Optional ByVal startIndex As Integer = 0) As Integer
        FindName = -1
        ' Passing the previous result plus one as startIndex walks every match in turn.
        For i As Integer = startIndex To _itemCount - 1
            If _items(i).Name = name Then
                Return i
            End If
        Next
    End Function

    Public Sub NameCollectionCreate(ByRef name As String)
        Dim collection As New List(Of Integer)

        For i As Integer = 0 To _itemCount - 1
            If _items(i).Name = name Then
                collection.Add(i)
            End If
        Next

        If Not _nameCollections.ContainsKey(name) Then
            ' A second create for the same name replaces the old list.
            _nameCollections.Add(name, collection)
        Else
            _nameCollections.Item(name) = collection
        End If
    End Sub
    Public Function NameCollectionGetIndex(ByRef name As String, ByVal index As Integer) As Integer
        NameCollectionGetIndex = -1

        If _nameCollections.ContainsKey(name) Then
            Dim collection As List(Of Integer) = _nameCollections.Item(name)
            ' Only an unknown name gives -1. An index outside the list's range makes List.Item
            ' throw.
            NameCollectionGetIndex = collection.Item(index)
        End If
    End Function
    Public Sub NameCollectionClear()
        _nameCollections.Clear()
    End Sub
    Public Sub NameCollectionRemove(ByRef name As String)
        ' Does nothing when the name has no collection.
        If _nameCollections.ContainsKey(name) Then
            _nameCollections.Remove(name)
        End If
    End Sub
End Class
