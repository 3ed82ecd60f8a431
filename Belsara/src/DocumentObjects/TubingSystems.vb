' Keeps the document's tubing systems as a keyed collection. It creates new systems with an empty
' text, generates names that don't clash, tracks which system is active and runs each system's
' error check. Removing a system first detaches it from the document's system-diagram print items,
' so no print detail keeps pointing at it, and only then removes it from the collection.
Namespace DocumentObjects
    Friend Class TubingSystems : Inherits DocumentDataCountKeyCollectionBase(Of TubingSystems, TubingSystem)
        Sub New(document As Document)
            MyBase.New(document)
        End Sub

        Protected Overrides Function CreateItem(key As Integer) As Object
            ' Each new item gets the requested key and an empty text, and this collection is
            ' passed to it.
            CreateItem = New TubingSystem(Me, key, "")
        End Function
        ''' <summary>
        ''' 指定された文字列と重複しないユニークなテキストを生成して返します
        ''' </summary>
        ''' <param name="prefixText">基本文字列</param>
        Public Overrides Function GetUniqueText(prefixText As String) As String
            GetUniqueText = prefixText
            ' A trailing digit is forced so that NumberIncrement has a number to advance. For
            ' example, "Pipe" becomes "Pipe1" before the first check, while "Pipe3" is kept as it
            ' is, and an empty prefix gets no digit.
            If GetUniqueText.Length > 0 Then
                If "0123456789".IndexOf(Right(GetUniqueText, 1), 0) < 0 Then GetUniqueText &= "1"
            End If
            ' The loop runs until ItemOfText finds no item with the candidate text, so the result
            ' matches no existing item's text. If the first candidate is free, it is returned
            ' unchanged.
            Do While ItemOfText(GetUniqueText) IsNot Nothing
                GetUniqueText = Belsara.Utilitys.TextTools.NumberIncrement(GetUniqueText)
            Loop
        End Function

        Public Event ActiveTubingSystemChanged(ByVal activeSystem As TubingSystem)
        Private _activeSystem As TubingSystem = Nothing
        Public Property ActiveSystem() As TubingSystem
            Get
                Return _activeSystem
            End Get
            Set(ByVal value As TubingSystem)
                ' The event fires only when a different instance is assigned. Assigning the
                ' current system again raises nothing, and clearing it to Nothing raises the event
                ' with Nothing.
                If value IsNot _activeSystem Then
                    _activeSystem = value
                    RaiseEvent ActiveTubingSystemChanged(_activeSystem)
                End If
            End Set
        End Property
        Public Sub ErrorCheck(Optional ByVal errorCheckRange As ErrorCheckRangeKeys = ErrorCheckRangeKeys.All)
            Dim ts As TubingSystem
            For Each ts In Me : ts.ErrorCheck(errorCheckRange) : Next
        End Sub
        Public Sub SortByOrder()
        End Sub

        Public Overrides Sub Remove(item As TubingSystem)
            Dim success As Boolean = False
            Dim ii As Integer = 0
            ' A collection must not be changed while For Each walks it, so each pass stops right
            ' after one removal and the outer loop starts the scan again. The loop ends after a
            ' pass that removes no detail.
            Do
                success = False
                For Each p As SystemDiaglamPrintItem In _document.SystemDiagramPrintItems
                    For Each d As PrintItemDetail In p.Details
                        If d.TubingSystem Is item Then
                            p.Details.Remove(d)
                            success = True
                            Exit For
                        End If
                    Next
                    ' A print item left with no details is also dropped from the document's list.
                    If p.Details.Count = 0 Then
                        _document.SystemDiagramPrintItems.Remove(p)
                    End If
                    If success Then Exit For
                Next
            Loop While success
            ' The base removal runs last, after the scan has taken the item out of the print
            ' details.
            MyBase.Remove(item)
        End Sub
    End Class
End Namespace
