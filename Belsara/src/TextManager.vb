' Loads every row of the Text table from a Jet database in the application's MasterData folder
' into an in-memory map from text resource ID to string, then serves lookups and pushes those
' strings and fonts into Windows Forms controls whose Tag holds an ID. Construction does all the
' loading, and Ready reports whether it finished. The GetText overloads all compute a numeric ID
' and fall back to an empty string. InitializeWindow must run before InitializeControl: it reads
' the font settings from the same table into fields that InitializeControl then applies while the
' window's control tree is walked recursively.
Option Explicit On

Imports System.Data.OleDb

Public Class TextManager : Implements IDisposable

    Private _root As Root = Nothing

    ''' <summary>
    ''' Placeholder prefix for GetFormattedText; the 1-based argument position is appended, so the
    ''' first argument replaces "$$1".
    ''' </summary>
    Private Const _replaceBaseChar As String = "$$"
    Private Const _providerName As String = "Microsoft.Jet.OLEDB.4.0"
    Private Const _textDataBaseFileName As String = "spgdstxt(japanese_Melbetec).mdb"

    ''' <summary>
    ''' Filled only by the constructor; when IDs repeat, the first row read wins.
    ''' </summary>
    Private ReadOnly _dic As New Dictionary(Of TextResourceKeys, String)
    ''' <summary>
    ''' Set only after the reader loop completes without an exception.
    ''' </summary>
    Private _ready As Boolean = False

    Private _textFieldName As String = "Text"

    ''' <summary>
    ''' Fixed-font settings stay empty and zero until InitializeWindow reads them; InitializeControl
    ''' uses whatever is here at the time.
    ''' </summary>
    Private _fontName As String = ""
    Private _fontSize As Single = 0.0F

    Private _pFontName As String = ""
    Private _pFontSize As Single = 0.0F

    Private _languageKey As LanguageKeys = LanguageKeys.Japanese
    ''' <summary>
    ''' Opens the database, reads every row, and closes it again within the constructor, so no
    ''' connection is held afterwards.
    ''' </summary>
    Sub New(Optional ByVal languageKey As LanguageKeys = LanguageKeys.Japanese)
        _textFieldName = "Text"
        _languageKey = languageKey

        '言語別マスタから該当言語のテキストを取得する
        Dim cn As New OleDbConnection("Provider=" & _providerName & ";Data Source=" & Application.StartupPath & "\MasterData\" & _textDataBaseFileName & ";")
        ' Any failure while opening or reading shows the message and leaves Ready False; rows
        ' added before the failure stay in the map.
        Try
            cn.Open()
            Dim cm As New OleDbCommand("SELECT * FROM [Text]", cn)
            Dim dr As OleDbDataReader = cm.ExecuteReader()
            While (dr.Read())
                ' A repeated ID keeps the earlier text and reports the later row in a message box
                ' instead of throwing from Dictionary.Add.
                If _dic.ContainsKey(DirectCast(dr("ID"), TextResourceKeys)) = False Then
                    _dic.Add(DirectCast(dr("ID"), TextResourceKeys), CStr(dr(_textFieldName)))
                Else
                    MessageBox.Show("this id is invalid." & vbCrLf & dr("ID").ToString & ":" & CStr(dr(_textFieldName)), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End While
            _ready = True

            cn.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName)
        Finally

            ' Runs whether or not loading succeeded, so the connection is released on both paths.
            cn.Dispose()
        End Try

    End Sub

    Public ReadOnly Property Ready As Boolean
        Get
            Return _ready
        End Get
    End Property

    Public ReadOnly Property LanguageKey As LanguageKeys
        Get
            Return _languageKey
        End Get
    End Property

    ''' <summary>
    ''' Adds the three values as plain integers; for example, a key of 1000 with an offset of 100
    ''' and an index of 3 gives ID 1103.
    ''' </summary>
    Public Function GetTextID(ByVal key As TextResourceKeys, ByVal offset As TestResourceOffsetKeys, ByVal index As Integer) As TextResourceKeys
        Return CType(key + offset + index, TextResourceKeys)
    End Function

    ''' <summary>
    ''' An unknown ID returns an empty string rather than throwing, so callers cannot tell a missing
    ''' entry from an empty text.
    ''' </summary>
    Public Function GetText(ByVal key As TextResourceKeys) As String
        If _dic.ContainsKey(key) = False Then
            Return ""
        End If

        Return _dic.Item(key)
    End Function

    Public Function GetText(ByVal key As TextResourceKeys, ByVal offset As TestResourceOffsetKeys) As String
        Return GetText(CType(key + offset, TextResourceKeys))
    End Function


    Public Function GetText(ByVal key As TextResourceKeys, ByVal offset As TestResourceOffsetKeys, ByVal index As Integer) As String
        Return GetText(CType(key + offset + index, TextResourceKeys))
    End Function

    Public Function GetText(ByVal key As Integer) As String
        Return GetText(CType(key, TextResourceKeys))
    End Function

    ''' <summary>
    ''' The integer is treated as an index on top of TestResourceOffsetKeys.Base, so the ID is key +
    ''' Base + offset.
    ''' </summary>
    Public Function GetText(ByVal key As TextResourceKeys, ByVal offset As Integer) As String
        Return GetText(key, TestResourceOffsetKeys.Base, offset)
    End Function

    Public Function GetFormattedText(ByVal key As Integer, ByVal ParamArray list() As String) As String
        Return GetFormattedText(CType(key, TextResourceKeys), list)
    End Function

    ''' <summary>
    ''' Looks up the text, then replaces each "$$n" with list(n-1); for example, "Copy $$1 to $$2"
    ''' with "a" and "b" becomes "Copy a to b".
    ''' </summary>
    Public Function GetFormattedText(ByVal key As TextResourceKeys, ByVal ParamArray list() As String) As String
        Dim ret As String = GetText(key)

        ' Empty or missing texts are returned unchanged; arguments whose placeholder does not
        ' occur are ignored.
        If ret.Length > 0 Then
            For i As Integer = 1 To list.Length
                Dim replaceWord As String = _replaceBaseChar & i.ToString
                If ret.IndexOf(replaceWord) >= 0 Then
                    ret = Replace(ret, replaceWord, list(i - 1))
                End If
            Next

        End If
        Return ret
    End Function

    Public Sub InitializeWindow(ByVal container As Control)
        ' Any error, such as a font size text that cannot convert to Single, ends the whole walk
        ' with a message; controls processed before the error keep their changes.
        On Error GoTo jmpError

        ' Font settings are re-read on every call, including each recursive call for a nested
        ' container.
        _fontName = GetText(TextResourceKeys.DefaultFixedFont)
        _fontSize = CType(GetText(TextResourceKeys.DefaultFixedFontSize), Single)
        _pFontName = GetText(TextResourceKeys.DefaultPropotionalFont)
        _pFontSize = CType(GetText(TextResourceKeys.DefaultPropotionalFontSize), Single)

        With container
            ' The container's caption is replaced only when it has a Tag, but its font is always
            ' set.
            If Len(.Tag) > 0 Then .Text = GetText(CType(.Tag, TextResourceKeys))
            .Font = New Font(_fontName, _fontSize)


            Dim ctrl As Control
            ' Each child is initialized by type first; a child that has its own children is then
            ' walked as a container, which sets its font again and may set its text from its Tag.
            For Each ctrl In .Controls
                InitializeControl(ctrl)
                If ctrl.Controls.Count > 0 Then
                    InitializeWindow(ctrl)
                End If

            Next
        End With

        Exit Sub
jmpError:
        MessageBox.Show(Err.Description)
    End Sub

    Public Sub InitializeControl(ByVal ctrl As Control)

        ' Dispatches on control type: ListView, TabControl and ToolStrip translate their
        ' sub-items, and all other controls are handled by Tag in the final branch.
        If TypeOf ctrl Is ListView Then
            With (CType(ctrl, ListView))
                .Font = New Font(_fontName, _fontSize)
                Dim lvHead As ColumnHeader
                For Each lvHead In .Columns
                    If Len(lvHead.Tag) > 0 Then
                        lvHead.Text = GetText(CType(lvHead.Tag, TextResourceKeys))
                    End If
                Next

                Dim lvItem As ListViewItem
                For Each lvItem In .Items
                    If Len(lvItem.Tag) > 0 Then
                        lvItem.Text = GetText(CType(lvItem.Tag, TextResourceKeys))
                    End If
                Next

                Dim lvGroup As ListViewGroup
                For Each lvGroup In .Groups
                    If Len(lvGroup.Tag) > 0 Then
                        lvGroup.Header = GetText(CType(lvGroup.Tag, TextResourceKeys))
                    End If
                Next

            End With
        ElseIf TypeOf ctrl Is TabControl Then
            With (CType(ctrl, TabControl))
                .Font = New Font(_fontName, _fontSize)
                Dim tbPage As TabPage
                For Each tbPage In .TabPages
                    If Len(tbPage.Tag) > 0 Then
                        tbPage.Text = GetText(CType(tbPage.Tag, TextResourceKeys))
                    End If
                Next
            End With
        ElseIf TypeOf ctrl Is ToolStrip Then
            With CType(ctrl, ToolStrip)
                Dim tsi As ToolStripItem
                Dim num As Integer
                For Each tsi In .Items
                    ' An item with no Tag or a non-numeric Tag uses ID 0.
                    num = 0
                    If tsi.Tag IsNot Nothing Then
                        num = Utilitys.ConvertValue.ToInt(tsi.Tag.ToString)
                    End If

                    If TypeOf tsi Is ToolStripButton Then
                        With CType(tsi, ToolStripButton)
                            ' Text is replaced only when the display style shows text; the tooltip
                            ' text is expected to hold a numeric ID and is translated only when it
                            ' parses to a positive number.
                            If .DisplayStyle = ToolStripItemDisplayStyle.Text Or .DisplayStyle = ToolStripItemDisplayStyle.ImageAndText Then
                                .Text = GetText(CType(num, TextResourceKeys))
                            End If
                            Dim tooltipNum As Integer = Utilitys.ConvertValue.ToInt(.ToolTipText)
                            If tooltipNum > 0 Then
                                tsi.ToolTipText = GetText(CType(tooltipNum, TextResourceKeys))
                            End If

                        End With
                    ElseIf TypeOf tsi Is ToolStripLabel Then
                        With CType(tsi, ToolStripLabel)
                            If .DisplayStyle = ToolStripItemDisplayStyle.Text Or .DisplayStyle = ToolStripItemDisplayStyle.ImageAndText Then
                                .Text = GetText(CType(num, TextResourceKeys))
                            End If
                            Dim tooltipNum As Integer = Utilitys.ConvertValue.ToInt(.ToolTipText)
                            If tooltipNum > 0 Then
                                tsi.ToolTipText = GetText(CType(tooltipNum, TextResourceKeys))
                            End If
                        End With

                    ElseIf TypeOf tsi Is ToolStripMenuItem Then
                        ' Menu items are handled recursively so that their drop-down items are
                        ' translated too.
                        InitializeMenuText(CType(tsi, ToolStripMenuItem))

                    End If

                Next

            End With
        Else
            ' Only tagged controls get the fixed font and a text; in a Label's text, "|" becomes a
            ' carriage return so that one resource string can span lines.
            If Len(ctrl.Tag) > 0 Then
                ctrl.Font = New Font(_fontName, _fontSize)

                Dim ctrlText As String = GetText(CType(ctrl.Tag, TextResourceKeys))
                If TypeOf ctrl Is Label Then
                    With CType(ctrl, Label)
                        If ctrlText.Contains("|") Then
                            ctrlText = Replace(ctrlText, "|", vbCr)
                        End If

                    End With
                End If
                ctrl.Text = ctrlText
            End If

            ' ListBox and ComboBox get the fixed font even when they have no Tag.
            If TypeOf ctrl Is ListBox Then
                With (CType(ctrl, ListBox))
                    .Font = New Font(_fontName, _fontSize)
                End With
            ElseIf TypeOf ctrl Is ComboBox Then
                With (CType(ctrl, ComboBox))
                    .Font = New Font(_fontName, _fontSize)
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Translates a menu item and then its sub-menu items; an untagged item stops the descent, so
    ''' its drop-down items are left as they are.
    ''' </summary>
    Private Sub InitializeMenuText(ByVal menu As ToolStripMenuItem)

        If Len(menu.Tag) > 0 Then
            menu.Text = GetText(CType(menu.Tag, TextResourceKeys))

            Dim t As Object
            For Each t In menu.DropDownItems
                If TypeOf t Is ToolStripMenuItem Then
                    InitializeMenuText(CType(t, ToolStripMenuItem))
                End If
            Next t

        End If

    End Sub

    ''' <summary>
    ''' A single-level variant that keeps the fonts in locals, sets the form's text whatever its
    ''' Tag, handles ToolBar button tooltips and top-level MenuStrip items, and does not recurse
    ''' into nested containers.
    ''' </summary>
    Public Sub InitializeWindow_Old(ByVal frm As Form)
        On Error GoTo jmpError

        Dim fontName As String = GetText(TextResourceKeys.DefaultFixedFont)
        Dim fontSize As Single = CType(GetText(TextResourceKeys.DefaultFixedFontSize), Single)
        Dim pFontName As String = GetText(TextResourceKeys.DefaultPropotionalFont)
        Dim pFontSize As Single = CType(GetText(TextResourceKeys.DefaultPropotionalFontSize), Single)

        With frm
            .Text = GetText(CType(.Tag, TextResourceKeys))
            .Font = New Font(fontName, fontSize)


            Dim ctrl As Control
            For Each ctrl In .Controls
                If TypeOf ctrl Is ListView Then
                    With (CType(ctrl, ListView))
                        .Font = New Font(fontName, fontSize)
                        Dim lvHead As ColumnHeader
                        For Each lvHead In .Columns
                            If Len(lvHead.Tag) > 0 Then
                                lvHead.Text = GetText(CType(lvHead.Tag, TextResourceKeys))
                            End If
                        Next

                        Dim lvItem As ListViewItem
                        For Each lvItem In .Items
                            If Len(lvItem.Tag) > 0 Then
                                lvItem.Text = GetText(CType(lvItem.Tag, TextResourceKeys))
                            End If
                        Next

                    End With
                ElseIf TypeOf ctrl Is TabControl Then
                    With (CType(ctrl, TabControl))
                        .Font = New Font(fontName, fontSize)
                        Dim tbPage As TabPage
                        For Each tbPage In .TabPages
                            If Len(tbPage.Tag) > 0 Then
                                tbPage.Text = GetText(CType(tbPage.Tag, TextResourceKeys))
                            End If
                        Next
                    End With
                ElseIf TypeOf ctrl Is ToolBar Then
                    With (CType(ctrl, ToolBar))

                        Dim tbButton As ToolBarButton
                        For Each tbButton In .Buttons
                            If Len(tbButton.Tag) > 0 Then
                                tbButton.ToolTipText = GetText(CType(tbButton.Tag, TextResourceKeys))
                            End If
                        Next

                    End With
                ElseIf TypeOf ctrl Is MenuStrip Then
                    With (CType(ctrl, MenuStrip))
                        ' Every top-level menu item's text is replaced with no Tag check.
                        .Text = GetText(CType(.Tag, TextResourceKeys))
                        Dim mi As ToolStripItem
                        For Each mi In .Items
                            mi.Text = GetText(CType(mi.Tag, TextResourceKeys))
                        Next
                    End With

                Else
                    If Len(ctrl.Tag) > 0 Then
                        ctrl.Font = New Font(fontName, fontSize)

                        Dim ctrlText As String = GetText(CType(ctrl.Tag, TextResourceKeys))
                        If TypeOf ctrl Is Label Then
                            With CType(ctrl, Label)
                                If ctrlText.Contains("|") Then
                                    ctrlText = Replace(ctrlText, "|", vbCr)
                                End If

                            End With
                        End If
                        ctrl.Text = ctrlText
                    End If

                    If TypeOf ctrl Is ListBox Then
                        With (CType(ctrl, ListBox))
                            .Font = New Font(fontName, fontSize)
                        End With
                    ElseIf TypeOf ctrl Is ComboBox Then
                        With (CType(ctrl, ComboBox))
                            .Font = New Font(fontName, fontSize)
                        End With
                    End If
                End If
            Next

        End With

        Exit Sub
jmpError:
        MessageBox.Show(Err.Description)
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' 冗長な呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only records disposal; nothing is held open after the constructor returns.
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
