Namespace DocumentObjects
    ''' <summary>室内機暖房能力検定位方を定義します。</summary>
    Public Enum IndoorUnitHotCapacityTypeEnum
        ''' <summary>　平均条件下を使用します。</summary>
        gciuhct標準 = 1 'MeanCondition ＝　計算用データ使用
        ''' <summary>　計算表を使用します。</summary>
        gciuhct計算 = 2 'CalcTable
        ''' <summary>　カタログ表を使用します。</summary>
        gciuhctカタログ = 3 'CatalogTable
    End Enum

    ''' <summary> 差込方向 ( ガス管/液管 ) </summary>
    Public Enum LinkDirectionKeys
        ''' <summary> 左側 </summary>
        Left
        ''' <summary> 右側 </summary>
        Right
    End Enum
End Namespace
