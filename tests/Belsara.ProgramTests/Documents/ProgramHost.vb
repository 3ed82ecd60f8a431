Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Belsara
Imports Belsara.DialogObjects
Imports Belsara.DocumentObjects
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects
Imports Belsara.Utilitys
Imports Talvato.SpgGlobalModule
Imports Xunit

Namespace DocumentTests

    ''' <summary>
    ''' The program as Root.Run sets it up (text manager, temporary files, settings, documents,
    ''' dialogs, main window with its drawing wrapper and the master data loaded by the window's
    ''' Load), without the splash screen and the message loop. One instance serves the whole test
    ''' run, because the master data and the window are made once.
    ''' </summary>
    Friend Class ProgramHost
        Inherits Root

        Private Shared _instance As ProgramHost = Nothing
        Private Shared ReadOnly _lock As New Object

        Public Shared ReadOnly Property Instance As ProgramHost
            Get
                SyncLock _lock
                    If _instance Is Nothing Then _instance = New ProgramHost()
                    Return _instance
                End SyncLock
            End Get
        End Property

        Private Sub New()
            MyBase.New(New String() {})
            Me._textManager = New TextManager(LanguageKeys.Japanese_Lorvolin)
            Me._helpProvider = New HelpProvider()
            Me._temporaryFiles = New TemporaryFiles()
            Me._appConfig = New AppConfig(Path.Combine(Path.GetTempPath(), "Belsara.ProgramTests", Guid.NewGuid().ToString("N")))
            Me._documents = New Documents(Me)
            Me._dialogs = New Dialogs(Me)
            Me._mainWindow = New MainWindow(Me, "")
            ' Showing the window runs its Load (master data) and, once shown, its first
            ' activation (image manager).
            Me._mainWindow.Show()
            Application.DoEvents()
            If Me._imageManager Is Nothing Then CallMainWindow("OnActivated", EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' File ▸ New: the main window's OpenDocument and RefreshSystemTabAndSdoPages, which add the
        ''' first system and its drawing page and activate it.
        ''' </summary>
        Public Function NewDocument() As Document
            CallMainWindow("OpenDocument", String.Empty, True, True)
            CallMainWindow("RefreshSystemTabAndSdoPages", True)
            Return Me.ActiveDocument
        End Function

        ''' <summary>
        ''' File ▸ Open through the main window's OpenDocument.
        ''' </summary>
        Public Function OpenDocument(ByVal filePath As String) As Document
            CallMainWindow("OpenDocument", filePath, False, True)
            CallMainWindow("RefreshSystemTabAndSdoPages", False)
            Return Me.ActiveDocument
        End Function

        ''' <summary>
        ''' A new document with two systems (for the tests that need a document): the first built
        ''' by BuildSampleSystem and run through the edit pipeline, the second a copy of it made by
        ''' Edit ▸ Copy system.
        ''' </summary>
        Public Function NewSampleDocument() As Document
            Dim doc As Document = NewDocument()
            BuildSampleSystem(doc.TubingSystems.ItemAt(0))
            AfterEdit()
            CallMainWindow("editSystemCopyMenuItem_Click", Nothing, EventArgs.Empty)
            doc.TubingSystems.ItemAt(0).Activate()
            Return doc
        End Function

        ''' <summary>
        ''' Outdoor unit PA-P280UX (master key 1, 28 kW) at (300, 700) and two indoor units PL-P56K
        ''' (key 5, 5.6 kW) at (300, 300) and (500, 300), joined by a main tube to a tee at
        ''' (300, 500) and a tube to each indoor unit.
        ''' </summary>
        Public Sub BuildSampleSystem(ByVal ts As TubingSystem)
            AddOutdoorUnit(ts, 1, 300, 700)
            AddIndoorUnit(ts, 5, 300, 300)
            AddIndoorUnit(ts, 5, 500, 300)
            AddTube(ts, 300, 700, 300, 500)
            AddTube(ts, 300, 500, 300, 300)
            AddTube(ts, 300, 500, 500, 500, 500, 300)
        End Sub

        ''' <summary>
        ''' The system of a new document built by BuildSampleSystem and run through the edit pipeline,
        ''' with every tube 10 m long (the system's equivalent length then 20.0, not the outdoor units'
        ''' rated capacity total of 28.0).
        ''' </summary>
        Public Function NewSampleSystemOn10mTubes() As TubingSystem
            Dim ts As TubingSystem = NewDocument().ActiveSystem
            BuildSampleSystem(ts)
            AfterEdit()
            For Each t As Tube In ts.Tubes
                t.Length = 10
            Next
            Return ts
        End Function

        ''' <summary>
        ''' The system's cooling equivalent length in calc as the actual capacity tables show it
        ''' ("0.0"), asserted to differ from the outdoor units' rated capacity total.
        ''' </summary>
        Public Shared Function EquivalentLengthText(ByVal calc As CalculationActualCapacity) As String
            Dim expected As String = calc.SystemCalcResult.EquivLength(CoolHeatKeys.冷房).ToString(ConvertFormat("0.0"))
            Assert.NotEqual(calc.SystemCalcResult.OutdoorUnitRatedCacityTotal(CoolHeatKeys.冷房).ToString(ConvertFormat("0.0")), expected)
            Return expected
        End Function

        ''' <summary>An outdoor unit of the given master placed as the toolbox places it.</summary>
        Public Function AddOutdoorUnit(ByVal ts As TubingSystem, ByVal masterKey As Integer, ByVal x As Double, ByVal y As Double) As OutdoorUnit
            Dim master As FixedOutdoorUnit = FixedDatas.OutdoorUnits(masterKey)
            Dim unit As OutdoorUnit = ts.OutdoorUnits.Add
            unit.Master = master
            unit.MasterDivision = master.Division
            Dim shape As SdoImageShape = MainWindow.SdoWrapper.SpgAddSdoImageShape(ts.SdoPage.Shapes, New SdoPoint(x, y), master.ImageKey, ObjectTypeKeys.室外機, ReservedLayerKeys.Unit)
            shape.Tag = unit
            unit.Shape = shape
            Return unit
        End Function

        ''' <summary>An indoor unit of the given master placed as the toolbox places it.</summary>
        Public Function AddIndoorUnit(ByVal ts As TubingSystem, ByVal masterKey As Integer, ByVal x As Double, ByVal y As Double) As IndoorUnit
            Dim master As FixedIndoorUnit = FixedDatas.IndoorUnits(masterKey)
            Dim unit As IndoorUnit = ts.IndoorUnits.Add
            unit.Order = ts.IndoorUnits.Count
            unit.Master = master
            unit.MasterDivision = master.Division
            Dim shape As SdoImageShape = MainWindow.SdoWrapper.SpgAddSdoImageShape(ts.SdoPage.Shapes, New SdoPoint(x, y), master.ImageKey, ObjectTypeKeys.室内機, ReservedLayerKeys.Unit)
            shape.Tag = unit
            unit.Shape = shape
            Return unit
        End Function

        ''' <summary>A refrigerant tube through the given x, y pairs, drawn as the tube tool draws it.</summary>
        Public Function AddTube(ByVal ts As TubingSystem, ByVal ParamArray xy() As Double) As Tube
            Dim t As Tube = ts.Tubes.Add
            Dim shape As SdoPolylineShape = ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
            shape.Tag = t
            t.Shape = shape
            MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(shape, InputModeTypes.冷媒配管, 0)
            For i As Integer = 0 To xy.Length - 2 Step 2
                shape.Vertexes.Add(xy(i), xy(i + 1))
            Next
            shape.Refresh()
            Return t
        End Function

        ''' <summary>The drawing wrapper's pipeline after an edit, in every input mode.</summary>
        Public Sub AfterEdit()
            MainWindow.SdoWrapper.SetRefreshFlg_All(True)
            MainWindow.SdoWrapper.AfterEditProcedure(True)
        End Sub

        ''' <summary>Closes the main window, so no form is left for the finalizers at exit.</summary>
        Public Shared Sub Shutdown()
            SyncLock _lock
                If _instance IsNot Nothing Then
                    _instance._mainWindow.Dispose()
                    _instance = Nothing
                End If
            End SyncLock
        End Sub

        Public Function CallMainWindow(ByVal name As String, ByVal ParamArray args() As Object) As Object
            Dim m As MethodInfo = GetType(MainWindow).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            Try
                Return m.Invoke(Me._mainWindow, args)
            Catch ex As TargetInvocationException
                Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
                Return Nothing
            End Try
        End Function

    End Class

    ''' <summary>All program tests share one ProgramHost and run one after another.</summary>
    <CollectionDefinition("Program")>
    Public Class ProgramCollection
        Implements ICollectionFixture(Of ProgramFixture)
    End Class

    Public Class ProgramFixture
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
            ProgramHost.Shutdown()
        End Sub
    End Class

End Namespace
