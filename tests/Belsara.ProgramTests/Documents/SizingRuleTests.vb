Imports Belsara.DocumentObjects
Imports Belsara.FixedDataObjects
Imports Talvato.SpgGlobalModule
Imports Xunit

Namespace DocumentTests

    ''' <summary>
    ''' The rules the edit pipeline applies to a system: tube sizes from the master tables, the
    ''' main-tube size-up over 50 m and the indoor/outdoor capacity-ratio check.
    ''' </summary>
    <Collection("Program")>
    Public Class SizingRuleTests

        Private ReadOnly _host As ProgramHost = ProgramHost.Instance

        Private Function SampleSystem(ByVal outdoorKey As Integer) As TubingSystem
            Dim ts As TubingSystem = _host.NewDocument().TubingSystems.ItemAt(0)
            _host.AddOutdoorUnit(ts, outdoorKey, 300, 700)
            _host.AddIndoorUnit(ts, 5, 300, 300)
            _host.AddIndoorUnit(ts, 5, 500, 300)
            _host.AddTube(ts, 300, 700, 300, 500)
            _host.AddTube(ts, 300, 500, 300, 300)
            _host.AddTube(ts, 300, 500, 500, 500, 500, 300)
            _host.AfterEdit()
            Return ts
        End Function

        <Theory>
        <InlineData(1, 22.22, 9.52)>
        <InlineData(3, 28.58, 12.7)>
        Public Sub MainTubeSizeFollowsTheOutdoorCapacity(ByVal outdoorKey As Integer, ByVal gas As Double, ByVal liquid As Double)
            Dim ts As TubingSystem = SampleSystem(outdoorKey)
            Assert.Equal(CDec(gas), CDec(ts.MainTube.Master.GasPipeSize))
            Assert.Equal(CDec(liquid), CDec(ts.MainTube.Master.LiquidPipeSize))
            ' The tubes to the indoor units are sized by the indoor units, not the outdoor unit.
            Assert.NotSame(ts.MainTube.Master, ts.Tubes.ItemAt(1).Master)
        End Sub

        <Theory>
        <InlineData(60.0, True)>
        <InlineData(50.0, False)>
        Public Sub MainTubeOver50mIsSizedUpBehindAReducer(ByVal mainLength As Double, ByVal sizedUp As Boolean)
            Dim ts As TubingSystem = SampleSystem(1)
            Dim normalSize As FixedTube = ts.MainTube.Master
            ts.MainTube.Length = mainLength
            ts.Tubes.ItemAt(1).Length = 5
            ts.Tubes.ItemAt(2).Length = 5

            ' As on opening a file: the size-up runs without its message box.
            ts.RefreshAllAutoSizeUp(True)

            Assert.Equal(sizedUp, ts.MainTube.SizeUpped)
            Assert.Equal(sizedUp, ts.MainTube.SizeUpedByMain50)
            Assert.Equal(If(sizedUp, 1, 0), ts.Reducers.Count)
            If sizedUp Then
                Assert.NotSame(normalSize, ts.MainTube.Master)
                Assert.True(ts.MainTube.Master.GasPipeSize > normalSize.GasPipeSize)
                ' The reducer cuts the drawn main tube (300, 700)-(300, 500) at its middle.
                Assert.Equal(600.0, ts.Reducers.ItemAt(0).Shape.Pin.Y, 0)
            Else
                Assert.Same(normalSize, ts.MainTube.Master)
            End If
        End Sub

        <Theory>
        <InlineData(1, 5, 2, True)>
        <InlineData(1, 5, 4, False)>
        <InlineData(1, 8, 4, True)>
        <InlineData(21, 14, 5, False)>
        <InlineData(21, 14, 11, True)>
        Public Sub CapacityRatioOutsideTheOutdoorUnitsLimitsIsAnError(ByVal outdoorKey As Integer, ByVal indoorKey As Integer, ByVal count As Integer, ByVal isError As Boolean)
            ' PA-P280UX takes its limits from MinCapacityRatio and MaxCapacityRatio; GH-P450T1
            ' (GHP T1 multi) takes its maximum from T1MaxRatioSystem1 for PK-P56K units.
            Dim ts As TubingSystem = _host.NewDocument().TubingSystems.ItemAt(0)
            _host.AddOutdoorUnit(ts, outdoorKey, 300, 700)
            For i As Integer = 0 To count - 1
                _host.AddIndoorUnit(ts, indoorKey, 100 + 200 * i, 300)
            Next
            _host.AfterEdit()

            Dim found As Boolean = False
            For Each e As ErrorListItem In ts.ErrorLists
                If e.ErrorTypeKey = ErrorListTypeKeys.室内外容量比 Then found = True
            Next
            Assert.Equal(isError, found)
        End Sub

        <Fact>
        Public Sub OutdoorUnitWithoutAModelIsReportedAsUnconfirmed()
            ' As placed from its division's node in the tree: the division but no model yet.
            Dim ts As TubingSystem = _host.NewDocument().TubingSystems.ItemAt(0)
            _host.AddOutdoorUnit(ts, 1, 300, 700).Master = Nothing
            _host.AddIndoorUnit(ts, 5, 300, 300)
            _host.AddIndoorUnit(ts, 5, 500, 300).Master = Nothing
            _host.AddTube(ts, 300, 700, 300, 500)
            _host.AddTube(ts, 300, 500, 300, 300)
            _host.AddTube(ts, 300, 500, 500, 500, 500, 300)

            _host.AfterEdit()

            Dim found As Boolean = False
            For Each e As ErrorListItem In ts.ErrorLists
                If e.ErrorTypeKey = ErrorListTypeKeys.室外機品番未確定 Then found = True
            Next
            Assert.True(found)
        End Sub

    End Class

End Namespace
