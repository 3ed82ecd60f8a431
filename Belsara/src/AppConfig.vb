' Reads application settings from a config file in the given local application data folder when
' constructed, holds part of them in memory, and writes them back and saves the file in Dispose.
' Drawing colors are read into and written from the shared SpgGlobalModule.SpgDrawingConfig. Text
' offsets, system diagram section flags, app mode and print mode are kept in fields between
' construction and Dispose. The other options, the file access history, form bounds, main window
' splitters and print dialog choices go straight through ConfigFile on each get or set, falling
' back to the current value or a fixed default when an entry is absent. The constructor must run
' first and Dispose last, because most members use _configFile and Dispose sets it to Nothing.
Option Strict Off
Option Explicit On 

Imports Talvato
Imports Belsara.DrawingObjects
Imports Belsara.Utilitys
Imports System.Runtime.InteropServices

''' <summary>
''' Dispose is the one place where the in-memory state reaches disk; the finalizer also calls it,
''' and its Nothing check turns a second call into a no-op.
''' </summary>
Friend Class AppConfig
    Implements System.IDisposable

#Region "内部structure定義"
    ''' <summary>
    ''' 唯一の配置情報を取得するため
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure WINDOWPLACEMENT
        ''' <summary>
        ''' Fields follow the Win32 WINDOWPLACEMENT layout field by field, because
        ''' GetWindowPlacement fills the structure by position; length must hold the marshalled size
        ''' before the call, as SetFormBounds sets it.
        ''' </summary>
        Dim length As UInt32
        Dim flags As UInt32
        Dim showCmd As UInt32
        Dim ptMinPosition As POINT
        Dim ptMaxPosition As POINT
        ''' <summary>
        ''' Holds the restored-window rectangle, which the window keeps even while it is minimized
        ''' or maximized; SetFormBounds saves this rather than the current bounds.
        ''' </summary>
        Dim rcNormalPosition As RECT
    End Structure

    ''' <summary>
    ''' POINT and RECT mirror the Win32 structures of 32-bit signed coordinates embedded in
    ''' WINDOWPLACEMENT.
    ''' </summary>
    Protected Structure POINT
        Dim x As Int32
        Dim y As Int32
    End Structure

    Protected Structure RECT
        Dim left As Int32
        Dim top As Int32
        Dim right As Int32
        Dim bottom As Int32
    End Structure
#End Region

    ''' <summary>
    ''' Shared fallback values; of these, only OutputExcelFileNameAddText is read in this class, by
    ''' the property of the same name when the file has no entry.
    ''' </summary>
    Public Class DefaultDatas

        ''' <summary>
        ''' The private constructor leaves the class as a holder of shared fields only.
        ''' </summary>
        Private Sub New()

        End Sub

        Public Shared ReadOnly OutputExcelFileNameAddText As String = " ポイント法計算書"
        Public Shared ReadOnly OuterWallSymbolFormat As String = "OW-1"
        Public Shared ReadOnly RoofSymbolFormat As String = "RW-1"
        Public Shared ReadOnly WindowpaneSymbolFormat As String = "OG-1"
        Public Shared ReadOnly SunshadeSymbolFormat As String = "S-1"

    End Class

#Region "内部Name定義"
    ''' <summary>
    ''' Section and entry names for the recent file list; each entry is BaseValue plus the slot
    ''' number, so slot 3 is stored as Item3.
    ''' </summary>
    Protected Class FileAccessHistryNames
        Public Shared ReadOnly Key As String = "DocumentFileAccessHistrys"
        Public Shared ReadOnly BaseValue As String = "Item"
        Private Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Entry names inside the GeneralOption section, used by the pass-through properties and by the
    ''' app mode and print mode values that the constructor reads and Dispose writes.
    ''' </summary>
    Protected Class GeneralOptionNames
        Public Shared ReadOnly Key As String = "GeneralOption"
        Public Shared ReadOnly AppModeValue As String = "AppMode"
        Public Shared ReadOnly SystemDiagramPrintModeValue As String = "SystemDiagramPrintMode"
        Public Shared ReadOnly DefaultFrequencyValue As String = "DefaultFrequency"
        Public Shared ReadOnly DefaultGasTypeValue As String = "DefaultGasType"
        Public Shared ReadOnly DefaultVoltageValue As String = "DefaultVoltage"
        Public Shared ReadOnly CompanyNameValue As String = "CompanyName"
        Public Shared ReadOnly CurrentFolderPathValue As String = "CurrentFolderPath"
        Public Shared ReadOnly TextExportFolderPathValue As String = "TextExportFolderPath"
        Public Shared ReadOnly DXFExportFolderPathValue As String = "DXFExportFolderPath"
        Public Shared ReadOnly OutputExcelFileNameAddTextValue As String = "OutputExcelFileNameAddText"
        Public Shared ReadOnly ControlConfigSaveValue As String = "ControlConfigSave"
        Public Shared ReadOnly NotShowRenewalInfo As String = "NotShowRenewalInfo"
        Private Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Entry names in the EnvironmentColors section, each tied to one SpgDrawingConfig color; note
    ''' that Grid maps to GridLightColor and BlockBorderColor maps to GridColor.
    ''' </summary>
    Protected Class EnvironmentColorNames
        Public Shared ReadOnly Key As String = "EnvironmentColors"
        Public Shared ReadOnly BackGroundColorValue As String = "BackGround"
        Public Shared ReadOnly MarginColorValue As String = "Margin"
        Public Shared ReadOnly GridColorValue As String = "Grid"
        Public Shared ReadOnly BlockBorderColorValue As String = "BlockBorderColor"
        Public Shared ReadOnly SystemBorderColorValue As String = "SystemBorderColor"
        Public Shared ReadOnly PageCenterColorValue As String = "PageCenterColor"
        Public Shared ReadOnly RefrigerantTube2WayColorValue As String = "RefrigerantTube2WayColor"
        Public Shared ReadOnly RefrigerantTube3WayColorValue As String = "RefrigerantTube3WayColor"
        Public Shared ReadOnly ControlWireColorValue As String = "ControlWireColor"
        Public Shared ReadOnly GroupingWireColorValue As String = "GroupingWireColor"
        Public Shared ReadOnly PowerSupplyWireSingleColorValue As String = "PowerSupplyWireSingleColor"
        Public Shared ReadOnly PowerSupplyWireMultipleColorValue As String = "PowerSupplyWireMultipleColor"
        Public Shared ReadOnly NonEditCellBackColorValue As String = "NonEditCellBackColor"
        Public Shared ReadOnly PointTableChoiceBorderColorValue As String = "PointTableChoiceBorderColor"
        Public Shared ReadOnly PointsGoodForeColorValue As String = "PointsGoodForeColor"
        Public Shared ReadOnly PointsBadForeColorValue As String = "PointsBadForeColor"
        Private Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Names for window bounds; GetAttr and SetAttr receive the form's Name first, so each form
    ''' keeps its own X, Y, Width, Height and WindowState.
    ''' </summary>
    Protected Class FormBoundNames
        Public Shared ReadOnly Key As String = "FormBounds"
        Public Shared ReadOnly XValue As String = "X"
        Public Shared ReadOnly YValue As String = "Y"
        Public Shared ReadOnly WidthValue As String = "Width"
        Public Shared ReadOnly HeightValue As String = "Height"
        Public Shared ReadOnly WindowStateValue As String = "WindowState"
        Private Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Each names one of the three SplitContainer distances that SetMainWindowSplitterState saves
    ''' and GetMainWindowSplitterState restores under the main window's Name.
    ''' </summary>
    Protected Class MainWindowSplitterNames
        Public Shared ReadOnly Key As String = "SplitterState"
        Public Shared ReadOnly ToolboxAndGraph As String = "ToolAndGraph"
        Public Shared ReadOnly GraphAndErrorList As String = "GraphAndErrorlist"
        Public Shared ReadOnly MainAndInfomation As String = "MainAndInformation"
    End Class

    ''' <summary>
    ''' Names for the label offsets: one element per label under TextOffsetSettings, each holding an
    ''' X and a Y attribute.
    ''' </summary>
    Protected Class TextOffsetNames
        Public Shared ReadOnly Key As String = "TextOffsetSettings"
        Public Shared ReadOnly OutdoorUnit_DrawingNumber As String = "OutdoorUnit_DrawingNumber"
        Public Shared ReadOnly OutdoorUnit_ModelName As String = "OutdoorUnit_ModelName"
        Public Shared ReadOnly OutdoorUnit_Comment As String = "OutdoorUnit_Comment"
        Public Shared ReadOnly IndoorUnit_DrawingNumber As String = "IndoorUnit_DrawingNumber"
        Public Shared ReadOnly IndoorUnit_ModelName As String = "IndoorUnit_ModelName"
        Public Shared ReadOnly IndoorUnit_RoomName As String = "IndoorUnit_RoomName"
        Public Shared ReadOnly IndoorUnit_Comment As String = "IndoorUnit_Comment"
        Public Shared ReadOnly XValue As String = "X"
        Public Shared ReadOnly YValue As String = "Y"
    End Class

    ''' <summary>
    ''' Names for the section flags; GetSystemDiagramSectionSettings reads each through the Value
    ''' name and SetSystemDiagramSectionSettings writes each under its own name.
    ''' </summary>
    Protected Class SystemDiagramSectionNames
        Public Shared ReadOnly Key As String = "SystemDiagramSectionSettings"
        Public Shared ReadOnly TubingSize As String = "TubingSize"
        Public Shared ReadOnly TubingLengthCheck As String = "TubingLengthCheck"
        Public Shared ReadOnly BranchList As String = "BranchList"
        Public Shared ReadOnly UnitList As String = "UnitList"
        Public Shared ReadOnly WireList As String = "WireList"
        Public Shared ReadOnly ControllerList As String = "ControllerList"
        Public Shared ReadOnly Value As String = "Value"
    End Class

    ''' <summary>
    ''' Names for print dialog choices, stored under the dialog form's Name, or under
    ''' _printDialogName for PrintQuality and Print_ColorMode.
    ''' </summary>
    Protected Class PrintDialogSettingNames
        Public Shared ReadOnly Key As String = "PrintDialogSettings"
        Public Shared ReadOnly PrinterName As String = "PrinterName"
        Public Shared ReadOnly PaperSize As String = "PaperSize"
        Public Shared ReadOnly ColorMode As String = "ColorMode"
        Public Shared ReadOnly Quality As String = "Quality"
    End Class
