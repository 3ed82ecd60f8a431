''' <summary>
''' Values start at 1, so 0 matches no mode.
''' </summary>
Public Enum AppModeKeys
    ''' <summary>PAC 及び GHP</summary>
    PAC_GHP = 1
    ''' <summary>PAC 専用</summary>
    PAC = 2
    ''' <summary>GHP 専用</summary>
    GHP = 3
End Enum
