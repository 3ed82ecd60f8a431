Option Explicit On

Imports System.Drawing


''' <summary>
''' 図形編集点の構造体
''' </summary>
''' <remarks>
''' </remarks>
<Serializable()> _
Public Structure SdoShapeEditHandle

    ''' <summary>
    ''' 編集点の種類を表す<see cref="SdoShapeEditHandleTypes">
    ''' SdoShapeEditHandleTypes </see> 型の値を表します。
    ''' </summary>
    Public HandleType As SdoShapeEditHandleTypes
    ''' <summary>
    ''' 編集点の座標を表す <see cref="SdoPoint"> SdoPoint </see> を表します
    ''' </summary>
    Public Point As SdoPoint
    ''' <summary>
    ''' 図形がロックされており編集操作ができない場合 <b>True</b> を、それ以外の場合 <b>false</b> を表します。
    ''' </summary>
    Public Locked As Boolean
    ''' <summary>
    ''' ハンドルがピン留めされている場合変更は意図的な場合にのみ変更が可能であることを表す <b>Boolean</b> を表します。
    ''' </summary>
    Public PinFlag As Boolean
    ''' <summary>
    ''' <b>FunctionPoint</b> 以外の編集点に関連づけされている始点および終点を含む頂点の配列の要素を表すインデクス値を表します。
    ''' </summary>
    Public VertexesPointIndex As Integer
    ''' <summary>
    ''' Has no documentation of its own. Only the seven-argument constructor sets it, and every
    ''' shorter overload passes False.
    ''' </summary>
    Public FunctionPointStatus As Boolean
    ''' <summary>
    ''' 編集対象となる図形または図形グループが <b>FunctionPoint</b> を含む場合のポイントの種類を表す <see cref="SdoFunctionPointTypes">
    ''' SdoFunctionPointTypes </see> 型の値を表します。
    ''' </summary>
    Public FunctionPointType As SdoFunctionPointTypes

    Public Sub New(ByVal handleType As SdoShapeEditHandleTypes)
        ' Point (0, 0), not locked; the rest as in the overload below.
        Me.New(handleType, New SdoPoint(0, 0), False)
    End Sub

    ''' <summary>
    ''' 編集点構造体の新しいインスタンスを初期化します。
    ''' </summary>
    ''' <param name="handleType">
    ''' 編集点の種類を表す <see cref="SdoShapeEditHandleTypes"> SdoShapeEditHandleTypes </see>
    ''' 列挙体の値を指定します。
    ''' </param>
    ''' <param name="point">編集点の座標を表す <see cref="SdoPoint">SdoPoint</see> オブジェクトを指定します。</param>
    ''' <param name="locked">この編集ポイントから操作され図形がロックされているなどにより許可されない場合<c>True</c> を、それ以外の場合 <c>False</c> を指定します。</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub New(ByVal handleType As SdoShapeEditHandleTypes, ByVal point As SdoPoint, ByVal locked As Boolean)
        ' Defaults are: not pinned, vertex index -1, function point status False and function
        ' point type 0. -1 is never a valid array index, so code that reads VertexesPointIndex
        ' must check it before indexing.
        Me.New(handleType, point, locked, False, -1, False, 0)
    End Sub

    ''' <summary>
    ''' 編集点構造体の新しいインスタンスを初期化します。
    ''' </summary>
    ''' <param name="handleType">
    ''' 編集点の種類を表す <see cref="SdoShapeEditHandleTypes"> SdoShapeEditHandleTypes </see>
    ''' 列挙体の値を指定します。
    ''' </param>
    ''' <param name="point">編集点の座標を表す <see cref="SdoPoint">SdoPoint</see> オブジェクトを指定します。</param>
    ''' <param name="locked">この編集ポイントから操作され図形がロックされているなどにより許可されない場合<c>True</c> を、それ以外の場合 <c>False</c> を指定します。</param>
    ''' <param name="pinFlag">ピン留めの状態を表す <b>Boolean</b> を指定します。</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub New(ByVal handleType As SdoShapeEditHandleTypes, ByVal point As SdoPoint, ByVal locked As Boolean, ByVal pinFlag As Boolean)
        ' Same defaults as the three-argument form, except that the pin flag comes from the
        ' caller.
        Me.New(handleType, point, locked, pinFlag, -1, False, 0)
    End Sub

    ''' <summary>
    ''' 編集点構造体の新しいインスタンスを初期化します。
    ''' </summary>
    ''' <param name="handleType">
    ''' 編集点の種類を表す <see cref="SdoShapeEditHandleTypes"> SdoShapeEditHandleTypes </see>
    ''' 列挙体の値を指定します。
    ''' </param>
    ''' <param name="point">編集点の座標を表す <see cref="SdoPoint">SdoPoint</see> オブジェクトを指定します。</param>
    ''' <param name="locked">この編集ポイントから操作され図形がロックされているなどにより許可されない場合<c>True</c> を、それ以外の場合 <c>False</c> を指定します。</param>
    ''' <param name="pinFlag">ピン留めの状態を表す <b>Boolean</b> を指定します。</param>
    ''' <param name="vertexesPointIndex"> <b>FunctionPoint</b> 以外の編集点に関連づけされている始点および終点を含む頂点の配列の要素を表すインデクス値を指定します。</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub New(ByVal handleType As SdoShapeEditHandleTypes, ByVal point As SdoPoint, ByVal locked As Boolean, ByVal pinFlag As Boolean, ByVal vertexesPointIndex As Integer)
        ' Only the function point fields fall back to defaults here: status False, type 0.
        Me.New(handleType, point, locked, pinFlag, vertexesPointIndex, False, 0)
    End Sub

    ''' <summary>
    ''' 編集点構造体の新しいインスタンスを初期化します。
    ''' </summary>
    ''' <param name="handleType">
    ''' 編集点の種類を表す <see cref="SdoShapeEditHandleTypes"> SdoShapeEditHandleTypes </see>
    ''' 列挙体の値を指定します。
    ''' </param>
    ''' <param name="point">編集点の座標を表す <see cref="SdoPoint">SdoPoint</see> オブジェクトを指定します。</param>
    ''' <param name="locked">この編集ポイントから操作され図形がロックされているなどにより許可されない場合<c>True</c> を、それ以外の場合 <c>False</c> を指定します。</param>
    ''' <param name="pinFlag">ピン留めの状態を表す <b>Boolean</b> を指定します。</param>
    ''' <param name="vertexesPointIndex"> <b>FunctionPoint</b> 以外の編集点に関連づけされている始点および終点を含む頂点の配列の要素を表すインデクス値を指定します。</param>
    ''' <param name="functionPointStatus"><b>FunctionPoint</b> の状態を表す <b>Boolean</b> を指定します。</param>
    ''' <param name="functionPointType"> <b>FunctionPoint</b> 編集点に関連づけされている <see cref="SdoFunctionPointTypes">
    ''' SdoFunctionPointTypes </see> 列挙体の値を指定します。
    ''' </param>
    ''' <remarks>
    ''' </remarks>
    Public Sub New(ByVal handleType As SdoShapeEditHandleTypes, ByVal point As SdoPoint, ByVal locked As Boolean, ByVal pinFlag As Boolean, ByVal vertexesPointIndex As Integer, ByVal functionPointStatus As Boolean, ByVal functionPointType As SdoFunctionPointTypes)
        ' Every overload ends here, so this is the one place where all seven fields are
        ' assigned. A new field must be set here and passed in each chained call.
        Me.HandleType = handleType
        Me.Point = point
        Me.Locked = locked
        Me.PinFlag = pinFlag
        Me.VertexesPointIndex = vertexesPointIndex
        Me.FunctionPointStatus = functionPointStatus
        Me.FunctionPointType = functionPointType
    End Sub

    ''' <summary>
    ''' ピンの値を <see cref="SdoShapePinTypes"> SdoShapePinTypes </see> から <see cref="SdoShapeEditHandleTypes">
    ''' SdoShapeEditHandleTypes </see> に変換します。
    ''' </summary>
    ''' <param name="pinType">変換するピン種類を表す列挙体の値。</param>
    ''' <returns>変換後の値。</returns>
    ''' <remarks>
    ''' 中央ピンは移動に変換されます。
    ''' </remarks>
    Public Shared Function GetHandleType(ByVal pinType As SdoShapePinTypes) As SdoShapeEditHandleTypes
        ' 移動 is the fallback. Any pin value not listed below, including an undefined numeric
        ' value, yields a move handle rather than an error.
        Dim result As SdoShapeEditHandleTypes = SdoShapeEditHandleTypes.移動
        Select Case pinType
            Case SdoShapePinTypes.LeftTop
                result = SdoShapeEditHandleTypes.左上
            Case SdoShapePinTypes.LeftMiddle
                result = SdoShapeEditHandleTypes.左中
            Case SdoShapePinTypes.LeftBottom
                result = SdoShapeEditHandleTypes.左下
            Case SdoShapePinTypes.CenterTop
                result = SdoShapeEditHandleTypes.上中
            Case SdoShapePinTypes.CenterMiddle
                ' The centre pin maps to move, the same value as the fallback, so removing
                ' this case would not change the result.
                result = SdoShapeEditHandleTypes.移動
            Case SdoShapePinTypes.CenterBottom
                result = SdoShapeEditHandleTypes.下中
            Case SdoShapePinTypes.RightTop
                result = SdoShapeEditHandleTypes.右上
            Case SdoShapePinTypes.RightMiddle
                result = SdoShapeEditHandleTypes.右中
            Case SdoShapePinTypes.RightBottom
                result = SdoShapeEditHandleTypes.右下
        End Select
        ' Assigning to the function name sets the return value, which is always one of the
        ' values named in this method.
        GetHandleType = result
    End Function

End Structure
