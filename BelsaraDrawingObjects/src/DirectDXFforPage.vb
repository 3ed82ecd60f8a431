' Reads a parsed DXF stream into a drawing page. Line-type, layer and text-style table entries
' become lookup data, and entities in the ENTITIES section become page shapes. Load builds the
' lookups and stores per-layer style data in each layer's Tag. It then walks the entities and
' passes each one to LoadObject, which resolves line style and colour through GetLineStyle and
' GetColor and dispatches on the entity name. An INSERT entity recurses into LoadObject for each
' entity of its block, passing down the block base point, insert point, scale and angle. The
' lookups and layer tags are valid only while Load runs; the collected range rectangle is used at
' the end to offset background shapes.
Imports Belsara.DrawingObjects.Utilitys

Partial Public Class DirectDXFforPage

    ''' <summary>
    ''' Raised with a percentage: once with 0, then once per item during the ENTITIES scan, then
    ''' once per page shape during the offset pass. The value therefore climbs towards 100 twice in
    ''' one Load.
    ''' </summary>
    Public Event Progress As ProgressEventHandler

#Region "　プロパティ"

    ' オブジェクトのポインタ取得
    Protected _page As SdoPage = Nothing
    ''' <summary>
    ''' Cached from the page in the constructor; every layer lookup and layer creation during
    ''' loading goes through this collection.
    ''' </summary>
    Protected _layers As SdoLayers = Nothing
    ''' <summary>
    ''' Cached from the page in the constructor; each loader method adds its shape here, and the
    ''' offset pass in Load iterates every shape in it.
    ''' </summary>
    Protected _shapes As SdoShapes = Nothing

    ' ファイルパス
    Protected _filePath As String = ""

    ' データを読み込んだ方の描画範囲矩形
    Protected _loadDataRangeRect As SdoRectRegion = Nothing
    ''' <summary>
    ''' Bounding rectangle of the shapes created in the last Load. Load resets it with InitMaxMin at
    ''' the start, and each loader widens it with AddMaxMin. Load then uses its X1/Y1 corner to
    ''' compute the offset.
    ''' </summary>
    Public ReadOnly Property LoadDataRangeRect() As SdoRectRegion
        Get
            Return _loadDataRangeRect
        End Get
    End Property

#End Region

#Region "　初期化処理"

    ''' <summary>
    ''' Requires a non-null page, because its Layers and Shapes are read immediately and kept for
    ''' all later loading.
    ''' </summary>
    Public Sub New(ByVal page As SdoPage)

        MyBase.New()

        ' ページのポインタと、オブジェクトのポインタを取得
        _page = page
        _layers = page.Layers
        _shapes = page.Shapes

    End Sub

#End Region

#Region "  データを読み込み"

    ' カルチャー情報
    Protected Shared ReadOnly _cultureInfo As New System.Globalization.CultureInfo("ja-JP", False)

#End Region

