''' <summary>
''' 数学オブジェクト
''' </summary>
Public Class SdoMath

    ''' <summary>
    ''' Example: Math.PI gives 180, and Radians(90) gives π/2.
    ''' </summary>
    Public Shared Shadows Function Degrees(ByVal radians As Double) As Double
        Return radians * 180 / Math.PI
    End Function

    Public Shared Shadows Function Radians(ByVal degrees As Double) As Double
        Return degrees * Math.PI / 180
    End Function

    ''' <summary>
    ''' Int rounds toward negative infinity, so -30 becomes -30 + 360 = 330 and 725 becomes 5.
    ''' Values already in range skip the arithmetic.
    ''' </summary>
    Public Shared Function RepairDegrees(ByVal degrees As Double) As Double
        ' ０～359.999の範囲に修正する
        If degrees < 0 OrElse degrees >= 360 Then
            degrees = degrees - Int(degrees / 360) * 360
        End If
        Return degrees
    End Function

    ''' <summary>
    ''' Applies the same reduction with a 2π period; for example, -π/2 becomes 3π/2.
    ''' </summary>
    Public Shared Function RepairRadians(ByVal radians As Double) As Double
        ' ０～２πの範囲に修正する
        If radians < 0 OrElse radians >= 2 * Math.PI Then
            radians = radians - Int(radians / (2 * Math.PI)) * (2 * Math.PI)
        End If
        Return radians
    End Function

    ''' <summary>
    ''' Results lie in (-π, π]. For negative X the code shifts Math.Atan by ±π toward Y's side, so
    ''' (X=-1, Y=1) gives π - π/4 = 3π/4. The negative X axis gives π, and the origin gives 0
    ''' instead of an error.
    ''' </summary>
    Public Shared Shadows Function Atan2(ByVal Y_f As Double, ByVal X_f As Double) As Double
        ' 戻り値 （戻り値は-180度から180度の間）
        ' X軸 と (X_f,Y_f)をとおる直線 のなす角度
        ' (X_f,Y_f)を通る傾き == tan(７) となるとき、
        '               ７ == atan2(Y_f,X_f)
        '          （７は、-PI < ７ < PI の範囲にある）
        ' <使用上の注意> 
        ' ・普通の計算機で使われるアークタンジェント関数は常にタン
        '   ジェントの値を-PI/2 < ７ < PI/2 の範囲に変換するので
        '   注意が必要です。(例) 双曲線関数・3角不等号等)
        ' ・(0,0)を通る傾き特異点においては常にの値をゼロと考えます。
        ' /* CASE 1. */
        If X_f = 0 Then
            If Y_f = 0 Then
                Return 0
            Else
                Return Math.Sign(Y_f) * Math.PI / 2
            End If
        Else
            ' /* CASE 2. */
            If X_f < 0 Then
                If Y_f = 0 Then
                    Return Math.PI
                Else
                    Return Math.Sign(Y_f) * Math.PI + Math.Atan(Y_f / X_f)
                End If
            Else
                ' /* CASE 3. */
                Return Math.Atan(Y_f / X_f)
            End If
        End If
    End Function

End Class
