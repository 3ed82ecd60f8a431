' Shows a print preview in which the user can switch between several print documents, the zoom
' level and the page. Callers register documents with AddPrintDocument, which appends each one to
' _printDocuments and to the document combo box at the same position. Selecting an entry resets
' that document and binds its PrintDocument to the preview control. Each registered document
' raises RefreshPageCount, and the handler rebuilds the page combo box. The previous and next
' buttons and the mouse wheel only change combo box indexes, and the combo box
' SelectedIndexChanged handlers then update the preview.
Imports Belsara.PrintObjects

Namespace DialogObjects
''' <summary>
''' 印刷プレビュー表示を行います。
''' </summary>
Friend Class CustomPrintPreviewDialog
    Inherits DialogBase

#Region "    enumの定義"
    ''' <summary>
    ''' Entry for the zoom combo box: ToString supplies the text shown in the list, and Value is a
    ''' percentage, with -1 meaning fit the whole page.
    ''' </summary>
    Private Structure ZoomItem
        Public Text As String
        Public Value As Integer
        Public Sub New(ByVal textArg As String, ByVal valueArg As Integer)
            Text = textArg
            Value = valueArg
        End Sub
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Structure

    ''' <summary>
    ''' The order of these keys sets the order of the zoom list, because the SortedList sorts by
    ''' key: zoom500 (0) comes first and zoomAll comes last. The mouse wheel handler relies on this
    ''' order.
    ''' </summary>
    Private Enum ZoomIndexKeys As Integer
        zoom500
        zoom300
        zoom200
        zoom150
        zoom100
        zoom50
        zoomAll
    End Enum
#End Region
#Region "    メンバー"
    ''' <summary>
    ''' The key is the position at which the document was added (0, 1, 2 and so on), so it equals
    ''' that document's index in printItemToolStripComboBox.
    ''' </summary>
    Private _printDocuments As Collections.Generic.SortedList(Of Integer, PrintDocumentBase) = Nothing
    Private _zoomItems As Collections.Generic.SortedList(Of ZoomIndexKeys, ZoomItem)
#End Region
#Region "    コンストラクタ"
    ''' <summary>
    ''' インスタンスを生成し、初期化を行います。
    ''' </summary>
    Public Sub New(ByVal root As Root)
        MyBase.New(root)
        InitializeComponent()
        InitializeForm()
        _root.TextManager.InitializeWindow(Me)

        '初期化する
        _printDocuments = New Collections.Generic.SortedList(Of Integer, PrintDocumentBase)
        printItemToolStripComboBox.Items.Clear()

        'Zoom項目を作成する
        _zoomItems = New Collections.Generic.SortedList(Of ZoomIndexKeys, ZoomItem)
        Dim item As ZoomItem = New ZoomItem
        Dim value As Integer = 0
        ' Covers the five fixed percentages. zoomAll is added after the loop because its text
        ' comes from the text resources and its value is -1.
        For i As Integer = 0 To CInt(ZoomIndexKeys.zoom50)
            Select Case CType(i, ZoomIndexKeys)
                Case ZoomIndexKeys.zoom500
                    value = 500
                Case ZoomIndexKeys.zoom300
                    value = 300
                Case ZoomIndexKeys.zoom200
                    value = 200
                Case ZoomIndexKeys.zoom150
                    value = 150
                Case ZoomIndexKeys.zoom100
                    value = 100
                Case ZoomIndexKeys.zoom50
                    value = 50
            End Select
            ' For example, zoom150 gives the text "150%" and the Value 150.
            item = New ZoomItem(value & "%", value)
            _zoomItems.Add(CType(i, ZoomIndexKeys), item)
        Next
        ' The -1 value is the marker that zoomToolStripComboBox_SelectedIndexChanged turns into
        ' AutoZoom.
        item = New ZoomItem(_root.TextManager.GetText(TextResourceKeys.画面_印刷プレビュー, TestResourceOffsetKeys.ComboBox), -1)
        _zoomItems.Add(ZoomIndexKeys.zoomAll, item)

        'コンボボックスに項目を追加する
        zoomToolStripComboBox.Items.Clear()
        For Each item In _zoomItems.Values
            zoomToolStripComboBox.Items.Add(item)
        Next
        ' Selecting the fit entry raises SelectedIndexChanged, so the preview opens with AutoZoom
        ' switched on.
        zoomToolStripComboBox.SelectedItem = _zoomItems(ZoomIndexKeys.zoomAll)

        root.SetHelpTopic(Me, HelpTopicIDs.印刷_印刷プレビュー)

    End Sub
#End Region
#Region "    イベントハンドラー"
    ''' <summary>
    ''' Replaces the page combo box with a new instance instead of clearing it. The handler is
    ''' detached from the old box before it is disposed, and the new box is inserted just before
    ''' previousToolStripButton so it keeps its place on the toolbar.
    ''' </summary>
    Private Sub On_PrintDocumentPageRefresh(ByVal pageCount As Integer)
		RemoveHandler pageToolStripComboBox.SelectedIndexChanged, AddressOf pageToolStripComboBox_SelectedIndexChanged
		ToolStrip1.Items.Remove(pageToolStripComboBox)
		pageToolStripComboBox.Dispose()
		pageToolStripComboBox = Nothing
		pageToolStripComboBox = New ToolStripComboBox
		pageToolStripComboBox.Width = 75
		pageToolStripComboBox.FlatStyle = FlatStyle.Standard
		pageToolStripComboBox.DropDownStyle = ComboBoxStyle.DropDownList
		AddHandler pageToolStripComboBox.SelectedIndexChanged, AddressOf pageToolStripComboBox_SelectedIndexChanged
		ToolStrip1.Items.Insert(ToolStrip1.Items.IndexOf(previousToolStripButton), pageToolStripComboBox)

		' The text shows 1-based page numbers while the index is 0-based. With 3 pages the list is
		' "1","2","3" and index 0 means StartPage 0. With 0 pages the list stays empty and
		' SelectedIndex is -1, so RefreshPageButtonState disables both buttons.
		If pageCount > 0 Then
			For i As Integer = 1 To pageCount
				pageToolStripComboBox.Items.Add(i.ToString)
			Next
			pageToolStripComboBox.SelectedIndex = 0
		End If
		RefreshPageButtonState()
	End Sub
