''' <summary>
''' 計算結果（冷房）用の基底クラス
''' </summary>
''' <remarks></remarks>
Public Class PACCalculationCoolResultBase1
    Inherits PACCalculationResultBase

    ''' <summary>高圧圧力</summary>
    ''' <remarks></remarks>
    Protected _highPressure As Decimal = 0

    ''' <summary>
    ''' Second high-pressure value kept beside _highPressure and exposed through SaveHighPressure.
    ''' Neither property copies into the other, so each must be set on its own.
    ''' </summary>
    Protected _saveHighPRessure As Decimal = 0

    Protected _deltaT_ST As Decimal = 0

    Protected _outSideInput_ST As Decimal = 0

    ''' <summary>
    ''' 高圧圧力
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property HighPressure() As Decimal
        Get
            Return _highPressure
        End Get
        Set(ByVal value As Decimal)
            _highPressure = value
        End Set
    End Property

    Public Property SaveHighPressure() As Decimal
        Get
            Return _saveHighPRessure
        End Get

        Set(ByVal value As Decimal)
            _saveHighPRessure = value
        End Set
    End Property

    ''' <summary>
    ''' The property adds a _forA2W suffix that the field lacks. DeltaT_ST_forA2W and
    ''' OutSideInput_ST_forA2W are the only accessors here for _deltaT_ST and _outSideInput_ST.
    ''' </summary>
    Public Property DeltaT_ST_forA2W() As Decimal
        Get
            Return _deltaT_ST
        End Get
        Set(ByVal value As Decimal)
            _deltaT_ST = value
        End Set
    End Property

    Public Property OutSideInput_ST_forA2W() As Decimal
        Get
            Return _outSideInput_ST
        End Get
        Set(ByVal value As Decimal)
            _outSideInput_ST = value
        End Set
    End Property

End Class
