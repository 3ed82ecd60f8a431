' Reads and writes DXF text files as a flat list of named items, each holding group-code/value
' pairs, and keeps a 256-entry index-to-RGB color palette. LoadFile and SaveFile record the chosen
' encoding in a shared field and then hand off to LoadItems or SaveItems, which walk the file two
' lines at a time. Both raise Progress as a whole percentage from 0 to 100. On failure they close
' their stream and rethrow with the file name appended. GetColor and GetNearColorIndex convert
' between palette indexes and colors using the table built once in the constructor.
Imports System.Text

''' <summary>
''' DXFStreamクラス
''' </summary>
''' <remarks></remarks>
Public Class DirectDXFStream

#Region " イベント関連定義 "

  ''' <summary>
  ''' Raised with a percentage: 0 at the start, whenever the whole-number percentage changes, and
  ''' 100 after a successful load or save; it is not raised with 100 when an exception escapes.
  ''' </summary>
  Public Event Progress(ByVal sender As Object, ByVal e As SdoProgressEventArgs)

#End Region

#Region " フィールド宣言 "

  '内部変数
  Protected _shiftJisEncoding As Encoding = Encoding.GetEncoding("SHIFT-JIS")
  ''' <summary>
  ''' Encoding used by the current LoadItems or SaveItems call; the public LoadFile and SaveFile
  ''' overloads must set it before delegating, because the internal routines read only this field.
  ''' </summary>
  Protected _activeEncoding As Encoding = Nothing
  ''' <summary>
  ''' Set only after a load succeeds; cleared at the start of every load, so a failed load leaves it
  ''' empty rather than holding the previous file.
  ''' </summary>
  Protected _loadFileName As String = ""
  Protected _loadFileTitle As String = ""
  ''' <summary>
  ''' Filled once by the constructor and read by GetColor and GetNearColorIndex; entry i is the
  ''' color for DXF color index i.
  ''' </summary>
  Protected _colorPalette(0 To (256 - 1)) As Color      'カラーパレットは 0～255 を表す
  ''' <summary>
  ''' Owned by this stream: created in the constructor with this instance passed in, cleared before
  ''' each load, and disposed and set to Nothing by Dispose, after which Items returns Nothing.
  ''' </summary>
  Protected _items As DirectDXFStreamItems = Nothing

#End Region

