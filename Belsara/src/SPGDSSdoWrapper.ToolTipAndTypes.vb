' Shows hover tooltips for shapes on the drawing page. SetToolTipText hit-tests the shape under
' the mouse and builds a title and body from the shape's object type, using master data, document
' settings or a database row. It stores the body in _toolTipText, and the owner-draw Popup and
' Draw handlers then size and paint the bold title and body from that shared field. The ToolTip's
' Tag remembers the shape already shown, so repeated mouse moves over it do nothing. The file also
' renumbers outdoor units and declares the action-mode enum and event delegate types.
Option Strict On
Option Explicit On

Imports System.Drawing
Imports C1.Win.C1FlexGrid
Imports Belsara.DocumentObjects
Imports Talvato.SpgGlobalModule
Imports System.Collections.Generic
Imports Belsara.DrawingObjects

Partial Friend Class SPGDSSdoWrapper
    Inherits SdoWrapperBase

    ''' <summary>
    ''' マウス移動時の処理（ツールチップ表示）
    ''' </summary>
    Private Sub SetToolTipText(ByVal sender As Object, ByVal e As SdoMouseEventArgs)

        ' カーソル位置の図形を検索
        Dim sdoShapeces As SdoShapes = Me._sdoActivePage.Shapes
        ' Screen graphics convert between device pixels and world coordinates for both the hit
        ' test and the tooltip anchor.
        Dim sdoGraphics As SdoGraphics = Me._sdo.ActivePage.ScreenGraphics

        Dim ml As Point = e.Location

        ' Search works in world coordinates, so the mouse pixel position is converted first.
        Dim np As SdoPoint = sdoGraphics.GetWorldPoint(ml)
        Dim s As SdoShape = sdoShapeces.Search(np)

        ' A shape without a Tag carries no document object. The tooltip is hidden and its Tag
        ' cleared, so returning to the same shape later shows it again instead of hitting the
        ' early exit below.
        If s Is Nothing OrElse s.Tag Is Nothing Then

            'ツールチップを非表示に
            If Me._toolTip IsNot Nothing Then
                Me._toolTip.Hide(Me._sdoActivePage.Window)
                Me._toolTip.Tag = Nothing
            End If

            Exit Sub
        End If

        ' まだ作成されていない場合はここで作成
        If Me._toolTip Is Nothing Then

            ' Created lazily on the first hover over a tagged shape. Because the Popup and Draw
            ' handlers use Handles, assigning this field attaches them to the new instance, and
            ' OwnerDraw makes those handlers decide the size and painting.
            Me._toolTip = New System.Windows.Forms.ToolTip()
            Me._toolTip.UseFading = True
            Me._toolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
            Me._toolTip.UseAnimation = True
            Me._toolTip.OwnerDraw = True '描画をユーザーに委ねる

        End If

        '✿2.1.1.6 No.37 ガス管弁キットのマスタを表示
        ' カーソル位置図形のオブジェクトタイプ
        Dim objType As ObjectTypeKeys = GetObjectType(s.Tag)
        ' Set only when the hovered shape is a tag item for a gas pipe valve kit whose pipe has a
        ' connected kit master; otherwise it stays Nothing.
        Dim rapValveMaster As Object = Nothing

        If objType = ObjectTypeKeys.TagItem Then

            Dim tagItem As Talvato.SpgGlobalModule.ShapeTagItem
            tagItem = DirectCast(s.Tag, ShapeTagItem)

            If tagItem.ItemType = ObjectTypeKeys.ガス管弁キット Then

                ' The tag item's SubItem is cast to the pipe that carries the kit; DirectCast
                ' throws if it is not a Tube.
                Dim sourcePipe As Belsara.DocumentObjects.Tube = DirectCast(tagItem.SubItem, Tube)

                If sourcePipe.RAPValveConnected = True AndAlso sourcePipe.RAPValveMaster IsNot Nothing Then

                    rapValveMaster = sourcePipe.RAPValveMaster

                End If

            End If

        End If

        ' Skips rebuilding and re-showing when the tooltip already belongs to this shape or to its
        ' kit master, which stops the tip restarting on every mouse move within one shape. Both
        ' operands of And are safe to evaluate, so the non-short-circuit form has no side effect
        ' here.
        If Me._toolTip.Tag IsNot Nothing And (Me._toolTip.Tag Is s OrElse Me._toolTip.Tag Is rapValveMaster) Then
            Exit Sub
        End If

        ' Recorded before the text is built, so even branches that exit early count as already
        ' handled for the next move.
        Me._toolTip.Tag = s

        ' Stays "unknown" when no branch replaces it, for example a ball valve whose Master is
        ' Nothing, or a tag item of a type not listed below.
        Dim tipText As String = "unknown"

        ' The anchor is the top-centre of the shape's bounding rectangle in world units, converted
        ' back to device pixels. With X1=100, X2=200 and Y1=50, the world point is (150, 50)
        ' before the 15-pixel offset below.
        Dim tipPoint As Point = Me._sdo.ActivePage.ScreenGraphics.GetDevicePoint((s.RectRegion.X1 + s.RectRegion.X2) / 2, s.RectRegion.Y1)

        tipPoint.X = tipPoint.X + 15
        tipPoint.Y = tipPoint.Y + 15

        ' 印刷ー図面番号（種類）で、ボールバルブ型式を上書きするDiagramKeyを設定する
        Dim diagramKey As ForPrintingDiagramKeys = ForPrintingDiagramKeys.None

        Select Case objType

            ' Tag items wrap a fitting attached to a pipe. The model name comes from the pipe's
            ' matching Connected flag and master rather than from the tag item itself.
            Case ObjectTypeKeys.TagItem


                Dim tagItem As Talvato.SpgGlobalModule.ShapeTagItem

                tagItem = DirectCast(s.Tag, ShapeTagItem)

                Select Case tagItem.ItemType

                    Case ObjectTypeKeys.ボールバルブ

                        Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_ボールバルブ)

                        Dim sourcePipe As Belsara.DocumentObjects.Tube = DirectCast(tagItem.SubItem, Tube)

                        If sourcePipe.BallValveConnected = True AndAlso sourcePipe.BallValveMaster IsNot Nothing Then
                            tipText = sourcePipe.BallValveMaster.ModelName
                        End If

                    Case ObjectTypeKeys.ガス管弁キット

                        Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_ガス管弁キット)

                        Dim sourcePipe As Belsara.DocumentObjects.Tube = DirectCast(tagItem.SubItem, Tube)

                        If sourcePipe.RAPValveConnected = True AndAlso sourcePipe.RAPValveMaster IsNot Nothing Then
                            tipText = sourcePipe.RAPValveMaster.ModelName
                        End If

                    Case ObjectTypeKeys.EEEバルブ

                        Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_EEEバルブ)

                        Dim sourcePipe As Belsara.DocumentObjects.Tube = DirectCast(tagItem.SubItem, Tube)

                        If sourcePipe.EEEValveConnected = True AndAlso sourcePipe.EEEValveMaster IsNot Nothing Then
                            tipText = sourcePipe.EEEValveMaster.ModelName
                        End If
                    'ver2.0.0.0 配管ツール変更②
                    Case ObjectTypeKeys.洗浄レス配管キット
                        Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.洗浄レス配管キット)

                        Dim sourcePipe As Belsara.DocumentObjects.Tube = DirectCast(tagItem.SubItem, Tube)
                        If sourcePipe.CleanlessPipingKitConnected = True AndAlso sourcePipe.CleanlessPipingKitMaster IsNot Nothing Then
                            tipText = sourcePipe.CleanlessPipingKitMaster.ModelName
                        End If

                End Select

            ' Body lines are the set model (only when the active system has one), division, model
            ' name, a blank line, horsepower with its label, then cooling and heating capacity.
            Case ObjectTypeKeys.室外機

                Dim tag As OutdoorUnit = DirectCast(s.Tag, OutdoorUnit)

                Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_室外機)

                If tag.Master IsNot Nothing Then

                    If Me._activeSystem.SetOutdoorUnit IsNot Nothing Then

                        tipText = "セット品番 : " & Me._activeSystem.SetOutdoorUnit.ModelName & vbNewLine

                    Else
                        ' Clears "unknown" so the text starts directly with the division when
                        ' there is no set model.
                        tipText = ""
                    End If

                    tipText &= tag.Master.Division.Text

                    tipText &= vbNewLine & tag.Master.ModelName
                    tipText &= vbNewLine

                    tipText &= vbNewLine & tag.Master.HorsePower.ToString() & " " & Me._root.TextManager.GetText(TextResourceKeys.画面_室外機設定, TestResourceOffsetKeys.Label, 6)
                    tipText &= vbNewLine & Me._root.TextManager.GetText(TextResourceKeys.冷房) & ": " & vbTab
                    ' The document's power cycle picks the capacity column: Hz50 reads Cool50Hz,
                    ' and any other value reads Cool60Hz.
                    tipText &= (If(Me._activeSystem.Document.Properties.Cycle = CycleKeys.Hz50, tag.Master.Cool50Hz, tag.Master.Cool60Hz)).ToString & " kW"
                    tipText &= vbNewLine & Me._root.TextManager.GetText(TextResourceKeys.暖房) & ": " & vbTab
                    tipText &= (If(Me._activeSystem.Document.Properties.Cycle = CycleKeys.Hz50, tag.Master.Hot50Hz, tag.Master.Hot60Hz)).ToString & " kW"

                End If

            ' Same layout as the outdoor unit but without the set model and horsepower lines.
            Case ObjectTypeKeys.室内機

                Dim tag As IndoorUnit = DirectCast(s.Tag, IndoorUnit)

                Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_室内機)

                If tag.Master IsNot Nothing Then

                    tipText = tag.Master.Division.Text
                    tipText &= vbNewLine & tag.Master.ModelName
                    tipText &= vbNewLine

                    tipText &= vbNewLine & Me._root.TextManager.GetText(TextResourceKeys.冷房) & ": " & vbTab
                    tipText &= (If(Me._activeSystem.Document.Properties.Cycle = CycleKeys.Hz50, tag.Master.Cool50Hz, tag.Master.Cool60Hz)).ToString & " kW"
                    tipText &= vbNewLine & Me._root.TextManager.GetText(TextResourceKeys.暖房) & ": " & vbTab
                    tipText &= (If(Me._activeSystem.Document.Properties.Cycle = CycleKeys.Hz50, tag.Master.Hot50Hz, tag.Master.Hot60Hz)).ToString & " kW"

                End If


            Case ObjectTypeKeys.分岐菅

                Dim tag As Branch = DirectCast(s.Tag, Branch)

                Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_分岐管)

                If tag.Master IsNot Nothing Then
                    tipText = tag.Master.ModelName
                End If

            Case ObjectTypeKeys.配管

                Dim tag As Tube = DirectCast(s.Tag, Tube)
                ' Pipes anchor at the cursor instead of the shape's top-centre, because the
                ' bounding box of a long pipe can sit far from the mouse.
                tipPoint = New Point(e.Location.X + 15, e.Location.Y + 15)

                Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_配管)

                If tag.Master IsNot Nothing Then

                    ' In renewal mode, each empty renewal size shows as "---". With gas "15.88"
                    ' and liquid "", the text is "Renewal : 15.88 x ---". Three-way pipes insert
                    ' the discharge size between gas and liquid.
                    If Me._activeSystem.OperationMode = OperationModeKeys.リニューアル Then
                        Dim vals1 As String = If(tag.RenewalGazPipe = "", "---", tag.RenewalGazPipe)
                        Dim vals2 As String = If(tag.RenewalLiquidPipe = "", "---", tag.RenewalLiquidPipe)

                        If DirectCast(s.Tag, Tube).Type = TubeTypes._3Way Then
                            Dim vals3 As String = If(tag.RenewalDischargePipe = "", "---", tag.RenewalDischargePipe)
                            tipText = "Renewal : " & vals1 & " x " & vals3 & " x " & vals2
                        Else
                            tipText = "Renewal : " & vals1 & " x " & vals2
                        End If

                    Else
                        ' Outside renewal mode, the body is the master's text followed by the
                        ' merged tubing sizes joined with " x ".
                        tipText = tag.Master.Text & " : " & tag.GetTubingSizeMergedText(" x ")
                    End If

                End If

                ' The length line is appended even when Master is Nothing, so the body then reads
                ' "unknown" followed by the length. The number is formatted with the pattern
                ' ConvertFormat returns for "0.0".
                tipText &= vbNewLine & tag.Length.ToString(ConvertFormat("0.0")) & " " & Me._root.TextManager.GetText(TextResourceKeys.m)

            Case ObjectTypeKeys.ボールバルブ

                Dim tag As BallValve = DirectCast(s.Tag, BallValve)

                Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_ボールバルブ)

                If tag.Master IsNot Nothing Then
                    tipText = tag.Master.ModelName
                End If

            Case ObjectTypeKeys.ガス管弁キット

                Dim tag As RAPValve = DirectCast(s.Tag, RAPValve)

                Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_ガス管弁キット)

                If tag.Master IsNot Nothing Then
                    tipText = tag.Master.ModelName

                End If

            Case ObjectTypeKeys.トリプル

                Dim tag As TripleBranch = DirectCast(s.Tag, TripleBranch)

                Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_分岐管)

                If tag.Master IsNot Nothing Then
                    tipText = tag.Master.ModelName
                End If

            Case ObjectTypeKeys.ヘッダー

                Dim tag As HeaderJoint = DirectCast(s.Tag, HeaderJoint)

                Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_ヘッダー)

                If tag.Master IsNot Nothing Then
                    tipText = tag.Master.ModelName
                End If

            Case ObjectTypeKeys.氷蓄熱ユニット

                Dim tag As IceThermalStorageUnit = DirectCast(s.Tag, IceThermalStorageUnit)

                Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_蓄熱槽)

                If tag.Master IsNot Nothing Then
                    tipText = tag.Master.ModelName
                End If

            Case ObjectTypeKeys.電磁弁

                Dim tag As SolenoidValve = DirectCast(s.Tag, SolenoidValve)

                Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_電磁弁)

                If tag.Master IsNot Nothing Then
                    tipText = tag.Master.ModelName
                End If

            Case ObjectTypeKeys.集合電磁弁

                Dim tag As CompoundSolenoidValve = DirectCast(s.Tag, CompoundSolenoidValve)

                Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_集合電磁弁)

                If tag.Master IsNot Nothing Then
                    tipText = tag.Master.ModelName
                End If

            Case ObjectTypeKeys.レデューサー

                Dim tag As Reducer = DirectCast(s.Tag, Reducer)

                Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_レデューサー)
                ' Reducers always show the same text resource, whatever their master.
                tipText = Me._root.TextManager.GetText(TextResourceKeys.現地手配)

            Case ObjectTypeKeys.操作配線

                Dim tag As ControlWire = DirectCast(s.Tag, ControlWire)

                Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_操作配線)
                ' Operation wiring has a title only; the empty body leaves just the title visible.
                tipText = ""

            Case ObjectTypeKeys.インテリジェントコントローラ

                ' Controller-type shapes set no body here. The diagramKey chosen below makes the
                ' database lookup after the Select supply the body.
                Dim tag As IntelligentController = DirectCast(s.Tag, IntelligentController)

                Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_インテリジェントコントローラ)

                diagramKey = ForPrintingDiagramKeys.インテリジェントコントローラ

            Case ObjectTypeKeys.マルチコントローラ

                Dim tag As MultiController = DirectCast(s.Tag, MultiController)

                If tag.Type = MultiControllerKeys.MultiController Then

                    Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_マルチコントローラ)

                    diagramKey = ForPrintingDiagramKeys.マルチコントローラ

                Else

                    ' This title is a fixed string, not read through TextManager.
                    Me._toolTip.ToolTipTitle = "ON/OFF集中コントローラー"

                    diagramKey = ForPrintingDiagramKeys.ONOFF集中コントローラ

                End If


            Case ObjectTypeKeys.システムコントローラ

                Dim tag As SystemController = DirectCast(s.Tag, SystemController)

                Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_システムコントローラ)

                diagramKey = ForPrintingDiagramKeys.システムコントローラ


            Case ObjectTypeKeys.ゲートウェイ

                Dim tag As GateWay = DirectCast(s.Tag, GateWay)

                Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_ゲートウェイ)

                diagramKey = ForPrintingDiagramKeys.ＡＭＹアダプター_ゲートウェイ


            Case ObjectTypeKeys.スケジュールタイマー

                Dim tag As ScheduleTimer = DirectCast(s.Tag, ScheduleTimer)

                Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_スケジュールタイマー)

                diagramKey = ForPrintingDiagramKeys.スケジュールタイマー

            Case ObjectTypeKeys.通信アダプタ

                Dim tag As ComunicationAdapter = DirectCast(s.Tag, ComunicationAdapter)

                Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_通信アダプタ)

                diagramKey = ForPrintingDiagramKeys.通信アダプタ

            Case ObjectTypeKeys.リンク配線

                Dim tag As LinkSystem = DirectCast(s.Tag, LinkSystem)

                Me._toolTip.ToolTipTitle = "System Link Wire"
                ' Link wiring has a fixed title and an empty body.
                tipText = ""

            Case ObjectTypeKeys.電源配線
                '2.8.1.0
                Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_電源配線)
                tipText = ""

            Case ObjectTypeKeys.電源開閉器
                '2.8.1.0
                Dim tag As PowerSwitch = DirectCast(s.Tag, PowerSwitch)

                Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.オブジェクト_電源開閉器)
                tipText = ""

            ' Text shapes get no tooltip. Because Tag was already set to this shape, later moves
            ' over it take the early exit.
            Case ObjectTypeKeys.テキスト

                ' 何もしない
                Exit Sub

            'ver2.0.0.0 配管ツール変更②
            Case ObjectTypeKeys.内蔵式洗浄レス配管キット
                Dim tag As CleanlessPipingKit = DirectCast(s.Tag, CleanlessPipingKit)

                Me._toolTip.ToolTipTitle = Me._root.TextManager.GetText(TextResourceKeys.内蔵式洗浄レス配管キット)

                If tag.Master IsNot Nothing Then
                    tipText = tag.Master.ModelName
                End If

        End Select

        ' 図面番号（種類）を得る 

        If Not diagramKey = ForPrintingDiagramKeys.None Then

            ' Runs only for the controller types that set diagramKey. A connection is opened for
            ' each such hover that is not skipped by the Tag check.
            Dim con As System.Data.OleDb.OleDbConnection = Belsara.FixedDataObjects.FixedDatas.GetMasterDatabaseConnection()

            Try

                con.Open()

                ' The WHERE value is the enum's integer, so only digits enter the SQL. The body
                ' comes from column index 3 of the first matching row, and no match gives an empty
                ' body.
                Dim oleDb As New System.Data.OleDb.OleDbDataAdapter("SELECT * FROM [For Printing Diagram] WHERE [Key] = " + CInt(diagramKey).ToString, con)

                Dim ds As New System.Data.DataSet
                oleDb.Fill(ds)

                Dim dt As System.Data.DataTable = ds.Tables(0)

                If dt.Rows.Count > 0 Then
                    tipText = dt.Rows(0).Item(3).ToString
                Else
                    tipText = ""
                End If

            Finally

                ' Finally closes the connection even when Open or Fill throws; the exception still
                ' propagates out of this handler.
                If Not con Is Nothing Then
                    con.Close()
                End If

            End Try

        End If

        ' Kept in a field because the Popup and Draw handlers read it, not the text passed to
        ' Show.
        Me._toolTipText = tipText

#If OwnerDrawingForToolTip Then
#Else
        ' ツールチップ描画デバッグ用

        Me._toolTip.Show(tipText, Me._sdoActivePage.Window, tipPoint, _toolTipShowTime)
#End If


    End Sub

    ''' <summary>
    ''' ツールチップの大きさ（太字のタイトルとテキストに余白を加える）
    ''' </summary>
    Private Sub _toolTip_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles _toolTip.Popup
        ' Width is the wider of the bold title and the body plus the horizontal margin. Height is
        ' both heights plus twice the vertical margin. With a 90x15 title, a 120x45 body and
        ' margins of 10 and 4, the size is 130x68.
        Using titleFont As New Font(SystemFonts.DefaultFont, FontStyle.Bold)
            Dim titleSize As Size = TextRenderer.MeasureText(Me._toolTip.ToolTipTitle, titleFont)
            Dim textSize As Size = TextRenderer.MeasureText(Me._toolTipText, SystemFonts.DefaultFont)
            e.ToolTipSize = New Size(CInt(Math.Max(titleSize.Width, textSize.Width) + _tooltipMarginH),
                                     CInt(titleSize.Height + textSize.Height + _tooltipMarginV * 2))
        End Using
    End Sub

    ''' <summary>
    ''' ツールチップの描画（OwnerDraw）
    ''' </summary>
    Private Sub _toolTip_Draw(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawToolTipEventArgs) Handles _toolTip.Draw
        ' Uses the same bold font and margins as Popup. Changing one handler without the other
        ' would clip or misplace the text.
        e.DrawBackground()
        e.DrawBorder()
        Using titleFont As New Font(SystemFonts.DefaultFont, FontStyle.Bold)
            ' Half the horizontal margin on the left leaves the other half on the right, matching
            ' the width computed in Popup.
            Dim x As Integer = CInt(_tooltipMarginH / 2)
            Dim y As Integer = CInt(_tooltipMarginV)
            TextRenderer.DrawText(e.Graphics, Me._toolTip.ToolTipTitle, titleFont, New Point(x, y), SystemColors.InfoText)
            ' The body starts directly below the measured title height, with no extra gap.
            y += TextRenderer.MeasureText(Me._toolTip.ToolTipTitle, titleFont).Height
            TextRenderer.DrawText(e.Graphics, Me._toolTipText, SystemFonts.DefaultFont, New Point(x, y), SystemColors.InfoText)
        End Using
    End Sub

    ''' <summary>
    ''' 室外機の台数を再設定する
    ''' </summary>
    Private Sub RefreshOutdoorUnitNumber()

        ' Maps each outdoor unit's Key to its current UnitNumber. A duplicate Key would make Add
        ' throw.
        Dim un As New SortedList(Of Integer, Integer)

        Dim ou As OutdoorUnit
        For Each ou In Me._activeSystem.OutdoorUnits
            un.Add(ou.Key, ou.UnitNumber)
        Next

        ' 台数を再設定
        Dim idx As Integer = 0
        ' Reassigns numbers 1..n in ascending order of the old numbers. The strict < keeps the
        ' first of equal values, and SortedList orders by Key, so ties go to the lower Key. For
        ' {3:5, 7:2, 9:5}, key 7 becomes 1, key 3 becomes 2 and key 9 becomes 3.
        While un.Count > 0
            idx += 1

            Dim minIdx As Integer = 0

            For i As Integer = 0 To un.Count - 1
                Dim cur As Integer = un.Values(i)
                If cur < un.Values(minIdx) Then
                    minIdx = i
                End If
            Next

            ' OutdoorUnits is indexed here with the unit's Key taken from the sorted list.
            Me._activeSystem.OutdoorUnits(un.Keys(minIdx)).UnitNumber = idx

            ' Removing the chosen entry shrinks the list, so the loop ends after one pass per
            ' unit. The scan makes the method quadratic in the unit count.
            un.RemoveAt(minIdx)

        End While

    End Sub

    ''' <summary>
    ''' 操作モードの種類
    ''' </summary>
    Public Enum SdoWrapperActionModeKeys As Integer
        ''' <summary>
        ''' Values start at 1, so an uninitialised variable holding 0 matches no named mode.
        ''' </summary>
        Normal = 1

        配管長入力 = 2
        高低差入力 = 3
        テキスト入力 = 4
        ボールバルブ入力 = 5
        ガス管弁キット入力 = 6
        EEEバルブ入力 = 7
        リンク入力 = 8
        フリーライン入力 = 9
        フリー円弧入力 = 10
        配管径入力 = 11
        分岐管選択 = 12

    End Enum

#Region "イベント"

    ' 図形の選択状態が変わった場合

    Public Delegate Sub ShapeSelectedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    ' 操作モードが変わった場合

    Public Delegate Sub ActionModeChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    ' 表示倍率が変わった場合

    Public Delegate Sub ZoomChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' 部材リストの更新
    ''' </summary>
    Public Delegate Sub RefreshToolBoxEventHandler()

    ''' <summary>
    ''' Carries only the message text to show in the status area.
    ''' </summary>
    Public Delegate Sub RefreshStatusMessageEventHandler(ByVal message As String)


    ''' <summary>
    ''' Passes the mouse arguments on, so the handler receives the button and location that
    ''' triggered the menu.
    ''' </summary>
    Public Delegate Sub ShowContextMenuEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    '集計結果を再表示する
    Public Delegate Sub RefreshResultEventHandler()
#End Region

End Class