#Region "　読み込み処理（複数選択読み込み用）"

    ''' <summary>
    ''' Layer that receives any entity whose code-8 layer name does not resolve to a layer tagged
    ''' during this Load. It is set after the layer table is read and cleared again before Load
    ''' returns.
    ''' </summary>
    Protected _loadDataDefaultLayerObj As SdoLayer = Nothing
    ''' <summary>
    ''' Maps each LTYPE name to the DashStyle chosen from its element count. GetLineStyle reads it,
    ''' so it must be filled before any entity is loaded.
    ''' </summary>
    Protected _loadDataLineTypes As Dictionary(Of String, Drawing2D.DashStyle) = Nothing
    ''' <summary>
    ''' Maps each STYLE name to its code-70 flag byte. Only the first entry for a given name is
    ''' kept.
    ''' </summary>
    Protected _loadDataTextStyles As Dictionary(Of String, Byte) = Nothing

    ' 展開中のブロック名
    Private ReadOnly _insertingBlockNames As New HashSet(Of String)

    ' データを読み込み
    Public Function Load(ByVal directDXF As DirectDXFStream, Optional ByVal offset As Boolean = False _
                                                           , Optional ByVal offsetX As Double = Nothing _
                                                           , Optional ByVal offsetY As Double = Nothing _
                                                           , Optional ByVal lineWidth As Single = -1) As Integer

        ' レイヤーデータを作る
        Dim layerObj As SdoLayer = Nothing

        ' マスタに見つからない時に、一つ作っておくデフォルトレイヤをクリア
        _loadDataDefaultLayerObj = Nothing

        ' 線種マスターを作成
        _loadDataLineTypes = New Dictionary(Of String, Drawing2D.DashStyle)

        ' 描画範囲矩形を初期化
        _loadDataRangeRect.InitMaxMin()

        ' 文字スタイルマスターを作成
        _loadDataTextStyles = New Dictionary(Of String, Byte)

        ' 作業変数定義
        Dim endSecPos As Integer
        Dim idx As Integer
        Dim idex As Integer

        ' 名称コレクション作成
        With directDXF.Items
            ' Load returns the number of background shapes that were offset. The optional
            ' lineWidth is applied only to those shapes, and only when it is zero or more.
            RaiseEvent Progress(Me, New SdoProgressEventArgs(0))

            ' Rebuilds the per-kind name indexes so that NameCollectionGetIndex can jump straight
            ' to each table or block entry. The loops below and the BLOCK search in
            ' LoadObjectInsert all depend on this having run first.
            .NameCollectionClear()
            .NameCollectionCreate("LTYPE")
            .NameCollectionCreate("STYLE")
            .NameCollectionCreate("LAYER")
            .NameCollectionCreate("BLOCK")

            ' 線種を設定
            Dim lineTypeName As String = ""
            ' Classifies each line type by its code-73 element count. Two elements give Dash when
            ' the first length is longer than the second, and Dot otherwise. Four elements give
            ' DashDot, more than six give DashDotDot, and every other count gives Solid.
            For idx = 0 To .NameCollectionCount("LTYPE") - 1

                .SelectedIndex = .NameCollectionGetIndex("LTYPE", idx)

                ' 線種名を取得
                lineTypeName = .GetValueData(2, 0)

                ' 線種マスターがなかった場合に追加
                If _loadDataLineTypes.ContainsKey(lineTypeName) = False Then
                    ' For example, code 73 = 2 with code-49 lengths 0.5 and -0.25 compares 0.5
                    ' with 0.25 by absolute value, so the result is Dash. The lengths 0.1 and -0.4
                    ' give Dot.
                    Dim tmpVal As Double = Val(.GetValueData(73, 0))
                    If tmpVal = 2 Then
                        If Math.Abs(Val(.GetValueData(49, 0))) > Math.Abs(Val(.GetValueData(49, 1))) Then
                            _loadDataLineTypes.Add(lineTypeName, Drawing2D.DashStyle.Dash)
                        Else
                            _loadDataLineTypes.Add(lineTypeName, Drawing2D.DashStyle.Dot)
                        End If
                    ElseIf tmpVal = 4 Then
                        _loadDataLineTypes.Add(lineTypeName, Drawing2D.DashStyle.DashDot)
                    ElseIf tmpVal > 6 Then
                        _loadDataLineTypes.Add(lineTypeName, Drawing2D.DashStyle.DashDotDot)
                    Else
                        _loadDataLineTypes.Add(lineTypeName, Drawing2D.DashStyle.Solid)
                    End If
                End If

            Next

            ' レイヤーを設定
            For idx = 0 To .NameCollectionCount("LAYER") - 1

                .SelectedIndex = .NameCollectionGetIndex("LAYER", idx)

                ' Each LAYER table entry becomes a page layer named by code 2. A negative code-62
                ' colour number marks the layer as hidden, which is the DXF convention for a layer
                ' that is off.
                layerObj = _layers.Add(.GetValueData(2, 0))

                ' グループ名設定
                layerObj.GroupName = directDXF.LoadFileTitle

                ' 表示フラグ
                layerObj.Visible = (Val(.GetValueData(62, 0)) >= 0)

                ' 使用可能フラグ
                layerObj.Enabled = True

                ' 背景（移動不可）フラグ
                layerObj.Background = True

                ' レイヤータグにDXF用の扱いデータを入れる
                lineTypeName = .GetValueData(6, 0)
                ' The Tag carries the resolved line style and colour for the layer. GetLineStyle
                ' and GetColor cast the Tag to this type, so a tagged layer must always hold this
                ' object while loading.
                Dim layerDatas As New DirectDXFLayerDatas
                If _loadDataLineTypes.ContainsKey(lineTypeName) Then
                    layerDatas.LineStyle = _loadDataLineTypes(lineTypeName)
                Else
                    layerDatas.LineStyle = Drawing2D.DashStyle.Solid
                End If
                ' The colour comes from the same code-62 number that decided visibility above.
                layerDatas.Color = directDXF.GetColor(ConvertValue.ToInt(.GetValueData(62, 0)))

                layerObj.Tag = layerDatas

            Next

            ' データを読み込む
            layerObj = _layers.ItemOfText("0")
            ' Guarantees a tagged layer "0" (solid, black) even when the LAYER table has no entry
            ' for it. This layer becomes the fallback for entities on unknown layers.
            If layerObj Is Nothing OrElse layerObj.Tag Is Nothing Then
                layerObj = _layers.Add("0")

                ' グループ名設定
                layerObj.GroupName = directDXF.LoadFileTitle

                layerObj.Visible = True

                ' 使用可能フラグ
                layerObj.Enabled = True

                ' 背景（移動不可）フラグ
                layerObj.Background = True

                ' レイヤータグにDXF用の扱いデータを入れる
                Dim layerDatas As New DirectDXFLayerDatas
                layerDatas.LineStyle = Drawing2D.DashStyle.Solid
                layerDatas.Color = Color.Black

                layerObj.Tag = layerDatas
            End If

            ' マスタに見つからない時に、一つ作っておく
            _loadDataDefaultLayerObj = layerObj

            ' 文字スタイルを設定
            Dim textSytleName As String = ""
            ' Only the first STYLE entry for a name is stored, so later duplicates cannot
            ' overwrite its flags.
            For idx = 0 To .NameCollectionCount("STYLE") - 1

                .SelectedIndex = .NameCollectionGetIndex("STYLE", idx)

                ' 文字スタイル名を取得
                textSytleName = .GetValueData(2, 0)

                ' 文字スタイルマスターがなかった場合に追加
                If _loadDataTextStyles.ContainsKey(textSytleName) = False Then
                    _loadDataTextStyles.Add(textSytleName, ConvertValue.ToByte(.GetValueData(70, 0)))
                End If

            Next

            ' データの開始位置を探す（エンティティとする）
            endSecPos = -1

            ' Finds the ENTITIES section header. A negative result means there is no such section,
            ' and no entities are loaded.
            endSecPos = SetItemsSelectedIndex(directDXF.Items, "SECTION", "ENTITIES")
            If endSecPos >= 0 Then

                ' Steps past the SECTION item itself so that the scan starts at the first entity.
                endSecPos += 1

                ' Every item up to ENDSEC is visited, including VERTEX and SEQEND items that
                ' follow a POLYLINE. LoadObject ignores those names. SelectedIndex is set again on
                ' each pass because the loaders move it while reading vertices or block contents.
                For idex = endSecPos To directDXF.Items.Count - 1
                    ' Integer division with "/" yields a Double here. For example, item 50 of 200
                    ' reports 25.
                    RaiseEvent Progress(Me, New SdoProgressEventArgs(Convert.ToInt32((idex / directDXF.Items.Count) * 100)))

                    .SelectedIndex = idex
                    If .Name = "ENDSEC" Then Exit For

                    ' レイヤーを取得
                    layerObj = _layers.ItemOfText(.GetValueData(8, 0))
                    ' A layer found without a Tag was not created in this Load, so it is treated
                    ' like a missing layer.
                    If layerObj Is Nothing OrElse layerObj.Tag Is Nothing Then
                        ' レイヤーがマスターに見つからなかった場合は、標準レイヤー（マスタ「0」）にする。
                        layerObj = _loadDataDefaultLayerObj
                    End If

                    ' 線種を取得
                    Dim lineType As String = ""
                    ' The line-type name is upper-cased so that it can match the
                    ' "BYLAYER"/"BYBLOCK" cases. An absent code 6 means BYLAYER.
                    lineType = UCase(.GetValueData(6, 0))
                    If Len(lineType) = 0 Then
                        lineType = "BYLAYER"
                    End If

                    ' 色を取得
                    Dim colorIndex As String
                    colorIndex = .GetValueData(62, 0)

                    ' An absent code 62 means BYLAYER. Otherwise the number is cast directly to
                    ' the enum, so ordinary palette numbers pass through unchanged.
                    Dim enumColorIndex As DirectDXFConstants.DXFColorIndexEnum = DirectDXFConstants.DXFColorIndexEnum.Color_BlackOrWhite
                    If Len(colorIndex) = 0 Then
                        enumColorIndex = DirectDXFConstants.DXFColorIndexEnum.Color_BYLAYER
                    Else
                        enumColorIndex = ConvertValue.ToInt(colorIndex)
                    End If

                    ' オブジェクトデータを読み込む
                    LoadObject(directDXF, layerObj, lineType, enumColorIndex)

                Next

            End If

        End With

        ' レイヤータグのデータを解放
        For Each layerObj In _layers
            ' Releases the per-load style data. Any GetLineStyle or GetColor call after this point
            ' would find no Tag, so those methods are only usable inside Load.
            layerObj.Tag = Nothing
        Next

        ' マスタに見つからない時に、一つ作っておくデフォルトレイヤをクリア
        _loadDataDefaultLayerObj = Nothing
        _loadDataLineTypes = Nothing

        ' 可視処理状況
        Dim visibleCount As Integer = 0

        ' 背景レイヤーの図形をオフセットする
        Dim shapeIdx As Integer = 0
        Dim shapeObj As SdoShape
        ' This pass covers every shape currently on the page, including background shapes that
        ' existed before this Load.
        For Each shapeObj In _shapes

            RaiseEvent Progress(Me, New SdoProgressEventArgs(Convert.ToInt32((shapeIdx / _shapes.Count) * 100)))
            shapeIdx = shapeIdx + 1

            ' Shapes on non-background layers are left untouched. When offset is False, nothing is
            ' moved or counted.
            If shapeObj.Layer.Background = True Then

                If offset = True Then

                    ' オフセットする
                    If SdoShapeKeys.None = shapeObj.ParentShapeKey Then
                        ' Only top-level shapes are moved, and the loaded range's X1/Y1 corner
                        ' lands on (offsetX, offsetY). For example, X1 = 100 and offsetX = 0 shift
                        ' every shape by -100.
                        shapeObj.MoveOffset(offsetX - _loadDataRangeRect.X1, offsetY - _loadDataRangeRect.Y1)
                        shapeObj.Refresh()
                    End If

                    ' 線幅
                    If lineWidth >= 0 Then
                        shapeObj.LineWidth = lineWidth
                    End If

                    ' 可視処理数を加算
                    visibleCount = visibleCount + 1

                End If

            End If

        Next

        ' This is zero whenever offset is False, even if shapes were loaded.
        Return visibleCount

    End Function

    ' オブジェクトデータを読み込む
    Protected Sub LoadObject(ByRef directDXF As DirectDXFStream _
                           , ByVal layerObj As SdoLayer _
                           , ByVal lineTypeName As String _
                           , ByVal colorIndex As DirectDXFConstants.DXFColorIndexEnum _
                           , Optional ByVal blockMode As Boolean = False _
                           , Optional ByVal blockBaseX As Double = Nothing _
                           , Optional ByVal blockBaseY As Double = Nothing _
                           , Optional ByVal insertBaseX As Double = Nothing _
                           , Optional ByVal insertBaseY As Double = Nothing _
                           , Optional ByVal insertScaleX As Double = 1 _
                           , Optional ByVal insertScaleY As Double = 1 _
                           , Optional ByVal insertAngle As Double = Nothing _
                            )

        ' LoadObject resolves style and colour once for the currently selected entity, then calls
        ' the loader for its type. Entity names not listed below are skipped without error.
        Dim lineStyle As Drawing2D.DashStyle = Nothing
        Dim color As Color = Color.Empty

        ' 現在の出力データの色を確定
        lineStyle = GetLineStyle(directDXF, layerObj, lineTypeName, blockMode)
        ' In block mode, both values depend on the block entity's own codes as well as the
        ' INSERT-level layerObj and colorIndex that were passed down.
        color = GetColor(directDXF, layerObj, colorIndex, blockMode)

        Dim itemName As String = ""
        ' The entity type is the name of the currently selected item. Every branch reads from that
        ' selection, so callers must select the entity before calling.
        itemName = directDXF.Items.Name

        If itemName = "LINE" Then
            LoadObjectLine(directDXF.Items, layerObj, lineStyle, color, blockMode, blockBaseX, blockBaseY, insertBaseX, insertBaseY, insertScaleX, insertScaleY, insertAngle)
        ElseIf itemName = "POLYLINE" Then
            LoadObjectPolyLine(directDXF.Items, layerObj, lineStyle, color, blockMode, blockBaseX, blockBaseY, insertBaseX, insertBaseY, insertScaleX, insertScaleY, insertAngle)
        ElseIf itemName = "LWPOLYLINE" Then
            LoadObjectLWPolyLine(directDXF.Items, layerObj, lineStyle, color, blockMode, blockBaseX, blockBaseY, insertBaseX, insertBaseY, insertScaleX, insertScaleY, insertAngle)
        ElseIf itemName = "INSERT" Then
            ' INSERT receives the unresolved line-type name and colour index rather than the
            ' resolved style. Its child entities then resolve their own styles in block mode.
            LoadObjectInsert(directDXF, layerObj, lineTypeName, colorIndex, blockMode, blockBaseX, blockBaseY, insertBaseX, insertBaseY, insertScaleX, insertScaleY, insertAngle)
        ElseIf itemName = "ARC" Then
            LoadObjectArc(directDXF.Items, layerObj, lineStyle, color, blockMode, blockBaseX, blockBaseY, insertBaseX, insertBaseY, insertScaleX, insertScaleY, insertAngle)
        ElseIf itemName = "CIRCLE" Then
            LoadObjectCircle(directDXF.Items, layerObj, lineStyle, color, blockMode, blockBaseX, blockBaseY, insertBaseX, insertBaseY, insertScaleX, insertScaleY, insertAngle)
        ElseIf itemName = "TEXT" Then
            LoadObjectText(directDXF.Items, layerObj, lineStyle, color, blockMode, blockBaseX, blockBaseY, insertBaseX, insertBaseY, insertScaleX, insertScaleY, insertAngle)
        ElseIf itemName = "MTEXT" Then
            LoadObjectMText(directDXF.Items, layerObj, lineStyle, color, blockMode, blockBaseX, blockBaseY, insertBaseX, insertBaseY, insertScaleX, insertScaleY, insertAngle)
        ElseIf itemName = "IMAGE" Then
            LoadObjectImage(directDXF, layerObj, lineStyle, color, blockMode, blockBaseX, blockBaseY, insertBaseX, insertBaseY, insertScaleX, insertScaleY, insertAngle)
        End If

    End Sub

    ' 線種を取得
    Protected Function GetLineStyle(ByRef directDXF As DirectDXFStream _
                                  , ByVal layerObj As SdoLayer _
                                  , ByVal lineTypeName As String _
                                  , ByVal blockMode As Boolean _
                                  ) As Drawing2D.DashStyle

        ' GetLineStyle decides the dash style by the DXF inheritance keywords. In block mode the
        ' currently selected item is an entity inside a block, while layerObj and lineTypeName
        ' belong to the outermost INSERT.
        Dim lineStyle As Drawing2D.DashStyle = Nothing

        If blockMode = True Then

            ' These values come from the block entity itself: code 8 for its layer and code 6 for
            ' its line type. An empty line type counts as BYLAYER.
            Dim blockLayerObj As SdoLayer = GetBlockLayerObj(directDXF.Items)
            Dim blockLineType As String = GetBlockLineTypeName(directDXF.Items)

            ' A BYBLOCK entity inherits from the INSERT: the INSERT layer's style if the INSERT is
            ' BYLAYER, otherwise the INSERT's named type. A BYLAYER entity uses its own layer. An
            ' explicitly named type is looked up in the table.
            Select Case blockLineType
                Case "BYBLOCK"
                    ' 親オブジェクトのデータを使用する
                    ' ブロック内のオブジェクトの線プロパティ
                    If lineTypeName = "BYLAYER" Then
                        ' ブロック定義元のレイヤー線プロパティ
                        lineStyle = CType(layerObj.Tag, DirectDXFLayerDatas).LineStyle
                    ElseIf _loadDataLineTypes.ContainsKey(lineTypeName) Then
                        lineStyle = _loadDataLineTypes(lineTypeName)
                    Else
                        lineStyle = Drawing2D.DashStyle.Solid
                    End If
                ' When the entity's layer could not be resolved and fell back to the default
                ' layer, the INSERT's layer is used instead.
                Case "BYLAYER"
                    ' ブロック自分のレイヤーのデータを使用する
                    ' Ｉｎｓｅｒｔしてきている元のレイヤーのプロパティ
                    If blockLayerObj Is _loadDataDefaultLayerObj Then
                        ' マスターが見つからずデフォルトレイヤーを引用している場合
                        lineStyle = CType(layerObj.Tag, DirectDXFLayerDatas).LineStyle
                    Else
                        ' ブロック定義元のレイヤー線プロパティ
                        lineStyle = CType(blockLayerObj.Tag, DirectDXFLayerDatas).LineStyle
                    End If
                Case Else
                    ' ブロック自分線タイプのデータを使用する
                    If _loadDataLineTypes.ContainsKey(blockLineType) Then
                        lineStyle = _loadDataLineTypes(blockLineType)
                    Else
                        lineStyle = Drawing2D.DashStyle.Solid
                    End If
            End Select

        Else

            ' Outside blocks, BYBLOCK has no parent to inherit from and resolves to Solid. Unknown
            ' names also resolve to Solid.
            Select Case lineTypeName
                Case "BYBLOCK"
                    ' デフォルトのデータを使用する（本来は親（Insert）の値を使用すべき）
                    lineStyle = Drawing2D.DashStyle.Solid
                Case "BYLAYER"
                    ' 現在の出力データの色を確定
                    lineStyle = CType(layerObj.Tag, DirectDXFLayerDatas).LineStyle
                Case Else
                    ' DXFの中のデータを使用する
                    If _loadDataLineTypes.ContainsKey(lineTypeName) Then
                        lineStyle = _loadDataLineTypes(lineTypeName)
                    Else
                        lineStyle = Drawing2D.DashStyle.Solid
                    End If
            End Select

        End If

        Return lineStyle

    End Function

    ' 色を取得
    Protected Function GetColor(ByRef directDXF As DirectDXFStream _
                              , ByVal layerObj As SdoLayer _
                              , ByVal colorIndex As DirectDXFConstants.DXFColorIndexEnum _
                              , ByVal blockMode As Boolean _
                              ) As Color

        ' GetColor mirrors GetLineStyle, but for colour: block entities resolve BYBLOCK through
        ' the INSERT's colour index or layer, and BYLAYER through their own layer. Explicit
        ' indices are looked up with directDXF.GetColor.
        Dim color As Color = Color.Empty

        If blockMode = True Then

            Dim blockLayerObj As SdoLayer = GetBlockLayerObj(directDXF.Items)
            Dim blockColorIndex As DirectDXFConstants.DXFColorIndexEnum = GetBlockColorIndex(directDXF.Items)

            ' For example, a block entity marked BYBLOCK inside an INSERT with an explicit index
            ' takes that INSERT index's colour. If the INSERT is BYLAYER, the entity takes the
            ' INSERT layer's colour.
            Select Case blockColorIndex
                Case DirectDXFConstants.DXFColorIndexEnum.Color_BYBLOCK
                    ' 親オブジェクトのデータを使用する
                    If colorIndex = DirectDXFConstants.DXFColorIndexEnum.Color_BYLAYER Then
                        ' Ｉｎｓｅｒｔしてきている元のレイヤーのプロパティ
                        color = CType(layerObj.Tag, DirectDXFLayerDatas).Color
                    Else
                        ' ブロック内のオブジェクトの色プロパティ
                        color = directDXF.GetColor(colorIndex)
                    End If
                Case DirectDXFConstants.DXFColorIndexEnum.Color_BYLAYER
                    ' ブロック自分のレイヤーのデータを使用する
                    If blockLayerObj Is _loadDataDefaultLayerObj Then
                        ' マスターが見つからずデフォルトレイヤーを引用している場合
                        color = CType(layerObj.Tag, DirectDXFLayerDatas).Color
                    Else
                        ' ブロック定義元のレイヤー色プロパティ
                        color = CType(blockLayerObj.Tag, DirectDXFLayerDatas).Color
                    End If
                Case Else
                    ' ブロック自分
                    color = directDXF.GetColor(blockColorIndex)
            End Select

        Else

            ' Outside blocks, BYBLOCK falls back to black, and BYLAYER takes the colour stored in
            ' the entity layer's Tag.
            Select Case colorIndex
                Case DirectDXFConstants.DXFColorIndexEnum.Color_BYBLOCK
                    ' デフォルトのデータを使用する（本来は親（Insert）の値を使用すべき）
                    color = Color.Black
                Case DirectDXFConstants.DXFColorIndexEnum.Color_BYLAYER
                    ' 現在の出力データの色を確定
                    color = CType(layerObj.Tag, DirectDXFLayerDatas).Color
                Case Else
                    ' DXFの中のデータを使用する
                    color = directDXF.GetColor(colorIndex)
            End Select

        End If

        Return color

    End Function

    ''' <summary>
    ''' GetBlockLayerObj resolves the selected item's code-8 layer. An unknown or untagged layer
    ''' becomes the default layer, which lets callers detect the fallback by reference comparison.
    ''' </summary>
    Protected Function GetBlockLayerObj(ByVal items As DirectDXFStreamItems) As SdoLayer
        Dim blockLayerObj As SdoLayer = Nothing
        blockLayerObj = _layers.ItemOfText(items.GetValueData(8, 0))
        If blockLayerObj Is Nothing OrElse blockLayerObj.Tag Is Nothing Then blockLayerObj = _loadDataDefaultLayerObj
        Return blockLayerObj
    End Function

    ''' <summary>
    ''' Returns the selected item's code-6 line type in upper case, with BYLAYER substituted when
    ''' the code is absent.
    ''' </summary>
    Protected Function GetBlockLineTypeName(ByVal items As DirectDXFStreamItems) As String
        Dim blockLineType As String = ""
        blockLineType = UCase(items.GetValueData(6, 0))
        If Len(blockLineType) = 0 Then blockLineType = "BYLAYER"
        Return blockLineType
    End Function

    ''' <summary>
    ''' Returns the selected item's code-62 colour as the enum, with BYLAYER when the code is
    ''' absent. The BYBLOCK initial value is always overwritten.
    ''' </summary>
    Protected Function GetBlockColorIndex(ByVal items As DirectDXFStreamItems) As DirectDXFConstants.DXFColorIndexEnum
        Dim blockColorIndex As DirectDXFConstants.DXFColorIndexEnum = DirectDXFConstants.DXFColorIndexEnum.Color_BYBLOCK
        Dim tmpColorIndex As String
        tmpColorIndex = items.GetValueData(62, 0)
        If Len(tmpColorIndex) = 0 Then
            blockColorIndex = DirectDXFConstants.DXFColorIndexEnum.Color_BYLAYER
        Else
            blockColorIndex = ConvertValue.ToInt(tmpColorIndex)
        End If
        Return blockColorIndex
    End Function

    ' ラインデータを読み込む
    Protected Sub LoadObjectLine(ByVal items As DirectDXFStreamItems _
                               , ByVal layerObj As SdoLayer _
                               , ByVal lineStyle As Drawing2D.DashStyle _
                               , ByVal color As Color _
                               , ByVal blockMode As Boolean _
                               , ByVal blockBaseX As Double _
                               , ByVal blockBaseY As Double _
                               , ByVal insertBaseX As Double _
                               , ByVal insertBaseY As Double _
                               , ByVal insertScaleX As Double _
                               , ByVal insertScaleY As Double _
                               , ByVal insertAngle As Double _
                                )

        ' ラインコレクションを作成
        Dim wShape As SdoShape
        ' Codes 10/20 are the start point and 11/21 are the end point.
        Dim x1 As Double = Val(items.GetValueData(10, 0))
        Dim y1 As Double = Val(items.GetValueData(20, 0))
        Dim x2 As Double = Val(items.GetValueData(11, 0))
        Dim y2 As Double = Val(items.GetValueData(21, 0))

        Dim outP As SdoPoint

        ' For a block entity, each point is scaled, shifted by the block base, rotated about that
        ' base, and then shifted by the insert point. For example, x1 = 2, scale 3, blockBaseX = 1
        ' and insertBaseX = 10 with no rotation give 1 + 6 + 10 = 17.
        If blockMode = True Then
            ' Blockの挿入座標
            x1 = blockBaseX + x1 * insertScaleX
            y1 = blockBaseY + y1 * insertScaleY
            x2 = blockBaseX + x2 * insertScaleX
            y2 = blockBaseY + y2 * insertScaleY

            ' Rotation is skipped at angle zero, which leaves scaled points exactly as computed.
            If insertAngle <> 0 Then
                ' BLOCKの回転
                outP = SdoTools.GetRotationPoint(New SdoPoint(x1, y1), New SdoPoint(blockBaseX, blockBaseY), insertAngle)
                x1 = outP.X
                y1 = outP.Y
                outP = SdoTools.GetRotationPoint(New SdoPoint(x2, y2), New SdoPoint(blockBaseX, blockBaseY), insertAngle)
                x2 = outP.X
                y2 = outP.Y
            End If

            ' INSERTの挿入座標
            x1 = insertBaseX + x1
            y1 = insertBaseY + y1
            x2 = insertBaseX + x2
            y2 = insertBaseY + y2
        End If

        ' Style and colour are applied after creation, and Refresh must follow before RectRegion
        ' is read for the range rectangle.
        wShape = _shapes.AddLine(x1, y1, x2, y2, layerObj.Key)

        wShape.LineStyle = lineStyle

        wShape.LineColor = color

        wShape.Refresh()

        ' 範囲矩形管理・ウンドウ領域比較処理
        _loadDataRangeRect.AddMaxMin(wShape.RectRegion)

    End Sub

    ''' <summary>
    ''' A classic POLYLINE carries its vertices as the following VERTEX items, ending at SEQEND.
    ''' This method moves SelectedIndex across them, which is why the callers reset the selection
    ''' afterwards.
    ''' </summary>
    Protected Sub LoadObjectPolyLine(ByVal items As DirectDXFStreamItems _
                                   , ByVal layerObj As SdoLayer _
                                   , ByVal lineStyle As Drawing2D.DashStyle _
                                   , ByVal color As Color _
                                   , ByVal blockMode As Boolean _
                                   , ByVal blockBaseX As Double _
                                   , ByVal blockBaseY As Double _
                                   , ByVal insertBaseX As Double _
                                   , ByVal insertBaseY As Double _
                                   , ByVal insertScaleX As Double _
                                   , ByVal insertScaleY As Double _
                                   , ByVal insertAngle As Double _
                                    )

        Dim outP As SdoPoint

        ' Bit 1 of code 70 marks the polyline as closed. For example, 70 = 1 gives a closed
        ' polyline and 70 = 128 gives an open one.
        Dim tmpMasicValue As Integer = ConvertValue.ToInt(items.GetValueData(70, 0))
        Dim closeFlg As Boolean = Not ((tmpMasicValue And 1) = 0)

        ' ラインコレクションを作成
        Dim newShape As SdoShape = _shapes.AddPolyline(layerObj.Key)

        newShape.LineStyle = lineStyle

        newShape.LineColor = color

        newShape.Closed = closeFlg

        Dim selectIdx As Integer
        selectIdx = items.SelectedIndex

        Dim x, y As Double
        ' Each vertex item's code 10/20 is transformed exactly like a LINE point when in block
        ' mode. A stream without SEQEND simply reads to the last item.
        For idx As Integer = selectIdx + 1 To items.Count - 1
            items.SelectedIndex = idx
            If items.Name = "SEQEND" Then Exit For

            x = Val(items.GetValueData(10, 0))
            y = Val(items.GetValueData(20, 0))

            If blockMode = True Then

                ' Blockの挿入座標
                x = blockBaseX + x * insertScaleX
                y = blockBaseY + y * insertScaleY

                If insertAngle <> 0 Then
                    ' BLOCKの回転
                    outP = SdoTools.GetRotationPoint(New SdoPoint(x, y), New SdoPoint(blockBaseX, blockBaseY), insertAngle)
                    x = outP.X
                    y = outP.Y
                End If

                ' INSERTの挿入座標
                x = insertBaseX + x
                y = insertBaseY + y

            End If

            ' ポイントの追加
            newShape.Vertexes.Add(x, y)
        Next

        ' The shape is refreshed only after every vertex has been added, so its RectRegion covers
        ' the whole outline.
        newShape.Refresh()

        ' 範囲矩形管理・ウンドウ領域比較処理
        _loadDataRangeRect.AddMaxMin(newShape.RectRegion)

    End Sub

    ''' <summary>
    ''' An LWPOLYLINE stores all vertices inside one item as repeated 10/20 codes. Occurrence i of
    ''' each code is read as the i-th vertex.
    ''' </summary>
    Protected Sub LoadObjectLWPolyLine(ByVal items As DirectDXFStreamItems _
                                 , ByVal layerObj As SdoLayer _
                                 , ByVal lineStyle As Drawing2D.DashStyle _
                                 , ByVal color As Color _
                                 , ByVal blockMode As Boolean _
                                 , ByVal blockBaseX As Double _
                                 , ByVal blockBaseY As Double _
                                 , ByVal insertBaseX As Double _
                                 , ByVal insertBaseY As Double _
                                 , ByVal insertScaleX As Double _
                                 , ByVal insertScaleY As Double _
                                 , ByVal insertAngle As Double _
                                  )

        Dim outP As SdoPoint

        Dim tmpMasicValue As Integer = ConvertValue.ToInt(items.GetValueData(70, 0))
        Dim closeFlg As Boolean = Not ((tmpMasicValue And 1) = 0)

        Dim wNum As Integer
        ' Code 90 gives the vertex count. A count of zero adds no vertices but still creates an
        ' empty polyline shape.
        wNum = ConvertValue.ToInt(items.GetValueData(90, 0))

        ' ラインコレクションを作成
        Dim newShape As SdoShape = _shapes.AddPolyline(layerObj.Key)

        newShape.LineStyle = lineStyle

        newShape.LineColor = color

        newShape.Closed = closeFlg

        Dim x, y As Double

        ' Each vertex goes through the same block transform as in LoadObjectPolyLine.
        For i As Integer = 0 To wNum - 1
            x = Val(items.GetValueData(10, i))
            y = Val(items.GetValueData(20, i))

            If blockMode = True Then

                ' Blockの挿入座標
                x = blockBaseX + x * insertScaleX
                y = blockBaseY + y * insertScaleY

                If insertAngle <> 0 Then
                    ' BLOCKの回転
                    outP = SdoTools.GetRotationPoint(New SdoPoint(x, y), New SdoPoint(blockBaseX, blockBaseY), insertAngle)
                    x = outP.X
                    y = outP.Y
                End If

                ' INSERTの挿入座標
                x = insertBaseX + x
                y = insertBaseY + y

            End If

            ' ポイントの追加
            newShape.Vertexes.Add(x, y)
        Next

        newShape.Refresh()

        ' 範囲矩形管理・ウンドウ領域比較処理
        _loadDataRangeRect.AddMaxMin(newShape.RectRegion)

    End Sub

    ' INSERT処理
    Protected Sub LoadObjectInsert(ByVal directDXF As DirectDXFStream _
                                 , ByVal layerObj As SdoLayer _
                                 , ByVal lineTypeName As String _
                                 , ByVal colorIndex As DirectDXFConstants.DXFColorIndexEnum _
                                 , ByVal blockMode As Boolean _
                                 , ByVal blockBaseX As Double _
                                 , ByVal blockBaseY As Double _
                                 , ByVal insertBaseX As Double _
                                 , ByVal insertBaseY As Double _
                                 , ByVal insertScaleX As Double _
                                 , ByVal insertScaleY As Double _
                                 , ByVal insertAngle As Double _
                                  )

        ' 座標、スケール、角度を取得
        Dim wX As Double = Val(directDXF.Items.GetValueData(10, 0))
        ' The insertion point comes from codes 10/20. Scales 41/42 default to 1 when absent, and
        ' angle 50 is read in degrees.
        Dim wY As Double = Val(directDXF.Items.GetValueData(20, 0))
        Dim wScaleX As Double = 1
        Dim wScaleY As Double = 1
        Dim wScaleZ As String = ""
        wScaleZ = directDXF.Items.GetValueData(41, 0)
        If Len(wScaleZ) = 0 Then
            wScaleX = 1
        Else
            wScaleX = Val(wScaleZ)
        End If
        wScaleZ = directDXF.Items.GetValueData(42, 0)
        If Len(wScaleZ) = 0 Then
            wScaleY = 1
        Else
            wScaleY = Val(wScaleZ)
        End If
        ' The angle is normalised in degrees, then converted to radians to match insertAngle and
        ' GetRotationPoint.
        Dim wAngle As Double = SdoMath.Radians(SdoMath.RepairDegrees(Val(directDXF.Items.GetValueData(50, 0))))

        ' ブロック名を取得
        Dim blockName As String = ""
        blockName = directDXF.Items.GetValueData(2, 0)

        ' 展開中のブロックを再び挿入しようとしている場合は展開しない
        If _insertingBlockNames.Contains(blockName) Then Exit Sub

        ' A nested INSERT composes with its parent. Scales multiply, the insertion point is
        ' transformed like any block point, and the angles add. For example, parent scale 2 times
        ' child scale 3 gives 6.
        If blockMode = True Then

            wScaleX = wScaleX * insertScaleX
            wScaleY = wScaleY * insertScaleY

            ' 座標、スケール、角度を変換　ブロック内の補正
            wX = blockBaseX + wX * insertScaleX
            wY = blockBaseY + wY * insertScaleY

            If insertAngle <> 0 Then
                ' BLOCKの回転
                Dim outP As SdoPoint = SdoTools.GetRotationPoint(New SdoPoint(wX, wY), New SdoPoint(blockBaseX, blockBaseY), insertAngle)
                wX = outP.X
                wY = outP.Y
                ' The summed angle is normalised again so that nested rotations stay within the
                ' range RepairRadians keeps.
                wAngle = SdoMath.RepairRadians(wAngle + insertAngle)
            End If

            ' INSERTの挿入座標
            wX = insertBaseX + wX
            wY = insertBaseY + wY
        End If

        Dim itemsCount As Integer

        ' BLOCKの挿入点を取得
        Dim setX As Double = 0
        Dim setY As Double = 0
        ' If no BLOCK entry matches the name, itemsCount stays at Count, and the expansion loop
        ' below runs zero times.
        itemsCount = directDXF.Items.Count
        For idx As Integer = 0 To directDXF.Items.NameCollectionCount("BLOCK") - 1

            ' A matching block supplies its base point from codes 10/20 and its starting item
            ' index. The first match wins.
            directDXF.Items.SelectedIndex = directDXF.Items.NameCollectionGetIndex("BLOCK", idx)

            ' ブロック名が一致するか
            If directDXF.Items.GetValueData(2, 0) = blockName Then
                ' 座標を取得
                setX = Val(directDXF.Items.GetValueData(10, 0))
                setY = Val(directDXF.Items.GetValueData(20, 0))
                itemsCount = directDXF.Items.SelectedIndex
                Exit For
            End If
        Next

        ' The name stays in the set only while its contents are being expanded. A block that
        ' inserts itself, directly or through other blocks, is therefore skipped instead of
        ' recursing without end.
        _insertingBlockNames.Add(blockName)
        Try
            ' Each item after the BLOCK header is loaded in block mode until ENDBLK. The outer
            ' INSERT's layer, line type and colour index are passed through unchanged.
            For idx As Integer = itemsCount + 1 To directDXF.Items.Count - 1

                ' オブジェクトデータを取得
                directDXF.Items.SelectedIndex = idx

                If directDXF.Items.Name = "ENDBLK" Then Exit For

                ' 再帰処理（LoadObject）
                LoadObject(directDXF, layerObj, lineTypeName, colorIndex, True, setX, setY, wX, wY, wScaleX, wScaleY, wAngle)

            Next
        Finally
            ' Removing the name even when loading throws means that later, separate inserts of the
            ' same block still expand.
            _insertingBlockNames.Remove(blockName)
        End Try

    End Sub

    ' ARCデータを読み込む
    Protected Sub LoadObjectArc(ByVal items As DirectDXFStreamItems _
                              , ByVal layerObj As SdoLayer _
                              , ByVal lineStyle As Drawing2D.DashStyle _
                              , ByVal color As Color _
                              , ByVal blockMode As Boolean _
                              , ByVal blockBaseX As Double _
                              , ByVal blockBaseY As Double _
                              , ByVal insertBaseX As Double _
                              , ByVal insertBaseY As Double _
                              , ByVal insertScaleX As Double _
                              , ByVal insertScaleY As Double _
                              , ByVal insertAngle As Double _
                               )

        ' 開始位置、終了位置を取得
        Dim centerX As Double = Val(items.GetValueData(10, 0))
        ' Code 40 is the radius, and codes 50/51 are the start and end angles in degrees,
        ' converted to radians.
        Dim centerY As Double = Val(items.GetValueData(20, 0))
        Dim radius As Double = Val(items.GetValueData(40, 0))
        Dim startAngle As Double = SdoMath.Radians(SdoMath.RepairDegrees(Val(items.GetValueData(50, 0))))
        Dim endAngle As Double = SdoMath.Radians(SdoMath.RepairDegrees(Val(items.GetValueData(51, 0))))

        Dim startPoint As SdoPoint = Nothing
        Dim endPoint As SdoPoint = Nothing

        Dim outP As SdoPoint

        If blockMode = True Then
            ' Blockの挿入座標
            centerX = blockBaseX + centerX * insertScaleX
            centerY = blockBaseY + centerY * insertScaleY
            ' The radius is scaled by the X scale only, so a non-uniform insert scale still
            ' produces a circular arc.
            radius = radius * insertScaleX

            If insertAngle <> 0 Then
                ' BLOCKの回転
                outP = SdoTools.GetRotationPoint(New SdoPoint(centerX, centerY), New SdoPoint(blockBaseX, blockBaseY), insertAngle)
                centerX = outP.X
                centerY = outP.Y
                ' A block rotation turns both end angles by the same amount, and each result is
                ' normalised.
                startAngle = SdoMath.RepairRadians(startAngle + insertAngle)
                endAngle = SdoMath.RepairRadians(endAngle + insertAngle)
            End If

            ' INSERTの挿入座標
            centerX = insertBaseX + centerX
            centerY = insertBaseY + centerY
        End If

        ' 開始位、終了位置を角度から求める
        outP = SdoTools.GetRotationPoint(New SdoPoint(centerX + radius, centerY), New SdoPoint(centerX, centerY), startAngle)
        ' Each end point is found by rotating the point one radius to the right of the centre
        ' about the centre by its angle. The shape is then built from the centre, both end points
        ' and the radius.
        startPoint.X = outP.X
        startPoint.Y = outP.Y

        outP = SdoTools.GetRotationPoint(New SdoPoint(centerX + radius, centerY), New SdoPoint(centerX, centerY), endAngle)
        endPoint.X = outP.X
        endPoint.Y = outP.Y

        ' ラインコレクションを作成
        Dim wShape As SdoShape = _shapes.AddArc(centerX, centerY, startPoint.X, startPoint.Y, endPoint.X, endPoint.Y, radius, layerObj.Key)

        ' As with the other loaders, style and colour are set before Refresh so that RectRegion
        ' reflects the final shape.
        wShape.LineStyle = lineStyle

        wShape.LineColor = color

        wShape.Refresh()

        ' 範囲矩形管理・ウンドウ領域比較処理
        _loadDataRangeRect.AddMaxMin(wShape.RectRegion)

    End Sub

#End Region

End Class
