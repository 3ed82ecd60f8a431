' Holds where a link attaches in a drawing: a point, the direction the link faces (Left unless the
' caller passes another) and the tubing system it belongs to. All three are given to the
' constructor and can be replaced later through the properties.
Namespace DocumentObjects
    Friend Class SystemLink
        Private _point As New Belsara.DrawingObjects.SdoPoint
        Private _direction As LinkDirectionKeys = LinkDirectionKeys.Left
        Private _tubingSystem As TubingSystem = Nothing

        ''' <summary>
        ''' Nothing is checked, so a Nothing point or tubing system is stored as is and later
        ''' returned unchanged by the properties.
        ''' </summary>
        Public Sub New(ByVal point As Belsara.DrawingObjects.SdoPoint, ByVal direction As LinkDirectionKeys, ByVal ts As TubingSystem)
            '座標，リンク方向，それから配管系を登録する
            _point = point
            _direction = direction
            _tubingSystem = ts
        End Sub

        Public Property Point() As Belsara.DrawingObjects.SdoPoint
            Get
                Return _point
            End Get
            Set(ByVal value As Belsara.DrawingObjects.SdoPoint)
                _point = value
            End Set
        End Property

        Public Property Direction() As LinkDirectionKeys
            Get
                Return _direction
            End Get
            Set(ByVal value As LinkDirectionKeys)
                _direction = value
            End Set
        End Property

        ''' <summary>
        ''' The setter lets a link be moved to another tubing system after it is built, with no
        ''' check that the new value is not Nothing.
        ''' </summary>
        Public Property TubingSystem() As TubingSystem
            Get
                Return _tubingSystem
            End Get
            Set(ByVal value As TubingSystem)
                _tubingSystem = value
            End Set
        End Property
    End Class
End Namespace
