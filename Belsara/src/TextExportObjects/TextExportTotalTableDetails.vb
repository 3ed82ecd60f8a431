Imports Belsara.DocumentObjects

Namespace TextExportObjects
    ''' <summary>
    ''' 機種合計表（系統別）：系統ごとに室外機・室内機を品番ごとに数えて出力する。
    ''' </summary>
    Friend Class TextExportTotalTableDetails
        Inherits TextExportObjectBase

        '出力列
        Public Enum TotalTableDetailsColumns
            系統番号 = 1
            系統名称
            品番
            数量
        End Enum

        Public Sub New(ByVal root As Root, ByVal fileName As String)
            MyBase.New(root, fileName)
        End Sub

        ''' <summary>
        ''' Counts are not merged across systems here. Each system lists its own models, so a model
        ''' used in two systems appears on two rows.
        ''' </summary>
        Public Overrides Function Export() As Boolean
            Dim ret As Boolean = False

            Try
                ' The enum starts at 1, so each value is its own column and the header needs no +
                ' 1, unlike SetHeader.
                For Each col As TotalTableDetailsColumns In [Enum].GetValues(GetType(TotalTableDetailsColumns))
                    SetData(1, col, col.ToString)
                Next

                Dim row As Integer = 2
                For Each ts As TubingSystem In _root.ActiveDocument.TubingSystems
                    For Each item As KeyValuePair(Of String, Integer) In TextExportTotalTable.CountModels(ts)
                        ' The system number and name are repeated on every row of the system. A
                        ' system with no units writes no rows.
                        SetData(row, TotalTableDetailsColumns.系統番号, SystemNumberText(ts))
                        SetData(row, TotalTableDetailsColumns.系統名称, ts.Text)
                        SetData(row, TotalTableDetailsColumns.品番, item.Key)
                        SetData(row, TotalTableDetailsColumns.数量, item.Value.ToString)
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
