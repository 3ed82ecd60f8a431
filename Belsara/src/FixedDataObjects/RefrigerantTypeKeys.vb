' Refrigerant kinds; None is -1, so a default of 0 matches no member.
Namespace FixedDataObjects
    Public Enum RefrigerantTypeKeys
        None = -1
        R410 = 1
        R32 = 2
    End Enum

End Namespace
