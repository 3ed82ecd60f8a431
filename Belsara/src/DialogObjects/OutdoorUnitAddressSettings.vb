' Lists, in a grid, the outdoor units of every tubing system that shares one link system number,
' and lets the user edit each unit's system address and outdoor-unit address. The edited values
' are copied back to the units only when OK is pressed. The constructor builds the headers and
' calls ReadAddressSettings, which fills one row per unit, stores the unit in the row's UserData
' and gives cells that must not be edited the InformationCellStyle style. BeforeEdit, the
' default-numbering button and WriteAddressSettings all rely on that style name and on UserData to
' know which cells are locked and which unit a row belongs to.
Namespace DialogObjects
Partial Friend Class OutdoorUnitAddressSettings
    Inherits DialogBase

#Region "Contructor"

    ''' <summary>
    ''' linkSystemNumber selects the rows: only tubing systems whose LinkSystemNumber equals it are
    ''' listed.
    ''' </summary>
    Public Sub New(ByVal root As Root, ByVal linkSystemNumber As Integer)
        MyBase.New(root)

        Me.InitializeComponent()
        Me.InitializeForm()

        _root.TextManager.InitializeWindow(Me)

        ' Manual is required so that the location set on the next line is used instead of the
        ' default start position.
        Me.StartPosition = FormStartPosition.Manual
        Me.Location = _root.AppConfig.GetFormLocation(Me)
        _root.AppConfig.SetFormPosInScreen(Me)

        ' Cancel is the default, so closing the window any way other than OK reports Cancel and
        ' leaves the units untouched.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

        _linkSystemNumber = linkSystemNumber

        With Me.addressFlexGrid
            ' The header row is doubled in height because each caption may span two lines: a "|"
            ' in the resource text becomes a line break.
            .Rows(0).HeightDisplay *= 2

            .Item(0, ColumnKeys.番号) = _
                _root.TextManager.GetText(TextResourceKeys.室外機アドレス設定, TestResourceOffsetKeys.Spread, ColumnKeys.番号).Replace("|", Chr(13) & Chr(10))
            .Item(0, ColumnKeys.系統番号) = _
                _root.TextManager.GetText(TextResourceKeys.室外機アドレス設定, TestResourceOffsetKeys.Spread, ColumnKeys.系統番号).Replace("|", Chr(13) & Chr(10))
            .Item(0, ColumnKeys.系統名称) = _
                _root.TextManager.GetText(TextResourceKeys.室外機アドレス設定, TestResourceOffsetKeys.Spread, ColumnKeys.系統名称).Replace("|", Chr(13) & Chr(10))
            .Item(0, ColumnKeys.室外機品番) = _
                _root.TextManager.GetText(TextResourceKeys.室外機アドレス設定, TestResourceOffsetKeys.Spread, ColumnKeys.室外機品番).Replace("|", Chr(13) & Chr(10))
            .Item(0, ColumnKeys.系統アドレス) = _
                _root.TextManager.GetText(TextResourceKeys.室外機アドレス設定, TestResourceOffsetKeys.Spread, ColumnKeys.系統アドレス).Replace("|", Chr(13) & Chr(10))
            .Item(0, ColumnKeys.室外機アドレス) = _
                _root.TextManager.GetText(TextResourceKeys.室外機アドレス設定, TestResourceOffsetKeys.Spread, ColumnKeys.室外機アドレス).Replace("|", Chr(13) & Chr(10))
        End With

        Me.ReadAddressSettings()
    End Sub

#End Region

#Region "Columns Definition"
    ''' <summary>
    ''' Each value is a grid column index and also the offset passed to GetText for that column's
    ''' caption, so this order must match both the grid layout and the text resources.
    ''' </summary>
    Private Enum ColumnKeys
        番号 = 0
        系統番号 = 1
        系統名称 = 2
        室外機品番 = 3
        系統アドレス = 4
        室外機アドレス = 5
    End Enum
#End Region

