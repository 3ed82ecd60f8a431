' Lets the user reposition the automatically generated comment texts for outdoor and indoor units
' by moving sample texts on a preview canvas. The constructor builds a one-page canvas that holds
' a sample image of the first fixed outdoor unit and the first fixed indoor unit. Around them it
' places text shapes at stored offsets, and each text is tagged with its offset key. The radio
' buttons switch which unit's layers are visible. OK runs WriteSettings, which turns every tagged
' shape's position back into an offset from the base point (100, 100); Cancel closes without
' writing. Form size and position are restored on load and saved on close.
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects
Imports Talvato.SpgGlobalModule

Namespace DialogObjects
Friend Class CommentSettingsDialog
	Inherits DialogBase

	''' <summary>
	''' The canvas is built after the window texts are initialized and before the radio button is
	''' checked. If checking it changes its value, CheckedChanged fires, and that handler
	''' dereferences _sdoPage, so the page must already exist.
	''' </summary>
	Public Sub New(ByVal root As Root)
		MyBase.New(root)

		InitializeComponent()
		InitializeForm()

		root.TextManager.InitializeWindow(Me)

		InitializeSdoCanvas()

		outdoorUnitRadioButton.Checked = True
	End Sub

    ''' <summary>
    ''' Owns the drawing pages, and _sdoPage is the only page it is given.
    ''' </summary>
    Private _sdoWrapper As CommentSettingsSdoWrapper = Nothing
    Private WithEvents _sdoPage As SdoPage = Nothing

	Private Sub InitializeSdoCanvas()
        _sdoWrapper = New CommentSettingsSdoWrapper(_root)

		' One block and one page bound to unitPictureBox. The page is activated, sized to the draw
		' area, zoomed to fit and drawn before any layer or shape is touched.
		_sdoWrapper.BlockCount = 1
        _sdoPage = _sdoWrapper.AddSdoPage(unitPictureBox)
		_sdoWrapper.Pages.ItemAt(0).Activate()
        _sdoWrapper.RefreshDrawArea(_sdoPage)
        _sdoPage.ZoomAll()
        _sdoPage.Draw()

		' The outline layers holding the unit images are disabled. The comment, symbol-angle,
		' region-name and pump-name layers are enabled and point-searchable.
		_sdoPage.Layers(LayerConstants.LayerKeys.Disabled_OutdoorUnit_OutlineLayerKey).Enabled = False
		_sdoPage.Layers(LayerConstants.LayerKeys.Enabled_OutdoorUnit_CommentLayerKey).Enabled = True
		_sdoPage.Layers(LayerConstants.LayerKeys.Enabled_OutdoorUnit_CommentLayerKey).PointSearch = True

		_sdoPage.Layers(LayerConstants.LayerKeys.Disabled_IndoorUnit_OutlineLayerKey).Enabled = False
		_sdoPage.Layers(LayerConstants.LayerKeys.Enabled_IndoorUnit_CommentLayerKey).Enabled = True
		_sdoPage.Layers(LayerConstants.LayerKeys.Enabled_IndoorUnit_CommentLayerKey).PointSearch = True

		_sdoPage.Layers(LayerConstants.LayerKeys.Enabled_SymbolAngleCorrect_Layer).Enabled = True
		_sdoPage.Layers(LayerConstants.LayerKeys.Enabled_SymbolAngleCorrect_Layer).PointSearch = True

		_sdoPage.Layers(LayerConstants.LayerKeys.Enabled_RegionName_Layer).Enabled = True
		_sdoPage.Layers(LayerConstants.LayerKeys.Enabled_RegionName_Layer).PointSearch = True

		_sdoPage.Layers(LayerConstants.LayerKeys.Enabled_PumpName_Layer).Enabled = True
		_sdoPage.Layers(LayerConstants.LayerKeys.Enabled_PumpName_Layer).PointSearch = True

		' Prefix stripped from model names before display, so the sample shows the name without
		' it.
		Dim modelPrefix As String = "CS-"

		Dim ou As FixedOutdoorUnit = FixedDatas.OutdoorUnits.ItemAt(0)
		' The image is added at (100, 100), the same base point every offset below is added to and
		' WriteSettings subtracts from.
		Dim imageShape As SdoImageShape = _sdoPage.Shapes.AddImage(New SdoPoint(100, 100), _root.ImageManager.GetImage(ou.ImageKey), -1)
        _sdoWrapper.RefreshImageShapeImage(imageShape, FixedDatas.OutdoorUnits.ItemAt(0).ImageKey)
		imageShape.LayerKey = LayerConstants.LayerKeys.Disabled_OutdoorUnit_OutlineLayerKey
		imageShape.PinType = SdoShapePinTypes.CenterMiddle
		imageShape.Refresh()

		' Only the model name is anchored at the image's pin plus its offset; the other texts use
		' the fixed base point.
		Dim modelNamePoint As SdoPoint = New SdoPoint(imageShape.Pin.X, imageShape.Pin.Y)
		Dim modelNameOffset As SdoPoint = _root.AppConfig(AppConfig.TextOffsetKeys.OutdoorUnit_ModelName)
		modelNamePoint.X = modelNamePoint.X + modelNameOffset.X
		modelNamePoint.Y = modelNamePoint.Y + modelNameOffset.Y
		Dim str As String = Chr(40) & Chr(49) & Chr(41) & vbCrLf   '"(1)"+vbcrlf
		' "CS-ABC" gives "(1)", a line break, then "ABC". Text that is exactly "CS-" fails the
		' length test and is shown whole.
		If ou.Text.Length > modelPrefix.Length AndAlso ou.Text.StartsWith(modelPrefix) Then
			str = str & ou.Text.Substring(modelPrefix.Length)
		Else
			str = str & ou.Text
		End If
		Dim textShape As SdoTextShape = _sdoPage.Shapes.AddText(modelNamePoint.X, modelNamePoint.Y, str, LayerConstants.LayerKeys.Enabled_OutdoorUnit_CommentLayerKey)
		' Only the model name gets a LeftBottom pin; the other texts keep the default pin type.
		textShape.PinType = SdoShapePinTypes.LeftBottom
		textShape.TextFontName = SpgDrawingConfig.InformationFontName
		textShape.TextFontHeight = 18
		textShape.Refresh()
		' The tag marks this shape as a movable setting and names the offset key it writes back
		' to.
		textShape.Tag = AppConfig.TextOffsetKeys.OutdoorUnit_ModelName

		Dim codeTextOffset As SdoPoint = _root.AppConfig(AppConfig.TextOffsetKeys.OutdoorUnit_DrawingNumber)
		Dim codeTextPoint As New SdoPoint(100, 100)
		codeTextPoint.X = codeTextPoint.X + codeTextOffset.X
		codeTextPoint.Y = codeTextPoint.Y + codeTextOffset.Y
		' Placeholder labels come from one resource entry by index: 1 for the drawing number, 2
		' for the comment and 0 for the room name.
		str = _root.TextManager.GetText(TextResourceKeys.画面_コメント自動生成位置の設定, TestResourceOffsetKeys.Label, 1)
		textShape = _sdoPage.Shapes.AddText(codeTextPoint.X, codeTextPoint.Y, str, LayerConstants.LayerKeys.Enabled_OutdoorUnit_CommentLayerKey)
		textShape.TextFontName = SpgDrawingConfig.InformationFontName
		textShape.TextFontHeight = 18
		textShape.Refresh()
		textShape.Tag = AppConfig.TextOffsetKeys.OutdoorUnit_DrawingNumber

		Dim memoTextOffset As SdoPoint = _root.AppConfig(AppConfig.TextOffsetKeys.OutdoorUnit_Comment)
		Dim memoTextPoint As New SdoPoint(100, 100)
		memoTextPoint.X = memoTextPoint.X + memoTextOffset.X
		memoTextPoint.Y = memoTextPoint.Y + memoTextOffset.Y
		str = _root.TextManager.GetText(TextResourceKeys.画面_コメント自動生成位置の設定, TestResourceOffsetKeys.Label, 2)
		textShape = _sdoPage.Shapes.AddText(memoTextPoint.X, memoTextPoint.Y, str, LayerConstants.LayerKeys.Enabled_OutdoorUnit_CommentLayerKey)
		textShape.TextFontName = SpgDrawingConfig.InformationFontName
		textShape.TextFontHeight = 18
		textShape.Refresh()
		textShape.Tag = AppConfig.TextOffsetKeys.OutdoorUnit_Comment


		Dim iu As FixedIndoorUnit = FixedDatas.IndoorUnits.ItemAt(0)
		imageShape = _sdoPage.Shapes.AddImage(New SdoPoint(100, 100), _root.ImageManager.GetImage(iu.ImageKey), -1)
        _sdoWrapper.RefreshImageShapeImage(imageShape, FixedDatas.IndoorUnits.ItemAt(0).ImageKey)
		imageShape.LayerKey = LayerConstants.LayerKeys.Disabled_IndoorUnit_OutlineLayerKey
		imageShape.PinType = SdoShapePinTypes.CenterMiddle
		imageShape.Refresh()

		Dim inKeyTextPoint As SdoPoint = _root.AppConfig(AppConfig.TextOffsetKeys.IndoorUnit_ModelName)
		Dim codeTextPoint2 As SdoPoint = _root.AppConfig(AppConfig.TextOffsetKeys.IndoorUnit_DrawingNumber)

		' A hyphen or digit marks where an indoor model name is split onto a second line when it
		' lacks the prefix.
		Dim chars() As Char = {"-", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}
		modelNamePoint = New SdoPoint(imageShape.Pin.X, imageShape.Pin.Y)
		modelNamePoint.X = modelNamePoint.X + inKeyTextPoint.X
		modelNamePoint.Y = modelNamePoint.Y + inKeyTextPoint.Y
		str = "(1)"
		' For "RAS56", i is 3, which is above 0 and below 4. The result is "(1)" then "RAS", a
		' line break and "56". If the first hyphen or digit is at index 0 or is the last
		' character, or if there is none (i = -1), the whole name goes on its own line.
		Dim i As Integer = iu.Text.IndexOfAny(chars)
		If iu.Text.Length > modelPrefix.Length AndAlso iu.Text.StartsWith(modelPrefix) Then
			str = str & vbCrLf
			str = str + iu.Text.Substring(modelPrefix.Length)
		ElseIf i > 0 And i < (iu.Text.Length - 1) Then
			str = str & iu.Text.Substring(0, i) & vbCrLf
			str = str & iu.Text.Substring(i)
		Else
			str = str & vbCrLf
			str = str & iu.Text
		End If
		textShape = _sdoPage.Shapes.AddText(modelNamePoint.X, modelNamePoint.Y, str, LayerConstants.LayerKeys.Enabled_IndoorUnit_CommentLayerKey)
		textShape.TextFontName = SpgDrawingConfig.InformationFontName
		textShape.TextFontHeight = 18
		textShape.Refresh()
		textShape.Tag = AppConfig.TextOffsetKeys.IndoorUnit_ModelName

		' Drawing number offset for the indoor unit, measured from (100, 100) rather than from the
		' image pin.
		codeTextPoint2 = _root.AppConfig(AppConfig.TextOffsetKeys.IndoorUnit_DrawingNumber)
		codeTextPoint = New SdoPoint(100, 100)
		codeTextPoint.X = codeTextPoint.X + codeTextPoint2.X
		codeTextPoint.Y = codeTextPoint.Y + codeTextPoint2.Y
		str = _root.TextManager.GetText(TextResourceKeys.画面_コメント自動生成位置の設定, TestResourceOffsetKeys.Label, 1)
		textShape = _sdoPage.Shapes.AddText(codeTextPoint.X, codeTextPoint.Y, str, LayerConstants.LayerKeys.Enabled_IndoorUnit_CommentLayerKey)
		textShape.TextFontName = SpgDrawingConfig.InformationFontName
		textShape.TextFontHeight = 18
		textShape.Refresh()
		textShape.Tag = AppConfig.TextOffsetKeys.IndoorUnit_DrawingNumber

		Dim memoTextPoint2 As SdoPoint = _root.AppConfig(AppConfig.TextOffsetKeys.IndoorUnit_Comment)
		memoTextPoint = New SdoPoint(100, 100)
		memoTextPoint.X = memoTextPoint.X + memoTextPoint2.X
		memoTextPoint.Y = memoTextPoint.Y + memoTextPoint2.Y
		str = _root.TextManager.GetText(TextResourceKeys.画面_コメント自動生成位置の設定, TestResourceOffsetKeys.Label, 2)
		textShape = _sdoPage.Shapes.AddText(memoTextPoint.X, memoTextPoint.Y, str, LayerConstants.LayerKeys.Enabled_IndoorUnit_CommentLayerKey)
		textShape.TextFontName = SpgDrawingConfig.InformationFontName
		textShape.TextFontHeight = 18
		textShape.Refresh()
		textShape.Tag = AppConfig.TextOffsetKeys.IndoorUnit_Comment


		'室名の設定
		Dim roomNameOffset As SdoPoint = _root.AppConfig(AppConfig.TextOffsetKeys.IndoorUnit_RoomName)
		' Room name exists only for the indoor unit.
		Dim roomNamePoint As New SdoPoint(100, 100)
		roomNamePoint.X = roomNamePoint.X + roomNameOffset.X
		roomNamePoint.Y = roomNamePoint.Y + roomNameOffset.Y
		str = _root.TextManager.GetText(TextResourceKeys.画面_コメント自動生成位置の設定, TestResourceOffsetKeys.Label, 0)
		textShape = _sdoPage.Shapes.AddText(roomNamePoint.X, roomNamePoint.Y, str, LayerConstants.LayerKeys.Enabled_IndoorUnit_CommentLayerKey)
		textShape.TextFontName = SpgDrawingConfig.InformationFontName
		textShape.TextFontHeight = 18
		textShape.Refresh()
		textShape.Tag = AppConfig.TextOffsetKeys.IndoorUnit_RoomName

	End Sub

	''' <summary>
	''' Closing here skips WriteSettings, so moved texts leave the stored offsets unchanged.
	''' </summary>
	Private Sub cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancel_Button.Click
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Close()

	End Sub

	''' <summary>
	''' Both radio buttons share this handler. Visibility of the outdoor and indoor layer pairs is
	''' set from which button raised the event, then the page is redrawn.
	''' </summary>
	Private Sub UnitRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles outdoorUnitRadioButton.CheckedChanged, indoorUnitRadioButton.CheckedChanged
		_sdoPage.Layers(LayerConstants.LayerKeys.Disabled_OutdoorUnit_OutlineLayerKey).Visible = sender Is outdoorUnitRadioButton

		_sdoPage.Layers(LayerConstants.LayerKeys.Enabled_OutdoorUnit_CommentLayerKey).Visible = sender Is outdoorUnitRadioButton

		_sdoPage.Layers(LayerConstants.LayerKeys.Disabled_IndoorUnit_OutlineLayerKey).Visible = sender Is indoorUnitRadioButton
		_sdoPage.Layers(LayerConstants.LayerKeys.Enabled_IndoorUnit_CommentLayerKey).Visible = sender Is indoorUnitRadioButton
		_sdoPage.Draw()
	End Sub

	''' <summary>
	''' For every shape whose tag is an offset key, its pin minus (100, 100) becomes the stored
	''' offset. A text moved to pin (130, 85) stores (30, -15). Image shapes get no tag in this
	''' dialog, so they are skipped.
	''' </summary>
	Private Sub WriteSettings()
		Dim shp As SdoShape
		For Each shp In _sdoPage.Shapes
			Dim textOffsetKey As AppConfig.TextOffsetKeys
			If TypeOf shp.Tag Is AppConfig.TextOffsetKeys Then
				textOffsetKey = CType(shp.Tag, AppConfig.TextOffsetKeys)
				_root.AppConfig(textOffsetKey) = New SdoPoint(shp.Pin.X - 100, shp.Pin.Y - 100)
			End If
		Next shp
	End Sub

	Private Sub okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okButton.Click
		' Offsets are written before the result is set and the form closes, so the caller sees the
		' new values when OK is returned.
		Me.WriteSettings()
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub

	''' <summary>
	''' Saves bounds on every close, whether by OK, Cancel or the window's close box.
	''' </summary>
	Private Sub CommentSettingsDialog_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
		_root.AppConfig.SetFormBounds(Me)
	End Sub

	Private Sub CommentSettingsDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Me.Size = _root.AppConfig.GetFormSize(Me)
		Me.Location = _root.AppConfig.GetFormLocation(Me)
		' Applied after the stored size and location, so it can adjust the stored position to fit
		' the screen.
		_root.AppConfig.SetFormPosInScreen(Me)
	End Sub

End Class
End Namespace
