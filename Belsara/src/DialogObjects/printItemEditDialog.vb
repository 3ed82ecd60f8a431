' Lets the user compose system diagram print items for the active document and edits the
' document's collections directly. The left tree lists each tubing system with three input-mode
' children. The right tree lists print items with their details, and the picture box shows the
' active print item laid out in BlockCount blocks. Clicking a mode node copies that system's
' shapes from the matching layers into a group and arms a paste on the page. The wrapper's
' SystemPasted event then turns the drop point into a new PrintItemDetail. _activePrintItem is set
' only through OnPrintItemTreeView_NodeClick and drives the title, the size combo and the drawn
' page.
Imports Belsara.DocumentObjects
Imports Belsara.DrawingObjects
Imports Talvato.SpgGlobalModule

Namespace DialogObjects
''' <summary>
''' Message text ids of the print item edit dialog (message texts of 系統図印刷項目の編集).
''' </summary>
Friend Enum MessageTextResourceKeys
    ''' <summary>"$$1" is the name of the item to delete.</summary>
    削除確認メッセージ = TextResourceKeys.系統図印刷項目の編集 + TestResourceOffsetKeys.Message + 1
End Enum

Friend Class printItemEditDialog

    ''' <summary>
    ''' The values must match the order in which InitializeImageList adds the images, because tree
    ''' nodes refer to images only by these indexes.
    ''' </summary>
    Private Enum ImageIndexes
        System = 0
        Refregerant = 1
        ControlWiring = 2
        PoweSupplyWiring = 3
        PrintItem = 4
    End Enum

    ''' <summary>
    ''' Set from the root's active document in the constructor. Adding, removing and editing print
    ''' items changes this document's collections immediately.
    ''' </summary>
    Private _doc As Belsara.DocumentObjects.Document = Nothing

    Private WithEvents _sdo As Belsara.DrawingObjects.SdoRoot = Nothing
    Private WithEvents _sdoPage As Belsara.DrawingObjects.SdoPage = Nothing
    ''' <summary>
    ''' Declared WithEvents so that ShapeSelected, ShowPopupMenu, SystemPasted and ZoomChanged reach
    ''' the handlers below. It owns the single page shown in sdoPictureBox.
    ''' </summary>
    Private WithEvents _sdoWrapper As PrintItemEditSdoWrapper = Nothing

    Private workPage As SdoPage = Nothing

    ''' <summary>
    ''' The print item that owns the selected node in printItemTreeView, or Nothing when no node is
    ''' selected. The title, the size combo and the page all read it.
    ''' </summary>
    Private _activePrintItem As SystemDiaglamPrintItem = Nothing

    Private _saveDialogTitle As String = ""

    ''' <summary>
    ''' Used as the base name for GetUniqueText when the new-item button creates a print item.
    ''' </summary>
    Private _defaultPrintItemName As String = ""

    Public Sub New(ByVal root As Root)
        MyBase.New(root)

        Me.InitializeComponent()
        Me.InitializeForm()

        root.TextManager.InitializeWindow(Me)
        _defaultPrintItemName = _root.TextManager.GetText(TextResourceKeys._General)
        _saveDialogTitle = _root.TextManager.GetText(TextResourceKeys.系統図印刷項目の編集)

        _doc = _root.ActiveDocument

        ' The wrapper binds its page to sdoPictureBox. The page must exist before the zoom combo
        ' is filled and before ReadPrintItem runs, because both end up calling methods on
        ' _sdoPage.
        _sdoWrapper = New Belsara.DialogObjects.PrintItemEditSdoWrapper(root)
        _sdoPage = _sdoWrapper.AddSdoPage(sdoPictureBox)
        _sdoWrapper.Pages.ItemAt(0).Activate()
        _sdoWrapper.RefreshDrawArea(_sdoPage)

        _sdoPage.ZoomAll()
        _sdoPage.Draw()

        Dim zoomItem As Talvato.SpgGlobalModule.ZoomItem
        With Me.zoomToolStripComboBox
            ' The loop produces seven entries: 200, 175, 150, 125, 100, 75 and 50. Selecting the
            ' 100 entry raises SelectedIndexChanged, which already applies a zoom of 100 to the
            ' page.
            For zoomValue As Double = 200 To 50 Step -25
                zoomItem = New Talvato.SpgGlobalModule.ZoomItem(zoomValue, "")
                .Items.Add(zoomItem)
                If zoomValue = 100 Then
                    .SelectedItem = zoomItem
                End If
            Next zoomValue
            ' The extra entry has value 0 and carries the fit-all caption. The zoom and resize
            ' handlers test it through its ZoomAll property.
            .Items.Add(New Talvato.SpgGlobalModule.ZoomItem(0, _root.TextManager.GetText(TextResourceKeys.全体表示)))
        End With


        With Me.sizeToolStripComboBox
            ' There are sixteen block-count choices, 5 through 20, stored as strings.
            ' RefreshPrintItemProperty matches them by text, so a BlockCount outside this range
            ' selects nothing.
            For i As Integer = 5 To 20
                .Items.Add(i.ToString)
            Next i
        End With


        ' The image list must be attached before the trees are filled. ReadPrintItem comes last
        ' because it selects a node and draws the page for it.
        Me.InitializeImageList()
        Me.ReadSystemTreeView()
        Me.ReadPrintItem()

        root.SetHelpTopic(Me, HelpTopicIDs.印刷_系統図印刷項目の編集)
    End Sub

    Private Sub InitializeImageList()
        With Me.workImageList.Images
            .Clear()
            .Add(Belsara.Properties.Resources.Document)
            .Add(Belsara.Properties.Resources.Input_Tube)
            .Add(Belsara.Properties.Resources.Input_ControlWire)
            .Add(Belsara.Properties.Resources.Input_PowerSupplyWire)
            .Add(Belsara.Properties.Resources.print_item)
        End With

        Me.systemTreeView.ImageList = Me.workImageList
        Me.printItemTreeView.ImageList = Me.workImageList
    End Sub


    ''' <summary>
    ''' Builds two levels: a root per tubing system tagged with the system, and three children
    ''' tagged with InputModeTypes values. systemTreeView_NodeMouseClick and
    ''' _sdoWrapper_SystemPasted cast Parent.Tag and Tag on exactly this shape.
    ''' </summary>
    Private Sub ReadSystemTreeView()
        Dim node As TreeNode
        Dim parent As TreeNode
        With Me.systemTreeView
            .Nodes.Clear()
            For Each tubingSystem As Belsara.DocumentObjects.TubingSystem In _doc.TubingSystems
                node = .Nodes.Add(tubingSystem.Text)
                node.Tag = tubingSystem
                node.ImageIndex = ImageIndexes.System
                node.SelectedImageIndex = node.ImageIndex

                'Input Mode Information
                parent = node.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.画面_入力モード, 1))
                parent.Tag = InputModeTypes.冷媒配管
                parent.ImageIndex = ImageIndexes.Refregerant
                parent.SelectedImageIndex = parent.ImageIndex

                parent = node.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.画面_入力モード, 2))
                parent.Tag = InputModeTypes.操作配線
                parent.ImageIndex = ImageIndexes.ControlWiring
                parent.SelectedImageIndex = parent.ImageIndex

                parent = node.Nodes.Add(_root.TextManager.GetText(TextResourceKeys.画面_入力モード, 3))
                parent.Tag = InputModeTypes.電源配線
                parent.ImageIndex = ImageIndexes.PoweSupplyWiring
                parent.SelectedImageIndex = parent.ImageIndex

                node.Expand()
            Next tubingSystem
        End With
    End Sub


    ''' <summary>
    ''' Rebuilds the print item tree from the document while keeping the selection on the same print
    ''' item object. A selected detail maps back to its parent item. If nothing matches, the first
    ''' item is selected. With an empty list, NodeClick receives Nothing, which clears the active
    ''' item and hides the page.
    ''' </summary>
    Private Sub ReadPrintItem()
        Dim selectedItem As Belsara.DocumentObjects.SystemDiaglamPrintItem = Nothing
        Dim selectedNode As TreeNode = Nothing

        With Me.printItemTreeView
            .BeginUpdate()

            Dim propertyItem As TreeNode
            If Not .SelectedNode Is Nothing Then
                ' The tree has only two levels, so any non-root node's parent is the print item
                ' node.
                If .SelectedNode.Level = 0 Then
                    propertyItem = .SelectedNode
                Else
                    propertyItem = .SelectedNode.Parent
                End If
                If TypeOf propertyItem.Tag Is SystemDiaglamPrintItem Then
                    selectedItem = DirectCast(propertyItem.Tag, SystemDiaglamPrintItem)
                End If
            End If

            Dim node As TreeNode
            Dim printItem As SystemDiaglamPrintItem
            Dim childNode As TreeNode
            Dim printItemDetail As PrintItemDetail

            ' Clearing the nodes drops the old selection, so the item to reselect had to be
            ' captured above by reference.
            .Nodes.Clear()
            For Each printItem In _doc.SystemDiagramPrintItems
                node = .Nodes.Add(printItem.Text)
                node.Tag = printItem
                If printItem Is selectedItem Then
                    selectedNode = node
                End If

                node.ImageIndex = ImageIndexes.PrintItem
                node.SelectedImageIndex = node.ImageIndex

                ' Each detail becomes a child node tagged with the detail object itself.
                ' ShapeSelected and the popup delete find nodes by that reference.
                For Each printItemDetail In printItem.Details
                    childNode = node.Nodes.Add(printItemDetail.Text)
                    childNode.Tag = printItemDetail
                    Select Case printItemDetail.Type
                        Case InputModeTypes.冷媒配管
                            childNode.ImageIndex = ImageIndexes.Refregerant
                        Case InputModeTypes.操作配線
                            childNode.ImageIndex = ImageIndexes.ControlWiring
                        Case InputModeTypes.電源配線
                            childNode.ImageIndex = ImageIndexes.PoweSupplyWiring
                    End Select
                    childNode.SelectedImageIndex = childNode.ImageIndex
                Next printItemDetail
                node.Expand()
            Next printItem

            If Not selectedNode Is Nothing Then
                .SelectedNode = selectedNode
            End If
            If .SelectedNode Is Nothing And .Nodes.Count > 0 Then
                .SelectedNode = .Nodes.Item(0)
            End If

            ' This always runs, so callers such as SystemPasted get the page redrawn for the
            ' reselected item.
            Me.OnPrintItemTreeView_NodeClick(.SelectedNode)
            .EndUpdate()
        End With
    End Sub

    Private Sub printItemEditDialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Saves the bounds that printItemEditDialog_Load restores through AppConfig the next time
        ' the dialog opens.
        _root.AppConfig.SetFormBounds(Me)
    End Sub