#End Region

#Region "内部Class定義"
    ''' <summary>
    ''' Holds the default label offsets per TextOffsetKeys; GetTextOffsets replaces them with stored
    ''' values and SetTextOffsets writes them out.
    ''' </summary>
    Protected Class TextOffsets
        Private _points As SortedList(Of TextOffsetKeys, SdoPoint) = Nothing

        Public Sub New()
            _points = New SortedList(Of TextOffsetKeys, SdoPoint)
            Dim p As SdoPoint = Nothing
            ' Walks every key from min (0) to max (6) and adds a point for each, so the indexer
            ' always finds an entry. A new enum key needs its own Case here; otherwise p still
            ' holds the point from the previous iteration and the new key shares it.
            For i As TextOffsetKeys = TextOffsetKeys.min To TextOffsetKeys.max
                Select Case i
                    Case TextOffsetKeys.OutdoorUnit_DrawingNumber
                        p = New SdoPoint(40, -70)
                    Case TextOffsetKeys.OutdoorUnit_ModelName
                        p = New SdoPoint(-40, 40)
                    Case TextOffsetKeys.OutdoorUnit_Comment
                        p = New SdoPoint(30, -40)
                    Case TextOffsetKeys.IndoorUnit_DrawingNumber
                        p = New SdoPoint(40, -30)
                    Case TextOffsetKeys.IndoorUnit_RoomName
                        p = New SdoPoint(40, -10)
                    Case TextOffsetKeys.IndoorUnit_ModelName
                        p = New SdoPoint(-95, 40)
                    Case TextOffsetKeys.IndoorUnit_Comment
                        p = New SdoPoint(20, -80)
                End Select
                ' SortedList.Add throws on a duplicate key, which cannot occur here because each
                ' loop value is distinct.
                Me._points.Add(i, p)
            Next i
        End Sub

        ''' <summary>
        ''' Returns the live list, so a caller's changes to it are what SetTextOffsets later writes.
        ''' </summary>
        Public ReadOnly Property Points As SortedList(Of TextOffsetKeys, SdoPoint)
            Get
                Return _points
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Flags choosing which system diagram sections are printed; all start True until
    ''' GetSystemDiagramSectionSettings applies the stored values.
    ''' </summary>
    Protected Class SystemDiagramSections
        Private _flags As SortedList(Of SystemDiagramSectionKeys, Boolean) = Nothing

        Public Sub New()
            _flags = New SortedList(Of SystemDiagramSectionKeys, Boolean)
            ' Adds an entry for every key value from the first key up to 6, each True; a key
            ' outside that range has no entry, and a get through Flags then throws
            ' KeyNotFoundException.
            For i As SystemDiagramSectionKeys = SystemDiagramSectionKeys.冷媒配管_配管サイズ To CType(6, SystemDiagramSectionKeys)
                Me._flags.Add(i, True)
            Next i
        End Sub

        Public ReadOnly Property Flags As SortedList(Of SystemDiagramSectionKeys, Boolean)
            Get
                Return _flags
            End Get
        End Property
    End Class
#End Region

#Region "Public定数定義"
    ''' <summary>
    ''' min and max bracket the keys so TextOffsets can loop over all of them; min and
    ''' OutdoorUnit_DrawingNumber are both 0, and max equals IndoorUnit_Comment, which is 6.
    ''' </summary>
    Public Enum TextOffsetKeys As Int32
        min = 0
        OutdoorUnit_DrawingNumber = min
        OutdoorUnit_ModelName
        OutdoorUnit_Comment
        IndoorUnit_DrawingNumber
        IndoorUnit_RoomName
        IndoorUnit_ModelName
        IndoorUnit_Comment
        max = IndoorUnit_Comment
    End Enum
#End Region

#Region "保護定数定義"

#End Region

#Region "保護変数定義"
    ''' <summary>
    ''' Combined in the constructor with the folder passed in to form the full path.
    ''' </summary>
    Protected ReadOnly _configFileName As String = "Program.config"
    ''' <summary>
    ''' Same text as the literal in PrintQuality; those two properties read what
    ''' SetPrintDialogSettings stored only when the dialog form's Name is this same text.
    ''' </summary>
    Protected ReadOnly _printDialogName As String = "printDialog"
    ''' <summary>
    ''' The constructor replaces this initializer with the stored value, or with 1 when nothing is
    ''' stored.
    ''' </summary>
    Private _appMode As AppModeKeys = AppModeKeys.PAC_GHP
    Protected _configFile As ConfigFile = Nothing
    Protected _environmentColors As EnvironmentColors = Nothing
    Protected _textOffsets As TextOffsets = Nothing
    Protected _systemDiagramSections As SystemDiagramSections = Nothing
    ''' <summary>
    ''' The constructor likewise replaces this initializer with the stored value, or with 1 when
    ''' absent.
    ''' </summary>
    Protected _systemDiagramPrintMode As SystemDiagramPrintModeKeys = SystemDiagramPrintModeKeys.系統図
