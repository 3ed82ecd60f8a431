' Holds the wrapper's shared state (the active TubingSystem, the Root and the current input mode)
' and exposes the wrapped SdoRoot, its pages and its active page. Setting InputMode stores the new
' mode first. It then shows, on every page, the layers tied to that mode, hides the others and
' redraws the page. InputModeChanged is raised only after all pages are done. _sdoActivePage,
' which ActivePage returns, is kept current by the ActivePageChanged handler in the page part of
' this class.
Imports Belsara.DrawingObjects
Imports Belsara.DocumentObjects
Imports Talvato.SpgGlobalModule

Partial Friend Class SdoWrapperBase
#Region "変数"
    Protected _activeSystem As TubingSystem
    Protected _root As Root
    ''' <summary>
    ''' Starts as None; the InputMode setter is the only shown code that changes it.
    ''' </summary>
    Protected _inputMode As InputModeTypes = InputModeTypes.None
#End Region

#Region "イベント"
    '入力モードが変更された時に発生する
    Public Event InputModeChanged(newMode As InputModeTypes)

    '表示するページが変わった時に発生する
    Public Event ActivePageChanged(sender As Object, e As EventArgs)
#End Region

#Region "プロパティ"
    '現在の入力モード
    Public Property InputMode As InputModeTypes
        Set(value As InputModeTypes)
            Dim beforeInputMode = _inputMode
            ' Stored before the loop so every visibility test below compares against the new mode.
            _inputMode = value

            ' Each group is visible only when the mode matches it: seven layers for 冷媒配管, four for
            ' 操作配線 and three for 電源配線. Any other mode, such as None, hides all fourteen, and
            ' layers not listed here keep their visibility.
            For Each page As SdoPage In _sdo.Pages
                'レイヤーの表示・非表示状態を設定する
                'RefrigerantTubing
                page.Layers(LayerKeys.RefrigerantTubing).Visible = (_inputMode = InputModeTypes.冷媒配管)
                'RefrigerantInfomarion
                page.Layers(LayerKeys.RefrigerantInfomation).Visible = (_inputMode = InputModeTypes.冷媒配管)
                'BeakerIcon
                page.Layers(LayerKeys.BeakerIcon).Visible = (_inputMode = InputModeTypes.冷媒配管)
                'TubingSize
                page.Layers(LayerKeys.TubingSize).Visible = (_inputMode = InputModeTypes.冷媒配管)
                'TubingLength
                page.Layers(LayerKeys.TubingLength).Visible = (_inputMode = InputModeTypes.冷媒配管)
                'Elevation
                page.Layers(LayerKeys.Elevation).Visible = (_inputMode = InputModeTypes.冷媒配管)
                'FreeText RefrigerantTubing
                page.Layers(LayerKeys.FreeText_RefrigerantTubing).Visible = (_inputMode = InputModeTypes.冷媒配管)

                'ControlWiring
                page.Layers(LayerKeys.ControlWiring).Visible = (_inputMode = InputModeTypes.操作配線)
                'ControlWiringOption
                page.Layers(LayerKeys.ControlWiringDecoration).Visible = (_inputMode = InputModeTypes.操作配線)
                'Control
                page.Layers(LayerKeys.Controllers).Visible = (_inputMode = InputModeTypes.操作配線)
                'FreeText ControlWiring
                page.Layers(LayerKeys.FreeText_ControlWiring).Visible = (_inputMode = InputModeTypes.操作配線)

                'PowerSupplyWiring
                page.Layers(LayerKeys.PowerSupplyWiring).Visible = (_inputMode = InputModeTypes.電源配線)
                'PowerSupplyWiringDecoration
                page.Layers(LayerKeys.PowerSupplyWiringDecoration).Visible = (_inputMode = InputModeTypes.電源配線)
                'FreeText PowerSupplyWiring
                page.Layers(LayerKeys.FreeText_PowerSupplyWiring).Visible = (_inputMode = InputModeTypes.電源配線)

                ' Redraws each page as soon as its layers are set, so the change shows without a
                ' further call.
                page.Draw()

                page = Nothing
            Next

            ' Raised even when the value set equals the previous mode, since the setter does not
            ' compare them.
            RaiseEvent InputModeChanged(_inputMode)
        End Set
        Get
            Return _inputMode
        End Get
    End Property

    '現在のシステム
    Public Property ActiveSystem As TubingSystem
        Set(value As TubingSystem)
            ' Plain store with no event; SearchNextPositionShape sizes its ordering from this
            ' system's CanvasBlockCount, so it must be set before that is called.
            _activeSystem = value
        End Set
        Get
            Return _activeSystem
        End Get
    End Property

    '管理下のSDO
    Public ReadOnly Property Sdo As SdoRoot
        Get
            Return _sdo
        End Get
    End Property

    'アクティブなページ
    Public ReadOnly Property ActivePage As SdoPage
        Get
            ' Returns Nothing until the SdoRoot has reported an active page through
            ' _sdo_ActivePageChanged.
            Return _sdoActivePage
        End Get
    End Property

    'ページコレクション
    Public ReadOnly Property Pages As SdoPages
        Get
            Return _sdo.Pages
        End Get
    End Property
#End Region
End Class
