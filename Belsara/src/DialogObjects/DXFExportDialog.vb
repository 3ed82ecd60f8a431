' Lets the user pick, for each tubing system of the active document, which of three input modes to
' export, then writes one DXF file per checked pair into the chosen folder. The constructor
' restores the saved size and position, fills the tree and pre-fills the folder. Tree checks drive
' the export button through SetExportButtonEnabled. PerformDXFExport builds an off-screen page for
' each pair, swaps placeholder image shapes for shapes loaded from XML files, scales the page and
' appends it to a fresh copy of a DXF template. Closing the form stores its bounds back to the app
' config.
Imports Talvato.SpgGlobalModule
Imports Belsara.DrawingObjects


Namespace DialogObjects
''' <summary>
''' DXFエクスポートダイアログクラス
''' </summary>
''' <remarks></remarks>
Partial Friend Class DXFExportDialog
    Inherits DialogBase

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="root"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal root As Root)
        MyBase.New(root)

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '初期化処理
        InitializeForm()
        _root.TextManager.InitializeWindow(Me)

        ' Manual is needed so that the Location assigned below is honoured; the other
        ' StartPosition values let the form pick its own position when shown.
        Me.StartPosition = FormStartPosition.Manual

        'サイズ及び位置はUIコンフィグ管理に依存する
        Me.Size = _root.AppConfig.GetFormSize(Me)
        Me.Location = _root.AppConfig.GetFormLocation(Me)
        _root.AppConfig.SetFormPosInScreen(Me)

        ' Puts the spin box 6 pixels past the label's right edge, e.g. label Left 10 and Width 50
        ' gives Left 66.
        scaleUpDown.Left = scaleLabel.Left + scaleLabel.Width + 6

        'エクスポート項目の設定
        ReadExportItems()

        ' Runs after the tree is filled; new TreeNodes start unchecked, so the export button
        ' starts disabled.
        Me.SetExportButtonEnabled()

        exportFolderTextBox.Text = _root.AppConfig.DXFExportFolderPath

        'ヘルプトピック（テーマ）の設定
        root.SetHelpTopic(Me, HelpTopicIDs.エクスポート_DXF)
    End Sub
#End Region

#Region "リソースへの直接アクセス無し"
    ''' <summary>
    ''' 系統ごとのエクスポート項目をツリーに読み込む
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReadExportItems()
        Dim nodeObjs As TreeNode = Nothing
        Dim node As TreeNode = Nothing

        nodeObjs = Nothing
        node = Nothing

        '各系統別
        With exportItemTreeView
            ' Each system becomes a top-level node whose Tag holds the TubingSystem object;
            ' PerformDXFExport casts it back, and AfterCheck uses the Tag type to tell parent
            ' nodes from mode nodes.
            For Each item As DocumentObjects.TubingSystem In _root.ActiveDocument.TubingSystems
                nodeObjs = .Nodes.Add(item.Key.ToString, item.Text)
                nodeObjs.Tag = item

                ' Mode nodes are keyed by the enum's integer value and carry the enum in Tag,
                ' which PerformDXFExport reads back with DirectCast.
                node = nodeObjs.Nodes.Add(CInt(InputModeTypes.冷媒配管).ToString, _root.TextManager.GetText(TextResourceKeys.画面_入力モード, InputModeTypes.冷媒配管))
                node.Tag = InputModeTypes.冷媒配管

                node = nodeObjs.Nodes.Add(CInt(InputModeTypes.操作配線).ToString, _root.TextManager.GetText(TextResourceKeys.画面_入力モード, InputModeTypes.操作配線))
                node.Tag = InputModeTypes.操作配線

                node = nodeObjs.Nodes.Add(CInt(InputModeTypes.電源配線).ToString, _root.TextManager.GetText(TextResourceKeys.画面_入力モード, InputModeTypes.電源配線))
                node.Tag = InputModeTypes.電源配線

                nodeObjs.Expand()

            Next item
        End With
    End Sub
#End Region

