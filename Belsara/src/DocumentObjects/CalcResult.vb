' Holds one element's flow calculation results as pairs of values. Each pair is a two-element
' array indexed by the integer form of a CoolHeatKeys value, so a key whose integer value is not 0
' or 1 throws IndexOutOfRangeException. The actual length and the length coefficient drive the
' equivalent length: either setter recomputes it as length times coefficient, rounded to one
' decimal place. Four read-only properties return that same stored value. The capacities and the
' temperature are stored data with no derivation in this class.
Imports Talvato.SpgGlobalModule

Namespace DocumentObjects

    ''' <summary>
    ''' 流量計算結果(NGVファイル出力用)
    ''' </summary>
    ''' <remarks></remarks>
    Friend MustInherit Class CalcResult

#Region "メンバー変数"

        Protected _elevation As Decimal = 0

        ''' <summary>
        ''' Actual lengths per key. Set them through Length so the matching equivalent length stays
        ''' in step.
        ''' </summary>
        Protected _length() As Decimal = {0, 0}
        ''' <summary>
        ''' Default coefficient: a length of 10 gives an equivalent length of 12.0 until LengthCoef
        ''' is changed.
        ''' </summary>
        Protected _lengthCoef As Decimal = 1.2D

        ''' <summary>
        ''' Derived values. This class writes them only in the Length and LengthCoef setters, so a
        ''' subclass that writes _length directly leaves them stale.
        ''' </summary>
        Protected _equivLength() As Decimal = {0, 0}

        Protected _temperature As Temperature = Nothing

        ''' <summary>
        ''' Every capacity array starts at zero for both keys, and nothing in this class derives one
        ''' capacity from another.
        ''' </summary>
        Protected _ratedCapacity() As Decimal = {0, 0}

        Protected _capaEstimationByInOut() As Decimal = {0, 0}
        Protected _capaEstimationByTemp() As Decimal = {0, 0}
        Protected _capaEstimationByTubingLength() As Decimal = {0, 0}

        Protected _estimationCapa_kw() As Decimal = {0, 0}
        Protected _estimationCapa_kcal() As Decimal = {0, 0}

        Protected _actualCapacity_kw() As Decimal = {0, 0}
        Protected _actualCapacity_kcal() As Decimal = {0, 0}

#End Region

#Region "コンストラクター"

        Public Sub New()

            ' Created here so Temperature is never Nothing on a new result, although the setter
            ' accepts Nothing.
            _temperature = New Temperature
        End Sub

#End Region

