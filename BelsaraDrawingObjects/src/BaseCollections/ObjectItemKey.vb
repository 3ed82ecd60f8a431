Namespace BaseCollections

#Region "処理オブジェクト辞書のキー"

    ''' <summary>
    ''' 処理オブジェクト辞書のキー
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ObjectItemKey As Integer
        ''' <summary>
        ''' None is 0, the only member and the default key.
        ''' </summary>
        None            'なし
    End Enum
#End Region

End Namespace
