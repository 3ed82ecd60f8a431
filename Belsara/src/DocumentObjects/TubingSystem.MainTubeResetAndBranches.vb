' Resets pipe size-ups on a tubing system and rebuilds its branch markers from the drawing.
' ResetMainTubeSizeUp picks the tubes to reset from GroupKey and, for some groups, from the
' outdoor unit count. Each reset sets SizeUpIndex to 0 and the tube shape's LineWidth to 3.
' RefreshBranch throws away the current branch shapes and the _branches list. It then scans the
' page for points where three polyline ends meet, places an image and a new Branch at each, and
' finally restores the UseTeesImage flags by position.
Option Strict Off
Option Explicit On

Imports System
Imports Belsara.FixedDataObjects
Imports Belsara.DrawingObjects
Imports Talvato.SpgGlobalModule

Namespace DocumentObjects
    Partial Friend Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

        'メイン菅をサイズアップ 
        Public Sub ResetMainTubeSizeUp()
            ' The group key decides which tubes are reset. Groups not named in the cases fall to
            ' Case Else, which works from _mainTube.
            Select Case GroupKey
                Case OutdoorUnitGroupKeys.GHP_M1ダクト32_40馬力, OutdoorUnitGroupKeys.GHP_マルチ_リニューアル32HP
                    For Each xOutdoorUnit As OutdoorUnit In _outdoorUnits
                        If xOutdoorUnit.OutItems.Count = 1 AndAlso TypeOf xOutdoorUnit.OutItems(0) Is Tube Then
                            Dim xTube As Tube
                            xTube = CType(xOutdoorUnit.OutItems(0), Tube)
                            ' A tube is reset when SizeUpped is set, or when its SizeUpIndex
                            ' equals a ManualSizeUpIndex of 1 or more. For example, SizeUpIndex 2
                            ' with ManualSizeUpIndex 2 is reset even when SizeUpped is False.
                            ' SizeUpIndex 0 with ManualSizeUpIndex 0 is not reset unless SizeUpped
                            ' is set.
                            If xTube.SizeUpped OrElse (xTube.SizeUpIndex = xTube.ManualSizeUpIndex AndAlso xTube.ManualSizeUpIndex >= 1) Then
                                xTube.SizeUpIndex = 0
                                CType(xTube.Shape, SdoShape).LineWidth = 3
                            End If
                        End If
                    Next
                Case OutdoorUnitGroupKeys.GHP_M1_Wマルチ60馬力, OutdoorUnitGroupKeys.GHP_Wマルチ_リニューアル60HP
                    ' For these groups the single outgoing tube is taken from each branch rather
                    ' than from each outdoor unit. The same reset test is used.
                    For Each xOutdoorUnit As Branch In _branches
                        If xOutdoorUnit.OutItems.Count = 1 AndAlso TypeOf xOutdoorUnit.OutItems(0) Is Tube Then
                            Dim xTube As Tube
                            xTube = CType(xOutdoorUnit.OutItems(0), Tube)
                            If xTube.SizeUpped OrElse (xTube.SizeUpIndex = xTube.ManualSizeUpIndex AndAlso xTube.ManualSizeUpIndex >= 1) Then
                                xTube.SizeUpIndex = 0
                                CType(xTube.Shape, SdoShape).LineWidth = 3
                            End If
                        End If
                    Next
                Case OutdoorUnitGroupKeys.GHP_T1大容量, _
                        OutdoorUnitGroupKeys.GHP_T1大容量_リニューアル, _
                        OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_大容量, _
                        OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_大容量ダクト_リニューアル, _
                        OutdoorUnitGroupKeys.GHP_T2大容量, OutdoorUnitGroupKeys.GHP_T2大容量_リニューアル, _
                        OutdoorUnitGroupKeys.GHP_U1大容量, OutdoorUnitGroupKeys.GHP_U1大容量_リニューアル, _
                        OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量, OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量_リニューアル
                    ' Here the choice follows the number of outdoor units. With 2 units the
                    ' outdoor units' own outgoing tubes are checked; with 4 units the branches'
                    ' outgoing tubes are checked.
                    Select Case OutdoorUnits.Count
                        Case 2
                            For Each xOutdoorUnit As OutdoorUnit In _outdoorUnits
                                If xOutdoorUnit.OutItems.Count = 1 AndAlso TypeOf xOutdoorUnit.OutItems(0) Is Tube Then
                                    Dim xTube As Tube
                                    xTube = CType(xOutdoorUnit.OutItems(0), Tube)
                                    If xTube.SizeUpped OrElse (xTube.SizeUpIndex = xTube.ManualSizeUpIndex AndAlso xTube.ManualSizeUpIndex >= 1) Then
                                        xTube.SizeUpIndex = 0
                                        CType(xTube.Shape, SdoShape).LineWidth = 3
                                    End If
                                End If
                            Next
                        Case 4
                            For Each xOutdoorUnit As Branch In _branches
                                If xOutdoorUnit.OutItems.Count = 1 AndAlso TypeOf xOutdoorUnit.OutItems(0) Is Tube Then
                                    Dim xTube As Tube
                                    xTube = CType(xOutdoorUnit.OutItems(0), Tube)
                                    If xTube.SizeUpped OrElse (xTube.SizeUpIndex = xTube.ManualSizeUpIndex AndAlso xTube.ManualSizeUpIndex >= 1) Then
                                        xTube.SizeUpIndex = 0
                                        CType(xTube.Shape, SdoShape).LineWidth = 3
                                    End If
                                End If
                            Next
                        ' With 3 units, or any count not listed, no tube is changed.
                        Case 3
                            Exit Select
                    End Select
                Case Else
                    If _mainTube IsNot Nothing Then
                        ' The main tube's master is read before any change and is later compared
                        ' by reference, not by value.
                        Dim xMainTubeMaster As FixedTube = _mainTube.BaseMaster
                        ' Unlike the group cases above, only SizeUpped is tested here, and the
                        ' other tubes are checked only when the main tube itself was reset.
                        If _mainTube.SizeUpped Then
                            _mainTube.SizeUpIndex = 0
                            CType(_mainTube.Shape, SdoShape).LineWidth = 3
                            ' For GHP divisions, the related tubes are those that run between two
                            ' branch objects. For other divisions, or when OutdoorUnitDivision is
                            ' Nothing, they are the tubes sharing the main tube's master.
                            If OutdoorUnitDivision IsNot Nothing AndAlso OutdoorUnitDivision.Type = EnergyTypes.GHP Then
                                For Each xTube As Tube In _tubes
                                    If xTube IsNot _mainTube Then
                                        If xTube.InItems.Count > 0 AndAlso xTube.OutItems.Count > 0 Then
                                            ' Only the first in item and the first out item are
                                            ' examined. Tubes with no in items or no out items are
                                            ' skipped.
                                            If GetObjectType(xTube.InItems(0)) = ObjectTypeKeys.分岐菅 AndAlso _
                                            GetObjectType(xTube.OutItems(0)) = ObjectTypeKeys.分岐菅 Then
                                                If xTube.SizeUpped Then
                                                    xTube.SizeUpIndex = 0
                                                    CType(xTube.Shape, SdoShape).LineWidth = 3
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            Else
                                For Each xTube As Tube In _tubes
                                    If xTube IsNot _mainTube Then
                                        If xTube.BaseMaster Is xMainTubeMaster Then
                                            If xTube.SizeUpped Then
                                                xTube.SizeUpIndex = 0
                                                CType(xTube.Shape, SdoShape).LineWidth = 3
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If

            End Select

        End Sub

        ''' <summary>
        ''' Recreates every Branch from the geometry on _sdoPage, so any branch data other than
        ''' UseTeesImage is lost and rebuilt.
        ''' </summary>
        Public Sub RefreshBranch()

            Dim xNewShapeAdded As Boolean = False
            Dim xPoints As New List(Of SdoPoint)
            Dim xBranchImage As Image = _root.ImageManager.GetImage("branch_top")
            ' The flags are saved in _branches order, because the branches themselves are about to
            ' be discarded.
            Dim xTeeImageUsed As New List(Of Boolean)

            'テーブルに使っているリストを消す
            For Each xBranch As Branch In _branches
                xTeeImageUsed.Add(xBranch.UseTeesImage)
                If xBranch.Shape IsNot Nothing AndAlso _sdoPage.Shapes.Contains(xBranch.Shape.Key) Then
                    ' A shape is removed only when the page still holds its key, so a branch whose
                    ' shape is already gone does not fail here.
                    _sdoPage.Shapes.Remove(xBranch.Shape.Key, False)
                End If
            Next

            ' From this point _branches is empty until the scan below adds branches back in the
            ' order they are found.
            _branches.Clear()

            ' Each pass stops at the first new image it adds and starts the scan over, so the
            ' enumeration of _sdoPage.Shapes restarts after that collection has changed. The loop
            ' ends after a full pass adds nothing.
            Do

                xNewShapeAdded = False

                For Each xHead As SdoShape In _sdoPage.Shapes
                    If xHead.LayerKey = LayerKeys.配管要素レイヤ And _
                        xHead.ShapeType = SdoShapeTypes.直角ポリライン AndAlso xHead.Vertexes.Count > 0 Then
                        For I1 As Integer = 0 To 1
                            Dim xPoint As SdoPoint
                            ' The count starts at 1 for the head polyline itself; each other
                            ' polyline with an end on the same point adds 1.
                            Dim xConnection As Integer = 1
                            If I1 = 0 Then
                                xPoint = xHead.Vertexes.Item(0)
                            Else
                                xPoint = xHead.Vertexes.Item(xHead.Vertexes.Count - 1)
                            End If
                            For Each xBody As SdoShape In _sdoPage.Shapes
                                If xBody.LayerKey = LayerKeys.配管要素レイヤ And _
                                    xBody.ShapeType = SdoShapeTypes.直角ポリライン And _
                                    xBody IsNot xHead AndAlso xBody.Vertexes.Count > 0 Then
                                    Dim xBodyPoint(1) As SdoPoint
                                    ' Only the first and last vertexes of the other polyline are
                                    ' compared, so a point touching the middle of a line is not
                                    ' counted.
                                    If xPoint.Identical(xBody.Vertexes.Item(0)) Then
                                        xConnection += 1
                                        xBodyPoint(0) = xBody.Vertexes.Item(0)
                                        xBodyPoint(1) = xBody.Vertexes.Item(1)
                                    ElseIf xPoint.Identical(xBody.Vertexes.Item(xBody.Vertexes.Count - 1)) Then
                                        xConnection += 1
                                        xBodyPoint(0) = xBody.Vertexes.Item(xBody.Vertexes.Count - 1)
                                        xBodyPoint(1) = xBody.Vertexes.Item(xBody.Vertexes.Count - 2)
                                    End If
                                End If
                            Next
                            ' A count of 3 means exactly two other polylines end at this point.
                            ' With one other polyline the count is 2, a plain joint; with three
                            ' others it is 4. Neither of those gets a branch.
                            If xConnection = 3 Then
                                Dim xBranchShape As SdoShape
                                xBranchShape = _sdoPage.Shapes.Search(xPoint)
                                ' Search is called again from the previous hit until an image
                                ' shape is found or nothing is left. A point that already carries
                                ' an image gets no new branch.
                                Do Until xBranchShape Is Nothing
                                    If xBranchShape.ShapeType = SdoShapeTypes.イメージ Then
                                        Exit Do
                                    Else
                                        xBranchShape = _sdoPage.Shapes.Search(xPoint, xBranchShape)
                                    End If
                                Loop

                                ' xPoints also guards against placing a second image at a point
                                ' already handled in this call.
                                If xBranchShape Is Nothing AndAlso Not xPoints.Contains(xPoint) Then
                                    xPoints.Add(xPoint)
                                    Dim xBi As SdoImageShape = _sdoPage.Shapes.AddImage(xPoint, xBranchImage, -1)
                                    xBi.LayerKey = LayerKeys.総配管記号レイヤ
                                    xBi.PinType = SdoShapePinTypes.RightBottom
                                    xBi.Width = 15
                                    xBi.Height = 15
                                    xBi.SizeLocked = True

                                    xBi.Refresh()

                                    Dim xBranch As Branch
                                    xBranch = _branches.Add

                                    ' The image and the Branch refer to each other through Tag and
                                    ' Shape, so either one can be reached from the other.
                                    xBi.Tag = xBranch

                                    xBranch.Shape = xBi

                                    xNewShapeAdded = True
                                    Exit For
                                End If
                            End If
                        Next
                        If xNewShapeAdded Then
                            Exit For
                        End If
                    End If
                Next
            Loop While xNewShapeAdded = True

            ' The saved flags are matched to new branches only by position and only when the
            ' counts agree. For example, three saved flags with two new branches restore nothing,
            ' and the new branches keep their defaults.
            If Not xTeeImageUsed.Count = _branches.Count Then Exit Sub
            Dim index As Integer
            index = 0

            For Each branch As Branch In _branches
                ' With equal counts, flags [True, False, True] go to the first, second and third
                ' new branch in that order, whatever points those branches now sit on.
                branch.UseTeesImage = xTeeImageUsed(index)
                index += 1
            Next

        End Sub

    End Class

End Namespace
