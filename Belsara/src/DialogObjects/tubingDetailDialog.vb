' Shows a read-only view of the active tubing system in two stacked panes, one for gas pipes and
' one for liquid pipes. The constructor first builds each pane's page by copying unit, valve and
' refrigerant-pipe shapes from the system's own page. It then draws lines, branch images and size
' labels that route pipes between the outdoor units and the ice thermal storage units.
' CreateTubeDetail can only tell the two pages apart after InitializeSdoCanvas has stored them in
' the page fields, so that order matters. After that, the first activation, each resize and the
' blocked mouse zoom all keep both panes zoomed to the system's border rectangle.
Imports Belsara.DocumentObjects
Imports Belsara.DrawingObjects
Imports Talvato
Imports Talvato.SpgGlobalModule
Imports Talvato.SpgGlobalModule.ObjectTypeKeys

Namespace DialogObjects
Partial Friend Class tubingDetailDialog
    Inherits DialogBase

    ''' <summary>
    ''' System read once in the constructor; every drawing step reads its units, border rectangle
    ''' and page from here.
    ''' </summary>
    Private _ts As TubingSystem

    ''' <summary>
    ''' Each pane has its own wrapper and page; the wrapper's block count is taken from the system.
    ''' </summary>
    Private WithEvents _gasSdoWrapper As TubingDetailDialogSdoWrapper
    Private WithEvents _liquidSdoWrapper As TubingDetailDialogSdoWrapper

    ''' <summary>
    ''' Declared WithEvents so OnSdoPage_MouseZoom can cancel zooming on both pages.
    ''' </summary>
    Private WithEvents _gasPage As SdoPage
    Private WithEvents _liquidPage As SdoPage

    ''' <summary>
    ''' Area both pages zoom to whenever RefreshGraphics runs.
    ''' </summary>
    Private _activeRect As SdoRectRegion
    ''' <summary>
    ''' Set by the constructor so the Activated/Shown handler redraws only once.
    ''' </summary>
    Private _firstActivate As Boolean

    ''' <summary>
    ''' Holds a caption until every line and image exists; CreateTubeDetail adds all text in one
    ''' pass at the end.
    ''' </summary>
    Private Class TextOutputInfo
        Public Text As String = ""
        Public Point As New SdoPoint
        Public PinType As SdoShapePinTypes = SdoShapePinTypes.CenterMiddle
        Public Sub New(ByVal newText As String, ByVal newPoint As SdoPoint, ByVal newPinType As SdoShapePinTypes)
            Me.Text = newText
            Me.Point = newPoint
            Me.PinType = newPinType
        End Sub
    End Class

    ''' <summary>
    ''' Shows the active system's tubing around its ice thermal storage units in a gas and a liquid pane.
    ''' </summary>
    Public Sub New(ByVal root As Root)
        MyBase.New(root)

        InitializeComponent()

        InitializeForm()
        _root.TextManager.InitializeWindow(Me)

        ' Load restores the stored location, which needs manual placement.
        Me.StartPosition = FormStartPosition.Manual

        _ts = _root.ActiveDocument.ActiveSystem
        _firstActivate = True

        ' Pages must exist before CreateTubeDetail, which compares its page argument with _gasPage
        ' to pick the gas or liquid layout.
        InitializeSdoCanvas(_gasSdoWrapper, _gasPage, gasPanel)
        InitializeSdoCanvas(_liquidSdoWrapper, _liquidPage, liquidPanel)
        CreateTubeDetail(_gasSdoWrapper, _gasPage)
        CreateTubeDetail(_liquidSdoWrapper, _liquidPage)

        ' Both panes show the active system's area.
        _activeRect = _ts.BorderRect
    End Sub

    ''' <summary>
    ''' Draws the pipe routing from the outdoor units to the storage units on one page, using the
    ''' gas layout or the liquid layout. Lines go through InitLineShape and images through
    ''' InitImageShape, and captions are queued and written last.
    ''' </summary>
    Private Sub CreateTubeDetail(ByVal wrapper As TubingDetailDialogSdoWrapper, ByVal page As SdoPage)
        Dim marginY As Double = 20
        ' Reference comparison: True only for the page InitializeSdoCanvas stored in _gasPage.
        Dim gasFlg = page Is _gasPage
        Dim ret As Boolean = False
        ' Draws nothing if any outdoor unit shares a block column (BlockIndex.X) with any storage
        ' unit; Exit For leaves only the inner loop, but ret stays True.
        For Each outdoor As OutdoorUnit In _ts.OutdoorUnits
            For Each ithermo As IceThermalStorageUnit In _ts.IceThermalStorageUnits
                If outdoor.BlockIndex.X = ithermo.BlockIndex.X Then
                    ret = True
                    Exit For
                End If
            Next
        Next
        If ret Then Exit Sub

        ' Bounding box of all outdoor blocks: X1 takes the smallest Left, Y1 the largest Top, X2
        ' the largest Right and Y2 the smallest Bottom. An edge is also replaced while it still
        ' holds its sentinel.
        Dim outdoorBlockRegion As New SdoRectRegion(Double.MaxValue, Double.MinValue, Double.MinValue, Double.MaxValue)
        For Each outdoor As OutdoorUnit In _ts.OutdoorUnits
            Dim outdoorBlockStruct = GetBlockRect(outdoor.Shape.Pin)
            If outdoorBlockRegion.X1 = Double.MinValue Or outdoorBlockStruct.Left < outdoorBlockRegion.X1 Then outdoorBlockRegion.X1 = outdoorBlockStruct.Left
            If outdoorBlockRegion.Y1 = Double.MinValue Or outdoorBlockStruct.Top > outdoorBlockRegion.Y1 Then outdoorBlockRegion.Y1 = outdoorBlockStruct.Top
            If outdoorBlockRegion.X2 = Double.MaxValue Or outdoorBlockStruct.Right > outdoorBlockRegion.X2 Then outdoorBlockRegion.X2 = outdoorBlockStruct.Right
            If outdoorBlockRegion.Y2 = Double.MaxValue Or outdoorBlockStruct.Bottom < outdoorBlockRegion.Y2 Then outdoorBlockRegion.Y2 = outdoorBlockStruct.Bottom
        Next
        Dim manifoldPin As New SdoPoint

        ' Same bounding box rule, applied to the storage units' blocks.
        Dim ithermoBlockRegion As New SdoRectRegion(Double.MaxValue, Double.MinValue, Double.MinValue, Double.MaxValue)
        For Each ithermo As IceThermalStorageUnit In _ts.IceThermalStorageUnits
            Dim ithermoBlockStruct = GetBlockRect(ithermo.Shape.Pin)
            If ithermoBlockRegion.X1 = Double.MinValue Or ithermoBlockStruct.Left < ithermoBlockRegion.X1 Then ithermoBlockRegion.X1 = ithermoBlockStruct.Left
            If ithermoBlockRegion.Y1 = Double.MinValue Or ithermoBlockStruct.Top > ithermoBlockRegion.Y1 Then ithermoBlockRegion.Y1 = ithermoBlockStruct.Top
            If ithermoBlockRegion.X2 = Double.MaxValue Or ithermoBlockStruct.Right > ithermoBlockRegion.X2 Then ithermoBlockRegion.X2 = ithermoBlockStruct.Right
            If ithermoBlockRegion.Y2 = Double.MaxValue Or ithermoBlockStruct.Bottom < ithermoBlockRegion.Y2 Then ithermoBlockRegion.Y2 = ithermoBlockStruct.Bottom
        Next

        ' 0 when the outdoor blocks start left of the storage blocks (e.g. outdoor X1 = 100,
        ' storage X1 = 400), else 1. This picks the header directions and branch image sides
        ' below.
        Dim direct As Integer = 0
        If outdoorBlockRegion.X1 < ithermoBlockRegion.X1 Then
            direct = 0
        Else
            direct = 1
        End If

        Dim outdoorPin1 As New SdoPoint
        Dim outdoorPin2 As New SdoPoint

        ' Horizontal extent of the outdoor unit pins, used as the ends of the outdoor header.
        Dim outdoorMinXPos = Double.MaxValue
        Dim outdoorMaxXPos = Double.MinValue
        Dim verticalHeaderYPos As Double = 0
        Dim branchLine As SdoLineShape = Nothing
        Dim workImage As SdoImageShape = Nothing

        For Each outdoor As OutdoorUnit In _ts.OutdoorUnits
            If outdoor.Shape.Pin.X < outdoorMinXPos Then
                outdoorMinXPos = outdoor.Shape.Pin.X
            End If
            If outdoor.Shape.Pin.X > outdoorMaxXPos Then
                outdoorMaxXPos = outdoor.Shape.Pin.X
            End If
            ' Header height comes from the last outdoor unit: pin Y - 100 + 20. A pin at Y = 500
            ' gives 420. Each unit gets a drop line to that height.
            verticalHeaderYPos = outdoor.Shape.Pin.Y - 100 + marginY
            branchLine = page.Shapes.AddLine(outdoor.Shape.Pin.X, outdoor.Shape.Pin.Y, outdoor.Shape.Pin.X, outdoor.Shape.Pin.Y - 100 + marginY, -1)
            Call InitLineShape(branchLine)
        Next

        If _ts.IceThermalStorageUnits.Count > 1 Then
            ' 蓄熱槽が1より多い場合
            If direct = 0 Then
                ' 外機より蓄熱槽が右の場合
                manifoldPin = New SdoPoint(ithermoBlockRegion.X1, verticalHeaderYPos)
            Else
                ' 外機より蓄熱槽が左の場合
                manifoldPin = New SdoPoint(ithermoBlockRegion.X2, verticalHeaderYPos)
            End If
        Else
            Dim ithermo As IceThermalStorageUnit = _ts.IceThermalStorageUnits.ItemAt(0)
            manifoldPin = New SdoPoint(ithermo.Shape.Pin.X, verticalHeaderYPos)
        End If

        ' 蓄熱槽ソート情報取得
        Dim sortedThermoList As New SortedList(Of Double, IceThermalStorageUnit)
        ' SortedList orders the storage units by pin X; Add throws ArgumentException if two units
        ' share the same pin X.
        For Each ithermo As IceThermalStorageUnit In _ts.IceThermalStorageUnits
            sortedThermoList.Add(ithermo.Shape.Pin.X, ithermo)
        Next

        Dim portCaption As String = ""
        Dim horsePower As Double
        Dim gasPipeSize As Decimal = 0
        Dim liquidPipeSize As Decimal = 0

        ' Keys are 1, 2, 3… from Count + 1, so each Add uses a new key.
        Dim textList As New Dictionary(Of Integer, TextOutputInfo)

        ' トータル馬力取得
        horsePower = _ts.TotalHorsePower

        Dim ithermoInfo As IceThermalStorageUnit = _ts.IceThermalStorageUnits.Typical

        Dim pipeBranchModel As Belsara.FixedDataObjects.FixedBranch = Nothing

        ' 管サイズ
        If horsePower >= ithermoInfo.Master.HPBorder Then
            ' At or above the storage unit's HPBorder the larger pipe sizes and BranchKey2 apply,
            ' below it the smaller sizes and BranchKey1. A key missing from Branches leaves
            ' pipeBranchModel Nothing, and then no branch model captions are drawn.
            gasPipeSize = ithermoInfo.Master.GasPipeSizeMax
            liquidPipeSize = ithermoInfo.Master.LiquidPipeSizeMax
            If Belsara.FixedDataObjects.FixedDatas.Branches.Contains(ithermoInfo.Master.BranchKey2) Then
                pipeBranchModel = Belsara.FixedDataObjects.FixedDatas.Branches(ithermoInfo.Master.BranchKey2)
            End If
        Else
            gasPipeSize = ithermoInfo.Master.GasPipeSizeMin
            liquidPipeSize = ithermoInfo.Master.LiquidPipeSizeMin
            If Belsara.FixedDataObjects.FixedDatas.Branches.Contains(ithermoInfo.Master.BranchKey1) Then
                pipeBranchModel = Belsara.FixedDataObjects.FixedDatas.Branches(ithermoInfo.Master.BranchKey1)
            End If
        End If

        ' Gas layout: one header at verticalHeaderYPos runs from the outdoor units to the system
        ' border. A second header above the storage units is joined to it by a riser at the
        ' storage block edge.
        If gasFlg Then
            If direct = 0 Then
                branchLine = page.Shapes.AddLine(outdoorMinXPos, verticalHeaderYPos, _ts.BorderRect.X2, verticalHeaderYPos, -1)
            Else
                branchLine = page.Shapes.AddLine(outdoorMaxXPos, verticalHeaderYPos, _ts.BorderRect.X1, verticalHeaderYPos, -1)
            End If
            Call InitLineShape(branchLine)

            '-- 室外機を複数使用している場合に外機のベースラインにブランチ画像を表示する
            If _ts.OutdoorUnits.Count > 1 Then
                If direct = 0 Then
                    ' With several outdoor units, a branch image marks the header end that faces
                    ' the storage units.
                    workImage = page.Shapes.AddImage(New SdoPoint(outdoorMaxXPos, verticalHeaderYPos), _root.ImageManager.GetImage("branch_right"), -1)
                Else
                    workImage = page.Shapes.AddImage(New SdoPoint(outdoorMinXPos, verticalHeaderYPos), _root.ImageManager.GetImage("branch_left"), -1)
                End If
                Call InitImageShape(workImage)
            End If

            Dim groundHorizonMinXPos = Double.MaxValue
            Dim groundHorizonMaxXPos = Double.MinValue
            Dim horizontalHeaderTopLimit As Double = 0
            Dim topMargin As Double = 50

            ' Each storage unit gets a 50-unit line up from its pin and a gas size caption 10
            ' right and 35 above it. The upper header height is taken from the last unit in the
            ' loop.
            For Each ithermo As IceThermalStorageUnit In _ts.IceThermalStorageUnits
                If ithermo.Shape.Pin.X < groundHorizonMinXPos Then
                    groundHorizonMinXPos = ithermo.Shape.Pin.X
                End If
                If ithermo.Shape.Pin.X > groundHorizonMaxXPos Then
                    groundHorizonMaxXPos = ithermo.Shape.Pin.X
                End If
                horizontalHeaderTopLimit = ithermo.Shape.Pin.Y - topMargin
                branchLine = page.Shapes.AddLine(ithermo.Shape.Pin.X, ithermo.Shape.Pin.Y, ithermo.Shape.Pin.X, horizontalHeaderTopLimit, -1)
                Call InitLineShape(branchLine)
                ' Two decimals always, e.g. a size of 9.5 gives "φ9.50".
                portCaption = "φ" & gasPipeSize.ToString("0.00")
                textList.Add(textList.Count + 1, New TextOutputInfo(portCaption, New SdoPoint(ithermo.Shape.Pin.X + 10, ithermo.Shape.Pin.Y - 35), SdoShapePinTypes.LeftMiddle))
            Next
            ' The upper header runs from the far storage pin to the storage block edge nearest the
            ' outdoor units, and the riser drops from there to the lower header.
            If direct = 0 Then
                branchLine = page.Shapes.AddLine(groundHorizonMaxXPos, horizontalHeaderTopLimit, ithermoBlockRegion.X1, horizontalHeaderTopLimit, -1)
                Call InitLineShape(branchLine)
                branchLine = page.Shapes.AddLine(ithermoBlockRegion.X1, horizontalHeaderTopLimit, ithermoBlockRegion.X1, verticalHeaderYPos, -1)
                Call InitLineShape(branchLine)
            Else
                branchLine = page.Shapes.AddLine(outdoorMinXPos, horizontalHeaderTopLimit, ithermoBlockRegion.X2, horizontalHeaderTopLimit, -1)
                Call InitLineShape(branchLine)
                branchLine = page.Shapes.AddLine(ithermoBlockRegion.X2, horizontalHeaderTopLimit, ithermoBlockRegion.X2, verticalHeaderYPos, -1)
                Call InitLineShape(branchLine)
            End If

            '-- 蓄熱槽を複数使用している場合に水平ヘッダーの最終点にブランチ画像を表示する
            If _ts.IceThermalStorageUnits.Count > 1 Then
                If direct = 0 Then
                    workImage = page.Shapes.AddImage(New SdoPoint(groundHorizonMinXPos, horizontalHeaderTopLimit), _root.ImageManager.GetImage("branch_left"), -1)
                Else
                    workImage = page.Shapes.AddImage(New SdoPoint(groundHorizonMaxXPos, horizontalHeaderTopLimit), _root.ImageManager.GetImage("branch_right"), -1)
                End If
                Call InitImageShape(workImage)
                If pipeBranchModel IsNot Nothing Then
                    textList.Add(textList.Count + 1, New TextOutputInfo(pipeBranchModel.ModelName, New SdoPoint(workImage.Pin.X, workImage.Pin.Y - 10), SdoShapePinTypes.CenterTop))
                End If
            End If

            '-- ブランチヘッダー分岐とブランチ画像のポート名を出力する
            If direct = 0 Then
                ' Junction of the riser and the lower header: with one storage unit a tee image
                ' and the TextManager text for TextResourceKeys.現地手配, otherwise a branch image and
                ' the branch model name.
                Dim imageName As String = If(_ts.IceThermalStorageUnits.Count = 1, "tees_top", "branch_left")
                workImage = page.Shapes.AddImage(New SdoPoint(ithermoBlockRegion.X1, verticalHeaderYPos), _root.ImageManager.GetImage(imageName), -1)
            Else
                Dim imageName As String = If(_ts.IceThermalStorageUnits.Count = 1, "tees_top", "branch_right")
                workImage = page.Shapes.AddImage(New SdoPoint(ithermoBlockRegion.X2, verticalHeaderYPos), _root.ImageManager.GetImage(imageName), -1)
            End If
            Call InitImageShape(workImage)

            If _ts.IceThermalStorageUnits.Count = 1 Then
                textList.Add(textList.Count + 1, New TextOutputInfo(_root.TextManager.GetText(TextResourceKeys.現地手配), New SdoPoint(workImage.Pin.X, workImage.Pin.Y - 10), SdoShapePinTypes.CenterTop))
            Else
                If pipeBranchModel IsNot Nothing Then
                    textList.Add(textList.Count + 1, New TextOutputInfo(pipeBranchModel.ModelName, New SdoPoint(workImage.Pin.X, workImage.Pin.Y - 10), SdoShapePinTypes.CenterTop))
                End If
            End If

        Else
            '--液管

            If direct = 0 Then
                ' Liquid layout: a lower header steps from unit to unit toward the storage side,
                ' and a return header steps back from the page edge; each has a drop line to every
                ' storage unit.
                branchLine = page.Shapes.AddLine(outdoorMinXPos, verticalHeaderYPos, ithermoBlockRegion.X1, verticalHeaderYPos, -1)
            Else
                branchLine = page.Shapes.AddLine(outdoorMaxXPos, verticalHeaderYPos, ithermoBlockRegion.X2, verticalHeaderYPos, -1)
            End If
            Call InitLineShape(branchLine)

            '-- 室外機を複数使用している場合に外機のベースラインにブランチ画像を表示する
            If _ts.OutdoorUnits.Count > 1 Then
                If direct = 0 Then
                    workImage = page.Shapes.AddImage(New SdoPoint(outdoorMaxXPos, verticalHeaderYPos), _root.ImageManager.GetImage("branch_right"), -1)
                Else
                    workImage = page.Shapes.AddImage(New SdoPoint(outdoorMinXPos, verticalHeaderYPos), _root.ImageManager.GetImage("branch_left"), -1)
                End If
                Call InitImageShape(workImage)
            End If

            Dim groundHorizonMinXPos = Double.MaxValue
            Dim groundHorizonMaxXPos = Double.MinValue
            Dim horizontalHeaderTopLimit As Double = 0
            Dim topMargin As Double = 50

            ' The lower header starts at the outdoor block edge that faces the storage units.
            Dim workPoin1 As New SdoPoint
            Dim workPoint2 As New SdoPoint
            If direct = 0 Then
                workPoin1 = New SdoPoint(outdoorBlockRegion.X2, verticalHeaderYPos)
            Else
                workPoin1 = New SdoPoint(outdoorBlockRegion.X1, verticalHeaderYPos)
            End If

            ' direct = 0 walks the sorted units left to right (0 up to Count - 1); direct = 1
            ' walks them right to left.
            Dim sIndex = If(direct = 0, 0, sortedThermoList.Count - 1)
            Dim eIndex = If(direct = 0, sortedThermoList.Count - 1, 0)
            Dim indexStep = If(direct = 0, 1, -1)

            portCaption = "φ" & liquidPipeSize.ToString("0.00")

            For i As Integer = sIndex To eIndex Step indexStep
                ' Each step ends 10 before the unit's pin on the approach side. With pins at 400
                ' and 600 and a start edge at 250 (direct = 0), the segments are 250→390 and
                ' 390→590.
                workPoint2 = New SdoPoint(sortedThermoList.Keys(i) + If(direct = 0, -1, 1) * 10, verticalHeaderYPos)
                branchLine = page.Shapes.AddLine(workPoin1.X, workPoin1.Y, workPoint2.X, workPoint2.Y, -1)
                Call InitLineShape(branchLine)

                ' The liquid caption sits 20 left and 40 above each pin, right-aligned so it ends
                ' just left of the drop line.
                textList.Add(textList.Count + 1, New TextOutputInfo(portCaption, New SdoPoint(sortedThermoList.Values(i).Shape.Pin.X - 20, sortedThermoList.Values(i).Shape.Pin.Y - 40), SdoShapePinTypes.RightMiddle))

                branchLine = page.Shapes.AddLine(workPoint2.X, workPoint2.Y, workPoint2.X, sortedThermoList.Values(i).Shape.Pin.Y, -1)
                Call InitLineShape(branchLine)
                ' Only the first unit reached gets the branch image and model caption, and only if
                ' there are several units.
                If i = sIndex And _ts.IceThermalStorageUnits.Count > 1 Then
                    '-- 蓄熱槽を複数使用している場合に水平ヘッダーの最終点にブランチ画像を表示する
                    workImage = page.Shapes.AddImage(workPoint2, _root.ImageManager.GetImage(If(direct = 0, "branch_left", "branch_right")), -1)
                    Call InitImageShape(workImage)
                    If pipeBranchModel IsNot Nothing Then
                        textList.Add(textList.Count + 1, New TextOutputInfo(pipeBranchModel.ModelName, New SdoPoint(workImage.Pin.X, workImage.Pin.Y - 10), SdoShapePinTypes.CenterTop))
                    End If
                End If
                ' 座標更新
                workPoin1 = workPoint2
            Next

            ' With several units the return header is 10 above the lower header so the two lines
            ' stay apart; with one unit they share a height.
            If _ts.IceThermalStorageUnits.Count = 1 Then
                horizontalHeaderTopLimit = verticalHeaderYPos
            Else
                horizontalHeaderTopLimit = verticalHeaderYPos - 10
            End If
            ' The return header starts at the page edge on the storage side (PaperSize.Width for
            ' direct = 0, 0 for direct = 1) and walks the units in the reverse order of the first
            ' loop.
            workPoin1 = New SdoPoint(If(direct = 0, page.PaperSize.Width, 0), horizontalHeaderTopLimit)
            sIndex = If(direct = 1, 0, sortedThermoList.Count - 1)
            eIndex = If(direct = 1, sortedThermoList.Count - 1, 0)
            indexStep = If(direct = 1, 1, -1)
            For i As Integer = sIndex To eIndex Step indexStep
                ' Offsets are mirrored: 10 past each pin on the far side, so each unit's two drop
                ' lines sit 20 apart (e.g. 590 and 610 for a pin at 600).
                workPoint2 = New SdoPoint(sortedThermoList.Keys(i) + If(direct = 1, -1, 1) * 10, horizontalHeaderTopLimit)
                branchLine = page.Shapes.AddLine(workPoin1.X, workPoin1.Y, workPoint2.X, workPoint2.Y, -1)
                Call InitLineShape(branchLine)
                ' For every unit after the first, the drop leaves a gap from 5 above to 5 below
                ' the lower header where it crosses it. With the header at 420 it stops at 415 and
                ' resumes at 425.
                If i <> sIndex Then
                    '--複数の蓄熱槽を接続している場合での接続管
                    branchLine = page.Shapes.AddLine(workPoint2.X, workPoint2.Y, workPoint2.X, verticalHeaderYPos - 5, -1)
                    Call InitLineShape(branchLine)
                    branchLine = page.Shapes.AddLine(workPoint2.X, verticalHeaderYPos + 5, workPoint2.X, sortedThermoList.Values(i).Shape.Pin.Y, -1)
                    Call InitLineShape(branchLine)
                Else
                    '--1台の蓄熱槽または複数台の蓄熱槽の1台目の場合
                    branchLine = page.Shapes.AddLine(workPoint2.X, workPoint2.Y, workPoint2.X, sortedThermoList.Values(i).Shape.Pin.Y, -1)
                    Call InitLineShape(branchLine)
                End If

                ' This caption mirrors the first one: 20 right of the pin, left-aligned.
                textList.Add(textList.Count + 1, New TextOutputInfo(portCaption, New SdoPoint(sortedThermoList.Values(i).Shape.Pin.X + 20, sortedThermoList.Values(i).Shape.Pin.Y - 40), SdoShapePinTypes.LeftMiddle))

                If i = sIndex And _ts.IceThermalStorageUnits.Count > 1 Then
                    '-- 蓄熱槽を複数使用している場合に水平ブランチの最終点にブランチ画像を表示する
                    workImage = page.Shapes.AddImage(workPoint2, _root.ImageManager.GetImage(If(direct = 1, "branch_left", "branch_right")), -1)
                    Call InitImageShape(workImage)

                    If pipeBranchModel IsNot Nothing Then
                        textList.Add(textList.Count + 1, New TextOutputInfo(pipeBranchModel.ModelName, New SdoPoint(workImage.Pin.X, workImage.Pin.Y - 10), SdoShapePinTypes.CenterTop))
                    End If
                End If
                ' 座標更新
                workPoin1 = workPoint2
            Next
        End If
        ' Queued captions are written last, each with the information font at height 18; empty
        ' captions are skipped.
        For Each ti In textList.Values
            If ti.Text.Length > 0 Then
                Dim workText = page.Shapes.AddText(ti.Point.X, ti.Point.Y, ti.Text, -1)
                workText.PinType = ti.PinType
                workText.TextFontName = SpgGlobalModule.SpgDrawingConfig.InformationFontName
                workText.TextFontHeight = 18
                workText.Refresh()
            End If
        Next

        ' Called after every shape is on the page, so the wrapper collects the complete set.
        Call wrapper.CollectShapeOrder(page.Shapes)

    End Sub
    ''' <summary>
    ''' Every detail line gets the same width and two-way refrigerant color, so they match one
    ''' another.
    ''' </summary>
    Private Sub InitLineShape(ByVal line As SdoShape)
        line.LineWidth = 3
        line.LineColor = SpgGlobalModule.SpgDrawingConfig.RefrigerantTube_2way
    End Sub
    ''' <summary>
    ''' Branch and tee images are drawn 15 by 15 and centered on their pin, which is the junction
    ''' point passed to AddImage.
    ''' </summary>
    Private Sub InitImageShape(ByVal img As SdoImageShape)
        img.Width = 15
        img.Height = 15
        img.PinType = SdoShapePinTypes.CenterMiddle
        img.Refresh()
    End Sub

    ''' <summary>
    ''' Builds a display-only page inside container and copies the system page's relevant shapes
    ''' into it. The wrapper and page come back through ByRef, so the WithEvents fields are written
    ''' when the call returns.
    ''' </summary>
    Private Sub InitializeSdoCanvas(ByRef sdoWrapper As TubingDetailDialogSdoWrapper, ByRef page As SdoPage, ByVal container As Panel)
        ' Each pane gets a wrapper of its own sized to the system's canvas block count.
        sdoWrapper = New TubingDetailDialogSdoWrapper(_root)
        sdoWrapper.BlockCount = _ts.CanvasBlockCount
        page = sdoWrapper.AddSdoPage(container)

        ' 先に問題PageをActiveにしておく
        sdoWrapper.Pages.ItemAt(0).Activate()

        ' レイアウト情報初期化
        sdoWrapper.RefreshDrawArea(page)

        ' ページの表示範囲設定
        page.ZoomAll()
        ' The page is drawn once here before layers are locked and shapes copied; RefreshGraphics
        ' later zooms it to the system area.
        page.Draw()

        ' レイヤーの初期設定
        For Each layer As SdoLayer In page.Layers
            ' Layers are disabled and excluded from point search, and scrolling is turned off
            ' below, so the pane cannot be edited.
            layer.Enabled = False
            layer.PointSearch = False
        Next

        ' オブジェクトコントロール不可
        page.WindowScrollbarVisible = False
        page.AutoScroll = False

        ' オブジェクトの生成
        Dim bs As SdoShape
        Dim flg As Boolean
        Dim ns As SdoShape
        With page.Shapes
            ' Copies from the system's page; the source shapes are only read, and each copy is a
            ' new shape imported from one.
            For Each bs In _ts.SdoPage.Shapes
                flg = False
                ' Line shapes are copied only from layer 100 or the refrigerant pipe layer.
                If bs.ShapeType = SdoShapeTypes.線分 Then
                    Select Case bs.LayerKey
                        Case 100, SpgLayerKeys.RefPipe ' タイプ（エリア）, 冷媒管接続
                            flg = True
                    End Select
                Else
                    ' Other shapes are chosen by the object type read from their Tag: the listed
                    ' unit, valve and fitting types are always copied.
                    Select Case SpgGlobalModule.GetObjectType(bs.Tag)
                        Case 室外機, 室内機, ObjectTypeKeys.氷蓄熱ユニット, _
                             ObjectTypeKeys.トリプル, _
                             ObjectTypeKeys.ヘッダー, _
                             ObjectTypeKeys.電磁弁, _
                             ObjectTypeKeys.集合電磁弁, _
                             ObjectTypeKeys.ボールバルブ, _
                             ObjectTypeKeys.ガス管弁キット, ObjectTypeKeys.電動弁, ObjectTypeKeys.レデューサー
                            ' 各機及び冷媒管接続
                            flg = True
                        ' Shapes of this type are never copied, even on the refrigerant pipe
                        ' layer.
                        Case ObjectTypeKeys.分岐菅
                            '--ヘッダーの表示/非表示で処理を分岐させるため
                        Case Else
                            ' Other types are copied only when they lie on the refrigerant pipe
                            ' layer.
                            If bs.LayerKey = SpgLayerKeys.RefPipe Then flg = True
                    End Select
                End If
                If flg = True Then
                    ' The new shape takes its type from the source; Import then copies the rest of
                    ' the source shape.
                    ns = .Add(bs.ShapeType, -1, -1)
                    ns.Import(bs, False)
                    ns.Refresh()
                End If
            Next
        End With
    End Sub

    Private Sub mainPanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles mainPanel.Resize
        ' Splits the panel height into two equal panes with a 3-pixel gap; a height of 603 gives
        ' 300 each, and the liquid pane starts 3 below the gas pane.
        Dim pheight As Integer = (Me.mainPanel.Size.Height - 3) \ 2
        Me.gasPanePanel.Height = pheight
        Me.liquidPanePanel.Height = pheight
        Me.liquidPanePanel.Top = Me.gasPanePanel.Bottom + 3

        Call RefreshGraphics()
    End Sub

    Private Sub tubingDetailDialog_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated, Me.Shown
        ' Draws only on the first activation after _firstActivate is set, not on every return to
        ' the dialog. Shown stands in where no window manager activates the dialog (Mono under
        ' Xvfb).
        If _firstActivate Then
            ' Cleared before drawing, so when both Activated and Shown fire only the first one
            ' redraws.
            _firstActivate = False
            RefreshGraphics()
        End If
    End Sub

    Private Sub RefreshGraphics()
        ' Checks for Nothing so a Resize raised before the constructor has built the pages does
        ' not fail.
        If _gasPage IsNot Nothing Then
            _gasPage.ZoomArea(_activeRect)
            _gasPage.Draw()
        End If
        If _liquidPage IsNot Nothing Then
            _liquidPage.ZoomArea(_activeRect)
            _liquidPage.Draw()
        End If
    End Sub

    Private Sub tubingDetailDialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Saves size and location so Load can restore them when the dialog opens again.
        _root.AppConfig.SetFormBounds(Me)
    End Sub

    Private Sub tubingDetailDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Size and location are restored first, then SetFormPosInScreen gets the final form;
        ' StartPosition is Manual so the location is kept.
        Me.Size = _root.AppConfig.GetFormSize(Me)
        Me.Location = _root.AppConfig.GetFormLocation(Me)
        _root.AppConfig.SetFormPosInScreen(Me)
    End Sub

    Private Sub closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closeButton.Click
        Me.Close()
    End Sub

    Private Sub OnSdoPage_MouseZoom(ByVal sender As Object, ByVal e As SdoCancelMouseEventArgs) Handles _gasPage.MouseZoom, _liquidPage.MouseZoom
        ' Cancelling keeps both panes fixed at the zoom set by RefreshGraphics.
        e.Cancel = True
    End Sub
End Class
End Namespace