#Region "Members"
    ''' <summary>
    ''' Set in the constructor before ReadAddressSettings runs, which uses it as its filter.
    ''' </summary>
    Private _linkSystemNumber As Integer = 0
#End Region

#Region "Methods"

    Private Sub ReadAddressSettings()
        With Me.addressFlexGrid

            Dim i As Integer
            ' i is both the grid row index and the number shown in the first column. It starts one
            ' below the first data row and is incremented before each unit, so with one fixed row
            ' the first unit lands in row 1 and shows 1.
            i = .Rows.Fixed - 1

            Dim range As New C1.Win.C1FlexGrid.CellRange

            .Redraw = False
            ' Cutting the count back to the fixed rows discards earlier data rows. Rows are then
            ' added one at a time as units are found.
            .Rows.Count = .Rows.Fixed

            For Each tubingSystem As Belsara.DocumentObjects.TubingSystem In _root.ActiveDocument.TubingSystems
                If tubingSystem.LinkSystemNumber = _linkSystemNumber AndAlso tubingSystem.OutdoorUnits.Count > 0 Then
                    Dim printtedTubingSystemIndex As Boolean = True

                    For Each outdoorUnit As Belsara.DocumentObjects.OutdoorUnit In tubingSystem.OutdoorUnits
                        i += 1

                        ' A row is added only when row i does not exist yet. With one fixed row,
                        ' the unit at i = 1 makes 1 + 1 > 1 true, so Count becomes 2.
                        If (i + .Rows.Fixed > .Rows.Count) Then
                            .Rows.Count += 1
                        End If

                        ' The system number and name appear only on the first row of each tubing
                        ' system. Later rows of the same system leave those cells blank.
                        If printtedTubingSystemIndex Then
                            .Item(i, ColumnKeys.系統番号) = (tubingSystem.IndexOf + 1).ToString()
                            .Item(i, ColumnKeys.系統名称) = tubingSystem.Text
                            printtedTubingSystemIndex = False
                        End If

                        .Item(i, ColumnKeys.番号) = i.ToString()
                        ' The row keeps a reference to its unit, which the writer and the default
                        ' button use instead of row positions.
                        .Rows(i).UserData = outdoorUnit
                        .Item(i, ColumnKeys.室外機品番) = outdoorUnit.Master.ModelName

                        ' An address of zero or less is shown as an empty cell.
                        If outdoorUnit.SystemAddress > 0 Then
                            .Item(i, ColumnKeys.系統アドレス) = outdoorUnit.SystemAddress.ToString()
                        End If

                        If outdoorUnit.OutdoorUnitAddress > 0 Then
                            .Item(i, ColumnKeys.室外機アドレス) = outdoorUnit.OutdoorUnitAddress.ToString()
                        End If

                        ' Units with MainUnitKey 0 or the GHP energy type get only the
                        ' outdoor-unit address locked. All other units get the system address
                        ' locked, and also the outdoor-unit address when the division allows at
                        ' most one outdoor unit.
                        If outdoorUnit.MasterDivision.MainUnitKey = 0 Or outdoorUnit.MasterDivision.Type = Talvato.SpgGlobalModule.EnergyTypes.GHP Then
                            range = .GetCellRange(i, ColumnKeys.室外機アドレス)
                            range.Style = .Styles("InformationCellStyle")
                        Else
                            range = .GetCellRange(i, ColumnKeys.系統アドレス)
                            range.Style = .Styles("InformationCellStyle")

                            If outdoorUnit.MasterDivision.MaxOutdoorUnits <= 1 Then
                                range = .GetCellRange(i, ColumnKeys.室外機アドレス)
                                range.Style = .Styles("InformationCellStyle")
                            End If
                        End If
                    Next
                End If
            Next
            .Redraw = True

        End With
    End Sub

    ''' <summary>
    ''' Copies both address columns of every row holding an OutdoorUnit back to that unit, locked
    ''' cells included, since those still hold the loaded values.
    ''' </summary>
    Private Sub WriteAddressSettings()
        With Me.addressFlexGrid
            For i As Integer = .Rows.Fixed To .Rows.Count - 1
                If CType(.Rows(i), C1.Win.C1FlexGrid.Row).UserData IsNot Nothing AndAlso TypeOf CType(.Rows(i), C1.Win.C1FlexGrid.Row).UserData Is Belsara.DocumentObjects.OutdoorUnit Then
                    Dim outdoorUnit As Belsara.DocumentObjects.OutdoorUnit = CType(CType(.Rows(i), C1.Win.C1FlexGrid.Row).UserData, Belsara.DocumentObjects.OutdoorUnit)
                    outdoorUnit.SystemAddress = CInt(.Item(i, ColumnKeys.系統アドレス))
                    outdoorUnit.OutdoorUnitAddress = CInt(.Item(i, ColumnKeys.室外機アドレス))
                End If
            Next
        End With
    End Sub

#End Region

#Region "Events"

    Private Sub OutdoorUnitAddressSettings_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Stores the window bounds in AppConfig on every close, whether by OK or Cancel.
        _root.AppConfig.SetFormBounds(Me)
    End Sub

    Private Sub ok_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ok_Button.Click
        ' The units are written before the result is set and only on this path; Cancel never
        ' changes them.
        Me.WriteAddressSettings()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub addressFlexGrid_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles addressFlexGrid.BeforeEdit
        Dim range As C1.Win.C1FlexGrid.CellRange = Me.addressFlexGrid.GetCellRange(e.Row, e.Col)

        ' A cell styled as information by ReadAddressSettings is read-only: the edit is cancelled
        ' before it starts.
        If range.Style IsNot Nothing AndAlso range.Style.Name = "InformationCellStyle" Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Fills in consecutive numbers for editable cells only. Locked cells keep their content and do
    ''' not use up a number.
    ''' </summary>
    Private Sub defaultSettingsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles defaultSettingsButton.Click

        With Me.addressFlexGrid
            .Redraw = False

            ' System addresses count up across all rows of the dialog, while outdoor-unit
            ' addresses restart at 1 for each tubing system. For example, with every cell
            ' editable, system A with two units and system B with one get system addresses 1, 2, 3
            ' and outdoor addresses 1, 2, 1.
            Dim byteCounterForSystemNoByte As Integer = 0
            Dim byteCounterForOutdoorNoByte As Integer = 0
            Dim previousTubingSystem As Belsara.DocumentObjects.TubingSystem = Nothing
            Dim range As New C1.Win.C1FlexGrid.CellRange

            For i As Integer = .Rows.Fixed To .Rows.Count - 1
                If CType(.Rows(i), C1.Win.C1FlexGrid.Row).UserData IsNot Nothing AndAlso TypeOf CType(.Rows(i), C1.Win.C1FlexGrid.Row).UserData Is Belsara.DocumentObjects.OutdoorUnit Then

                    Dim outdoorUnit As Belsara.DocumentObjects.OutdoorUnit = CType(CType(.Rows(i), C1.Win.C1FlexGrid.Row).UserData, Belsara.DocumentObjects.OutdoorUnit)

                    ' The first unit row has no previous system, and its counter is already 0.
                    If previousTubingSystem IsNot Nothing AndAlso outdoorUnit.OwnerCollection.TubingSystem IsNot previousTubingSystem Then
                        byteCounterForOutdoorNoByte = 0
                    End If

                    range = .GetCellRange(i, ColumnKeys.系統アドレス)
                    If range.Style Is Nothing OrElse range.Style.Name <> "InformationCellStyle" Then
                        byteCounterForSystemNoByte += 1
                        .Item(i, ColumnKeys.系統アドレス) = byteCounterForSystemNoByte.ToString()
                    End If

                    range = .GetCellRange(i, ColumnKeys.室外機アドレス)
                    If range.Style Is Nothing OrElse range.Style.Name <> "InformationCellStyle" Then
                        byteCounterForOutdoorNoByte += 1
                        .Item(i, ColumnKeys.室外機アドレス) = byteCounterForOutdoorNoByte.ToString()
                    End If
                    ' Updated after every unit row, locked or not, so the next row compares
                    ' against this row's system.
                    previousTubingSystem = outdoorUnit.OwnerCollection.TubingSystem
                End If
            Next

            .Redraw = True
        End With
    End Sub

#End Region

End Class
End Namespace
