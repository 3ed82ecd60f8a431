' Appends a page's drawing into a DXF item stream that is already loaded. Append reads the HEADER
' section for the version, the handle mode and the handle seed, then inserts linetype, layer,
' text-style and entity records, and finally writes the advanced handle seed back. A
' DirectDXFAddDatas object carries shared state between the steps: the stream, the R13-or-later
' flag, the handle flag, the running handle number and the linetype insertion index. The steps
' must run in order: linetypes before layers so CONTINUOUS exists when layers reference it, and
' layers before entities because AddLayer stores each layer's DXF name on its Tag. The linetype
' and layer routines insert new records just before the table's ENDTAB and then rewrite the
' table's entry count.
Imports System.Collections.Generic
Imports System.Text
Imports System.IO.StringReader

Partial Public Class DirectDXFforPage


    ''' <summary>
    ''' DXFファイルに追加出力します。
    ''' </summary>
    ''' <param name="directDXF">出力するストリーム</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub Append(ByRef directDXF As DirectDXFStream, ByVal filePath As String)

        _filePath = filePath

        ' These two stay -1 when the stream has no HEADER section or the header has no $HANDSEED
        ' variable.
        Dim directDXFHandleEnabled As Integer
        Dim directDXFHandleStreamIndex As Integer
        Dim directDXFAddDatas As DirectDXFAddDatas
        Dim textStyleName As DirextDXFTextStyleName
        Dim ix As Integer
        Dim h As Integer
        Dim v As String
        Dim oDebug As System.Exception

        directDXFHandleEnabled = -1
        directDXFHandleStreamIndex = -1
        ' The aggregate starts with handles off and the R13 flag off; the header scan below is the
        ' only place in this routine that turns them on.
        directDXFAddDatas = New DirectDXFAddDatas(directDXF)

        'ヘッダセクションから必要な情報を取り出す
        With Me
            ' A negative result means no HEADER section was found, so the header scan is skipped
            ' and the defaults stay in force.
            h = .SetItemsSelectedIndex(directDXF.Items, "SECTION", "HEADER")
            If h >= 0 Then
                directDXFHandleEnabled = h

                ' Header variables are stored as name/value pairs in consecutive values, so the
                ' value belonging to a name at ix is read at ix + 1.
                For ix = System.Convert.ToInt32(0) To directDXF.Items.ValueCount - 1
                    v = directDXF.Items.ValueData(ix + 0)

                    If v = "$ACADVER" Then
                        ' This is a plain string comparison of version codes. "AC1009" sorts below
                        ' "AC1012" and stays pre-R13, while "AC1015" passes and turns on both the
                        ' subclass markers and handle output.
                        If UCase(directDXF.Items.ValueData(ix + 1)) >= "AC1012" Then
                            directDXFAddDatas.AutoCADR13J = True
                            directDXFAddDatas.HandleEnable = True
                        End If

                    ElseIf v = "$HANDLING" Then
                        ' Val yields 0 for text that is not numeric, so only a nonzero $HANDLING
                        ' value enables handles here.
                        If 0.0# <> Val(directDXF.Items.ValueData(ix + 1)) Then
                            directDXFAddDatas.HandleEnable = True
                        End If

                    ElseIf v = "$HANDSEED" Then
                        Try
                            ' $HANDSEED is hexadecimal, and prefixing "&H" lets CInt parse it, so
                            ' "1A" becomes 26. Text that cannot be parsed falls back to 0 instead
                            ' of aborting the append.
                            directDXFAddDatas.HandleNumber = CInt("&H" & directDXF.Items.ValueData(ix + 1))
                        Catch oDebug
                            directDXFAddDatas.HandleNumber = 0
                        End Try

                        ' The position of the seed's value is remembered so the final seed can be
                        ' written over it once every new record has taken its handle.
                        directDXFHandleStreamIndex = ix + 1
                    End If
                Next ix
            End If
        End With

        ' The order matters. Linetypes come first so CONTINUOUS exists for the layers, and layers
        ' come before entities so each layer's DXF name is already set on its Tag.
        AddLtype(directDXFAddDatas)                                 '線種情報の追加
        AddLayer(directDXFAddDatas)                                 'レイヤ情報の追加
        textStyleName = AddStyle(directDXFAddDatas)                 'テキストスタイル情報を追加
        AddEntities(directDXFAddDatas, textStyleName)               '図形情報の追加

        If directDXFAddDatas.HandleEnable Then
            'ハンドル番号を更新
            directDXF.Items.SelectedIndex = directDXFHandleEnabled
            directDXF.Items.ValueData(directDXFHandleStreamIndex) = Hex(directDXFAddDatas.HandleNumber)
        End If

        ' This drops the DirectDXFLayerDatas that AddLayer attached, so a later Append works out
        ' ShapeStatus and DXFName again from scratch.
        For Each layer As SdoLayer In _layers
            layer.Tag = Nothing
        Next

    End Sub

    ''' <summary>
    ''' 書きだす線種を取得します。
    ''' </summary>
    ''' <param name="directDXFAddDatas">追加データの集約クラス</param>
    ''' <remarks></remarks>
    Protected Sub AddLtype(ByRef directDXFAddDatas As DirectDXFAddDatas)
        Dim ix As Integer
        Dim name As String
        Dim bak As Integer
        Dim tmp As Dictionary(Of String, Integer)

        With directDXFAddDatas
            ' LtypeIndex first holds the TABLE item. After the scan it points at ENDTAB, which is
            ' where new linetype records are inserted.
            .LtypeIndex = SetItemsSelectedIndex(.DirectDXF.Items, "TABLE", "LTYPE")
            If .LtypeIndex >= 0 Then
                name = ""
                bak = .LtypeIndex
                tmp = New Dictionary(Of String, Integer)
                ' Walks the items after the table header up to ENDTAB, mapping each existing
                ' linetype's upper-cased name to its item index. On duplicate names the first
                ' index is kept.
                For ix = .LtypeIndex + 1 To .DirectDXF.Items.Count - 1
                    .DirectDXF.Items.SelectedIndex = ix
                    Select Case .DirectDXF.Items.Name
                        Case "ENDTAB"
                            ' The ENDTAB position becomes the insertion point shared by the
                            ' AddLtype* routines.
                            .LtypeIndex = ix
                            Exit For

                        Case "LTYPE"
                            name = UCase(.DirectDXF.Items.GetValueData(2))
                            If Not (tmp.ContainsKey(name)) Then
                                tmp.Add(name, ix)
                            End If
                    End Select
                Next ix

                '標準線種を追加する。
                AddLtypeContinuous(directDXFAddDatas, tmp)
                ' From here on, each routine reads tmp("CONTINUOUS"), which the call above
                ' guarantees is present. Moving the Continuous call after them would raise
                ' KeyNotFoundException.
                AddLtypeDot(directDXFAddDatas, tmp)
                AddLtypeDashed(directDXFAddDatas, tmp)
                AddLtypeDashDot(directDXFAddDatas, tmp)
                ' Each insertion advances LtypeIndex, so the next record lands after the previous
                ' one and ENDTAB stays last.
                AddLtypeDivide(directDXFAddDatas, tmp)

                ' Goes back to the TABLE header and writes group 70 as the total entry count,
                ' right-justified in six characters. For a count of 12, Space(5) & "12" is cut by
                ' Right to "    12".
                .DirectDXF.Items.SelectedIndex = bak
                .DirectDXF.Items.SetValueData(70, 0, Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Space(5) + CStr(tmp.Count), 6))
            End If

        End With
    End Sub

    ''' <summary>
    ''' Continuousタイプの書きだす線種を取得します。
    ''' </summary>
    ''' <param name="directDXFAddDatas">追加データの集約クラス</param>
    ''' <param name="tmpDic">出力する線種のリスト</param>
    ''' <remarks></remarks>
    Protected Sub AddLtypeContinuous(ByRef directDXFAddDatas As DirectDXFAddDatas, ByVal tmpDic As Dictionary(Of String, Integer))
        With directDXFAddDatas
            ' When the drawing already defines CONTINUOUS, nothing is added and later routines use
            ' the existing record's index.
            If Not (tmpDic.ContainsKey("CONTINUOUS")) Then
                ' The index recorded is the insertion point, which becomes this new record's
                ' position.
                tmpDic.Add("CONTINUOUS", .LtypeIndex)

                .DirectDXF.Items.SelectedIndex = .LtypeIndex
                .DirectDXF.Items.Add("LTYPE", .LtypeIndex)
                If .HandleEnable Then
                    ' Each new record takes the current handle number and then advances it, so the
                    ' seed written back by Append stays above every handle issued.
                    .DirectDXF.Items.ValueAdd(5, Hex(.HandleNumber))
                    .HandleNumber += 1
                End If
                If .AutoCADR13J Then
                    ' Subclass markers are written only for R13 and later, matching the version
                    ' test in Append.
                    .DirectDXF.Items.ValueAdd(100, "AcDbSymbolTableRecord")
                    .DirectDXF.Items.ValueAdd(100, "AcDbLinetypeTableRecord")
                End If
                .DirectDXF.Items.ValueAdd(2, "CONTINUOUS")
                .DirectDXF.Items.ValueAdd(70, "     0")
                .DirectDXF.Items.ValueAdd(3, "Solid line")
                ' Group 72 is the alignment code, 73 is the number of dash elements (0 for a solid
                ' line) and 40 is the total pattern length.
                .DirectDXF.Items.ValueAdd(72, "    65")
                .DirectDXF.Items.ValueAdd(73, "     0")
                .DirectDXF.Items.ValueAdd(40, "0.0")
                If .AutoCADR13J Then
                    .DirectDXF.Items.ValueAdd(74, "     0")
                End If

                ' Moves the insertion point past the new record so ENDTAB stays after it.
                .LtypeIndex += 1

            End If
        End With
    End Sub

    ''' <summary>
    ''' Dotタイプの書きだす線種を取得します。
    ''' </summary>
    ''' <param name="directDXFAddDatas">追加データの集約クラス</param>
    ''' <param name="tmpDic">出力する線種のリスト</param>
    ''' <remarks></remarks>
    Protected Sub AddLtypeDot(ByRef directDXFAddDatas As DirectDXFAddDatas, ByVal tmpDic As Dictionary(Of String, Integer))
        With directDXFAddDatas
            If Not (tmpDic.ContainsKey("DOT")) Then
                tmpDic.Add("DOT", .LtypeIndex)

                .DirectDXF.Items.SelectedIndex = .LtypeIndex
                .DirectDXF.Items.Add("LTYPE", .LtypeIndex)
                If .HandleEnable Then
                    .DirectDXF.Items.ValueAdd(5, Hex(.HandleNumber))
                    .HandleNumber += 1
                End If
                If .AutoCADR13J Then
                    .DirectDXF.Items.ValueAdd(100, "AcDbSymbolTableRecord")
                    .DirectDXF.Items.ValueAdd(100, "AcDbLinetypeTableRecord")
                End If
                .DirectDXF.Items.ValueAdd(2, "DOT")
                .DirectDXF.Items.ValueAdd(70, "     0")
                .DirectDXF.Items.ValueAdd(3, "Dot . . . . . . . . . . . . . . . . . . . . . .")
                .DirectDXF.Items.ValueAdd(72, "    65")
                ' There are two elements, and group 40 is the sum of their absolute lengths: 0.0 +
                ' 0.25 = 0.25.
                .DirectDXF.Items.ValueAdd(73, "     2")
                .DirectDXF.Items.ValueAdd(40, "0.25")
                ' In group 49, a positive length is a dash, zero is a dot and a negative length is
                ' a gap.
                .DirectDXF.Items.ValueAdd(49, "0.0")
                If .AutoCADR13J Then
                    ' Group 74 with 0 marks a simple element. It follows each element only in
                    ' R13-or-later output.
                    .DirectDXF.Items.ValueAdd(74, "     0")
                End If
                .DirectDXF.Items.ValueAdd(49, "-0.25")
                If .AutoCADR13J Then
                    .DirectDXF.Items.ValueAdd(74, "     0")
                End If

                ' This passes the index of the CONTINUOUS record, whether it existed already or
                ' was just added, to ValuesInport.
                .DirectDXF.Items.ValuesInport(CInt(tmpDic("CONTINUOUS")))

                .LtypeIndex += 1

            End If
        End With
    End Sub

    ''' <summary>
    ''' Dashedタイプの書きだす線種を取得します。
    ''' </summary>
    ''' <param name="directDXFAddDatas">追加データの集約クラス</param>
    ''' <param name="tmpDic">出力する線種のリスト</param>
    ''' <remarks></remarks>
    Protected Sub AddLtypeDashed(ByRef directDXFAddDatas As DirectDXFAddDatas, ByVal tmpDic As Dictionary(Of String, Integer))
        With directDXFAddDatas
            If Not (tmpDic.ContainsKey("DASHED")) Then
                tmpDic.Add("DASHED", .LtypeIndex)

                .DirectDXF.Items.SelectedIndex = .LtypeIndex
                .DirectDXF.Items.Add("LTYPE", .LtypeIndex)
                If .HandleEnable Then
                    .DirectDXF.Items.ValueAdd(5, Hex(.HandleNumber))
                    .HandleNumber += 1
                End If
                If .AutoCADR13J Then
                    .DirectDXF.Items.ValueAdd(100, "AcDbSymbolTableRecord")
                    .DirectDXF.Items.ValueAdd(100, "AcDbLinetypeTableRecord")
                End If
                .DirectDXF.Items.ValueAdd(2, "DASHED")
                .DirectDXF.Items.ValueAdd(70, "     0")
                .DirectDXF.Items.ValueAdd(3, "Dashed __ __ __ __ __ __ __ __ __ __ __ __ __ _")
                .DirectDXF.Items.ValueAdd(72, "    65")
                .DirectDXF.Items.ValueAdd(73, "     2")
                ' The pattern is a 0.5 dash and a 0.25 gap, so the total length is 0.5 + 0.25 =
                ' 0.75.
                .DirectDXF.Items.ValueAdd(40, "0.75")
                .DirectDXF.Items.ValueAdd(49, "0.5")
                If .AutoCADR13J Then
                    .DirectDXF.Items.ValueAdd(74, "     0")
                End If
                .DirectDXF.Items.ValueAdd(49, "-0.25")
                If .AutoCADR13J Then
                    .DirectDXF.Items.ValueAdd(74, "     0")
                End If

                .DirectDXF.Items.ValuesInport(CInt(tmpDic("CONTINUOUS")))

                .LtypeIndex += 1

            End If
        End With
    End Sub

    ''' <summary>
    ''' DashDotタイプの書きだす線種を取得します。
    ''' </summary>
    ''' <param name="directDXFAddDatas">追加データの集約クラス</param>
    ''' <param name="tmpDic">出力する線種のリスト</param>
    ''' <remarks></remarks>
    Protected Sub AddLtypeDashDot(ByRef directDXFAddDatas As DirectDXFAddDatas, ByVal tmpDic As Dictionary(Of String, Integer))
        With directDXFAddDatas
            If Not (tmpDic.ContainsKey("DASHDOT")) Then
                tmpDic.Add("DASHDOT", .LtypeIndex)

                .DirectDXF.Items.SelectedIndex = .LtypeIndex
                .DirectDXF.Items.Add("LTYPE", .LtypeIndex)
                If .HandleEnable Then
                    .DirectDXF.Items.ValueAdd(5, Hex(.HandleNumber))
                    .HandleNumber += 1
                End If
                If .AutoCADR13J Then
                    .DirectDXF.Items.ValueAdd(100, "AcDbSymbolTableRecord")
                    .DirectDXF.Items.ValueAdd(100, "AcDbLinetypeTableRecord")
                End If
                .DirectDXF.Items.ValueAdd(2, "DASHDOT")
                .DirectDXF.Items.ValueAdd(70, "     0")
                .DirectDXF.Items.ValueAdd(3, "Dash dot __ . __ . __ . __ . __ . __ . __ . __")
                .DirectDXF.Items.ValueAdd(72, "    65")
                ' There are four elements (dash, gap, dot, gap), giving a total of 0.5 + 0.25 + 0
                ' + 0.25 = 1.0.
                .DirectDXF.Items.ValueAdd(73, "     4")
                .DirectDXF.Items.ValueAdd(40, "1.0")
                .DirectDXF.Items.ValueAdd(49, "0.5")
                If .AutoCADR13J Then
                    .DirectDXF.Items.ValueAdd(74, "     0")
                End If
                .DirectDXF.Items.ValueAdd(49, "-0.25")
                If .AutoCADR13J Then
                    .DirectDXF.Items.ValueAdd(74, "     0")
                End If
                .DirectDXF.Items.ValueAdd(49, "0.0")
                If .AutoCADR13J Then
                    .DirectDXF.Items.ValueAdd(74, "     0")
                End If
                .DirectDXF.Items.ValueAdd(49, "-0.25")
                If .AutoCADR13J Then
                    .DirectDXF.Items.ValueAdd(74, "     0")
                End If

                .DirectDXF.Items.ValuesInport(CInt(tmpDic("CONTINUOUS")))

                .LtypeIndex += 1

            End If
        End With
    End Sub

    ''' <summary>
    ''' Divideタイプの書きだす線種を取得します。
    ''' </summary>
    ''' <param name="directDXFAddDatas">追加データの集約クラス</param>
    ''' <param name="tmpDic">出力する線種のリスト</param>
    ''' <remarks></remarks>
    Protected Sub AddLtypeDivide(ByRef directDXFAddDatas As DirectDXFAddDatas, ByVal tmpDic As Dictionary(Of String, Integer))
        With directDXFAddDatas
            If Not (tmpDic.ContainsKey("DIVIDE")) Then
                tmpDic.Add("DIVIDE", .LtypeIndex)

                .DirectDXF.Items.SelectedIndex = .LtypeIndex
                .DirectDXF.Items.Add("LTYPE", .LtypeIndex)
                If .HandleEnable Then
                    .DirectDXF.Items.ValueAdd(5, Hex(.HandleNumber))
                    .HandleNumber += 1
                End If
                If .AutoCADR13J Then
                    .DirectDXF.Items.ValueAdd(100, "AcDbSymbolTableRecord")
                    .DirectDXF.Items.ValueAdd(100, "AcDbLinetypeTableRecord")
                End If
                .DirectDXF.Items.ValueAdd(2, "DIVIDE")
                .DirectDXF.Items.ValueAdd(70, "     0")
                .DirectDXF.Items.ValueAdd(3, "Divide ____ . . ____ . . ____ . . ____ . . ____")
                .DirectDXF.Items.ValueAdd(72, "    65")
                ' There are six elements (dash, then two dot-and-gap pairs after the first gap),
                ' giving a total of 0.5 + 0.25 + 0 + 0.25 + 0 + 0.25 = 1.25.
                .DirectDXF.Items.ValueAdd(73, "     6")
                .DirectDXF.Items.ValueAdd(40, "1.25")
                .DirectDXF.Items.ValueAdd(49, "0.5")
                If .AutoCADR13J Then
                    .DirectDXF.Items.ValueAdd(74, "     0")
                End If
                .DirectDXF.Items.ValueAdd(49, "-0.25")
                If .AutoCADR13J Then
                    .DirectDXF.Items.ValueAdd(74, "     0")
                End If
                .DirectDXF.Items.ValueAdd(49, "0.0")
                If .AutoCADR13J Then
                    .DirectDXF.Items.ValueAdd(74, "     0")
                End If
                .DirectDXF.Items.ValueAdd(49, "-0.25")
                If .AutoCADR13J Then
                    .DirectDXF.Items.ValueAdd(74, "     0")
                End If
                .DirectDXF.Items.ValueAdd(49, "0.0")
                If .AutoCADR13J Then
                    .DirectDXF.Items.ValueAdd(74, "     0")
                End If
                .DirectDXF.Items.ValueAdd(49, "-0.25")
                If .AutoCADR13J Then
                    .DirectDXF.Items.ValueAdd(74, "     0")
                End If

                .DirectDXF.Items.ValuesInport(CInt(tmpDic("CONTINUOUS")))

                .LtypeIndex += 1

            End If
        End With
    End Sub

    ''' <summary>
    ''' レイヤの情報を取得します。
    ''' </summary>
    ''' <param name="directDXFAddDatas">追加データの集約クラス</param>
    ''' <remarks></remarks>
    Protected Sub AddLayer(ByRef directDXFAddDatas As DirectDXFAddDatas)
        Dim ix As Integer
        Dim sx As Integer
        Dim index As Integer
        Dim bak As Integer
        Dim name As String
        Dim layerName As String
        Dim tmp As Dictionary(Of String, Integer)

        With directDXFAddDatas
            ' As with linetypes, index ends up on ENDTAB and serves as the insertion point for new
            ' layer records.
            index = SetItemsSelectedIndex(.DirectDXF.Items, "TABLE", "LAYER")
            ix = 0
            If index >= 0 Then
                name = ""
                bak = index
                tmp = New Dictionary(Of String, Integer)

                ' Collects the upper-cased names of layers already in the drawing, so that new
                ' names can be checked against them.
                For ix = index + 1 To .DirectDXF.Items.Count - 1
                    .DirectDXF.Items.SelectedIndex = ix
                    Select Case .DirectDXF.Items.Name
                        Case "ENDTAB"
                            index = ix
                            Exit For

                        Case "LAYER"
                            name = UCase(.DirectDXF.Items.GetValueData(2))
                            If Not (tmp.ContainsKey(name)) Then
                                tmp.Add(name, ix)
                            End If
                    End Select
                Next ix

                'ShapeStatusをONにする（無駄にデータを作らないようにする）
                For Each shape As SdoShape In _shapes
                    ' Only shapes whose layer key is in _layers mark their layer as used. A layer
                    ' without such shapes gets no record, which avoids writing empty layers.
                    If _layers.Contains(shape.LayerKey) Then
                        If shape.Layer.Tag Is Nothing Then shape.Layer.Tag = New DirectDXFLayerDatas
                        If Not (CType(shape.Layer.Tag, DirectDXFLayerDatas).ShapeStatus) Then CType(shape.Layer.Tag, DirectDXFLayerDatas).ShapeStatus = True
                    End If
                Next

                For Each layer As SdoLayer In _layers
                    layerName = ""
                    ' Every layer receives a tag, so the ShapeStatus test here and the cleanup in
                    ' Append never meet Nothing.
                    If layer.Tag Is Nothing Then layer.Tag = New DirectDXFLayerDatas
                    If CType(layer.Tag, DirectDXFLayerDatas).ShapeStatus Then
                        name = ConvLayerName(layer.Text)
                        layerName = name
                        sx = 2
                        ' Resolves name clashes by appending 2, 3 and so on. If "WALL" is taken,
                        ' "WALL2" is tried, then "WALL3", until a free name is found.
                        Do While (tmp.ContainsKey(layerName))
                            layerName = name & sx
                            sx += 1
                        Loop
                        ' Each added name goes into tmp, so two page layers that convert to the
                        ' same name still get distinct names. The value 0 only holds the key's
                        ' place.
                        tmp.Add(layerName, 0)

                        ' The final unique name is kept on the tag for the later entity output.
                        CType(layer.Tag, DirectDXFLayerDatas).DXFName = layerName

                        .DirectDXF.Items.SelectedIndex = index

                        .DirectDXF.Items.Add("LAYER", index)
                        If .HandleEnable Then
                            .DirectDXF.Items.ValueAdd(5, Hex(.HandleNumber))
                            .HandleNumber += 1
                        End If
                        If .AutoCADR13J Then
                            .DirectDXF.Items.ValueAdd(100, "AcDbSymbolTableRecord")
                            .DirectDXF.Items.ValueAdd(100, "AcDbLayerTableRecord")
                        End If
                        .DirectDXF.Items.ValueAdd(2, layerName)
                        .DirectDXF.Items.ValueAdd(70, "     0")
                        .DirectDXF.Items.ValueAdd(62, "     7")
                        ' New layers use colour 7 and the CONTINUOUS linetype, which AddLtype has
                        ' added when the drawing's LTYPE table exists.
                        .DirectDXF.Items.ValueAdd(6, "CONTINUOUS")

                        ' tmp("0") takes the index recorded under the key "0". The Dictionary
                        ' raises KeyNotFoundException when no such key is present.
                        .DirectDXF.Items.ValuesInport(tmp("0"))

                        ' Advances the insertion point so the next layer follows this one and
                        ' ENDTAB stays last.
                        index += 1
                    End If
                Next

                .DirectDXF.Items.SelectedIndex = bak
                ' Writes the layer table's group 70 count, which includes both existing and added
                ' layers, in the same six-character right-justified format used for linetypes.
                .DirectDXF.Items.SetValueData(70, 0, Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Space(5) + CStr(tmp.Count), 6))
            End If

        End With
    End Sub

    ''' <summary>
    ''' ダミーのテキストの情報を取得します。
    ''' </summary>
    ''' <param name="directDXFAddDatas">追加データの集約クラス</param>
    ''' <remarks></remarks>
    Protected Function AddStyle(ByRef directDXFAddDatas As DirectDXFAddDatas) As DirextDXFTextStyleName
        AddStyle = New DirextDXFTextStyleName
        AddStyle.HorizontalName = "APPEND_STYLE_HORIZONTAL"
        ' The proposed name is passed in and replaced by what AddStyleOfText returns, so
        ' AddEntities receives the returned names rather than the proposals.
        AddStyle.HorizontalName = AddStyleOfText(directDXFAddDatas, AddStyle.HorizontalName, DirectDXFConstants.DirextDXFTextStyleType.None)
        AddStyle.VerticalName = "APPEND_STYLE_VERTICAL"
        ' The vertical style is requested with the VerticalText type, while the horizontal one
        ' uses None.
        AddStyle.VerticalName = AddStyleOfText(directDXFAddDatas, AddStyle.VerticalName, DirectDXFConstants.DirextDXFTextStyleType.VerticalText)
    End Function

End Class
