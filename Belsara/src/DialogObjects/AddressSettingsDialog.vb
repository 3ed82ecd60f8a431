' Lets the user view and edit the addresses one controller holds for the indoor units of the
' active tubing system, plus any systems that share its link number. The constructor picks the
' controller kind from the object's runtime type and keeps a typed reference to it. It also sets
' the title, the hidden columns and the zone range, and then ReadCurrentLinkData fills one grid
' row per indoor unit from the controller's existing addresses. Zone or group changes, whether
' typed or made by AutoAddressing, go through RefreshAddress to recompute the centralized address.
' OK rebuilds the controller's address list from the grid through WriteAddress, while Cancel
' closes without touching it.
Option Explicit On 

Imports System
Imports System.Collections.Generic
Imports System.Drawing

Imports System.Resources

Imports System.Windows.Forms

Imports C1.Win.C1FlexGrid
Imports C1.C1Pdf

Imports Belsara.Utilitys
Imports Belsara.DrawingObjects
Imports Belsara.DocumentObjects
Imports Talvato.SpgGlobalModule

Namespace DialogObjects
	Partial Friend Class AddressSettingsDialog
		Inherits DialogBase

#Region "定数"

		''' <summary>
		''' Selects which block of four zones AutoAddressing numbers from: zones 1 to 4 or zones 5
		''' to 8.
		''' </summary>
		Private Enum ZoneRangeKeys

			Zone1to4
			Zone5to8

		End Enum

		''' <summary>
		''' Each member's value is its grid column index, from No = 0 to アダプタアドレス = 14. Some code
		''' uses these names and some uses the raw numbers 5 to 14, so reordering members would make
		''' the two disagree.
		''' </summary>
		Private Enum ColumnKeys

			No
			系統名称
			室内機機番
			室名称
			品番

			ゾーン
			グループ
			ユニット名
			集中制御アドレス
			テナント
			按分

			系統
			ハイフン
			室内

			アダプタアドレス

			''' <summary>
			''' The last column index; the header loop in the constructor writes columns 0 to 14 to
			''' match.
			''' </summary>
			max = アダプタアドレス

		End Enum

#End Region

#Region "変数"

		' コントローラー
		Private _controller As Object = Nothing
		''' <summary>
		''' Set once in the constructor and used by every Select Case to choose which of _ic, _mc,
		''' _sc or _ca holds the controller; the other three stay Nothing.
		''' </summary>
		Private _controllerType As ObjectTypeKeys = ObjectTypeKeys.None
		Private _newIntelligentController As Boolean = False
		Private _ts As TubingSystem = Nothing
		Private _ic As IntelligentController = Nothing
		Private _mc As MultiController = Nothing
		Private _sc As SystemController = Nothing
		Private _ca As ComunicationAdapter = Nothing

		''' <summary>
		''' Stays Zone1to4 unless the constructor finds another intelligent controller with the same
		''' Number that already uses a zone of 4 or below.
		''' </summary>
		Private _zoneRangeKey As ZoneRangeKeys = ZoneRangeKeys.Zone1to4
		''' <summary>
		''' Only loaded for a multi controller; shown in the information label and written back to
		''' the controller in WriteAddress.
		''' </summary>
		Private _zoneNumber As Integer = 0		'オリジナルのゾーン番号（集中コント）

#End Region

#Region "コンストラクタ"

		Public Sub New(ByVal root As Root, ByVal controller As Object)
			MyBase.New(root)

			' この呼び出しは、Windows フォーム デザイナで必要です。
			InitializeComponent()

			' InitializeComponent() 呼び出しの後で初期化を追加します。
			InitializeForm()

			' アクティブシステム
			Me._ts = Me._root.ActiveDocument.ActiveSystem

			' コントローラー
			Me._newIntelligentController = False
			' The checks run in order and use the first matching type; an object of none of these
			' types leaves _controllerType as None.
			If TypeOf controller Is IntelligentController Then

				Me._controllerType = ObjectTypeKeys.インテリジェントコントローラ
				Me._newIntelligentController = True
				Me._ic = CType(controller, IntelligentController)
				Me.Text = _root.TextManager.GetText( _
				TextResourceKeys.画面_コントローラアドレス設定, TestResourceOffsetKeys.Base, 2)
				' Any other intelligent controller sharing this one's Number that has an address
				' in zones 1 to 4 moves this one to zones 5 to 8. Exit For leaves only the inner
				' loop, but once the range is set nothing resets it.
				For Each ic As IntelligentController In Me._root.ActiveDocument.IntelligentControllers
					If (ic Is Me._ic = False) AndAlso ic.Number = Me._ic.Number Then
						For Each address As ControllerAddress In ic.Addresses
							If address.ZoneNumber <= 4 Then
								Me._zoneRangeKey = ZoneRangeKeys.Zone5to8
								Exit For
							End If
						Next
					End If
				Next
			ElseIf TypeOf controller Is MultiController Then
				Me._controllerType = ObjectTypeKeys.マルチコントローラ
				Me._mc = CType(controller, MultiController)
				Me._zoneNumber = Me._mc.ZoneNumber
				If DirectCast(controller, MultiController).Type = MultiControllerKeys.MultiController Then
					Me.Text = _root.TextManager.GetText( _
					TextResourceKeys.画面_コントローラアドレス設定, TestResourceOffsetKeys.Base, 0)
				Else
					Me.Text = "ON/OFF集中コントローラー アドレス設定"
				End If
			ElseIf TypeOf controller Is SystemController Then
				Me._controllerType = ObjectTypeKeys.システムコントローラ
				Me._sc = CType(controller, SystemController)
				Me.Text = _root.TextManager.GetText( _
				TextResourceKeys.画面_コントローラアドレス設定, TestResourceOffsetKeys.Base, 1)
			ElseIf TypeOf controller Is ComunicationAdapter Then
				Me._controllerType = ObjectTypeKeys.通信アダプタ
				Me._ca = CType(controller, ComunicationAdapter)
				Me.Text = _root.TextManager.GetText( _
				TextResourceKeys.画面_コントローラアドレス設定, TestResourceOffsetKeys.Base, 4)
			End If
			Me._controller = controller

			' Header texts for columns 0 to 14 come from the Spread resource offsets with the same
			' index, and each "|" becomes a line break, which is why row 0 is made three times
			' taller.
			Dim W_Ct As Integer

			' 見出し 2007/11/06
			With addressFlexGrid
				' ヘッダー行
				.Rows(0).HeightDisplay = .Rows(0).HeightDisplay * 3
				For W_Ct = 0 To 14
					.Item(0, W_Ct) = _root.TextManager.GetText( _
						TextResourceKeys.画面_コントローラアドレス設定, TestResourceOffsetKeys.Spread, W_Ct).Replace("|", vbCrLf)
				Next

				' 新規作成のインテリジェントコントローラのアドレスでない場合
				If Me._newIntelligentController = False Then
					' These columns hold values that only an intelligent controller's addresses
					' carry.
					.Cols(ColumnKeys.ユニット名).Visible = False
					.Cols(ColumnKeys.テナント).Visible = False
					.Cols(ColumnKeys.按分).Visible = False
					.Cols(ColumnKeys.アダプタアドレス).Visible = False
				End If

				' A multi controller uses its own single zone, so its zone cells are locked and
				' tinted instead of being edited per row.
				If Me._controllerType = ObjectTypeKeys.マルチコントローラ Then
					' ゾーン番号設定を読み取り専用に
					.Cols(ColumnKeys.ゾーン).AllowEditing = False
					.Cols(ColumnKeys.ゾーン).Style.BackColor = SystemColors.Info
				End If

			End With

			Me.zoneNoCorrectionsButton.Visible = False

			Me.RefreshInformationLabel()

			Me.ReadCurrentLinkData()

			Me.addressFlexGrid.AutoSizeCols()	' 2009/04/19
			Me._root.TextManager.InitializeWindow(Me)
		End Sub

#End Region

#Region "関数 2016/04/18 RSV2(MTS) ADD"
		''' <summary>
		''' The label shows the multi controller's zone number, or for an intelligent controller
		''' which zone range applies; other controllers get the same text as the 1 to 4 range.
		''' </summary>
		Private Sub RefreshInformationLabel()
			Select Case Me._controllerType
				Case ObjectTypeKeys.マルチコントローラ
					Me.infomationLabel.Text = _
					Me._root.TextManager.GetText(TextResourceKeys.画面_コントローラアドレス設定, TestResourceOffsetKeys.Label, 0) _
					& ":" & Me._zoneNumber.ToString
				Case ObjectTypeKeys.インテリジェントコントローラ
					If Me._zoneRangeKey = ZoneRangeKeys.Zone1to4 Then
						Me.infomationLabel.Text = _
						Me._root.TextManager.GetText(TextResourceKeys.画面_コントローラアドレス設定, TestResourceOffsetKeys.Label, 1)
					Else
						Me.infomationLabel.Text = _
						Me._root.TextManager.GetText(TextResourceKeys.画面_コントローラアドレス設定, TestResourceOffsetKeys.Label, 2)
					End If
				Case Else
					Me.infomationLabel.Text = _
					Me._root.TextManager.GetText(TextResourceKeys.画面_コントローラアドレス設定, TestResourceOffsetKeys.Label, 1)
			End Select
		End Sub
#End Region

#Region "関数 2007/701/28 ADD"
		''' <summary>
		''' A LinkSystemNumber of 0 means the active system stands alone, so only it is listed;
		''' otherwise every tubing system with the same link number is listed in document order. The
		''' row counter w_Rnum is also the grid row index, following the header at row 0.
		''' </summary>
		Private Sub ReadCurrentLinkData()
			Dim w_CntId As Integer = Me._ts.LinkSystemNumber
			Dim w_Rnum As Integer = 0
			Dim w_Tsct As Integer = 0
			addressFlexGrid.Redraw = False
			For Each ts As TubingSystem In Me._root.ActiveDocument.TubingSystems
				w_Tsct = 0
				If (w_CntId = 0 And ts Is Me._ts) Or (w_CntId > 0 And ts.LinkSystemNumber = w_CntId) Then
					Dim w_Grp As New List(Of Integer)
					' 追加 2009/07/02
					Dim w_Rft As Boolean = False
					' Indoor units with a ControlWiringGroupKey above 0 share a row with the first
					' unit of that key in the same system, so later units of the group get no row
					' and no address. Units with key 0 each get their own row.
					For Each room As IndoorUnit In ts.IndoorUnits
						w_Rft = False
						' 追加 2009/07/02
						If room.ControlWiringGroupKey > 0 Then
							If w_Grp.Contains(room.ControlWiringGroupKey) = False Then
								w_Rft = True
								w_Grp.Add(room.ControlWiringGroupKey)
							End If
						Else
							w_Rft = True
						End If
						If w_Rft Then
							w_Rnum += 1
							With addressFlexGrid
								' The grid grows one row at a time as needed and is trimmed to the
								' exact count after the loop, which also removes leftover rows.
								If w_Rnum > .Rows.Count - .Rows.Fixed Then
									.Rows.Count = w_Rnum + .Rows.Fixed
								End If
								.Rows(w_Rnum).UserData = room
								.Item(w_Rnum, 0) = w_Rnum.ToString
								w_Tsct += 1
								' w_Tsct restarts for each system, so the system name appears only
								' on that system's first row.
								If w_Tsct = 1 Then
									.Item(w_Rnum, 1) = ts.Text
								End If
								.Item(w_Rnum, 2) = room.DrawingNumber
								.Item(w_Rnum, 3) = room.RoomName
								.Item(w_Rnum, 4) = room.Master.ModelName

								' Copies the header text into every row, so the column is never
								' empty.
								.Item(w_Rnum, ColumnKeys.ハイフン) = .Item(0, ColumnKeys.ハイフン)

								' An existing address is found by the unit's tubing system key and
								' unit key; with none found, the editable cells stay empty.
								Dim ad As ControllerAddress = Nothing
								Select Case Me._controllerType
									Case ObjectTypeKeys.インテリジェントコントローラ
										ad = Me._ic.Addresses.Search(room.OwnerCollection.TubingSystem.Key, _
										room.Key)
									Case ObjectTypeKeys.マルチコントローラ
										ad = Me._mc.Addresses.Search(room.OwnerCollection.TubingSystem.Key, _
										room.Key)
									Case ObjectTypeKeys.システムコントローラ
										ad = Me._sc.Addresses.Search(room.OwnerCollection.TubingSystem.Key, _
										room.Key)
									Case ObjectTypeKeys.通信アダプタ
										ad = Me._ca.Addresses.Search(room.OwnerCollection.TubingSystem.Key, _
										room.Key)
								End Select
								If ad Is Nothing = False Then

									' 2008/01/20
									If ad.ZoneNumber > 0 Then
										.Item(w_Rnum, 5) = ad.ZoneNumber.ToString
									End If
									If ad.GroupNumber > 0 Then
										.Item(w_Rnum, 6) = ad.GroupNumber.ToString
									End If
									.Item(w_Rnum, 8) = ad.Address.ToString

									' 追加 2010/03/25
									If ad.SystemNumber > 0 Then
										.Item(w_Rnum, ColumnKeys.系統) = ad.SystemNumber.ToString
									End If
									If ad.IndoorUnitNumber > 0 Then
										.Item(w_Rnum, ColumnKeys.室内) = ad.IndoorUnitNumber.ToString
									End If

									If Me._controllerType = ObjectTypeKeys.インテリジェントコントローラ Then
										.Item(w_Rnum, 7) = ad.UnitName
										If ad.Tenant > 0 Then
											.Item(w_Rnum, 9) = ad.Tenant.ToString
										End If
										If ad.Devide > 0 Then
											.Item(w_Rnum, 10) = ad.Devide.ToString
										End If
									End If
									' アダプタだったら室内機希望機器番号欄をクリア 2013/02/22
									If (Me._controllerType = ObjectTypeKeys.通信アダプタ) Then
										.Item(w_Rnum, ColumnKeys.アダプタアドレス) = String.Empty
									End If

								End If
							End With
						End If
					Next
				End If
			Next
			With addressFlexGrid
				.Rows.Count = w_Rnum + .Rows.Fixed
				.Redraw = True
			End With
		End Sub