#End Region

#Region "    メソッド"
	''' <summary>
	''' 印刷ドキュメントを追加します。
	''' </summary>
	''' <param name="printDocument">追加する印刷ドキュメント</param>
	Public Sub AddPrintDocument(ByVal printDocument As PrintObjects.PrintDocumentBase)
		' Using Count as the key gives keys 0, 1, 2 in order of addition, which matches the combo
		' box index of the entry added on the next line.
		Me._printDocuments.Add(_printDocuments.Count, printDocument)
		' From now on, whenever this document reports its page count, this dialog rebuilds its
		' page list.
		AddHandler printDocument.RefreshPageCount, AddressOf On_PrintDocumentPageRefresh
		printItemToolStripComboBox.Items.Add(printDocument.ToString)
	End Sub

#End Region

#Region "    プロパティ"
    ''' <summary>
    ''' 印刷対象のPrintDocumentBaseの一覧を表すSortedListを取得します。
    ''' </summary>
    Public ReadOnly Property PrintDocuments() As Collections.Generic.SortedList(Of Integer, PrintDocumentBase)
        Get
            ' Returns the dialog's own list, so a caller that changes it changes what the document
            ' combo box looks up.
            Return _printDocuments
        End Get
    End Property

    ''' <summary>
    ''' 印刷対象のPrintDocumentBaseを格納します。
    ''' </summary>
	Public Property PrintDocument() As System.Drawing.Printing.PrintDocument
		Get
			' Passes straight through to the preview control's Document.
			Return Me.printPreview.Document
		End Get
		Set(ByVal value As System.Drawing.Printing.PrintDocument)
			Me.printPreview.Document = value
		End Set
	End Property

#End Region

