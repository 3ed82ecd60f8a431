' Builds and prints the notes block of a system diagram page. It first checks whether any used
' tubing system counts as building multi. It then reads one note per used diagram type from the
' master database's Notes table and adds extra wiring lines when building multi applies. Renewal
' piping messages then replace or extend the text, which is measured, drawn inside _infoArea and
' framed. It moves _currentY down so later drawing starts below the frame.
Imports System.Data.OleDb
Imports Talvato.SpgGlobalModule
Imports Belsara.DocumentObjects
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects

Namespace PrintObjects

Partial Class PrintSystemDiagram
    Inherits PrintDocumentBase

    Private Sub SetNote(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Becomes True if at least one used tubing system passes IsBuildingMulti, and is never
        ' reset afterwards.
        Dim buildingMulti As Boolean = False '3.0.0:ビル用マルチ判定
        For i As Integer = 0 To _usedTubingSystems.Count - 1
            Dim ts As TubingSystem = _usedTubingSystems.Values(i)

            '3.0.0:ビル用マルチ(ビル,設置スペース,ビルマルチ)の判定
            If IsBuildingMulti(ts.OutdoorUnitDivision) Then buildingMulti = True

        Next

        With e.Graphics
            Dim noteText As String = ""
            Dim noteArea As RectangleF
            Dim noteAreaSize As SizeF
            Dim noteFormat As StringFormat

            '図面建物用補足情報
            Dim con As OleDbConnection = FixedDatas.GetMasterDatabaseConnection
            con.Open()
            ' Walks the enum values in numeric order, so the notes print in that order; types not
            ' in _usedDiagrams are skipped.
            For i As InputModeTypes = InputModeTypes.冷媒配管 To InputModeTypes.ドレン排水
                If Not _usedDiagrams.Contains(i) Then Continue For

                Dim master As New OleDbDataAdapter("SELECT * FROM [Notes] WHERE [Key] = " & CInt(i).ToString, con)
                Dim dataSet As New DataSet
                master.Fill(dataSet)
                Dim dataTable As DataTable = dataSet.Tables(0)
                ' Each used key needs a row in Notes, because only the first row is read and
                ' Rows(0) throws when there is none.
                Dim row As DataRow = dataTable.Rows(0)

                ' A line break is added only between notes, so the text never starts with an empty
                ' line.
                If noteText.Length > 0 Then noteText &= vbNewLine
                '3.0.0:電源配線
                If i = InputModeTypes.電源配線 Then
                    If buildingMulti Then noteText &= "・"
                End If

                noteText &= row("Note").ToString
                '3.0.0:電源配線
                If i = InputModeTypes.電源配線 Then
                    If buildingMulti Then noteText &= vbNewLine & "・ビル用マルチ組合せ室外機は個別電源配線を推奨しています。" & vbNewLine & "　組合せ室外機を１電源配線にする場合は、プルボックス等を使用して配線してください。" & vbNewLine & "　配線方法は技術資料等で確認してください。"
                End If
                Continue For
            Next
            con.Close()

            '設置現場参照(可能性)
            '1.7.0リニューアル
            If _usedDiagrams.Contains(InputModeTypes.冷媒配管) Then
                Dim cnt As Integer = 0
                Dim addmessage As String = "・分岐後主管サイズは、主管サイズを超えないこと。" & vbNewLine & "・既設の冷媒配管は第1種冷媒配管もしくはそれ以上の設計圧力であること。" & vbNewLine & "・分岐管の最高使用圧力は3.3MPa以上であること。または、当社純正品であること。" & vbNewLine & "  純正品を使用する場合は下記の継手種類品番を参照ください。"
                For Each keyTubingSystem As KeyValuePair(Of Integer, TubingSystem) In _usedTubingSystems
                    If keyTubingSystem.Value.OperationMode = OperationModeKeys.リニューアル Then
                        cnt += 1
                    End If
                Next
                ' With 3 systems all in renewal mode, cnt is 3 and the message replaces every note
                ' gathered; with 1 of 3 it is appended under a heading; with 0 nothing changes.
                ' With no systems, 0 equals Count and the text is still replaced.
                If cnt = _usedTubingSystems.Count Then
                    noteText = addmessage
                ElseIf cnt > 0 AndAlso cnt < _usedTubingSystems.Count Then
                    noteText &= vbNewLine & "※リニューアル判定時" & vbNewLine & addmessage
                End If
            End If

            _currentY += _normalFontHeight / 2
            _currentX = _infoArea.Left
            ' Leaves half a character's width on each side and gives the measurement ten normal
            ' line heights.
            noteAreaSize = New SizeF(_infoArea.Width - (_normalFontWidth / 2 * 2), _normalFontHeight * 10)
            noteFormat = New StringFormat()
            noteFormat.Trimming = StringTrimming.Word
            _textSize = .MeasureString(noteText, _normalFont, noteAreaSize, noteFormat)
            noteArea = New RectangleF(_currentX + _normalFontWidth / 2, _currentY + _normalFontMarginTop, _infoArea.Width - (_normalFontWidth / 2 * 2), _textSize.Height)
            .DrawString(noteText, _normalFont, Brushes.Black, noteArea, noteFormat)
            noteFormat.Dispose()

            Dim topLine As Single = _currentY
            ' Adds the top margin twice to the text height, and the frame below spans from topLine
            ' to this line.
            _currentTableUnderLine = _currentY + _textSize.Height + (_normalFontMarginTop * 2)

            .DrawRectangle(_linePen, _infoArea.Left, topLine, _infoArea.Width, _currentTableUnderLine - topLine)

            _currentY = _currentTableUnderLine
        End With
    End Sub
End Class

End Namespace
