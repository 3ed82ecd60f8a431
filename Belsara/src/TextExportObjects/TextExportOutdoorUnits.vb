Imports Belsara.DocumentObjects
Imports Belsara.DialogObjects

Namespace TextExportObjects
    ''' <summary>
    ''' 室外機の一覧を、テキスト取り込み（TextImportDialog.OutdoorUnitIndexes）の列順で出力する。
    ''' 取り込み側は系統ごとの並び順で室外機を照合する。
    ''' </summary>
    Friend Class TextExportOutdoorUnits
        Inherits TextExportObjectBase

        Public Sub New(ByVal root As Root, ByVal fileName As String)
            MyBase.New(root, fileName)
        End Sub

        ''' <summary>
        ''' Each row holds one outdoor unit, grouped by system in document order and then by each
        ''' system's unit order, so the reader can match units by their position within a system.
        ''' Row numbers keep counting across systems rather than restarting.
        ''' </summary>
        Public Overrides Function Export() As Boolean
            Dim ret As Boolean = False

            Try
                ' Row 1 gets the enum names at column value + 1, and every SetData below adds the
                ' same + 1 so each cell lands under its header.
                SetHeader(GetType(TextImportDialog.OutdoorUnitIndexes))

                Dim row As Integer = 2
                For Each ts As TubingSystem In _root.ActiveDocument.TubingSystems
                    For index As Integer = 0 To ts.OutdoorUnits.Count - 1
                        Dim unit As OutdoorUnit = ts.OutdoorUnits.ItemAt(index)
                        SetData(row, TextImportDialog.OutdoorUnitIndexes.系統番号 + 1, SystemNumberText(ts))
                        SetData(row, TextImportDialog.OutdoorUnitIndexes.図番 + 1, unit.DrawingNumber)
                        SetData(row, TextImportDialog.OutdoorUnitIndexes.品番 + 1, unit.Master.ModelName)
                        ' Horse power keeps up to two decimals and drops trailing zeros, so 10 is
                        ' written "10" and 8.25 is written "8.25".
                        SetData(row, TextImportDialog.OutdoorUnitIndexes.馬力 + 1, unit.Master.HorsePower.ToString("0.##"))
                        SetData(row, TextImportDialog.OutdoorUnitIndexes.ボールバルブ + 1, unit.Ballvalve.ToString)
                        SetData(row, TextImportDialog.OutdoorUnitIndexes.水量 + 1, unit.WaterFlow.ToString("0"))
                        row += 1
                    Next
                Next

                ret = Save()
            Catch ex As Exception
                ' This catches failures while reading the document. Save shows its own message and
                ' returns False on a write error, so either way the result is False.
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            Return ret
        End Function
    End Class
End Namespace
