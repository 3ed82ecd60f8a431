Imports System.IO
Imports Belsara.DocumentObjects
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects
Imports Talvato.SpgGlobalModule
Imports Xunit

Namespace DocumentTests

    ''' <summary>
    ''' The document model's jobs through Document and TubingSystem as the program joins them:
    ''' File ▸ New, systems copied, the edit pipeline (connections, branches, sizing, checks),
    ''' automatic tubing, actual capacity, save and open.
    ''' </summary>
    <Collection("Program")>
    Public Class DocumentTests

        Private ReadOnly _host As ProgramHost = ProgramHost.Instance

        <Fact>
        Public Sub NewDocumentStartsWithOneSystemAndCopiesASystemWithItsUnits()
            Dim doc As Document = _host.NewDocument()
            Assert.Equal(1, doc.TubingSystems.Count)
            Dim ts As TubingSystem = doc.TubingSystems.ItemAt(0)
            Assert.NotNull(ts.SdoPage)
            ' Defaults come from the master data's [Default Value] table.
            Assert.Equal(CDbl(FixedDatas.DefaultValues(DefaultValueKeys.外気夏季_DB)), ts.Temperature.DB.Summer)

            _host.BuildSampleSystem(ts)
            _host.AfterEdit()
            ' An EEE valve on the main tube goes along with the copy.
            ts.Tubes.ItemAt(0).EEEValveConnected = True
            _host.CallMainWindow("editSystemCopyMenuItem_Click", Nothing, EventArgs.Empty)

            Assert.Equal(2, doc.TubingSystems.Count)
            Dim copy As TubingSystem = doc.TubingSystems.ItemAt(1)
            Assert.NotEqual(ts.Text, copy.Text)
            Assert.Equal(1, copy.OutdoorUnits.Count)
            Assert.Equal(2, copy.IndoorUnits.Count)
            Assert.Equal(ts.Tubes.Count, copy.Tubes.Count)
            Assert.Same(ts.OutdoorUnits.ItemAt(0).Master, copy.OutdoorUnits.ItemAt(0).Master)
            Assert.True(copy.Tubes(ts.Tubes.ItemAt(0).Key).EEEValveConnected)
        End Sub

        <Fact>
        Public Sub EditPipelineConnectsSizesAndChecksTheSystem()
            Dim doc As Document = _host.NewDocument()
            Dim ts As TubingSystem = doc.TubingSystems.ItemAt(0)
            Dim errorListChanged As Integer = 0
            Dim resultChanged As Integer = 0
            AddHandler ts.ErrorListChanged, Sub() errorListChanged += 1
            AddHandler ts.ResultChanged, Sub() resultChanged += 1

            _host.BuildSampleSystem(ts)
            _host.AfterEdit()

            ' The three tube ends meeting at (300, 500) make a branch; every tube is connected at
            ' both ends and has a size from the master tables.
            Assert.Equal(1, ts.Branches.Count)
            For Each t As Tube In ts.Tubes
                Assert.Equal(1, t.InItems.Count)
                Assert.Equal(1, t.OutItems.Count)
                Assert.NotNull(t.Master)
            Next
            Assert.True(ts.MainTube.IsConnectOutdoorUnit)

            ' 2 x 5.6 kW against 28 kW is 40 %, below the unit's minimum of 50 %.
            Assert.Equal(40.0, ts(CoolHeatKeys.冷房))
            Dim keys As New List(Of ErrorListTypeKeys)
            For Each e As ErrorListItem In ts.ErrorLists
                keys.Add(e.ErrorTypeKey)
            Next
            Assert.Contains(ErrorListTypeKeys.室内外容量比, keys)
            Assert.DoesNotContain(ErrorListTypeKeys.冷媒配管接続, keys)
            Assert.True(errorListChanged > 0)
            Assert.True(resultChanged > 0)

            ' The system name stays on the page through later refreshes.
            _host.AfterEdit()
            Assert.True(ts.SdoPage.Shapes.Contains(ts.NameComment.Shape))
        End Sub

        <Fact>
        Public Sub AutomaticTubingConnectsEveryIndoorUnit()
            Dim doc As Document = _host.NewDocument()
            Dim ts As TubingSystem = doc.TubingSystems.ItemAt(0)
            ' E形 エスパシオ allows a triple: one outdoor and four indoor units make a double twin.
            _host.AddOutdoorUnit(ts, 32, 500, 700)
            For i As Integer = 0 To 3
                _host.AddIndoorUnit(ts, 3, 100 + i * 200, 300)
            Next

            ts.AutoTubing()
            _host.AfterEdit()

            Assert.Equal(3, ts.Branches.Count)
            For Each br As Branch In ts.Branches
                Assert.NotNull(br.Master)
            Next
            For Each iu As IndoorUnit In ts.IndoorUnits
                Assert.Equal(1, iu.InItems.Count)
                Assert.IsType(Of Tube)(iu.InItems(0))
            Next
            Assert.Equal(1, ts.OutdoorUnits.ItemAt(0).OutItems.Count)
        End Sub

        <Fact>
        Public Sub AutoTubingMenuGivesEachBranchItsModelInTheJointList()
            ' Tool ▸ Auto tubing on an electric (PA-P280UX) and a gas (GH-P450T1) system, each with
            ' two 5.6 kW and one 4.5 kW indoor units: two branches, each sized from the master's
            ' branch rows and counted on the Information panel's joint list.
            For Each units As Integer() In New Integer()() {New Integer() {1, 5, 4}, New Integer() {21, 14, 13}}
                Dim doc As Document = _host.NewDocument()
                Dim ts As TubingSystem = doc.TubingSystems.ItemAt(0)
                _host.AddOutdoorUnit(ts, units(0), 300, 700)
                _host.AddIndoorUnit(ts, units(1), 100, 300)
                _host.AddIndoorUnit(ts, units(1), 300, 300)
                _host.AddIndoorUnit(ts, units(2), 500, 300)

                _host.CallMainWindow("toolAutoTubingMenuItem_Click", Nothing, EventArgs.Empty)

                Assert.Equal(2, ts.Branches.Count)
                Dim counted As Integer = 0
                For Each item As Windows.Forms.ListViewItem In _host.MainWindow.jointListView.Items
                    counted += CInt(item.SubItems(1).Text)
                Next
                For Each br As Branch In ts.Branches
                    Assert.NotNull(br.Master)
                    Assert.Contains(_host.MainWindow.jointListView.Items.Cast(Of Windows.Forms.ListViewItem), Function(item) item.Text.EndsWith(" " & br.Master.ModelName))
                Next
                Assert.Equal(2, counted)
                ' The list is rebuilt on every edit; it keeps only the branch group.
                Assert.Equal(1, _host.MainWindow.jointListView.Groups.Count)
            Next
        End Sub

        <Fact>
        Public Sub BasicAutomaticTubingTeesEveryIndoorUnitOffOneRow()
            Dim doc As Document = _host.NewDocument()
            Dim ts As TubingSystem = doc.TubingSystems.ItemAt(0)
            ' PA-P280UX allows no triple: four indoor units in a row take the basic pattern, whose
            ' row is split where each unit's drop ends on it.
            _host.AddOutdoorUnit(ts, 1, 300, 700)
            For i As Integer = 0 To 3
                _host.AddIndoorUnit(ts, 5, 300 + i * 200, 300)
            Next

            ts.AutoTubing()
            _host.AfterEdit()

            Assert.Equal(3, ts.Branches.Count)
            For Each iu As IndoorUnit In ts.IndoorUnits
                Assert.Equal(1, iu.InItems.Count)
                Assert.IsType(Of Tube)(iu.InItems(0))
            Next
        End Sub

        <Fact>
        Public Sub TripleAutomaticTubingFeedsThreeIndoorUnitsFromOneTriple()
            Dim doc As Document = _host.NewDocument()
            Dim ts As TubingSystem = doc.TubingSystems.ItemAt(0)
            ' E形 エスパシオ with three indoor units takes the triple pattern.
            _host.AddOutdoorUnit(ts, 32, 500, 700)
            For i As Integer = 0 To 2
                _host.AddIndoorUnit(ts, 3, 300 + i * 200, 300)
            Next

            ts.AutoTubing()
            _host.AfterEdit()

            Assert.Equal(1, ts.TripleBranches.Count)
            Assert.Equal(3, ts.TripleBranches.ItemAt(0).OutItems.Count)
            For Each iu As IndoorUnit In ts.IndoorUnits
                Assert.Equal(1, iu.InItems.Count)
                Assert.IsType(Of Tube)(iu.InItems(0))
            Next
            ' Edit ▸ Copy system keeps the triple's direction.
            _host.CallMainWindow("editSystemCopyMenuItem_Click", Nothing, EventArgs.Empty)
            Assert.Equal(BranchDirectionKeys.Top, doc.TubingSystems.ItemAt(1).TripleBranches.ItemAt(0).Direction)
        End Sub

        <Fact>
        Public Sub ActualCapacityComesFromThePACCalculation()
            Dim doc As Document = _host.NewDocument()
            Dim ts As TubingSystem = doc.TubingSystems.ItemAt(0)
            _host.BuildSampleSystem(ts)
            _host.AfterEdit()

            Dim calc As CalculationActualCapacity = ts.Calculation(CalculatingExceptionMode.None, EnergyTypes.All, Nothing)

            Dim total As OutdoorUnitCalcResult = calc.TotalOutdoorUnitResult
            For Each ch As CoolHeatKeys In New CoolHeatKeys() {CoolHeatKeys.冷房, CoolHeatKeys.暖房}
                Assert.Equal(ts.OutdoorUnits.ItemAt(0).GetCapacity(ch), total.RatedCapacity(ch))
                ' At a 40 % load the outdoor unit meets the load: the capacity ratio of the PAC
                ' calculation equals the load, so the corrected capacity is the indoor total.
                Assert.True(total.CapaEstimationByTemp(ch) > 0)
                Assert.Equal(Math.Round(total.RatedCapacity(ch) * total.CapaEstimationByTemp(ch) / 100D, 2), total.EstimationCapa_kw(ch))
                Dim sum As Decimal = 0D
                For Each iu As IndoorUnit In ts.IndoorUnits
                    sum += calc.IndoorUnitCalcResult(iu.Key).TempNouryoku3(ch)
                Next
                Assert.Equal(total.EstimationCapa_kw(ch), sum)
            Next
            Assert.True(calc.OutdoorUnitCalcResults.ContainsKey(ts.OutdoorUnits.ItemAt(0).Key))
        End Sub

        <Fact>
        Public Sub GasActualCapacityFollowsTheOutdoorTemperature()
            Dim doc As Document = _host.NewDocument()
            Dim ts As TubingSystem = doc.TubingSystems.ItemAt(0)
            ' GH-P450T1 with two PK-P56K and a PK-P45K, tubed automatically.
            _host.AddOutdoorUnit(ts, 21, 300, 700)
            _host.AddIndoorUnit(ts, 14, 100, 300)
            _host.AddIndoorUnit(ts, 14, 300, 300)
            _host.AddIndoorUnit(ts, 13, 500, 300)
            ts.AutoTubing()
            _host.AfterEdit()

            Dim before As CalculationActualCapacity = ts.Calculation(CalculatingExceptionMode.None, EnergyTypes.All, Nothing)
            ' Outdoor air 5 degrees cooler in summer and in winter.
            ts.Temperature.DB.Summer -= 5
            ts.Temperature.WB.Winter -= 5
            Dim after As CalculationActualCapacity = ts.Calculation(CalculatingExceptionMode.None, EnergyTypes.All, Nothing)

            ' The outdoor unit's corrected capacity as the table of actual capacity shows it.
            Dim ouKey As Integer = ts.OutdoorUnits.ItemAt(0).Key
            For Each ch As CoolHeatKeys In New CoolHeatKeys() {CoolHeatKeys.冷房, CoolHeatKeys.暖房}
                Assert.True(before.TotalOutdoorUnitResult.ActualCapacity_kw(ch) > 0)
                Assert.True(before.OutdoorUnitCalcResult(ouKey).TempCapacity2(ch) > 0)
                Assert.NotEqual(before.OutdoorUnitCalcResult(ouKey).TempCapacity2(ch), after.OutdoorUnitCalcResult(ouKey).TempCapacity2(ch))
                For Each iu As IndoorUnit In ts.IndoorUnits
                    Assert.True(before.IndoorUnitCalcResult(iu.Key).ActualCapacity_kw(ch) > 0)
                Next
            Next
        End Sub

        ''' <summary>GH-P450T1 in cooling (45 kW) against 50 kW of indoor units, as CalculateGHP sets it.</summary>
        Private Shared Function GasCoolingParameters() As GHP_CalcParameterType
            Dim p As GHP_CalcParameterType = Nothing
            p.OUT_CAP = 45
            p.IN_CAP = 50
            p.OUT_CAP_TRUE = p.OUT_CAP * 1000
            p.IN_CAP_TRUE = p.IN_CAP * 1000
            p.OUT_TEMP = 35
            p.IN_TEMP = 19
            p.UNTEN_MODE = CalcUntenModeEnum.gcum冷房
            p.CalcPatternKey = CalcPatternKeys.能力計算DLL
            p.GHPIndoorCoefPattern = True
            p.PIPE_LEN_L = 50
            p.PipeCalcPatternID = 1
            Return p
        End Function

        <Fact>
        Public Sub GasCombinedFactorMultipliesTheIndoorOutdoorRatioAsAFactor()
            Dim ghp As New CalculationGHP()
            ghp.SetParameter(GasCoolingParameters())
            ghp.CalcMain()

            ' 45 / 50 kW gives 0.90, not 90.
            Assert.Equal(0.9, ghp.ShitunaigaiHoseiKeisuu)
            Assert.True(ghp.OndoHoseiKeisuu > 0)
            Assert.Equal(Math.Round(ghp.OndoHoseiKeisuu * 0.9 * ghp.SoutoutyouHoseiKeisuu, 2, MidpointRounding.AwayFromZero), ghp.HoseiKeisuu)
        End Sub

        <Fact>
        Public Sub GasCalculationClosesOnlyTheConnectionItOpenedItself()
            Dim field As Reflection.FieldInfo = GetType(CalculationGHP).GetField("_cn", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            Dim ghp As New CalculationGHP()
            Assert.Equal(ConnectionState.Closed, field.GetValue(ghp).State)
            ' The tables are still read, each query opening the connection for itself.
            ghp.SetParameter(GasCoolingParameters())
            ghp.CalcMain()
            Assert.True(ghp.OndoHoseiKeisuu > 0)
            Assert.Equal(ConnectionState.Closed, field.GetValue(ghp).State)

            ' A connection passed in stays as the caller left it.
            Dim cn = FixedDatas.GetMasterDatabaseConnection()
            cn.Open()
            Try
                Dim given As New CalculationGHP(cn)
                Assert.Equal(ConnectionState.Open, cn.State)
            Finally
                cn.Close()
            End Try
        End Sub

        <Fact>
        Public Sub SavedDocumentOpensToTheSameSystems()
            Dim doc As Document = _host.NewSampleDocument()
            Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "Belsara.ProgramTests." & Guid.NewGuid().ToString("N") & Document.DefaultFileExtension)
            Try
                doc.FilePath = path
                Assert.True(doc.Save())
                Assert.True(doc.Saved)
                ' Neither system is linked, so neither carries a link number.
                Dim names As New List(Of String)
                Dim counts As New List(Of String)
                For Each ts As TubingSystem In doc.TubingSystems
                    Assert.Equal(0, ts.LinkSystemNumber)
                    names.Add(ts.Text)
                    counts.Add(ts.OutdoorUnits.Count & "/" & ts.IndoorUnits.Count & "/" & ts.Tubes.Count & "/" & ts.Branches.Count & "/" & ts.Tubes.ItemAt(0).Shape.Vertexes.Count)
                Next

                ' Then the same file with a comment as the first child of every element; a failed
                ' open would tell so in a message box, which is closed and counted.
                For Each commented As Boolean In {False, True}
                    If commented Then
                        Dim xml As New Xml.XmlDocument()
                        xml.Load(path)
                        For Each e As Xml.XmlElement In xml.SelectNodes("//*")
                            e.PrependChild(xml.CreateComment("note"))
                        Next
                        xml.Save(path)
                    End If
                    Dim messages As Integer = 0
                    Dim closer As New Windows.Forms.Timer With {.Interval = 50}
                    AddHandler closer.Tick,
                        Sub()
                            For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms
                                If f IsNot _host.MainWindow AndAlso f.Visible AndAlso f.Modal Then
                                    messages += 1
                                    f.Close()
                                    Return
                                End If
                            Next
                        End Sub
                    closer.Start()
                    Dim opened As Document
                    Try
                        opened = _host.OpenDocument(path)
                    Finally
                        closer.Dispose()
                    End Try

                    Assert.Equal(0, messages)
                    Assert.NotSame(doc, opened)
                    ' Saved compares with the file's text, which the comments change.
                    If Not commented Then Assert.True(opened.Saved)
                    Assert.Equal(names.Count, opened.TubingSystems.Count)
                    For i As Integer = 0 To names.Count - 1
                        Dim ts As TubingSystem = opened.TubingSystems.ItemAt(i)
                        Assert.Equal(names(i), ts.Text)
                        Assert.Equal(counts(i), ts.OutdoorUnits.Count & "/" & ts.IndoorUnits.Count & "/" & ts.Tubes.Count & "/" & ts.Branches.Count & "/" & ts.Tubes.ItemAt(0).Shape.Vertexes.Count)
                        Assert.Equal("PA-P280UX", ts.OutdoorUnits.ItemAt(0).Master.ModelName)
                    Next
                Next
            Finally
                If File.Exists(path) Then File.Delete(path)
            End Try
        End Sub

        <Fact>
        Public Sub SavedDocumentWithUnitsWithoutModelAndControllersOfADeletedSystemOpensAndSavesAgain()
            Dim doc As Document = _host.NewDocument()
            Dim ts As TubingSystem = doc.TubingSystems.ItemAt(0)
            _host.AddOutdoorUnit(ts, 21, 300, 700)
            _host.AddIndoorUnit(ts, 14, 300, 300)
            ' Controllers of a second system (Edit ▸ Copy system), which is then deleted (Edit ▸
            ' Delete system).
            _host.CallMainWindow("editSystemCopyMenuItem_Click", Nothing, EventArgs.Empty)
            Dim removed As TubingSystem = doc.TubingSystems.ItemAt(1)
            doc.IntelligentControllers.Add.TubingSystem = removed
            doc.MultiControllers.Add.TubingSystem = removed
            doc.SystemControllers.Add.TubingSystem = removed
            doc.GateWays.Add.TubingSystem = removed
            doc.ScheduleTimers.Add.TubingSystem = removed
            doc.ComunicationAdapters.Add.TubingSystem = removed
            _host.MainWindow.SdoWrapper.Pages.Remove(removed.SdoPage)
            doc.TubingSystems.Remove(removed)
            ' Beside the GH-P450T1 and PK-P56K, an outdoor and an indoor unit placed as a division
            ' only, and an ice storage unit whose Property dialog offered no model.
            Dim ou As OutdoorUnit = ts.OutdoorUnits.Add
            ou.MasterDivision = FixedDatas.OutdoorUnits(21).Division
            ou.Shape = _host.MainWindow.SdoWrapper.SpgAddSdoImageShape(ts.SdoPage.Shapes, New SdoPoint(700, 700), ou.MasterDivision.ImageKey, ObjectTypeKeys.室外機, ReservedLayerKeys.Unit)
            ou.Shape.Tag = ou
            Dim iu As IndoorUnit = ts.IndoorUnits.Add
            iu.MasterDivision = FixedDatas.IndoorUnits(14).Division
            iu.Shape = _host.MainWindow.SdoWrapper.SpgAddSdoImageShape(ts.SdoPage.Shapes, New SdoPoint(700, 300), "exclamation", ObjectTypeKeys.室内機, ReservedLayerKeys.Unit)
            iu.Shape.Tag = iu
            Dim ice As IceThermalStorageUnit = ts.IceThermalStorageUnits.Add
            ice.Shape = _host.MainWindow.SdoWrapper.SpgAddSdoImageShape(ts.SdoPage.Shapes, New SdoPoint(900, 500), "iceunit", ObjectTypeKeys.氷蓄熱ユニット, ReservedLayerKeys.Unit)
            ice.Shape.Tag = ice
            Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "Belsara.ProgramTests." & Guid.NewGuid().ToString("N") & Document.DefaultFileExtension)
            Try
                doc.FilePath = path
                Assert.True(doc.Save())

                Dim opened As Document = _host.OpenDocument(path)

                Assert.NotSame(doc, opened)
                Dim ots As TubingSystem = opened.TubingSystems.ItemAt(0)
                Assert.Null(ots.OutdoorUnits(ou.Key).Master)
                Assert.Null(ots.IndoorUnits(iu.Key).Master)
                Assert.Null(ots.IceThermalStorageUnits(ice.Key).Master)
                Assert.Null(opened.IntelligentControllers.ItemAt(0).TubingSystem)
                Assert.Null(opened.ScheduleTimers.ItemAt(0).TubingSystem)
                Assert.True(opened.Save())
            Finally
                If File.Exists(path) Then File.Delete(path)
            End Try
        End Sub

    End Class

End Namespace
