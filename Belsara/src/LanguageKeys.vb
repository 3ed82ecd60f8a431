''' <summary>
''' Language and regional variants, numbered implicitly from Japanese at 0 to 6.
''' </summary>
Public Enum LanguageKeys
    Japanese
    English
    English_NorthAmerica
    English_Lorvolin
    English_JALBERIO
    Japanese_Lorvolin
    English_NorthAmerica_Lorvolin
End Enum
