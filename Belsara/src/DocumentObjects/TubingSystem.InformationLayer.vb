' Rebuilds the text annotations that a tubing system shows on its drawing page. It first clears
' five reserved layers. It then creates or updates the system name and the labels for the outdoor,
' ice-storage and indoor units. Each of these labels is kept as a Comment in _comments, keyed by
' Status and OwnerObject, and linked back from the shape through Shape.Tag. Branch, header-joint,
' valve, kit, RAP-valve and elevation labels are not tracked and are added anew on every call.
' Each tube then gets a length text, plus stacked gas, liquid and, for 3-way tubes, discharge
' texts in リニューアル mode. The method ends by pruning comments and shapes whose owners have left this
' system's collections.
Option Explicit On

Imports Belsara.FixedDataObjects
Imports Talvato.SpgGlobalModule
Imports Belsara.DrawingObjects

Namespace DocumentObjects

    Partial Friend Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

        ''' <summary>
        ''' インフォメーションレイヤー上に配管ラインの品名、品番、室名、図番等のテキストを表示し直します。
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub RefreshInformationLayer(Optional ByVal sdoMode As SPGDSSdoWrapper.SdoWrapperActionModeKeys = SPGDSSdoWrapper.SdoWrapperActionModeKeys.Normal)

            ' When _afterEditEventCancel is set, the method returns before touching any layer or
            ' comment, so the page keeps whatever labels it already had.
            If _afterEditEventCancel Then
                Exit Sub
            End If

            Dim ou As OutdoorUnit
            Dim iu As IndoorUnit
            Dim siu As IceThermalStorageUnit

            Dim p As SdoPoint
            Dim pinOffset As SdoPoint

            Dim br As Branch
            Dim jt As HeaderJoint
            Dim sv As SolenoidValve
            Dim cp As CleanlessPipingKit
            Dim ta As Tube

            'レイヤーの削除
            Dim removeLayerKeys As New List(Of ReservedLayerKeys)
            ' Every shape on these five reserved layers is wiped at the start, so anything this
            ' method draws there, such as the dashed extension rectangle on the Information layer,
            ' is never duplicated across refreshes.
            removeLayerKeys.Add(ReservedLayerKeys.Information)
            removeLayerKeys.Add(ReservedLayerKeys.TubingSize)
            removeLayerKeys.Add(ReservedLayerKeys.Elevation)
            removeLayerKeys.Add(ReservedLayerKeys.Debug)
            removeLayerKeys.Add(ReservedLayerKeys.RefrigerantInformation)
            _root.MainWindow.SdoWrapper.RemoveShapesByLayerKeys(_sdoPage, removeLayerKeys)

            Dim prefix As String = ""

            ' The prefix is later stripped from master texts. PAC divisions use "CS-", every other
            ' energy type uses "SGP-", and a system with no division keeps an empty prefix. With
            ' an empty prefix the later StartsWith tests are true for any non-empty text and
            ' Substring(0) returns the text unchanged.
            If Me.OutdoorUnitDivision IsNot Nothing Then
                If Me.OutdoorUnitDivision.Type = EnergyTypes.PAC Then
                    prefix = "CS-"
                Else
                    prefix = "SGP-"
                End If
            End If

            ' Only the Y component of this model-name offset is applied to the outdoor and
            ' ice-storage labels below. The X offset is not used for them. The value is reloaded
            ' with the indoor-unit offset before the indoor loop.
            pinOffset = _root.AppConfig.TextOffset(AppConfig.TextOffsetKeys.OutdoorUnit_ModelName)

            Dim pin_DrawingNumber As SdoPoint
            pin_DrawingNumber = _root.AppConfig.TextOffset(AppConfig.TextOffsetKeys.OutdoorUnit_DrawingNumber)

            '室外機レイヤー上の要素
            'DrawingPageObjectに子要素として登録し、CommentにCommentStatusKeysを指定すること
            Dim outdoorName As SdoTextShape = Nothing
            Dim outdoorDrawNo As SdoTextShape = Nothing
            Dim outdoorModel As SdoTextShape
            Dim strOutdoorPrintText As String
            Dim strSystemName As String

            Dim systemBorder As SdoRectRegion

            Dim comOutDrawNo As Comment
            Dim comOutModel As Comment
            Dim comIceUnit As Comment                               'NOTE:氷天メーカー品名_20120821

            Dim indoorName As SdoTextShape
            Dim indoorDrawNo As SdoTextShape
            Dim indoorModel As SdoTextShape
            Dim strIndoorPrintText As String

            Dim comIndoorName As Comment
            Dim comIndoorDrwNo As Comment
            Dim comIndoorModel As Comment

            Dim textCommnet As Char()

            Dim brText As SdoTextShape
            Dim strBrText As String

            Dim joText As SdoTextShape
            Dim strJoText As String

            Dim svText As SdoTextShape
            Dim strSvText As String

            Dim clText As SdoTextShape
            Dim strClText As String

            Dim itemHalfPoint As SdoPoint
            Dim lineDirection As LineDirectionKeys

            Dim index As Integer

            Dim ineTubeSrc As Tube
            Dim outTubeSrc As Tube
            Dim rpTarget As Belsara.FixedDataObjects.FixedRAPValve

            Dim gazNameComment As Comment
            Dim liqNameComment As Comment
            Dim disNameComment As Comment

            Dim lengthTextSize As SdoTextShape
            Dim lengthText As String
            Dim gazNames As SdoTextShape
            Dim disNames As SdoTextShape
            Dim liqNames As SdoTextShape
            Dim gazNameLine As SdoPoint
            Dim disNameLine As SdoPoint
            Dim liqNameLine As SdoPoint
            Dim lPin As SdoPoint
            Dim moveFlg As Boolean
            Dim moveFlg2 As Boolean

            Dim strLinePHeightOffset As Double

            '室外機
            ou = Nothing

            ' The system name block runs only when a division exists. It reads BorderRect, so
            ' UpdateSystemBorder has to be called first or the name would sit on a stale border.
            If Me.OutdoorUnitDivision IsNot Nothing Then

                outdoorName = Nothing

                'システム外枠座標の更新
                Call UpdateSystemBorder()
                systemBorder = Me.BorderRect

                ' The name is the system's position in its owner collection plus one, padded to
                ' two digits. For example, the third system named "A" becomes "[03] A".
                strSystemName = "[" & (Me.OwnerCollection.IndexOf(Me) + 1).ToString("00") & "] " & SystemName

                '品名の初期登録処理
                If _nameComment Is Nothing Then

                    'システム名称の追加
                    outdoorName = _sdoPage.Shapes.AddText(systemBorder.X1, systemBorder.Y2, strSystemName, -1)

                    p = New SdoPoint(0, 0)
                    p.X = 0
                    p.Y = 20

                    With outdoorName
                        ' The name is pinned 2.5 units in from the border's X1/Y2 corner, with its
                        ' left-bottom corner as the anchor. It is added on layer 108 with the
                        ' paper colour as fill.
                        .Pin = New SdoPoint(systemBorder.X1 + 10 / 4, systemBorder.Y2 - 10 / 4)
                    End With
                    outdoorName.PinType = SdoShapePinTypes.LeftBottom

                    outdoorName.TextFontName = SpgDrawingConfig.InformationFontName
                    outdoorName.TextFontHeight = 18

                    outdoorName.TextColor = System.Drawing.Color.Black
                    outdoorName.FillColor = SpgDrawingConfig.PaperColor
                    outdoorName.LayerKey = 108
                    outdoorName.Refresh()

                    ' The name comment is created only once. Its status TS_Name and the Tag
                    ' back-link let other code find the shape from the comment and the comment
                    ' from the shape.
                    _nameComment = _comments.Add()
                    _nameComment.Shape = outdoorName
                    _nameComment.Status = CommentStatusKeys.TS_Name

                    '初めて、関連付けを行う'
                    outdoorName.Tag = _nameComment
                Else
                    ' On later calls only the text is replaced, so a name the user has moved keeps
                    ' its position.
                    outdoorName = _nameComment.Shape
                    outdoorName.Text = strSystemName
                    outdoorName.Refresh()
                End If
            End If

            'フレッシュマンの場合は、３》◇ように表示_コメント欄のデフォルトの物から修正_20110805
            Dim No As Integer = 0
            ' writeName makes sure the set model name is added to just one label: the first
            ' outdoor unit that has both Shape and Master. No counts every unit in list order,
            ' including units skipped below.
            Dim writeName As Boolean = True

            ' Units without a Shape or Master get no label. Any stale comment they own is dealt
            ' with only by the pruning pass at the end, and only if they have left the collection.
            For Each ou In Me.OutdoorUnits
                '室内機_表示方法変更
                No = No + 1

                '室外機の数だけ繰り返し(必ず1機は接続されているが、Shapeが生成されていない可能性もあるため)

                'もし未接続の場合、Masterが存在しないため、飛ばす'
                If ou.Shape IsNot Nothing And _
                    ou.Master IsNot Nothing Then

                    ' The label anchor starts at the unit's own pin. It is then shifted by the
                    ' configured offsets, depending on which text is being created.
                    lPin = New SdoPoint(ou.Shape.Pin.X, ou.Shape.Pin.Y)


                    '既存のコメントを検索する
                    comOutDrawNo = Nothing
                    comOutModel = Nothing

                    ' The model and drawing-number comments owned by this unit are found by Status
                    ' plus reference equality on OwnerObject. The scan stops early once both are
                    ' found.
                    For Each com As Comment In _comments
                        Select Case com.Status
                            Case CommentStatusKeys.OU_DrawingNo
                                If com.OwnerObject Is ou Then comOutDrawNo = com
                            Case CommentStatusKeys.OU_ModelNumber
                                If com.OwnerObject Is ou Then comOutModel = com
                        End Select
                        If comOutDrawNo IsNot Nothing And comOutModel IsNot Nothing Then Exit For
                    Next

                    strOutdoorPrintText = ""

                    ' The flag is cleared before the SetOutdoorUnit check, so even when no set
                    ' unit exists, later units never get the model-name line.
                    If writeName Then
                        '品名の表記追加
                        writeName = False
                        If Me.SetOutdoorUnit IsNot Nothing Then
                            strOutdoorPrintText = Me.SetOutdoorUnit.ModelName & vbCrLf
                        End If
                    End If

                    '//230123 – UX型設備 1600クラス コメ転記対応//. UX設備1600の場合品名はShapeの00回目のループ（始点）と、もう片方、室外機台数の半分＋１番目のShapeに記載する
                    If IsUXEquipment1600 = True Then
                        ' For UX 1600 equipment, the first unit and the unit at Count/2+1 get a
                        ' circled marker and the model name with "x 2" removed. With four units
                        ' that is units 1 and 3. Because "/" is floating-point division, an odd
                        ' count such as 5 gives 3.5, and only unit 1 matches. The earlier
                        ' model-name line is overwritten on these two units.
                        If No = 1 Or No = (Me.OutdoorUnits.Count / 2) + 1 Then
                            strOutdoorPrintText = ""
                            If No = 1 Then
                                strOutdoorPrintText = "①"
                            Else
                                strOutdoorPrintText = "②"
                            End If

                            ' This line reads SetOutdoorUnit.ModelName without first checking
                            ' SetOutdoorUnit for Nothing, unlike the writeName branch above.
                            strOutdoorPrintText += Me.SetOutdoorUnit.ModelName.Replace("x 2", "")
                            strOutdoorPrintText = strOutdoorPrintText + vbCrLf
                        End If
                    End If

                    '//230123//

                    'テキスト作成
                    strOutdoorPrintText = strOutdoorPrintText & "(" & (ou.IndexOf + 1).ToString & ") "

                    '品名が冷媒切替の場合は冷媒の区分を品名の前に記載する
                    If ou.Master.Text.Length > prefix.Length AndAlso ou.Master.Text.StartsWith(prefix) Then
                        ' The label is "(k) " with k = IndexOf+1, followed by the master text
                        ' without the division prefix. For example, with prefix "CS-", "CS-ABC"
                        ' prints "(2) ABC". A text that is exactly "CS-" is not longer than the
                        ' prefix, so it prints whole.
                        strOutdoorPrintText = strOutdoorPrintText & ou.Master.Text.Substring(prefix.Length)
                    Else
                        strOutdoorPrintText = strOutdoorPrintText & ou.Master.Text
                    End If

                    outdoorModel = Nothing

                    '新規作成の場合'
                    If comOutModel Is Nothing Then

                        ' A new model label is placed below the unit by pinOffset.Y and added on
                        ' layer 108.
                        lPin.Y = lPin.Y + pinOffset.Y
                        outdoorModel = _sdoPage.Shapes.AddText(lPin.X, lPin.Y, strOutdoorPrintText, 108)

                        '文字位置の計算
                        If outdoorModel.Width > 200 Then

                            ' Labels wider than 200 are shifted right by half the excess before
                            ' the anchor becomes CenterTop. For example, a width of 260 moves the
                            ' pin 30 units right.
                            lPin.X = lPin.X + (outdoorModel.Width - 200) / 2
                            outdoorModel.Pin = lPin

                        End If

                        outdoorModel.PinType = SdoShapePinTypes.CenterTop

                        outdoorModel.TextFontName = SpgDrawingConfig.InformationFontName '"ＭＳ ゴシック"
                        outdoorModel.TextFontHeight = 18

                        ' The new comment is bound to this unit through OwnerObject, so the next
                        ' refresh finds it again and updates it instead of adding a duplicate.
                        comOutModel = _comments.Add
                        comOutModel.Shape = outdoorModel
                        comOutModel.Status = CommentStatusKeys.OU_ModelNumber
                        comOutModel.OwnerObject = ou

                        'Shapeのタグに関連付ける'
                        outdoorModel.Tag = comOutModel
                    Else
                        ' An existing model label keeps its user-adjusted position and font. Only
                        ' its text is replaced.
                        outdoorModel = comOutModel.Shape
                        outdoorModel.Text = strOutdoorPrintText
                    End If

                    outdoorModel.Refresh()

                    ' A non-empty drawing number creates or updates its own label. An empty one
                    ' removes any earlier drawing-number shape and its comment together, so the
                    ' two stay paired.
                    If ou.DrawingNumber.Length > 0 Then

                        '新規作成の場合'
                        If comOutDrawNo Is Nothing Then

                            ' This label is offset from the unit pin by the configured
                            ' OutdoorUnit_DrawingNumber offset. It is not placed relative to the
                            ' model label.
                            lPin = ou.Shape.Pin
                            lPin.X = lPin.X + _root.AppConfig.TextOffset(AppConfig.TextOffsetKeys.OutdoorUnit_DrawingNumber).X
                            lPin.Y = lPin.Y + _root.AppConfig.TextOffset(AppConfig.TextOffsetKeys.OutdoorUnit_DrawingNumber).Y
                            outdoorDrawNo = _sdoPage.Shapes.AddText(lPin.X, lPin.Y, ou.DrawingNumber, 108)

                            comOutDrawNo = _comments.Add
                            comOutDrawNo.Shape = outdoorDrawNo
                            comOutDrawNo.Status = CommentStatusKeys.OU_DrawingNo
                            comOutDrawNo.OwnerObject = ou

                            'Shapeのタグに関連付ける'
                            outdoorDrawNo.Tag = comOutDrawNo
                            outdoorDrawNo.TextFontName = SpgDrawingConfig.InformationFontName '"ＭＳ ゴシック"
                            outdoorDrawNo.TextFontHeight = 18
                        Else
                            outdoorDrawNo = comOutDrawNo.Shape
                            outdoorDrawNo.Text = ou.DrawingNumber
                        End If
                        outdoorDrawNo.Refresh()
                    Else
                        '図番がないけれどあったようなリストに記録してある'
                        If Not comOutDrawNo Is Nothing Then
                            ' The shape is removed before the comment. After this, neither
                            ' _comments nor the page holds the drawing number for this unit.
                            _sdoPage.Shapes.Remove(comOutDrawNo.Shape, True)
                            _comments.Remove(comOutDrawNo)
                        End If
                    End If

                End If

            Next

            ' Ice thermal storage units follow the same create-or-update pattern as outdoor units.
            ' They get only a model-number label with status SU_ModelNumber, anchored at its
            ' left-top corner.
            For Each siu In Me.IceThermalStorageUnits

                '室外機の数だけ繰り返し'
                'もし未接続の場合、Masterが存在しないため、飛ばす'
                If siu.Shape IsNot Nothing And _
                    siu.Master IsNot Nothing Then

                    lPin = New SdoPoint(siu.Shape.Pin.X, siu.Shape.Pin.Y)


                    '既存のコメントを検索する'
                    comIceUnit = Nothing
                    For Each com As Comment In _comments
                        With com
                            Select Case com.Status
                                Case CommentStatusKeys.SU_ModelNumber
                                    If com.OwnerObject Is siu Then comIceUnit = com
                            End Select

                        End With
                        If comIceUnit IsNot Nothing Then Exit For
                    Next

                    ' The text is "(k) " plus the master text with the division prefix removed.
                    ' The same prefix rules apply as for outdoor units.
                    strOutdoorPrintText = "(" & (siu.IndexOf + 1).ToString & ") "

                    '品名が冷媒切替の場合は冷媒の区分を品名の前に記載する
                    If siu.Master.Text.Length > prefix.Length AndAlso siu.Master.Text.StartsWith(prefix) Then
                        strOutdoorPrintText = strOutdoorPrintText & siu.Master.Text.Substring(prefix.Length)
                    Else
                        strOutdoorPrintText = strOutdoorPrintText & siu.Master.Text
                    End If

                    Dim iceUnitModel As SdoTextShape = Nothing

                    '新規作成の場合'
                    If comIceUnit Is Nothing Then
                        ' Only the Y offset of the outdoor model-name offset is applied, because
                        ' pinOffset is not reloaded until after this loop.
                        lPin.Y = lPin.Y + pinOffset.Y
                        iceUnitModel = _sdoPage.Shapes.AddText(lPin.X, lPin.Y, strOutdoorPrintText, 108)
                        iceUnitModel.PinType = SdoShapePinTypes.LeftTop

                        iceUnitModel.TextFontName = SpgDrawingConfig.InformationFontName
                        iceUnitModel.TextFontHeight = 18

                        comIceUnit = _comments.Add
                        comIceUnit.Shape = iceUnitModel
                        comIceUnit.Status = CommentStatusKeys.SU_ModelNumber
                        comIceUnit.OwnerObject = siu

                        'Shapeのタグに関連付ける'
                        iceUnitModel.Tag = comIceUnit
                    Else
                        iceUnitModel = comIceUnit.Shape
                        iceUnitModel.Text = strOutdoorPrintText

                    End If
                    iceUnitModel.Refresh()

                End If
            Next

            ' From here on the indoor model-name offset replaces the outdoor one for the indoor
            ' labels.
            pinOffset = _root.AppConfig.TextOffset(AppConfig.TextOffsetKeys.IndoorUnit_ModelName)

            pin_DrawingNumber = _root.AppConfig.TextOffset(AppConfig.TextOffsetKeys.IndoorUnit_DrawingNumber)

            '室内機レイヤー上の要素
            'DrawingPageObjectに子要素として登録し、CommentにCommentStatusKeysを指定すること
            textCommnet = New Char() {"-"c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c}

            ' The character set of a hyphen and the ten digits marks where an indoor model name is
            ' split onto a second line.
            For Each iu In Me.IndoorUnits

                '室外機の数だけ繰り返し(必ず1機は接続されているが、Shapeが生成されていない可能性もあるため)

                'もし未接続の場合、Masterが存在しないため、飛ばす'
                If iu.Shape IsNot Nothing And _
                    iu.Master IsNot Nothing Then

                    lPin = New SdoPoint(iu.Shape.Pin.X, iu.Shape.Pin.Y)


                    '既存のコメントを検索する'
                    comIndoorName = Nothing
                    comIndoorDrwNo = Nothing
                    comIndoorModel = Nothing

                    For Each com As Comment In _comments
                        With com
                            Select Case com.Status
                                Case CommentStatusKeys.IU_RoomName
                                    If com.OwnerObject Is iu Then comIndoorName = com
                                Case CommentStatusKeys.IU_DrawingNo
                                    If com.OwnerObject Is iu Then comIndoorDrwNo = com
                                Case CommentStatusKeys.IU_ModelNumber
                                    If com.OwnerObject Is iu Then comIndoorModel = com

                            End Select

                        End With
                        If comIndoorDrwNo IsNot Nothing And _
                            comIndoorName IsNot Nothing And _
                            comIndoorModel IsNot Nothing Then Exit For
                    Next

                    strIndoorPrintText = "(" & (iu.IndexOf + 1).ToString & ")"

                    ' IndexOfAny gives the position of the first hyphen or digit in the master
                    ' text, or -1 if there is none.
                    index = iu.Master.Text.IndexOfAny(textCommnet)
                    If iu.Master.Text.Length > prefix.Length AndAlso iu.Master.Text.StartsWith(prefix) Then
                        strIndoorPrintText = strIndoorPrintText & vbCrLf
                        strIndoorPrintText = strIndoorPrintText & iu.Master.Text.Substring(prefix.Length)
                    ElseIf index > 0 And index < iu.Master.Text.Length - 1 Then
                        strIndoorPrintText = strIndoorPrintText & iu.Master.Text.Substring(0, index) & vbCrLf
                        strIndoorPrintText = strIndoorPrintText & iu.Master.Text.Substring(index)
                    Else
                        strIndoorPrintText = strIndoorPrintText & vbCrLf
                        strIndoorPrintText = strIndoorPrintText & iu.Master.Text
                    End If

                    indoorModel = Nothing

                    '新規作成の場合'

                    If comIndoorModel Is Nothing Then
                        ' Unlike the outdoor labels, both X and Y of the indoor model offset are
                        ' applied.
                        lPin.X = lPin.X + pinOffset.X
                        lPin.Y = lPin.Y + pinOffset.Y
                        indoorModel = _sdoPage.Shapes.AddText(lPin.X, lPin.Y, strIndoorPrintText, 108)
                        indoorModel.PinType = SdoShapePinTypes.LeftTop
                        indoorModel.TextFontName = SpgDrawingConfig.InformationFontName
                        indoorModel.TextFontHeight = 18

                        comIndoorModel = _comments.Add
                        comIndoorModel.Shape = indoorModel
                        comIndoorModel.Status = CommentStatusKeys.IU_ModelNumber
                        comIndoorModel.OwnerObject = iu

                        'Shapeのタグに関連付ける'
                        indoorModel.Tag = comIndoorModel
                    Else
                        indoorModel = comIndoorModel.Shape
                        indoorModel.Text = strIndoorPrintText

                    End If
                    indoorModel.Refresh()

                    ' The elevation text is formatted to one decimal, for example 2.25 style
                    ' values print with one digit inside brackets. It is drawn 30 units from the
                    ' unit pin on layer 103. It is not recorded in _comments, so each call adds a
                    ' fresh shape. ZOrder(0) and the paper-colour fill keep it readable over other
                    ' drawing.
                    Dim eveThs As String = "[" & iu.Elevation.ToString("0.0") & "]"
                    Dim eveShp As SdoTextShape
                    eveShp = _sdoPage.Shapes.AddText(iu.Shape.Pin.X, iu.Shape.Pin.Y - 30, eveThs, 103)
                    eveShp.TextFontName = SpgDrawingConfig.InformationFontName
                    eveShp.TextFontHeight = 18
                    eveShp.FillColor = SpgDrawingConfig.PaperColor
                    eveShp.TextColor = System.Drawing.Color.DarkMagenta
                    eveShp.PinType = SdoShapePinTypes.LeftBottom
                    eveShp.ZOrder(0)
                    eveShp.Refresh()

                    '室名の表記追加'
                    If iu.RoomName.Length > 0 Then

                        '新規作成の場合'
                        If comIndoorName Is Nothing Then
                            ' The room-name label is positioned from the unit pin using the
                            ' IndoorUnit_RoomName offset. It is created only the first time and
                            ' afterwards just has its text updated.
                            lPin = iu.Shape.Pin
                            lPin.X = lPin.X + _root.AppConfig.TextOffset(AppConfig.TextOffsetKeys.IndoorUnit_RoomName).X
                            lPin.Y = lPin.Y + _root.AppConfig.TextOffset(AppConfig.TextOffsetKeys.IndoorUnit_RoomName).Y
                            indoorName = _sdoPage.Shapes.AddText(lPin.X, lPin.Y, iu.RoomName, 108)

                            comIndoorName = _comments.Add
                            comIndoorName.Shape = indoorName
                            comIndoorName.Status = CommentStatusKeys.IU_RoomName
                            comIndoorName.OwnerObject = iu

                            'Shapeのタグに関連付ける'
                            indoorName.Tag = comIndoorName
                            'DrawingPageの子要素に登録、IndoorUnit.Shapeに格納'

                            indoorName.TextFontName = SpgDrawingConfig.InformationFontName
                            indoorName.TextFontHeight = 18
                        Else
                            indoorName = comIndoorName.Shape
                            indoorName.Text = iu.RoomName

                        End If
                        indoorName.Refresh()
                    Else

                        '名前もかいていない、かつ名前のコメントがある場合'
                        If Not comIndoorName Is Nothing Then

                            ' An empty room name removes the previous room-name shape and its
                            ' comment together.
                            _sdoPage.Shapes.Remove(comIndoorName.Shape, True)
                            _comments.Remove(comIndoorName)

                        End If
                    End If

                    '図番の表記追加'
                    If iu.DrawingNumber.Length > 0 Then

                        '新規作成の場合'
                        If comIndoorDrwNo Is Nothing Then
                            lPin = iu.Shape.Pin
                            lPin.X = lPin.X + _root.AppConfig.TextOffset(AppConfig.TextOffsetKeys.IndoorUnit_DrawingNumber).X
                            lPin.Y = lPin.Y + _root.AppConfig.TextOffset(AppConfig.TextOffsetKeys.IndoorUnit_DrawingNumber).Y
                            indoorDrawNo = _sdoPage.Shapes.AddText(lPin.X, lPin.Y, iu.DrawingNumber, 108)

                            comIndoorDrwNo = _comments.Add
                            comIndoorDrwNo.Shape = indoorDrawNo
                            comIndoorDrwNo.Status = CommentStatusKeys.IU_DrawingNo
                            comIndoorDrwNo.OwnerObject = iu

                            'Shapeのタグに関連付ける'
                            indoorDrawNo.Tag = comIndoorDrwNo
                            'DrawingPageの子要素に登録、IndoorUnit.Shapeに格納'
                            indoorDrawNo.TextFontName = SpgDrawingConfig.InformationFontName  '"ＭＳ ゴシック"
                            indoorDrawNo.TextFontHeight = 18
                        Else
                            indoorDrawNo = comIndoorDrwNo.Shape
                            indoorDrawNo.Text = iu.DrawingNumber

                        End If
                        indoorDrawNo.Refresh()

                    Else

                        '図番もかいていない、かつ図番のコメントがある場合'
                        If Not comIndoorDrwNo Is Nothing Then
                            'ExtensionもFalseで、Shapeも登録されていてかつ図番を削除した場合'
                            _sdoPage.Shapes.Remove(comIndoorDrwNo.Shape, True)
                            ' An empty drawing number removes the previous drawing-number shape
                            ' and its comment, just as for outdoor units.
                            _comments.Remove(comIndoorDrwNo)

                        End If
                    End If

                    '延長機の表記がTrueの場合、軸矩線を書く'
                    If iu.Extension Then
                        ' For extension units, a dashed black rectangle covering the unit's
                        ' RectRegion is drawn. It is placed on the Information layer, which the
                        ' removal step at the start clears, so exactly one rectangle exists after
                        ' each refresh.
                        If iu.Shape IsNot Nothing Then

                            Dim cLine_Black As SdoShape
                            cLine_Black = _sdoPage.Shapes.AddRectangle(iu.Shape.RectRegion.X1, _
                                                                      iu.Shape.RectRegion.Y1, _
                                                                      iu.Shape.RectRegion.X2, _
                                                                      iu.Shape.RectRegion.Y2, -1)

                            cLine_Black.LayerKey = ReservedLayerKeys.Information
                            cLine_Black.LineStyle = Drawing.Drawing2D.DashStyle.Dash
                            cLine_Black.LineColor = System.Drawing.Color.Black
                            cLine_Black.Refresh()

                        End If
                    End If

                End If
            Next


            '分岐ジョイント
            For Each br In Me.Branches

                '室外機の数だけ繰り返し'
                'もし未接続の場合、Masterが存在しないため、飛ばす'
                If br.Shape IsNot Nothing And _
                    br.Master IsNot Nothing Then


                    ' The branch label is the master's 1-based position in brackets, added on
                    ' layer 14 without a comment. It is rebuilt on every call.
                    lPin = New SdoPoint(br.Shape.Pin.X, br.Shape.Pin.Y)
                    strBrText = "[" & (br.Master.IndexOf + 1).ToString & "]"

                    brText = _sdoPage.Shapes.AddText(lPin.X, lPin.Y, strBrText, 14)

                    ' Near the left page edge the label goes to the right of the branch. For
                    ' example, a pin X of 20 gives 20-30 < 0, so X becomes 25 with a LeftTop
                    ' anchor. A pin X of 100 gives X 95 with a RightTop anchor. The label is
                    ' lowered by 5 in both cases.
                    If lPin.X - 30 < 0 Then

                        lPin.X = lPin.X + 5
                        brText.PinType = SdoShapePinTypes.LeftTop
                    Else
                        lPin.X = lPin.X - 5
                        brText.PinType = SdoShapePinTypes.RightTop
                    End If

                    lPin.Y = lPin.Y + 5

                    brText.Pin = lPin

                    brText.TextFontName = SpgDrawingConfig.InformationFontName '"ＭＳ ゴシック"

                    brText.TextFontHeight = 15
                    brText.TextColor = System.Drawing.Color.DarkGreen
                    brText.Refresh()

                End If
            Next

            'ヘッダジョイント
            For Each jt In Me.HeaderJoints

                '室外機の数だけ繰り返し'
                'もし未接続の場合、Masterが存在しないため、飛ばす'
                If jt.Shape IsNot Nothing And _
                    jt.Master IsNot Nothing Then


                    ' Header-joint labels sit at a fixed offset of +10 in X and +15 in Y from the
                    ' joint pin, anchored at their left-middle point.
                    lPin = New SdoPoint(jt.Shape.Pin.X, jt.Shape.Pin.Y)
                    lPin.X = lPin.X + 10
                    lPin.Y = lPin.Y + 15

                    strJoText = "[" & (jt.Master.IndexOf + 1).ToString & "]"

                    joText = _sdoPage.Shapes.AddText(lPin.X, lPin.Y, strJoText, 14)
                    joText.PinType = SdoShapePinTypes.LeftMiddle
                    joText.TextFontName = SpgDrawingConfig.InformationFontName '"ＭＳ ゴシック"

                    joText.TextFontHeight = 15
                    joText.TextColor = System.Drawing.Color.DarkGreen
                    joText.Refresh()

                End If
            Next

            '切換弁
            For Each sv In Me.SolenoidValves

                '室外機の数だけ繰り返し'
                'もし未接続の場合、Masterが存在しないため、飛ばす'
                If sv.Shape IsNot Nothing And _
                    sv.Master IsNot Nothing Then

                    ' Valve label placement depends on the first segment of the attached tube. The
                    ' inlet tube is checked first, then the outlet tube. The segment counts as
                    ' level when vertices 0 and 1 share a Y value.
                    lPin = New SdoPoint(sv.Shape.Pin.X, sv.Shape.Pin.Y)


                    ' NOTE:冷房改修時バルブと配管の文字のかぶり修正_Stt_20130301/20130417/20130422
                    If sv.InItems.Count > 0 AndAlso TypeOf sv.InItems(0) Is Tube Then
                        ineTubeSrc = CType(sv.InItems(0), Tube)
                        If ineTubeSrc.Shape.Vertexes.Item(0).Y = ineTubeSrc.Shape.Vertexes.Item(1).Y Then
                            lPin.Y = lPin.Y + 15
                        Else
                            lPin.X = lPin.X - 5
                            lPin.Y = lPin.Y + 5
                        End If
                    ElseIf sv.OutItems.Count > 0 AndAlso TypeOf sv.OutItems(0) Is Tube Then
                        outTubeSrc = CType(sv.OutItems(0), Tube)
                        If outTubeSrc.Shape.Vertexes.Item(0).Y = outTubeSrc.Shape.Vertexes.Item(1).Y Then
                            lPin.Y = lPin.Y + 15
                        Else
                            lPin.X = lPin.X - 5
                            lPin.Y = lPin.Y + 5
                        End If
                    Else
                        ' With no tube on either side, the label only moves 5 to the left.
                        lPin.X = lPin.X - 5
                    End If
                    ' NOTE:冷房改修時バルブと配管の文字のかぶり修正_End_20130222/20130417/20130422

                    strSvText = ""

                    '128284 空調設定画面での型番選択_コメント出力と図面で違う
                    If (sv.Master.Count > 1) AndAlso (sv.Master.ReferKey1 <> 0) Then
                        ' When the master represents more than one valve and points to another
                        ' fixed entry through ReferKey1, the label uses that entry's 1-based index
                        ' with "x2" appended, for example "<3>x2". Otherwise it uses the master's
                        ' own index.
                        Dim fixedSolenoidValve As Belsara.FixedDataObjects.FixedSolenoidValve
                        fixedSolenoidValve = Belsara.FixedDataObjects.FixedDatas.SolenoidValves.Item(sv.Master.ReferKey1)
                        strSvText = "<" & (fixedSolenoidValve.IndexOf + 1).ToString & ">" & "x2"
                    Else
                        strSvText = "<" & (sv.Master.IndexOf + 1).ToString & ">"
                    End If

                    ' The valve label is added on layer 14 without a comment and is anchored at
                    ' its right-middle point, so it extends to the left of the adjusted pin.
                    svText = _sdoPage.Shapes.AddText(lPin.X, lPin.Y, strSvText, 14)

                    '128282+配管の表記
                    svText.PinType = SdoShapePinTypes.RightMiddle

                    svText.TextFontName = SpgDrawingConfig.InformationFontName ''"ＭＳ ゴシック"
                    svText.TextFontHeight = 15
                    svText.TextColor = System.Drawing.Color.DarkGreen
                    svText.Refresh()

                End If

            Next

            '無泡配管キット
            For Each cp In Me.CleanlessPipingKits

                '室外機の数だけ繰り返し'
                'もし未接続の場合、Masterが存在しないため、飛ばす'
                If cp.Shape IsNot Nothing And _
                    cp.Master IsNot Nothing Then


                    ' Kit labels are first added at the kit pin, then moved 25 left and 20 down in
                    ' Y with a left-top anchor.
                    lPin = New SdoPoint(cp.Shape.Pin.X, cp.Shape.Pin.Y)


                    strClText = "[" & (cp.Master.IndexOf + 1).ToString & "]"

                    clText = _sdoPage.Shapes.AddText(lPin.X, lPin.Y, strClText, 14)
                    lPin.X = lPin.X - 25
                    lPin.Y = lPin.Y - 20
                    clText.PinType = SdoShapePinTypes.LeftTop
                    clText.Pin = lPin

                    clText.TextFontName = SpgDrawingConfig.InformationFontName '"ＭＳ ゴシック"

                    clText.TextFontHeight = 15
                    clText.TextColor = System.Drawing.Color.DarkGreen
                    clText.Refresh()

                End If

            Next

            ' These comment variables are reset once before the tube loop, while the per-tube
            ' shape variables are cleared inside it.
            Dim comTubeLengthText As Comment
            comTubeLengthText = Nothing
            gazNameComment = Nothing
            liqNameComment = Nothing
            disNameComment = Nothing
            '---------------- NOTE:リニューアル追加_20120616----------------
            Dim refrigerantDesign_Flg As Integer
            ' The 3-way layout is used only in リニューアル mode when the division exists and is 3-way.
            ' Every other case takes the two-line layout further down.
            If Me.OperationMode = OperationModeKeys.リニューアル AndAlso Not (Me.OutdoorUnitDivision Is Nothing) AndAlso _
                Me.OutdoorUnitDivision.Is3way = True Then
                refrigerantDesign_Flg = 1
            Else
                refrigerantDesign_Flg = 0
            End If


            '下段に名前の表示用'
            Dim textFontName_tube As String = SpgDrawingConfig.InformationFontName
            Dim textFontHeight_tube As Single = 18 'NOTE:配管文字-1_2nd_20120928 変更 フォント設定_20101105
            Dim textColor_Renewal As System.Drawing.Color = SpgDrawingConfig.RenewalText_Blue
            Dim textFontName_Renewal As String = SpgDrawingConfig.RenewalFontName
            Dim textFontHeight_Renewal As Single
            ' The renewal font height follows the 2-way or 3-way setting. It may be overridden by
            ' the scan below.
            textFontHeight_Renewal = IIf(refrigerantDesign_Flg = 1, SpgDrawingConfig.RenewalFontHeight_3Way, SpgDrawingConfig.RenewalFontHeight_2Way)
            Dim textColor_RenewalRed As System.Drawing.Color = SpgDrawingConfig.RenewalText_Red
            '---------------- NOTE:リニューアル追加_20120616----------------

            For Each pTube As Tube In _tubes
                ' The first tube whose size text differs from the default font name or height sets
                ' the font used for all tube texts, including the renewal height. In 通常 mode its
                ' colour is adopted too. The scan stops at that tube, and tubes matching the
                ' defaults are skipped.
                With pTube
                    If pTube.SizeText IsNot Nothing Then
                        With pTube.SizeText.Shape
                            ' This test uses a non-short-circuit Or, so both font properties are
                            ' read even when the name already differs.
                            If (.TextFontName <> textFontName_tube) Or (.TextFontHeight <> textFontHeight_tube) Then
                                textFontName_tube = .TextFontName
                                textFontHeight_tube = .TextFontHeight
                                textFontHeight_Renewal = textFontHeight_tube
                                'NOTE:リニューアル追加_20120616
                                If _operationMode <> OperationModeKeys.通常 Then
                                    Exit For
                                End If
                                If (.TextColor <> textColor_Renewal) Then textColor_Renewal = .TextColor
                                Exit For
                            End If
                        End With
                    End If
                End With
            Next

            ' For each drawn tube, GetSdoPolylineHalfPoint returns the polyline's midpoint.
            ' lineDirection is given no other value in this method, and the branches below read it
            ' after this call.
            For Each ta In Me.Tubes

                'テキスト表示'
                If ta.Shape IsNot Nothing Then

                    '線のポイントから中心点を取得する'
                    itemHalfPoint = _root.MainWindow.SdoWrapper.GetSdoPolylineHalfPoint(ta.Shape, lineDirection)
                    lengthTextSize = Nothing

                    '本数表記が存在しない場合'
                    lengthText = ""
                    gazNames = Nothing
                    liqNames = Nothing
                    gazNameLine = Nothing
                    liqNameLine = Nothing
                    disNames = Nothing
                    disNameLine = Nothing
                    Dim lengthPin As SdoPoint

                    'NOTE:_20140122仕様確認依頼_345
                    If Me.OperationMode = OperationModeKeys.リニューアル Then
                        ' In リニューアル mode the length text is only the bracketed length, for example
                        ' 12.34 gives "[12.3]". A zero or negative length gives a single space.
                        If ta.Length > 0 Then
                            lengthText = "[" & ta.Length.ToString("0.0") & "]"
                        Else
                            lengthText = " "

                        End If
                    Else
                        ' In other modes the master text comes first, or "?" when the tube has no
                        ' master, followed by ":" and the bracketed length when the length is
                        ' positive. For example, "A:[12.3]".
                        lengthText = If(ta.Master IsNot Nothing, ta.Master.Text, "?")
                        If ta.Length > 0 Then
                            lengthText = lengthText & ":" & "[" & ta.Length.ToString("0.0") & "]"

                        End If
                    End If


                    'NOTE:配管表記の⽅向の改修_20111012
                    If Me.OperationMode = OperationModeKeys.リニューアル AndAlso refrigerantDesign_Flg = 0 Then
                        ' In 2-way リニューアル mode, three line breaks are appended after the length.
                        ' This makes the length shape taller, so its width and height leave room
                        ' beside the gas and liquid texts.
                        lengthText = lengthText & vbCrLf & vbCrLf & vbCrLf

                    End If

                    ' A requested reset clears the tube's texts through ClearPipeSizeTexts before
                    ' the create-or-update branches run. The flag is then cleared so the reset
                    ' happens only once.
                    If ta.SizeTextResetFlg Then
                        ClearPipeSizeTexts(ta, False)
                        ta.SizeTextResetFlg = False '' NOTE:20120503_トラブル報告対応
                    End If


                    '表現方法___配管サイズ高さ位置___呼番表記座標_配管サイズ
                    If refrigerantDesign_Flg = 1 Then      'リニューアルかつフラグ＝１(3way設計)

                        '初回登録'
                        If ta.SizeText Is Nothing Then

                            ' This branch covers the 3-way layout when the tube has no size text
                            ' yet. The midpoint is adjusted first, then the length text is
                            ' anchored at its left-top corner there.
                            Dim lPinType As SdoShapePinTypes
                            lPinType = SdoShapePinTypes.LeftTop

                            '文字位置の計算'

                            'NOTE:_リニューアル寸法表示座標_20120417
                            '表記位置
                            If lineDirection = LineDirectionKeys.Horizontal Then
                                ' On level tubes, main tubes lift the text by 3. Other tubes lower
                                ' it by 10 times 3.75 (37.5) for _3Way tubes or 10 times 2.5 (25)
                                ' otherwise. All level tubes then shift 20 left.
                                If ta.IsMainTube Then
                                    'NOTE:⾨型設置で本管表記が重ならないように表記場所の1部変更_20140328
                                    itemHalfPoint.Y = itemHalfPoint.Y - 3 ' 既存コード
                                Else
                                    itemHalfPoint.Y = itemHalfPoint.Y + 10 * If(ta.Type = TubeTypes._3Way, 3.75, 2.5) '' NOTE:リニューアル表現 配管サイズ位置修正_20130725
                                End If
                                itemHalfPoint.X = itemHalfPoint.X - 20
                            Else
                                ' On vertical tubes within 7.5 of the right paper edge, the text
                                ' moves 40 left. Otherwise it goes to the right of the tube:
                                ' +30/+27.5 for tubes connected to an outdoor unit, +5/+10 for the
                                ' rest.
                                If itemHalfPoint.X + 7.5 > _sdoPage.PaperSize.Width Then
                                    itemHalfPoint.X = itemHalfPoint.X - 40
                                    itemHalfPoint.Y = itemHalfPoint.Y + 2
                                Else
                                    If ta.IsConnectOutdoorUnit Then
                                        itemHalfPoint.X = itemHalfPoint.X + 30
                                        itemHalfPoint.Y = itemHalfPoint.Y + 27.5
                                    Else
                                        itemHalfPoint.X = itemHalfPoint.X + 5
                                        itemHalfPoint.Y = itemHalfPoint.Y + 10
                                    End If
                                End If
                            End If

                            ' The length text is created on layer 102 and linked to the tube
                            ' through ta.SizeText. The gas, discharge and liquid texts below are
                            ' stacked from this shape's pin.
                            lengthTextSize = _sdoPage.Shapes.AddText(itemHalfPoint.X, itemHalfPoint.Y, lengthText, 102)
                            lengthTextSize.PinType = lPinType
                            lengthTextSize.TextFontName = textFontName_tube
                            lengthTextSize.FillColor = SpgDrawingConfig.PaperColor
                            lengthTextSize.TextFontHeight = textFontHeight_Renewal
                            lengthTextSize.TextColor = textColor_Renewal

                            comTubeLengthText = _comments.Add()
                            comTubeLengthText.Shape = lengthTextSize
                            '配管寸法テキストを修正
                            comTubeLengthText.OwnerObject = ta
                            comTubeLengthText.Status = CommentStatusKeys.Tube_LengthText

                            'Shapeのタグに関連付ける
                            lengthTextSize.Tag = comTubeLengthText

                            '初めて、関連付けを行う'
                            ta.SizeText = comTubeLengthText
                            'NOTE:20101108_2
                            lengthTextSize.PinType = SdoShapePinTypes.LeftTop

                            '始めて作成した場合は、既存を初期化'
                            lengthPin = lengthTextSize.Pin
                            ' Each sub-text steps the Y value down by one renewal font height. For
                            ' example, a pin Y of 200 with height 10 gives gas at 190, discharge
                            ' at 180 and liquid at 170 for _3Way tubes. Without the discharge
                            ' line, liquid is at 180.
                            gazNameLine = New SdoPoint(lengthPin.X, lengthPin.Y - textFontHeight_Renewal)

                            gazNames = _sdoPage.Shapes.AddText(gazNameLine.X, gazNameLine.Y, ta.textG, 102)
                            gazNames.PinType = SdoShapePinTypes.LeftTop
                            gazNames.Width = lengthTextSize.Width
                            gazNames.TextFontName = textFontName_Renewal '"ＭＳ ゴシック"
                            gazNames.TextFontHeight = textFontHeight_Renewal

                            'NOTE:リニューアル表現_仕様_20120808(20120816) [3]
                            gazNames.TextColor = If(ta.gazNoMach, textColor_RenewalRed, textColor_Renewal)
                            gazNames.MoveLocked = True

                            gazNameComment = _comments.Add()
                            gazNameComment.Shape = gazNames
                            gazNameComment.OwnerObject = ta
                            gazNameComment.Status = CommentStatusKeys.Tube_RenewalGaz
                            gazNames.Tag = gazNameComment

                            ta.GazSizeText = gazNameComment

                            ' Only _3Way tubes get the discharge text. disNameLine stays Nothing
                            ' otherwise, so the liquid line below picks its base on the same _3Way
                            ' test.
                            If ta.Type = TubeTypes._3Way Then
                                disNameLine = New SdoPoint(lengthTextSize.Pin.X, gazNameLine.Y - textFontHeight_Renewal)
                                disNames = _sdoPage.Shapes.AddText(disNameLine.X, disNameLine.Y, ta.textD, 102)
                                disNames.PinType = SdoShapePinTypes.LeftTop
                                disNames.Width = lengthTextSize.Width
                                disNames.TextFontName = textFontName_Renewal '"ＭＳ ゴシック"
                                disNames.TextFontHeight = textFontHeight_Renewal
                                'NOTE:リニューアル表現_仕様_20120808(20120816) [3]
                                disNames.TextColor = If(ta.disNoMatch, textColor_RenewalRed, textColor_Renewal)
                                disNames.MoveLocked = True

                                disNameComment = _comments.Add()
                                disNameComment.Shape = disNames
                                disNameComment.OwnerObject = ta
                                disNameComment.Status = CommentStatusKeys.Tube_RenewalDischarge
                                disNames.Tag = disNameComment

                                ta.DischargeText = disNameComment

                            End If

                            ' The liquid line sits below the discharge line for _3Way tubes and
                            ' directly below the gas line otherwise.
                            If ta.Type = TubeTypes._3Way Then
                                liqNameLine = New SdoPoint(lengthTextSize.Pin.X, disNameLine.Y - textFontHeight_Renewal) '線のPINの設定
                            Else
                                liqNameLine = New SdoPoint(lengthTextSize.Pin.X, gazNameLine.Y - textFontHeight_Renewal)
                            End If


                            liqNames = _sdoPage.Shapes.AddText(liqNameLine.X, liqNameLine.Y, ta.textL, 102)
                            liqNames.PinType = SdoShapePinTypes.LeftTop
                            liqNames.Width = lengthTextSize.Width
                            liqNames.TextFontName = textFontName_Renewal '"ＭＳ ゴシック"
                            liqNames.TextFontHeight = textFontHeight_Renewal
                            'NOTE:リニューアル表現_仕様_20120808(20120816) [3]
                            liqNames.TextColor = If(ta.liqNoMach, textColor_RenewalRed, textColor_Renewal)
                            liqNames.MoveLocked = True

                            liqNameComment = _comments.Add()
                            liqNameComment.Shape = liqNames
                            liqNameComment.OwnerObject = ta
                            liqNameComment.Status = CommentStatusKeys.Tube_RenewalLiquid
                            liqNames.Tag = liqNameComment

                            ta.LiquidSizeText = liqNameComment

                        Else

                            ' This branch handles a 3-way tube whose length text already exists.
                            ' It keeps the user's position: the sub-texts are re-pinned from the
                            ' length text's current pin every refresh, so they follow wherever it
                            ' was moved.
                            ta.SizeText.Status = CommentStatusKeys.Tube_LengthText

                            lengthTextSize = ta.SizeText.Shape

                            lengthTextSize.TextFontName = textFontName_Renewal
                            lengthTextSize.TextFontHeight = textFontHeight_Renewal     '配管リニユーをPinに対応させると表記遅くなるかも
                            lengthTextSize.TextColor = textColor_Renewal
                            'APIから取得できるようにする'
                            lengthTextSize.Text = lengthText
                            lengthTextSize.FillColor = SpgDrawingConfig.PaperColor
                            ' The length text stays movable, while the sub-texts are locked.
                            ' Moving the length text and refreshing is therefore how the whole
                            ' stack is repositioned.
                            lengthTextSize.MoveLocked = False

                            '配管サイズテキストの位置'
                            lengthTextSize.PinType = SdoShapePinTypes.LeftTop

                            lengthPin = lengthTextSize.Pin
                            ' The gas, discharge and liquid offsets are the same one-font-height
                            ' steps used when the texts were first created.
                            gazNameLine = New SdoPoint(lengthPin.X, lengthPin.Y - textFontHeight_Renewal)

                            If ta.GazSizeText Is Nothing Then

                                gazNames = _sdoPage.Shapes.AddText(gazNameLine.X, gazNameLine.Y, ta.textG, 102)
                                gazNameComment = _comments.Add()
                                gazNameComment.Shape = gazNames
                                gazNameComment.OwnerObject = ta
                                gazNameComment.Status = CommentStatusKeys.Tube_RenewalGaz
                                gazNames.Tag = gazNameComment

                                ta.GazSizeText = gazNameComment

                            Else

                                gazNames = ta.GazSizeText.Shape
                                gazNames.Pin = gazNameLine
                                gazNames.Text = ta.textG
                            End If

                            gazNames.Width = lengthTextSize.Width
                            gazNames.TextFontName = textFontName_Renewal '"ＭＳ ゴシック"
                            gazNames.TextFontHeight = textFontHeight_Renewal

                            'NOTE:リニューアル表現_仕様_20120808(20120816) [3]
                            gazNames.TextColor = If(ta.gazNoMach, textColor_RenewalRed, textColor_Renewal)
                            gazNames.MoveLocked = True
                            gazNames.PinType = SdoShapePinTypes.LeftTop

                            If ta.Type = TubeTypes._3Way Then

                                disNameLine = New SdoPoint(lengthTextSize.Pin.X, gazNameLine.Y - textFontHeight_Renewal)

                                If ta.DischargeText Is Nothing Then

                                    disNames = _sdoPage.Shapes.AddText(disNameLine.X, disNameLine.Y, ta.textD, 102)
                                    disNameComment = _comments.Add()
                                    disNameComment.Shape = disNames
                                    disNameComment.OwnerObject = ta
                                    disNameComment.Status = CommentStatusKeys.Tube_RenewalDischarge
                                    disNames.Tag = disNameComment

                                    ta.DischargeText = disNameComment

                                Else

                                    disNames = ta.DischargeText.Shape
                                    disNames.Pin = disNameLine
                                    disNames.Text = ta.textD
                                End If

                                disNames.Width = lengthTextSize.Width
                                disNames.TextFontName = textFontName_Renewal '"ＭＳ ゴシック"

                                disNames.TextFontHeight = textFontHeight_Renewal

                                'NOTE:リニューアル表現_仕様_20120808(20120816) [3]
                                disNames.TextColor = If(ta.disNoMatch, textColor_RenewalRed, textColor_Renewal)
                                disNames.MoveLocked = True
                                disNames.PinType = SdoShapePinTypes.LeftTop

                            End If

                            If ta.Type = TubeTypes._3Way Then
                                liqNameLine = New SdoPoint(lengthTextSize.Pin.X, disNameLine.Y - textFontHeight_Renewal)
                            Else
                                liqNameLine = New SdoPoint(lengthTextSize.Pin.X, gazNameLine.Y - textFontHeight_Renewal)
                            End If

                            If ta.LiquidSizeText Is Nothing Then

                                liqNames = _sdoPage.Shapes.AddText(liqNameLine.X, liqNameLine.Y, ta.textL, 102)
                                liqNameComment = _comments.Add()
                                liqNameComment.Shape = liqNames
                                liqNameComment.OwnerObject = ta
                                liqNameComment.Status = CommentStatusKeys.Tube_RenewalLiquid
                                liqNames.Tag = liqNameComment

                                ta.LiquidSizeText = liqNameComment

                            Else

                                liqNames = ta.LiquidSizeText.Shape
                                liqNames.Pin = liqNameLine
                                liqNames.Text = ta.textL
                            End If

                            liqNames.Width = lengthTextSize.Width
                            liqNames.TextFontName = textFontName_Renewal '"ＭＳ ゴシック"

                            liqNames.TextFontHeight = textFontHeight_Renewal

                            'NOTE:リニューアル表現_仕様_20120808(20120816) [3]
                            liqNames.TextColor = If(ta.liqNoMach, textColor_RenewalRed, textColor_Renewal)
                            liqNames.MoveLocked = True
                            liqNames.PinType = SdoShapePinTypes.LeftTop

                        End If

                    Else

                        ' The non-3-way path starts here. moveFlg marks a single indoor unit of a
                        ' PAC_UX4 設備用 group fed directly by this tube when the set unit size is
                        ' 850, 1120 or 1400. moveFlg2 marks outdoor-connected tubes of the リニューアル
                        ' group with more than one outdoor unit.
                        moveFlg = False
                        moveFlg2 = False

                        ' All four conditions must hold for moveFlg: a division exists, there is
                        ' exactly one indoor unit, the group key matches, and the tube's single
                        ' out-item is that IndoorUnit.
                        If OutdoorUnitDivision IsNot Nothing AndAlso _indoorUnits.Count = 1 Then
                            If GroupKey = OutdoorUnitGroupKeys.PAC_UX4_設備用 OrElse _
                            GroupKey = OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル Then

                                If ta.OutItems.Count = 1 AndAlso _
                                TypeOf ta.OutItems.Item(0) Is IndoorUnit AndAlso SetOutdoorUnit IsNot Nothing Then

                                    Select Case SetOutdoorUnit.UnitSize

                                        Case 850, 1120, 1400

                                            moveFlg = True

                                    End Select
                                End If
                            End If
                        End If

                        ' moveFlg2 only lowers the vertical-tube text offset further down in the
                        ' first-registration path.
                        If GroupKey = OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル AndAlso _
                            _outdoorUnits.Count > 1 AndAlso _
                            ta.IsConnectOutdoorUnit Then
                            moveFlg2 = True
                        End If

                        '初回登録'
                        If ta.SizeText Is Nothing Then

                            'NOTE:寸法線のコメントテキスト邪魔なので標準寸法だと消しました_仕様_20121021_加筆
                            lengthTextSize = _sdoPage.Shapes.AddText(itemHalfPoint.X, itemHalfPoint.Y, lengthText, 102)
                            lengthTextSize.TextFontName = textFontName_tube
                            lengthTextSize.FillColor = SpgDrawingConfig.PaperColor
                            lengthTextSize.TextFontHeight = If(OperationMode = OperationModeKeys.リニューアル, textFontHeight_Renewal, textFontHeight_tube)
                            lengthTextSize.TextColor = textColor_Renewal

                            ' For the moveFlg case, the text is tied to the indoor unit's two
                            ' function points. If the unit does not have exactly two, the text
                            ' stays at the midpoint with the default anchor.
                            If moveFlg = True Then

                                '二分割室内の場合'
                                '室内機と管の接続部の座標を取得'

                                Dim dvid As IndoorUnit = CType(ta.OutItems.Item(0), IndoorUnit)

                                '二分割室内機配管寸法表記分かれる不具合対応'
                                If dvid.Shape.FunctionPoints.Count = 2 Then ' <- == の吸い込み方向の可能形がある'

                                    Dim intershap As Boolean
                                    Dim endPoint As SdoPoint
                                    Dim pinPoint As SdoPoint
                                    Dim tubePin_temp As SdoPoint
                                    Dim tubePin As SdoPoint
                                    intershap = False

                                    ' Whichever function point lies on the tube's vertices,
                                    ' endpoints included, is matched. intershap becomes true when
                                    ' the matched point has the smaller X of the two. If neither
                                    ' point matches, it stays false.
                                    endPoint = dvid.Shape.FunctionPoints.Item(0).Location          '始点
                                    pinPoint = dvid.Shape.FunctionPoints.Item(1).Location          '終端

                                    'Xの場合の関連付け'
                                    tubePin_temp = New SdoPoint(0, 0)
                                    If ta.Shape.Vertexes.Contains(endPoint, True) Then              'Trueは端点も含める'
                                        tubePin_temp = endPoint
                                        intershap = endPoint.X < pinPoint.X

                                    ElseIf ta.Shape.Vertexes.Contains(pinPoint, True) Then

                                        tubePin_temp = pinPoint
                                        intershap = endPoint.X > pinPoint.X

                                    End If

                                    ' The text is anchored next to vertex 1, or next to the
                                    ' second-to-last vertex when the last vertex is the matched
                                    ' point. This keeps it away from the unit connection.
                                    tubePin = ta.Shape.Vertexes.Item(1)
                                    '終端と始点が一致している場合、ひとつ前の点とする
                                    If ta.Shape.Vertexes.Item(ta.Shape.Vertexes.Count - 1).Identical(tubePin_temp) Then
                                        tubePin = ta.Shape.Vertexes.Item(ta.Shape.Vertexes.Count - 2)
                                    End If

                                    ' When the matched point is the left one, the text sits 5 left
                                    ' of the anchor, right-aligned with a RightBottom anchor.
                                    ' Otherwise it sits 5 right, left-aligned with a LeftBottom
                                    ' anchor.
                                    If intershap = True Then

                                        tubePin.X = tubePin.X - 5
                                        lengthTextSize.Pin = tubePin
                                        lengthTextSize.PinType = SdoShapePinTypes.RightBottom
                                        lengthTextSize.TextHAligin = SdoTextHAlignTypes.右揃え

                                    Else

                                        tubePin.X = tubePin.X + 5
                                        lengthTextSize.Pin = tubePin
                                        lengthTextSize.PinType = SdoShapePinTypes.LeftBottom
                                        lengthTextSize.TextHAligin = SdoTextHAlignTypes.左揃え

                                    End If

                                End If

                            Else

                                '本体とは別にテキストを作成する'

                                '表記位置'

                                If lineDirection = LineDirectionKeys.Horizontal Then
                                    ' On level tubes, main tubes get text centred 3 above the
                                    ' midpoint on a CenterBottom anchor. Other tubes get it 3
                                    ' below on a CenterTop anchor, and in リニューアル mode it is first
                                    ' shifted 14 left.
                                    If ta.IsMainTube Then
                                        lengthTextSize.Pin = New SdoPoint(itemHalfPoint.X, itemHalfPoint.Y - 3)

                                        lengthTextSize.PinType = SdoShapePinTypes.CenterBottom
                                    Else
                                        ' The 14-unit left shift applies only in リニューアル mode,
                                        ' before the Y offset of 3 is added.
                                        If OperationMode = OperationModeKeys.リニューアル Then
                                            ' 垂直配管に隣接する配管の寸法を垂直配管と重なるようにする。
                                            itemHalfPoint.X = itemHalfPoint.X - 14
                                        End If

                                        lengthTextSize.Pin = New SdoPoint(itemHalfPoint.X, itemHalfPoint.Y + 3)

                                        lengthTextSize.PinType = SdoShapePinTypes.CenterTop
                                    End If
                                Else

                                    ' On vertical tubes near the right paper edge, the text is
                                    ' placed wholly left of the line by its width plus 7.5. In
                                    ' リニューアル mode it is also lowered by 2 in Y.
                                    If itemHalfPoint.X + 7.5 > _sdoPage.PaperSize.Width Then

                                        If OperationMode = OperationModeKeys.リニューアル Then
                                            itemHalfPoint.Y = itemHalfPoint.Y + 2
                                        End If

                                        lengthTextSize.Pin = New SdoPoint(itemHalfPoint.X - lengthTextSize.Width - 7.5, itemHalfPoint.Y)
                                    Else

                                        If OperationMode = OperationModeKeys.リニューアル Then
                                            ' In リニューアル mode a vertical tube's text moves by
                                            ' 20/2.5 = 8 in Y. With moveFlg2, 17.5/2.5 = 7 is
                                            ' taken back, for a net of 1. The text is then placed
                                            ' 5 to the right.
                                            itemHalfPoint.Y = itemHalfPoint.Y + 20 / 2.5
                                            If moveFlg2 = True Then
                                                itemHalfPoint.Y = itemHalfPoint.Y - 17.5 / 2.5
                                            End If
                                        End If
                                        lengthTextSize.Pin = New SdoPoint(itemHalfPoint.X + 5, itemHalfPoint.Y)
                                    End If

                                    'NOTE:寸法表記位置指定_20130422
                                    lengthTextSize.PinType = SdoShapePinTypes.LeftMiddle

                                End If

                            End If


                            '寸法線の表示位置'

                            comTubeLengthText = _comments.Add()
                            ' The new comment links the length shape, the tube and status
                            ' Tube_LengthText. ta.SizeText lets later refreshes take the update
                            ' branch.
                            comTubeLengthText.Shape = lengthTextSize
                            '配管寸法テキストを修正
                            comTubeLengthText.OwnerObject = ta
                            comTubeLengthText.Status = CommentStatusKeys.Tube_LengthText

                            'Shapeのタグに関連付ける
                            lengthTextSize.Tag = comTubeLengthText

                            '初めて、関連付けを行う'
                            ta.SizeText = comTubeLengthText

                            ' リニューアル mode converts centred anchors to left ones, so the sub-texts
                            ' can align to the length text's left edge. Other modes convert
                            ' left-top and left-bottom anchors to centred ones, unless the
                            ' two-function-point placement set them.
                            If Me.OperationMode = OperationModeKeys.リニューアル Then
                                If lengthTextSize.PinType = SdoShapePinTypes.CenterBottom Then lengthTextSize.PinType = SdoShapePinTypes.LeftBottom
                                If lengthTextSize.PinType = SdoShapePinTypes.CenterTop Then lengthTextSize.PinType = SdoShapePinTypes.LeftTop
                            Else
                                If moveFlg = False Then
                                    If lengthTextSize.PinType = SdoShapePinTypes.LeftBottom Then lengthTextSize.PinType = SdoShapePinTypes.CenterBottom
                                    If lengthTextSize.PinType = SdoShapePinTypes.LeftTop Then lengthTextSize.PinType = SdoShapePinTypes.CenterTop
                                End If
                            End If


                            ' On first creation in リニューアル mode, gas text is placed one font height
                            ' past the length pin in Y, and liquid text at the length pin itself.
                            If OperationMode = OperationModeKeys.リニューアル Then
                                '始めて作成した場合は、既存を初期化'
                                lPin = lengthTextSize.Pin
                                gazNameLine = New SdoPoint(lPin.X, lPin.Y + textFontHeight_Renewal)

                                gazNames = _sdoPage.Shapes.AddText(gazNameLine.X, gazNameLine.Y, ta.textG, 102)

                                ' Sub-text anchors mirror the length text's anchor. LeftMiddle
                                ' maps to LeftTop, and RightBottom also gets right alignment so
                                ' the sub-texts line up with right-aligned length text.
                                Select Case lengthTextSize.PinType
                                    Case SdoShapePinTypes.LeftBottom
                                        gazNames.PinType = SdoShapePinTypes.LeftBottom
                                    Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftTop
                                        gazNames.PinType = SdoShapePinTypes.LeftTop
                                    Case SdoShapePinTypes.RightBottom
                                        gazNames.PinType = SdoShapePinTypes.RightBottom
                                        gazNames.TextHAligin = SdoTextHAlignTypes.右揃え
                                End Select

                                gazNames.Width = lengthTextSize.Width
                                gazNames.TextFontName = textFontName_Renewal '"ＭＳ ゴシック"

                                gazNames.TextFontHeight = textFontHeight_Renewal
                                gazNames.TextColor = If(ta.gazNoMach, textColor_RenewalRed, textColor_Renewal)
                                gazNames.MoveLocked = True

                                gazNameComment = _comments.Add()
                                gazNameComment.Shape = gazNames
                                gazNameComment.OwnerObject = ta
                                gazNameComment.Status = CommentStatusKeys.Tube_RenewalGaz
                                gazNames.Tag = gazNameComment

                                ta.GazSizeText = gazNameComment

                                lPin = lengthTextSize.Pin
                                ' The liquid text starts exactly at the length text pin. With a
                                ' matching anchor it overlaps the length text's area, and the
                                ' extra blank lines appended to the length text earlier leave room
                                ' for it.
                                liqNameLine = New SdoPoint(lPin.X, lPin.Y)

                                liqNames = _sdoPage.Shapes.AddText(liqNameLine.X, liqNameLine.Y, ta.textL, 102)

                                Select Case lengthTextSize.PinType
                                    Case SdoShapePinTypes.LeftBottom
                                        liqNames.PinType = SdoShapePinTypes.LeftBottom
                                    Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftTop
                                        liqNames.PinType = SdoShapePinTypes.LeftTop
                                    Case SdoShapePinTypes.RightBottom
                                        liqNames.PinType = SdoShapePinTypes.RightBottom
                                        liqNames.TextHAligin = SdoTextHAlignTypes.右揃え
                                End Select

                                liqNames.Width = lengthTextSize.Width
                                liqNames.TextFontName = textFontName_Renewal
                                liqNames.TextFontHeight = textFontHeight_Renewal
                                liqNames.TextColor = If(ta.liqNoMach, textColor_RenewalRed, textColor_Renewal)
                                liqNames.MoveLocked = True

                                liqNameComment = _comments.Add()
                                liqNameComment.Shape = liqNames
                                liqNameComment.OwnerObject = ta
                                liqNameComment.Status = CommentStatusKeys.Tube_RenewalLiquid
                                liqNames.Tag = liqNameComment

                                ta.LiquidSizeText = liqNameComment

                            End If
                        Else
                            'NOTE:配管文字_フォント設定_20101105
                            '既存のコメントがある場合
                            ta.SizeText.Status = CommentStatusKeys.Tube_LengthText
                            ' This branch handles an existing non-3-way length text. Font, height,
                            ' colour and text are reapplied every refresh, while the user's
                            ' position is kept.
                            lengthTextSize = ta.SizeText.Shape
                            lengthTextSize.TextFontName = If(OperationMode = OperationModeKeys.リニューアル, textFontName_Renewal, textFontName_tube)

                            'NOTE:_20120405配管自動表示
                            lengthTextSize.TextFontHeight = If(OperationMode = OperationModeKeys.リニューアル, textFontHeight_Renewal, textFontHeight_tube)
                            'NOTE:リニューアル表現_仕様_20120808(20120816) [4]
                            lengthTextSize.TextColor = textColor_Renewal

                            'APIから取得できるようにする'
                            lengthTextSize.Text = lengthText
                            'NOTE:20110217給気管_20110520
                            If ta.Length = 0 Then
                                ' A zero-length tube gets a transparent fill so its text does not
                                ' hide the drawing beneath it. Other tubes get the paper colour.
                                lengthTextSize.FillColor = System.Drawing.Color.Transparent
                            Else
                                lengthTextSize.FillColor = SpgDrawingConfig.PaperColor
                            End If

                            ' The anchor conversion here matches the one done at creation. Outside
                            ' リニューアル mode and without moveFlg, ClearPipeSizeTexts(ta, True) is
                            ' also called on every refresh.
                            If OperationMode = OperationModeKeys.リニューアル Then

                                ' NOTE:配管テキスト文字の表示位置修正_20131209
                                Select Case lengthTextSize.PinType

                                    Case SdoShapePinTypes.CenterBottom
                                        lengthTextSize.PinType = SdoShapePinTypes.LeftBottom

                                    Case SdoShapePinTypes.CenterTop
                                        lengthTextSize.PinType = SdoShapePinTypes.LeftTop

                                End Select
                            Else
                                If moveFlg = False Then
                                    ' NOTE:配管テキスト文字の表示位置修正_20131209
                                    Select Case lengthTextSize.PinType
                                        Case SdoShapePinTypes.LeftBottom
                                            lengthTextSize.PinType = SdoShapePinTypes.CenterBottom
                                        Case SdoShapePinTypes.LeftTop
                                            lengthTextSize.PinType = SdoShapePinTypes.CenterTop
                                    End Select

                                    ' NOTE:冷房改修時バルブと配管の文字のかぶり修正_20130222
                                    ClearPipeSizeTexts(ta, True)

                                End If
                            End If

                            '補助テキストの移動'
                            'NOTE:リニューアル表現_20120523
                            If OperationMode = OperationModeKeys.リニューアル Then

                                ' In リニューアル mode the gas and liquid texts are re-pinned from the
                                ' current length pin. With moveFlg, gas sits one height lower in Y
                                ' and liquid two heights lower.
                                If moveFlg = True Then

                                    '二分割室内の場合'
                                    lPin = lengthTextSize.Pin
                                    gazNameLine = New SdoPoint(lPin.X, lPin.Y - textFontHeight_Renewal)

                                ElseIf lineDirection = LineDirectionKeys.Horizontal AndAlso ta.IsMainTube = False Then

                                    lPin = lengthTextSize.Pin
                                    gazNameLine = New SdoPoint(lPin.X, lPin.Y + textFontHeight_Renewal) '移動先の決定'

                                Else
                                    ' For other tubes the gas line depends on the length anchor.
                                    ' Bottom anchors use Y minus the height, LeftMiddle uses Y
                                    ' minus half the height, and LeftTop uses Y plus the height.
                                    ' Any other anchor keeps the initial Y minus the height.
                                    lPin = lengthTextSize.Pin
                                    strLinePHeightOffset = lPin.Y - textFontHeight_Renewal
                                    ' For example, a LeftMiddle pin at Y 100 with height 10 puts
                                    ' gas at 95 and, through the else branch below, liquid at 85.
                                    Select Case lengthTextSize.PinType

                                        Case SdoShapePinTypes.LeftBottom, SdoShapePinTypes.RightBottom

                                            lPin = lengthTextSize.Pin
                                            strLinePHeightOffset = lPin.Y - textFontHeight_Renewal
                                        Case SdoShapePinTypes.LeftMiddle
                                            lPin = lengthTextSize.Pin
                                            strLinePHeightOffset = lPin.Y - textFontHeight_Renewal / 2
                                        Case SdoShapePinTypes.LeftTop
                                            lPin = lengthTextSize.Pin
                                            strLinePHeightOffset = lPin.Y + textFontHeight_Renewal
                                    End Select
                                    lPin = lengthTextSize.Pin
                                    gazNameLine = New SdoPoint(lPin.X, strLinePHeightOffset)


                                End If

                                'NOTE:リニューアル追加_20120806
                                If ta.GazSizeText Is Nothing Then

                                    gazNames = _sdoPage.Shapes.AddText(gazNameLine.X, gazNameLine.Y, ta.textG, 102)

                                    gazNameComment = _comments.Add()
                                    gazNameComment.Shape = gazNames
                                    gazNameComment.OwnerObject = ta
                                    gazNameComment.Status = CommentStatusKeys.Tube_RenewalGaz
                                    gazNames.Tag = gazNameComment
                                    ta.GazSizeText = gazNameComment

                                Else

                                    gazNames = ta.GazSizeText.Shape
                                    gazNames.Pin = gazNameLine
                                    gazNames.Text = ta.textG
                                End If

                                gazNames.Width = lengthTextSize.Width
                                gazNames.TextFontName = textFontName_Renewal '"ＭＳ ゴシック"
                                gazNames.TextFontHeight = textFontHeight_Renewal
                                'NOTE:リニューアル表現_仕様_20120808(20120816) [3]
                                gazNames.TextColor = If(ta.gazNoMach, textColor_RenewalRed, textColor_Renewal)
                                gazNames.MoveLocked = True

                                ' NOTE:配管テキスト文字の表示位置修正_20131209/20140123
                                ' NOTE:⼆分割内の寸法表示位置修正_20140123
                                Select Case lengthTextSize.PinType
                                    Case SdoShapePinTypes.LeftBottom : gazNames.PinType = SdoShapePinTypes.LeftBottom
                                    Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftTop : gazNames.PinType = SdoShapePinTypes.LeftTop
                                    Case SdoShapePinTypes.RightBottom : gazNames.PinType = SdoShapePinTypes.RightBottom
                                End Select

                                ' Liquid placement follows the same three cases as gas. For level
                                ' non-main tubes, liquid sits at the length pin itself.
                                If moveFlg = True Then
                                    '二分割室内の場合'
                                    lPin = lengthTextSize.Pin

                                    liqNameLine = New SdoPoint(lPin.X, lPin.Y - textFontHeight_Renewal * 2)
                                ElseIf lineDirection = LineDirectionKeys.Horizontal AndAlso ta.IsMainTube = False Then
                                    lPin = lengthTextSize.Pin
                                    liqNameLine = New SdoPoint(lPin.X, lPin.Y)
                                Else
                                    ' In the general case, liquid is always one font height lower
                                    ' in Y than the gas line just computed.
                                    liqNameLine = New SdoPoint(gazNameLine.X, gazNameLine.Y - textFontHeight_Renewal)

                                End If

                                If ta.LiquidSizeText Is Nothing Then

                                    liqNames = _sdoPage.Shapes.AddText(liqNameLine.X, liqNameLine.Y, ta.textL, 102)
                                    liqNameComment = _comments.Add()
                                    liqNameComment.Shape = liqNames
                                    liqNameComment.OwnerObject = ta
                                    liqNameComment.Status = CommentStatusKeys.Tube_RenewalLiquid
                                    liqNames.Tag = liqNameComment

                                    ta.LiquidSizeText = liqNameComment

                                Else

                                    liqNames = ta.LiquidSizeText.Shape
                                    liqNames.Pin = liqNameLine
                                    liqNames.Text = ta.textL
                                End If

                                liqNames.Width = lengthTextSize.Width
                                liqNames.TextFontName = textFontName_Renewal '"ＭＳ ゴシック"
                                liqNames.TextFontHeight = textFontHeight_Renewal
                                'NOTE:リニューアル表現_仕様_20120808(20120816) [3]
                                liqNames.TextColor = If(ta.liqNoMach, textColor_RenewalRed, textColor_Renewal)
                                liqNames.MoveLocked = True

                                ' NOTE:配管テキスト文字の表示位置修正_20131209
                                Select Case lengthTextSize.PinType

                                    Case SdoShapePinTypes.LeftBottom : liqNames.PinType = SdoShapePinTypes.LeftBottom

                                    Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftTop : liqNames.PinType = SdoShapePinTypes.LeftTop

                                    Case SdoShapePinTypes.RightBottom : liqNames.PinType = SdoShapePinTypes.RightBottom

                                End Select

                            End If

                        End If

                    End If

                    '---------------------------フラグ非表示時、要素の後処理-------------------------'
                    If Me.OperationMode = OperationModeKeys.リニューアル Then
                        ' This block runs only in リニューアル mode. Every path above assigns gazNames
                        ' and liqNames in that mode, so neither is Nothing here. Their fills are
                        ' cleared so the stacked texts do not hide each other.
                        gazNames.FillColor = System.Drawing.Color.Transparent
                        liqNames.FillColor = System.Drawing.Color.Transparent
                        gazNames.Refresh()
                        liqNames.Refresh()
                        If refrigerantDesign_Flg = 1 AndAlso Not (disNames Is Nothing) Then disNames.FillColor = System.Drawing.Color.Transparent : disNames.Refresh()

                    End If

                    ' The length text is refreshed last, after every property and position change
                    ' for this tube.
                    lengthTextSize.Refresh()

                    'RAPバルブの表記を追加'
                    If ta.RAPValveShape IsNot Nothing AndAlso ta.RAPValveMaster IsNot Nothing Then
                        'RAPバルブ関連付け
                        ' NOTE:RAPの表記が「B2<1>」ではなく、「B2<1>x2」で表記されるように考慮_20131111
                        If ta.RAPValveMaster.Count > 1 And ta.RAPValveMaster.ReferKey1 <> 0 Then

                            ' As with valves, a RAP master that covers more than one unit and has
                            ' a nonzero ReferKey1 prints the referenced fixed entry's index with
                            ' "x2". Otherwise it prints the master's own index. Both sides of And
                            ' are evaluated.
                            rpTarget = Belsara.FixedDataObjects.FixedDatas.RAPValves.Item(ta.RAPValveMaster.ReferKey1)
                            strClText = "<" & (rpTarget.IndexOf + 1).ToString & ">" & "x2"

                        Else
                            strClText = "<" & (ta.RAPValveMaster.IndexOf + 1).ToString & ">"
                        End If

                        ' The label starts at the valve pin. IsTubeOnPointDirectionVertical picks
                        ' between the two offsets below.
                        lPin = New SdoPoint(ta.RAPValveShape.Pin.X, ta.RAPValveShape.Pin.Y)

                        'クロス配管の場合、大元のOUからの配管を常に横に節約するため、縦配管の位置によって位置調整
                        If IsTubeOnPointDirectionVertical(ta, ta.RAPValveShape.Pin) Then
                            ' On a vertical tube at the valve, the label goes 5 left and 2 down in
                            ' Y. Otherwise it goes 25 right and 15 up in Y. With the RightMiddle
                            ' anchor it ends at that point.
                            lPin.X = lPin.X - 5
                            lPin.Y = lPin.Y + 2
                        Else
                            lPin.X = lPin.X + 25
                            lPin.Y = lPin.Y - 15
                        End If

                        ' RAP labels are added on layer 14 without a comment, like the other
                        ' fitting labels, so they are rebuilt on each call.
                        clText = _sdoPage.Shapes.AddText(lPin.X, lPin.Y, strClText, 14)
                        clText.PinType = SdoShapePinTypes.RightMiddle
                        clText.TextFontName = SpgDrawingConfig.InformationFontName
                        clText.TextFontHeight = 15
                        clText.TextColor = System.Drawing.Color.DarkGreen
                        clText.Refresh()

                    End If

                End If
            Next

            'リニューアルは最後に写真を消す_20120414
            If Me.OperationMode = OperationModeKeys.リニューアル Then

                ' In リニューアル mode the main window counters are refreshed after all tube texts
                ' exist, passing this system's TubingSizeErrorCount.
                _root.MainWindow.PipseDiamJudgeCountRefresh(Me.TubingSizeErrorCount)
                _root.MainWindow.AddOilsRefresh()

                '用語変更'
                _root.MainWindow.AddFreezeGazRefresh()

            End If       'リニューアル追加_20120627

            ' Pruning starts here. Unit comments whose owner is no longer in this system are
            ' removed together with their shapes.
            Dim Delete_Flag As Boolean
            Delete_Flag = False

            'DrawingPageObjectの子要素を走査'
            Dim ct As Integer
            ct = 0
            Dim revDrawingNo As Comment
            Dim ou_ As OutdoorUnit
            Dim iu_ As IndoorUnit
            Dim siu_ As IceThermalStorageUnit

            ' _comments is walked by index. ct advances only when nothing was removed, so after a
            ' removal the same index is read again.
            While ct <= _comments.Count - 1

                ' Comments with no OwnerObject, or with a status not listed below, are left in
                ' place by this loop.
                Delete_Flag = False
                revDrawingNo = _comments.ItemAt(ct)
                'NOTE: 未接続配管キットの文字情報削除不具合_20130919
                If revDrawingNo.OwnerObject IsNot Nothing Then

                    ' The owner is cast to the unit type implied by the status and looked up by
                    ' Key in the matching collection. A status and owner that do not fit together
                    ' would fail the cast.
                    Select Case revDrawingNo.Status

                        Case CommentStatusKeys.OU_DrawingNo, CommentStatusKeys.OU_Comment, CommentStatusKeys.OU_ModelNumber

                            ou_ = CType(revDrawingNo.OwnerObject, OutdoorUnit)

                            ' Membership is tested by Key, not by reference, so a unit still
                            ' present under the same key keeps its comments.
                            If _outdoorUnits.Contains(ou_.Key) = False Then

                                _sdoPage.Shapes.Remove(revDrawingNo.Shape, True)
                                _comments.Remove(revDrawingNo)
                                Delete_Flag = True

                            End If


                        Case CommentStatusKeys.IU_RoomName, CommentStatusKeys.IU_DrawingNo, CommentStatusKeys.IU_Comment, CommentStatusKeys.IU_ModelNumber

                            iu_ = CType(revDrawingNo.OwnerObject, IndoorUnit)

                            If _indoorUnits.Contains(iu_.Key) = False Then

                                _sdoPage.Shapes.Remove(revDrawingNo.Shape, True)
                                _comments.Remove(revDrawingNo)
                                Delete_Flag = True

                            End If


                        Case CommentStatusKeys.SU_ModelNumber

                            siu_ = CType(revDrawingNo.OwnerObject, IceThermalStorageUnit)

                            If _iceThermalStorageUnits.Contains(siu_.Key) = False Then

                                _sdoPage.Shapes.Remove(revDrawingNo.Shape, True)
                                _comments.Remove(revDrawingNo)
                                Delete_Flag = True

                            End If

                    End Select

                End If

                ' Skipping the increment after a removal keeps the loop from jumping over the
                ' comment that now sits at ct.
                If Delete_Flag = False Then
                    ct = ct + 1
                End If

            End While

            ' This loop removes text shapes on layer 102 whose Tag is a Comment with no
            ' OwnerObject.
            Do While True

                Delete_Flag = False

                For Each revInAddText As SdoShape In _sdoPage.Shapes
                    ' Exactly one shape is removed per pass, and the enumeration restarts, so the
                    ' shape collection is never changed while it is being enumerated.
                    If revInAddText.ShapeType = SdoShapeTypes.テキスト AndAlso _
                       revInAddText.LayerKey = 102 AndAlso _
                       TypeOf (revInAddText.Tag) Is Comment AndAlso _
                       CType(revInAddText.Tag, Comment).OwnerObject Is Nothing Then

                        _sdoPage.Shapes.Remove(revInAddText, True)
                        Delete_Flag = True
                        Exit For

                    End If
                Next

                ' The loop ends on the first full pass that removes nothing. Each removal
                ' therefore costs one more scan of the page.
                If Not Delete_Flag Then Exit Do

            Loop

            ' Tube-layer shapes whose Tag is a Tube whose key is no longer in _tubes are gathered
            ' first and removed afterwards, outside the enumeration. Shapes whose Tag is not a
            ' Tube are kept.
            Dim shapeList As New List(Of SdoShape)

            For Each shp As SdoShape In _sdoPage.Shapes
                If shp.LayerKey = ReservedLayerKeys.Tube Then
                    Dim t As Tube = TryCast(shp.Tag, Tube)
                    If t IsNot Nothing AndAlso Not _tubes.Contains(t.Key) Then
                        shapeList.Add(shp)
                    End If
                End If
            Next

            ' The removal runs over the separate list, so the page's shape collection is not
            ' changed while it is being enumerated.
            For Each s As SdoShape In shapeList
                _sdoPage.Shapes.Remove(s, True)
            Next

        End Sub

    End Class

End Namespace
