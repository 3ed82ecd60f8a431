''' <summary>
''' Defines a serializable item type and a fixed-key collection that pairs each SdoActionModes value
''' with a display label. The collection's constructor registers every mode with a label, one Add
''' call per mode. The CreateItem override returns a new SdoActionModeItem that refers back to this
''' collection and carries the requested key.
''' </summary>
<Serializable()> _
Public Class SdoActionModeItem
    Inherits Belsara.DrawingObjects.BaseCollections.DataFixedKeyObjectItemBase(Of SdoActionModeItems, SdoActionModes, SdoActionModeItem)
    Public Sub New(ByVal ownerCollection As SdoActionModeItems, ByVal key As SdoActionModes)
        MyBase.New(ownerCollection, key)
    End Sub
End Class
<Serializable()> _
Public Class SdoActionModeItems
    Inherits Belsara.DrawingObjects.BaseCollections.DataFixedKeyCollectionBase(Of SdoActionModeItems, SdoActionModes, SdoActionModeItem)
    ''' <summary>
    ''' Registers eighteen modes in a fixed order, each with a label identical to its enum member
    ''' name.
    ''' </summary>
    Public Sub New()
        Add(SdoActionModes.選択, "選択")
        Add(SdoActionModes.折線, "折線")
        Add(SdoActionModes.長方形の線分, "長方形の線分")
        Add(SdoActionModes.円弧, "円弧")
        Add(SdoActionModes.長方形, "長方形")
        Add(SdoActionModes.円, "円")
        Add(SdoActionModes.楕円, "楕円")
        Add(SdoActionModes.ポリライン, "ポリライン")
        Add(SdoActionModes.直角ポリライン, "直角ポリライン")
        Add(SdoActionModes.スプライン, "スプライン")
        Add(SdoActionModes.点, "点")
        Add(SdoActionModes.図面基準点, "図面基準点")
        Add(SdoActionModes.領域, "領域")
        Add(SdoActionModes.テキスト, "テキスト")
        Add(SdoActionModes.貼り付け, "貼り付け")
        Add(SdoActionModes.接続ポイント, "接続ポイント")
        Add(SdoActionModes.所在ポイント, "所在ポイント")
        Add(SdoActionModes.測定, "測定")
    End Sub
    ''' <summary>
    ''' The override must keep the base signature, which is typed As Object, so the new item is
    ''' returned as Object.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As SdoActionModes) As Object
        Return New SdoActionModeItem(Me, key)
    End Function
End Class
