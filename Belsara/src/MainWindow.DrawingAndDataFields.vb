' Declares the form's drawing and management-data fields WithEvents, so any Handles clauses on
' them attach to whichever instance is currently assigned.
Option Strict Off
Option Explicit On
Imports Belsara.DocumentObjects
Partial Friend Class MainWindow
	Inherits System.Windows.Forms.Form
    Protected WithEvents _sdoWrapper As SPGDSSdoWrapper
    '図面
    Protected WithEvents _sdo As Belsara.DrawingObjects.SdoRoot
    ''' <summary>
    ''' Reassigning this field moves its event handlers from the old page to the new one.
    ''' </summary>
    Protected WithEvents _sdoActivePage As Belsara.DrawingObjects.SdoPage
    '管理データ
    Protected WithEvents _root As Root
    Protected WithEvents _documents As Belsara.DocumentObjects.Documents
    Protected WithEvents _activeSystem As TubingSystem
End Class
