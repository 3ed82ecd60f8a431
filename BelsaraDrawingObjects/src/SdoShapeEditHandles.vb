' Holds a list of SdoShapeEditHandle values, with two Add overloads that build each handle from
' its parts and append it through the list's own Add.
Option Explicit On

<Serializable()> _
Public Class SdoShapeEditHandles : Inherits System.Collections.Generic.List(Of SdoShapeEditHandle)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overridable Overloads Sub Add(ByVal handleType As SdoShapeEditHandleTypes, _
        ByVal point As SdoPoint, _
        ByVal locked As Boolean, _
        ByVal pinFlag As Boolean, _
        ByVal vertexesPointIndex As Integer)
        ' The function-point status is fixed to False and the type to 0 here, instead of the
        ' optional defaults of the overload below.
        Me.Add(New SdoShapeEditHandle(handleType, point, locked, pinFlag, vertexesPointIndex, False, 0))
    End Sub

    Public Overridable Overloads Sub Add(ByVal handleType As SdoShapeEditHandleTypes, _
        ByVal point As SdoPoint, _
        ByVal moveLocked As Boolean, _
        ByVal sizeLocked As Boolean, _
        Optional ByVal pinFlag As Boolean = False, _
        Optional ByVal vertexesPointIndex As Integer = -1, _
        Optional ByVal functionPointStatus As Boolean = False, _
        Optional ByVal functionPointType As SdoFunctionPointTypes = SdoFunctionPointTypes.ConnectPoint)
        ' Only moveLocked becomes the handle's Locked value. When it is False and sizeLocked is
        ' True, the type is forced to 移動, so a 右下 handle on a size-locked shape becomes a move
        ' handle. When both locks are True, the given type is kept.
        Dim locked As Boolean = moveLocked
        If locked = False Then
            If sizeLocked = True Then
                handleType = SdoShapeEditHandleTypes.移動
            End If
        End If
        Me.Add(New SdoShapeEditHandle(handleType, point, locked, pinFlag, vertexesPointIndex, functionPointStatus, functionPointType))
    End Sub

End Class
