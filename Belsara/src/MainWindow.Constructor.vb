' Sets up the main window: the constructor localizes the form and its menus, restores the saved
' window state, subscribes to the shared document collection and fills the zoom combo box. When
' the screen's working area is short, it moves the tube and renewal list views onto two extra
' docking tab pages. It then refreshes the title, menus, tool buttons and file history, and takes
' two secondary result tabs out of the tab strip while keeping references to them.
' LoadUnitImageList separately fills unitImageList from the image manager and fixed resources,
' then attaches it to the equipment tree view.
Imports Microsoft.VisualBasic

Imports C1.C1Pdf
Imports Talvato.SpgGlobalModule


Imports C1.Win.C1FlexGrid

Imports Belsara.Text


Partial Friend Class MainWindow
    Inherits System.Windows.Forms.Form

    '作業領域の幅が、この値未満の際に縦幅を調整する
    'ウィンドウ初期表示位置
    Protected startWindowState As System.Windows.Forms.FormWindowState = System.Windows.Forms.FormWindowState.Normal
    'Activatedイベントの初期化
    Protected _initializeActivated As Boolean = True
    'コマンドラインでファイル名が指定されていた場合,そのファイルパスを格納します.

    'ツリービュー開閉の閾値
    Private _treeViewRestoreCancel As Boolean = False
    '前回保存されたDXFファイルの場所
    Private _lastDXFSaveFolder As String = ""

    '古いノート用(作業領域の縦幅600未満)
    Private _isLowWorkingAreaHeight As Boolean = False
    '-----------------------------------------------------------------------------------------------------
    Private _lastCurrentY2 As Single = 342  '画面拡張ボタンを押す前のスクロール位置Y
    '-----------------------------------------------------------------------------------------------------

#Region "デザイナから変数名が生成された入れ物(ControlやObjectを書く場所)"

#Region "MainMenu"
#End Region
#Region "MainToolBar"
#End Region


#End Region

