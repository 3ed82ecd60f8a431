Imports Belsara.DocumentObjects
Imports Belsara.DialogObjects
Imports Talvato.SpgGlobalModule

Namespace TextExportObjects
    ''' <summary>
    ''' 系統の一覧を、テキスト取り込み（TextImportDialog.SystemIndexes）の列順で出力する。
    ''' </summary>
    Friend Class TextExportTubingSystems
        Inherits TextExportObjectBase

        Public Sub New(ByVal root As Root, ByVal fileName As String)
            MyBase.New(root, fileName)
        End Sub

        ''' <summary>
        ''' Each tubing system gets one row, in document order, starting under the header at row 2.
        ''' Each column is the SystemIndexes value + 1, matching the columns SetHeader wrote.
        ''' </summary>
        Public Overrides Function Export() As Boolean
            Dim ret As Boolean = False

            Try
                SetHeader(GetType(TextImportDialog.SystemIndexes))

                Dim row As Integer = 2
                For Each ts As TubingSystem In _root.ActiveDocument.TubingSystems
                    ' The order of these calls does not decide the layout. Cells are keyed by
                    ' column, and Save writes each row from column 1 up to its highest set column,
                    ' leaving gaps empty.
                    SetData(row, TextImportDialog.SystemIndexes.系統番号 + 1, SystemNumberText(ts))
                    SetData(row, TextImportDialog.SystemIndexes.系統名称 + 1, ts.Text)
                    ' Only the 冷房 capacity ratio is written, with two decimals, so 1.054 becomes
                    ' "1.05".
                    SetData(row, TextImportDialog.SystemIndexes.容量比 + 1, ts.CapacityRatio(CoolHeatKeys.冷房).ToString("0.00"))
                    ' Temperatures keep one decimal, while relative humidity is rounded to a whole
                    ' number: 26.94 gives "26.9" and 47.6 gives "48".
                    SetData(row, TextImportDialog.SystemIndexes.夏季DB + 1, ts.Temperature.DB.Summer.ToString("0.0"))
                    SetData(row, TextImportDialog.SystemIndexes.夏季WB + 1, ts.Temperature.WB.Summer.ToString("0.0"))
                    SetData(row, TextImportDialog.SystemIndexes.夏季RH + 1, ts.Temperature.RH.Summer.ToString("0"))
                    SetData(row, TextImportDialog.SystemIndexes.冬季DB + 1, ts.Temperature.DB.Winter.ToString("0.0"))
                    SetData(row, TextImportDialog.SystemIndexes.冬季WB + 1, ts.Temperature.WB.Winter.ToString("0.0"))
                    SetData(row, TextImportDialog.SystemIndexes.冬季RH + 1, ts.Temperature.RH.Winter.ToString("0"))
                    ' Water temperatures and the water flow are written as whole numbers.
                    ' Elevation, MeasureCoefficient, AntiFreezeSolution and the MinRoomDimension
                    ' values keep one decimal.
                    SetData(row, TextImportDialog.SystemIndexes.夏季水温 + 1, ts.WaterTemp.Summer.ToString("0"))
                    SetData(row, TextImportDialog.SystemIndexes.冬期水温 + 1, ts.WaterTemp.Winter.ToString("0"))
                    SetData(row, TextImportDialog.SystemIndexes.高低差 + 1, ts.Elevation.ToString("0.0"))
                    SetData(row, TextImportDialog.SystemIndexes.相当長係数 + 1, ts.MeasureCoefficient.ToString("0.0"))
                    SetData(row, TextImportDialog.SystemIndexes.不凍液濃度 + 1, ts.AntiFreezeSolution.ToString("0.0"))
                    SetData(row, TextImportDialog.SystemIndexes.室寸法縦 + 1, ts.MinRoomDimensionLength.ToString("0.0"))
                    SetData(row, TextImportDialog.SystemIndexes.室寸法横 + 1, ts.MinRoomDimensionWidth.ToString("0.0"))
                    SetData(row, TextImportDialog.SystemIndexes.室寸法高さ + 1, ts.MinRoomDimensionHeight.ToString("0.0"))
                    SetData(row, TextImportDialog.SystemIndexes.水量 + 1, ts.WaterFlow.ToString("0"))
                    row += 1
                Next

                ' Save shows its own message and returns False on a write error, so this Catch
                ' only sees failures while reading the document.
                ret = Save()
            Catch ex As Exception
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            Return ret
        End Function
    End Class
End Namespace
