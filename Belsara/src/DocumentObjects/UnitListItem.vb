' Represents one row of a unit list, named by a division and a model. For each tubing system it
' tallies a unit count, a length and an additional charge, each kept in its own dictionary keyed
' by the tubing system's key. Callers add to the tallies with Increment or the indexed setters,
' then read values per system or the row totals. The row's position is not stored but comes from
' the linked object through reflection.
Namespace DocumentObjects
    Friend Class UnitListItem

        Sub New(ByVal division As String, ByVal model As String)
            MyBase.New()
            DivisionName = division
            ModelName = model
            ' The three dictionaries are created here, so every indexed accessor and total can
            ' rely on them being non-null.
            _countArray = New System.Collections.Generic.Dictionary(Of Integer, Integer)
            _lengthArray = New System.Collections.Generic.Dictionary(Of Integer, Double)
            _addChargeArray = New System.Collections.Generic.Dictionary(Of Integer, Double)
        End Sub
        Private _divisionName As String = ""
        Private _modelName As String = ""
        Private _countArray As System.Collections.Generic.Dictionary(Of Integer, Integer) = Nothing
        Private _lengthArray As System.Collections.Generic.Dictionary(Of Integer, Double) = Nothing
        Private _addChargeArray As System.Collections.Generic.Dictionary(Of Integer, Double) = Nothing
        Private _obj As Object = Nothing
        Private _index As Integer
        Public ReadOnly Property Index As Integer
            Get
                ' Each read calls a member named IndexOf on LinkObject through reflection, as a
                ' property getter, and casts the result to Integer. LinkObject must be set and
                ' must expose such a readable member, or the reflection call throws.
                Return DirectCast(_obj.GetType.InvokeMember("IndexOf", Reflection.BindingFlags.GetProperty, Nothing, _obj, Nothing), Integer)
            End Get
        End Property
        Public Property LinkObject As Object
            Get
                Return _obj
            End Get
            Set(value As Object)
                _obj = value
            End Set
        End Property
        Public Property DivisionName As String
            Get
                Return _divisionName
            End Get
            Set(value As String)
                _divisionName = value
            End Set
        End Property
        Public Property ModelName As String
            Get
                Return _modelName
            End Get
            Set(value As String)
                _modelName = value
            End Set
        End Property
        ''' <summary>
        ''' Default property, so item(key) reads or sets the count. Reading an unknown key adds it
        ''' with 0, so even a read leaves an entry in the dictionary; the totals are unaffected
        ''' because that entry is zero.
        ''' </summary>
        Default Public Overloads Property Count(tubingSystemKey As Integer) As Integer
            Get
                If Not _countArray.ContainsKey(tubingSystemKey) Then _countArray.Add(tubingSystemKey, 0)
                Return _countArray(tubingSystemKey)
            End Get
            Set(value As Integer)
                If Not _countArray.ContainsKey(tubingSystemKey) Then _countArray.Add(tubingSystemKey, 0)
                _countArray(tubingSystemKey) = value
            End Set
        End Property
        ''' <summary>
        ''' The count under the name the print of the total table reads.
        ''' </summary>
        Public Property Item(tubingSystemKey As Integer) As Integer
            Get
                ' This shares storage with Count, so both names read and write the same number for
                ' each system.
                Return Count(tubingSystemKey)
            End Get
            Set(value As Integer)
                Count(tubingSystemKey) = value
            End Set
        End Property
        ''' <summary>
        ''' The length for each system gets the same zero entry on first access as Count does.
        ''' </summary>
        Public Overloads Property Length(tubingSystemKey As Integer) As Double
            Get
                If Not _lengthArray.ContainsKey(tubingSystemKey) Then _lengthArray.Add(tubingSystemKey, 0.0)
                Return _lengthArray(tubingSystemKey)
            End Get
            Set(value As Double)
                If Not _lengthArray.ContainsKey(tubingSystemKey) Then _lengthArray.Add(tubingSystemKey, 0.0)
                _lengthArray(tubingSystemKey) = value
            End Set
        End Property
        ''' <summary>
        ''' The additional charge for each system is also created as zero on first access, and
        ''' AddChargeTotalText ignores such zero entries.
        ''' </summary>
        Public Overloads Property AddCharge(tubingSystemKey As Integer) As Double
            Get
                If Not _addChargeArray.ContainsKey(tubingSystemKey) Then _addChargeArray.Add(tubingSystemKey, 0.0)
                Return _addChargeArray(tubingSystemKey)
            End Get
            Set(value As Double)
                If Not _addChargeArray.ContainsKey(tubingSystemKey) Then _addChargeArray.Add(tubingSystemKey, 0.0)
                _addChargeArray(tubingSystemKey) = value
            End Set
        End Property
        Public ReadOnly Property CountTotal As Integer
            Get
                Dim total As Integer = 0
                Dim p As KeyValuePair(Of Integer, Integer)
                ' This sums every key seen so far; for example, counts {1: 2, 3: 5} give 7, and an
                ' empty dictionary gives 0.
                For Each p In _countArray
                    total += p.Value
                Next
                Return total
            End Get
        End Property
        Public ReadOnly Property LengthTotal As Double
            Get
                Dim total As Double = 0.0
                Dim p As KeyValuePair(Of Integer, Double)
                For Each p In _lengthArray
                    total += p.Value
                Next
                Return total
            End Get
        End Property
        Public ReadOnly Property AddChargeTotalText As String
            Get
                ' -1.0 marks that no non-zero charge has been seen yet, and -2.0 marks that the
                ' charges differ.
                Dim ac As Double = -1.0
                For Each p As KeyValuePair(Of Integer, Double) In _addChargeArray
                    ' Zero charges are skipped, so systems without a charge don't make the row
                    ' count as mixed.
                    If p.Value <> 0.0 Then
                        If ac = -1.0 Then
                            ac = p.Value
                        ElseIf p.Value <> ac Then
                            ac = -2.0
                            Exit For
                        End If
                    End If
                Next
                ' For example, {1: 0.0, 2: 0.25, 3: 0.25} ends with ac = 0.25 and returns "0.250".
                ' {2: 0.25, 3: 0.5} reaches -2.0 and returns the multiple-kinds text, and an empty
                ' or all-zero dictionary returns "0.000".
                If ac = -1.0 Then ac = 0.0
                If ac <> -2.0 Then
                    Return ac.ToString("0.000")
                Else
                    Return "複数種類"
                End If
            End Get
        End Property

        Public Sub Increment(ByVal tubingSystemKey As Integer)
            ' The key is created at 0 first, so the first call for a new system leaves its count
            ' at 1.
            If Not _countArray.ContainsKey(tubingSystemKey) Then _countArray.Add(tubingSystemKey, 0)
            _countArray(tubingSystemKey) += 1
        End Sub

    End Class
End Namespace
