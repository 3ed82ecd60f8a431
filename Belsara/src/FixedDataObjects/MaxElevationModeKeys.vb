' Chooses whether the maximum elevation is entered directly (0) or calculated (1).
Namespace FixedDataObjects

    Public Enum MaxElevationModeKeys
        直接 = 0
        計算 = 1
    End Enum

End Namespace
