' Represents a ball valve drawn on a tubing system page. It holds a fixed-data master, an image
' shape on the system's page and the tube it sits on. Import copies another valve into this one
' and creates the page shape the first time. AppendXml stores the tube and the master only as
' integer keys, plus the shape's own XML. LoadXml resolves those keys against TubingSystem.Tubes
' and FixedDatas.BallValves, rebuilds the shape, and then chooses a horizontal or vertical image
' from the tube's orientation at the shape's pin.
Imports System
Imports System.Drawing
Imports System.Xml
Imports Belsara.FixedDataObjects
Imports Belsara.DrawingObjects
Imports Belsara.SpgDocumentObjects
Imports Belsara.Utilitys

Imports Talvato.SpgGlobalModule

Namespace DocumentObjects
    <Serializable> Friend Class BallValve
        Inherits SpgDocumentCountKeyObjectItemBase(Of BallValves, BallValve)

#Region "メンバー変数及びメソッド"

#Region "メンバー変数"

        ''マスター

        Private _master As FixedBallValve = Nothing
        ''図面オブジェクト
        Private _shape As SdoImageShape = Nothing
        ''チューブ
        Private _ownerTube As Tube = Nothing

#End Region 'メンバー変数

#Region "コンストラクタ"

        Public Sub New(ByVal ownerCollection As BallValves, ByVal key As Integer)
            MyBase.New(ownerCollection, key)
        End Sub

#End Region 'コンストラクタ

#Region "メソッド"

        ''' <summary>
        ''' Copies the base data and the master from item, but leaves the owner tube as it is. The
        ''' shape is created only when this valve has none yet, so repeated imports reuse one page
        ''' shape and overwrite its state.
        ''' </summary>
        Public Overrides Sub Import(ByVal item As BallValve)

            MyBase.Import(item)

            Me._master = item.Master

            If (Me._shape Is Nothing) Then

                Me._shape = Me._ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)

            End If

            Me._shape.Import(item.Shape, False)
            Me._shape.Refresh()
            ' Links the drawing shape back to this valve, so the valve can be reached from the
            ' shape.
            Me._shape.Tag = Me

        End Sub

#End Region 'メソッド

#End Region 'メンバー変数及びメソッド

#Region "プロパティー"

        Public Property OwnerTube() As Tube
            Get
                Return _ownerTube
            End Get
            Set(ByVal Value As Tube)
                _ownerTube = Value
            End Set
        End Property

        Public Property Master() As FixedBallValve
            Get
                Return _master

            End Get
            Set(ByVal Value As FixedBallValve)
                _master = Value
            End Set
        End Property

        Public Property Shape() As SdoImageShape
            Get

                Return _shape

            End Get
            Set(ByVal Value As SdoImageShape)
                _shape = Value
            End Set
        End Property

#End Region 'プロパティー

#Region "IXmlSerializable Interface"

        Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
            MyBase.LoadXml(parent)

            ' An empty value means the valve had no owner tube. A non-empty value must be integer
            ' text, since CInt throws otherwise. The tube with that key must already be in
            ' TubingSystem.Tubes when this runs.
            Dim OwnerTubeKey As String = XmlTools.GetValue(parent, "OwnerTubeKey")
            If OwnerTubeKey.Length > 0 Then
                Dim key As Integer = CInt(OwnerTubeKey)
                Me._ownerTube = Me._ownerCollection.TubingSystem.Tubes.Item(key)
            Else
                Me._ownerTube = Nothing
            End If

            Dim MasterKey As String = XmlTools.GetValue(parent, "MasterKey")
            If MasterKey.Length > 0 Then
                Dim key As Integer = CInt(MasterKey)
                ' Only keys above zero are resolved. An empty, zero or negative key leaves _master
                ' as it was, so a master whose Key is 0 is written by AppendXml but not read back.
                If key > 0 Then
                    Me._master = FixedDatas.BallValves.Item(key)
                End If
            End If


            Me._shape = CType(Me._ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape")), SdoImageShape)
            ' The shape must be loaded first because IsVertical reads its Pin. The default is the
            ' horizontal image, which also covers a valve with no owner tube. The image that came
            ' with the shape is replaced here, so the tube's orientation at load time decides the
            ' image.
            Dim IMG_PATH As String = "ballvalve_h"
            If _ownerTube IsNot Nothing Then
                If _ownerTube.IsVertical(_shape.Pin) Then
                    IMG_PATH = "ballvalve_v"
                Else
                    IMG_PATH = "ballvalve_h"
                End If
            End If
            Me._shape.Image = Me._ownerCollection.Root.ImageManager.GetImage(IMG_PATH)
            Me._shape.Tag = Me

        End Sub

        Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
            MyBase.AppendXml(parent)

            If Me._ownerTube IsNot Nothing Then
                XmlTools.AppendValue(parent, "OwnerTubeKey", Me._ownerTube.Key.ToString)
            End If

            If Me._master IsNot Nothing Then

                XmlTools.AppendValue(parent, "MasterKey", Me._master.Key.ToString)

            End If

            If Me._shape IsNot Nothing Then
                Dim element As XmlElement
                element = XmlTools.AppendElement(parent, "Shape")
                Me._shape.AppendXml(element)
            End If

        End Sub

#End Region 'IXmlSerializable Interface

    End Class


End Namespace