#End Region

#Region "保護Shared宣言/定義"
    ' 設定情報関連API関数(VB6.0より移植）
    ' Consider using safe handles instead.
    <DllImport("user32.dll")>
    Protected Shared Function GetWindowPlacement(ByVal hWnd As IntPtr, ByRef lpwndpl As WINDOWPLACEMENT) As Boolean
    End Function

    ' Consider using safe handles instead.
    <DllImport("user32.dll")>
    Protected Shared Function SetWindowPlacement(ByVal hWnd As IntPtr, ByRef lpwndpl As WINDOWPLACEMENT) As Boolean
    End Function
#End Region

#Region "プロパティー宣言/定義"
    ''' <summary>
    ''' Kept in memory only; the value reaches the file as integer text in Dispose.
    ''' </summary>
    Public Property AppMode() As AppModeKeys
        Get
            Return _appMode
        End Get
        Set(value As AppModeKeys)
            _appMode = value
        End Set
    End Property
    Public Property SystemDiagramPrintMode() As SystemDiagramPrintModeKeys
        Get
            Return _systemDiagramPrintMode
        End Get
        Set(value As SystemDiagramPrintModeKeys)
            _systemDiagramPrintMode = value
        End Set
    End Property
    ''' <summary>
    ''' Exposes the underlying ConfigFile, which is Nothing after Dispose.
    ''' </summary>
    Public ReadOnly Property [File]() As ConfigFile
        Get
            Return _configFile
        End Get
    End Property

    ''' <summary>
    ''' Default indexer: a get returns the point held in the list, while a set stores a new SdoPoint
    ''' built from the value's X and Y instead of the caller's object.
    ''' </summary>
    Public Default Property [TextOffset](key As TextOffsetKeys) As SdoPoint
        Get
            Return _textOffsets.Points(key)
        End Get
        Set(value As SdoPoint)
            _textOffsets.Points(key) = New SdoPoint(value.X, value.Y)
        End Set
    End Property

    Public ReadOnly Property [EnvironmentColors]() As EnvironmentColors
        Get
            Return _environmentColors
        End Get
    End Property

    ''' <summary>
    ''' Reads the file on each access; when the entry is absent it returns the user's Personal
    ''' (Documents) folder, and nothing is written until the setter runs.
    ''' </summary>
    Public Property CurrentFolderPath() As String
        Get
            Return _configFile.GetValue(GeneralOptionNames.Key, GeneralOptionNames.CurrentFolderPathValue, Environment.GetFolderPath(Environment.SpecialFolder.Personal))
        End Get
        Set(value As String)
            _configFile.SetValue(GeneralOptionNames.Key, GeneralOptionNames.CurrentFolderPathValue, value)
        End Set
    End Property

    Public Property TextExportFolderPath() As String
        Get
            Return _configFile.GetValue(GeneralOptionNames.Key, GeneralOptionNames.TextExportFolderPathValue, Environment.GetFolderPath(Environment.SpecialFolder.Personal))
        End Get
        Set(value As String)
            _configFile.SetValue(GeneralOptionNames.Key, GeneralOptionNames.TextExportFolderPathValue, value)
        End Set
    End Property

    Public Property DXFExportFolderPath() As String
        Get
            Return _configFile.GetValue(GeneralOptionNames.Key, GeneralOptionNames.DXFExportFolderPathValue, Environment.GetFolderPath(Environment.SpecialFolder.Personal))
        End Get
        Set(value As String)
            _configFile.SetValue(GeneralOptionNames.Key, GeneralOptionNames.DXFExportFolderPathValue, value)
        End Set
    End Property

    ''' <summary>
    ''' Stored as the enum's integer text; a missing entry gives "0" and so enum value 0, and CInt
    ''' throws InvalidCastException when the stored text is not numeric.
    ''' </summary>
    Public Property DefaultFrequency() As SpgGlobalModule.FrequencyKeys
        Get
            Return CType(CInt(_configFile.GetValue(GeneralOptionNames.Key, GeneralOptionNames.DefaultFrequencyValue, "0")), SpgGlobalModule.FrequencyKeys)
        End Get
        Set(value As SpgGlobalModule.FrequencyKeys)
            ' Writes the integer form, the same form the getter converts back with CInt.
            _configFile.SetValue(GeneralOptionNames.Key, GeneralOptionNames.DefaultFrequencyValue, CType(value, Integer).ToString)
        End Set
    End Property

    ''' <summary>
    ''' Falls back to the first entry of FixedDatas.GasTypes when no gas type is stored.
    ''' </summary>
    Public Property DefaultGasType() As String
        Get
            Return _configFile.GetValue(GeneralOptionNames.Key, GeneralOptionNames.DefaultGasTypeValue, Belsara.FixedDataObjects.FixedDatas.GasTypes(0))
        End Get
        Set(value As String)
            _configFile.SetValue(GeneralOptionNames.Key, GeneralOptionNames.DefaultGasTypeValue, value)
        End Set
    End Property

    Public Property NotShowRenewalInfo() As Boolean
        Get
            ' A Boolean default is passed to GetValue, and under Option Strict Off the result is
            ' converted implicitly to Boolean; the same holds for ControlConfigSave, whose default
            ' is True.
            Return _configFile.GetValue(GeneralOptionNames.Key, GeneralOptionNames.NotShowRenewalInfo, False)
        End Get
        Set(value As Boolean)
            _configFile.SetValue(GeneralOptionNames.Key, GeneralOptionNames.NotShowRenewalInfo, value)
        End Set
    End Property

    Public Property CompanyName() As String
        Get
            Return _configFile.GetValue(GeneralOptionNames.Key, GeneralOptionNames.CompanyNameValue, "")
        End Get
        Set(value As String)
            _configFile.SetValue(GeneralOptionNames.Key, GeneralOptionNames.CompanyNameValue, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns DefaultDatas.OutputExcelFileNameAddText when no entry exists.
    ''' </summary>
    Public Property OutputExcelFileNameAddText() As String
        Get
            Return _configFile.GetValue(GeneralOptionNames.Key, GeneralOptionNames.OutputExcelFileNameAddTextValue, DefaultDatas.OutputExcelFileNameAddText)
        End Get
        Set(value As String)
            _configFile.SetValue(GeneralOptionNames.Key, GeneralOptionNames.OutputExcelFileNameAddTextValue, value)
        End Set
    End Property

    Public Property ControlConfigSave() As Boolean
        Get
            Return _configFile.GetValue(GeneralOptionNames.Key, GeneralOptionNames.ControlConfigSaveValue, True)
        End Get
        Set(value As Boolean)
            _configFile.SetValue(GeneralOptionNames.Key, GeneralOptionNames.ControlConfigSaveValue, value)
        End Set
    End Property

    Public ReadOnly Property PrintQuality() As Int32
        Get
            ' Read-only; defaults to 1 when absent, and reads the Quality attribute that
            ' SetPrintDialogSettings writes when the dialog's Name matches.
            Dim quality = ConvertValue.ToInt(_configFile.GetAttr("printDialog", PrintDialogSettingNames.Key, PrintDialogSettingNames.Quality, "1"))
            Return quality
        End Get
    End Property

    ''' <summary>
    ''' 印刷時にカラーを有効にするか否か
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Print_ColorMode() As Boolean
        Get
            ' Reads the same ColorMode attribute as GetPrintDialogSettings, defaulting to False;
            ' the setter writes value.ToString, so the text is True or False.
            Print_ColorMode = ConvertValue.ToBool(_configFile.GetAttr(_printDialogName, PrintDialogSettingNames.Key, PrintDialogSettingNames.ColorMode, "False"))
        End Get
        Set(ByVal value As Boolean)
            _configFile.SetAttr(_printDialogName, PrintDialogSettingNames.Key, PrintDialogSettingNames.ColorMode, value.ToString)
        End Set
    End Property

    Public Property PrintSystemDiagramSection(key As SystemDiagramSectionKeys) As Boolean
        Get
            ' The flag lives only in memory until Dispose writes it through
            ' SetSystemDiagramSectionSettings.
            Return _systemDiagramSections.Flags(key)
        End Get
        Set(value As Boolean)
            _systemDiagramSections.Flags(key) = value
        End Set
    End Property