#Region "   イベントハンドラー"
	Private Sub printItemToolStripComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles printItemToolStripComboBox.SelectedIndexChanged
        Dim obj As Object = Me.printItemToolStripComboBox.SelectedItem
		Dim doc As PrintDocumentBase = Nothing
		' A SelectedIndex of -1, or an index with no registered document, leaves doc as Nothing,
		' and the preview is then cleared.
		If Me._printDocuments.ContainsKey(printItemToolStripComboBox.SelectedIndex) Then
			doc = Me._printDocuments(printItemToolStripComboBox.SelectedIndex)
		Else
			doc = Nothing
		End If

		' Removes the previous document's page entries before the newly selected document is
		' bound.
		pageToolStripComboBox.Items.Clear()

		If doc Is Nothing = False Then
            ' Reset is called through each concrete type, so the Reset member visible on that type
            ' is the one used. Any other type falls through to PrintDocumentBase.Reset.
            If TypeOf doc Is PrintSystemDiagram Then
                CType(doc, PrintSystemDiagram).Reset()
            ElseIf TypeOf doc Is PrintCalculationTable Then
                CType(doc, PrintCalculationTable).Reset()
            ElseIf TypeOf doc Is PrintControllerTable Then
                CType(doc, PrintControllerTable).Reset()
            ElseIf TypeOf doc Is PrintTotalTable Then
                CType(doc, PrintTotalTable).Reset()
            ElseIf TypeOf doc Is PrintTotalTableDetails Then
                CType(doc, PrintTotalTableDetails).Reset()
            ElseIf TypeOf doc Is PrintEquipmentList Then
                CType(doc, PrintEquipmentList).Reset()
            Else
                doc.Reset()
            End If
            ' The page count is reset after Reset and before the document is handed to the
            ' preview.
            doc.ResetPageCount()

            Me.printPreview.Document = doc.PrintDocument
        Else
            Me.printPreview.Document = Nothing
        End If

        ' Makes the preview control generate its pages again for the new document.
        Me.printPreview.InvalidatePreview()

        RefreshPageButtonState()

    End Sub

	Private Sub zoomToolStripComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles zoomToolStripComboBox.SelectedIndexChanged
		If zoomToolStripComboBox.SelectedItem Is Nothing = False Then
			Dim item As ZoomItem = CType(zoomToolStripComboBox.SelectedItem, ZoomItem)
			' -1 comes only from the zoomAll entry.
			If item.Value = -1 Then
				'All表示
				Me.printPreview.AutoZoom = True
            Else
				Me.printPreview.AutoZoom = False
                ' VB's / returns a Double, so 150 gives a Zoom of 1.5 and 50 gives 0.5.
                printPreview.Zoom = item.Value / 100
            End If
		End If
	End Sub

	Private Sub closeToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closeToolStripButton.Click
		Me.Close()
	End Sub

    Private Sub CustomPrintPreviewDialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Saves the form bounds on every close, whatever the border style.
        _root.AppConfig.SetFormBounds(Me)
    End Sub
    Private Sub pageToolStripComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pageToolStripComboBox.SelectedIndexChanged
        ' The 0-based combo index is used directly as the preview's 0-based start page.
        printPreview.StartPage = pageToolStripComboBox.SelectedIndex
        RefreshPageButtonState()
    End Sub

    Private Sub RefreshPageButtonState()
        ' Index 0 disables previous, and the last index disables next. With 3 pages at index 2,
        ' next is disabled.
        previousToolStripButton.Enabled = pageToolStripComboBox.SelectedIndex > 0
        nextToolStripButton.Enabled = pageToolStripComboBox.SelectedIndex < pageToolStripComboBox.Items.Count - 1
    End Sub

    Private Sub previousToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles previousToolStripButton.Click
        If pageToolStripComboBox.SelectedIndex > 0 Then
            ' Changing SelectedIndex raises SelectedIndexChanged, which moves the preview and
            ' refreshes both buttons.
            pageToolStripComboBox.SelectedIndex -= 1
        End If
    End Sub

    Private Sub nextToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nextToolStripButton.Click
        If pageToolStripComboBox.SelectedIndex < pageToolStripComboBox.Items.Count - 1 Then
            pageToolStripComboBox.SelectedIndex += 1
        End If
    End Sub

    Private Sub CustomPrintPreviewDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Restores the saved size and location, then keeps the form within the screen.
        Me.Size = _root.AppConfig.GetFormSize(Me)
        Me.Location = _root.AppConfig.GetFormLocation(Me)
        _root.AppConfig.SetFormPosInScreen(Me)
    End Sub

    Private Sub printItemToolStripComboBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles printItemToolStripComboBox.Click

    End Sub

    Private Sub printPreview_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles printPreview.MouseEnter
        ' Takes focus when the pointer enters so that mouse wheel events reach the preview
        ' control.
        printPreview.Focus()
    End Sub

    Private Sub printPreview_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles printPreview.MouseWheel
        'Delta>0の場合は上、Delta<0の場合は下
        If e.Delta > 0 Then
            ' Wheel up moves toward index 0, which is the larger zoom. For example, 100% (index 4)
            ' becomes 150% (index 3).
            If zoomToolStripComboBox.SelectedIndex > 0 Then
                zoomToolStripComboBox.SelectedIndex -= 1
            End If
        ElseIf e.Delta < 0 Then
            ' Wheel down moves toward the last entry, the fit-whole-page entry, and stops there.
            If zoomToolStripComboBox.SelectedIndex < zoomToolStripComboBox.Items.Count - 1 Then
                zoomToolStripComboBox.SelectedIndex += 1
            End If
        End If
    End Sub

#End Region


End Class
End Namespace
