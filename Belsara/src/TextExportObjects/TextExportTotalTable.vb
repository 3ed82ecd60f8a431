Imports Belsara.DocumentObjects

Namespace TextExportObjects
    ''' <summary>
    ''' 機種合計表：文書全体の室外機・室内機を品番ごとに数えて出力する（出てきた順）。
    ''' </summary>
    Friend Class TextExportTotalTable
        Inherits TextExportObjectBase

        '出力列
        Public Enum TotalTableColumns
            品番 = 1
            数量
        End Enum

        Public Sub New(ByVal root As Root, ByVal fileName As String)
            MyBase.New(root, fileName)
        End Sub

        ''' <summary>
        ''' Per-system counts from CountModels are merged into one list. A model used in several
        ''' systems gets a single row with the summed count, placed where it first appeared. For
        ''' example, systems giving [(A,2),(B,1)] and [(B,1),(C,1)] merge to A 2, B 2, C 1.
        ''' </summary>
        Public Overrides Function Export() As Boolean
            Dim ret As Boolean = False

            Try
                Dim counts As New List(Of KeyValuePair(Of String, Integer))
                For Each ts As TubingSystem In _root.ActiveDocument.TubingSystems
                    For Each item As KeyValuePair(Of String, Integer) In CountModels(ts)
                        AddCount(counts, item.Key, item.Value)
                    Next
                Next

                ' The header is set by hand because this enum starts at 1 and is used directly as
                ' the column. SetHeader would add 1 and push the headers to columns 2 and 3.
                SetData(1, TotalTableColumns.品番, TotalTableColumns.品番.ToString)
                SetData(1, TotalTableColumns.数量, TotalTableColumns.数量.ToString)
                Dim row As Integer = 2
                For Each item As KeyValuePair(Of String, Integer) In counts
                    SetData(row, TotalTableColumns.品番, item.Key)
                    SetData(row, TotalTableColumns.数量, item.Value.ToString)
                    row += 1
                Next

                ret = Save()
            Catch ex As Exception
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' 系統の室外機・室内機を品番ごとに数える（出てきた順）
        ''' </summary>
        Friend Shared Function CountModels(ByVal ts As TubingSystem) As List(Of KeyValuePair(Of String, Integer))
            ' Outdoor units are counted before indoor units, so the list order follows that. A
            ' model name found in both lists shares one entry.
            Dim counts As New List(Of KeyValuePair(Of String, Integer))
            For index As Integer = 0 To ts.OutdoorUnits.Count - 1
                AddCount(counts, ts.OutdoorUnits.ItemAt(index).Master.ModelName, 1)
            Next
            For index As Integer = 0 To ts.IndoorUnits.Count - 1
                AddCount(counts, ts.IndoorUnits.ItemAt(index).Master.ModelName, 1)
            Next
            Return counts
        End Function

        ''' <summary>
        ''' A KeyValuePair cannot be changed in place, so a match is replaced by a new pair at the
        ''' same index, which keeps first-seen order. A name that is not found is appended with the
        ''' given count.
        ''' </summary>
        Private Shared Sub AddCount(ByVal counts As List(Of KeyValuePair(Of String, Integer)), ByVal modelName As String, ByVal count As Integer)
            For index As Integer = 0 To counts.Count - 1
                If counts(index).Key = modelName Then
                    counts(index) = New KeyValuePair(Of String, Integer)(modelName, counts(index).Value + count)
                    Return
                End If
            Next
            counts.Add(New KeyValuePair(Of String, Integer)(modelName, count))
        End Sub
    End Class
End Namespace
