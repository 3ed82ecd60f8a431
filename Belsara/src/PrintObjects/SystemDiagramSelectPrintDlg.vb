' Prints a landscape list of the errors in each tubing system of the document, and sets up drawing
' pages for printing a system diagram. On each page, PrintPageEventHandler measures the normal
' font and gets the drawing area, then calls ShowError. ShowError draws the title and subject,
' then walks systems and their errors starting from two stored indices. It returns False as soon
' as the next entry will not fit, so the next page resumes at that entry. PrintingSdoWrapper sets
' a square paper size from a print item's block count and adds pages with undo turned off.
Namespace PrintObjects

#Region " PrintErrorList "

  Friend Class PrintErrorList
    Inherits PrintDocumentBase

#Region " Enum ColumnKeys "

    Private Enum ColumnKeys
      系統名
      内容
    End Enum

#End Region

#Region " Fields "
    Private _drawArea As RectangleF
    Private _textSize As SizeF
    Private _currentY As Single
    Private _currentX As Single
    Private _normalFontWidth As Single
    Private _normalFontHeight As Single
    Private _tempStr As String

    ''' <summary>
    ''' Together with _errorListIndex, marks the first entry not yet printed, and the value survives
    ''' between PrintPage calls. Both are used directly as loop counters in ShowError, so an early
    ''' Return leaves them pointing at the entry that did not fit.
    ''' </summary>
    Private _systemIndex As Integer = 0
    Private _errorListIndex As Integer = 0
    Private _documentNames As SortedList(Of Integer, String) = Nothing
#End Region

#Region " Constructor "

    Public Sub New(ByVal root As Root)
      MyBase.New(root, root.TextManager.GetText(TextResourceKeys.印刷_エラーリスト))
      Me._documentNames = New SortedList(Of Integer, String)
      ' Set on the default page settings, so every page of this document prints in landscape.
      Me._pd.DefaultPageSettings.Landscape = True
      Me._systemIndex = 0
      Me._errorListIndex = 0
    End Sub

#End Region

#Region " Public Methods "

    Protected Overrides Sub PrintPageEventHandler(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
      Me._pageNumber += 1
      ' The size of "M" in the normal font is the layout unit for all indents and line steps on
      ' this page.
      Me._textSize = e.Graphics.MeasureString("M", Me._normalFont)
      Me._normalFontWidth = Me._textSize.Width
      Me._normalFontHeight = Me._textSize.Height
      Me._drawArea = Me.GetDrawArea(e)

      ' True means everything has been drawn. The indices go back to zero so that a later print or
      ' preview starts from the first system. In preview mode the page count is reset as well.
      If Me.ShowError(e) Then
        '最終ページ
        e.HasMorePages = False
        Me._systemIndex = 0
        Me._errorListIndex = 0
        If Me._outputMode = PrintDocumentBase.OutputModes.Preview Then
          Me.ResetPageCount()
        End If
      Else
        '次ページがある
        e.HasMorePages = True
      End If
    End Sub

    Private Function ShowError(ByVal e As System.Drawing.Printing.PrintPageEventArgs) As Boolean
      Dim g As Graphics = e.Graphics
      Dim str As String = ""
      Dim errorCount As Integer = 0
      Dim columnInfos As SortedList(Of ColumnKeys, ColumnInfo) = New SortedList(Of ColumnKeys, ColumnInfo)
      ' The name column starts five character widths in from the left edge and is 5% of the area
      ' wide, and the content column follows it at 60%. The drawing below uses only the name
      ' column's Left.
      Dim colInfo As ColumnInfo = New ColumnInfo(Me._drawArea.Left + Me._normalFontWidth * 5.0!, Me._drawArea.Width * 0.05!)
      columnInfos.Add(ColumnKeys.系統名, colInfo)
      colInfo = New ColumnInfo(colInfo.Right, Me._drawArea.Width * 0.6!)
      columnInfos.Add(ColumnKeys.内容, colInfo)

      'タイトルを印刷
      str = Me._root.TextManager.GetText(TextResourceKeys.印刷_エラーリスト, TestResourceOffsetKeys.Base, 21)
      Me._textSize = g.MeasureString(str, Me._titleFont)
      g.DrawString(str, Me._titleFont, System.Drawing.Brushes.Black, Me._drawArea.Left, Me._drawArea.Top)
      ' Moves below the title, then leaves one blank normal-font line.
      Me._currentY = Me._drawArea.Top + Me._titleFont.Height + Me._normalFontHeight

      '件名を印刷
      str = Me._root.TextManager.GetFormattedText(50922, Me._root.ActiveDocument.Properties.SubjectName)
      Me._textSize = g.MeasureString(str, Me._normalFont)
      g.DrawString(str, Me._normalFont, System.Drawing.Brushes.Black, Me._drawArea.Left, Me._currentY)
      Me._currentY += Me._normalFontHeight * 2.0!

      ' The total error count across all systems decides between drawing the list and drawing the
      ' "error not found." line.
      For Each sys As DocumentObjects.TubingSystem In Me._document.TubingSystems
        errorCount += sys.ErrorLists.Count
      Next

      If errorCount > 0 Then
        For Me._systemIndex = Me._systemIndex To Me._document.TubingSystems.Count - 1
          ' This is reset for each system on each page, so a system that continues onto a new page
          ' gets its header printed again there.
          Dim isExist As Boolean = False
          Dim tubingSystem As DocumentObjects.TubingSystem = Me._document.TubingSystems.ItemAt(Me._systemIndex)
          For Me._errorListIndex = Me._errorListIndex To tubingSystem.ErrorLists.Count - 1
            Dim errorList As DocumentObjects.ErrorListItem = tubingSystem.ErrorLists.ItemAt(Me._errorListIndex)

            ' Estimates the entry's height in lines. For example, a message of 2 lines plus a
            ' sub-message of 3 lines gives 5. If currentY plus 5 line heights passes the bottom,
            ' the page ends and this entry moves to the next page.
            Dim errLines() As String = Split(errorList.ErrorMessage, vbCrLf)
            Dim listCount As Integer = errLines.Length
            If errorList.SubMessage.Length > 0 Then
              Dim subLines() As String = Split(errorList.SubMessage, vbCrLf)
              listCount += subLines.Length
            End If
            If Me._currentY + (Me._normalFontHeight * listCount) > Me._drawArea.Bottom Then
              Return False
            End If

            If isExist = False Then
              isExist = True
              ' The number comes from the system's position in its owning collection and uses two
              ' digits, so the third system reads "[03] ".
              str = "[" + (tubingSystem.OwnerCollection.IndexOf(tubingSystem) + 1).ToString("00") + "] " + tubingSystem.Text
              g.DrawString(str, Me._normalFont, Brushes.Black, columnInfos(ColumnKeys.系統名).Left, Me._currentY)
              Me._currentY += Me._normalFontHeight + Me._normalFontHeight / 4.0!
            End If

            ' For both limit-concentration types, a fixed phrase is drawn in place of the
            ' ErrorMessage lines, and any sub-message lines are indented four character widths.
            If errorList.ErrorTypeKey = DocumentObjects.ErrorListTypeKeys.限界濃度 _
            OrElse errorList.ErrorTypeKey = DocumentObjects.ErrorListTypeKeys.限界濃度_最下層階 Then
              str = "(" + (Me._errorListIndex + 1).ToString() + ") " _
                    + If(errorList.ErrorTypeKey = DocumentObjects.ErrorListTypeKeys.限界濃度, Me._root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 49), Me._root.TextManager.GetText(TextResourceKeys.MSG_エラーチェック関連, 50))
              str = str + "で基準値を超えています。"
              g.DrawString(str, Me._normalFont, Brushes.Black, columnInfos(ColumnKeys.系統名).Left + Me._normalFontWidth * 2.0!, Me._currentY)
              Me._currentY += Me._normalFontHeight
              If errorList.SubMessage.Length > 0 Then
                Dim subLines() As String = Split(errorList.SubMessage, vbCrLf)
                For i As Integer = 0 To subLines.Length - 1
                  g.DrawString(subLines(i), Me._normalFont, Brushes.Black, columnInfos(ColumnKeys.系統名).Left + Me._normalFontWidth * 4.0!, Me._currentY)
                  Me._currentY += Me._normalFontHeight
                Next
              End If
              Me._currentY += Me._normalFontHeight / 4.0!
              ' Skips the general drawing below, since this entry is already complete.
              Continue For
            End If

            str = "(" + (Me._errorListIndex + 1).ToString() + ") "
            ' The prefix width is measured so that every message line lines up just after the "(n)
            ' " number.
            Dim szIndex As SizeF = g.MeasureString(str, Me._normalFont)
            g.DrawString(str, Me._normalFont, Brushes.Black, columnInfos(ColumnKeys.系統名).Left + Me._normalFontWidth * 2.0!, Me._currentY)
            For Each errLine As String In errLines
              g.DrawString(errLine, Me._normalFont, Brushes.Black, columnInfos(ColumnKeys.系統名).Left + Me._normalFontWidth * 2.0! + szIndex.Width, Me._currentY)
              Me._currentY += Me._normalFontHeight
            Next

            If errorList.SubMessage.Length > 0 Then
              Dim subLines() As String = Split(errorList.SubMessage, vbCrLf)
              For i As Integer = 0 To subLines.Length - 1
                g.DrawString(subLines(i), Me._normalFont, Brushes.Black, columnInfos(ColumnKeys.系統名).Left + Me._normalFontWidth * 4.0!, Me._currentY)
                Me._currentY += Me._normalFontHeight
              Next
            End If
            Me._currentY += Me._normalFontHeight / 4.0!
          Next
          ' Adds a blank line after a system that has errors. Systems with no errors add no space.
          If tubingSystem.ErrorLists.Count > 0 Then
            Me._currentY += Me._normalFontHeight
          End If
          ' The next system starts from its first error. Without this reset, the stored index from
          ' a resumed page would skip errors in later systems.
          Me._errorListIndex = 0
        Next
      Else
        str = "error not found."
        Me._textSize = g.MeasureString(str, Me._normalFont)
        g.DrawString(str, Me._normalFont, System.Drawing.Brushes.Black, Me._drawArea.Left, Me._currentY)
        Me._currentY += Me._normalFontHeight
      End If
      ' Reached both when every entry has been drawn and when there are no errors at all.
      Return True
    End Function
#End Region

  End Class

#End Region

End Namespace

#Region " PrintingSdoWrapper "

Namespace PrintObjects
  Friend Class PrintingSdoWrapper
    Inherits SdoWrapperBase

#Region " Fields "
    Private _printItem As DocumentObjects.SystemDiaglamPrintItem = Nothing
#End Region

#Region " Constructor "

    Public Sub New(ByVal root As Root, ByVal printItem As DocumentObjects.SystemDiaglamPrintItem)
      MyBase.New(root)
      Me._printItem = printItem
    End Sub

#End Region

#Region " Public Methods "

    Protected Overrides Sub InitializeSdoPageBackGround(ByVal page As DrawingObjects.SdoPage)
      ' Both sides use BlockCount, so the paper is square at 200 units per block. For example, a
      ' BlockCount of 3 gives 600 × 600.
      Dim l As Integer = Me._printItem.BlockCount
      Dim t As Integer = Me._printItem.BlockCount
      Dim w As Double = 200 * l
      Dim h As Double = 200 * t

      page.PaperOriginalSize = New Size(CInt(w), CInt(h))
    End Sub

    ''' <summary>
    ''' Adds a page to the underlying drawing object and clears its Tag. It then attaches the page
    ''' to the given container, disables its undo buffer and runs the base InitializeSdoPage before
    ''' returning the page.
    ''' </summary>
    Public Overloads Function AddSdoPage(ByVal container As Control) As DrawingObjects.SdoPage
      Dim currentPage As DrawingObjects.SdoPage = Nothing

      currentPage = Me._sdo.Pages.Add
      currentPage.Tag = Nothing
      currentPage.OwnerContainer = container
      currentPage.UndoBuffers.Enabled = False

      Me.InitializeSdoPage(currentPage)

      Return currentPage
    End Function

#End Region

  End Class

End Namespace
#End Region