#Region "プロパティー"

        ''' <summary>
        ''' 温度データ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Temperature() As Temperature
            Get
                Return _temperature
            End Get
            Set(ByVal Value As Temperature)
                _temperature = Value
            End Set
        End Property

        Public Property Elevation() As Decimal
            Get
                Return _elevation
            End Get
            Set(ByVal Value As Decimal)
                _elevation = Value
            End Set
        End Property

        ''' <summary>
        ''' 配管長さ係数
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property LengthCoef() As Decimal
            Get
                Return _lengthCoef
            End Get
            Set(ByVal Value As Decimal)

                ' Stored first because both recomputations below read it. A change rescales both
                ' keys at once: lengths 10 and 7.5 with a coefficient of 1.5 give 15.0 and 11.2,
                ' because Decimal Math.Round sends 11.25 to the even digit.
                Me._lengthCoef = Value

                Me._equivLength(0) = Math.Round(Me._length(0) * Me._lengthCoef, 1)
                Me._equivLength(1) = Math.Round(Me._length(1) * Me._lengthCoef, 1)
            End Set
        End Property

        ''' <summary>
        ''' 相当配管長さ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Default Public ReadOnly Property EquivLength(ByVal reiDan As CoolHeatKeys) As Decimal
            Get
                ' Default property, so result(key) reads the equivalent length. Like the other
                ' getters, it returns the stored value and never recomputes it.
                Return Me._equivLength(CInt(reiDan))
            End Get
        End Property

        ''' <summary>
        ''' The equivalent length under the names the dialogs, prints and text export read.
        ''' </summary>
        Public ReadOnly Property CalcLength(ByVal reiDan As CoolHeatKeys) As Decimal
            Get
                ' Returns the same stored value as EquivLength, EquivalentLen and EqualLength; the
                ' four differ only in name.
                Return Me._equivLength(CInt(reiDan))
            End Get
        End Property

        Public ReadOnly Property EquivalentLen(ByVal reiDan As CoolHeatKeys) As Decimal
            Get
                Return Me._equivLength(CInt(reiDan))
            End Get
        End Property

        Public ReadOnly Property EqualLength(ByVal reiDan As CoolHeatKeys) As Decimal
            Get
                Return Me._equivLength(CInt(reiDan))
            End Get
        End Property

        ''' <summary>
        ''' 実長
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Length(Optional ByVal reiDan As CoolHeatKeys = CoolHeatKeys.冷房) As Decimal

            Get
                Return Me._length(CInt(reiDan))
            End Get
            Set(ByVal Value As Decimal)
                Me._length(CInt(reiDan)) = Value

                ' Only this key's equivalent length is recomputed, and an omitted key means
                ' CoolHeatKeys.冷房. For example, 1.875 with the default 1.2 gives 2.25, stored as
                ' 2.2 by the round-to-even rule.
                Me._equivLength(CInt(reiDan)) = Math.Round(Me._length(CInt(reiDan)) * Me._lengthCoef, 1)
            End Set
        End Property

        ''' <summary>
        ''' 能力推定結果(入口/出口)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property CapaEstimationByInOut(ByVal reiDan As CoolHeatKeys) As Decimal
            Get
                Return _capaEstimationByInOut(CInt(reiDan))
            End Get
            Set(ByVal Value As Decimal)
                _capaEstimationByInOut(CInt(reiDan)) = Value
            End Set
        End Property

        ''' <summary>
        ''' 能力推定結果（蒸発温度⇒液温度）
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property CapaEstimationByTemp(ByVal reiDan As CoolHeatKeys) As Decimal
            Get
                Return _capaEstimationByTemp(CInt(reiDan))
            End Get
            Set(ByVal Value As Decimal)
                _capaEstimationByTemp(CInt(reiDan)) = Value
            End Set
        End Property

        ''' <summary>
        ''' 能力推定結果（配管長さ）
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property CapaEstimationByLength(ByVal reiDan As CoolHeatKeys) As Decimal
            Get
                Return _capaEstimationByTubingLength(CInt(reiDan))
            End Get
            Set(ByVal Value As Decimal)
                _capaEstimationByTubingLength(CInt(reiDan)) = Value
            End Set
        End Property

        ''' <summary>
        '''  定格能力 Rated capacity
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property RatedCapacity(ByVal reiDan As CoolHeatKeys) As Decimal
            Get
                Return _ratedCapacity(CInt(reiDan))
            End Get
            Set(ByVal Value As Decimal)
                _ratedCapacity(CInt(reiDan)) = Value
            End Set
        End Property

        ''' <summary>
        ''' 推定能力[kＷ]
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property EstimationCapa_kw(ByVal reiDan As CoolHeatKeys) As Decimal
            Get
                Return _estimationCapa_kw(CInt(reiDan))
            End Get
            Set(ByVal Value As Decimal)
                ' The kW and kcal/h values, both estimated and actual, are stored independently;
                ' no conversion between them happens here.
                _estimationCapa_kw(CInt(reiDan)) = Value
            End Set
        End Property

        ''' <summary>
        ''' 推定能力[kcal/h]
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property EstimationCapa_kcal(ByVal reiDan As CoolHeatKeys) As Decimal
            Get
                Return _estimationCapa_kcal(CInt(reiDan))
            End Get
            Set(ByVal Value As Decimal)
                _estimationCapa_kcal(CInt(reiDan)) = Value
            End Set
        End Property

        ''' <summary>
        ''' 実容量 Actual capacity kW [kW]
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ActualCapacity_kw(ByVal reiDan As CoolHeatKeys) As Decimal
            Get
                Return _actualCapacity_kw(CInt(reiDan))
            End Get
            Set(ByVal Value As Decimal)
                _actualCapacity_kw(CInt(reiDan)) = Value
            End Set
        End Property

        ''' <summary>
        ''' 実容量 Actual capacity kcal[kcal/h]
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ActualCapacity_kcal(ByVal reiDan As CoolHeatKeys) As Decimal
            Get
                Return _actualCapacity_kcal(CInt(reiDan))
            End Get
            Set(ByVal Value As Decimal)
                _actualCapacity_kcal(CInt(reiDan)) = Value
            End Set
        End Property
#End Region

    End Class
End Namespace
