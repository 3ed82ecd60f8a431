' A dialog that collects a project name, notes, mains frequency, gas type and block count, either
' for a new file or, when showProperty is set, prefilled from the active document's properties.
' The constructor records the mode and sets the title and help topic. The Load handler fills the
' combo boxes, then picks the preset values.
Namespace DialogObjects
Friend Class filePropertyDialog
    Inherits DialogBase

    Private _showProperty As Boolean = False

    Public Sub New(ByVal root As Root, Optional ByVal showProperty As Boolean = False)
        MyBase.New(root)

        InitializeComponent()

        InitializeForm()

        _showProperty = showProperty

        root.TextManager.InitializeWindow(Me)

        ' Starts as Cancel, so closing the dialog without confirming reports Cancel.
        DialogResult = DialogResult.Cancel

        If showProperty Then
            Me.Text = _root.TextManager.GetText(TextResourceKeys.画面_物件新規作成, TestResourceOffsetKeys.Base, 1)
        End If

        root.SetHelpTopic(Me, HelpTopicIDs.物件ファイル_新規ファイル)


    End Sub

    Private Sub filePropertyDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Item order matters: index 0 is 50Hz and index 1 is 60Hz, as used below.
        frequencyComboBox.Items.Add("50Hz")
        frequencyComboBox.Items.Add("60Hz")

        For index As Integer = 0 To FixedDataObjects.FixedDatas.GasTypes.Count - 1
            gasTypeComboBox.Items.Add(FixedDataObjects.FixedDatas.GasTypes(index))
        Next

        If _showProperty And Not _root.ActiveDocument Is Nothing Then
            projectNameTextBox.Text = _root.ActiveDocument.Properties.SubjectName
            notesTextBox.Text = _root.ActiveDocument.Properties.SubjectNote

            ' Any Cycle other than Hz50 selects 60Hz.
            frequencyComboBox.SelectedIndex = If(_root.ActiveDocument.Properties.Cycle = DocumentObjects.CycleKeys.Hz50, 0, 1)
            gasTypeComboBox.Text = _root.ActiveDocument.Properties.GasTypeName
            blockSizeNumericUpDown.Value = _root.ActiveDocument.Properties.DefaultBlockCount
        Else
            ' The configured frequency is used directly as an index, so 0 gives 50Hz.
            frequencyComboBox.SelectedIndex = _root.AppConfig.DefaultFrequency
            ' FindString returns -1 when no item starts with the configured name, leaving no gas
            ' type selected.
            gasTypeComboBox.SelectedIndex = gasTypeComboBox.FindString(_root.AppConfig.DefaultGasType)
            blockSizeNumericUpDown.Value = 9

        End If
    End Sub

End Class
End Namespace
