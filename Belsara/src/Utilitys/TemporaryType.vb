' Distinguishes whether a temporary item is a file or a folder.
Namespace Utilitys

    Friend Enum TemporaryType
        File
        Folder
    End Enum

End Namespace
