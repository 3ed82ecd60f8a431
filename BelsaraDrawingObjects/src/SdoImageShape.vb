' An image shape: it holds an Image drawn into the rectangle given by its left-bottom point, Width
' and Height. RefreshBefore stores that rectangle's four corners in WorkDatas, and Draw and the
' move preview place both the outline and the image from those corners. Whether the image itself
' is saved depends on Root.ImageAutoAction: XML output and input carry it only when the flag is
' set, and binary Serialize detaches it for the duration of the call when the flag is not set.
' Import shares the source's Image reference rather than copying the bitmap.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Xml
Imports Belsara.DrawingObjects.Utilitys

''' <summary>
''' イメージシェイプを表します。
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoImageShape
    Inherits SdoShape

    ''' <summary>
    ''' イメージ情報を取得または設定します。
    ''' </summary>
    Public Image As Image = Nothing

    ''' <summary>
    ''' インスタンスを作成します。
    ''' </summary>
    ''' <param name="ownerCollection">所属するコレクション</param>
    ''' <param name="key">キー</param>
    ''' <param name="layerKey">レイヤーキー</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ownerCollection As SdoShapes, ByVal key As SdoShapeKeys, ByVal layerKey As Integer)
        MyBase.New(ownerCollection, key, layerKey)
    End Sub

    ''' <summary>
    ''' SdoShapeコレクションから削除される図形を解放します。
    ''' </summary>
    ''' <param name="disposing">UserCodeからの場合True</param>
    ''' <remarks></remarks>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not _disposed Then

            'イメージを削除
            Me.Image = Nothing


            MyBase.Dispose(disposing)
        End If
    End Sub

    '　-------------------------------------------------

    Public Overrides ReadOnly Property ShapeType() As SdoShapeTypes
        Get
            Return SdoShapeTypes.イメージ
        End Get
    End Property

    Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
        Get
            Return SdoShapeDimensions.次元2
        End Get
    End Property

    ''' <summary>
    ''' ソース図形の属性を自分の図形にコピーします。
    ''' </summary>
    ''' <param name="sourceItem">ソース図形</param>
    ''' <param name="deserialized">デシリアライズの場合True(コレクション追加するまえ)</param>
    ''' <remarks></remarks>
    Public Overrides Sub Import(ByVal sourceItem As SdoShape, Optional ByVal deserialized As Boolean = False)
        Dim imageShape As SdoImageShape = TryCast(sourceItem, SdoImageShape)
        If Not imageShape Is Nothing Then
            With imageShape

                ' A source without an image leaves this shape's current image in place, and a
                ' present one is shared by reference.
                If Not .Image Is Nothing Then Me.Image = .Image

            End With
        End If

        MyBase.Import(sourceItem, deserialized)

    End Sub

    ''' <summary>
    ''' この図形をシリアライズします
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Serialize() As Byte()
        Dim autoAction As Boolean = False
        Dim imageSave As Image = Nothing
        ' A shape with no Root is treated as if automatic image handling were off, so its image is
        ' left out of the bytes.
        If Not Root Is Nothing Then
            If Root.ImageAutoAction Then autoAction = True
        End If
        If Not autoAction Then
            imageSave = Me.Image
            Me.Image = Nothing
        End If

        ' With auto action off, Image is Nothing while the serializer runs and is put back right
        ' after, so the caller's shape keeps its image.
        Dim result() As Byte = SerializeTools.Serialize(Me)

        If Not autoAction Then Me.Image = imageSave

        Return result
    End Function

    ''' <summary>
    ''' この図形を描画します。
    ''' </summary>
    ''' <param name="d">描画情報を設定します。</param>
    ''' <remarks></remarks>
    Public Overrides Sub Draw(ByVal d As SdoShapeDrawArgs)
        Dim graphics As SdoGraphics = d.Graphics

        With Me
            Dim pen As Pen
            If .LineColor <> Color.Empty Then
                'Pen作成
                pen = .CreateDrawPen(d)

                ' Unrotated shapes draw one rectangle between WorkDatas items 0 and 2, which
                ' RefreshBefore sets as opposite corners; GetDeviceRectangle orders the two points
                ' itself.
                If ._angle = 0 Then
                    With .WorkDatas
                        graphics.DrawRectangle(pen, .Item(0), .Item(2))
                    End With
                Else
                    With .WorkDatas
                        Dim idx As Integer
                        ' Rotated shapes draw each edge between neighbouring points and then close
                        ' from the last point back to the first; with the four corners this gives
                        ' 0-1, 1-2, 2-3, 3-0.
                        If .Count > 0 Then
                            For idx = 0 To .Count - 2
                                graphics.DrawLine(pen, .Item(idx), .Item(idx + 1))
                            Next
                            graphics.DrawLine(pen, .Item(.Count - 1), .Item(0))
                        End If
                    End With
                End If
                'Pen破棄
                pen.Dispose()

            End If
            If Not .Image Is Nothing Then
                If d.Monochrome Then
                    ' Monochrome drawing passes gray-scale image attributes. The SdoPoints
                    ' overload of DrawImage uses items 3, 2 and 0 as the image's upper-left,
                    ' upper-right and lower-left corners, which with RefreshBefore's order are
                    ' (left, top), (right, top) and (left, bottom) in world coordinates.
                    graphics.DrawImage(.Image, .WorkDatas, SdoTools.GetGrayScaleColorImageAttributes())
                Else
                    graphics.DrawImage(.Image, .WorkDatas)
                End If
            End If
        End With
    End Sub

    Protected Overrides Sub DrawMovingMe(ByVal d As SdoMouseActionDrawArgs, _
                                         ByVal offsetX As Double, ByVal offsetY As Double)

        With Me
            ' Without an image only the rectangle outline of the move preview is drawn.
            If .Image Is Nothing Then
                .DrawMovingRectType(d, offsetX, offsetY)
            Else
                ' Unrotated, the image is drawn between the offset left-bottom point and the
                ' offset opposite corner, computed from Width and Height rather than from
                ' WorkDatas.
                If ._angleRadians = 0 Then
                    Dim wp0 As SdoPoint = GetLeftBottomPoint()
                    Dim wpt0 As New SdoPoint(wp0.X + offsetX, wp0.Y + offsetY)
                    Dim wpt2 As New SdoPoint(wp0.X + .Width + offsetX, wp0.Y + .Height + offsetY)
                    d.Graphics.DrawImage(.Image, wpt0, wpt2)
                Else
                    ' The preview works on a clone of WorkDatas, not on the stored list.
                    Dim workDatasTemp As SdoPoints = .WorkDatas.Clone

                    For i As Integer = 0 To workDatasTemp.Count - 1
                        workDatasTemp.Item(i).Offset(offsetX, offsetY)
                    Next

                    ' Appending the first point again gives five points, but DrawImage reads only
                    ' items 0, 2 and 3, so the extra point does not change where the image lands.
                    workDatasTemp.Add(workDatasTemp.Item(0))

                    d.Graphics.DrawImage(.Image, workDatasTemp)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' 移動する編集ハンドルをオーナーに描画します。
    ''' </summary>
    ''' <param name="d">描画情報を設定します。</param>
    ''' <param name="editHandle">移動する編集ハンドル情報を設定します。</param>
    ''' <param name="offsetX">編集ハンドルが移動している場合オフセットXを設定します。</param>
    ''' <param name="offsetY">編集ハンドルが移動している場合オフセットYを設定します。</param>
    ''' <remarks></remarks>
    Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, _
                                              ByRef editHandle As SdoShapeEditHandle, _
                                              ByVal offsetX As Double, ByVal offsetY As Double)
        ' Handle drags use the same rectangle-type behaviour as other rectangle shapes.
        DrawEditHandleMovingOfRectType(d, editHandle, offsetX, offsetY)
    End Sub

    '再計算 ----------------------------------------------------------

#Region "  Refresh"

    ''' <summary>
    ''' Unlike the group shape, the corners are stored even when Width and Height are both zero;
    ''' only a missing WorkDatas list skips the update.
    ''' </summary>
    Protected Overrides Sub RefreshBefore()
        Dim wp0 As SdoPoint = GetLeftBottomPoint()
        Dim wp2 As New SdoPoint(wp0.X + Width, wp0.Y + Height)
        wp0.Optimize(wp2)
        If Not Me.WorkDatas Is Nothing Then
            Me.WorkDatas.Clear()
            Me.WorkDatas.Add(wp0.X, wp0.Y)
            Me.WorkDatas.Add(wp2.X, wp0.Y)
            Me.WorkDatas.Add(wp2.X, wp2.Y)
            Me.WorkDatas.Add(wp0.X, wp2.Y)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' xmlの自身のデータを読み込みます。
    ''' </summary>
    ''' <param name="parent">読み込むノード</param>
    ''' <remarks></remarks>
    Public Overloads Overrides Sub LoadXml(ByVal parent As XmlElement, ByVal provider As IFormatProvider)
        MyBase.LoadXml(parent, provider)
        ' With auto action off the Image element is not read and Image keeps whatever it held
        ' before.
        If Root.ImageAutoAction Then
            Me.Image = XmlTools.GetElementValueImage(parent, "Image")
        End If
    End Sub

    ''' <summary>
    ''' xmlに自身のデータを追記します。
    ''' </summary>
    ''' <param name="parent">追記するノード</param>
    ''' <remarks></remarks>
    Public Overloads Overrides Sub AppendXml(ByVal parent As XmlElement)
        MyBase.AppendXml(parent)
        ' The Image element is written only when auto action is on and an image exists.
        If Root.ImageAutoAction Then
            If Not Me.Image Is Nothing Then
                XmlTools.AppendElement(parent, "Image", Me.Image)
            End If
        End If
    End Sub

End Class