#Region "デザイナから変数名が生成されない実体"
#End Region

    ''' <summary>
    ''' Inside this constructor the parameter _root shadows the field of the same name, so
    ''' unqualified _root means the argument until the field is assigned. InitializeComponent must
    ''' run first because every later step touches designer-created controls.
    ''' </summary>
    Public Sub New(ByVal _root As Root, ByVal _commandLineFilePath As String)
        MyBase.New()

        'このメソッドは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        _brandLogoImagePanel.BackgroundImage = Nothing
        ' InitializeWindow applies localized text to the form. The menu strips below are passed to
        ' InitializeControl separately.
        _root.TextManager.InitializeWindow(Me)
        'TextManager.InitializeWindow()を使用しない、本来１つしか無い方で初期化します。
        zoomToolStripLabel.Text = _root.TextManager.GetText(27245)

        _root.TextManager.InitializeControl(mainMenuStrip)
        'ToolStripやContextMenuStrip等を使用している場合は、必ず下記を行いコンテキストメニュー等も初期化してください。
        'Boolean値でメニューの表示・非表示も設定する場合は、ContextMenuStripEnabledプロパティがfalseの時に行います。
        _root.TextManager.InitializeControl(popupEditMenuStrip)
        _root.TextManager.InitializeControl(systemTabContextMenuStrip)

        ' The working area of the screen that holds the form is captured once here and used only
        ' for the low-height layout decision further down.
        Dim _baseWorkingArea As Rectangle = Screen.GetWorkingArea(Me)

        ' Forces Normal now. The saved state is read into startWindowState with Normal as the
        ' fallback, and Minimized is downgraded to Normal so a saved minimized state never carries
        ' over.
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.startWindowState = _root.AppConfig.GetFormWindowState(Me, System.Windows.Forms.FormWindowState.Normal)
        If Me.startWindowState = FormWindowState.Minimized Then
            Me.startWindowState = FormWindowState.Normal
        End If
        Me.Text = Application.ProductName
        Me.Icon = Properties.Resources.ApplicationIcon
        ' Stores the arguments in fields so that methods outside the constructor can reach them.
        Me._root = _root
        Me._commandLineFilePath = _commandLineFilePath

        Me._documents = _root.Documents
        ' Both handlers attach to the collection shared through _root, so changes to documents
        ' made elsewhere reach this window.
        AddHandler Me._documents.ItemAdded, AddressOf Me._documents_ItemAdded
        AddHandler Me._documents.FileAccessHistryChanged, AddressOf Me._documents_FileAccessHistryChanged

        Me._sdoWrapper = New SPGDSSdoWrapper(_root)

        'デバッグで使用するメニュー項目の非表示
        Me.debugMenuItem.Visible = False

        Me.hideUnitToolButton.Visible = False

        '非表示のメニュー項目を設定
        Me.saveDXFDiagramMenuItem.Visible = False
        Me.loadDXFDiagramMenuItem.Visible = False
        Me.viewTubingLengthMenuItem.Visible = False         'キャリッジンチャートで使用するため
        Me.viewJointInformationMenuItem.Visible = False         'キャリッジンチャートで使用するため
        Me.viewToolStripSeparator2.Visible = False

        'ZOOMコンボボックスの初期化
        With Me.zoomToolStripComboBox
            Dim zoomitem As Talvato.SpgGlobalModule.ZoomItem
            ' Counts down from 200 in steps of 25, giving seven entries: 200, 175, 150, 125, 100,
            ' 75 and 50. The 100 entry becomes the initial selection. Two labeled entries with
            ' values -1 and 0 follow as the special whole-view choices.
            For zoomPercent As Double = 200 To 50 Step -25
                zoomitem = New Talvato.SpgGlobalModule.ZoomItem(zoomPercent, "")
                .Items.Add(zoomitem)
                If zoomPercent = 100 Then
                    .SelectedItem = zoomitem
                End If
            Next
            .Items.Add(New Talvato.SpgGlobalModule.ZoomItem(-1, _root.TextManager.GetText(TextResourceKeys.系統全体)))
            .Items.Add(New Talvato.SpgGlobalModule.ZoomItem(0, _root.TextManager.GetText(TextResourceKeys.全体表示)))
        End With

        ' Uses "less than or equal", so a working area exactly equal to _baseWorkingAreaHeight
        ' also takes the low-height layout.
        If _baseWorkingArea.Height <= _baseWorkingAreaHeight Then
            Me._isLowWorkingAreaHeight = True

            '追加するためのパネルを用意    
            Dim tubeC1DockingTab1 As New C1.Win.C1Command.C1DockingTabPage
            'パネルを指定のインデックス位置に挿入
            InformationC1DockingTab.TabPages.Insert(1, tubeC1DockingTab1)
            '挿入したパネルの初期設定
            With tubeC1DockingTab1
                ' Tab pages are inserted at index 1 and then at index 3. The second index is
                ' counted after the first insert has already shifted the later pages.
                .Text = _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Tab, 3)
                .CaptionText = .Text
                .BackColor = Color.White
            End With
            '追加したパネル上にTubeListViewを移動
            With tubeListView
                .Parent = tubeC1DockingTab1
                .Location = New Point(3, 3)
                ' Fills the page minus a margin equal to the 3-pixel offset on each side. For
                ' example, a 400x300 page gives a 394x294 list, and the anchors keep it sized that
                ' way as the page resizes.
                .Size = New Size(tubeC1DockingTab1.Width - .Left * 2, tubeC1DockingTab1.Height - .Top * 2)
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right
            End With
            'TubeListViewと同じ場所にDiamJudge
            DiamJudgePanel.Parent = tubeC1DockingTab1
            'TubeListViewと同じ場所にRenewalListView
            With RenewalListView
                .Parent = tubeC1DockingTab1
                .Location = New Point(3, 3)
                ' Shares the tube list's top-left corner but uses the fixed height
                ' _renewalListHeit instead of filling the page, so the two lists overlap at the
                ' top.
                .Size = New Size(tubeC1DockingTab1.Width - .Left * 2, _renewalListHeit)
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right
            End With

            '追加するためのパネルを用意    
            Dim tubeC1DockingTab2 As New C1.Win.C1Command.C1DockingTabPage
            'パネルを指定のインデックス位置に挿入
            InformationC1DockingTab.TabPages.Insert(3, tubeC1DockingTab2)
            '挿入したパネルの初期設定
            With tubeC1DockingTab2
                .Text = _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Tab, 3)
                .CaptionText = .Text
                .BackColor = Color.White
            End With
            '追加したパネル上にTubeListViewを移動
            With tubeListView2
                .Parent = tubeC1DockingTab2
                .Location = New Point(3, 3)
                .Size = New Size(tubeC1DockingTab2.Width - .Left * 2, tubeC1DockingTab2.Height - .Top * 2)
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right
            End With
            'TubeListViewと同じ場所にDiamJudge
            DiamJudgePanel.Parent = tubeC1DockingTab2
            'TubeListViewと同じ場所にRenewalListView
            With RenewalListView2
                .Parent = tubeC1DockingTab2
                .Location = New Point(3, 3)
                .Size = New Size(tubeC1DockingTab2.Width - .Left * 2, _renewalListHeit)
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right
            End With

        End If

        ' Registers the check icon under the key "icon_check" so other code can look it up by that
        ' key.
        Me.general16x16ImageList.Images.Add("icon_check", Properties.Resources.icon_check)

        InitializeToolButtons()

        ' タイトル、メニュー、ボタン等の表示を初期化します.
        Me.RefreshTitle()
        Me.RefreshMenuItems()
        Me.RefreshToolButtons()
        Me.RefreshEditMenuEnabled()

        Me.RefreshDocumentFileAccessHistrys()

        ' Selects the result tab before the secondary pages are removed, so resultC1TabPage is the
        ' one showing.
        Me.InformationC1DockingTab.SelectedTab = Me.resultC1TabPage
        InformationC1DockingTab.MultiLine = True

        '一旦戻す
        _tempResultC1TabPage2 = resultC1TabPage2
        _tempBranchC1TabPage2 = branchC1TabPage2
        Me.InformationC1DockingTab.TabPages.Remove(resultC1TabPage2)
        Me.InformationC1DockingTab.TabPages.Remove(branchC1TabPage2)

    End Sub

    '' XMLを参照してunitImageListへ画像を登録します
    Protected Sub LoadUnitImageList()
        ' First copies every image from the image manager under its own key, skipping keys already
        ' in the list. After that it adds the fixed toolbox, input and renewal icons by name.
        Dim images As System.Windows.Forms.ImageList.ImageCollection = unitImageList.Images
        Dim key As String
        For Each key In _root.ImageManager.Images.Keys
            ' The ContainsKey check guards only this loop; the fixed Add calls below do not check
            ' for existing keys.
            If Not images.ContainsKey(key) Then
                images.Add(key, _root.ImageManager.GetImage(key))
            End If
        Next

        images.Add("toolbox_outdoorunit_pac", Properties.Resources.toolbox_outdoorunit_pac)
        images.Add("toolbox_outdoorunit_ghp", Properties.Resources.toolbox_outdoorunit_ghp)
        images.Add("toolbox_indoorunit", Properties.Resources.toolbox_indoorunit)
        images.Add("toolbox_branch", Properties.Resources.toolbox_branch)
        images.Add("toolbox_header", Properties.Resources.toolbox_header)
        images.Add("toolbox_controller", Properties.Resources.toolbox_controller)
        images.Add("toolbox_iceunit", Properties.Resources.toolbar_iceunit)

        images.Add("toolbox_svkit", Properties.Resources.toolbox_svkit)
        images.Add("toolbox_csvkit", Properties.Resources.toolbox_csvkit)

        images.Add("toolbox_triple_left", Properties.Resources.toolbox_triple_left)
        images.Add("toolbox_triple_top", Properties.Resources.toolbox_triple_top)
        images.Add("toolbox_triple_right", Properties.Resources.toolbox_triple_right)
        images.Add("toolbox_triple_bottom", Properties.Resources.toolbox_triple_bottom)

        images.Add("toolbox_ballvalve", Properties.Resources.toolbox_ballvalve)
        images.Add("toolbox_rap_valve", Properties.Resources.toolbox_rap_valve)
        images.Add("toolbox_eee_valve", Properties.Resources.toolbox_eee_valve)

        images.Add("toolbox_ic", Properties.Resources.toolbox_ic)
        images.Add("toolbox_mc", Properties.Resources.toolbox_mc)
        images.Add("toolbox_sc", Properties.Resources.toolbox_sc)
        images.Add("toolbox_gw", Properties.Resources.toolbox_gw)
        images.Add("toolbox_ca", Properties.Resources.toolbox_ca)
        images.Add("toolbox_st", Properties.Resources.toolbox_st)

        images.Add("input_tube", Properties.Resources.Input_Tube)
        images.Add("input_controlwire", Properties.Resources.Input_ControlWire)
        images.Add("input_powersupplywire", Properties.Resources.Input_PowerSupplyWire)

        images.Add("toolbox_drawline", Properties.Resources.toolbox_drawline)
        images.Add("toolbox_text", Properties.Resources.toolbox_text)
        images.Add("toolbox_link", Properties.Resources.toolbox_link)
        images.Add("toolbox_reducer", Properties.Resources.toolbox_reducer)
        images.Add("toolbox_oc", Properties.Resources.toolbox_oc)

        images.Add("Renewal_TubeLength", Properties.Resources.Input_Length)
        images.Add("Renewal_TubeDiameter", Properties.Resources.Input_TubeDiameter)
        images.Add("Renewal_BrabchSelect", Properties.Resources.Input_Branch)

        images.Add("toolbox_elb", Properties.Resources.toolbox_elb)

        ' The list is attached only after it has been filled, so tree nodes can resolve all the
        ' keys above.
        equipmentTreeView.ImageList = unitImageList
    End Sub

End Class
