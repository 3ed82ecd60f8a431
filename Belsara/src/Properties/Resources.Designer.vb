Namespace Properties
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
 Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
Friend Module Resources
    
    Private resourceMan As Global.System.Resources.ResourceManager
    
    Private resourceCulture As Global.System.Globalization.CultureInfo
    
    '<summary>
    '  Returns the cached ResourceManager instance used by this class.
    '</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '<summary>
    '  Overrides the current thread's CurrentUICulture property for all
    '  resource lookups using this strongly typed resource class.
    '</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    Friend ReadOnly Property actual_capacity() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("actual_capacity", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '</summary>
    Friend ReadOnly Property ApplicationIcon() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("ApplicationIcon", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Clear() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Clear", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Copy() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Copy", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Cut() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Cut", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Delete() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Delete", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property DeleteRed() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("DeleteRed", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Document() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Document", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Document_H() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Document_H", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Document_H_Line() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Document_H_Line", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Document_H_Text() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Document_H_Text", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '</summary>
    Friend ReadOnly Property DocumentIcon() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("DocumentIcon", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property DocumentText() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("DocumentText", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Edit_Redo() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Edit_Redo", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Edit_Undo() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Edit_Undo", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property exclamation() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("exclamation", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property FloatingWindowBackground() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("FloatingWindowBackground", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property FolderClosed() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("FolderClosed", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property FolderOpen() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("FolderOpen", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property GoLtr() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("GoLtr", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property GoRtl() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("GoRtl", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property GoToNext() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("GoToNext", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property GoToParentFolder() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("GoToParentFolder", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property GoToPrevious() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("GoToPrevious", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property GoToPreviousMessage() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("GoToPreviousMessage", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Help() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Help", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property HTMLPage() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("HTMLPage", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property icon_check() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("icon_check", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property icon_critical() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("icon_critical", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property icon_exclamation() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("icon_exclamation", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property icon_information() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("icon_information", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property information_icon_16x16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("information_icon_16x16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Input_Branch() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Input_Branch", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Input_ControlWire() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Input_ControlWire", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Input_Height() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Input_Height", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Input_Length() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Input_Length", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Input_PowerSupplyWire() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Input_PowerSupplyWire", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Input_Tube() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Input_Tube", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Input_TubeDiameter() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Input_TubeDiameter", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property InsertRow() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("InsertRow", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property License() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("License", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property link_system_list() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("link_system_list", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Byte[].
    '</summary>
    Friend ReadOnly Property ModeBallvalve() As Byte()
        Get
            Dim obj As Object = ResourceManager.GetObject("ModeBallvalve", resourceCulture)
            Return CType(obj,Byte())
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Byte[].
    '</summary>
    Friend ReadOnly Property ModeEEEvalve() As Byte()
        Get
            Dim obj As Object = ResourceManager.GetObject("ModeEEEvalve", resourceCulture)
            Return CType(obj,Byte())
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Byte[].
    '</summary>
    Friend ReadOnly Property ModeLink() As Byte()
        Get
            Dim obj As Object = ResourceManager.GetObject("ModeLink", resourceCulture)
            Return CType(obj,Byte())
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Byte[].
    '</summary>
    Friend ReadOnly Property ModeRAPvalve() As Byte()
        Get
            Dim obj As Object = ResourceManager.GetObject("ModeRAPvalve", resourceCulture)
            Return CType(obj,Byte())
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property MoveDown() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("MoveDown", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property MoveUp() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("MoveUp", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property NavBack() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("NavBack", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property NavForward() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("NavForward", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property NewDocument() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("NewDocument", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property NewFolder() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("NewFolder", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Open() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Open", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property lorvolin_logo_small() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("lorvolin_logo_small", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Paste() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Paste", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Print() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Print", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property print_item() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("print_item", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Printer() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Printer", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property PrintPreview() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("PrintPreview", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Properties() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Properties", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property RightArrow() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("RightArrow", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property RightArrow2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("RightArrow2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Save() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Save", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property table_edit() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("table_edit", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property think_gaia_japanese_lorvolin() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("think_gaia_japanese_lorvolin", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbar_address() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbar_address", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property toolbar_AutoTubingHeader() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbar_AutoTubingHeader", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property toolbar_AutoTubingHRBox() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbar_AutoTubingHRBox", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property toolbar_export_dxf() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbar_export_dxf", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property toolbar_export_text() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbar_export_text", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property toolbar_iceunit() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbar_iceunit", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property toolbar_import_text() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbar_import_text", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property toolbar_IncreaseTubingSize() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbar_IncreaseTubingSize", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_autotubing() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_autotubing", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_ballvalve() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_ballvalve", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_branch() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_branch", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_ca() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_ca", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_controller() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_controller", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_csvkit() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_csvkit", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_dc() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_dc", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property toolbox_drawline() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_drawline", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_eee_valve() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_eee_valve", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_elb() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_elb", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_grouping() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_grouping", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_gw() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_gw", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_header() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_header", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_hrbox() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_hrbox", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_ic() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_ic", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_indoorunit() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_indoorunit", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_link() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_link", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_mc() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_mc", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_oc() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_oc", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_outdoorunit_ghp() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_outdoorunit_ghp", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_outdoorunit_pac() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_outdoorunit_pac", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_rap_valve() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_rap_valve", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_reducer() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_reducer", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_sc() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_sc", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_st() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_st", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_svkit() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_svkit", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_text() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_text", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_triple() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_triple", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_triple_bottom() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_triple_bottom", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_triple_left() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_triple_left", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_triple_right() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_triple_right", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_triple_top() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_triple_top", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property toolbox_ungrouping() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("toolbox_ungrouping", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
End Module
End Namespace
