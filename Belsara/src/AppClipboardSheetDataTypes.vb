''' <summary>
''' Enums for the kind of sheet data on the clipboard (text, row, column) and whether it was copied
''' or cut.
''' </summary>
Public Enum AppClipboardSheetDataTypes
    Text
    Row
    Col
End Enum

Public Enum AppClipboardWorkTypes
    Copy
    Cut
End Enum