#Region "イベントプロシージャ"
    ''' <summary>
    ''' 閉じるボタン処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub closeButton_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles closeButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The success message appears only when PerformDXFExport returns True; its failure paths show
    ''' their own messages.
    ''' </summary>
    Private Sub exportButton_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles exportButton.Click
        If PerformDXFExport() Then
            MessageBox.Show("DXFエクスポートが正常に終了しました。",
                                    Application.ProductName,
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Returns False when the template is missing or when any exception stops the run, and True
    ''' otherwise, even when no file was written; each checked mode node yields one DXF file.
    ''' </summary>
    Private Function PerformDXFExport() As Boolean
        Dim staticTemplatePath As String
        Dim dxfStream As DirectDXFStream = Nothing
        Dim pageDxf As DirectDXFforPage = Nothing
        Dim printItems As DocumentObjects.SystemDiaglamPrintItems
        Dim culture As Globalization.CultureInfo
        Dim ret As Boolean = False
        Dim scaleValue As Double = 1
        Dim sdo As PrintObjects.PrintingSdoWrapper = Nothing
        Dim usedNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        ' The template lives under BaseDirectory\MasterData and is reloaded from disk for every
        ' file written.
        staticTemplatePath = System.IO.Path.Combine(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MasterData"), "ACLT2000.dxf")
        '枠の存在チェック
        If System.IO.File.Exists(staticTemplatePath) = False Then
            MessageBox.Show("DXF Template File Not found." + ControlChars.CrLf + staticTemplatePath, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return ret
        End If

        ' Gets one new print item per exported pair, each holding a single detail at the origin.
        printItems = New DocumentObjects.SystemDiaglamPrintItems(_root.ActiveDocument)

        Try
            scaleValue = System.Convert.ToDouble(Me.scaleUpDown.Value)
            ' The ja-JP culture with user overrides off is passed to each shape's LoadXml, so XML
            ' values are read with fixed settings rather than the user's.
            culture = New Globalization.CultureInfo("ja-JP", False)

            For Each tvNodeTs As TreeNode In Me.exportItemTreeView.Nodes
                If 0 < tvNodeTs.Nodes.Count Then
                    For Each tvNodeInputMode As TreeNode In tvNodeTs.Nodes
                        If tvNodeInputMode.Checked Then
                            Dim ts As DocumentObjects.TubingSystem = DirectCast(tvNodeTs.Tag, DocumentObjects.TubingSystem)
                            Dim mode As InputModeTypes = DirectCast(tvNodeInputMode.Tag, InputModeTypes)

                            Dim printItem As DocumentObjects.SystemDiaglamPrintItem = printItems.Add
                            printItem.Details.Add(New DocumentObjects.PrintItemDetail(ts, mode, New DrawingObjects.SdoPoint(0, 0)))

                            ' The panel is only the page's owner container and is never shown; its
                            ' 640x480 size is what the page sees.
                            Dim ownerPanel As New Panel
                            ownerPanel.Size = New Size(640, 480)

                            sdo = New PrintObjects.PrintingSdoWrapper(_root, printItem)

                            ' Order matters here: the page is added, given its owner, initialized
                            ' and activated before its layers are changed and its shapes are
                            ' built.
                            Dim newPage As DrawingObjects.SdoPage = sdo.Pages.Add
                            newPage.OwnerContainer = ownerPanel
                            sdo.InitializeSdoPage(newPage)
                            newPage.Activate()

                            '仮想レイヤを隠す
                            newPage.Layers.Item(DrawingObjects.SdoLayers.GeneralKey).Visible = False

                            '全レイヤのタグを表示OFF
                            For Each sdoLayer As DrawingObjects.SdoLayer In newPage.Layers
                                sdoLayer.FunctionPointsVisible = False
                            Next sdoLayer

                            ' Fills the page with this pair's shapes, including any placeholder
                            ' image shapes handled below.
                            printItem.InitShapes(newPage.Shapes, newPage)

                            ' True when the system has any kit of the built-in type; it shifts
                            ' placeholders tagged "cleanless_pipingkit" down by 13 in Y.
                            Dim hasCleanlessPipingKits As Boolean = False
                            '洗浄レス配管
                            For Each c As DocumentObjects.CleanlessPipingKit In ts.CleanlessPipingKits
                                If c.ObjectType = ObjectTypeKeys.内蔵式洗浄レス配管キット Then
                                    hasCleanlessPipingKits = True
                                    Exit For
                                End If
                            Next
                            'エクスポートしたいアイテムが存在しなくなるまで行う
                            Dim notFound As Boolean = False
                            ' Removing a shape mid-enumeration would break the enumerator, so each
                            ' pass handles one placeholder, removes it and restarts; a pass with
                            ' no ShapeType 61 shape leaves notFound False and ends the loop.
                            Do
                                notFound = False
                                Using enm As IEnumerator(Of DrawingObjects.SdoShape) = newPage.Shapes.GetEnumerator
                                    While enm.MoveNext = True
                                        Dim itemshape As DrawingObjects.SdoShape = enm.Current
                                        ' Shapes whose ShapeType is 61 are cast to SdoImageShape
                                        ' and handled as placeholders; those without an image Tag
                                        ' are only removed.
                                        If 61 = itemshape.ShapeType Then
                                            'その位置にプレースホルダがある
                                            Dim imageshape As SdoImageShape = DirectCast(itemshape, SdoImageShape)
                                            If imageshape.Image.Tag IsNot Nothing Then
                                                Dim x As Double = itemshape.Pin.X
                                                Dim y As Double = itemshape.Pin.Y
                                                If hasCleanlessPipingKits Then
                                                    If "cleanless_pipingkit" = imageshape.Image.Tag.ToString Then
                                                        ' A placeholder pinned at (100, 50) gets its loaded
                                                        ' shapes offset by (100, 63).
                                                        y += 13.0
                                                    End If
                                                End If
                                                '一旦エクスポートアイテムを読み込み、プレースホルダの位置にオフセットしながらスケール変更処理
                                                Dim exportFileName As String = System.IO.Path.Combine(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ExportDatas"), imageshape.Image.Tag.ToString + ".xml")
                                                If System.IO.File.Exists(exportFileName) = True Then
                                                    Dim loadXml As Xml.XmlDocument = Utilitys.XmlTools.LoadXml(exportFileName)
                                                    If loadXml IsNot Nothing Then
                                                        ' Only children of root-level "Items" elements
                                                        ' become shapes; comments and text nodes are skipped
                                                        ' by the TypeOf check.
                                                        For Each element As Xml.XmlNode In loadXml.DocumentElement.ChildNodes
                                                            If "Items" = element.Name Then
                                                                For Each itemElement As Xml.XmlNode In element.ChildNodes
                                                                    If Not TypeOf itemElement Is Xml.XmlElement Then Continue For
                                                                    ' The integer ShapeType in each element picks the
                                                                    ' shape class that Shapes.Add creates before LoadXml
                                                                    ' fills it.
                                                                    Dim ty As DrawingObjects.SdoShapeTypes = Utilitys.ConvertValue.ToInt(Utilitys.XmlTools.GetValue(itemElement, "ShapeType"))
                                                                    Dim changedShape As DrawingObjects.SdoShape
                                                                    changedShape = newPage.Shapes.Add(ty)
                                                                    changedShape.LoadXml(itemElement, culture)

                                                                    ' Loaded shapes take the placeholder's layer, so
                                                                    ' that layer's visibility settings apply to them.
                                                                    changedShape.LayerKey = imageshape.LayerKey

                                                                    '色と太さの設定
                                                                    changedShape.LineColor = Color.Black
                                                                    ' Set after LoadXml, so these override any colour
                                                                    ' and width stored in the XML.
                                                                    changedShape.LineWidth = 10

                                                                    ' The shape is then shifted by the placeholder's
                                                                    ' pin, so coordinates in the XML are relative to the
                                                                    ' placeholder.
                                                                    changedShape.Refresh()
                                                                    '配置 / 読み込みしたアイテム（ changedShape ）をプレースホルダの位置に移動
                                                                    changedShape.MoveOffset(x, y)

                                                                    '更新
                                                                    changedShape.Refresh()
                                                                Next
                                                            End If
                                                        Next
                                                    End If
                                                Else
                                                    ' A missing file only warns; the placeholder is
                                                    ' still removed and the export carries on.
                                                    MessageBox.Show(exportFileName + Environment.NewLine + "Not Found.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                                End If
                                            End If
                                            'プレースホルダを削除
                                            newPage.Shapes.Remove(itemshape)
                                            ' True here means a placeholder was handled, which
                                            ' makes the Do loop scan the page again.
                                            notFound = True
                                            Exit While
                                        End If
                                    End While
                                End Using
                            Loop Until (notFound = False)

                            '割り込んだ要素が入ったのでもう一度全体に対してスケール変更処理
                            '親Shapeが存在しない場合のみスケールを変更
                            For Each itemShape As DrawingObjects.SdoShape In newPage.Shapes
                                ' Only shapes with ParentShapeKey -1 are scaled, about the origin,
                                ' by the same factor in X and Y; this includes the shapes inserted
                                ' above.
                                If -1 = itemShape.ParentShapeKey Then
                                    itemShape.ChangeScale(New SdoPoint(0, 0), scaleValue, scaleValue)
                                    itemShape.Refresh()
                                End If
                            Next

                            ' Each file gets its own stream loaded from the template, so the
                            ' output of one pair never carries into the next.
                            dxfStream = New DrawingObjects.DirectDXFStream
                            dxfStream.LoadFile(staticTemplatePath)
                            pageDxf = New DirectDXFforPage(newPage)
                            Dim exportName As String = Me.GetExportFileName(ts, mode)
                            ' Names are compared case-insensitively; a second "S-A-M.dxf" from two
                            ' systems with the same text becomes "S-A-M-<system key>.dxf".
                            If usedNames.Contains(exportName) Then exportName = Utilitys.TextTools.GetValidateFileName(System.IO.Path.GetFileNameWithoutExtension(exportName) + "-" + ts.Key.ToString + ".dxf")
                            usedNames.Add(exportName)
                            Dim exportfile As String = System.IO.Path.Combine(Me.exportFolderTextBox.Text, exportName)
                            pageDxf.Append(dxfStream, exportfile)
                            dxfStream.SaveFile(exportfile)
                            ' Cleared after disposal so that the Finally block only disposes a
                            ' stream left open by an exception.
                            dxfStream.Dispose()
                            dxfStream = Nothing
                        End If
                    Next
                End If
            Next
            ret = True
        Catch ex As Exception
            ' Any exception stops the remaining exports; files already saved stay on disk and the
            ' function returns False.
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            If dxfStream IsNot Nothing Then dxfStream.Dispose()
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Builds "&lt;subject name&gt;-&lt;system text&gt;-&lt;mode text&gt;.dxf" and passes it
    ''' through GetValidateFileName before returning it.
    ''' </summary>
    Private Function GetExportFileName(ByVal ts As DocumentObjects.TubingSystem, ByVal mode As InputModeTypes) As String
        Dim fileName As String = ""

        fileName = Utilitys.TextTools.GetValidateFileName(_root.ActiveDocument.Properties.SubjectName + "-" + ts.Text + "-" + _root.TextManager.GetText(TextResourceKeys.画面_入力モード, mode) + ".dxf")
        Return fileName
    End Function

    ''' <summary>
    ''' Stores the form's bounds, which the constructor reads back through GetFormSize and
    ''' GetFormLocation.
    ''' </summary>
    Private Sub DXFExportDialog_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        '終了処理
        _root.AppConfig.SetFormBounds(Me)
    End Sub

    Private Sub DXFExportDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
    End Sub

    ''' <summary>
    ''' Checking a system node sets all of its mode nodes to the same state; each assignment raises
    ''' AfterCheck again, but a mode node's Tag is not a TubingSystem, so the cascade goes one level
    ''' deep.
    ''' </summary>
    Private Sub exportItemTreeView_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles exportItemTreeView.AfterCheck
        'チェックされたアイテムに課する操作と状態変化
        If TypeOf e.Node.Tag Is DocumentObjects.TubingSystem Then
            For Each cNode As TreeNode In e.Node.Nodes
                cNode.Checked = e.Node.Checked
            Next
        End If

        ' Re-evaluated after every check change, including those raised by the cascade above.
        Me.SetExportButtonEnabled()
    End Sub

#End Region

    ''' <summary>
    ''' The browser opens at the current folder text; cancelling leaves the text unchanged.
    ''' </summary>
    Private Sub exportLocationRefButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles exportLocationRefButton.Click
        Dim dlg As New FolderBrowserDialog()
        dlg.SelectedPath = Me.exportFolderTextBox.Text
        dlg.Description = "フォルダを選択してください。"
        If DialogResult.OK = dlg.ShowDialog Then
            Me.exportFolderTextBox.Text = dlg.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Enables export only when at least one mode node is checked; checked system nodes are not
    ''' counted themselves, and the loops stop at the first checked mode node found.
    ''' </summary>
    Private Sub SetExportButtonEnabled()
        Dim e As Boolean = False

        For Each tvNodeTs As TreeNode In Me.exportItemTreeView.Nodes
            For Each tvNodeInputMode As TreeNode In tvNodeTs.Nodes
                If tvNodeInputMode.Checked Then
                    e = True
                    Exit For
                End If
            Next
            If e Then Exit For
        Next

        Me.exportButton.Enabled = e
    End Sub

End Class
End Namespace
