' Dialog for choosing a power supply wiring type with two levels of radio buttons: a distance
' choice of under or over 80 meters, and a wire count of two or four inside a group box. Under 80
' meters maps to 3-wire whatever the group box holds. Over 80 meters enables the group box, and
' its selection decides between 2-wire and 4-wire. AllowTriple can disable the under-80 and
' four-wire options, moving any checked one to its alternative.
Imports Talvato.SpgGlobalModule

Namespace DialogObjects
Friend Class PowerSupplyWiringTypeSelectDialog

    ''' <summary>
    ''' 3線式が可能か？
    ''' </summary>
    ''' <remarks></remarks>
    Protected _allowTriple As Boolean = True

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="root">ルート</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal root As Root)
        MyBase.New(root)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

    ''' <summary>
    ''' 3線式が可能か？
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AllowTriple() As Boolean
        Get
            Return _allowTriple
        End Get
        Set(ByVal value As Boolean)
            _allowTriple = value

            ' With triple disallowed, the under-80 and four-wire options are both disabled, so
            ' over 80 meters with two-wire is the only selectable pair.
            Me.under80meterRadioButton.Enabled = _allowTriple
            Me.fourWireRadioButton.Enabled = _allowTriple

            If _allowTriple = False And Me.under80meterRadioButton.Checked = True Then
                Me.over80meterRadioButton.Checked = True
            End If

            If _allowTriple = False And Me.fourWireRadioButton.Checked = True Then
                Me.twoWireRadioButton.Checked = True
            End If

            ' This runs after the fallbacks above, so the group box matches the final distance
            ' choice.
            Me.wiringTypeGroupBox.Enabled = Me.over80meterRadioButton.Checked
        End Set
    End Property

    ''' <summary>
    ''' 電源配線方式区分
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PowerSupplyWiringTypeKey() As PowerSupplyWiringTypeKeys
        Get
            ' The distance choice is checked first. If neither under 80 meters nor two-wire is
            ' checked, 4-wire is returned; for example, over 80 meters with no wire radio checked
            ' yields 4-wire.
            If Me.under80meterRadioButton.Checked Then
                Return PowerSupplyWiringTypeKeys.電源配線3線式
            ElseIf Me.twoWireRadioButton.Checked Then
                Return PowerSupplyWiringTypeKeys.電源配線2線式
            Else
                Return PowerSupplyWiringTypeKeys.電源配線4線式
            End If
        End Get
        Set(ByVal keys As PowerSupplyWiringTypeKeys)
            Select Case keys
                ' Choosing 3-wire leaves the wire-count radios as they were; the group box is
                ' disabled below.
                Case PowerSupplyWiringTypeKeys.電源配線3線式
                    Me.under80meterRadioButton.Checked = True
                Case PowerSupplyWiringTypeKeys.電源配線2線式
                    Me.over80meterRadioButton.Checked = True
                    Me.twoWireRadioButton.Checked = True
                Case PowerSupplyWiringTypeKeys.電源配線4線式
                    Me.over80meterRadioButton.Checked = True
                    Me.fourWireRadioButton.Checked = True
            End Select

            Me.wiringTypeGroupBox.Enabled = Me.over80meterRadioButton.Checked
        End Set
    End Property

    ''' <summary>
    ''' 距離のラジオボタンのクリックイベントハンドル
    ''' </summary>
    ''' <param name="sender">sender</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub meterRadioButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles under80meterRadioButton.Click, over80meterRadioButton.Click
        ' Only a click on the over-80 button enables the wire-count group; a click on the under-80
        ' button disables it.
        Me.wiringTypeGroupBox.Enabled = (sender Is Me.over80meterRadioButton)
    End Sub

End Class
End Namespace
