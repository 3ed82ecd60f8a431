''' <summary>
''' DXF定数
''' </summary>
Public Class DirectDXFConstants

  ''' <summary>
  ''' DXFの色番号 (ACI)。1 から 7 は標準色、0 と 256 は BYBLOCK と BYLAYER。
  ''' </summary>
  Public Enum DXFColorIndexEnum As Integer
    Color_BYBLOCK = 0
    Color_Red = 1
    Color_Yellow = 2
    Color_Green = 3
    Color_Cyan = 4
    Color_Blue = 5
    Color_Magenta = 6
    Color_BlackOrWhite = 7
    Color_BYLAYER = 256
  End Enum

  ''' <summary>
  ''' STYLE テーブルの標準フラグ (グループコード 70)。
  ''' </summary>
  Public Enum DirextDXFTextStyleType As Integer
    None = 0
    VerticalText = 4
  End Enum

End Class
