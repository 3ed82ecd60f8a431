' Operates on DataSet and header values: it appends entities while recording their draw order,
' merges, copies, clears and deletes entries, advances serial counters, copies layer tables, and
' remaps pen colors onto a small standard palette. Every DataSet array is used from index 1 with
' slot 0 as a placeholder. Each DrawOrder entry names a type constant and an index into that
' type's array, so every method that adds or removes items keeps both in step. The Add methods are
' instance members and the rest are Shared. Assigning a DataSet to a local copies only array
' references, so writes into that local's arrays reach the caller unless ReDim has first given it
' new arrays.
Option Explicit On
Partial Public Class DirectJWWConstants
    '*******************************************************************************************
    '* [インターフェース]  定数定義
    '*
    '* [機能]  定数定義
    '*******************************************************************************************

    Public Const PAI2 As Double = 6.283185307179586
    ''' <summary>
    ''' PAI2 above is 2π; this constant is π/2, and PAI1R5 below is 3π/2.
    ''' </summary>
    Public Const PAI0R5 As Double = 1.5707963267948966
    Public Const PAI1R5 As Double = 4.71238898038469
    Public Const ZERO As Double = 0.00001

    ''' <summary>
    ''' These values are stored in DrawOrder.DataType. Starting at 1 means that 0, the value of a
    ''' default entry, matches none of them.
    ''' </summary>
    Public Const DATA_LINE As Integer = 1
    Public Const DATA_ARC_CIRCLE As Integer = 2
    Public Const DATA_POINT As Integer = 3
    Public Const DATA_TEXT As Integer = 4
    Public Const DATA_SUNPOU As Integer = 5
    Public Const DATA_SOLID As Integer = 6
    Public Const DATA_BLOCK As Integer = 7

    ''' <summary>
    ''' The numbers ClearLayer writes into Glay and Lay, 3 and 2, equal LAYER_STATUS_WRITE and
    ''' LAYER_STATUS_EDIT.
    ''' </summary>
    Public Const LAYER_STATUS_HIDE As Integer = 0           'レイヤ非表示状態
    Public Const LAYER_STATUS_READONLY As Integer = 1       '編集不可状態
    Public Const LAYER_STATUS_EDIT As Integer = 2           '編集可能状態
    Public Const LAYER_STATUS_WRITE As Integer = 3          '書込み可能状態

    '--------------------------------------------------------------------
    '    直線データの追加
    Public Sub AddLineData(ByRef dataSet As DataSet, ByRef lineData As LineData)
        ' Uses the current Length as the new item's index. A set holding 2 lines has Length 3, so
        ' the draw-order entry gets index 3, the array grows to UBound 3, and the line is stored
        ' there. Both arrays must be allocated, by DataSet.Initialize, before the first call.
        AddDataOrder(dataSet, DATA_LINE, dataSet.LineData.Length)
        ReDim Preserve dataSet.LineData(dataSet.LineData.Length)
        dataSet.LineData(UBound(dataSet.LineData)) = lineData
    End Sub

    '--------------------------------------------------------------------
    '    円・円弧データの追加
    Public Sub AddCircleData(ByRef dataSet As DataSet, ByRef circleArcData As CircleArcData)
        ' Same three steps as AddLineData, applied to circles and arcs.
        AddDataOrder(dataSet, DATA_ARC_CIRCLE, dataSet.CircleArcData.Length)
        ReDim Preserve dataSet.CircleArcData(dataSet.CircleArcData.Length)
        dataSet.CircleArcData(UBound(dataSet.CircleArcData)) = circleArcData
    End Sub

    '--------------------------------------------------------------------
    '    点データの追加
    Public Sub AddDotData(ByRef dataSet As DataSet, ByRef pointData As PointData)
        AddDataOrder(dataSet, DATA_POINT, dataSet.PointData.Length)
        ReDim Preserve dataSet.PointData(dataSet.PointData.Length)
        dataSet.PointData(UBound(dataSet.PointData)) = pointData
    End Sub

    '--------------------------------------------------------------------
    '    文字データの追加
    Public Sub AddTextData(ByRef dataSet As DataSet, ByRef textData As TextData)
        AddDataOrder(dataSet, DATA_TEXT, dataSet.TextData.Length)
        ReDim Preserve dataSet.TextData(dataSet.TextData.Length)
        dataSet.TextData(UBound(dataSet.TextData)) = textData
    End Sub

    '--------------------------------------------------------------------
    '    寸法データの追加
    Public Sub AddMeasureData(ByRef dataSet As DataSet, ByRef sunpouData As SunpouData)
        AddDataOrder(dataSet, DATA_SUNPOU, dataSet.SunpouData.Length)
        ReDim Preserve dataSet.SunpouData(dataSet.SunpouData.Length)
        dataSet.SunpouData(UBound(dataSet.SunpouData)) = sunpouData
    End Sub

    '--------------------------------------------------------------------
    '    ソリッドデータの追加
    Public Sub AddSolidData(ByRef dataSet As DataSet, ByRef solidData As SolidData)
        AddDataOrder(dataSet, DATA_SOLID, dataSet.SolidData.Length)
        ReDim Preserve dataSet.SolidData(dataSet.SolidData.Length)
        dataSet.SolidData(UBound(dataSet.SolidData)) = solidData
    End Sub

    '--------------------------------------------------------------------
    '    ブロックデータの追加
    Public Sub AddBlockData(ByRef dataSet As DataSet, ByRef blockData As BlockData)
        ' Same three steps as AddLineData, applied to blocks.
        AddDataOrder(dataSet, DATA_BLOCK, dataSet.BlockData.Length)
        ReDim Preserve dataSet.BlockData(dataSet.BlockData.Length)
        dataSet.BlockData(UBound(dataSet.BlockData)) = blockData
    End Sub

    '--------------------------------------------------------------------
    '    描画順の追加
    Public Sub AddDataOrder(ByRef dataSet As DataSet, ByRef dataType As Integer, ByRef dataOrder As Long)
        ' Appends one entry at index old Length, so the draw order equals the order of the Add
        ' calls. DrawOrder(0) is never written here.
        ReDim Preserve dataSet.DrawOrder(dataSet.DrawOrder.Length)
        dataSet.DrawOrder(UBound(dataSet.DrawOrder)).DataType = dataType
        dataSet.DrawOrder(UBound(dataSet.DrawOrder)).DataTypeOrder = dataOrder
    End Sub

    '--------------------------------------------------------------------
    '    データセットの結合
    Public Shared Function CombineDataSet(ByRef dataSet1 As DataSet, ByRef dataSet2 As DataSet) As DataSet
        Dim BlockCount, CircleCount, OrderCount, LineCount, PointCount As Integer
        ' Result starts with dataSet1's array references, but every ReDim Preserve below gives it
        ' fresh arrays, so dataSet1 is not changed. Each count below is a UBound, the number of
        ' dataSet1's items of that type, and becomes the offset for dataSet2's items.
        Dim Result As DataSet = dataSet1
        LineCount = UBound(dataSet1.LineData)
        CircleCount = UBound(dataSet1.CircleArcData)
        PointCount = UBound(dataSet1.PointData)
        Dim SolidCount, SunpouCount As Integer
        Dim TextCount As Integer = UBound(dataSet1.TextData)
        SolidCount = UBound(dataSet1.SolidData)
        SunpouCount = UBound(dataSet1.SunpouData)
        BlockCount = UBound(dataSet1.BlockData)
        OrderCount = UBound(dataSet1.DrawOrder)
        ' Each array is sized to the sum of both item counts; dataSet2's placeholder slot 0 is not
        ' counted.
        ReDim Preserve Result.LineData(LineCount + UBound(dataSet2.LineData))
        ReDim Preserve Result.CircleArcData(CircleCount + UBound(dataSet2.CircleArcData))
        ReDim Preserve Result.PointData(PointCount + UBound(dataSet2.PointData))
        ReDim Preserve Result.TextData(TextCount + UBound(dataSet2.TextData))
        ReDim Preserve Result.SolidData(SolidCount + UBound(dataSet2.SolidData))
        ReDim Preserve Result.SunpouData(SunpouCount + UBound(dataSet2.SunpouData))
        ReDim Preserve Result.BlockData(BlockCount + UBound(dataSet2.BlockData))
        ReDim Preserve Result.DrawOrder(OrderCount + UBound(dataSet2.DrawOrder))
        Dim Cnt As Integer
        For Cnt = OrderCount + 1 To OrderCount + UBound(dataSet2.DrawOrder)
            Result.DrawOrder(Cnt) = dataSet2.DrawOrder(Cnt - OrderCount)
            ' Items are copied only through draw-order entries, so an item of dataSet2 with no
            ' entry leaves a default slot in Result. An entry whose DataType is outside 1 to 7 is
            ' copied unchanged and brings no item with it.
            Select Case dataSet2.DrawOrder(Cnt - OrderCount).DataType
                Case DATA_LINE
                    Result.DrawOrder(Cnt).DataTypeOrder = Result.DrawOrder(Cnt).DataTypeOrder + LineCount
                    Result.LineData(CInt(Result.DrawOrder(Cnt).DataTypeOrder)) = dataSet2.LineData(CInt(dataSet2.DrawOrder(Cnt - OrderCount).DataTypeOrder))
                Case DATA_ARC_CIRCLE
                    Result.DrawOrder(Cnt).DataTypeOrder = Result.DrawOrder(Cnt).DataTypeOrder + CircleCount
                    Result.CircleArcData(CInt(Result.DrawOrder(Cnt).DataTypeOrder)) = dataSet2.CircleArcData(CInt(dataSet2.DrawOrder(Cnt - OrderCount).DataTypeOrder))
                Case DATA_POINT
                    Result.DrawOrder(Cnt).DataTypeOrder = Result.DrawOrder(Cnt).DataTypeOrder + PointCount
                    Result.PointData(CInt(Result.DrawOrder(Cnt).DataTypeOrder)) = dataSet2.PointData(CInt(dataSet2.DrawOrder(Cnt - OrderCount).DataTypeOrder))
                Case DATA_TEXT
                    Result.DrawOrder(Cnt).DataTypeOrder = Result.DrawOrder(Cnt).DataTypeOrder + TextCount
                    Result.TextData(CInt(Result.DrawOrder(Cnt).DataTypeOrder)) = dataSet2.TextData(CInt(dataSet2.DrawOrder(Cnt - OrderCount).DataTypeOrder))
                Case DATA_SUNPOU
                    Result.DrawOrder(Cnt).DataTypeOrder = Result.DrawOrder(Cnt).DataTypeOrder + SunpouCount
                    Result.SunpouData(CInt(Result.DrawOrder(Cnt).DataTypeOrder)) = dataSet2.SunpouData(CInt(dataSet2.DrawOrder(Cnt - OrderCount).DataTypeOrder))
                Case DATA_SOLID
                    Result.DrawOrder(Cnt).DataTypeOrder = Result.DrawOrder(Cnt).DataTypeOrder + SolidCount
                    Result.SolidData(CInt(Result.DrawOrder(Cnt).DataTypeOrder)) = dataSet2.SolidData(CInt(dataSet2.DrawOrder(Cnt - OrderCount).DataTypeOrder))
                Case DATA_BLOCK
                    Result.DrawOrder(Cnt).DataTypeOrder = Result.DrawOrder(Cnt).DataTypeOrder + BlockCount
                    Result.BlockData(CInt(Result.DrawOrder(Cnt).DataTypeOrder)) = dataSet2.BlockData(CInt(dataSet2.DrawOrder(Cnt - OrderCount).DataTypeOrder))
            End Select
        Next
        Return Result
    End Function

    '--------------------------------------------------------------------
    '    データセットの複写
    Public Shared Function CopyToDataSet(ByRef dataSet As DataSet) As DataSet
        ' ReDim without Preserve gives Result new arrays with the same bounds, and CopyTo fills
        ' them from index 0. Changing Result's arrays afterwards does not reach the input's
        ' arrays. Every input array must be allocated.
        Dim Result As DataSet = dataSet
        ReDim Result.LineData(UBound(dataSet.LineData))
        ReDim Result.CircleArcData(UBound(dataSet.CircleArcData))
        ReDim Result.PointData(UBound(dataSet.PointData))
        ReDim Result.TextData(UBound(dataSet.TextData))
        ReDim Result.SunpouData(UBound(dataSet.SunpouData))
        ReDim Result.SolidData(UBound(dataSet.SolidData))
        ReDim Result.BlockData(UBound(dataSet.BlockData))
        ReDim Result.DrawOrder(UBound(dataSet.DrawOrder))
        dataSet.LineData.CopyTo(Result.LineData, 0)
        dataSet.CircleArcData.CopyTo(Result.CircleArcData, 0)
        dataSet.PointData.CopyTo(Result.PointData, 0)
        dataSet.TextData.CopyTo(Result.TextData, 0)
        dataSet.SunpouData.CopyTo(Result.SunpouData, 0)
        dataSet.SolidData.CopyTo(Result.SolidData, 0)
        dataSet.BlockData.CopyTo(Result.BlockData, 0)
        dataSet.DrawOrder.CopyTo(Result.DrawOrder, 0)
        Return Result
    End Function

    '--------------------------------------------------------------------
    '    指定種類のデータをクリア
    Public Shared Function ClearTypeData(ByRef dataSet As DataSet, ByRef dataType As Integer) As DataSet
        ' Works on a copy, so the input stays untouched and the loop below can read its DrawOrder
        ' while compacting Result's.
        Dim Result As DataSet = CopyToDataSet(dataSet)
        Dim ClearCount As Integer = 0
        ' ClearCount is the number of removed items. For a dataType outside 1 to 7, no array is
        ' cleared and ClearCount stays 0.
        Select Case dataType
            Case DATA_LINE
                ClearCount = UBound(Result.LineData)
                ReDim Result.LineData(0)
            Case DATA_ARC_CIRCLE
                ClearCount = UBound(Result.CircleArcData)
                ReDim Result.CircleArcData(0)
            Case DATA_POINT
                ClearCount = UBound(Result.PointData)
                ReDim Result.PointData(0)
            Case DATA_TEXT
                ClearCount = UBound(Result.TextData)
                ReDim Result.TextData(0)
            Case DATA_SOLID
                ClearCount = UBound(Result.SolidData)
                ReDim Result.SolidData(0)
            Case DATA_SUNPOU
                ClearCount = UBound(Result.SunpouData)
                ReDim Result.SunpouData(0)
            Case DATA_BLOCK
                ClearCount = UBound(Result.BlockData)
                ReDim Result.BlockData(0)
        End Select
        Dim OrderCount As Integer = 1
        Dim Cnt As Integer
        ' Keeps entries of other types in their relative order and packs them from index 1. Their
        ' DataTypeOrder values still fit because only the cleared type's array changed. Example:
        ' from 5 entries of which 2 are lines, clearing DATA_LINE keeps 3, and the ReDim below
        ' trims DrawOrder to UBound 3.
        For Cnt = 1 To UBound(dataSet.DrawOrder)
            If dataSet.DrawOrder(Cnt).DataType <> dataType Then
                Result.DrawOrder(OrderCount) = dataSet.DrawOrder(Cnt)
                OrderCount = OrderCount + 1
            End If
        Next
        ReDim Preserve Result.DrawOrder(UBound(dataSet.DrawOrder) - ClearCount)
        Return Result
    End Function

    '--------------------------------------------------------------------
    '    ブロックデータの削除
    Public Shared Function DeleteBlockData(ByRef dataSet As DataSet, ByRef dataNumber As Integer) As Object
        Dim BlockCount As Integer
        ' Returns True on success and Nothing when dataNumber is 0 (the placeholder) or larger
        ' than the block count. The caller's block array and draw order are changed in place
        ' through ByRef.
        Dim Result As Object = True
        BlockCount = dataSet.BlockDataCount
        If dataNumber = 0 OrElse BlockCount < dataNumber Then
            Result = Nothing
        Else
            Dim Cnt As Integer
            ' Shifts later blocks down one slot. Deleting block 2 of 3 moves block 3 to index 2
            ' before the array is trimmed to UBound 2, and DeleteDrawOrder then renumbers the
            ' matching entries.
            For Cnt = dataNumber To BlockCount - 1
                dataSet.BlockData(Cnt) = dataSet.BlockData(Cnt + 1)
            Next
            ReDim Preserve dataSet.BlockData(BlockCount - 1)
            DeleteDrawOrder(dataSet, DATA_BLOCK, dataNumber)
        End If
        Return Result
    End Function

    '--------------------------------------------------------------------
    '    描画順の削除
    Public Shared Function DeleteDrawOrder(ByRef dataSet As DataSet, ByRef dataType As Integer, ByRef dataNumber As Integer) As Boolean
        Dim Cnt As Integer
        Dim Result As Boolean = True
        Cnt = 0
        ' The search starts at position dataNumber, which relies on the entry for item n of a type
        ' never sitting before position n. If nothing matches, the loop ends with Cnt one past
        ' UBound, and the test below turns that into False.
        For Cnt = dataNumber To UBound(dataSet.DrawOrder)
            If dataNumber = dataSet.DrawOrder(Cnt).DataTypeOrder AndAlso dataSet.DrawOrder(Cnt).DataType = dataType Then
                Exit For
            End If
        Next
        If UBound(dataSet.DrawOrder) < Cnt Then
            Result = False
        Else
            For Cnt = Cnt To UBound(dataSet.DrawOrder) - 1
                dataSet.DrawOrder(Cnt) = dataSet.DrawOrder(Cnt + 1)
                If dataSet.DrawOrder(Cnt).DataType = dataType Then
                    dataSet.DrawOrder(Cnt).DataTypeOrder = dataSet.DrawOrder(Cnt).DataTypeOrder - 1L
                End If
            Next
            ReDim Preserve dataSet.DrawOrder(UBound(dataSet.DrawOrder) - 1)
        End If
        Return Result
    End Function

    '--------------------------------------------------------------------
    '    通し番号のカウント
    Public Shared Function CountSerialNumber(ByVal serialValueData As SerialValueData) As SerialValueData
        Dim Result As SerialValueData = serialValueData
        ' DataSht counts up from -32768 to -2. From -2, and again at 32767, DataSht is held at
        ' 32767 while DataInt rises by one. For example, -3 gives -2, then -2 gives 32767 with
        ' DataInt plus 1. Values from -1 to 32766 match no case and come back unchanged.
        Select Case serialValueData.DataSht
            Case -32768 To -3
                Result.DataSht = CShort(serialValueData.DataSht + 1)
                Result.DataInt = serialValueData.DataInt
            Case -2, 32767
                Result.DataSht = 32767
                Result.DataInt = serialValueData.DataInt + 1
        End Select
        Return Result
    End Function

    '--------------------------------------------------------------------
    '    レイヤ情報の複写
    Public Shared Function CopyLayer(ByVal header As DirectJWWHeader) As DirectJWWHeader
        Dim Result As DirectJWWHeader
        ' Resets Result to defaults before Initialize allocates its arrays. Only WriteGLay and the
        ' 16-by-16 layer tables are copied, so every other setting keeps its ClearHeader default
        ' rather than the source's value. The source header's layer arrays must cover indices 0 to
        ' 15.
        Result = Nothing
        Result.Initialize()
        Result.WriteGLay = header.WriteGLay
        Dim I0, J0 As Integer
        For I0 = 0 To 15
            Result.StrGLayName(I0) = header.StrGLayName(I0)
            Result.Glay(I0) = header.Glay(I0)
            Result.WriteLay(I0) = header.WriteLay(I0)
            Result.Scale(I0) = header.Scale(I0)
            Result.GlayProtect(I0) = header.GlayProtect(I0)
            For J0 = 0 To 15
                Result.StrLayName(I0, J0) = header.StrLayName(I0, J0)
                Result.Lay(I0, J0) = header.Lay(I0, J0)
                Result.LayProtect(I0, J0) = header.LayProtect(I0, J0)
            Next
        Next
        Return Result
    End Function

    '--------------------------------------------------------------------
    '    標準色番号の取得
    Public Shared Function GetStandardPenColor(ByRef header As DirectJWWHeader, ByRef penColor As Short, ByRef jwc As Boolean) As Short
        Dim Result As Short = 0
        ' Without jwc, pens 0 to 9 are treated as standard and returned as they are. With jwc,
        ' every pen, including 0 to 9, is remapped onto 1 to 6.
        If penColor <= 9 AndAlso Not jwc Then
            Result = penColor
        Else
            Dim MinDiff, Color As Integer
            Dim Diff() As Integer
            Dim MaxColor As Short = 0
            If jwc Then
                MaxColor = 6
            Else
                MaxColor = 8
            End If
            ' penColor indexes the header palette directly, so it must lie between 0 and 356, or
            ' the lookup throws IndexOutOfRangeException.
            Color = header.PenColor(penColor)
            ' Only without jwc, a color equal to entry 0 is inverted before matching. With the
            ' default header, pen 108 holds the same value as PenColor(0), becomes 0 after
            ' inversion, and matches entry 2, whose value is 0, so 2 is returned.
            If Color = header.PenColor(0) AndAlso Not jwc Then
                Color = 16777215 - Color
            End If
            ReDim Diff(8)
            Dim Cnt, Cnt2 As Short
            For Cnt = 1 To MaxColor
                ' The distance is the sum of the absolute differences of the low, middle and high
                ' bytes. The middle and high terms are masked, and their differences are divided
                ' by 256 and 65536 to bring them to byte scale.
                Diff(Cnt) = Math.Abs((255 And header.PenColor(Cnt)) - (255 And Color)) + Math.Abs((65280 And header.PenColor(Cnt)) - (65280 And Color)) \ 256 + Math.Abs((16711680 And header.PenColor(Cnt)) - (16711680 And Color)) \ 65536
            Next
            MinDiff = Diff(1)
            Result = 1
            ' The strict comparison keeps the lowest index when two entries tie.
            For Cnt2 = 2 To MaxColor
                If Diff(Cnt2) < MinDiff Then
                    MinDiff = Diff(Cnt2)
                    Result = Cnt2
                End If
            Next
        End If
        Return Result
    End Function

    '--------------------------------------------------------------------
    '    データセットの色を標準色に変換
    Public Shared Function ChangeDataSetStandardColor(ByRef header As DirectJWWHeader, ByRef dataSet As DataSet, ByRef jwc As Boolean) As DataSet
        ' Result shares its arrays with dataSet, so the caller's entities are recolored in place
        ' and the returned set points at the same arrays. Each loop starts at 1, skipping the
        ' placeholder.
        Dim Result As DataSet = dataSet
        Dim LineCnt, CircleCnt, PointCnt, TextCnt, SunpouCnt, BlockCnt As Integer
        For LineCnt = 1 To UBound(dataSet.LineData)
            Result.LineData(LineCnt).PenColor = GetStandardPenColor(header, dataSet.LineData(LineCnt).PenColor, jwc)
        Next
        For CircleCnt = 1 To UBound(dataSet.CircleArcData)
            Result.CircleArcData(CircleCnt).PenColor = GetStandardPenColor(header, dataSet.CircleArcData(CircleCnt).PenColor, jwc)
        Next
        For PointCnt = 1 To UBound(dataSet.PointData)
            Result.PointData(PointCnt).PenColor = GetStandardPenColor(header, dataSet.PointData(PointCnt).PenColor, jwc)
        Next
        For TextCnt = 1 To UBound(dataSet.TextData)
            Result.TextData(TextCnt).PenColor = GetStandardPenColor(header, dataSet.TextData(TextCnt).PenColor, jwc)
        Next
        For SunpouCnt = 1 To UBound(dataSet.SunpouData)
            Result.SunpouData(SunpouCnt).PenColor = GetStandardPenColor(header, dataSet.SunpouData(SunpouCnt).PenColor, jwc)
            Result.SunpouData(SunpouCnt).LineMember.PenColor = GetStandardPenColor(header, dataSet.SunpouData(SunpouCnt).LineMember.PenColor, jwc)
            Result.SunpouData(SunpouCnt).TextMember.PenColor = GetStandardPenColor(header, dataSet.SunpouData(SunpouCnt).TextMember.PenColor, jwc)
            Result.SunpouData(SunpouCnt).SenHo1.PenColor = GetStandardPenColor(header, dataSet.SunpouData(SunpouCnt).SenHo1.PenColor, jwc)
            Result.SunpouData(SunpouCnt).SenHo2.PenColor = GetStandardPenColor(header, dataSet.SunpouData(SunpouCnt).SenHo2.PenColor, jwc)
            Result.SunpouData(SunpouCnt).Ten1.PenColor = GetStandardPenColor(header, dataSet.SunpouData(SunpouCnt).Ten1.PenColor, jwc)
            Result.SunpouData(SunpouCnt).Ten2.PenColor = GetStandardPenColor(header, dataSet.SunpouData(SunpouCnt).Ten2.PenColor, jwc)
            Result.SunpouData(SunpouCnt).TenHo1.PenColor = GetStandardPenColor(header, dataSet.SunpouData(SunpouCnt).TenHo1.PenColor, jwc)
            Result.SunpouData(SunpouCnt).TenHo2.PenColor = GetStandardPenColor(header, dataSet.SunpouData(SunpouCnt).TenHo2.PenColor, jwc)
        Next
        For BlockCnt = 1 To UBound(dataSet.BlockData)
            Result.BlockData(BlockCnt).PenColor = GetStandardPenColor(header, dataSet.BlockData(BlockCnt).PenColor, jwc)
        Next
        Return Result
    End Function

    '--------------------------------------------------------------------
    '    Jwwデータの色を標準色に変換
    Public Shared Function ChangeJwwDataStandardColor(ByRef jwwData As JwwDataFile, Optional ByRef jwc As Boolean = False) As JwwDataFile
        ' Recolors the main set, then each ListData entry from index 1, covering both its own
        ' PenColor and its nested DataSetList. The header only supplies colors and is not changed.
        ' ListData is shared with jwwData, so those entries change in place.
        Dim Result As JwwDataFile = jwwData
        Result.DrawData.DataSet = ChangeDataSetStandardColor(jwwData.Header, jwwData.DrawData.DataSet, jwc)
        Dim Cnt As Integer
        For Cnt = 1 To UBound(jwwData.DrawData.ListData)
            Result.DrawData.ListData(Cnt).PenColor = GetStandardPenColor(jwwData.Header, jwwData.DrawData.ListData(Cnt).PenColor, jwc)
            Result.DrawData.ListData(Cnt).DataSetList = ChangeDataSetStandardColor(jwwData.Header, jwwData.DrawData.ListData(Cnt).DataSetList, jwc)
        Next
        Return Result
    End Function

End Class
