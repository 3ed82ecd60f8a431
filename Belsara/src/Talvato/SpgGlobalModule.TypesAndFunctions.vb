Option Explicit On

Imports System.Data.OleDb
Imports Belsara
Imports Belsara.DocumentObjects
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects

Namespace Global.Talvato

    Partial Friend Module SpgGlobalModule

#Region "Small types"

        ''' <summary>
        ''' Tag of toolbox entries and of the shapes made from them: the kind of object, the master item
        ''' (or a nested ShapeTagItem), and for units of a set the whole set as SubItem.
        ''' </summary>
        <Serializable()>
        Public Class ShapeTagItem
            Public ItemType As ObjectTypeKeys = ObjectTypeKeys.None
            Public Item As Object = Nothing
            Public SubItem As Object = Nothing
            ''' <summary>Number of pieces (header x2) or, for triple branches, the direction 1 to 4.</summary>
            Public Count As Integer = 0
            ''' <summary>Key of the image the shape was made with.</summary>
            Public ImageKey As String = ""

            Public Sub New(ByVal itemType As ObjectTypeKeys, ByVal item As Object)
                Me.ItemType = itemType
                Me.Item = item
            End Sub
        End Class

        ''' <summary>Entry of a zoom combo box: a percentage, 0 for the whole page or -1 for the whole system.</summary>
        Public Class ZoomItem
            Public ZoomValue As Double
            Public Text As String

            Public Sub New(ByVal zoomValue As Double, ByVal text As String)
                Me.ZoomValue = zoomValue
                Me.Text = text
            End Sub

            Public ReadOnly Property ZoomAll As Boolean
                Get
                    Return ZoomValue = 0
                End Get
            End Property

            ''' <summary>The label, or for the percent entries (empty label) the percentage, e.g. "100%".</summary>
            Public Overrides Function ToString() As String
                If String.IsNullOrEmpty(Text) Then Return ZoomValue.ToString("0") & "%"
                Return Text
            End Function
        End Class

        ''' <summary>Summer and winter values of one temperature.</summary>
        <Serializable()>
        Public Class TemperaturePair
            Public Summer As Double
            Public Winter As Double

            Public Sub New(ByVal summer As Double, ByVal winter As Double)
                Me.Summer = summer
                Me.Winter = winter
            End Sub
        End Class

        ''' <summary>Rectangle in page units; Top is the larger Y and Bottom the smaller.</summary>
        Public Class SdoRectangle
            Public Left As Double
            Public Top As Double
            Public Right As Double
            Public Bottom As Double

            Public Sub New(ByVal left As Double, ByVal top As Double, ByVal right As Double, ByVal bottom As Double)
                Me.Left = left
                Me.Top = top
                Me.Right = right
                Me.Bottom = bottom
            End Sub
        End Class

        ''' <summary>A point, how many times it was added and the objects added with it.</summary>
        Public Class SdoPointAndCount
            Public Point As SdoPoint
            Public Count As Integer = 0
            Public Tags As New ArrayList

            Public Sub New(ByVal point As SdoPoint)
                Me.Point = point
            End Sub
        End Class

        ''' <summary>Points counted by place: adding a point that is already held raises its count.</summary>
        Public Class SdoPointAndCountArray
            Private _items As New List(Of SdoPointAndCount)

            Public Sub Add(ByVal point As SdoPoint, ByVal tag As Object)
                Dim item As SdoPointAndCount = Find(point)
                If item Is Nothing Then
                    item = New SdoPointAndCount(point)
                    _items.Add(item)
                End If
                item.Count += 1
                item.Tags.Add(tag)
            End Sub

            Public Sub Remove(ByVal point As SdoPoint)
                Dim item As SdoPointAndCount = Find(point)
                If item IsNot Nothing Then _items.Remove(item)
            End Sub

            Public Sub Clear()
                _items.Clear()
            End Sub

            Public ReadOnly Property Count As Integer
                Get
                    Return _items.Count
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal index As Integer) As SdoPointAndCount
                Get
                    Return _items(index)
                End Get
            End Property

            Private Function Find(ByVal point As SdoPoint) As SdoPointAndCount
                For Each item As SdoPointAndCount In _items
                    If item.Point.Identical(point) Then Return item
                Next
                Return Nothing
            End Function
        End Class

        ''' <summary>
        ''' One line of the tubing length check: the value found, its limit (a negative limit is a lower
        ''' limit), an optional second limit, and the text key of its label (label = TextKey, mark =
        ''' TextKey + 1, unit = TextKey + 2).
        ''' </summary>
        Public Class TubingLengthCheckItem
            Public ItemType As TubingLengthCheckItemKeys
            Public Value As Double = 0
            ''' <summary>0 = no limit.</summary>
            Public MaxValue As Double = 0
            ''' <summary>0 = no second limit.</summary>
            Public MaxValue2 As Double = 0
            ''' <summary>Comparison mark used instead of the text TextKey + 1 when set.</summary>
            Public Mark As String = ""

            Public Sub New(ByVal itemType As TubingLengthCheckItemKeys)
                Me.ItemType = itemType
            End Sub

            Public ReadOnly Property IsError As Boolean
                Get
                    If MaxValue = 0 Then Return False
                    If MaxValue < 0 Then Return Value < MaxValue
                    Return Value > MaxValue
                End Get
            End Property

            Public ReadOnly Property IsError2 As Boolean
                Get
                    Return MaxValue2 > 0 AndAlso Value > MaxValue2
                End Get
            End Property

            Public ReadOnly Property TextKey As TextResourceKeys
                Get
                    Select Case ItemType
                        Case TubingLengthCheckItemKeys.メイン配管長 : Return TextResourceKeys.配管長チェック_メイン配管長
                        Case TubingLengthCheckItemKeys.最大配管長 : Return TextResourceKeys.配管長チェック_最大配管長
                        Case TubingLengthCheckItemKeys.最大配管相当長 : Return TextResourceKeys.配管長チェック_最大配管相当長
                        Case TubingLengthCheckItemKeys.第一分岐から最長最短 : Return TextResourceKeys.配管長チェック_第一分岐から最長最短
                        Case TubingLengthCheckItemKeys.分岐から室内機 : Return TextResourceKeys.配管長チェック_分岐室内機
                        Case TubingLengthCheckItemKeys.室外接続配管最長最短 : Return TextResourceKeys.配管長チェック_室外配管最長最短
                        Case TubingLengthCheckItemKeys.電磁弁_室内 : Return TextResourceKeys.配管長チェック_電磁弁室内
                        Case TubingLengthCheckItemKeys.第二分岐から室内機 : Return TextResourceKeys.配管長チェック_第二分岐から室内機
                        Case TubingLengthCheckItemKeys.室外室内高低差 : Return TextResourceKeys.配管長チェック_室外室内最大高低差
                        Case TubingLengthCheckItemKeys.室内間高低差 : Return TextResourceKeys.配管長チェック_室内機間最大高低差
                        Case TubingLengthCheckItemKeys.総和長 : Return TextResourceKeys.配管長チェック_総和長
                        Case TubingLengthCheckItemKeys.限界濃度 : Return TextResourceKeys.配管長チェック_限界濃度
                        Case TubingLengthCheckItemKeys.限界濃度_最下階 : Return TextResourceKeys.配管長チェック_限界濃度_最下階
                        Case TubingLengthCheckItemKeys.最大冷媒量 : Return TextResourceKeys.配管長チェック_最大冷媒量
                        Case TubingLengthCheckItemKeys.各室外機から第一分岐最大 : Return TextResourceKeys.配管長チェック_室外から第一分岐合計
                        Case TubingLengthCheckItemKeys.第一分岐から室内機最大 : Return TextResourceKeys.配管長チェック_第一分岐から最長
                        Case Else : Return TextResourceKeys.配管長チェック
                    End Select
                End Get
            End Property
        End Class

        ''' <summary>Entry of the remote controller combo boxes.</summary>
        Public Class RemoteControllerItem
            Public Key As RemoteControllerKeys
            Public Text As String

            Public Sub New(ByVal key As RemoteControllerKeys, ByVal text As String)
                Me.Key = key
                Me.Text = text
            End Sub

            Public Overrides Function ToString() As String
                Return Text
            End Function
        End Class

        ''' <summary>Entry of the eco navi sensor combo box.</summary>
        Public Class EcoNaviSensorItem
            Public Key As EcoNaviSensorKeys
            Public Text As String

            Public Sub New(ByVal key As EcoNaviSensorKeys, ByVal text As String)
                Me.Key = key
                Me.Text = text
            End Sub

            Public Overrides Function ToString() As String
                Return Text
            End Function
        End Class

        ''' <summary>Colours, fonts and sizes of the drawing; the option dialog and AppConfig set the colours.</summary>
        Public Class SpgDrawingConfig
            Public Shared PaperColor As Color = Color.White
            Public Shared MarginColor As Color = Color.FromArgb(224, 224, 224)
            Public Shared GridColor As Color = Color.FromArgb(192, 192, 192)
            Public Shared GridLightColor As Color = Color.FromArgb(232, 232, 232)
            Public Shared SystemBorderColor As Color = Color.FromArgb(255, 128, 0)
            Public Shared PageCenterColor As Color = Color.FromArgb(255, 192, 192)
            Public Shared RefrigerantTube_2way As Color = Color.Blue
            Public Shared RefrigerantTube_3way As Color = Color.FromArgb(0, 128, 0)
            Public Shared ControlWire As Color = Color.Red
            Public Shared GroupingWire As Color = Color.Magenta
            Public Shared PowerSupplyWire_Single As Color = Color.FromArgb(0, 128, 128)
            Public Shared PowerSupplyWire_Multiple As Color = Color.FromArgb(128, 0, 128)
            Public Shared RenewalText_Red As Color = Color.Red
            Public Shared RenewalText_Blue As Color = Color.Blue
            ''' <summary>ＭＳ ゴシック</summary>
            Public Shared InformationFontName As String = "ＭＳ ゴシック"
            ''' <summary>ＭＳ ゴシック</summary>
            Public Shared RenewalFontName As String = "ＭＳ ゴシック"
            Public Shared RenewalFontHeight_2Way As Single = 18
            Public Shared RenewalFontHeight_3Way As Single = 14
            ''' <summary>Width in blocks of a system diagram print item.</summary>
            Public Shared PrintItemBlockCount As Integer = 10
        End Class

        ''' <summary>Cursors of the input modes, made from the cursor files in Properties.Resources.</summary>
        Public Class SpgCursors
            Private Shared _modeBallvalveCursor As Cursor
            Private Shared _modeRAPvalveCursor As Cursor
            Private Shared _modeEEEvalveCursor As Cursor
            Private Shared _modeLinkCursor As Cursor

            Public Shared ReadOnly Property ModeBallvalveCursor As Cursor
                Get
                    If _modeBallvalveCursor Is Nothing Then _modeBallvalveCursor = New Cursor(New IO.MemoryStream(Global.Belsara.Properties.Resources.ModeBallvalve))
                    Return _modeBallvalveCursor
                End Get
            End Property

            Public Shared ReadOnly Property ModeRAPvalveCursor As Cursor
                Get
                    If _modeRAPvalveCursor Is Nothing Then _modeRAPvalveCursor = New Cursor(New IO.MemoryStream(Global.Belsara.Properties.Resources.ModeRAPvalve))
                    Return _modeRAPvalveCursor
                End Get
            End Property

            Public Shared ReadOnly Property ModeEEEvalveCursor As Cursor
                Get
                    If _modeEEEvalveCursor Is Nothing Then _modeEEEvalveCursor = New Cursor(New IO.MemoryStream(Global.Belsara.Properties.Resources.ModeEEEvalve))
                    Return _modeEEEvalveCursor
                End Get
            End Property

            Public Shared ReadOnly Property ModeLinkCursor As Cursor
                Get
                    If _modeLinkCursor Is Nothing Then _modeLinkCursor = New Cursor(New IO.MemoryStream(Global.Belsara.Properties.Resources.ModeLink))
                    Return _modeLinkCursor
                End Get
            End Property
        End Class

#End Region

#Region "Functions"

        ''' <summary>Kind of a document object, of a ShapeTagItem or of a shape's tag; None for anything else.</summary>
        Public Function GetObjectType(ByVal obj As Object) As ObjectTypeKeys
            If obj Is Nothing Then Return ObjectTypeKeys.None
            If TypeOf obj Is ShapeTagItem Then Return DirectCast(obj, ShapeTagItem).ItemType
            If TypeOf obj Is OutdoorUnit Then Return ObjectTypeKeys.室外機
            If TypeOf obj Is IndoorUnit Then Return ObjectTypeKeys.室内機
            If TypeOf obj Is IceThermalStorageUnit Then Return ObjectTypeKeys.氷蓄熱ユニット
            If TypeOf obj Is Tube Then Return ObjectTypeKeys.配管
            If TypeOf obj Is Branch Then Return ObjectTypeKeys.分岐菅
            If TypeOf obj Is HeaderJoint Then Return ObjectTypeKeys.ヘッダー
            If TypeOf obj Is TripleBranch Then Return ObjectTypeKeys.トリプル
            If TypeOf obj Is SolenoidValve Then Return ObjectTypeKeys.電磁弁
            If TypeOf obj Is CompoundSolenoidValve Then Return ObjectTypeKeys.集合電磁弁
            If TypeOf obj Is BallValve Then Return ObjectTypeKeys.ボールバルブ
            If TypeOf obj Is RAPValve Then Return ObjectTypeKeys.ガス管弁キット
            If TypeOf obj Is Reducer Then Return ObjectTypeKeys.レデューサー
            If TypeOf obj Is CleanlessPipingKit Then Return DirectCast(obj, CleanlessPipingKit).ObjectType
            If TypeOf obj Is IntelligentController Then Return ObjectTypeKeys.インテリジェントコントローラ
            If TypeOf obj Is MultiController Then Return ObjectTypeKeys.マルチコントローラ
            If TypeOf obj Is OnOffController Then Return ObjectTypeKeys.ONOFF集中コントローラ
            If TypeOf obj Is SystemController Then Return ObjectTypeKeys.システムコントローラ
            If TypeOf obj Is ScheduleTimer Then Return ObjectTypeKeys.スケジュールタイマー
            If TypeOf obj Is GateWay Then Return ObjectTypeKeys.ゲートウェイ
            If TypeOf obj Is ComunicationAdapter Then Return ObjectTypeKeys.通信アダプタ
            If TypeOf obj Is LinkSystem Then Return ObjectTypeKeys.リンク配線
            If TypeOf obj Is ControlWire Then Return ObjectTypeKeys.操作配線
            If TypeOf obj Is PowerWire Then Return ObjectTypeKeys.電源配線
            If TypeOf obj Is PowerSwitch Then Return ObjectTypeKeys.電源開閉器
            If TypeOf obj Is Comment Then Return ObjectTypeKeys.テキスト
            Return ObjectTypeKeys.None
        End Function

        ''' <summary>The 200 x 200 block of the page grid that holds the point.</summary>
        Public Function GetBlockRect(ByVal point As SdoPoint) As SdoRectangle
            Dim left As Double = Math.Floor(point.X / 200) * 200
            Dim bottom As Double = Math.Floor(point.Y / 200) * 200
            Return New SdoRectangle(left, bottom + 200, left + 200, bottom)
        End Function

        ''' <summary>Millimetres in page units (the page is drawn in millimetres).</summary>
        Public Function getSdoMillimeter(ByVal mm As Double) As Double
            Return mm
        End Function

        ''' <summary>
        ''' Side of the point toward which the segment p0-p1 runs away from it (from p0 to p1, or from
        ''' p1 to p0 when the point is p1); None for a slanting or empty segment.
        ''' </summary>
        Public Function GetLineDirection(ByVal point As SdoPoint, ByVal p0 As SdoPoint, ByVal p1 As SdoPoint) As TubeDirectionKeys
            Dim fromPt As SdoPoint = p0
            Dim toPt As SdoPoint = p1
            If point.Identical(p1) AndAlso Not point.Identical(p0) Then
                fromPt = p1
                toPt = p0
            End If
            If fromPt.X = toPt.X Then
                If toPt.Y > fromPt.Y Then Return TubeDirectionKeys.Top
                If toPt.Y < fromPt.Y Then Return TubeDirectionKeys.Bottom
            ElseIf fromPt.Y = toPt.Y Then
                Return If(toPt.X > fromPt.X, TubeDirectionKeys.Right, TubeDirectionKeys.Left)
            End If
            Return TubeDirectionKeys.None
        End Function

        ''' <summary>True when the segments a1-a2 and b1-b2 lie on one line and share a stretch of it.</summary>
        Public Function SpgIsLineOverlapped(ByVal a1 As SdoPoint, ByVal a2 As SdoPoint, ByVal b1 As SdoPoint, ByVal b2 As SdoPoint) As Boolean
            Dim dx As Double = a2.X - a1.X
            Dim dy As Double = a2.Y - a1.Y
            Dim length As Double = Math.Sqrt(dx * dx + dy * dy)
            If length = 0 Then Return False
            ' Both ends of b must lie on the line through a.
            If Math.Abs(dx * (b1.Y - a1.Y) - dy * (b1.X - a1.X)) / length > 0.001 Then Return False
            If Math.Abs(dx * (b2.Y - a1.Y) - dy * (b2.X - a1.X)) / length > 0.001 Then Return False
            ' Positions of b's ends along a, in a's length units.
            Dim t1 As Double = (dx * (b1.X - a1.X) + dy * (b1.Y - a1.Y)) / length
            Dim t2 As Double = (dx * (b2.X - a1.X) + dy * (b2.Y - a1.Y)) / length
            Return Math.Min(length, Math.Max(t1, t2)) - Math.Max(0, Math.Min(t1, t2)) > 0.001
        End Function

        ''' <summary>ビル用マルチ(ビル,設置スペース,ビルマルチ)の判定: a division whose name names a building or its installation space.</summary>
        Public Function IsBuildingMulti(ByVal division As FixedOutdoorUnitDivision) As Boolean
            If division Is Nothing OrElse division.Text Is Nothing Then Return False
            Return division.Text.Contains("ビル") OrElse division.Text.Contains("設置スペース")
        End Function

        ''' <summary>Key of a power supply table row: indoor unit type, outdoor model and number of indoor units.</summary>
        Public Function MakePowerSupplyTableKey(ByVal typeId As Integer, ByVal modelName As String, ByVal indoorCount As Integer) As String
            Return typeId.ToString & "_" & modelName & "_" & indoorCount.ToString
        End Function

        ''' <summary>Format string for numbers shown to the user; this language keeps the given format.</summary>
        Public Function ConvertFormat(ByVal formatString As String) As String
            Return formatString
        End Function

        ''' <summary>Integer value of a column; NULL or empty gives 0.</summary>
        Public Function ReadDBInteger(ByVal dr As OleDbDataReader, ByVal column As String) As Integer
            Dim value As Object = dr(column)
            If IsDBNull(value) OrElse value.ToString = "" Then Return 0
            Return CInt(value)
        End Function

        ''' <summary>Double value of a column; NULL or empty gives 0.</summary>
        Public Function ReadDBDouble(ByVal dr As OleDbDataReader, ByVal column As String) As Double
            Dim value As Object = dr(column)
            If IsDBNull(value) OrElse value.ToString = "" Then Return 0
            Return CDbl(value)
        End Function

        ''' <summary>Decimal value of a column; NULL or empty gives 0.</summary>
        Public Function ReadDBDecimal(ByVal dr As OleDbDataReader, ByVal column As String) As Decimal
            Dim value As Object = dr(column)
            If IsDBNull(value) OrElse value.ToString = "" Then Return 0
            Return CDec(value)
        End Function

#End Region

    End Module

End Namespace