#End Region

#Region "Public関数定義"
    ''' <summary>
    ''' Order matters: each holder is created before its Get method runs, because
    ''' GetEnvironmentColors calls Reset on _environmentColors, and GetTextOffsets and
    ''' GetSystemDiagramSectionSettings use the holders' current values as defaults.
    ''' </summary>
    Public Sub New(localApplicationDataFolderPath As String)
        ' For example, a folder of C:\Data gives C:\Data\Program.config.
        Dim path = IO.Path.Combine(localApplicationDataFolderPath, _configFileName)
        _configFile = New ConfigFile(path)
        _environmentColors = New EnvironmentColors
        GetEnvironmentColors()
        _textOffsets = New TextOffsets
        GetTextOffsets()
        _systemDiagramSections = New SystemDiagramSections
        GetSystemDiagramSectionSettings()
        ' A missing AppMode entry yields "1", which ConvertValue.ToInt turns into the enum's
        ' integer.
        Me._appMode = CType(ConvertValue.ToInt(Me._configFile.GetValue(GeneralOptionNames.Key, GeneralOptionNames.AppModeValue, "1")), AppModeKeys)
        Me._systemDiagramPrintMode = CType(ConvertValue.ToInt(Me._configFile.GetValue(GeneralOptionNames.Key, GeneralOptionNames.SystemDiagramPrintModeValue, "1")), SystemDiagramPrintModeKeys)
    End Sub

    ''' <summary>
    ''' Copies the in-memory state into the file in a fixed order and saves once, then drops the
    ''' file reference so a repeat call, such as from Finalize, skips all of it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If _configFile IsNot Nothing Then

            _configFile.SetValue(GeneralOptionNames.Key, GeneralOptionNames.AppModeValue, CType(_appMode, Integer).ToString)

            _configFile.SetValue(GeneralOptionNames.Key, GeneralOptionNames.SystemDiagramPrintModeValue, CType(_systemDiagramPrintMode, Integer).ToString)

            SetSystemDiagramSectionSettings()
            SetTextOffsets()
            SetEnvironmentColors()
            ' No other member here calls Save, so changes made through the pass-through setters
            ' persist only when Dispose runs.
            _configFile.Save()
            _configFile = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Calls Dispose from the finalizer, so the settings are also saved when the object is
    ''' collected without an explicit Dispose.
    ''' </summary>
    Protected Overrides Sub Finalize()
        Me.Dispose()
        MyBase.Finalize()
    End Sub

    Public Sub ClearFileAccessHistrys()
        ' Removes the whole history section, so every slot then reads back as the empty default.
        _configFile.DeleteKey(FileAccessHistryNames.Key)
    End Sub

    Public Function GetFileAccessHistry(number As Integer) As String
        ' Slot 2 reads Item2; an empty string means the slot is unused.
        Return _configFile.GetValue(FileAccessHistryNames.Key, FileAccessHistryNames.BaseValue & number.ToString, "")
    End Function

    Public Sub SetFileAccessHistry(number As Integer, filePath As String)
        ' Overwrites the slot in place; the caller decides the numbering and any shifting of older
        ' entries.
        _configFile.SetValue(FileAccessHistryNames.Key, FileAccessHistryNames.BaseValue & number.ToString, filePath)
    End Sub
#End Region