#Region "ツールバーボタンクリックイベント"

    Private Sub newItemToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles newItemToolStripButton.Click
        ' The item is added to the document before the property dialog opens, so it already has a
        ' unique name. It is removed again if the user cancels.
        Dim printItem As Belsara.DocumentObjects.SystemDiaglamPrintItem = _doc.SystemDiagramPrintItems.Add(_doc.SystemDiagramPrintItems.GetUniqueText(_defaultPrintItemName))
        Dim dialog As New PrintItemProperty(_root, printItem)
        If dialog.ShowDialog() = DialogResult.OK Then
            dialog.ReflectionInputData(printItem)
            Dim node As TreeNode = Me.printItemTreeView.Nodes.Add(printItem.Text)
            node.Tag = printItem
            node.ImageIndex = ImageIndexes.PrintItem
            node.SelectedImageIndex = node.ImageIndex
            ' Selecting and clicking the new node makes it the active item and draws its empty
            ' layout.
            Me.printItemTreeView.SelectedNode = node
            Me.OnPrintItemTreeView_NodeClick(node)
        Else
            _doc.SystemDiagramPrintItems.Remove(printItem)
        End If
        dialog.Dispose()
    End Sub

    Private Sub removeItemToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles removeItemToolStripButton.Click
        ' The confirmation defaults to No (Button2). A root node deletes the whole print item, and
        ' a child node deletes only that detail from its parent item.
        If Not Me.printItemTreeView.SelectedNode Is Nothing Then
            Dim msg As String = _root.TextManager.GetFormattedText(MessageTextResourceKeys.削除確認メッセージ, Me.printItemTreeView.SelectedNode.Text)
            If System.Windows.Forms.MessageBox.Show(msg, System.Windows.Forms.Application.ProductName, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                If TypeOf Me.printItemTreeView.SelectedNode.Tag Is Belsara.DocumentObjects.SystemDiaglamPrintItem Then
                    Dim printItem = DirectCast(Me.printItemTreeView.SelectedNode.Tag, Belsara.DocumentObjects.SystemDiaglamPrintItem)
                    ' The item is removed from the document only if its Key is still present
                    ' there.
                    If _doc.SystemDiagramPrintItems.Contains(printItem.Key) Then
                        _doc.SystemDiagramPrintItems.Remove(printItem)
                    End If
                    If printItem Is _activePrintItem Then
                        _activePrintItem = Nothing
                    End If
                ElseIf TypeOf Me.printItemTreeView.SelectedNode.Tag Is PrintItemDetail AndAlso TypeOf Me.printItemTreeView.SelectedNode.Parent.Tag Is SystemDiaglamPrintItem Then
                    DirectCast(Me.printItemTreeView.SelectedNode.Parent.Tag, SystemDiaglamPrintItem).Details.Remove(DirectCast(Me.printItemTreeView.SelectedNode.Tag, PrintItemDetail))
                End If
                ' After the node is removed, the TreeView's own new selection, possibly Nothing,
                ' is passed to NodeClick to refresh the active item and the page.
                Me.printItemTreeView.Nodes.Remove(Me.printItemTreeView.SelectedNode)
                Me.OnPrintItemTreeView_NodeClick(Me.printItemTreeView.SelectedNode)
            End If
        End If
    End Sub


#End Region

    Private Sub printItemTreeView_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles printItemTreeView.AfterLabelEdit
        ' A Nothing label means the edit ended without a change. An empty label is rejected, so
        ' the item never gets a blank name.
        If Not e.Label Is Nothing Then
            If e.Label.Length = 0 Then
                e.CancelEdit = True
            Else
                Dim printItem As SystemDiaglamPrintItem = CType(e.Node.Tag, SystemDiaglamPrintItem)
                printItem.Text = e.Label
            End If
        End If
    End Sub

    Private Sub printItemTreeView_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles printItemTreeView.NodeMouseClick
        Me.OnPrintItemTreeView_NodeClick(e.Node)
    End Sub

    ''' <summary>
    ''' Central selection handler, used by mouse clicks, ReadPrintItem, new, remove and properties.
    ''' It resolves any node to its root print item before refreshing the title, the combo and the
    ''' page.
    ''' </summary>
    Private Sub OnPrintItemTreeView_NodeClick(ByVal node As TreeNode)
        With Me.printItemTreeView
            If Not node Is Nothing Then
                Dim printItemNode As TreeNode = Nothing
                If node.Level = 0 Then
                    printItemNode = node
                Else
                    printItemNode = node.Parent
                End If
                ' If the root tag is not a print item, _activePrintItem keeps its previous value.
                If TypeOf printItemNode.Tag Is SystemDiaglamPrintItem Then
                    _activePrintItem = CType(printItemNode.Tag, SystemDiaglamPrintItem)
                End If
            Else
                _activePrintItem = Nothing
            End If

            Me.RefreshPrintItemProperty()
            Me.RefreshPage(_activePrintItem)
        End With
    End Sub

    ''' <summary>
    ''' Selecting the matching size entry raises sizeToolStripComboBox_SelectedIndexChanged. That
    ''' handler does nothing because the size already equals BlockCount.
    ''' </summary>
    Private Sub RefreshPrintItemProperty()
        Me.RefreshWindowTitle()

        If Not _activePrintItem Is Nothing Then
            With Me.sizeToolStripComboBox
                .Enabled = True
                For Each itm As Object In .Items
                    If itm.ToString = _activePrintItem.BlockCount.ToString Then
                        .SelectedItem = itm
                        Exit For
                    End If
                Next itm
            End With
        Else
            With Me.sizeToolStripComboBox
                .Enabled = False
                .SelectedItem = Nothing
            End With
        End If
    End Sub


    ''' <summary>
    ''' Only mode nodes (level 1) act. Four common layers plus the mode's own layers are collected:
    ''' 11 layers for refrigerant tubing, 9 for control wiring and 7 for power supply wiring.
    ''' </summary>
    Private Sub systemTreeView_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles systemTreeView.NodeMouseClick
        If Not e.Node Is Nothing AndAlso Not e.Node.Level = 0 Then
            If e.Node.Level = 1 Then
                Me.systemTreeView.SelectedNode = e.Node
                Dim tubingSystem = DirectCast(e.Node.Parent.Tag, Belsara.DocumentObjects.TubingSystem)
                Dim s As New List(Of ReservedLayerKeys)
                s.Add(ReservedLayerKeys.Unit)
                s.Add(ReservedLayerKeys.UnitComment)
                s.Add(ReservedLayerKeys.Information)
                s.Add(ReservedLayerKeys.FreeText)
                Select Case DirectCast(e.Node.Tag, InputModeTypes)
                    Case Talvato.SpgGlobalModule.InputModeTypes.冷媒配管
                        s.Add(ReservedLayerKeys.RefrigerantTubing)
                        s.Add(ReservedLayerKeys.TubingLength)
                        s.Add(ReservedLayerKeys.Accessories)
                        s.Add(ReservedLayerKeys.Branch)
                        s.Add(ReservedLayerKeys.RefrigerantInformation)
                        s.Add(ReservedLayerKeys.TubeAccessories)
                        s.Add(ReservedLayerKeys.FreeText_RefrigerantTubing)
                    Case Talvato.SpgGlobalModule.InputModeTypes.操作配線
                        s.Add(ReservedLayerKeys.ControlWiring)
                        s.Add(ReservedLayerKeys.Controllers)
                        s.Add(ReservedLayerKeys.GroupControlWire)
                        s.Add(ReservedLayerKeys.ControlWiringDecoration)
                        s.Add(ReservedLayerKeys.FreeText_ControlWiring)
                    Case Talvato.SpgGlobalModule.InputModeTypes.電源配線
                        s.Add(ReservedLayerKeys.PowerSupplyWiring)
                        s.Add(ReservedLayerKeys.PowerSupplyWiringDecoration)
                        s.Add(ReservedLayerKeys.FreeText_PowerSupplyWiring)
                End Select

                Dim sdoShapes As SdoShapes
                Dim sdoGroupShape As SdoGroupShape
                Dim target As SdoShape

                Dim shapes As SdoShapeCollection

                Dim sdoPage As SdoPage = Nothing
                ' The copies go into a shape set with no page. Only the group handed to
                ' SetPasteAction reaches the dialog's page, when the user places it.
                sdoShapes = New SdoShapes(sdoPage)
                shapes = New SdoShapeCollection
                ' Only shapes whose layer key is in the list are imported and grouped. Shapes on
                ' other layers of the system's page are left out of the preview.
                For Each src As SdoShape In tubingSystem.SdoPage.Shapes
                    If s.Contains(CType(src.LayerKey, ReservedLayerKeys)) Then
                        target = sdoShapes.Add(src.ShapeType, SdoShapeKeys.None, -1)
                        target.Import(src, False)
                        target.Refresh()

                        shapes.Add(target)
                    End If
                Next src

                sdoGroupShape = sdoShapes.AddGroup(shapes, -1)
                Me._sdoPage.SetPasteAction(sdoShapes, False, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the tree node tagged with the same detail object as the clicked shape and selects it,
    ''' so page and tree point at the same detail.
    ''' </summary>
    Private Sub _sdoWrapper_ShapeSelected(ByVal shape As SdoShape) Handles _sdoWrapper.ShapeSelected
        If TypeOf shape.Tag Is PrintItemDetail Then
            Dim printItemDetail As PrintItemDetail = CType(shape.Tag, PrintItemDetail)
            For Each printItemNode As TreeNode In Me.printItemTreeView.Nodes
                For Each node As TreeNode In printItemNode.Nodes
                    If node.Tag Is printItemDetail Then
                        Me.printItemTreeView.SelectedNode = node
                        Exit For
                    End If
                Next node
            Next printItemNode
        End If
    End Sub


    Private Sub _sdoWrapper_ShowPopupMenu(ByVal point As Drawing.Point) Handles _sdoWrapper.ShowPopupMenu
        ' The menu opens at the given point inside the active page's window; its delete entry is
        ' handled by popupDeleteMenuItem_Click.
        Me.popupContextMenuStrip.Show(_sdoWrapper.ActivePage.Window, point)
    End Sub

    ''' <summary>
    ''' Relies on systemTreeView.SelectedNode being the mode node set in
    ''' systemTreeView_NodeMouseClick, whose parent holds the tubing system.
    ''' </summary>
    Private Sub _sdoWrapper_SystemPasted(ByVal point As SdoPoint) Handles _sdoWrapper.SystemPasted
        If Not Me.printItemTreeView.SelectedNode Is Nothing Then
            Dim printItem As SystemDiaglamPrintItem = Nothing
            If Me.printItemTreeView.SelectedNode.Level = 0 Then
                printItem = DirectCast(Me.printItemTreeView.SelectedNode.Tag, SystemDiaglamPrintItem)
            Else
                printItem = DirectCast(Me.printItemTreeView.SelectedNode.Parent.Tag, SystemDiaglamPrintItem)
            End If

            Dim tubingSystem = DirectCast(Me.systemTreeView.SelectedNode.Parent.Tag, TubingSystem)
            Dim inputMode = DirectCast(Me.systemTreeView.SelectedNode.Tag, InputModeTypes)

            'ＹＩＮＴは下からの距離であるため下からの距離に変換
            point.Y = printItem.BlockCount * 200 - point.Y

            Dim printItemDetail As New PrintItemDetail(tubingSystem, inputMode, point)
            printItem.Details.Add(printItemDetail)
            ' Rebuilding the tree adds the new child node and, through NodeClick, redraws the page
            ' with the new detail.
            ReadPrintItem()
        End If
    End Sub

    Private Sub RefreshWindowTitle()
        If Not Me._activePrintItem Is Nothing Then
            ' With an item named A and BlockCount 5, the title becomes "<dialog title> - [A] 5 x
            ' 5".
            Me.Text = _saveDialogTitle & " - [" & Me._activePrintItem.Text & "] " & Me._activePrintItem.BlockCount.ToString & " x " & Me._activePrintItem.BlockCount.ToString
        Else
            Me.Text = _saveDialogTitle
        End If
    End Sub

    ''' <summary>
    ''' A Nothing item hides the picture box. Otherwise the page is cleared, and the wrapper gets
    ''' the block count before InitializeSdoPage lays out the grid. The item then adds its shapes,
    ''' and the view is fitted.
    ''' </summary>
    Private Sub RefreshPage(ByVal pi As Belsara.DocumentObjects.SystemDiaglamPrintItem)
        If pi Is Nothing Then
            sdoPictureBox.Visible = False
        Else
            Dim zoomVal As Double = _sdoPage.Zoom

            sdoPictureBox.Visible = True
            _sdoPage.Selection.Clear()
            _sdoPage.Shapes.Clear()
            _sdoWrapper.BlockCount = pi.BlockCount
            _sdoWrapper.InitializeSdoPage(_sdoPage)
            pi.InitShapes(_sdoPage.Shapes, _sdoPage)
            _sdoPage.ZoomAll()
        End If
    End Sub
    Private Sub popupDeleteMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popupDeleteMenuItem.Click
        If Me._sdoPage.Selection.Count > 0 Then
            For Each target As SdoShape In _sdoPage.Selection
                ' Only shapes tagged with a PrintItemDetail are removed from the model. The page's
                ' Delete below removes every selected shape.
                If target.Tag IsNot Nothing AndAlso TypeOf target.Tag Is PrintItemDetail Then
                    Dim printItemDetail As PrintItemDetail = DirectCast(target.Tag, PrintItemDetail)
                    For Each printItemNode As TreeNode In Me.printItemTreeView.Nodes
                        Dim sdpPrintItem As SystemDiaglamPrintItem = DirectCast(printItemNode.Tag, SystemDiaglamPrintItem)
                        For Each node As TreeNode In printItemNode.Nodes
                            If node.Tag Is printItemDetail Then
                                ' Removing the node during the For Each is followed immediately by
                                ' Exit For, so that enumeration does not continue. Setting
                                ' printItemDetail to Nothing then also ends the outer loop.
                                printItemNode.Nodes.Remove(node)
                                sdpPrintItem.Details.Remove(printItemDetail)
                                printItemDetail = Nothing
                                Exit For
                            End If
                        Next node
                        If printItemDetail Is Nothing Then
                            Exit For
                        End If
                    Next printItemNode
                End If
            Next target
            Me._sdoPage.Delete()
        End If
    End Sub
    Private Sub propertyToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles propertyToolStripButton.Click
        Dim node As TreeNode = Me.printItemTreeView.SelectedNode
        If Not node Is Nothing Then
            If node.Level = 1 Then
                node = node.Parent
            End If
            If TypeOf node.Tag Is SystemDiaglamPrintItem Then
                Dim printItem As SystemDiaglamPrintItem = DirectCast(node.Tag, SystemDiaglamPrintItem)
                Dim dialog As New PrintItemProperty(_root, printItem)
                ' BlockCount is captured before the dialog's values are applied, so the page is
                ' rebuilt directly only when the grid size changes.
                If dialog.ShowDialog(Me) = DialogResult.OK Then
                    Dim old As Integer = printItem.BlockCount
                    dialog.ReflectionInputData(printItem)
                    node.Text = printItem.Text
                    If Not printItem.BlockCount = old Then
                        Me.RefreshPage(printItem)
                    End If
                    ' NodeClick then refreshes the title and the size combo for the edited values.
                    Me.OnPrintItemTreeView_NodeClick(node)
                End If
                dialog.Dispose()
            End If
        End If

    End Sub

    Private Sub printItemTreeView_NodeMouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles printItemTreeView.NodeMouseDoubleClick
        e.Node.Expand()
        ' A double-click opens the same property dialog as the toolbar button.
        Me.propertyToolStripButton.PerformClick()
    End Sub

    Private Sub _sdoWrapper_ZoomChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _sdoWrapper.ZoomChanged
        ' Shows the page zoom rounded to a whole percent, for example 137.6 becomes "138%".
        Me.zoomToolStripComboBox.Text = _sdoPage.Zoom.ToString("0") & "%"
    End Sub
    Private Sub zoomToolStripComboBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles zoomToolStripComboBox.KeyDown
        ' Delete is swallowed here and every typed character is cleared in KeyPress, so the zoom
        ' can only change by picking an entry.
        If e.KeyCode = Keys.Delete Then
            e.Handled = True
        End If
    End Sub

    Private Sub zoomToolStripComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles zoomToolStripComboBox.SelectedIndexChanged
        Dim item As Talvato.SpgGlobalModule.ZoomItem = CType(Me.zoomToolStripComboBox.SelectedItem, Talvato.SpgGlobalModule.ZoomItem)
        ' Guards against the event firing before the constructor has created the page.
        If Not _sdoPage Is Nothing Then
            If item.ZoomAll Then
                _sdoPage.ZoomAll()
            Else
                _sdoPage.SetZoom(item.ZoomValue, New Point(0, 0))
            End If
        End If
    End Sub

    Private Sub zoomToolStripComboBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles zoomToolStripComboBox.KeyPress
        e.KeyChar = ChrW(0)
    End Sub

    Private Sub printItemEditDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Size = _root.AppConfig.GetFormSize(Me)
        Me.Location = _root.AppConfig.GetFormLocation(Me)
        _root.AppConfig.SetFormPosInScreen(Me)
    End Sub

    ''' <summary>
    ''' Refits only when the fit-all entry is selected, so a fixed zoom is kept while resizing.
    ''' </summary>
    Private Sub printItemEditDialog_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Not Me.zoomToolStripComboBox.SelectedItem Is Nothing Then
            If CType(Me.zoomToolStripComboBox.SelectedItem, ZoomItem).ZoomAll Then
                Me._sdoPage.ZoomAll()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The entry's text is converted, for example "12" becomes 12. The block count is written to
    ''' the active item only when it differs. The title and combo are then refreshed, the page is
    ''' rebuilt with the new grid, and the page is redrawn.
    ''' </summary>
    Private Sub sizeToolStripComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sizeToolStripComboBox.SelectedIndexChanged
        If Not Me._activePrintItem Is Nothing AndAlso Not Me.sizeToolStripComboBox.SelectedItem Is Nothing Then

            Dim size As Integer = CInt(Me.sizeToolStripComboBox.SelectedItem)
            If Not size = Me._activePrintItem.BlockCount Then
                Me._activePrintItem.BlockCount = size

                Me.RefreshPrintItemProperty()
                Me.RefreshPage(Me._activePrintItem)
                Me._sdoWrapper.ActivePage.Draw()
            End If
        End If
    End Sub
End Class
End Namespace
