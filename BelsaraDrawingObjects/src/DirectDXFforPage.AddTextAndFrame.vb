' Writes a text shape and its outline as DXF entities into the item list held by
' directDXFAddDatas. AddEntitiesTextOfText splits the text on CR-LF and writes one TEXT entity per
' line, choosing the horizontal or vertical style name from the passed style object.
' AddEntitiesTextOfOutFrame writes a closed POLYLINE with one VERTEX per WorkDatas point, followed
' by a SEQEND. Both share the running EntitiesIndex and HandleNumber in directDXFAddDatas. Each
' entity points SelectedIndex at EntitiesIndex before it is added, takes the next hex handle when
' handles are enabled, and then advances the index, so successive calls append one after another.
Imports System.Globalization

Partial Public Class DirectDXFforPage

    ''' <summary>テキストオブジェクトを出力する処理</summary>
    Protected Sub AddEntitiesTextOfText( _
                ByRef directDXFAddDatas As DirectDXFAddDatas, _
                ByRef shape As SdoShape, _
                ByVal dirextDXFStyleType As DirextDXFTextStyleName)
        Dim shpTextHeight As Double = 0.0
        Dim strvals() As String = Nothing
        Dim directTextShape As SdoTextShape
        Dim selPos As SdoPoint = New SdoPoint
        ' The passed shape must really be an SdoTextShape, otherwise CType throws an
        ' InvalidCastException before anything is written.
        directTextShape = CType(shape, SdoTextShape)

        '改行文字コードによる分解
        If Len(directTextShape.Text) Then
            ' Only the CR-LF pair separates lines, so "A" & vbCrLf & "B" gives two TEXT entities,
            ' while a lone LF stays inside one string. Len returns a count that is converted to
            ' Boolean, so any non-empty text takes this branch.
            strvals = Split(directTextShape.Text, vbCrLf)
        Else
            ' For empty text, splitting a single space gives a one-element array holding " ", so
            ' one TEXT entity is still written.
            strvals = Split(" ", vbCrLf)
        End If

        ' Only Horizontal takes this branch; every other orientation is written as vertical text.
        If directTextShape.TextOrientation = SdoTextOrientationTypes.Horizontal Then
            '横書き処理
            Dim setPos As SdoPoint
            ' setPos is the base Y for the second alignment point (groups 11/21), shifted by the
            ' pin type so that the block of lines sits against the pin.
            setPos = shape.Pin
            Select Case shape.PinType
                Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
                    ' With a top pin, the base is lowered by all the extra lines. For example,
                    ' with pin Y 100, three lines (UBound 2) and font height 5, the base is 90,
                    ' and the first line's second point ends up at 90 + 10 = 100, level with the
                    ' pin.
                    setPos.Y = setPos.Y - UBound(strvals) * directTextShape.TextFontHeight
                    shpTextHeight = 0
                Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle _
                   , SdoShapePinTypes.RightMiddle
                    ' With a middle pin, the base is lowered by half the extra lines. In the same
                    ' example it is 95, so the lines' second points span 95 to 105 around the pin.
                    setPos.Y = setPos.Y - UBound(strvals) * directTextShape.TextFontHeight / 2
                ' RightBottom and any pin type not listed leave the base at the pin, so the last
                ' line sits on the pin and earlier lines stack upward from it.
                Case SdoShapePinTypes.RightBottom
            End Select

            Dim txtIndex As Integer
            Dim selPosY As Double
            For txtIndex = LBound(strvals) To UBound(strvals)
                '選択インデックスの設定
                directDXFAddDatas.DirectDXF.Items.SelectedIndex = directDXFAddDatas.EntitiesIndex
                ' Each line becomes its own TEXT entity at the current EntitiesIndex, and the
                ' index is advanced at the end of the loop body.
                directDXFAddDatas.DirectDXF.Items.Add("TEXT", directDXFAddDatas.EntitiesIndex)
                'ハンドル
                If directDXFAddDatas.HandleEnable Then
                    ' The handle is written as hex before the counter is incremented, so counter
                    ' 255 gives "FF" and the next entity gets "100".
                    directDXFAddDatas.DirectDXF.Items.ValueAdd(5, Hex(directDXFAddDatas.HandleNumber))
                    directDXFAddDatas.HandleNumber += 1
                End If
                'AutoCAD R13 J 対応
                If directDXFAddDatas.AutoCADR13J Then directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbEntity")
                'レイヤー名
                directDXFAddDatas.DirectDXF.Items.ValueAdd(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
                '色インデックスの取得
                directDXFAddDatas.DirectDXF.Items.ValueAdd(62, Right(Space(6) & directDXFAddDatas.DirectDXF.GetNearColorIndex(directTextShape.TextColor), 6))

                'AutoCAD R13 J 対応
                If directDXFAddDatas.AutoCADR13J Then directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbText")
                ' Lines stack upward from the bottom, so the first line gets the largest offset.
                ' With three lines and height 5, indexes 0, 1 and 2 get 10, 5 and 0.
                selPosY = directTextShape.TextFontHeight * (UBound(strvals) - txtIndex)
                selPos = shape.GetLeftBottomPoint()
                selPos.Y = selPos.Y + selPosY
                ' The first alignment point (groups 10/20) is the unrotated left-bottom corner
                ' raised by the line offset, then rotated about the pin by shape.Angle converted
                ' to radians. Group 50 receives the angle unconverted.
                selPos = SdoTools.GetRotationPoint(selPos, shape.Pin, SdoMath.Radians(shape.Angle))

                '先頭位置 X座標
                directDXFAddDatas.DirectDXF.Items.ValueAdd(10, selPos.X.ToString(_cultureInfo))
                '先頭位置 Y座標
                directDXFAddDatas.DirectDXF.Items.ValueAdd(20, selPos.Y.ToString(_cultureInfo))
                '先頭位置 Z座標
                directDXFAddDatas.DirectDXF.Items.ValueAdd(30, "0.0")

                '文字の高さ
                directDXFAddDatas.DirectDXF.Items.ValueAdd(40, directTextShape.TextFontHeight.ToString(_cultureInfo))
                '文字列
                directDXFAddDatas.DirectDXF.Items.ValueAdd(1, strvals(txtIndex))
                '角度
                directDXFAddDatas.DirectDXF.Items.ValueAdd(50, shape.Angle.ToString(_cultureInfo))
                'フォントスタイル名
                directDXFAddDatas.DirectDXF.Items.ValueAdd(7, dirextDXFStyleType.HorizontalName)

                ' The second alignment point is rebuilt from the unrotated left-bottom corner,
                ' because selPos was overwritten by the rotation above.
                selPos = shape.GetLeftBottomPoint()

                '水平配置
                Select Case directTextShape.TextHAligin
                    ' Group 72 holds the horizontal justification: 0 for left, 1 for center, 2 for
                    ' right. The second point's X moves by 0, half or all of the shape width to
                    ' match. An alignment not listed writes no 72 and keeps the left edge.
                    Case SdoTextHAlignTypes.左揃え
                        directDXFAddDatas.DirectDXF.Items.ValueAdd(72, "0")
                    Case SdoTextHAlignTypes.中央揃え
                        directDXFAddDatas.DirectDXF.Items.ValueAdd(72, "1")
                        selPos.X = selPos.X + directTextShape.Width / 2
                    Case SdoTextHAlignTypes.右揃え
                        directDXFAddDatas.DirectDXF.Items.ValueAdd(72, "2")
                        selPos.X = selPos.X + directTextShape.Width
                End Select
                ' Y comes from the pin-based setPos rather than the left-bottom corner, plus the
                ' same per-line offset as the first point, before the point is rotated about the
                ' pin.
                selPos.Y = setPos.Y + selPosY
                '先頭位置
                selPos = SdoTools.GetRotationPoint(selPos, shape.Pin, SdoMath.Radians(shape.Angle))
                '先頭位置 X座標
                directDXFAddDatas.DirectDXF.Items.ValueAdd(11, selPos.X.ToString(_cultureInfo))
                '先頭位置 Y座標
                directDXFAddDatas.DirectDXF.Items.ValueAdd(21, selPos.Y.ToString(_cultureInfo))
                '先頭位置 Z座標
                directDXFAddDatas.DirectDXF.Items.ValueAdd(31, "0.0")

                'AutoCAD R13 J 対応
                If directDXFAddDatas.AutoCADR13J Then directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbText")

                '垂直配置
                directDXFAddDatas.DirectDXF.Items.ValueAdd(73, "0")

                '次のシェイプの位置を計算する
                directDXFAddDatas.EntitiesIndex += 1
            Next txtIndex

        Else
            '縦書き処理
            For txtIndex As Integer = LBound(strvals) To UBound(strvals)
                '選択インデックスの設定
                directDXFAddDatas.DirectDXF.Items.SelectedIndex = directDXFAddDatas.EntitiesIndex
                ' The vertical branch writes the same entity header as the horizontal one, but
                ' places its lines as columns.
                directDXFAddDatas.DirectDXF.Items.Add("TEXT", directDXFAddDatas.EntitiesIndex)
                'ハンドル
                If directDXFAddDatas.HandleEnable Then
                    directDXFAddDatas.DirectDXF.Items.ValueAdd(5, Hex(directDXFAddDatas.HandleNumber))
                    directDXFAddDatas.HandleNumber += 1
                End If
                'AutoCAD R13 J 対応
                If directDXFAddDatas.AutoCADR13J Then directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbEntity")
                'レイヤー名
                directDXFAddDatas.DirectDXF.Items.ValueAdd(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
                '色インデックスの取得
                directDXFAddDatas.DirectDXF.Items.ValueAdd(62, _
                            Right(Space(6) & directDXFAddDatas.DirectDXF.GetNearColorIndex(directTextShape.TextColor), 6))

                'AutoCAD R13 J 対応
                If directDXFAddDatas.AutoCADR13J Then directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbText")

                Dim selPosX As Double
                ' Columns run right to left, and each point sits at the centre of its column. For
                ' example, with two lines and height 4, index 0 gets X offset 4 + 2 = 6 and index
                ' 1 gets 2.
                selPosX = directTextShape.TextFontHeight * (UBound(strvals) - txtIndex) _
                        + directTextShape.TextFontHeight / 2
                selPos = shape.GetLeftBottomPoint()
                selPos.X = selPos.X + selPosX
                ' The first alignment point lies on the top edge of the shape, at the column's X,
                ' before it is rotated about the pin.
                selPos.Y = selPos.Y + directTextShape.Height
                selPos = SdoTools.GetRotationPoint(selPos, shape.Pin, SdoMath.Radians(shape.Angle))

                '先頭位置 X座標
                directDXFAddDatas.DirectDXF.Items.ValueAdd(10, selPos.X.ToString(_cultureInfo))
                '先頭位置 Y座標
                directDXFAddDatas.DirectDXF.Items.ValueAdd(20, selPos.Y.ToString(_cultureInfo))
                '先頭位置 Z座標
                directDXFAddDatas.DirectDXF.Items.ValueAdd(30, "0.0")

                '文字の高さ
                directDXFAddDatas.DirectDXF.Items.ValueAdd(40, directTextShape.TextFontHeight.ToString(_cultureInfo))
                '文字列
                directDXFAddDatas.DirectDXF.Items.ValueAdd(1, strvals(txtIndex))
                '角度
                directDXFAddDatas.DirectDXF.Items.ValueAdd(50, shape.Angle.ToString(_cultureInfo))
                'フォントスタイル名
                directDXFAddDatas.DirectDXF.Items.ValueAdd(7, dirextDXFStyleType.VerticalName)

                ' The second point keeps the column X, and its Y is chosen by the vertical
                ' alignment below, starting from the bottom edge.
                selPos = shape.GetLeftBottomPoint()
                selPos.X = selPos.X + selPosX

                '垂直配置
                Select Case directTextShape.TextVAligin
                    ' The top, center and bottom alignments write 72 as 0, 1 and 2 and place Y at
                    ' the top, middle or bottom of the shape height. An alignment not listed
                    ' writes no 72 and keeps the bottom. Unlike the horizontal branch, no group 73
                    ' is written here.
                    Case SdoTextVAlignTypes.上詰め
                        directDXFAddDatas.DirectDXF.Items.ValueAdd(72, "0")
                        selPos.Y = selPos.Y + directTextShape.Height
                    Case SdoTextVAlignTypes.中央揃え
                        directDXFAddDatas.DirectDXF.Items.ValueAdd(72, "1")
                        selPos.Y = selPos.Y + directTextShape.Height / 2
                    Case SdoTextVAlignTypes.下詰め
                        directDXFAddDatas.DirectDXF.Items.ValueAdd(72, "2")
                End Select
                '先頭位置
                selPos = SdoTools.GetRotationPoint(selPos, shape.Pin, SdoMath.Radians(shape.Angle))
                '先頭位置 X座標
                directDXFAddDatas.DirectDXF.Items.ValueAdd(11, selPos.X.ToString(_cultureInfo))
                '先頭位置 Y座標
                directDXFAddDatas.DirectDXF.Items.ValueAdd(21, selPos.Y.ToString(_cultureInfo))
                '先頭位置 Z座標
                directDXFAddDatas.DirectDXF.Items.ValueAdd(31, "0.0")

                'AutoCAD R13 J 対応
                If directDXFAddDatas.AutoCADR13J Then directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbText")

                '次のシェイプの位置を計算する
                directDXFAddDatas.EntitiesIndex += 1
            Next txtIndex
        End If
    End Sub

    ''' <summary>テキストの外枠を出力する処理</summary>
    Protected Sub AddEntitiesTextOfOutFrame( _
                ByRef directDXFAddDatas As DirectDXFAddDatas, _
                ByRef shape As SdoShape)
        ' A shape whose line colour is Color.Empty gets no frame and no entities at all, so
        ' EntitiesIndex and HandleNumber are left unchanged.
        If shape.LineColor <> Color.Empty Then
            Dim dspStyle As Drawing2D.DashStyle = shape.LineStyle
            Dim dspColor As Color = shape.LineColor
            ' isClosed is fixed at True, so group 70 is always written as 1, the closed-polyline
            ' flag.
            Dim isClosed As Boolean = True

            '選択インデックスの設定
            directDXFAddDatas.DirectDXF.Items.SelectedIndex = directDXFAddDatas.EntitiesIndex
            'ポリライン
            directDXFAddDatas.DirectDXF.Items.Add("POLYLINE", directDXFAddDatas.EntitiesIndex)
            'ハンドル
            If directDXFAddDatas.HandleEnable Then
                directDXFAddDatas.DirectDXF.Items.ValueAdd(5, Hex(directDXFAddDatas.HandleNumber))
                directDXFAddDatas.HandleNumber += 1
            End If
            'AutoCAD R13 J 対応
            If directDXFAddDatas.AutoCADR13J Then directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbEntity")
            'レイヤー名
            directDXFAddDatas.DirectDXF.Items.ValueAdd(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
            '線の種類コード
            directDXFAddDatas.DirectDXF.Items.ValueAdd(6, ConvLineType(dspStyle))
            '色インデックスの取得
            directDXFAddDatas.DirectDXF.Items.ValueAdd(62, _
                        Right(Space(6) & directDXFAddDatas.DirectDXF.GetNearColorIndex(dspColor), 6))

            'AutoCAD R13 J 対応
            If directDXFAddDatas.AutoCADR13J Then directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDb2dPolyline")
            ' Group 66 = 1 marks that VERTEX entities follow until a SEQEND. The zero 10/20/30
            ' point is the polyline's own placeholder point, not a vertex.
            directDXFAddDatas.DirectDXF.Items.ValueAdd(66, "1")

            '先頭位置 X座標
            directDXFAddDatas.DirectDXF.Items.ValueAdd(10, "0.0")
            '先頭位置 Y座標
            directDXFAddDatas.DirectDXF.Items.ValueAdd(20, "0.0")
            '先頭位置 Z座標
            directDXFAddDatas.DirectDXF.Items.ValueAdd(30, "0.0")

            'フラグの取得
            directDXFAddDatas.DirectDXF.Items.ValueAdd(70, If(isClosed, 1, 0))

            '次のシェイプの位置を計算する
            directDXFAddDatas.EntitiesIndex += 1

            Dim index As Integer
            ' One VERTEX is written per WorkDatas point, using the stored coordinates as they are,
            ' with no rotation applied here. An empty WorkDatas yields just the header and the
            ' SEQEND.
            For index = 0 To shape.WorkDatas.Count - 1
                '選択インデックスの設定
                directDXFAddDatas.DirectDXF.Items.SelectedIndex = directDXFAddDatas.EntitiesIndex
                '頂点
                directDXFAddDatas.DirectDXF.Items.Add("VERTEX", directDXFAddDatas.EntitiesIndex)
                'ハンドル
                If directDXFAddDatas.HandleEnable Then
                    directDXFAddDatas.DirectDXF.Items.ValueAdd(5, Hex(directDXFAddDatas.HandleNumber))
                    directDXFAddDatas.HandleNumber += 1
                End If
                'AutoCAD R13 J 対応
                If directDXFAddDatas.AutoCADR13J Then directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbEntity")
                'レイヤー名
                directDXFAddDatas.DirectDXF.Items.ValueAdd(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
                '線の種類コード
                directDXFAddDatas.DirectDXF.Items.ValueAdd(6, ConvLineType(dspStyle))
                '色インデックスの取得
                directDXFAddDatas.DirectDXF.Items.ValueAdd(62, _
                Right(Space(6) & directDXFAddDatas.DirectDXF.GetNearColorIndex(dspColor), 6))

                'AutoCAD R13 J 対応
                If directDXFAddDatas.AutoCADR13J Then
                    ' A vertex carries two subclass markers in this order when AutoCADR13J is set.
                    directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbVertex")
                    directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDb2dVertex")
                End If

                '先頭位置 X座標
                directDXFAddDatas.DirectDXF.Items.ValueAdd(10, shape.WorkDatas.Item(index).X.ToString(_cultureInfo))
                '先頭位置 Y座標
                directDXFAddDatas.DirectDXF.Items.ValueAdd(20, shape.WorkDatas.Item(index).Y.ToString(_cultureInfo))
                '先頭位置 Z座標
                directDXFAddDatas.DirectDXF.Items.ValueAdd(30, "0.0")

                '次のシェイプの位置を計算する
                directDXFAddDatas.EntitiesIndex += 1
            Next

            '選択インデックスの設定
            directDXFAddDatas.DirectDXF.Items.SelectedIndex = directDXFAddDatas.EntitiesIndex
            'シーケンスの終了
            directDXFAddDatas.DirectDXF.Items.Add("SEQEND", directDXFAddDatas.EntitiesIndex)
            'ハンドル
            If directDXFAddDatas.HandleEnable Then
                ' The SEQEND takes its own handle and repeats the layer, line type and colour of
                ' the polyline it closes.
                directDXFAddDatas.DirectDXF.Items.ValueAdd(5, Hex(directDXFAddDatas.HandleNumber))
                directDXFAddDatas.HandleNumber += 1
            End If
            'AutoCAD R13 J 対応
            If directDXFAddDatas.AutoCADR13J Then directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbEntity")
            'レイヤー名
            directDXFAddDatas.DirectDXF.Items.ValueAdd(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
            '線の種類コード
            directDXFAddDatas.DirectDXF.Items.ValueAdd(6, ConvLineType(dspStyle))
            '色インデックスの取得
            directDXFAddDatas.DirectDXF.Items.ValueAdd(62, _
                        Right(Space(6) & directDXFAddDatas.DirectDXF.GetNearColorIndex(dspColor), 6))

            '次のシェイプの位置を計算する
            directDXFAddDatas.EntitiesIndex += 1
        End If
    End Sub
End Class