#Region "Protected関数定義"
    ''' <summary>
    ''' Reads each flag through GetAttr under the section key, its own name and Value, with the
    ''' flag's current text ("True" from the constructor) as default, so a missing entry keeps the
    ''' flag on.
    ''' </summary>
    Protected Sub GetSystemDiagramSectionSettings()
        Me._systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_配管サイズ) = ConvertValue.ToBool(Me._configFile.GetAttr(SystemDiagramSectionNames.Key, SystemDiagramSectionNames.TubingSize, SystemDiagramSectionNames.Value, Me._systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_配管サイズ).ToString))
        Me._systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_配管長チェック) = ConvertValue.ToBool(Me._configFile.GetAttr(SystemDiagramSectionNames.Key, SystemDiagramSectionNames.TubingLengthCheck, SystemDiagramSectionNames.Value, Me._systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_配管長チェック).ToString))
        Me._systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_継ぎ手一覧) = ConvertValue.ToBool(Me._configFile.GetAttr(SystemDiagramSectionNames.Key, SystemDiagramSectionNames.BranchList, SystemDiagramSectionNames.Value, Me._systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_継ぎ手一覧).ToString))
        Me._systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_機器一覧) = ConvertValue.ToBool(Me._configFile.GetAttr(SystemDiagramSectionNames.Key, SystemDiagramSectionNames.UnitList, SystemDiagramSectionNames.Value, Me._systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_機器一覧).ToString))
        Me._systemDiagramSections.Flags(SystemDiagramSectionKeys.操作配線_線種) = ConvertValue.ToBool(Me._configFile.GetAttr(SystemDiagramSectionNames.Key, SystemDiagramSectionNames.WireList, SystemDiagramSectionNames.Value, Me._systemDiagramSections.Flags(SystemDiagramSectionKeys.操作配線_線種).ToString))
        Me._systemDiagramSections.Flags(SystemDiagramSectionKeys.操作配線_コントローラ一覧) = ConvertValue.ToBool(Me._configFile.GetAttr(SystemDiagramSectionNames.Key, SystemDiagramSectionNames.ControllerList, SystemDiagramSectionNames.Value, Me._systemDiagramSections.Flags(SystemDiagramSectionKeys.操作配線_コントローラ一覧).ToString))
    End Sub

    ''' <summary>
    ''' Writes each flag as True or False text through SetValue under its own name.
    ''' </summary>
    Protected Sub SetSystemDiagramSectionSettings()
        _configFile.SetValue(SystemDiagramSectionNames.Key, SystemDiagramSectionNames.TubingSize, _systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_配管サイズ).ToString)
        _configFile.SetValue(SystemDiagramSectionNames.Key, SystemDiagramSectionNames.TubingLengthCheck, _systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_配管長チェック).ToString)
        _configFile.SetValue(SystemDiagramSectionNames.Key, SystemDiagramSectionNames.BranchList, _systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_継ぎ手一覧).ToString)
        _configFile.SetValue(SystemDiagramSectionNames.Key, SystemDiagramSectionNames.UnitList, _systemDiagramSections.Flags(SystemDiagramSectionKeys.冷媒配管_機器一覧).ToString)
        _configFile.SetValue(SystemDiagramSectionNames.Key, SystemDiagramSectionNames.WireList, _systemDiagramSections.Flags(SystemDiagramSectionKeys.操作配線_線種).ToString)
        _configFile.SetValue(SystemDiagramSectionNames.Key, SystemDiagramSectionNames.ControllerList, _systemDiagramSections.Flags(SystemDiagramSectionKeys.操作配線_コントローラ一覧).ToString)
    End Sub

    ''' <summary>
    ''' Reads each label's X and Y with the constructor defaults as fallback, then replaces the
    ''' entry with a new point.
    ''' </summary>
    Protected Sub GetTextOffsets()
        Dim x As Integer = 0, y As Integer = 0

        x = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key, TextOffsetNames.OutdoorUnit_ModelName, TextOffsetNames.XValue, _textOffsets.Points(TextOffsetKeys.OutdoorUnit_ModelName).X.ToString))
        y = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key, TextOffsetNames.OutdoorUnit_ModelName, TextOffsetNames.YValue, _textOffsets.Points(TextOffsetKeys.OutdoorUnit_ModelName).Y.ToString))
        ' Only the outdoor model name has its Y capped at 40: a stored 55 becomes 40, while the
        ' default 40 or any smaller value such as -10 passes through unchanged.
        If y > 40 Then y = 40
        _textOffsets.Points(TextOffsetKeys.OutdoorUnit_ModelName) = New SdoPoint(x, y)

        x = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key, TextOffsetNames.OutdoorUnit_DrawingNumber, TextOffsetNames.XValue, _textOffsets.Points(TextOffsetKeys.OutdoorUnit_DrawingNumber).X.ToString))
        y = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key, TextOffsetNames.OutdoorUnit_DrawingNumber, TextOffsetNames.YValue, _textOffsets.Points(TextOffsetKeys.OutdoorUnit_DrawingNumber).Y.ToString))
        _textOffsets.Points(TextOffsetKeys.OutdoorUnit_DrawingNumber) = New SdoPoint(x, y)

        x = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key, TextOffsetNames.OutdoorUnit_Comment, TextOffsetNames.XValue, _textOffsets.Points(TextOffsetKeys.OutdoorUnit_Comment).X.ToString))
        y = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key, TextOffsetNames.OutdoorUnit_Comment, TextOffsetNames.YValue, _textOffsets.Points(TextOffsetKeys.OutdoorUnit_Comment).Y.ToString))
        _textOffsets.Points(TextOffsetKeys.OutdoorUnit_Comment) = New SdoPoint(x, y)

        x = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key, TextOffsetNames.IndoorUnit_ModelName, TextOffsetNames.XValue, _textOffsets.Points(TextOffsetKeys.IndoorUnit_ModelName).X.ToString))
        y = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key, TextOffsetNames.IndoorUnit_ModelName, TextOffsetNames.YValue, _textOffsets.Points(TextOffsetKeys.IndoorUnit_ModelName).Y.ToString))
        _textOffsets.Points(TextOffsetKeys.IndoorUnit_ModelName) = New SdoPoint(x, y)

        x = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key, TextOffsetNames.IndoorUnit_DrawingNumber, TextOffsetNames.XValue, _textOffsets.Points(TextOffsetKeys.IndoorUnit_DrawingNumber).X.ToString))
        y = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key, TextOffsetNames.IndoorUnit_DrawingNumber, TextOffsetNames.YValue, _textOffsets.Points(TextOffsetKeys.IndoorUnit_DrawingNumber).Y.ToString))
        _textOffsets.Points(TextOffsetKeys.IndoorUnit_DrawingNumber) = New SdoPoint(x, y)

        x = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key, TextOffsetNames.IndoorUnit_RoomName, TextOffsetNames.XValue, _textOffsets.Points(TextOffsetKeys.IndoorUnit_RoomName).X.ToString))
        y = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key, TextOffsetNames.IndoorUnit_RoomName, TextOffsetNames.YValue, _textOffsets.Points(TextOffsetKeys.IndoorUnit_RoomName).Y.ToString))
        _textOffsets.Points(TextOffsetKeys.IndoorUnit_RoomName) = New SdoPoint(x, y)

        x = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key, TextOffsetNames.IndoorUnit_Comment, TextOffsetNames.XValue, _textOffsets.Points(TextOffsetKeys.IndoorUnit_Comment).X.ToString))
        y = ConvertValue.ToInt(_configFile.GetAttr(TextOffsetNames.Key, TextOffsetNames.IndoorUnit_Comment, TextOffsetNames.YValue, _textOffsets.Points(TextOffsetKeys.IndoorUnit_Comment).Y.ToString))
        _textOffsets.Points(TextOffsetKeys.IndoorUnit_Comment) = New SdoPoint(x, y)
    End Sub

    ''' <summary>
    ''' Writes X and Y of every label as integer text, the same names GetTextOffsets reads.
    ''' </summary>
    Protected Sub SetTextOffsets()
        _configFile.SetAttr(TextOffsetNames.Key, TextOffsetNames.OutdoorUnit_ModelName, TextOffsetNames.XValue, _textOffsets.Points(TextOffsetKeys.OutdoorUnit_ModelName).X.ToString)
        _configFile.SetAttr(TextOffsetNames.Key, TextOffsetNames.OutdoorUnit_ModelName, TextOffsetNames.YValue, _textOffsets.Points(TextOffsetKeys.OutdoorUnit_ModelName).Y.ToString)

        _configFile.SetAttr(TextOffsetNames.Key, TextOffsetNames.OutdoorUnit_DrawingNumber, TextOffsetNames.XValue, _textOffsets.Points(TextOffsetKeys.OutdoorUnit_DrawingNumber).X.ToString)
        _configFile.SetAttr(TextOffsetNames.Key, TextOffsetNames.OutdoorUnit_DrawingNumber, TextOffsetNames.YValue, _textOffsets.Points(TextOffsetKeys.OutdoorUnit_DrawingNumber).Y.ToString)

        _configFile.SetAttr(TextOffsetNames.Key, TextOffsetNames.OutdoorUnit_Comment, TextOffsetNames.XValue, _textOffsets.Points(TextOffsetKeys.OutdoorUnit_Comment).X.ToString)
        _configFile.SetAttr(TextOffsetNames.Key, TextOffsetNames.OutdoorUnit_Comment, TextOffsetNames.YValue, _textOffsets.Points(TextOffsetKeys.OutdoorUnit_Comment).Y.ToString)

        _configFile.SetAttr(TextOffsetNames.Key, TextOffsetNames.IndoorUnit_ModelName, TextOffsetNames.XValue, _textOffsets.Points(TextOffsetKeys.IndoorUnit_ModelName).X.ToString)
        _configFile.SetAttr(TextOffsetNames.Key, TextOffsetNames.IndoorUnit_ModelName, TextOffsetNames.YValue, _textOffsets.Points(TextOffsetKeys.IndoorUnit_ModelName).Y.ToString)

        _configFile.SetAttr(TextOffsetNames.Key, TextOffsetNames.IndoorUnit_DrawingNumber, TextOffsetNames.XValue, _textOffsets.Points(TextOffsetKeys.IndoorUnit_DrawingNumber).X.ToString)
        _configFile.SetAttr(TextOffsetNames.Key, TextOffsetNames.IndoorUnit_DrawingNumber, TextOffsetNames.YValue, _textOffsets.Points(TextOffsetKeys.IndoorUnit_DrawingNumber).Y.ToString)

        _configFile.SetAttr(TextOffsetNames.Key, TextOffsetNames.IndoorUnit_RoomName, TextOffsetNames.XValue, _textOffsets.Points(TextOffsetKeys.IndoorUnit_RoomName).X.ToString)
        _configFile.SetAttr(TextOffsetNames.Key, TextOffsetNames.IndoorUnit_RoomName, TextOffsetNames.YValue, _textOffsets.Points(TextOffsetKeys.IndoorUnit_RoomName).Y.ToString)

        _configFile.SetAttr(TextOffsetNames.Key, TextOffsetNames.IndoorUnit_Comment, TextOffsetNames.XValue, _textOffsets.Points(TextOffsetKeys.IndoorUnit_Comment).X.ToString)
        _configFile.SetAttr(TextOffsetNames.Key, TextOffsetNames.IndoorUnit_Comment, TextOffsetNames.YValue, _textOffsets.Points(TextOffsetKeys.IndoorUnit_Comment).Y.ToString)
    End Sub

    Protected Sub GetEnvironmentColors()
        Dim value As String = Nothing
        ' Runs before any reads; Saved is set True only after every color has been read.
        _environmentColors.Reset()

        ' 背景色
        value = _configFile.GetValue(EnvironmentColorNames.Key, EnvironmentColorNames.BackGroundColorValue, SpgGlobalModule.SpgDrawingConfig.PaperColor.ToArgb.ToString("X"))
        ' Colors are hexadecimal ARGB text. Opaque white, ARGB FFFFFFFF, is written as "FFFFFFFF";
        ' Integer.Parse with AllowHexSpecifier turns that into -1, and FromArgb(-1) gives white
        ' again. Text that is not hex makes Integer.Parse throw FormatException.
        SpgGlobalModule.SpgDrawingConfig.PaperColor = Drawing.Color.FromArgb(Integer.Parse(value, Globalization.NumberStyles.AllowHexSpecifier))
        ' 余白部分の色
        value = _configFile.GetValue(EnvironmentColorNames.Key, EnvironmentColorNames.MarginColorValue, SpgGlobalModule.SpgDrawingConfig.MarginColor.ToArgb.ToString("X"))
        SpgGlobalModule.SpgDrawingConfig.MarginColor = Drawing.Color.FromArgb(Integer.Parse(value, Globalization.NumberStyles.AllowHexSpecifier))
        ' グリッドの色
        value = _configFile.GetValue(EnvironmentColorNames.Key, EnvironmentColorNames.GridColorValue, SpgGlobalModule.SpgDrawingConfig.GridLightColor.ToArgb.ToString("X"))
        SpgGlobalModule.SpgDrawingConfig.GridLightColor = Drawing.Color.FromArgb(Integer.Parse(value, Globalization.NumberStyles.AllowHexSpecifier))
        ' ブロックの境界線の色
        value = _configFile.GetValue(EnvironmentColorNames.Key, EnvironmentColorNames.BlockBorderColorValue, SpgGlobalModule.SpgDrawingConfig.GridColor.ToArgb.ToString("X"))
        SpgGlobalModule.SpgDrawingConfig.GridColor = Drawing.Color.FromArgb(Integer.Parse(value, Globalization.NumberStyles.AllowHexSpecifier))
        ' システム全体領域境界線の色
        value = _configFile.GetValue(EnvironmentColorNames.Key, EnvironmentColorNames.SystemBorderColorValue, SpgGlobalModule.SpgDrawingConfig.SystemBorderColor.ToArgb.ToString("X"))
        SpgGlobalModule.SpgDrawingConfig.SystemBorderColor = Drawing.Color.FromArgb(Integer.Parse(value, Globalization.NumberStyles.AllowHexSpecifier))
        ' 用紙中央の色
        value = _configFile.GetValue(EnvironmentColorNames.Key, EnvironmentColorNames.PageCenterColorValue, SpgGlobalModule.SpgDrawingConfig.PageCenterColor.ToArgb.ToString("X"))
        SpgGlobalModule.SpgDrawingConfig.PageCenterColor = Drawing.Color.FromArgb(Integer.Parse(value, Globalization.NumberStyles.AllowHexSpecifier))
        ' 冷媒配管の色
        value = _configFile.GetValue(EnvironmentColorNames.Key, EnvironmentColorNames.RefrigerantTube2WayColorValue, SpgGlobalModule.SpgDrawingConfig.RefrigerantTube_2way.ToArgb.ToString("X"))
        SpgGlobalModule.SpgDrawingConfig.RefrigerantTube_2way = Drawing.Color.FromArgb(Integer.Parse(value, Globalization.NumberStyles.AllowHexSpecifier))
        ' 冷媒配管の色
        value = _configFile.GetValue(EnvironmentColorNames.Key, EnvironmentColorNames.RefrigerantTube3WayColorValue, SpgGlobalModule.SpgDrawingConfig.RefrigerantTube_3way.ToArgb.ToString("X"))
        SpgGlobalModule.SpgDrawingConfig.RefrigerantTube_3way = Drawing.Color.FromArgb(Integer.Parse(value, Globalization.NumberStyles.AllowHexSpecifier))
        ' 制御線の色
        value = _configFile.GetValue(EnvironmentColorNames.Key, EnvironmentColorNames.ControlWireColorValue, SpgGlobalModule.SpgDrawingConfig.ControlWire.ToArgb.ToString("X"))
        SpgGlobalModule.SpgDrawingConfig.ControlWire = Drawing.Color.FromArgb(Integer.Parse(value, Globalization.NumberStyles.AllowHexSpecifier))
        ' 集合線の色
        value = _configFile.GetValue(EnvironmentColorNames.Key, EnvironmentColorNames.GroupingWireColorValue, SpgGlobalModule.SpgDrawingConfig.GroupingWire.ToArgb.ToString("X"))
        SpgGlobalModule.SpgDrawingConfig.GroupingWire = Drawing.Color.FromArgb(Integer.Parse(value, Globalization.NumberStyles.AllowHexSpecifier))
        ' 電気配線(単相)の色
        value = _configFile.GetValue(EnvironmentColorNames.Key, EnvironmentColorNames.PowerSupplyWireSingleColorValue, SpgGlobalModule.SpgDrawingConfig.PowerSupplyWire_Single.ToArgb.ToString("X"))
        SpgGlobalModule.SpgDrawingConfig.PowerSupplyWire_Single = Drawing.Color.FromArgb(Integer.Parse(value, Globalization.NumberStyles.AllowHexSpecifier))
        ' 電気配線(2相3線)の色(3相4線準備中)
        value = _configFile.GetValue(EnvironmentColorNames.Key, EnvironmentColorNames.PowerSupplyWireMultipleColorValue, SpgGlobalModule.SpgDrawingConfig.PowerSupplyWire_Multiple.ToArgb.ToString("X"))
        SpgGlobalModule.SpgDrawingConfig.PowerSupplyWire_Multiple = Drawing.Color.FromArgb(Integer.Parse(value, Globalization.NumberStyles.AllowHexSpecifier))


        ' Marks the colors as matching the file, after all the values above have been applied.
        _environmentColors.Saved = True
    End Sub

    ''' <summary>
    ''' Writes the same twelve SpgDrawingConfig colors under the same names with ToString("X"), the
    ''' form GetEnvironmentColors parses back.
    ''' </summary>
    Protected Sub SetEnvironmentColors()
        ' 背景色
        _configFile.SetValue(EnvironmentColorNames.Key, EnvironmentColorNames.BackGroundColorValue, SpgGlobalModule.SpgDrawingConfig.PaperColor.ToArgb.ToString("X"))
        ' 余白部分の色
        _configFile.SetValue(EnvironmentColorNames.Key, EnvironmentColorNames.MarginColorValue, SpgGlobalModule.SpgDrawingConfig.MarginColor.ToArgb.ToString("X"))
        ' グリッドの色
        _configFile.SetValue(EnvironmentColorNames.Key, EnvironmentColorNames.GridColorValue, SpgGlobalModule.SpgDrawingConfig.GridLightColor.ToArgb.ToString("X"))
        ' ブロックの境界線の色
        _configFile.SetValue(EnvironmentColorNames.Key, EnvironmentColorNames.BlockBorderColorValue, SpgGlobalModule.SpgDrawingConfig.GridColor.ToArgb.ToString("X"))
        ' システム全体領域境界線の色
        _configFile.SetValue(EnvironmentColorNames.Key, EnvironmentColorNames.SystemBorderColorValue, SpgGlobalModule.SpgDrawingConfig.SystemBorderColor.ToArgb.ToString("X"))
        ' 用紙中央の色
        _configFile.SetValue(EnvironmentColorNames.Key, EnvironmentColorNames.PageCenterColorValue, SpgGlobalModule.SpgDrawingConfig.PageCenterColor.ToArgb.ToString("X"))
        ' 冷媒配管の色
        _configFile.SetValue(EnvironmentColorNames.Key, EnvironmentColorNames.RefrigerantTube2WayColorValue, SpgGlobalModule.SpgDrawingConfig.RefrigerantTube_2way.ToArgb.ToString("X"))
        ' 冷媒配管の色
        _configFile.SetValue(EnvironmentColorNames.Key, EnvironmentColorNames.RefrigerantTube3WayColorValue, SpgGlobalModule.SpgDrawingConfig.RefrigerantTube_3way.ToArgb.ToString("X"))
        ' 制御線の色
        _configFile.SetValue(EnvironmentColorNames.Key, EnvironmentColorNames.ControlWireColorValue, SpgGlobalModule.SpgDrawingConfig.ControlWire.ToArgb.ToString("X"))
        ' 集合線の色
        _configFile.SetValue(EnvironmentColorNames.Key, EnvironmentColorNames.GroupingWireColorValue, SpgGlobalModule.SpgDrawingConfig.GroupingWire.ToArgb.ToString("X"))
        ' 電気配線(単相)の色
        _configFile.SetValue(EnvironmentColorNames.Key, EnvironmentColorNames.PowerSupplyWireSingleColorValue, SpgGlobalModule.SpgDrawingConfig.PowerSupplyWire_Single.ToArgb.ToString("X"))
        ' 電気配線(2相3線)の色(3相4線準備中)
        _configFile.SetValue(EnvironmentColorNames.Key, EnvironmentColorNames.PowerSupplyWireMultipleColorValue, SpgGlobalModule.SpgDrawingConfig.PowerSupplyWire_Multiple.ToArgb.ToString("X"))
    End Sub

    Public Function GetFormLocation(form As System.Windows.Forms.Form) As Drawing.Point

        ' The default is the form's current location, so a form never saved stays where it is; the
        ' attribute converts to Int32 implicitly under Option Strict Off.
        Dim x As Int32 = _configFile.GetAttr(form.Name, FormBoundNames.Key, FormBoundNames.XValue, form.Location.X)
        Dim y As Int32 = _configFile.GetAttr(form.Name, FormBoundNames.Key, FormBoundNames.YValue, form.Location.Y)

        Dim pt As Drawing.Point = New Drawing.Point(x, y)

        Return pt
    End Function

    Public Function GetFormSize(form As System.Windows.Forms.Form) As Drawing.Size

        ' Same scheme as GetFormLocation, falling back to the form's current width and height.
        Dim x As Int32 = _configFile.GetAttr(form.Name, FormBoundNames.Key, FormBoundNames.WidthValue, form.Size.Width)
        Dim y As Int32 = _configFile.GetAttr(form.Name, FormBoundNames.Key, FormBoundNames.HeightValue, form.Size.Height)

        Dim pt As Drawing.Size = New Drawing.Size(x, y)

        Return pt
    End Function

    Public Function GetFormWindowState(form As System.Windows.Forms.Form, defaultFormWindowState As FormWindowState) As FormWindowState

        ' Stored as the FormWindowState integer; the caller's default applies when the entry is
        ' absent.
        Return CType(_configFile.GetAttr(form.Name, FormBoundNames.Key, FormBoundNames.WindowStateValue, CInt(defaultFormWindowState)), FormWindowState)
    End Function

    ''' <summary>
    ''' Saves the normal rectangle rather than the current bounds, so a maximized or minimized form
    ''' still records the size it restores to; the window state is saved separately.
    ''' </summary>
    Public Sub SetFormBounds(form As System.Windows.Forms.Form)

        Dim placement As New WINDOWPLACEMENT

        ' GetWindowPlacement requires length set to the structure's size before the call.
        placement.length = CType(System.Runtime.InteropServices.Marshal.SizeOf(placement), System.UInt32)

        GetWindowPlacement(form.Handle, placement)


        _configFile.SetAttr(form.Name, FormBoundNames.Key, FormBoundNames.XValue, placement.rcNormalPosition.left)
        _configFile.SetAttr(form.Name, FormBoundNames.Key, FormBoundNames.YValue, placement.rcNormalPosition.top)
        ' Width and height come from the rectangle edges: left 100 and right 900 give a width of
        ' 800.
        _configFile.SetAttr(form.Name, FormBoundNames.Key, FormBoundNames.WidthValue, (placement.rcNormalPosition.right - placement.rcNormalPosition.left))
        _configFile.SetAttr(form.Name, FormBoundNames.Key, FormBoundNames.HeightValue, (placement.rcNormalPosition.bottom - placement.rcNormalPosition.top))
        _configFile.SetAttr(form.Name, FormBoundNames.Key, FormBoundNames.WindowStateValue, CInt(form.WindowState))
    End Sub

    Public Sub GetMainWindowSplitterState(form As MainWindow)

        ' Each distance falls back to its current value when nothing is stored, so an unsaved
        ' splitter keeps its designer position.
        form.mainSplitContainer.SplitterDistance = _configFile.GetAttr(form.Name, MainWindowSplitterNames.Key, MainWindowSplitterNames.MainAndInfomation, form.mainSplitContainer.SplitterDistance)
        form.toolgraphSplitContainer.SplitterDistance = _configFile.GetAttr(form.Name, MainWindowSplitterNames.Key, MainWindowSplitterNames.ToolboxAndGraph, form.toolgraphSplitContainer.SplitterDistance)
        form.grapherrorSplitContainer.SplitterDistance = _configFile.GetAttr(form.Name, MainWindowSplitterNames.Key, MainWindowSplitterNames.GraphAndErrorList, form.grapherrorSplitContainer.SplitterDistance)
    End Sub

    Public Sub SetMainWindowSplitterState(form As MainWindow)

        ' Writes the three distances as text under the form's Name.
        _configFile.SetAttr(form.Name, MainWindowSplitterNames.Key, MainWindowSplitterNames.MainAndInfomation, form.mainSplitContainer.SplitterDistance.ToString)
        _configFile.SetAttr(form.Name, MainWindowSplitterNames.Key, MainWindowSplitterNames.ToolboxAndGraph, form.toolgraphSplitContainer.SplitterDistance.ToString)
        _configFile.SetAttr(form.Name, MainWindowSplitterNames.Key, MainWindowSplitterNames.GraphAndErrorList, form.grapherrorSplitContainer.SplitterDistance.ToString)
    End Sub

    ''' <summary>
    ''' Copies the saved choices into the dialog's controls, leaving a control as it is when the
    ''' stored value does not fit it.
    ''' </summary>
    Public Sub GetPrintDialogSettings(form As Belsara.DialogObjects.printDialog)

        Dim monochromeMode As Boolean
        Dim quality As Int32

        Dim printerName As String = _configFile.GetAttr(form.Name, PrintDialogSettingNames.Key, PrintDialogSettingNames.PrinterName, "")
        ' The printer is selected only if the saved name is still among the listed printers.
        If form.printerComboBox.Items.Contains(printerName) Then form.printerComboBox.Text = printerName

        ' 用紙サイズが省略された･･･A4を仮定
        Dim paperkind As Printing.PaperKind = CType(CInt(_configFile.GetAttr(form.Name, PrintDialogSettingNames.Key, PrintDialogSettingNames.PaperSize, CType(Printing.PaperKind.A4, Integer).ToString)), Printing.PaperKind)
        ' Selects the first paper size whose Kind equals the stored one (A4 by default) and leaves
        ' the selection alone if none matches; every item is cast to PaperSize, so the list must
        ' hold only PaperSize objects.
        For Each obj As Object In form.paperSizeComboBox.Items
            Dim size As Printing.PaperSize = CType(obj, Printing.PaperSize)
            If size.Kind = paperkind Then
                form.paperSizeComboBox.SelectedItem = size
                Exit For
            End If
        Next obj

        monochromeMode = ConvertValue.ToBool(_configFile.GetAttr(form.Name, PrintDialogSettingNames.Key, PrintDialogSettingNames.ColorMode, "False"))
        ' A stored True checks the color radio button, while False or a missing entry checks the
        ' monochrome one, which mirrors SetPrintDialogSettings storing colorRadioButton.Checked.
        If monochromeMode Then
            form.colorRadioButton.Checked = True
        Else
            form.monochromeRadioButton.Checked = True
        End If

        ' 画質設定が省略された･･･1を仮定
        quality = ConvertValue.ToInt(_configFile.GetAttr(form.Name, PrintDialogSettingNames.Key, PrintDialogSettingNames.Quality, "1"))
        ' Only an index inside the list is applied: with three items, a stored 0 to 2 is selected,
        ' while 5 or -1 is ignored.
        If quality >= 0 And quality <= form.qualityComboBox.Items.Count - 1 Then
            form.qualityComboBox.SelectedIndex = quality
        End If
    End Sub

    ''' <summary>
    ''' Stores the dialog's current choices under its Name; a paper size must be selected, because
    ''' Kind is read from SelectedItem.
    ''' </summary>
    Public Sub SetPrintDialogSettings(form As Belsara.DialogObjects.printDialog)

        _configFile.SetAttr(form.Name, PrintDialogSettingNames.Key, PrintDialogSettingNames.PrinterName, form.printerComboBox.Text)
        _configFile.SetAttr(form.Name, PrintDialogSettingNames.Key, PrintDialogSettingNames.ColorMode, form.colorRadioButton.Checked.ToString())
        _configFile.SetAttr(form.Name, PrintDialogSettingNames.Key, PrintDialogSettingNames.PaperSize, CType(CType(form.paperSizeComboBox.SelectedItem, Global.System.Drawing.Printing.PaperSize).Kind, Integer).ToString)
        ' SelectedIndex is -1 when nothing is selected, and GetPrintDialogSettings ignores that
        ' value.
        _configFile.SetAttr(form.Name, PrintDialogSettingNames.Key, PrintDialogSettingNames.Quality, form.qualityComboBox.SelectedIndex.ToString())
    End Sub

    ''' <summary>
    ''' Moves a form that extends past its screen's working area back inside it, keeping its size.
    ''' </summary>
    Public Sub SetFormPosInScreen(form As System.Windows.Forms.Form)
        Dim rc As Rectangle
        Dim new_X As Integer
        Dim new_Y As Integer

        rc = Screen.GetWorkingArea(form)
        ' Does nothing when the form already lies fully inside the working area.
        If form.Left < rc.Left OrElse form.Right > rc.Right OrElse form.Top < rc.Top OrElse form.Bottom > rc.Bottom Then
            new_X = form.Left
            If form.Right > rc.Right Then
                ' For a working area 0 to 1920 wide and a form with Left 1800 and width 400, Right
                ' is 2200, so new_X becomes 1920 minus 400, which is 1520.
                new_X = rc.Right - (form.Right - form.Left)
            End If
            ' A form wider than the area would get a negative X; clamping to the left edge keeps
            ' its left side visible, so a width of 2000 gives -80, then 0.
            If new_X < rc.Left Then new_X = rc.Left

            new_Y = form.Top
            If form.Bottom > rc.Bottom Then
                ' The same rule applies vertically, with bottom and top in place of right and
                ' left.
                new_Y = rc.Bottom - (form.Bottom - form.Top)
            End If
            If new_Y < rc.Top Then new_Y = rc.Top

            form.Left = new_X
            form.Top = new_Y
        End If
    End Sub

#End Region

End Class
