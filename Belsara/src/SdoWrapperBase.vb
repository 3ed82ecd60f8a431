' Creates the wrapped SdoRoot with auto-scroll and a mouse-wheel zoom rate of 1.3, then keeps the
' Root whose ImageManager the image helper uses. It also applies background and paper colors from
' SpgDrawingConfig, with no paper border, by copying EnvironmentColors, editing the copy and
' assigning it back.
Imports C1.Win.C1FlexGrid
Imports Belsara.CalcObj.TalvatoSpec
Imports Belsara.DocumentObjects
Imports Belsara.DrawingObjects
Imports Talvato.SpgGlobalModule

''' <summary>
''' Sdoのラッパー基本部
''' </summary>
''' <remarks></remarks>
Partial Friend Class SdoWrapperBase

#Region "変数"
    ''' <summary>
    ''' WithEvents is what lets _sdo_ActivePageChanged handle this root's ActivePageChanged.
    ''' </summary>
    Protected WithEvents _sdo As SdoRoot
    Protected WithEvents _sdoActivePage As SdoPage
#End Region

#Region "コンストラクタ"
    Public Sub New(root As Root)
        ' Sdoオブジェクトの生成
        _sdo = New SdoRoot()
        _sdo.AutoScroll = True
        _sdo.MouseWheelZoomRate = 1.3

        _root = root

        'Sdo色設定を変更する
        RefreshEnvironmentColors()
    End Sub
#End Region

#Region "メソッド"

    ''' <summary>
    ''' Sdo色設定を変更する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshEnvironmentColors()
        Dim eColor As SdoEnvironmentColors = _sdo.EnvironmentColors
        eColor.Background = SpgDrawingConfig.MarginColor
        eColor.PaperBorder = System.Drawing.Color.Empty
        eColor.Paper = SpgDrawingConfig.PaperColor
        _sdo.EnvironmentColors = eColor
    End Sub

#End Region


End Class
