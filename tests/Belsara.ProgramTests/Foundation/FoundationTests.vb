Imports System.Windows.Forms
Imports Belsara
Imports Belsara.DocumentObjects
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects
Imports Talvato.SpgGlobalModule
Imports Xunit

Namespace FoundationTests

    ''' <summary>The text database as TextManager reads it and writes it into a window.</summary>
    <Collection("Program")>
    Public Class TextDataTests

        <Fact>
        Public Sub TextsLoadAndFillTaggedControlsAndPlaceholders()
            ' A TextManager of its own is built and disposed by the Using. Ready is asserted
            ' first, so a failed load shows up as that assertion rather than as a wrong text
            ' further down.
            Using tm As New TextManager(LanguageKeys.Japanese_Lorvolin)
                Assert.True(tm.Ready)
                ' The main window's File menu (Tag 4000) gets the designer's own text.
                Assert.Equal("&File", tm.GetText(4000))
                ' $$1 of "unsaved on close" takes the document name.
                Dim msg As String = tm.GetFormattedText(TextResourceKeys.未保存時に閉じるメッセージ, "物件A")
                ' Both checks are needed. Contains proves that the argument went in, and
                ' DoesNotContain proves that the placeholder was replaced rather than left beside
                ' the name.
                Assert.Contains("物件A", msg)
                Assert.DoesNotContain("$$1", msg)

                ' InitializeWindow parses the font rows and writes the tagged texts.
                Using f As New Form()
                    ' The Tag is the string "4000", while GetText above took the integer 4000.
                    ' InitializeWindow must therefore read a control's string Tag as the same text
                    ' key.
                    Dim lbl As New Label With {.Tag = "4000"}
                    f.Controls.Add(lbl)
                    tm.InitializeWindow(f)
                    Assert.Equal("&File", lbl.Text)
                    ' Font.Size is a Single, so the text stored under DefaultFixedFontSize must
                    ' convert with CSng to the size the window's font gets.
                    Assert.Equal(CSng(tm.GetText(TextResourceKeys.DefaultFixedFontSize)), f.Font.Size)
                End Using
            End Using
        End Sub

        <Fact>
        Public Sub ReducerModeMessageIsTheReducersOnly()
            Using tm As New TextManager(LanguageKeys.Japanese_Lorvolin)
                ' The Message offset of the reducer mode gives that mode's own sentence.
                Assert.Equal("レデューサーは冷媒配管の上に配置してください。", tm.GetText(TextResourceKeys.モード_レデューサー, TestResourceOffsetKeys.Message))
                ' The schedule timer mode has no message and must give an empty text, so a lookup
                ' does not fall back to another mode's message.
                Assert.Equal("", tm.GetText(TextResourceKeys.モード_スケジュールタイマ, TestResourceOffsetKeys.Message))
            End Using
        End Sub

    End Class

    ''' <summary>The master database as FixedDatas.Load reads it, and one lookup of each kind the jobs use.</summary>
    <Collection("Program")>
    Public Class MasterDataTests

        <Fact>
        Public Sub MasterDataLoadsAndEachLookupFindsItsRow()
            ' Load is called here directly. If an earlier test in the collection has already
            ' created the host, the master data is loaded a second time, and the lookups below
            ' must still find their rows.
            FixedDatas.Load()

            Dim division As FixedOutdoorUnitDivision = FixedDatas.OutdoorUnitDivisions(1)
            Assert.Equal(OutdoorUnitGroupKeys.PAC_UX4_2WAY, division.GroupKey)
            Assert.Equal(EnergyTypes.PAC, division.Type)
            ' Units are joined to their division after loading.
            Dim ou As FixedOutdoorUnit = FixedDatas.OutdoorUnits(1)
            ' Same, not Equal: the unit must hold the very division object in
            ' OutdoorUnitDivisions. That shows the join is made by reference after both tables are
            ' read.
            Assert.Same(division, ou.Division)
            Dim iu As FixedIndoorUnit = FixedDatas.IndoorUnits(1)
            Assert.Same(FixedDatas.IndoorUnitDivisons(1), iu.Division)

            Assert.NotNull(FixedDatas.Tubes.Find(15.88, 9.52, 0.0))
            Assert.True(FixedDatas.Branches.Count > 0)
            Assert.True(FixedDatas.HeaderJoints.Count > 0)
            Assert.True(FixedDatas.BallValves.Count > 0)
            Assert.True(FixedDatas.RAPValves.Count > 0)
            ' E_E_E Valve is read by the print and size-up code.
            Assert.Equal("EEV-1", FixedDatas.EEEValves(1).ModelName)
            ' This table's key combines two keys as first * 100 + second, so keys 1 and 1 give
            ' 101.
            Assert.True(FixedDatas.TubeSizeTable_BranchToIndoor.ContainsKey(1 * 100 + 1))
            ' The power supply table is written and read through MakePowerSupplyTableKey.
            Assert.True(FixedDatas.PowerSupplyTable.ContainsKey(MakePowerSupplyTableKey(2, ou.ModelName, 1)))
            ' DefaultValues returns an Object, so the value is converted with CDbl before it is
            ' compared with 27.0.
            Assert.Equal(27.0, CDbl(FixedDatas.DefaultValues(DefaultValueKeys.室内夏季_DB)))
            Assert.True(FixedDatas.LimitValues.ContainsKey(LimitValueKeys.限界濃度_上限))
            ' RemoteControllers is keyed by the string of the enum's integer value, not by the
            ' enum itself.
            Assert.Equal("標準リモコン", FixedDatas.RemoteControllers(CInt(RemoteControllerKeys.標準リモコン).ToString))
        End Sub

        <Fact>
        Public Sub BranchSetHoldsTheTwoPartsItsRowNames()
            ' A copy of the master database with a set row 23 that names twin branch 21 as both of its parts.
            Dim copy As String = IO.Path.GetTempFileName()
            ' The insert goes into a temporary copy, so the master database in the output folder
            ' stays as it is. Overwrite is True because GetTempFileName has already created the
            ' empty file.
            IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MasterData", MaterDatabaseFileName), copy, True)
            ' The row is written through SQLite directly, and the Using closes the connection
            ' before the program's own connection opens the file.
            Using sq As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & copy)
                sq.Open()
                Using cm As New Mono.Data.Sqlite.SqliteCommand("INSERT INTO [Branch] ([Key], [ReferKey1], [ReferKey2]) VALUES (23, 21, 21)", sq)
                    cm.ExecuteNonQuery()
                End Using
            End Using
            Dim cn = GetMasterDatabaseConnection()
            ' The program's connection object is reused but pointed at the copy by replacing its
            ' ConnectionString before Open.
            cn.ConnectionString = "Provider=" & ProviderName & ";Data Source=" & copy & ";"
            cn.Open()
            ' The constructor reads the rows while the connection is open. The connection is
            ' closed and the copy deleted before the branches are used, so nothing later reads the
            ' file.
            Dim branches As New FixedBranches(cn)
            cn.Close()
            IO.File.Delete(copy)
            Dim parts As ArrayList = branches(23).SetBranches
            Assert.Equal(2, parts.Count)
            Assert.Same(branches(21), parts(0))
            ' Both parts name key 21, and the list keeps two entries holding the same object
            ' rather than one.
            Assert.Same(branches(21), parts(1))
            ' A branch that is not a set has an empty SetBranches list; Assert.Empty would fail on
            ' Nothing.
            Assert.Empty(branches(21).SetBranches)
        End Sub

    End Class

    ''' <summary>The key pool of a system's connection graph.</summary>
    <Collection("Program")>
    Public Class ObjectRelationTests

        <Fact>
        Public Sub FullKeyPoolRefusesANewItem()
            Dim orm As New ObjectRelationManager(DocumentTests.ProgramHost.Instance, Nothing)
            ' Keys are handed out in order from 0, so 500 adds take keys 0 to 499 and fill the
            ' pool.
            For i As Integer = 0 To 499
                Assert.Equal(i, orm.Add(Nothing).Key)
            Next
            ' The 501st add throws instead of reusing a key or growing the pool.
            Assert.Throws(Of InvalidOperationException)(Function() orm.Add(Nothing))
        End Sub

    End Class

    ''' <summary>Rules of the shared module's functions and small types.</summary>
    Public Class SpgGlobalModuleTests

        <Fact>
        Public Sub BlockRectIsThe200GridCellWithTopAboveBottom()
            ' (537, 260) lies in the 200-unit cell spanning x 400 to 600 and y 200 to 400. Top is
            ' the larger y.
            Dim r As SdoRectangle = GetBlockRect(New SdoPoint(537, 260))
            Assert.Equal(400.0, r.Left)
            Assert.Equal(600.0, r.Right)
            Assert.Equal(200.0, r.Bottom)
            Assert.Equal(400.0, r.Top)
            ' Negative coordinates round down: -10 falls into the cell starting at -200, not the
            ' one at 0.
            Dim n As SdoRectangle = GetBlockRect(New SdoPoint(-10, -10))
            Assert.Equal(-200.0, n.Left)
            Assert.Equal(-200.0, n.Bottom)
        End Sub

        <Fact>
        Public Sub ObjectTypeComesFromTagItemsAndIsNoneForOthers()
            ' Only a ShapeTagItem yields a type. Nothing and a plain string give None rather than
            ' throwing.
            Assert.Equal(ObjectTypeKeys.ヘッダー, GetObjectType(New ShapeTagItem(ObjectTypeKeys.ヘッダー, Nothing)))
            Assert.Equal(ObjectTypeKeys.None, GetObjectType(Nothing))
            Assert.Equal(ObjectTypeKeys.None, GetObjectType("text"))
        End Sub

        <Fact>
        Public Sub LineDirectionRunsAwayFromThePoint()
            Dim a As New SdoPoint(0, 0)
            ' The first argument is the point and the other two are the segment; the direction
            ' runs from the point's end along the segment.
            Assert.Equal(TubeDirectionKeys.Right, GetLineDirection(a, a, New SdoPoint(10, 0)))
            Assert.Equal(TubeDirectionKeys.Top, GetLineDirection(a, a, New SdoPoint(0, 10)))
            ' The point at the far end turns the segment round.
            Assert.Equal(TubeDirectionKeys.Left, GetLineDirection(New SdoPoint(10, 0), a, New SdoPoint(10, 0)))
            ' A diagonal segment has no direction, so the result is None.
            Assert.Equal(TubeDirectionKeys.None, GetLineDirection(a, a, New SdoPoint(10, 10)))
        End Sub

        <Fact>
        Public Sub LinesOverlapOnlyWhenTheyShareAStretch()
            Assert.True(SpgIsLineOverlapped(New SdoPoint(0, 0), New SdoPoint(10, 0), New SdoPoint(5, 0), New SdoPoint(20, 0)))
            ' Segments that only touch at (10, 0) do not overlap, and neither do the parallel
            ' segments one unit apart below.
            Assert.False(SpgIsLineOverlapped(New SdoPoint(0, 0), New SdoPoint(10, 0), New SdoPoint(10, 0), New SdoPoint(20, 0)))
            Assert.False(SpgIsLineOverlapped(New SdoPoint(0, 0), New SdoPoint(10, 0), New SdoPoint(0, 1), New SdoPoint(10, 1)))
        End Sub

        <Fact>
        Public Sub PointsAreCountedByPlace()
            Dim points As New SdoPointAndCountArray
            points.Add(New SdoPoint(5, 5), "a")
            points.Add(New SdoPoint(5, 5), "b")
            points.Add(New SdoPoint(6, 5), "c")
            ' The two adds at (5, 5) merge into one entry, so there are two places in all. The
            ' first place holds two tags, with "b" second.
            Assert.Equal(2, points.Count)
            Assert.Equal(2, points(0).Count)
            Assert.Equal("b", points(0).Tags(1))
            ' Removing by place drops the whole entry, together with both of its tags.
            points.Remove(New SdoPoint(5, 5))
            Assert.Equal(1, points.Count)
        End Sub

        <Fact>
        Public Sub LengthCheckLimitsAreUpperLowerOrNone()
            Dim item As New TubingLengthCheckItem(TubingLengthCheckItemKeys.室外室内高低差)
            ' A value of 45 is within MaxValue 50 but over MaxValue2 40, so only IsError2 is set.
            item.Value = 45 : item.MaxValue = 50 : item.MaxValue2 = 40
            Assert.False(item.IsError)
            Assert.True(item.IsError2)
            ' A negative limit is a lower limit.
            item.Value = -45 : item.MaxValue = -40
            ' With a negative limit the value must not fall below it; -45 is under -40, so it is
            ' an error.
            Assert.True(item.IsError)
            ' A limit of 0 means no limit, so the same -45 is no longer an error.
            item.MaxValue = 0
            Assert.False(item.IsError)
            Assert.Equal(TextResourceKeys.配管長チェック_室外室内最大高低差, item.TextKey)
        End Sub

        <Fact>
        Public Sub ZoomEntriesShowTheirPercentUnlessLabelled()
            ' The percent is shown only when the label is empty.
            Assert.Equal("75%", New ZoomItem(75, "").ToString)
            Assert.Equal("全体表示", New ZoomItem(0, "全体表示").ToString)
            ' A zoom of 0 means show all; -1 does not.
            Assert.True(New ZoomItem(0, "").ZoomAll)
            Assert.False(New ZoomItem(-1, "").ZoomAll)
        End Sub

    End Class

End Namespace
