' Reads a Jw_cad JWW drawing file in binary, directly into a JwwDataFile. LoadFile calls
' LoadItems, which opens the file and runs three stages in order on the same file number:
' ReadHeaderTop (signature and version), ReadHeaderNext (fixed header fields), and ReadDrawData
' (the drawing objects and the list entries). ReadDataSet decodes each object's tag against
' per-class serial numbers kept in _serialDataSet and _serialCount, which are shared by the main
' set and every list set. Each value goes through a FileGet* wrapper, which also raises Progress
' from the current position and _fileByteCount.
Option Explicit On
Imports System.IO
Imports Belsara.DrawingObjects.DirectJWWConstants

''' <summary>
''' JWWファイルを直接読み込みI/O
''' </summary>
Public Class DirectJWWStream
    ''' <summary>
    ''' 進捗状況が変化した時発生する
    ''' </summary>
    Public Event Progress(sender As Object, e As SdoProgressEventArgs)
    ''' <summary>
    ''' JWWファイルの格納変数
    ''' </summary>
    Protected _loadFileName As String = ""
    ''' <summary>
    ''' JWWファイルタイトル格納変数
    ''' </summary>
    Protected _loadFileTitle As String = ""
    ''' <summary>
    ''' 書き込み/読み込みデータセット格納変数
    ''' </summary>
    Protected _serialDataSet As SerialValueDataSet = New SerialValueDataSet
    ''' <summary>
    ''' シリアルデータカウント
    ''' </summary>
    Protected _serialCount As SerialValueData = New SerialValueData
    ''' <summary>
    ''' JWWデータファイル
    ''' </summary>
    Protected _jwwDataDefine As JwwDataFile = New JwwDataFile
    ''' <summary>
    ''' ファイルのバイト数を格納
    ''' </summary>
    Protected _fileByteCount As Long = 0
    ''' <summary>
    ''' コンストラクタ生成
    ''' </summary>
    Public Sub New()
        ' The name and title start empty. _jwwDataDefine is initialized only here, so every later
        ' LoadFile writes into this same instance.
        _loadFileName = ""
        _loadFileTitle = ""
        _jwwDataDefine.Initialize()
    End Sub
    ''' <summary>
    ''' ロードファイル名
    ''' </summary>
    Public ReadOnly Property LoadFileName As String
        Get
            Return _loadFileName
        End Get
    End Property
    ''' <summary>
    ''' ロードファイルタイトル
    ''' </summary>
    Public ReadOnly Property LoadFileTitle As String
        Get
            Return _loadFileTitle
        End Get
    End Property
    ''' <summary>
    ''' JWW図面の中身データ配列
    ''' </summary>
    Public ReadOnly Property Items As JwwDataFile
        Get
            ' Returns the live instance that LoadFile fills in place. A later load overwrites it,
            ' and a load that fails partway can leave it partly filled.
            Return _jwwDataDefine
        End Get
    End Property

    ''' <summary>
    ''' JWWファイルのロード
    ''' </summary>
    Public Function LoadFile(ByVal fileName As String) As Boolean
        ' Cleared before loading, so a load that returns False or throws leaves both properties
        ' empty instead of naming a previous file.
        _loadFileName = ""
        _loadFileTitle = ""
        Dim result As Boolean = LoadItems(fileName, _jwwDataDefine)

        If result Then
            _loadFileName = fileName
            ' The title is only the name part of the path, for example "plan.jww" for
            ' "C:\work\plan.jww".
            _loadFileTitle = Path.GetFileName(fileName)
        End If

        Return result
    End Function
    ''' <summary>
    ''' JWWファイルをロード
    ''' </summary>
    ''' <param name="fileName">読み込むJWWファイル名</param>
    ''' <param name="jwwDatafile">読み込んだJWWファイルデータ</param>
    Protected Function LoadItems(ByVal fileName As String, ByRef jwwDatafile As JwwDataFile) As Boolean
        Dim result As Boolean = False
        Dim fileNumber As Integer = 0
        ' Progress 0 is raised before the file is opened. Progress 100 is raised only when no
        ' exception escapes.
        RaiseEvent Progress(Me, New SdoProgressEventArgs(0))
        Try
            jwwDatafile.FileName = fileName
            ' This uses the Visual Basic file-number API, so every helper below reads through the
            ' same number and shares one read position.
            fileNumber = FreeFile()
            FileOpen(fileNumber, jwwDatafile.FileName, OpenMode.Binary, OpenAccess.Read)

            ' The length must be stored before the first read, because every FileGet* wrapper
            ' divides by it to compute progress. RemainingBytes and the list-number check also
            ' depend on it.
            _fileByteCount = LOF(fileNumber)
            ' The stages run only while the previous one has returned True. Each stage starts
            ' exactly where the previous one stopped, so the order cannot change.
            result = ReadHeaderTop(fileNumber, jwwDatafile.Header)

            If result Then
                result = ReadHeaderNext(fileNumber, jwwDatafile.Header)

            End If
            If result Then
                result = ReadDrawData(fileNumber, jwwDatafile)
            End If
            ' On a False result the file is still closed normally, and False goes back to LoadFile
            ' without an exception.
            FileClose(fileNumber)
        Catch ex As Exception
            If fileNumber > 0 Then
                FileClose(fileNumber)
            End If
            Dim message As String = "JWWファイルとして読み込めません。" & System.Environment.NewLine & ex.Message & System.Environment.NewLine & System.Environment.NewLine & fileName
            ' The new exception carries the original message and the file name in its text, but
            ' not the original exception object or its type.
            Throw New Exception(message)
        End Try

        RaiseEvent Progress(Me, New SdoProgressEventArgs(100))
        Return result
    End Function

    ''' <summary>
    ''' JWW図面の情報をロード
    ''' </summary>
    Protected Function ReadHeaderTop(ByVal fileNumber As Integer, ByRef header As DirectJWWHeader) As Boolean
        ' The signature is the first 8 bytes. Without it the version is not read here, and
        ' False is returned.
        Dim str As String = Space(8)
        ' FileGetString reads as many characters as the buffer holds, so the Space(8) buffer takes
        ' exactly the 8-byte signature.
        Me.FileGetString(fileNumber, str)
        If str = "JwwData." Then
            Me.FileGetInteger(fileNumber, header.JwDataVersion)
            ' The memo is a length-prefixed string; GetText reads it with the 1-byte prefix, or
            ' the 255 escape to a 2-byte prefix.
            header.strMemo = Me.GetText(fileNumber)
        Else
            Return False
        End If

        ' Only these versions pass: 351 and 420 exactly, or any value of 600 and above. For
        ' example, 400 and 500 are both rejected.
        If header.JwDataVersion = 351 OrElse header.JwDataVersion = 420 OrElse header.JwDataVersion >= 600 Then
            Return True
        End If

        Return False
    End Function
    ''' <summary>
    ''' JWW図面の全体データをロード
    ''' </summary>
    Protected Function ReadHeaderNext(ByVal fileNumber As Integer, ByRef header As DirectJWWHeader) As Boolean
        ' The header has no markers, so every field below must be read in this exact order with
        ' this exact width. One wrong read shifts every later field.
        Dim result As Boolean = True

        ' Any failed read, such as reading past the end of the file, is caught here and turned
        ' into False. The header then stays partly filled.
        Try
            Me.FileGetInteger(fileNumber, header.ZumenSize)
            Me.FileGetInteger(fileNumber, header.WriteGLay)
            Dim i, j As Integer
            ' For each of the 16 groups: four group values, then 16 pairs of layer state and
            ' protect flag, which is 16 × 16 layer entries in all.
            For i = 0 To 16 - 1
                Me.FileGetInteger(fileNumber, header.Glay(i))
                Me.FileGetInteger(fileNumber, header.WriteLay(i))
                Me.FileGetDouble(fileNumber, header.Scale(i))
                Me.FileGetInteger(fileNumber, header.GlayProtect(i))
                For j = 0 To 16 - 1
                    Me.FileGetInteger(fileNumber, header.Lay(i, j))
                    Me.FileGetInteger(fileNumber, header.LayProtect(i, j))
                Next
            Next
            ' Only DummyInt 0 to 13 are read here. Index 14 and index 15 are filled further down,
            ' each at its own place in the sequence.
            For j = 0 To 14 - 1
                Me.FileGetInteger(fileNumber, header.DummyInt(j))
            Next
            Me.FileGetInteger(fileNumber, header.Sunpou1)
            Me.FileGetInteger(fileNumber, header.Sunpou2)
            Me.FileGetInteger(fileNumber, header.Sunpou3)
            Me.FileGetInteger(fileNumber, header.Sunpou4)
            Me.FileGetInteger(fileNumber, header.Sunpou5)
            Me.FileGetInteger(fileNumber, header.DummyInt(14))
            Me.FileGetInteger(fileNumber, header.MaxDrawWid)
            Me.FileGetDouble(fileNumber, header.PrtGentenX)
            Me.FileGetDouble(fileNumber, header.PrtGentenY)
            Me.FileGetDouble(fileNumber, header.PrtBairitsu)
            Me.FileGetInteger(fileNumber, header.PrtSet)
            Me.FileGetInteger(fileNumber, header.MemoriMode)
            Me.FileGetDouble(fileNumber, header.MemoriHyoujiMin)
            Me.FileGetDouble(fileNumber, header.MemoriX)
            Me.FileGetDouble(fileNumber, header.MemoriY)
            Me.FileGetDouble(fileNumber, header.MemoriKijunTenX)
            Me.FileGetDouble(fileNumber, header.MemoriKijunTenY)
            ' The 256 layer names are read group by group, then the 16 group names, each as a
            ' length-prefixed string.
            For i = 0 To 16 - 1
                For j = 0 To 16 - 1
                    header.StrLayName(i, j) = Me.GetText(fileNumber)
                Next
            Next
            For j = 0 To 16 - 1
                header.StrGLayName(j) = Me.GetText(fileNumber)
            Next
            Me.FileGetDouble(fileNumber, header.KageLevel)
            Me.FileGetDouble(fileNumber, header.KageIdo)
            Me.FileGetInteger(fileNumber, header.Kage9_15JiFlg)
            Me.FileGetDouble(fileNumber, header.KabeKageLevel)

            Me.FileGetDouble(fileNumber, header.TenkuuZuLeve)
            Me.FileGetDouble(fileNumber, header.TenkuuZuEnkoR)
            Me.FileGetInteger(fileNumber, header.MMTani3D)
            Me.FileGetDouble(fileNumber, header.Bairitsu)
            Me.FileGetDouble(fileNumber, header.DPGentenX)
            Me.FileGetDouble(fileNumber, header.DPGentenY)
            Me.FileGetDouble(fileNumber, header.HanniBairitsu)
            Me.FileGetDouble(fileNumber, header.DPHanniGentenX)
            Me.FileGetDouble(fileNumber, header.DPHanniGentenY)
            ' The zoom-jump tables use indices 1 to 8, so index 0 of these arrays is never filled
            ' from the file.
            For j = 1 To 8
                Me.FileGetDouble(fileNumber, header.ZoomJumpBairitsu(j))
                Me.FileGetDouble(fileNumber, header.DPZoomJumpGentenX(j))
                Me.FileGetDouble(fileNumber, header.DPZoomJumpGentenY(j))
                Me.FileGetInteger(fileNumber, header.ZoomJumpGLay(j))
            Next
            Me.FileGetDouble(fileNumber, header.DummyDbl(0))
            Me.FileGetDouble(fileNumber, header.DummyDbl(1))
            Me.FileGetDouble(fileNumber, header.DummyDbl(2))
            Me.FileGetInteger(fileNumber, header.DummyInt(15))
            Me.FileGetDouble(fileNumber, header.DummyDbl(3))
            Me.FileGetDouble(fileNumber, header.DummyDbl(4))
            Me.FileGetDouble(fileNumber, header.MojiBGDbl)
            Me.FileGetInteger(fileNumber, header.MojiBGInt)
            For i = 0 To 10 - 1
                Me.FileGetDouble(fileNumber, header.FukusenSuuchi(i))
            Next
            Me.FileGetDouble(fileNumber, header.RyoygawaFukusenTomeDe)
            For i = 0 To 10 - 1
                Me.FileGetInteger(fileNumber, header.PenColor(i))
                Me.FileGetInteger(fileNumber, header.PenWidth(i))
            Next
            For i = 0 To 10 - 1
                Me.FileGetInteger(fileNumber, header.PrtPenColor(i))
                Me.FileGetInteger(fileNumber, header.PrtPenWidth(i))
                Me.FileGetDouble(fileNumber, header.PrtTenHankei(i))
            Next
            ' The line-type tables come in three ranges with different record shapes: 2 to 9 have
            ' four integers, 11 to 15 have five including the random-line widths, and 16 to 19
            ' have four again. Index 10 is not read in any range.
            For i = 2 To 10 - 1
                Me.FileGetInteger(fileNumber, header.LType(i))
                Me.FileGetInteger(fileNumber, header.TokushuSenUintDot(i))
                Me.FileGetInteger(fileNumber, header.TokushuSenPich(i))
                Me.FileGetInteger(fileNumber, header.PrtTokushuSenPich(i))
            Next
            For i = 11 To 16 - 1
                Me.FileGetInteger(fileNumber, header.LType(i))
                Me.FileGetInteger(fileNumber, header.RandSenWide(i))
                Me.FileGetInteger(fileNumber, header.TokushuSenPich(i))
                Me.FileGetInteger(fileNumber, header.PrtRandSenWide(i))
                Me.FileGetInteger(fileNumber, header.PrtTokushuSenPich(i))
            Next
            For i = 16 To 20 - 1
                Me.FileGetInteger(fileNumber, header.LType(i))
                Me.FileGetInteger(fileNumber, header.TokushuSenUintDot(i))
                Me.FileGetInteger(fileNumber, header.TokushuSenPich(i))
                Me.FileGetInteger(fileNumber, header.PrtTokushuSenPich(i))
            Next
            Me.FileGetInteger(fileNumber, header.DrawGamenTen)
            Me.FileGetInteger(fileNumber, header.DrawPrtTen)
            Me.FileGetInteger(fileNumber, header.BitMapFirstDraw)
            Me.FileGetInteger(fileNumber, header.GyakuDraw)
            Me.FileGetInteger(fileNumber, header.GyakuSearch)
            Me.FileGetInteger(fileNumber, header.ColorPrint)
            Me.FileGetInteger(fileNumber, header.LayJunPrint)
            Me.FileGetInteger(fileNumber, header.ColJunPrint)
            Me.FileGetInteger(fileNumber, header.PrtRenzoku)
            Me.FileGetInteger(fileNumber, header.PrtKyoutuuGray)
            Me.FileGetInteger(fileNumber, header.PrtDispOnlyNonDraw)
            Me.FileGetInteger(fileNumber, header.DrawTime)
            Me.FileGetInteger(fileNumber, header.EyeInit)
            Me.FileGetInteger(fileNumber, header.Eye_H_Ichi_1)
            Me.FileGetInteger(fileNumber, header.Eye_H_Ichi_2)
            Me.FileGetInteger(fileNumber, header.Eye_H_Ichi_3)
            Me.FileGetDouble(fileNumber, header.Eye_Z_Ichi_1)
            Me.FileGetDouble(fileNumber, header.Eye_Y_Ichi_1)
            Me.FileGetDouble(fileNumber, header.Eye_Z_Ichi_2)
            Me.FileGetDouble(fileNumber, header.Eye_Y_Ichi_2)
            Me.FileGetDouble(fileNumber, header.Eye_V_Ichi_3)
            Me.FileGetDouble(fileNumber, header.SenNagasaSnpou)
            Me.FileGetDouble(fileNumber, header.BoxSunpouX)
            Me.FileGetDouble(fileNumber, header.BoxSunpouY)
            Me.FileGetDouble(fileNumber, header.EnHankeiSunpou)
            Me.FileGetInteger(fileNumber, header.SolidNinniColor)
            Me.FileGetInteger(fileNumber, header.SolidColor)

            ' These blocks are present only for version 420 and later, so a 351 file goes straight
            ' on to the text settings. PenColor 100 to 356 is 257 entries, and UDColorName is
            ' stored offset to start at 0.
            If header.JwDataVersion >= 420 Then
                For i = 100 To 356
                    Me.FileGetInteger(fileNumber, header.PenColor(i))
                    Me.FileGetInteger(fileNumber, header.PenWidth(i))
                Next
                For i = 100 To 356
                    header.UDColorName(i - 100) = Me.GetText(fileNumber)
                    Me.FileGetInteger(fileNumber, header.PrtPenColor(i))
                    Me.FileGetInteger(fileNumber, header.PrtPenWidth(i))
                    Me.FileGetDouble(fileNumber, header.PrtTenHankei(i))
                Next
                ' Indices 30 to 62 give 33 extra line types. These are followed by 33 user line
                ' types, each with a name, a segment count and pitches 1 to 10.
                For i = 30 To 63 - 1
                    Me.FileGetInteger(fileNumber, header.LType(i))
                    Me.FileGetInteger(fileNumber, header.TokushuSenUintDot(i))
                    Me.FileGetInteger(fileNumber, header.TokushuSenPich(i))
                    Me.FileGetInteger(fileNumber, header.PrtTokushuSenPich(i))
                Next
                For i = 0 To 33 - 1
                    header.UDLTypeName(i) = Me.GetText(fileNumber)
                    Me.FileGetInteger(fileNumber, header.UDLTypeSegment(i))
                    For j = 1 To 11 - 1
                        Me.FileGetDouble(fileNumber, header.UDLTypePitch(i, j))
                    Next
                Next
            End If

            ' The per-size text settings use indices 1 to 10, followed by the current text
            ' defaults.
            For i = 1 To 11 - 1
                Me.FileGetDouble(fileNumber, header.MojiX(i))
                Me.FileGetDouble(fileNumber, header.MojiY(i))
                Me.FileGetDouble(fileNumber, header.MojiD(i))
                Me.FileGetInteger(fileNumber, header.MojiCol(i))
            Next
            Me.FileGetDouble(fileNumber, header.MojiSizeX)
            Me.FileGetDouble(fileNumber, header.MojiSizeY)
            Me.FileGetDouble(fileNumber, header.MojiKankaku)
            Me.FileGetInteger(fileNumber, header.MojiColor)
            Me.FileGetInteger(fileNumber, header.MojiShu)
            Me.FileGetDouble(fileNumber, header.MojiSeiriGyouKan)
            Me.FileGetDouble(fileNumber, header.MojiSeiriSuu)
            Me.FileGetInteger(fileNumber, header.MojiKijunZureOn)
            For i = 0 To 3 - 1
                Me.FileGetDouble(fileNumber, header.MojiKijunZureX(i))
            Next
            For i = 0 To 3 - 1
                Me.FileGetDouble(fileNumber, header.MojiKijunZureY(i))
            Next

        Catch ex As Exception
            result = False
        End Try

        Return result
    End Function

    ''' <summary>
    ''' JWW図面の描画データをロード
    ''' </summary>
    Protected Function ReadDrawData(ByVal fileNumber As Integer, ByRef jwwDataFile As JwwDataFile) As Boolean
        Dim isOk As Boolean = True
        ' Serial numbering restarts for every file. The main set and each list entry's set all
        ' share _serialCount, so they must be read in file order.
        _serialCount.Initialize()
        _serialDataSet.Initialize()

        ' A False result here is kept in isOk, but the list section below is still read.
        isOk = Me.ReadDataSet(fileNumber, jwwDataFile.Header.JwDataVersion, jwwDataFile.DrawData.DataSet)

        Dim sht As Short = 0
        Dim i As Integer = 0
        ' The counts use a short that can grow: 0 to 32767 is taken as it is, -32768 to -2 is read
        ' as unsigned (for example -2 becomes 65534), and -1 means a 4-byte integer count follows.
        FileGetShort(fileNumber, sht)
        Select Case sht
            Case 0 To 32767
                i = sht
            Case -32768 To -2
                i = 65536 + sht
            Case Else
                FileGetInteger(fileNumber, i)
        End Select
        ' The count is rejected when it exceeds the bytes left, so a damaged count cannot size the
        ' arrays below.
        If i < 0 OrElse i > RemainingBytes(fileNumber) Then
            Throw New InvalidDataException("図形リスト数が不正です。")
        End If
        'CDataList
        If i <> 0 Then
            ' The list class takes the current serial number, and later entries must refer back to
            ' that number.
            _serialDataSet.DataList = _serialCount
            _serialCount = CountSerialNumber(_serialCount)
            ' Four bytes are skipped, then the class name is read with a 2-byte length prefix. Any
            ' name other than CDataList ends the read.
            Seek(fileNumber, Seek(fileNumber) + 4)
            Dim cname As String = GetText(fileNumber, 2)
            If cname <> "CDataList" Then
                isOk = False
                ' Exit Function returns the function's default value, so the result is False even
                ' though isOk is not returned.
                Exit Function
            End If

            ' ListData is used from index 1 to i, and index 0 is left unused.
            ReDim jwwDataFile.DrawData.ListData(i)

            For n As Integer = 1 To i
                ' The first entry's class was introduced above. Each later entry starts with a
                ' reference tag: a short, with a 4-byte integer after it when the short is 32767.
                If n <> 1 Then
                    Dim sht1 As Short = 0
                    Dim int1 As Integer = 0
                    FileGetShort(fileNumber, sht1)
                    If sht1 = 32767 Then
                        FileGetInteger(fileNumber, int1)
                    End If
                    ' A tag that does not match the serial recorded for CDataList means the stream
                    ' is out of step, so reading stops with False.
                    If sht1 <> _serialDataSet.DataList.DataSht OrElse
                        ((sht1 = 32767) AndAlso (int1 <> _serialDataSet.DataList.DataInt)) Then
                        isOk = False
                        Exit Function
                    End If
                End If
                FileGetInteger(fileNumber, jwwDataFile.DrawData.ListData(n).GroupNo)
                FileGetByte(fileNumber, jwwDataFile.DrawData.ListData(n).PenStyle)
                FileGetShort(fileNumber, jwwDataFile.DrawData.ListData(n).PenColor)
                FileGetShort(fileNumber, jwwDataFile.DrawData.ListData(n).PenWidth)
                FileGetShort(fileNumber, jwwDataFile.DrawData.ListData(n).Layer)
                FileGetShort(fileNumber, jwwDataFile.DrawData.ListData(n).GLayer)
                FileGetShort(fileNumber, jwwDataFile.DrawData.ListData(n).Flg)
                FileGetInteger(fileNumber, jwwDataFile.DrawData.ListData(n).Number)
                FileGetInteger(fileNumber, jwwDataFile.DrawData.ListData(n).Reffered)
                FileGetInteger(fileNumber, jwwDataFile.DrawData.ListData(n).Time)
                jwwDataFile.DrawData.ListData(n).Name = GetText(fileNumber)
                ' Each list entry owns a nested data set. It is read by the same routine and keeps
                ' advancing the shared serial counter.
                If Not ReadDataSet(fileNumber, jwwDataFile.Header.JwDataVersion, jwwDataFile.DrawData.ListData(n).DataSetList) Then
                    isOk = False
                    Exit Function
                End If

                ' Number is checked against the file size before it is used to size ListIndex, so
                ' a corrupt value cannot request a huge array.
                If jwwDataFile.DrawData.ListData(n).Number < 0 OrElse jwwDataFile.DrawData.ListData(n).Number > _fileByteCount Then
                    Throw New InvalidDataException("図形リスト番号が不正です。")
                End If

                ' ListIndex maps a list Number to its position in ListData, and grows as needed.
                ' For example, with an upper bound of 2 and Number 5, the array grows to 5 and
                ' ListIndex(5) = n.
                If UBound(jwwDataFile.DrawData.ListIndex) < jwwDataFile.DrawData.ListData(n).Number Then
                    ReDim Preserve jwwDataFile.DrawData.ListIndex(jwwDataFile.DrawData.ListData(n).Number)
                End If
                jwwDataFile.DrawData.ListIndex(jwwDataFile.DrawData.ListData(n).Number) = n
            Next
        End If
        Return isOk
    End Function

    ''' <summary>
    ''' JWW図面の図形データをロード
    ''' </summary>
    Protected Function ReadDataSet(ByVal fileNumber As Integer, ByVal version As Integer, ByRef dataSet As DataSet) As Boolean

        Dim isOk As Boolean = True
        Dim lineCount As Integer
        Dim circleArcCount As Integer
        Dim pointCount As Integer
        Dim textCount As Integer
        Dim sunpouCount As Integer
        Dim solidCount As Integer
        Dim blockCount As Integer
        Dim drawSo As Integer
        Dim i As Integer
        Dim sht As Short = 0
        ' The record count uses the same short, unsigned, or -1-then-integer encoding as the list
        ' count in ReadDrawData.
        Me.FileGetShort(fileNumber, sht)
        Select Case sht
            Case 0 To 32767
                drawSo = sht
            Case -32768 To -2
                drawSo = 65536 + sht
            Case Else
                FileGetInteger(fileNumber, drawSo)
        End Select
        ' Every record needs at least its 2-byte tag, so the count can be at most half the bytes
        ' left. For example, 10 bytes left allows up to 5 records.
        If drawSo < 0 OrElse drawSo > RemainingBytes(fileNumber) \ 2 Then
            Throw New InvalidDataException("図形データ数が不正です。")
        End If
        dataSet.Initialize(drawSo)
        ' The counter moves on once before any record. This keeps the class serials recorded below
        ' in step with the reference tags in the stream; without it, every later tag would fail to
        ' match.
        _serialCount = CountSerialNumber(_serialCount)
        ReDim Preserve dataSet.DrawOrder(drawSo)
        For i = 1 To drawSo
            Dim serialValue As SerialValueData = New SerialValueData
            ' The tag is -1 for a class seen for the first time, 32767 when a 4-byte reference
            ' follows, and otherwise a short reference to a known class serial.
            FileGetShort(fileNumber, serialValue.DataSht)
            ' DataInt keeps this fixed value unless the tag is 32767. SelectDataType compares
            ' DataInt only in that case.
            serialValue.DataInt = &H80007FFE
            Select Case serialValue.DataSht
                Case -1
                    ' Two bytes are skipped before the class name, which GetDataType then reads
                    ' with its 2-byte length.
                    Seek(fileNumber, Seek(fileNumber) + 2)
                    ' The first time a class appears, the current counter value is recorded as
                    ' that class's serial. Later records refer to the class by that number. An
                    ' unknown class name stops the loop with False.
                    Select Case GetDataType(fileNumber)
                        Case "CDataSen"
                            _serialDataSet.Line = _serialCount
                        Case "CDataEnko"
                            _serialDataSet.CircleArc = _serialCount
                        Case "CDataTen"
                            _serialDataSet.Point = _serialCount
                        Case "CDataMoji"
                            _serialDataSet.Text = _serialCount
                        Case "CDataSunpou"
                            _serialDataSet.Sunpou = _serialCount
                        Case "CDataSolid"
                            _serialDataSet.Solid = _serialCount
                        Case "CDataBlock"
                            _serialDataSet.Block = _serialCount
                        Case Else
                            isOk = False
                            Exit For
                    End Select
                    ' The record that introduced the class is itself of that class, so it takes
                    ' the recorded serial, and the counter moves on for the class entry.
                    serialValue = _serialCount
                    _serialCount = CountSerialNumber(_serialCount)

                Case 32767
                    FileGetInteger(fileNumber, serialValue.DataInt)
            End Select

            ' SelectDataType returns 1 to 7, or 0 when no recorded class matches. A 0 falls to
            ' Case Else and ends the loop.
            dataSet.DrawOrder(i).DataType = SelectDataType(serialValue)
            Select Case dataSet.DrawOrder(i).DataType
                ' Each type keeps its own count starting at 1. DrawOrder(i) records the type and
                ' the index within that type, so the file order can be rebuilt. For example, line,
                ' arc, line gives DrawOrder (1,1), (2,1), (1,2).
                Case 1 'cDataSen.Archives
                    lineCount += 1
                    dataSet.LineData(lineCount) = ReadLineData(fileNumber)
                    dataSet.DrawOrder(i).DataTypeOrder = lineCount
                Case 2 'cDataEnko.ArchiveData
                    circleArcCount += 1
                    dataSet.CircleArcData(circleArcCount) = ReadCircleArcData(fileNumber)
                    dataSet.DrawOrder(i).DataTypeOrder = circleArcCount
                Case 3 'cDataTen.ArchiveData
                    pointCount += 1
                    dataSet.PointData(pointCount) = ReadPointData(fileNumber)
                    dataSet.DrawOrder(i).DataTypeOrder = pointCount
                Case 4 'cDataMoji.ArchiveData
                    textCount += 1
                    dataSet.TextData(textCount) = ReadTextData(fileNumber)
                    dataSet.DrawOrder(i).DataTypeOrder = textCount
                Case 5 'cDataSunpou.ArchiveData
                    sunpouCount += 1
                    dataSet.SunpouData(sunpouCount) = ReadSunpouData(fileNumber, version)
                    dataSet.DrawOrder(i).DataTypeOrder = sunpouCount
                Case 6 'cDataSolid.ArchiveData
                    solidCount += 1
                    dataSet.SolidData(solidCount) = ReadSolidData(fileNumber)
                    dataSet.DrawOrder(i).DataTypeOrder = solidCount
                Case 7 'cDataBlock.ArchiveData
                    blockCount += 1
                    dataSet.BlockData(blockCount) = ReadBlockData(fileNumber)
                    dataSet.DrawOrder(i).DataTypeOrder = blockCount
                Case Else
                    isOk = False
                    Exit For
            End Select

            ' Every record moves the counter on. A record that introduces a new class therefore
            ' moves it twice: once for the class and once for the object.
            _serialCount = CountSerialNumber(_serialCount)

        Next
        ' The counts are stored even after an early Exit For, and they cover only the records
        ' actually read.
        dataSet.LineDataCount = lineCount
        dataSet.CircleArcDataCount = circleArcCount
        dataSet.PointDataCount = pointCount
        dataSet.TextDataCount = textCount
        dataSet.SunpouDataCount = sunpouCount
        dataSet.SolidDataCount = solidCount
        dataSet.BlockDataCount = blockCount
        Return isOk
    End Function

    ''' <summary>
    ''' データタイプ取得
    ''' </summary>
    Protected Function GetDataType(ByVal fileNumber As Integer) As String
        Dim result As String
        Dim sht As Short = 0
        ' A 2-byte length comes first, then that many characters of class name. Unlike GetText,
        ' there is no 1-byte form here.
        FileGetShort(fileNumber, sht)

        result = Space(sht)
        FileGetString(fileNumber, result)
        Return result
    End Function
    ''' <summary>
    ''' データタイプを識別
    ''' </summary>
    Protected Function SelectDataType(ByVal serialValueData As SerialValueData) As Integer
        Dim result As Integer = 0

        ' &H7FFF is 32767, the tag that carries a 4-byte reference in DataInt. Every other tag is
        ' matched on its short value.
        If serialValueData.DataSht <> &H7FFF Then
            Select Case serialValueData.DataSht
                ' The cases are checked in order and the first match wins. A class that has not
                ' appeared yet keeps whatever value Initialize gave it.
                Case _serialDataSet.Line.DataSht
                    result = 1
                Case _serialDataSet.CircleArc.DataSht
                    result = 2
                Case _serialDataSet.Point.DataSht
                    result = 3
                Case _serialDataSet.Text.DataSht
                    result = 4
                Case _serialDataSet.Sunpou.DataSht
                    result = 5
                Case _serialDataSet.Solid.DataSht
                    result = 6
                Case _serialDataSet.Block.DataSht
                    result = 7
                Case Else
                    result = 0
            End Select
        Else
            Select Case serialValueData.DataInt
                Case _serialDataSet.Line.DataInt
                    result = 1
                Case _serialDataSet.CircleArc.DataInt
                    result = 2
                Case _serialDataSet.Point.DataInt
                    result = 3
                Case _serialDataSet.Text.DataInt
                    result = 4
                Case _serialDataSet.Sunpou.DataInt
                    result = 5
                Case _serialDataSet.Solid.DataInt
                    result = 6
                Case _serialDataSet.Block.DataInt
                    result = 7
                Case Else
                    result = 0
            End Select
        End If

        Return result
    End Function
    ''' <summary>
    ''' 線データを取得
    ''' </summary>
    Protected Function ReadLineData(ByVal fileNumber As Integer) As LineData
        Dim result As LineData = New LineData
        ' All seven object readers start with the same 15-byte prefix: a 4-byte group, a 1-byte
        ' pen style, then five shorts for color, width, layer, group layer and flag.
        FileGetInteger(fileNumber, result.GroupNo)
        FileGetByte(fileNumber, result.PenStyle)
        FileGetShort(fileNumber, result.PenColor)
        FileGetShort(fileNumber, result.PenWidth)
        FileGetShort(fileNumber, result.Layer)
        FileGetShort(fileNumber, result.GLayer)
        FileGetShort(fileNumber, result.Flg)
        ' A line is two points, read as start X, start Y, end X, end Y.
        FileGetDouble(fileNumber, result.StartX)
        FileGetDouble(fileNumber, result.StartY)
        FileGetDouble(fileNumber, result.EndX)
        FileGetDouble(fileNumber, result.EndY)
        Return result
    End Function
    ''' <summary>
    ''' 円・弧データを取得
    ''' </summary>
    Protected Function ReadCircleArcData(ByVal fileNumber As Integer) As CircleArcData
        Dim result As CircleArcData = New CircleArcData
        FileGetInteger(fileNumber, result.GroupNo)
        FileGetByte(fileNumber, result.PenStyle)
        FileGetShort(fileNumber, result.PenColor)
        FileGetShort(fileNumber, result.PenWidth)
        FileGetShort(fileNumber, result.Layer)
        FileGetShort(fileNumber, result.GLayer)
        FileGetShort(fileNumber, result.Flg)
        FileGetDouble(fileNumber, result.StartX)
        FileGetDouble(fileNumber, result.StartY)
        ' After the centre come the radius, start angle, arc angle, tilt angle and flatness ratio,
        ' then an integer full-circle flag.
        FileGetDouble(fileNumber, result.Hankei)
        FileGetDouble(fileNumber, result.KaishiKaku)
        FileGetDouble(fileNumber, result.EnkoKaku)
        FileGetDouble(fileNumber, result.KatamukiKaku)
        FileGetDouble(fileNumber, result.Henpeiritsu)
        FileGetInteger(fileNumber, result.ZenEnFlg)
        Return result
    End Function
    ''' <summary>
    ''' 点データを取得
    ''' </summary>
    Protected Function ReadPointData(ByVal fileNumber As Integer) As PointData
        Dim result As PointData
        result = New PointData
        FileGetInteger(fileNumber, result.GroupNo)
        FileGetByte(fileNumber, result.PenStyle)
        FileGetShort(fileNumber, result.PenColor)
        FileGetShort(fileNumber, result.PenWidth)
        FileGetShort(fileNumber, result.Layer)
        FileGetShort(fileNumber, result.GLayer)
        FileGetShort(fileNumber, result.Flg)
        FileGetDouble(fileNumber, result.StartX)
        FileGetDouble(fileNumber, result.StartY)
        FileGetInteger(fileNumber, result.Kariten)
        ' A pen style of 100 adds three more fields (code, rotation angle and scale). For any
        ' other style the next record starts right after Kariten.
        If result.PenStyle = 100 Then
            FileGetInteger(fileNumber, result.Code)
            FileGetDouble(fileNumber, result.KaitenKaku)
            FileGetDouble(fileNumber, result.Bairitsu)
        End If
        Return result
    End Function
    ''' <summary>
    ''' 文字データを取得
    ''' </summary>
    Protected Function ReadTextData(ByVal fileNumber As Integer) As TextData
        Dim result As TextData = New TextData
        FileGetInteger(fileNumber, result.GroupNo)
        FileGetByte(fileNumber, result.PenStyle)
        FileGetShort(fileNumber, result.PenColor)
        FileGetShort(fileNumber, result.PenWidth)
        FileGetShort(fileNumber, result.Layer)
        FileGetShort(fileNumber, result.GLayer)
        FileGetShort(fileNumber, result.Flg)
        FileGetDouble(fileNumber, result.StartX)
        FileGetDouble(fileNumber, result.StartY)
        FileGetDouble(fileNumber, result.EndX)
        FileGetDouble(fileNumber, result.EndY)
        ' After the two points come the text kind, size X and Y, spacing and angle, then two
        ' length-prefixed strings for font name and text.
        FileGetInteger(fileNumber, result.MojiShu)
        FileGetDouble(fileNumber, result.SizeX)
        FileGetDouble(fileNumber, result.SizeY)
        FileGetDouble(fileNumber, result.Kankaku)
        FileGetDouble(fileNumber, result.Kakudo)
        result.FontName = Me.GetText(fileNumber)
        result.Text = Me.GetText(fileNumber)
        Return result
    End Function
    ''' <summary>
    ''' 寸法データを取得
    ''' </summary>
    Protected Function ReadSunpouData(ByVal fileNumber As Integer, ByRef version As Integer) As SunpouData
        Dim result As SunpouData = New SunpouData
        FileGetInteger(fileNumber, result.GroupNo)
        FileGetByte(fileNumber, result.PenStyle)
        FileGetShort(fileNumber, result.PenColor)
        FileGetShort(fileNumber, result.PenWidth)
        FileGetShort(fileNumber, result.Layer)
        FileGetShort(fileNumber, result.GLayer)
        FileGetShort(fileNumber, result.Flg)

        ' The dimension's line and text are read inline, each with its own 15-byte prefix. They
        ' have no tag and do not advance the serial counter.
        result.LineMember = Me.ReadLineData(fileNumber)
        result.TextMember = Me.ReadTextData(fileNumber)

        ' Version 420 and later add a mode short, two auxiliary lines and four points. Earlier
        ' files end the record after the text.
        If version >= 420 Then
            FileGetShort(fileNumber, result.SxfMode)
            result.SenHo1 = Me.ReadLineData(fileNumber)
            result.SenHo2 = Me.ReadLineData(fileNumber)
            result.Ten1 = Me.ReadPointData(fileNumber)
            result.Ten2 = Me.ReadPointData(fileNumber)
            result.TenHo1 = Me.ReadPointData(fileNumber)
            result.TenHo2 = Me.ReadPointData(fileNumber)
        End If

        Return result
    End Function
    ''' <summary>
    ''' ソリッドデータを取得
    ''' </summary>
    Protected Function ReadSolidData(ByVal fileNumber As Integer) As SolidData
        Dim result As SolidData = New SolidData
        FileGetInteger(fileNumber, result.GroupNo)
        FileGetByte(fileNumber, result.PenStyle)
        FileGetShort(fileNumber, result.PenColor)
        FileGetShort(fileNumber, result.PenWidth)
        FileGetShort(fileNumber, result.Layer)
        FileGetShort(fileNumber, result.GLayer)
        FileGetShort(fileNumber, result.Flg)
        FileGetDouble(fileNumber, result.StartX)
        FileGetDouble(fileNumber, result.StartY)
        FileGetDouble(fileNumber, result.EndX)
        FileGetDouble(fileNumber, result.EndY)
        FileGetDouble(fileNumber, result.X2)
        FileGetDouble(fileNumber, result.Y2)
        FileGetDouble(fileNumber, result.X3)
        FileGetDouble(fileNumber, result.Y3)
        ' The paint color field is present only when PenColor is 10. Reading it in other cases
        ' would shift the rest of the stream.
        If result.PenColor = 10 Then
            FileGetInteger(fileNumber, result.PaintColor)
        End If
        Return result
    End Function
    ''' <summary>
    ''' ブロックデータを取得
    ''' </summary>
    Protected Function ReadBlockData(ByVal fileNumber As Integer) As BlockData
        Dim result As BlockData = New BlockData
        FileGetInteger(fileNumber, result.GroupNo)
        FileGetByte(fileNumber, result.PenStyle)
        FileGetShort(fileNumber, result.PenColor)
        FileGetShort(fileNumber, result.PenWidth)
        FileGetShort(fileNumber, result.Layer)
        FileGetShort(fileNumber, result.GLayer)
        FileGetShort(fileNumber, result.Flg)
        ' After the base point come the scales, rotation, and the number of the list entry this
        ' block uses.
        FileGetDouble(fileNumber, result.BaseX)
        FileGetDouble(fileNumber, result.BaseY)
        FileGetDouble(fileNumber, result.ScaleX)
        FileGetDouble(fileNumber, result.ScaleY)
        FileGetDouble(fileNumber, result.Rotation)
        FileGetInteger(fileNumber, result.DataListNumber)
        Return result
    End Function

    ''' <summary>
    ''' テキストデータを取得
    ''' </summary>
    Protected Function GetText(ByVal fileNumber As Integer, Optional ByRef varType As Short = 0) As String
        Dim result As String
        Dim sht As Short = 0
        ' With varType 2 the length is always a 2-byte short. Otherwise a 1-byte length is read,
        ' and 255 means a 2-byte length follows. For example, 05 gives 5 characters, and FF then
        ' 300 gives 300.
        If varType = 2 Then
            Me.FileGetShort(fileNumber, sht)
        Else
            Dim bytData As Byte = &H0
            Me.FileGetByte(fileNumber, bytData)
            sht = bytData
            If sht = 255 Then
                Me.FileGetShort(fileNumber, sht)
            End If
        End If

        ' The buffer is filled with spaces to the length, because FileGetString reads as many
        ' characters as the buffer holds. A length of 0 reads nothing and yields "".
        result = Space(sht)
        Me.FileGetString(fileNumber, result)
        If result Is Nothing Then
            result = ""
        End If
        Return result
    End Function

    ''' <summary>
    ''' ファイルの残りバイト数を取得
    ''' </summary>
    Private Function RemainingBytes(ByVal fileNumber As Integer) As Long
        ' Seek gives the 1-based position of the next byte, so 1 is added back. For example, in a
        ' 100-byte file this gives 100 at position 1 and 0 at position 101.
        Return _fileByteCount - Seek(fileNumber) + 1
    End Function

    ''' <summary>
    ''' 進捗状況変化でイベントを発生
    ''' </summary>
    Protected Sub SetProgressValue(ByVal fileNumber As Integer)
        ' Loc is the position reached, as a percentage of the file length. For example, 250 of
        ' 1000 bytes gives 25. This is called after every primitive read, so Progress is raised
        ' very often.
        Dim value As Integer = Convert.ToInt64(Loc(fileNumber) / _fileByteCount * 100)
        RaiseEvent Progress(Me, New SdoProgressEventArgs(value))
    End Sub

    ''' <summary>
    ''' 文字列をすべて取り込む
    ''' </summary>
    Protected Sub FileGetString(ByVal fileNumber As Integer, ByRef getString As String)
        ' Record number -1 reads from the current position. The buffer's existing length decides
        ' how many characters are taken.
        FileGet(fileNumber, getString, -1, False)
        Call SetProgressValue(fileNumber)
    End Sub

    ''' <summary>
    ''' 整数値を取り込む
    ''' </summary>
    Protected Sub FileGetInteger(ByVal fileNumber As Integer, ByRef getInteger As Integer)
        ' Reads a 4-byte integer at the current position, then reports progress.
        FileGet(fileNumber, getInteger)
        Call SetProgressValue(fileNumber)
    End Sub

    ''' <summary>
    ''' 1バイトを取り込む
    ''' </summary>
    Protected Sub FileGetByte(ByVal fileNumber As Integer, ByRef getByte As Byte)
        ' Reads one byte at the current position, then reports progress.
        FileGet(fileNumber, getByte)
        Call SetProgressValue(fileNumber)
    End Sub

    ''' <summary>
    ''' ショート値を取り込む
    ''' </summary>
    Protected Sub FileGetShort(ByVal fileNumber As Integer, ByRef getShort As Short)
        ' Reads a 2-byte short at the current position, then reports progress.
        FileGet(fileNumber, getShort)
        Call SetProgressValue(fileNumber)
    End Sub

    ''' <summary>
    ''' 浮動小数点数を取得
    ''' </summary>
    Protected Sub FileGetDouble(ByVal fileNumber As Integer, ByRef getDouble As Double)
        ' Reads an 8-byte double at the current position, then reports progress.
        FileGet(fileNumber, getDouble)
        Call SetProgressValue(fileNumber)
    End Sub
End Class
