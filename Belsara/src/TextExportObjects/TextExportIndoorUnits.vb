Imports Belsara.DocumentObjects
Imports Belsara.DialogObjects
Imports Belsara.FixedDataObjects

Namespace TextExportObjects
    ''' <summary>
    ''' 室内機の一覧を、テキスト取り込み（TextImportDialog.IndoorUnitIndexes）の列順で出力する。
    ''' リモコン種類は表示名で書き、取り込み側は表示名で照合する。
    ''' </summary>
    Friend Class TextExportIndoorUnits
        Inherits TextExportObjectBase

        Public Sub New(ByVal root As Root, ByVal fileName As String)
            MyBase.New(root, fileName)
        End Sub

        Public Overrides Function Export() As Boolean
            Dim ret As Boolean = False

            Try
                SetHeader(GetType(TextImportDialog.IndoorUnitIndexes))

                Dim row As Integer = 2
                For Each ts As TubingSystem In _root.ActiveDocument.TubingSystems
                    For index As Integer = 0 To ts.IndoorUnits.Count - 1
                        Dim unit As IndoorUnit = ts.IndoorUnits.ItemAt(index)
                        SetData(row, TextImportDialog.IndoorUnitIndexes.系統番号 + 1, SystemNumberText(ts))
                        SetData(row, TextImportDialog.IndoorUnitIndexes.室内機番号 + 1, unit.Order.ToString)
                        SetData(row, TextImportDialog.IndoorUnitIndexes.室名称 + 1, unit.RoomName)
                        SetData(row, TextImportDialog.IndoorUnitIndexes.図番 + 1, unit.DrawingNumber)
                        SetData(row, TextImportDialog.IndoorUnitIndexes.品番 + 1, unit.Master.ModelName)
                        SetData(row, TextImportDialog.IndoorUnitIndexes.リモコン種類 + 1, FixedDatas.RemoteControllers(CInt(unit.RemoteControllerKey).ToString))
                        SetData(row, TextImportDialog.IndoorUnitIndexes.リモコン台数 + 1, unit.RemoteControllerCount.ToString)
                        SetData(row, TextImportDialog.IndoorUnitIndexes.ウィークリータイマー + 1, unit.Timer.ToString)
                        SetData(row, TextImportDialog.IndoorUnitIndexes.リレー中継基板 + 1, unit.RelayBoard.ToString)
                        SetData(row, TextImportDialog.IndoorUnitIndexes.夏季DB + 1, unit.Temperature.DB.Summer.ToString("0.0"))
                        SetData(row, TextImportDialog.IndoorUnitIndexes.夏季WB + 1, unit.Temperature.WB.Summer.ToString("0.0"))
                        SetData(row, TextImportDialog.IndoorUnitIndexes.夏季RH + 1, unit.Temperature.RH.Summer.ToString("0"))
                        SetData(row, TextImportDialog.IndoorUnitIndexes.冬季DB + 1, unit.Temperature.DB.Winter.ToString("0.0"))
                        SetData(row, TextImportDialog.IndoorUnitIndexes.冬季WB + 1, unit.Temperature.WB.Winter.ToString("0.0"))
                        SetData(row, TextImportDialog.IndoorUnitIndexes.冬季RH + 1, unit.Temperature.RH.Winter.ToString("0"))
                        SetData(row, TextImportDialog.IndoorUnitIndexes.高低差 + 1, unit.Elevation.ToString("0.0"))
                        row += 1
                    Next
                Next

                ret = Save()
            Catch ex As Exception
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            Return ret
        End Function
    End Class
End Namespace