#End Region

#Region "イベント"

		Private Sub cancel_Button_Click( _
		ByVal sender As Object, ByVal e As System.EventArgs) Handles cancel_Button.Click
			Me.Close()
		End Sub

		''' <summary>
		''' Applies the grid to the controller before closing; Cancel skips this step.
		''' </summary>
		Private Sub okButton_Click( _
		ByVal sender As Object, ByVal e As System.EventArgs) Handles okButton.Click
			Me.WriteAddress()
			Me.Close()
		End Sub

		' 追加 2009/04/17
		Private Sub WriteAddress()
			Select Case Me._controllerType
				Case ObjectTypeKeys.インテリジェントコントローラ
					Me._ic.Addresses.Clear()
				Case ObjectTypeKeys.マルチコントローラ
					Me._mc.Addresses.Clear()
					Me._mc.ZoneNumber = Me._zoneNumber	' 2017/09/04
				Case ObjectTypeKeys.システムコントローラ
					Me._sc.Addresses.Clear()
				Case ObjectTypeKeys.通信アダプタ
					Me._ca.Addresses.Clear()
			End Select

			With addressFlexGrid
				For i As Integer = .Rows.Fixed To .Rows.Count - 1
					If .Rows(i).UserData Is Nothing = False _
					AndAlso TypeOf .Rows(i).UserData Is IndoorUnit _
					AndAlso Me.IsDataInput(i) Then
						Dim iu As IndoorUnit = CType(.Rows(i).UserData, IndoorUnit)
						Dim ca As ControllerAddress = Nothing
						Select Case Me._controllerType
							Case ObjectTypeKeys.インテリジェントコントローラ
								ca = Me._ic.Addresses.Add
							Case ObjectTypeKeys.マルチコントローラ
								ca = Me._mc.Addresses.Add
							Case ObjectTypeKeys.システムコントローラ
								ca = Me._sc.Addresses.Add
							Case ObjectTypeKeys.通信アダプタ
								ca = Me._ca.Addresses.Add
						End Select
						If ca Is Nothing = False Then
							ca.IndoorUnit = iu
							If .Item(i, 5) Is Nothing = False Then
								ca.ZoneNumber = ConvertValue.ToInt(.Item(i, 5).ToString)
							End If
							If .Item(i, 6) Is Nothing = False Then
								ca.GroupNumber = ConvertValue.ToInt(.Item(i, 6).ToString)
							End If
							' 追加 2010/03/26
							If .Item(i, 11) Is Nothing = False Then
								ca.SystemNumber = ConvertValue.ToInt(.Item(i, 11).ToString)
							End If
							If .Item(i, 13) Is Nothing = False Then
								ca.IndoorUnitNumber = ConvertValue.ToInt(.Item(i, 13).ToString)
							End If
							If Me._controllerType = ObjectTypeKeys.インテリジェントコントローラ Then
								If .Item(i, 7) Is Nothing = False Then
									ca.UnitName = .Item(i, 7).ToString
								End If
								If .Item(i, 9) Is Nothing = False Then
									ca.Tenant = ConvertValue.ToInt(.Item(i, 9).ToString)
								End If
								If .Item(i, 10) Is Nothing = False Then
									ca.Devide = ConvertValue.ToInt(.Item(i, 10).ToString)
								End If
							End If
						End If
					End If
				Next
			End With
		End Sub

		''' <summary>
		''' startRow 0 means start from the first data row. The existing comment inside the loop
		''' covers the zone and group limits. Example for a non-multi controller in zones 1 to 4:
		''' rows 1 to 16 get zone 1 with groups 1 to 16, row 17 gets zone 2 group 1, and row 65
		''' stops the loop.
		''' </summary>
		Private Sub AutoAddressing(Optional ByVal startRow As Integer = 0)
			Dim w_Index As Integer = 0
			Dim w_Ctrl As Integer = If(Me._zoneRangeKey = ZoneRangeKeys.Zone5to8, 5, 1)
			Dim w_Grpn As Integer = 0
			Dim w_Addr As Integer = 0

			Dim w_ZoneIndex As Integer = 1
			Dim w_ReDraw As Boolean

			With Me.addressFlexGrid

				w_ReDraw = .Redraw
				.Redraw = False

				Dim cr As C1.Win.C1FlexGrid.CellRange = Nothing

				' Clears cell styles over the zone to centralized-address columns for all data
				' rows before numbering.
				cr = .GetCellRange( _
				.Rows.Fixed, ColumnKeys.ゾーン, _
				.Rows.Count - 1, ColumnKeys.集中制御アドレス)
				cr.Clear(C1.Win.C1FlexGrid.ClearFlags.Style)

				For i As Integer = If(startRow = 0, .Rows.Fixed, startRow) To .Rows.Count - 1
					w_Index += 1
					' A multi controller keeps its own zone and numbers groups 1 to 16 from
					' startRow, then stops after 16 rows. Other controllers fill four zones (1 to 4,
					' or 5 to 8 when that range is set) with 16 groups each, so at most 64 rows are
					' set and later rows are left as they were.
					If Me._controllerType = ObjectTypeKeys.マルチコントローラ Then
						w_Ctrl = Me._mc.ZoneNumber
						w_Grpn += 1
						If w_Grpn > 16 Then Exit For
					Else
						If w_Grpn >= 16 Then
							If w_ZoneIndex = 4 Then
								'// 2004/01/29 Change step2
								Exit For
							Else
								w_Grpn = 1
								w_Ctrl += 1
								w_ZoneIndex += 1
							End If
						Else
							w_Grpn += 1
						End If
					End If

					.Item(i, ColumnKeys.ゾーン) = w_Ctrl.ToString
					.Item(i, ColumnKeys.グループ) = w_Grpn.ToString
					Me.RefreshAddress(i)

					' An intelligent controller also gets a default unit name from the computed
					' address, for example address 19 gives "ユニット019".
					If Me._controllerType = ObjectTypeKeys.インテリジェントコントローラ Then
						If .Item(i, ColumnKeys.集中制御アドレス) Is Nothing = False Then
							w_Addr = ConvertValue.ToInt(.Item(i, ColumnKeys.集中制御アドレス).ToString)
							.Item(i, ColumnKeys.ユニット名) = "ユニット" & w_Addr.ToString("000")
						End If
					End If

				Next

				' Restores the redraw state that was in effect on entry instead of forcing it on.
				.Redraw = w_ReDraw

			End With
		End Sub

		''' <summary>
		''' A row counts as entered if any column that allows editing has a non-empty value. Columns
		''' that are hidden but editable also count.
		''' </summary>
		Private Function IsDataInput(ByVal row As Integer) As Boolean
			Dim result As Boolean = False
			With Me.addressFlexGrid
				For col As Integer = 0 To .Cols.Count - 1
					If .Cols(col).AllowEditing _
					AndAlso .Item(row, col) Is Nothing = False _
					AndAlso .Item(row, col).ToString.Length > 0 Then
						result = True
						Exit For
					End If
				Next
			End With
			Return result
		End Function

		Private Sub AddressSettingsDialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
			Me._root.AppConfig.SetFormBounds(Me)
		End Sub

		' 追加 2016/04/18 RSV2(MTS)
		Private Sub addressFlexGrid_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles addressFlexGrid.CellChanged
			With addressFlexGrid
				Select Case e.Col
					Case ColumnKeys.ゾーン, ColumnKeys.グループ
						Me.RefreshAddress(e.Row)
				End Select
			End With
		End Sub

		' 追加 2016/04/18 RSV2(MTS)
		Private Sub RefreshAddress(ByVal row As Integer)

			Dim w_Reminder As Integer
			Dim w_Quotient As Integer

			With Me.addressFlexGrid
				' 商
				w_Quotient = 0
				If .Item(row, 5) Is Nothing = False Then
					w_Quotient = ConvertValue.ToInt(.Item(row, ColumnKeys.ゾーン).ToString)
				End If
				If w_Quotient > 4 Then w_Quotient = ((w_Quotient - 1) Mod 4) + 1

				' 余り
				w_Reminder = 0
				If .Item(row, 6) Is Nothing = False Then
					w_Reminder = ConvertValue.ToInt(.Item(row, ColumnKeys.グループ).ToString)
				End If

				'集中制御アドレスの計算
				If w_Quotient > 0 Then
					.Item(row, 8) = ((((w_Quotient - 1) * 16) + w_Reminder)).ToString
				Else
					.Item(row, 8) = Nothing
				End If

			End With

		End Sub

		Private Sub autoSettingsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles autoSettingsButton.Click
			' Asks for confirmation first, with No as the default button, because auto numbering
			' overwrites existing zone and group cells.
			If MessageBox.Show( _
			_root.TextManager.GetText(TextResourceKeys.画面_コントローラアドレス設定, TestResourceOffsetKeys.Message, 0), _
			Application.ProductName, _
			MessageBoxButtons.YesNo, _
			MessageBoxIcon.Exclamation, _
			MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
				' A multi controller numbers from the selected row, so its 16 groups can be placed
				' anywhere in the list; other controllers always start from the top.
				If Me._controllerType = ObjectTypeKeys.マルチコントローラ Then
					Me.AutoAddressing(Me.addressFlexGrid.Row)
				Else
					Me.AutoAddressing(0)
				End If
			End If
		End Sub

		''' <summary>
		''' Restores the size and position saved when the dialog last closed, then keeps it within
		''' the screen.
		''' </summary>
		Private Sub AddressSettingsDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

			Me.Size = Me._root.AppConfig.GetFormSize(Me)
			Me.Location = Me._root.AppConfig.GetFormLocation(Me)
			Me._root.AppConfig.SetFormPosInScreen(Me)

		End Sub

#End Region


	End Class
End Namespace
