' Edits the number of a controller-like document object, and the zone number too when it is a
' multi controller. The constructor checks the object's runtime type, casts it into the typed
' field that matches, records a type key and loads the current values into the up-down controls.
' The OK handler uses that key to write the values back through the same typed field. Cancel
' closes without writing anything.
Imports Talvato.SpgGlobalModule

Namespace DialogObjects
Friend Class ControllerProperty
    Inherits Belsara.DialogObjects.DialogBase

#Region " 宣言 "

    Private _controller As Object = Nothing
    ''' <summary>
    ''' Stays None when the object is none of the four handled types; OK then writes nothing but
    ''' still returns OK.
    ''' </summary>
    Private _controllerType As ObjectTypeKeys = ObjectTypeKeys.None
    Private _ic As Belsara.DocumentObjects.IntelligentController = Nothing
    Private _mc As Belsara.DocumentObjects.MultiController = Nothing
    Private _sc As Belsara.DocumentObjects.SystemController = Nothing
    Private _ca As Belsara.DocumentObjects.ComunicationAdapter = Nothing
    Private _ts As Belsara.DocumentObjects.TubingSystem = Nothing

#End Region

#Region " メソッド "

    Public Sub New(ByVal root As Root, ByVal controller As Object)
        MyBase.New(root)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.InitializeForm()

        '---- テキストマネージャ ----
        Me._root.TextManager.InitializeWindow(Me)

        _ts = Me._root.ActiveDocument.ActiveSystem

        ' The first matching type wins. A stored number of zero or less leaves the designer's
        ' default in the control. A NumericUpDown throws if the value is outside its Minimum and
        ' Maximum.
        If TypeOf controller Is Belsara.DocumentObjects.IntelligentController Then
            _controllerType = ObjectTypeKeys.インテリジェントコントローラ
            _ic = CType(controller, Belsara.DocumentObjects.IntelligentController)
            If _ic.Number > 0 Then
                Me.numberUpDown.Value = _ic.Number
            End If

        ElseIf TypeOf controller Is Belsara.DocumentObjects.MultiController Then
            _controllerType = ObjectTypeKeys.マルチコントローラ
            _mc = CType(controller, Belsara.DocumentObjects.MultiController)
            If _mc.Number > 0 Then
                Me.numberUpDown.Value = _mc.Number
            End If

        ElseIf TypeOf controller Is Belsara.DocumentObjects.SystemController Then
            _controllerType = ObjectTypeKeys.システムコントローラ
            _sc = CType(controller, Belsara.DocumentObjects.SystemController)
            If _sc.Number > 0 Then
                Me.numberUpDown.Value = _sc.Number
            End If

        ElseIf TypeOf controller Is Belsara.DocumentObjects.ComunicationAdapter Then
            _controllerType = ObjectTypeKeys.通信アダプタ
            _ca = CType(controller, Belsara.DocumentObjects.ComunicationAdapter)
            If _ca.Number > 0 Then
                Me.numberUpDown.Value = _ca.Number
            End If
        End If
        Me._controller = controller

        ' Only a multi controller has a zone. For every other type the zone controls are hidden,
        ' and OK never reads them.
        If Me._controllerType = ObjectTypeKeys.マルチコントローラ Then
            If _mc.ZoneNumber > 0 Then
                Me.zoneUpDown.Value = _mc.ZoneNumber
            End If
        Else
            Me.zoneLabel.Visible = False
            Me.zoneUpDown.Visible = False
        End If
    End Sub

    Private Sub ok_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ok_Button.Click
        ' The edited values reach the object only here, so Cancel or closing the window leaves it
        ' unchanged. CInt rounds the Decimal value to the nearest integer, with ties going to the
        ' even number.
        Select Case _controllerType
            Case ObjectTypeKeys.インテリジェントコントローラ
                _ic.Number = CInt(Me.numberUpDown.Value)
            Case ObjectTypeKeys.マルチコントローラ
                _mc.Number = CInt(Me.numberUpDown.Value)
                _mc.ZoneNumber = CInt(Me.zoneUpDown.Value)
            Case ObjectTypeKeys.システムコントローラ
                _sc.Number = CInt(Me.numberUpDown.Value)
            Case ObjectTypeKeys.通信アダプタ
                _ca.Number = CInt(Me.numberUpDown.Value)
        End Select

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' This runs on every close, including OK, Cancel and the window's close box, so the form
    ''' bounds are always saved.
    ''' </summary>
    Private Sub ControllerProperty_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        _root.AppConfig.SetFormBounds(Me)
    End Sub

#End Region

End Class
End Namespace