#Region " コンストラクタ・デストラクタ "

  ''' <summary>
  ''' Builds the empty item list and the palette; no file is touched until LoadFile is called.
  ''' </summary>
  Public Sub New()
    Dim i As Integer

    ' =================================================================================
    ' Step.1   DXF 構造体を初期化
    ' =================================================================================
    _items = New DirectDXFStreamItems(Me)
    _loadFileName = ""
    _loadFileTitle = ""

    ' =================================================================================
    ' Step.2   カラーパレットの設定
    ' =================================================================================
    Dim palette(0 To (256 - 1)) As Integer            'カラーパレット（0-255）
    ' Each entry is written as a hex integer in BBGGRR order, blue in the high byte and red in the
    ' low byte, which Step 3 takes apart; the trailing comments give the same color as R G B.
    palette(0) = &H0                                  'Black
    palette(1) = &HFF                                 'Red
    palette(2) = &HFFFF                               'Yellow
    palette(3) = &HFF00                               'Green
    palette(4) = &HFFFF00                             'Cyan
    palette(5) = &HFF0000                             'Blue
    palette(6) = &HFF00FF                             'Magenta
    palette(7) = &HFFFFFF                             'White
    palette(8) = &H808080                             'ダークグレー
    palette(9) = &HC0C0C0                             'ライトグレー
    palette(10) = &HFF                                'RGB 255   0   0
    palette(11) = &H7F7FFF                            'RGB 255 127 127
    palette(12) = &HA5                                'RGB 165   0   0
    palette(13) = &H5252A5                            'RGB 165  82  82
    palette(14) = &H7F                                'RGB 127   0   0
    palette(15) = &H3F3F7F                            'RGB 127  63  63
    palette(16) = &H4C                                'RGB  76   0   0
    palette(17) = &H26264C                            'RGB  76  38  38
    palette(18) = &H26                                'RGB  38   0   0
    palette(19) = &H131326                            'RGB  38  19  19
    palette(20) = &H3FFF                              'RGB 255  63   0
    palette(21) = &H7F9FFF                            'RGB 255 159 127
    palette(22) = &H29A5                              'RGB 165  41   0
    palette(23) = &H5267A5                            'RGB 165 103  82
    palette(24) = &H1F7F                              'RGB 127  31   0
    palette(25) = &H3F4F7F                            'RGB 127  79  63
    palette(26) = &H134C                              'RGB  76  19   0
    palette(27) = &H262F4C                            'RGB  76  47  38
    palette(28) = &H926                               'RGB  38   9   0
    palette(29) = &H131726                            'RGB  38  23  19
    palette(30) = &H7FFF                              'RGB 255 127   0
    palette(31) = &H7FBFFF                            'RGB 255 191 127
    palette(32) = &H52A5                              'RGB 165  82   0
    palette(33) = &H527CA5                            'RGB 165 124  82
    palette(34) = &H3F7F                              'RGB 127  63   0
    palette(35) = &H3F5F7F                            'RGB 127  95  63
    palette(36) = &H264C                              'RGB  76  38   0
    palette(37) = &H26394C                            'RGB  76  57  38
    palette(38) = &H1326                              'RGB  38  19   0
    palette(39) = &H131C26                            'RGB  38  28  19
    palette(40) = &HBFFF                              'RGB 255 191   0
    palette(41) = &H7FDFFF                            'RGB 255 223 127
    palette(42) = &H7CA5                              'RGB 165 124   0
    palette(43) = &H5291A5                            'RGB 165 145  82
    palette(44) = &H5F7F                              'RGB 127  95   0
    palette(45) = &H3F6F7F                            'RGB 127 111  63
    palette(46) = &H394C                              'RGB  76  57   0
    palette(47) = &H26424C                            'RGB  76  66  38
    palette(48) = &H1C26                              'RGB  38  28   0
    palette(49) = &H132126                            'RGB  38  33  19
    palette(50) = &HFFFF                              'RGB 255 255   0
    palette(51) = &H7FFFFF                            'RGB 255 255 127
    palette(52) = &HA5A5                              'RGB 165 165   0
    palette(53) = &H52A5A5                            'RGB 165 165  82
    palette(54) = &H7F7F                              'RGB 127 127   0
    palette(55) = &H3F7F7F                            'RGB 127 127  63
    palette(56) = &H4C4C                              'RGB  76  76   0
    palette(57) = &H264C4C                            'RGB  76  76  38
    palette(58) = &H2626                              'RGB  38  38   0
    palette(59) = &H132626                            'RGB  38  38  19
    palette(60) = &HFFBF                              'RGB 191 255   0
    palette(61) = &H7FFFDF                            'RGB 223 255 127
    palette(62) = &HA57C                              'RGB 124 165   0
    palette(63) = &H52A591                            'RGB 145 165  82
    palette(64) = &H7F5F                              'RGB  95 127   0
    palette(65) = &H3F7F6F                            'RGB 111 127  63
    palette(66) = &H4C39                              'RGB  57  76   0
    palette(67) = &H264C42                            'RGB  66  76  38
    palette(68) = &H261C                              'RGB  28  38   0
    palette(69) = &H132621                            'RGB  33  38  19
    palette(70) = &HFF7F                              'RGB 127 255   0
    palette(71) = &H7FFFBF                            'RGB 191 255 127
    palette(72) = &HA552                              'RGB  82 165   0
    palette(73) = &H52A57C                            'RGB 124 165  82
    palette(74) = &H7F3F                              'RGB  63 127   0
    palette(75) = &H3F7F5F                            'RGB  95 127  63
    palette(76) = &H4C26                              'RGB  38  76   0
    palette(77) = &H264C39                            'RGB  57  76  38
    palette(78) = &H2613                              'RGB  19  38   0
    palette(79) = &H13261C                            'RGB  28  38  19
    palette(80) = &HFF3F                              'RGB  63 255   0
    palette(81) = &H7FFF9F                            'RGB 159 255 127
    palette(82) = &HA529                              'RGB  41 165   0
    palette(83) = &H52A567                            'RGB 103 165  82
    palette(84) = &H7F1F                              'RGB  31 127   0
    palette(85) = &H3F7F4F                            'RGB  79 127  63
    palette(86) = &H4C13                              'RGB  19  76   0
    palette(87) = &H264C2F                            'RGB  47  76  38
    palette(88) = &H2609                              'RGB   9  38   0
    palette(89) = &H132617                            'RGB  23  38  19
    palette(90) = &HFF00                              'RGB   0 255   0
    palette(91) = &H7FFF7F                            'RGB 127 255 127
    palette(92) = &HA500                              'RGB   0 165   0
    palette(93) = &H52A552                            'RGB  82 165  82
    palette(94) = &H7F00                              'RGB   0 127   0
    palette(95) = &H3F7F3F                            'RGB  63 127  63
    palette(96) = &H4C00                              'RGB   0  76   0
    palette(97) = &H264C26                            'RGB  38  76  38
    palette(98) = &H2600                              'RGB   0  38   0
    palette(99) = &H132613                            'RGB  19  38  19
    palette(100) = &H3FFF00                           'RGB   0 255  63
    palette(101) = &H9FFF7F                           'RGB 127 255 159
    palette(102) = &H29A500                           'RGB   0 165  41
    palette(103) = &H67A552                           'RGB  82 165 103
    palette(104) = &H1F7F00                           'RGB   0 127  31
    palette(105) = &H4F7F3F                           'RGB  63 127  79
    palette(106) = &H134C00                           'RGB   0  76  19
    palette(107) = &H2F4C26                           'RGB  38  76  47
    palette(108) = &H92600                            'RGB   0  38   9
    palette(109) = &H172613                           'RGB  19  38  23
    palette(110) = &H7FFF00                           'RGB   0 255 127
    palette(111) = &HBFFF7F                           'RGB 127 255 191
    palette(112) = &H52A500                           'RGB   0 165  82
    palette(113) = &H7CA552                           'RGB  82 165 124
    palette(114) = &H3F7F00                           'RGB   0 127  63
    palette(115) = &H5F7F3F                           'RGB  63 127  95
    palette(116) = &H264C00                           'RGB   0  76  38
    palette(117) = &H394C26                           'RGB  38  76  57
    palette(118) = &H132600                           'RGB   0  38  19
    palette(119) = &H1C2613                           'RGB  19  38  28
    palette(120) = &HBFFF00                           'RGB   0 255 191
    palette(121) = &HDFFF7F                           'RGB 127 255 223
    palette(122) = &H7CA500                           'RGB   0 165 124
    palette(123) = &H91A552                           'RGB  82 165 145
    palette(124) = &H5F7F00                           'RGB   0 127  95
    palette(125) = &H6F7F3F                           'RGB  63 127 111
    palette(126) = &H394C00                           'RGB   0  76  57
    palette(127) = &H424C26                           'RGB  38  76  66
    palette(128) = &H1C2600                           'RGB   0  38  28
    palette(129) = &H212613                           'RGB  19  38  33
    palette(130) = &HFFFF00                           'RGB   0 255 255
    palette(131) = &HFFFF7F                           'RGB 127 255 255
    palette(132) = &HA5A500                           'RGB   0 165 165
    palette(133) = &HA5A552                           'RGB  82 165 165
    palette(134) = &H7F7F00                           'RGB   0 127 127
    palette(135) = &H7F7F3F                           'RGB  63 127 127
    palette(136) = &H4C4C00                           'RGB   0  76  76
    palette(137) = &H4C4C26                           'RGB  38  76  76
    palette(138) = &H262600                           'RGB   0  38  38
    palette(139) = &H262613                           'RGB  19  38  38
    palette(140) = &HFFBF00                           'RGB   0 191 255
    palette(141) = &HFFDF7F                           'RGB 127 223 255
    palette(142) = &HA57C00                           'RGB   0 124 165
    palette(143) = &HA59152                           'RGB  82 145 165
    palette(144) = &H7F5F00                           'RGB   0  95 127
    palette(145) = &H7F6F3F                           'RGB  63 111 127
    palette(146) = &H4C3900                           'RGB   0  57  76
    palette(147) = &H4C4226                           'RGB  38  66  76
    palette(148) = &H261C00                           'RGB   0  28  38
    palette(149) = &H262113                           'RGB  19  33  38
    palette(150) = &HFF7F00                           'RGB   0 127 255
    palette(151) = &HFFBF7F                           'RGB 127 191 255
    palette(152) = &HA55200                           'RGB   0  82 165
    palette(153) = &HA57C52                           'RGB  82 124 165
    palette(154) = &H7F3F00                           'RGB   0  63 127
    palette(155) = &H7F5F3F                           'RGB  63  95 127
    palette(156) = &H4C2600                           'RGB   0  38  76
    palette(157) = &H4C3926                           'RGB  38  57  76
    palette(158) = &H261300                           'RGB   0  19  38
    palette(159) = &H261C13                           'RGB  19  28  38
    palette(160) = &HFF3F00                           'RGB   0  63 255
    palette(161) = &HFF9F7F                           'RGB 127 159 255
    palette(162) = &HA52900                           'RGB   0  41 165
    palette(163) = &HA56752                           'RGB  82 103 165
    palette(164) = &H7F1F00                           'RGB   0  31 127
    palette(165) = &H7F4F3F                           'RGB  63  79 127
    palette(166) = &H4C1300                           'RGB   0  19  76
    palette(167) = &H4C2F26                           'RGB  38  47  76
    palette(168) = &H260900                           'RGB   0   9  38
    palette(169) = &H261713                           'RGB  19  23  38
    palette(170) = &HFF0000                           'RGB   0   0 255
    palette(171) = &HFF7F7F                           'RGB 127 127 255
    palette(172) = &HA50000                           'RGB   0   0 165
    palette(173) = &HA55252                           'RGB  82  82 165
    palette(174) = &H7F0000                           'RGB   0   0 127
    palette(175) = &H7F3F3F                           'RGB  63  63 127
    palette(176) = &H4C0000                           'RGB   0   0  76
    palette(177) = &H4C2626                           'RGB  38  38  76
    palette(178) = &H260000                           'RGB   0   0  38
    palette(179) = &H261313                           'RGB  19  19  38
    palette(180) = &HFF003F                           'RGB  63   0 255
    palette(181) = &HFF7F9F                           'RGB 159 127 255
    palette(182) = &HA50029                           'RGB  41   0 165
    palette(183) = &HA55267                           'RGB 103  82 165
    palette(184) = &H7F001F                           'RGB  31   0 127
    palette(185) = &H7F3F4F                           'RGB  79  63 127
    palette(186) = &H4C0013                           'RGB  19   0  76
    palette(187) = &H4C262F                           'RGB  47  38  76
    palette(188) = &H260009                           'RGB   9   0  38
    palette(189) = &H261317                           'RGB  23  19  38
    palette(190) = &HFF007F                           'RGB 127   0 255
    palette(191) = &HFF7FBF                           'RGB 191 127 255
    palette(192) = &HA50052                           'RGB  82   0 165
    palette(193) = &HA5527C                           'RGB 124  82 165
    palette(194) = &H7F003F                           'RGB  63   0 127
    palette(195) = &H7F3F5F                           'RGB  95  63 127
    palette(196) = &H4C0026                           'RGB  38   0  76
    palette(197) = &H4C2639                           'RGB  57  38  76
    palette(198) = &H260013                           'RGB  19   0  38
    palette(199) = &H26131C                           'RGB  28  19  38
    palette(200) = &HFF00BF                           'RGB 191   0 255
    palette(201) = &HFF7FDF                           'RGB 223 127 255
    palette(202) = &HA5007C                           'RGB 124   0 165
    palette(203) = &HA55291                           'RGB 145  82 165
    palette(204) = &H7F005F                           'RGB  95   0 127
    palette(205) = &H7F3F6F                           'RGB 111  63 127
    palette(206) = &H4C0039                           'RGB  57   0  76
    palette(207) = &H4C2642                           'RGB  66  38  76
    palette(208) = &H26001C                           'RGB  28   0  38
    palette(209) = &H261321                           'RGB  33  19  38
    palette(210) = &HFF00FF                           'RGB 255   0 255
    palette(211) = &HFF7FFF                           'RGB 255 127 255
    palette(212) = &HA500A5                           'RGB 165   0 165
    palette(213) = &HA552A5                           'RGB 165  82 165
    palette(214) = &H7F007F                           'RGB 127   0 127
    palette(215) = &H7F3F7F                           'RGB 127  63 127
    palette(216) = &H4C004C                           'RGB  76   0  76
    palette(217) = &H4C264C                           'RGB  76  38  76
    palette(218) = &H260026                           'RGB  38   0  38
    palette(219) = &H261326                           'RGB  38  19  38
    palette(220) = &HBF00FF                           'RGB 255   0 191
    palette(221) = &HDF7FFF                           'RGB 255 127 223
    palette(222) = &H7C00A5                           'RGB 165   0 124
    palette(223) = &H9152A5                           'RGB 165  82 145
    palette(224) = &H5F007F                           'RGB 127   0  95
    palette(225) = &H6F3F7F                           'RGB 127  63 111
    palette(226) = &H39004C                           'RGB  76   0  57
    palette(227) = &H42264C                           'RGB  76  38  66
    palette(228) = &H1C0026                           'RGB  38   0  28
    palette(229) = &H211326                           'RGB  38  19  33
    palette(230) = &H7F00FF                           'RGB 255   0 127
    palette(231) = &HBF7FFF                           'RGB 255 127 191
    palette(232) = &H5200A5                           'RGB 165   0  82
    palette(233) = &H7C52A5                           'RGB 165  82 124
    palette(234) = &H3F007F                           'RGB 127   0  63
    palette(235) = &H5F3F7F                           'RGB 127  63  95
    palette(236) = &H26004C                           'RGB  76   0  38
    palette(237) = &H39264C                           'RGB  76  38  57
    palette(238) = &H130026                           'RGB  38   0  19
    palette(239) = &H1C1326                           'RGB  38  19  28
    palette(240) = &H3F00FF                           'RGB 255   0  63
    palette(241) = &H9F7FFF                           'RGB 255 127 159
    palette(242) = &H2900A5                           'RGB 165   0  41
    palette(243) = &H6752A5                           'RGB 165  82 103
    palette(244) = &H1F007F                           'RGB 127   0  31
    palette(245) = &H4F3F7F                           'RGB 127  63  79
    palette(246) = &H13004C                           'RGB  76   0  19
    palette(247) = &H2F264C                           'RGB  76  38  47
    palette(248) = &H90026                            'RGB  38   0   9
    palette(249) = &H171326                           'RGB  38  19  23
    palette(250) = &H333333                           'RGB  51  51  51
    palette(251) = &H2D2D2D                           'RGB  45  45  45
    palette(252) = &H5B5B5B                           'RGB  91  91  91
    palette(253) = &H898989                           'RGB 137 137 137
    palette(254) = &HB7B7B7                           'RGB 183 183 183
    palette(255) = &HB3B3B3                           'RGB 179 179 179

    ' =================================================================================
    ' Step.3   カラーパレットデータ（リスト）を作成
    ' =================================================================================
    For i = 0 To UBound(palette)
      ' Formatting with "X6" pads to six hex digits so the fixed Substring offsets below always
      ' work, e.g. &HFF becomes "0000FF".
      Dim colorHex As String = palette(i).ToString("X6")

      '色情報を解析する
      '  インデックスカラー色情報の書式：１６進数で表現（"BBGGRR"）
      Dim r As Integer = Convert.ToInt32(colorHex.Substring(4, 2), 16)     'Ｒ
      Dim g As Integer = Convert.ToInt32(colorHex.Substring(2, 2), 16)     'Ｇ
      Dim b As Integer = Convert.ToInt32(colorHex.Substring(0, 2), 16)     'Ｂ

      ' Alpha is fixed at 255, so every palette color is fully opaque.
      _colorPalette(i) = Color.FromArgb(&HFF, r, g, b)
    Next i
  End Sub

  ''' <summary>
  ''' Disposes and drops the item list; the stream should not be loaded or saved afterward because
  ''' the load and save routines dereference _items.
  ''' </summary>
  Public Sub Dispose()
    _items.Dispose()
    _items = Nothing
    _loadFileName = ""
  End Sub

#End Region

#Region " 公開プロパティ "

  Public ReadOnly Property LoadFileName() As String
    Get
      Return _loadFileName
    End Get
  End Property

  Public ReadOnly Property LoadFileTitle() As String
    Get
      Return _loadFileTitle
    End Get
  End Property

  Public ReadOnly Property Items() As DirectDXFStreamItems
    Get
      Return _items
    End Get
  End Property

#End Region

#Region " 公開メソッド "

  ''' <summary>
  ''' Loads with the Shift-JIS encoding held in _shiftJisEncoding.
  ''' </summary>
  Public Function LoadFile(ByVal fileName As String) As Boolean
    Return LoadFile(fileName, _shiftJisEncoding)
  End Function

  ''' <summary>
  ''' Returns True on success; read or format errors surface as exceptions from LoadItems, not as a
  ''' False result.
  ''' </summary>
  Public Function LoadFile(ByVal fileName As String, ByVal encoding As Encoding) As Boolean
    Dim ret As Boolean = False

    ' Must be set before LoadItems runs, since the StreamReader is built from this field.
    _activeEncoding = encoding
    _loadFileName = ""
    _loadFileTitle = ""
    ' LoadFileName and LoadFileTitle are filled only here, after the whole file parsed; the title
    ' is the file name with extension and without the folder.
    If LoadItems(fileName) = True Then
      _loadFileName = fileName
      _loadFileTitle = System.IO.Path.GetFileName(fileName)
      ret = True
    End If

    Return ret
  End Function

  Public Function SaveFile(ByVal fileName As String) As Boolean
    Return SaveFile(fileName, _shiftJisEncoding)
  End Function

  ''' <summary>
  ''' Writes with the given encoding; LoadFileName and LoadFileTitle are left unchanged by a save.
  ''' </summary>
  Public Function SaveFile(ByVal fileName As String, ByVal encoding As Encoding) As Boolean
    Dim ret As Boolean = False

    ' Must be set before SaveItems runs, since the StreamWriter is built from this field.
    _activeEncoding = encoding
    If SaveItems(fileName) = True Then
      ret = True
    End If

    Return ret
  End Function

#End Region

#Region " クラス内部処理 "

#Region " 読込処理 "

  ''' <summary>
  ''' Parses the DXF as alternating lines: a group-code line, then its value line. A code of 0
  ''' starts a new item whose name is the next line; any other code adds a pair to the currently
  ''' selected item. Returns True or throws; it never returns False.
  ''' </summary>
  Protected Function LoadItems(ByRef fileName As String) As Boolean
    Dim fileStream As System.IO.FileStream = Nothing
    Dim ret As Boolean = False
    fileStream = Nothing
    Dim reader As System.IO.StreamReader = Nothing

    Try
      Dim beforeProgress As Integer = 0
      RaiseEvent Progress(Me, New SdoProgressEventArgs(beforeProgress))

      ' Opened read-only while still allowing other processes to read and write the file, so a
      ' file open elsewhere can still be loaded.
      fileStream = New System.IO.FileStream(fileName, IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
      reader = New System.IO.StreamReader(fileStream, _activeEncoding)
      Dim fileLength As Long = 0
      fileLength = fileStream.Length
      ' Cleared only after the file opened, so a missing file leaves the existing items intact; a
      ' parse error after this point leaves a partially filled list.
      _items.Clear()
      Dim eofFlag As Boolean = False
      Do While eofFlag = False
        Dim data As String = ""
        Dim groupCode As Integer = 0
        Dim position As Long = 0
        ' End of stream is checked before every group-code read, so a file that ends right after a
        ' value line finishes normally.
        If reader.EndOfStream = True Then
          eofFlag = True                                                  'ストリームが終わっているとき
        Else
          data = reader.ReadLine                                          'グループコードの読込
          ' When the stream has ended, groupCode stays 0 and eofFlag decides the branch below.
          groupCode = Utilitys.ConvertValue.ToInt(data)
        End If
        ' Percentage of the underlying file consumed, e.g. position 5000 of 20000 bytes gives 25;
        ' the event fires only when this whole number changes.
        position = Convert.ToInt64(fileStream.Position / fileLength * 100)   '位置の計算
        If position <> beforeProgress Then
          beforeProgress = position
          RaiseEvent Progress(Me, New SdoProgressEventArgs(beforeProgress))
        End If

        ' A code of 0 and end of stream share this branch, so the eofFlag test inside must come
        ' first to avoid reading a name past the end.
        If (groupCode = 0) OrElse (eofFlag = True) Then 'Key が 0 の場合もしくは、EOFFlag=Trueの時
          If eofFlag = True Then
            Exit Do                                                       'EOFFlag=Trueのとき
          End If
          '通常の 0 のとき
          If reader.EndOfStream = True Then
            Throw New Exception("DXFファイルとして読み込めません。")
          End If
          ' A 0 code with nothing after it means the file was cut off, which is reported as
          ' unreadable above.
          data = reader.ReadLine                                          '次の行が名前であるはず
          ' Passing -1 appends the new item; selecting the returned index makes the following
          ' ValueAdd calls attach to this item until the next 0 code.
          _items.SelectedIndex = _items.Add(data, -1)                     'データの登録

        Else
          If reader.EndOfStream = True Then
            Throw New Exception("DXFファイルとして読み込めません。")
          End If
          data = reader.ReadLine                                          '次の行
          ' Adds the pair to whichever item was last selected at a 0 code.
          _items.ValueAdd(groupCode, data)                         'データの登録

        End If
      Loop

      ' Closes the reader before the file stream it wraps.
      reader.Close()
      fileStream.Close()
      ret = True

    Catch ex As Exception
      ' Either may still be Nothing if the exception came from opening the file, so each is
      ' checked before Close.
      If reader IsNot Nothing Then
        reader.Close()
      End If
      If fileStream IsNot Nothing Then
        fileStream.Close()
      End If
      ' The original message is kept and the file name added after a blank line; the exception
      ' type is replaced by a plain Exception.
      Dim message As String = ex.Message & System.Environment.NewLine & System.Environment.NewLine & fileName
      Throw New Exception(message)
    End Try
    ' Reached only on success, because the Catch block always rethrows.
    RaiseEvent Progress(Me, New SdoProgressEventArgs(100))    '完了なのでプログレス最大値を最後に呼ぶ
    Return ret
  End Function

  ''' <summary>
  ''' Writes each item as a "  0" line and its name line, then each of its pairs as a code line and
  ''' a value line, which is the same layout LoadItems reads.
  ''' </summary>
  Protected Function SaveItems(ByVal fileName As String) As Boolean
    Dim ret As Boolean = False

    '************************************************************
    ' 定数等の定義
    '************************************************************
    Dim progressPosition As Integer = 0
    ' Share of the percentage per item, e.g. 3 items give 33.33; with no items the loop below
    ' never runs, so the value is not used.
    Dim oneStep As Double = 100 / _items.Count                          '1 データでどのくらい進むか

    RaiseEvent Progress(Me, New SdoProgressEventArgs(progressPosition))

    Dim writer As System.IO.StreamWriter = Nothing

    Try
      ' False overwrites any existing file rather than appending.
      writer = New System.IO.StreamWriter(fileName, False, _activeEncoding)

      '************************************************************
      ' 本処理
      '************************************************************
      Dim msg As String = ""
      For n2 As Integer = 0 To _items.Count - 1
        ' The Double product is rounded to a whole percentage: with 3 items the steps are 33, 67
        ' and 100.
        Dim tmpProgressPosition As Long = (n2 + 1) * oneStep
        If tmpProgressPosition <> progressPosition Then
          progressPosition = tmpProgressPosition
          RaiseEvent Progress(Me, New SdoProgressEventArgs(progressPosition))
        End If

        With _items
          .SelectedIndex = n2
          ' The item separator is always written with code 0 padded to width 3, matching the
          ' padding used for value codes below.
          writer.WriteLine("  0")
          writer.WriteLine(.Name)
          For n3 As Integer = 0 To .ValueCount - 1
            Dim value As DirectDXFValueType = .Value(n3)
            ' Codes under 1000 are right-aligned in three characters, e.g. 5 becomes "  5" and 10
            ' becomes " 10"; codes of 1000 and above are written as-is, e.g. "1001".
            If value.GroupCode < 1000 Then
              msg = Right(Space(2) & CStr(value.GroupCode), 3)
            Else
              msg = CStr(value.GroupCode)
            End If
            writer.WriteLine(msg)
            writer.WriteLine(value.Data)
          Next n3
        End With
      Next n2
      writer.Close()
      ret = True

    Catch ex As Exception
      If writer IsNot Nothing Then
        writer.Close()
      End If
      Dim message As String = ex.Message & System.Environment.NewLine & System.Environment.NewLine & fileName
      Throw New Exception(message)
    End Try
    '完了なのでプログレス最大値をコール
    RaiseEvent Progress(Me, New SdoProgressEventArgs(100))
    Return ret
  End Function

#End Region

#Region " デバッグ機能 "

  ''' <summary>
  ''' Dumps the items in a readable one-line-per-item form using the Visual Basic file-number
  ''' functions; it does not produce a loadable DXF file.
  ''' </summary>
  Public Sub SaveDebugText(ByVal fileName As String)
    Dim i1 As Integer = 0
    Dim n1 As Integer = 0

    i1 = FreeFile()
    ' Output mode creates the file or overwrites an existing one.
    FileOpen(i1, fileName, OpenMode.Output)
    For n1 = 0 To _items.Count - 1
      With _items
        .SelectedIndex = n1
        Print(i1, .Name)
        Dim n2 As Integer = 0
        For n2 = 0 To .ValueCount - 1
          Dim value As DirectDXFValueType = .Value(n2)
          ' Print writes without a line break, so the name and every ",code:data" pair of one item
          ' run together on a single line.
          Print(i1, "," & CStr(value.GroupCode) & ":" & value.Data)
        Next
        ' Ends the current item's line.
        PrintLine(i1)
      End With
    Next
    FileClose(i1)
  End Sub

#End Region

#Region " 色処理 "

  ''' <summary>
  ''' Returns the palette color for an index from 0 to 255; any other enum value, for example a
  ''' negative by-layer or by-block value, gives Color.Black.
  ''' </summary>
  Public Function GetColor(ByVal colorIndex As Belsara.DrawingObjects.DirectDXFConstants.DXFColorIndexEnum) As Color
    Dim ret As Color = Drawing.Color.Empty
    Select Case CInt(colorIndex)
      ' The range is taken from the palette bounds, so it tracks the array size of 256.
      Case LBound(_colorPalette) To UBound(_colorPalette)
        ret = _colorPalette(colorIndex)
      Case Else
        ret = Color.Black
    End Select
    Return ret
  End Function

  ''' <summary>
  ''' Named primary colors map straight to their enum value; any other color is matched to the
  ''' palette entry with the smallest summed RGB difference.
  ''' </summary>
  Public Function GetNearColorIndex(ByVal [color] As Color) As Belsara.DrawingObjects.DirectDXFConstants.DXFColorIndexEnum
    ' Starting value; it is always replaced, either by a named case or by the search, which always
    ' finds a minimum below Integer.MaxValue.
    Dim ret As DirectDXFConstants.DXFColorIndexEnum = Belsara.DrawingObjects.DirectDXFConstants.DXFColorIndexEnum.Color_BYBLOCK
    Dim n1 As Integer = 0
    Dim RR1 As Integer = 0
    Dim GG1 As Integer = 0
    Dim BB1 As Integer = 0
    Dim RR2 As Integer = 0
    Dim GG2 As Integer = 0
    Dim BB2 As Integer = 0
    Dim sa1 As Integer = 0

    ' Color equality in .NET also compares whether a color is a named color, so a color built with
    ' FromArgb(255, 0, 0) does not match Color.Red and goes through the distance search instead.
    Select Case [color]
      Case Color.Black, Color.White, Color.Empty
        ret = Belsara.DrawingObjects.DirectDXFConstants.DXFColorIndexEnum.Color_BlackOrWhite

      Case Color.Blue
        ret = Belsara.DrawingObjects.DirectDXFConstants.DXFColorIndexEnum.Color_Blue

      Case Color.Lime       '純緑
        ret = Belsara.DrawingObjects.DirectDXFConstants.DXFColorIndexEnum.Color_Green

      Case Color.Cyan
        ret = Belsara.DrawingObjects.DirectDXFConstants.DXFColorIndexEnum.Color_Cyan

      Case Color.Red
        ret = Belsara.DrawingObjects.DirectDXFConstants.DXFColorIndexEnum.Color_Red

      Case Color.Magenta
        ret = Belsara.DrawingObjects.DirectDXFConstants.DXFColorIndexEnum.Color_Magenta

      Case Color.Yellow
        ret = Belsara.DrawingObjects.DirectDXFConstants.DXFColorIndexEnum.Color_Yellow

      Case Else
        '差が最も小さいカラーインデックスを選択する
        Dim min As Integer = Integer.MaxValue
        RR1 = [color].R
        GG1 = [color].G
        BB1 = [color].B
        ' Every index from 0 to 255 is tried, including 0.
        For n1 = 0 To UBound(_colorPalette)
          RR2 = _colorPalette(n1).R
          GG2 = _colorPalette(n1).G
          BB2 = _colorPalette(n1).B
          ' Sum of per-channel absolute differences; the factor 2 scales every candidate equally,
          ' so it does not change which index wins. For (250, 0, 0), entry 1 at (255, 0, 0) scores
          ' 10.
          sa1 = Math.Abs(RR1 - RR2) * 2 + Math.Abs(GG1 - GG2) * 2 + Math.Abs(BB1 - BB2) * 2
          ' Strict less-than keeps the lowest index on a tie: entry 10 is also (255, 0, 0) but
          ' cannot replace entry 1.
          If sa1 < min Then
            ret = n1
            min = sa1
          End If
        Next n1

    End Select

    Return ret
  End Function

#End Region

#End Region

End Class
